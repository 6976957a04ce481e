''' <summary>
''' The search dialog as the data file's settings and lists set it up.
''' </summary>
Public Class AppDataTests

    Private Shared ReadOnly CONTROLS As String() = {"txtTicketPriority", "ComboBox_Member", "txtMember", "ButtonSelectMembers",
        "ComboBoxVerified", "ComboBoxUOB", "ComboBoxLookup", "ComboBoxDepth7ft", "txtExtent", "txtBestTime", "txtHeader",
        "txtRemarks", "txtLot", "CheckBoxBlasting", "CheckBoxBoring", "CheckBoxOnGoing", "CheckBoxRR", "CheckBoxMeet",
        "CheckBoxMeet_VUPS", "CheckBoxPreMarked"}

    ''' <summary>
    ''' Each center that the dialog names shows its own fields, and only UTAH keeps the Help tab.
    ''' </summary>
    <Theory>
    <InlineData("USAS", "txtTicketPriority,txtMember,ComboBoxVerified,txtHeader")>
    <InlineData("NCOC", "txtMember,ButtonSelectMembers,ComboBoxUOB,txtHeader,txtRemarks")>
    <InlineData("VUPS", "ComboBox_Member,txtHeader,txtRemarks,CheckBoxBlasting,CheckBoxBoring,CheckBoxMeet_VUPS")>
    <InlineData("JULIE", "ComboBox_Member,ComboBoxLookup,ComboBoxDepth7ft,txtExtent,txtBestTime,txtHeader,txtRemarks,CheckBoxBoring,CheckBoxPreMarked")>
    <InlineData("UTAH", "ComboBox_Member,ComboBoxVerified,ComboBoxLookup,txtHeader,txtRemarks,txtLot,CheckBoxMeet,Help")>
    <InlineData("OUPS", "ComboBox_Member,txtRemarks")>
    <InlineData("MISSDIG", "ComboBox_Member,txtHeader,txtRemarks,CheckBoxBoring,CheckBoxOnGoing,CheckBoxRR,CheckBoxMeet")>
    Public Sub EachCenter_ShowsItsFields(ByVal szCenter As String, ByVal szShown As String)
        Dim SHOWN As New List(Of String)
        Search(StartApp("CenterName", szCenter),
            Sub(fs)
                SHOWN.AddRange(CONTROLS.Where(Function(name) fs.Controls.Find(name, True)(0).Visible))
                If fs.TabControl1.TabPages.Contains(fs.TabPage_HELP) Then SHOWN.Add("Help")
                fs.Close()
            End Sub)

        Assert.Equal(szShown, String.Join(",", SHOWN))
    End Sub

    <Fact>
    Public Sub Utah_AddsItsChannels_ToACopyOfTheList()
        Dim frm As Form1 = StartApp()
        Dim szChannels As String = Nothing
        Search(frm, Sub(fs)
                        szChannels = String.Join(",", fs.ComboBox_Channel.Items.Cast(Of Object)())
                        fs.Close()
                    End Sub)

        Assert.Equal("DUP,ITE,OTR,PHN,WEB", szChannels)
        Assert.Equal("WEB,PHN", String.Join(",", frm.m_AppData.GET_USER_CHANNELS().Cast(Of Object)()))
    End Sub

    ''' <summary>
    ''' With VA as the default state the county is typed: a known name in any case gives the county
    ''' of the list, an unknown one is refused.
    ''' </summary>
    <Fact>
    Public Sub VirginiaCounty_IsTyped_AndLookedUp()
        Dim frm As Form1 = StartApp("DefaultState", "VA")
        Dim szMessage As String = Nothing
        Search(frm, Sub(fs)
                        fs.ComboBox_County.Text = "Nowhere"
                        fs.btnSearch.PerformClick()
                    End Sub,
                    Sub(fs) szMessage = AnswerMessage(DialogResult.OK),
                    Sub(fs)
                        fs.ComboBox_County.Text = "salt lake"
                        fs.btnSearch.PerformClick()
                    End Sub)

        Assert.Equal("County Name Not Found!", szMessage)
        Assert.Same(frm.m_AppData.GET_COUNTIES()(1), frm.m_SearchCriteria.m_COUNTY)
        ' The combo may match the item's case itself; a name typed key by key keeps its own.
        Assert.Same(frm.m_SearchCriteria.m_COUNTY, frm.m_AppData.GET_COUNTY("Salt Lake"))
    End Sub

    ''' <summary>
    ''' Without an index on the work date the Completed box stays ticked and locked.
    ''' </summary>
    <Fact>
    Public Sub NoWorkDateIndex_LocksCompletedDate()
        Dim bChecked, bEnabled As Boolean
        Search(StartApp("DbIndex", Nothing),
            Sub(fs)
                bChecked = fs.CheckBox_Completed.Checked
                bEnabled = fs.CheckBox_Completed.Enabled
                fs.Close()
            End Sub)

        Assert.True(bChecked)
        Assert.False(bEnabled)
    End Sub

    ''' <summary>
    ''' On the long-term server the dialog lists the databases and searches the one of the dates'
    ''' year; responses are not searched there, so their controls are disabled and their panel hidden.
    ''' </summary>
    <Fact>
    Public Sub LongTermServer_PicksTheDatabaseOfTheYear()
        Dim frm As Form1 = StartApp("DataSource", "LongTermServer")
        Dim szTitle As String = Nothing, szDatabases As String = Nothing
        Dim bResponseVisible, bResponseEnabled As Boolean
        Search(frm, Sub(fs)
                        szTitle = fs.Text
                        szDatabases = String.Join(",", fs.ComboBoxDatabase.Items.Cast(Of Object)())
                        bResponseVisible = fs.Panel_RESPONSE.Visible
                        bResponseEnabled = fs.ComboBoxResponse.Enabled
                        fs.DateTimePicker_Completed_FROM.Value = New Date(2025, 6, 1)
                        fs.DateTimePicker_Completed_TO.Value = New Date(2025, 6, 1, 23, 59, 59)
                        fs.btnSearch.PerformClick()
                    End Sub)

        Assert.Equal("TICKET SEARCH   [Long-Term Server]", szTitle)
        Assert.Equal("<Auto Select>,TicketsLTS_2024,TicketsLTS_2025", szDatabases)
        Assert.False(bResponseVisible)
        Assert.False(bResponseEnabled)
        Assert.Equal("TicketsLTS_2025", frm.m_SearchCriteria.m_szDatabase)
    End Sub

    ''' <summary>
    ''' Searching an archive file, Reset puts the earliest and latest dates of its tickets in the
    ''' date pickers.
    ''' </summary>
    <Fact>
    Public Sub ArchiveFile_ResetTakesItsDates()
        Dim szTitle As String = Nothing
        Dim DATES As New List(Of Date)
        Search(StartApp("DataSource", "ArchiveFile"),
            Sub(fs)
                szTitle = fs.Text
                fs.btnReset.PerformClick()
            End Sub,
            Sub(fs) AnswerMessage(DialogResult.OK),
            Sub(fs)
                DATES.AddRange({fs.DateTimePicker_Completed_FROM.Value, fs.DateTimePicker_Completed_TO.Value,
                                fs.DateTimePicker_WorkDate_FROM.Value, fs.DateTimePicker_WorkDate_TO.Value})
                fs.Close()
            End Sub)

        Assert.Equal("TICKET SEARCH   [Archive File]", szTitle)
        Assert.Equal({New Date(2025, 3, 4, 9, 15, 0), New Date(2025, 3, 11, 14, 40, 0),
                      New Date(2025, 3, 6, 7, 0, 0), New Date(2025, 3, 13, 8, 30, 0)}, DATES)
    End Sub

    ''' <summary>
    ''' For NCOC the member picker offers only the user's members, and a search refuses a code
    ''' outside them.
    ''' </summary>
    <Fact>
    Public Sub Ncoc_MembersAreTheUsersOwn()
        Dim szListed As String = Nothing, szPicked As String = Nothing, szMessage As String = Nothing
        Search(StartApp("CenterName", "NCOC"),
            Sub(fs)
                fs.txtMember.Text = "WATER GASCO"
                fs.ButtonSelectMembers.PerformClick()
            End Sub,
            Sub(fs)
                Dim fm As FormSearchMembers = Top(Of FormSearchMembers)()
                szListed = String.Join(",", fm.ListViewMembers.Items.Cast(Of ListViewItem)().Select(Function(it) it.Text & If(it.Checked, "+", "")))
                fm.ButtonOK.PerformClick()
            End Sub,
            Sub(fs)
                szPicked = fs.txtMember.Text
                fs.txtMember.Text = "ATT  WATER"
                fs.btnSearch.PerformClick()
            End Sub,
            Sub(fs) szMessage = AnswerMessage(DialogResult.OK),
            Sub(fs) fs.Close())

        Assert.Equal("ATT,GASCO+", szListed)
        Assert.Equal("GASCO", szPicked)
        Assert.Equal("Invalid Member Code: WATER", szMessage)
    End Sub

End Class
