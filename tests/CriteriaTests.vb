''' <summary>
''' The criteria that the search dialog fills, checks and resets.
''' </summary>
Public Class CriteriaTests

    ''' <summary>
    ''' Joins the criteria's column names in their stored order, the lower-case names such as
    ''' "completed_date" rather than the header texts of the main list, so one assert can check the
    ''' whole list and its order.
    ''' </summary>
    Private Shared Function ColumnNames(ByVal criteria As TicketSearchCriteria) As String
        Return String.Join(",", criteria.m_COLUMNS.Cast(Of CTicketColumn)().Select(Function(c) c.ColumnName))
    End Function

    ''' <summary>
    ''' A valid Search keeps what was entered and saves the column order, and the dialog opens again
    ''' with that search, the company phone formatted.
    ''' </summary>
    <Fact>
    Public Sub Search_KeepsWhatWasEntered_AndOpensAgainWithIt()
        Dim frm As Form1 = StartApp()
        Dim szHelp As String = Nothing, szTicket As String = Nothing, szPhone As String = Nothing, szChecked As String = Nothing
        Search(frm, Sub(fs)
                        ' The Help text is read before anything is changed, and the asserts below
                        ' expect it to state the 31-day limit.
                        szHelp = fs.RichTextBox_HELP.Text
                        fs.txtTicket.Text = "123"
                        fs.txtCompanyPhone.Text = "801-555-1234"
                        ' Index 2 of the combo is expected to give the very county object at index
                        ' 1 of GET_COUNTIES, as the Assert.Same below checks.
                        fs.ComboBox_County.SelectedIndex = 2
                        For Each it As ListViewItem In fs.ListViewColumns.Items
                            ' Only Street is ticked, yet ticket and revision still lead the stored
                            ' columns below, so those two are added even when unticked.
                            it.Checked = (it.Text = "Street")
                        Next
                        fs.btnSearch.PerformClick()
                    End Sub)

        Dim criteria As TicketSearchCriteria = frm.m_SearchCriteria
        Assert.Contains("at most 31 days", szHelp)
        ' "123" is stored as "A000000123", ten characters with the prefix and zero padding, and
        ' that form is what the reopened dialog shows.
        Assert.Equal("A000000123", criteria.m_szTicket)
        ' With a ticket number entered, the completed date is not a criterion, although Reset
        ' turns it on by default.
        Assert.False(criteria.m_bCompletedDate)
        ' The phone is stored as digits only and is shown with its dashes again, "801-555-1234",
        ' when the dialog reopens.
        Assert.Equal("8015551234", criteria.m_szCompanyPhone)
        Assert.Same(frm.m_AppData.GET_COUNTIES()(1), criteria.m_COUNTY)
        Assert.Equal("ticket,revision,street", ColumnNames(criteria))
        ' A Search saves the column order with only the ticked columns, so county, one of the
        ' default columns, is absent.
        Assert.True(frm.m_AppData.m_SearchWindowColumnOrder.HaveColumn("street"))
        Assert.False(frm.m_AppData.m_SearchWindowColumnOrder.HaveColumn("county"))

        Dim COUNTY As Object = Nothing
        Search(frm, Sub(fs)
                        szTicket = fs.txtTicket.Text
                        szPhone = fs.txtCompanyPhone.Text
                        COUNTY = fs.ComboBox_County.SelectedItem
                        szChecked = Texts(fs.ListViewColumns.CheckedItems)
                        fs.Close()
                    End Sub)
        Assert.Equal("A000000123", szTicket)
        Assert.Equal("801-555-1234", szPhone)
        Assert.Same(criteria.m_COUNTY, COUNTY)
        Assert.Equal("Street", szChecked)
    End Sub

    ''' <summary>
    ''' Count closes the dialog with Retry and only flags a count; unlike Search, the main list gets
    ''' no columns and the column order is not saved.
    ''' </summary>
    <Fact>
    Public Sub Count_ClosesWithRetry_WithoutSavingTheColumnOrder()
        Dim frm As Form1 = StartApp()
        Dim result As DialogResult
        Search(frm, Sub(fs)
                        fs.txtTicket.Text = "A000000123"
                        fs.btnCount.PerformClick()
                        result = fs.DialogResult
                    End Sub)

        Assert.Equal(DialogResult.Retry, result)
        Assert.True(frm.m_SearchCriteria.m_bCountRecordsOnly)
        Assert.False(frm.m_AppData.m_SearchWindowColumnOrder.HaveData)
        Assert.Equal(0, frm.ListViewTickets.Columns.Count)
    End Sub

    ''' <summary>
    ''' Each check of the search shows its message and keeps the dialog open.
    ''' </summary>
    <Theory>
    <InlineData("FromAfterTo", "Invalid Completed Date Range: From Date is later than the To Date.")>
    <InlineData("PastMaxDays", "Invalid Completed Date Range: Maximum range of 31 days exceeded.")>
    <InlineData("TwoDaysAlone", "You must specifiy at least one search criteria")>
    <InlineData("NoColumn", "No Output Columns specified for search.  Specify one or more output columns.")>
    <InlineData("UnknownMember", "Invalid Member Code")>
    Public Sub Search_IsRefused(ByVal szCase As String, ByVal szMessage As String)
        ' For NoColumn the data file's TicketColumn list is emptied, so no column can be ticked;
        ' every other case starts from the stock file.
        Dim frm As Form1 = If(szCase = "NoColumn", StartApp("TicketColumn", Nothing), StartApp())
        Dim szShown As String = Nothing
        Dim bStillOpen As Boolean
        Search(frm, Sub(fs)
                        Select Case szCase
                            Case "FromAfterTo"
                                ' From is set an hour after To on the same day, 10:00 against
                                ' 9:00.
                                fs.DateTimePicker_Completed_FROM.Value = Date.Today.AddHours(10)
                                fs.DateTimePicker_Completed_TO.Value = Date.Today.AddHours(9)
                            Case "PastMaxDays"
                                ' From 31 days back makes the range to the To date longer than the
                                ' 31 days allowed.
                                fs.DateTimePicker_Completed_FROM.Value = Date.Today.AddDays(-31)
                            Case "TwoDaysAlone"
                                ' A two-day range with no other criterion is refused; the
                                ' HaveSearchCriteria test below shows what counts as one.
                                fs.DateTimePicker_Completed_FROM.Value = Date.Today.AddDays(-1)
                            Case "UnknownMember"
                                fs.ComboBox_Member.Text = "NOBODY"
                        End Select
                        fs.btnSearch.PerformClick()
                    End Sub,
                    Sub(fs) szShown = AnswerMessage(DialogResult.OK),
                    Sub(fs)
                        ' Read after the message box is answered, Visible shows that a refusal
                        ' leaves the dialog open.
                        bStillOpen = fs.Visible
                        fs.Close()
                    End Sub)

        ' StartsWith takes the expected prefix first, so the shown message may go on past it, as
        ' the member code does after "Invalid Member Code".
        Assert.StartsWith(szMessage, szShown)
        Assert.True(bStillOpen)
    End Sub

    ''' <summary>
    ''' Reset brings back the defaults: today's completed tickets, 500 rows, no other criteria and
    ''' the default columns.
    ''' </summary>
    <Fact>
    Public Sub Reset_BringsBackTheDefaults()
        Dim frm As Form1 = StartApp()
        ' Each change here differs from a default and Search stores it, so the asserts below show
        ' what Reset undid, not what was never set.
        Search(frm, Sub(fs)
                        fs.txtTicket.Text = "123"
                        fs.ComboBoxMaxRows.SelectedIndex = 2
                        fs.ComboBox_County.SelectedIndex = 1
                        fs.CheckBoxMeet.CheckState = CheckState.Checked
                        fs.ListViewColumns.Items(0).Checked = False
                        fs.btnSearch.PerformClick()
                    End Sub)
        ' Reset asks for confirmation first; the middle step answers OK, and the last step's
        ' Search stores the reset values.
        Search(frm, Sub(fs) fs.btnReset.PerformClick(),
                    Sub(fs) AnswerMessage(DialogResult.OK),
                    Sub(fs) fs.btnSearch.PerformClick())

        Dim criteria As TicketSearchCriteria = frm.m_SearchCriteria
        Assert.Equal("", criteria.m_szTicket)
        Assert.Null(criteria.m_COUNTY)
        Assert.Equal(500, criteria.m_nMaxRows)
        ' An unticked three-state box is stored as 0; the HaveSearchCriteria test uses -1 for a
        ' ticked one.
        Assert.Equal(0, criteria.m_bit_Meet)
        Assert.True(criteria.m_bCompletedDate)
        Assert.Equal(Date.Today, criteria.m_dtCompletedDate_From)
        ' The default To is the last second of today: today at 0:00 plus one day minus one second
        ' gives 23:59:59.
        Assert.Equal(Date.Today.AddDays(1).AddSeconds(-1), criteria.m_dtCompletedDate_To)
        Assert.Equal("ticket,revision,completed_date,county", ColumnNames(criteria))
    End Sub

    ''' <summary>
    ''' Only a criterion besides the dates, the row limit, the database and the columns lets a
    ''' search span more than a day.
    ''' </summary>
    <Fact>
    Public Sub HaveSearchCriteria_CountsEveryOtherCriterion()
        ' Each criterion is set alone and cleared before the next, so each True comes from that
        ' one field.
        Dim criteria As New TicketSearchCriteria(New ArrayList)
        criteria.m_szDatabase = "TicketsLTS_2025"
        criteria.m_nMaxRows = 1000
        criteria.m_bWorkDate = True
        ' The database, the row limit and the work-date flag together still do not count as a
        ' criterion.
        Assert.False(criteria.HaveSearchCriteria)

        criteria.m_bit_RR = -1
        Assert.True(criteria.HaveSearchCriteria)
        criteria.m_bit_RR = 0
        criteria.m_COUNTY = New CCounty("DAVIS")
        Assert.True(criteria.HaveSearchCriteria)
        criteria.m_COUNTY = Nothing
        criteria.m_nVerified = 2
        Assert.True(criteria.HaveSearchCriteria)
        criteria.m_nVerified = 0
        criteria.m_szBestTime = "AM"
        Assert.True(criteria.HaveSearchCriteria)
    End Sub

End Class
