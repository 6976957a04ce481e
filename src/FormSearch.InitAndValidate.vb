' Copies the search criteria held in m_SearchCriteria into the dialog's controls and checks them
' again when the dialog closes. InitControlData fills every control from the criteria, adjusting
' for the data source and the center name. When the user closes with Search (OK) or Count Only
' (Retry), the Closing handler calls GET_FORM_DATA and then VALIDATE_SEARCH, and cancels the close
' if either returns False. After that it records whether only a count is wanted and, for a real
' search, saves the chosen column order. ExpandTicketNumber pads short ticket numbers out to a
' fixed length behind a leading letter.
Imports System.Text

Partial Public Class FormSearch
    Inherits System.Windows.Forms.Form

    '----------------------------------------------------------------------------------
    Public Sub InitControlData()
        ' InitControlData only reads from criteria and never writes to it, so it can be called
        ' again to reset the controls from the stored values.
        Dim criteria As TicketSearchCriteria = m_SearchCriteria
        Dim COLUMN As CTicketColumn
        Dim item As ListViewItem
        Dim RESPONSE As CResponseType

        SET_HELP_TEXT()

        ' The row limit maps to combo indexes 0–4 for 500, 1000, 2500, 5000 and 10000. Any other
        ' value, such as 750, falls back to index 0, which is the 500 slot.
        Select Case criteria.m_nMaxRows
            Case 500
                ComboBoxMaxRows.SelectedIndex = 0
            Case 1000
                ComboBoxMaxRows.SelectedIndex = 1
            Case 2500
                ComboBoxMaxRows.SelectedIndex = 2
            Case 5000
                ComboBoxMaxRows.SelectedIndex = 3
            Case 10000
                ComboBoxMaxRows.SelectedIndex = 4
            Case Else
                ComboBoxMaxRows.SelectedIndex = 0
        End Select

        ' The database choice applies only to the long-term server. An empty name selects the
        ' first entry; otherwise the entry is selected by its name.
        If m_AppData.DataSource = AppData.SearchDataSource.LongTermServer Then
            If criteria.m_szDatabase = "" Then
                ComboBoxDatabase.SelectedIndex = 0
            Else
                ComboBoxDatabase.SelectedItem = criteria.m_szDatabase
            End If
        End If

        ' The completed check box is only set while it is enabled, but the date pickers below are
        ' loaded either way, so the stored range survives even when the box is disabled.
        If CheckBox_Completed.Enabled = True Then
            CheckBox_Completed.Checked = criteria.m_bCompletedDate
        End If
        DateTimePicker_Completed_FROM.Value = criteria.m_dtCompletedDate_From
        DateTimePicker_Completed_TO.Value = criteria.m_dtCompletedDate_To

        CheckBox_WorkDate.Checked = criteria.m_bWorkDate
        DateTimePicker_WorkDate_FROM.Value = criteria.m_dtWorkDate_From
        DateTimePicker_WorkDate_TO.Value = criteria.m_dtWorkDate_To

        txtTicket.Text = criteria.m_szTicket

        ComboBox_TicketType.Text = criteria.m_szTicketType
        ' The USAS center enters priority in a free-text box, while every other center uses the
        ' priority combo.
        If m_AppData.m_szCenterName = "USAS" Then
            txtTicketPriority.Text = criteria.m_szTicketPriority
        Else
            ComboBox_TicketPriority.Text = criteria.m_szTicketPriority
        End If

        ComboBox_TicketCategory.Text = criteria.m_szTicketCategory
        ComboBoxLookup.Text = criteria.m_szLookup

        ComboBox_Channel.Text = criteria.m_szChannel

        If ComboBox_Operator.Enabled Then
            ComboBox_Operator.Text = criteria.m_szOperator
        End If

        ' This runs after the operator text is set above, so a forced operator always overrides
        ' the stored one. The server user name is upper-cased and the combo is locked so the user
        ' cannot change it.
        If m_AppData.ForceOperator Then
            ComboBox_Operator.Text = m_AppData.ServerUsername.ToUpper
            ComboBox_Operator.Enabled = False
        End If

        ' USAS, NCOC and NCOCC take the member in a text box. Other centers use the combo, whose
        ' selection is cleared first so that an earlier selected item does not stay alongside the
        ' new text.
        Select Case m_AppData.m_szCenterName
            Case "USAS"
                txtMember.Text = criteria.m_szMember
            Case "NCOC", "NCOCC"
                txtMember.Text = criteria.m_szMember

            Case Else
                ComboBox_Member.SelectedItem = Nothing
                ComboBox_Member.Text = criteria.m_szMember
        End Select

        ' The codes U, O and B map to indexes 1–3; empty or unrecognised codes select index 0.
        Select Case criteria.m_szUOB
            Case "U"
                ComboBoxUOB.SelectedIndex = 1
            Case "O"
                ComboBoxUOB.SelectedIndex = 2
            Case "B"
                ComboBoxUOB.SelectedIndex = 3
            Case Else
                ComboBoxUOB.SelectedIndex = 0
        End Select

        ' Empty and unrecognised codes both land on index 0, so an unknown value reads the same as
        ' no filter being chosen in the combo.
        Select Case criteria.m_szDepth7ft
            Case String.Empty
                ComboBoxDepth7ft.SelectedIndex = 0
            Case "Y"
                ComboBoxDepth7ft.SelectedIndex = 1
            Case "N"
                ComboBoxDepth7ft.SelectedIndex = 2
            Case "U"
                ComboBoxDepth7ft.SelectedIndex = 3
            Case Else
                ComboBoxDepth7ft.SelectedIndex = 0
        End Select

        ' m_nVerified is used directly as the index, so it must lie within the combo's item range
        ' or the assignment throws.
        If ComboBoxVerified.Enabled Then
            ComboBoxVerified.SelectedIndex = criteria.m_nVerified
        End If

        If m_AppData.TicketResponseSearchingEnabled Then

            If criteria.m_szResponse.Length > 0 Then
                ' The response code is looked up in the response-type table, and the combo is only
                ' changed when the lookup yields an object. A code with no match leaves the combo
                ' as it was.
                RESPONSE = m_AppData.m_RESPONSE_TYPES_HASH(criteria.m_szResponse)
                If Not RESPONSE Is Nothing Then
                    ComboBoxResponse.SelectedItem = RESPONSE
                End If
            Else
                ' With no stored response code, both the selection and any typed text are cleared.
                ComboBoxResponse.SelectedItem = Nothing
                ComboBoxResponse.Text = String.Empty
            End If
        End If
        ' This runs even when response searching is disabled, so the flag is carried through
        ' unchanged.
        CheckBoxLinkResponseToMember.Checked = criteria.m_bLinkResponseToMember

        txtGrids1.Text = criteria.m_szGrids1
        txtGrids2.Text = criteria.m_szGrids2
        txtGrids3.Text = criteria.m_szGrids3
        txtGrids4.Text = criteria.m_szGrids4

        ' m_bDropListCountyCombo decides how the county is shown. A drop-list combo selects the
        ' county object, or index 0 when there is none. An editable combo shows the county name,
        ' or empty text.
        If m_bDropListCountyCombo Then
            If criteria.m_COUNTY Is Nothing Then
                ComboBox_County.SelectedIndex = 0
            Else
                ComboBox_County.SelectedItem = criteria.m_COUNTY
            End If
        Else
            If criteria.m_COUNTY Is Nothing Then
                ComboBox_County.Text = ""
            Else
                ComboBox_County.Text = criteria.m_COUNTY.m_szCOUNTY
            End If
        End If

        txtPlace.Text = criteria.m_szPlace
        txtSubdivision.Text = criteria.m_szSubdivision
        txtAddress.Text = criteria.m_szAddress
        txtLot.Text = criteria.m_szLot
        txtStreet.Text = criteria.m_szStreet

        txtCross1.Text = criteria.m_szCross1
        txtCross2.Text = criteria.m_szCross2

        txtCompany.Text = criteria.m_szCompany
        ' Only the company phone goes through HelperFunc.FormatPhone; the caller phone below is
        ' shown exactly as stored.
        txtCompanyPhone.Text = HelperFunc.FormatPhone(criteria.m_szCompanyPhone)
        txtCompanyAddress.Text = criteria.m_szCompanyAddress

        txtCaller.Text = criteria.m_szCaller
        ComboBox_CallerType.Text = criteria.m_szCallerType
        txtCallerPhone.Text = criteria.m_szCallerPhone

        txtDoneFor.Text = criteria.m_szDoneFor

        txtWorkType.Text = criteria.m_szWorkType

        txtLocation.Text = criteria.m_szLocation
        txtContact.Text = criteria.m_szContact
        txtHeader.Text = criteria.m_szHeader

        txtRemarks.Text = criteria.m_szRemarks
        txtComments.Text = criteria.m_szComments
        txtExtent.Text = criteria.m_szExtent
        txtBestTime.Text = criteria.m_szBestTime

        ' Each bit filter is tri-state: -1 is Unchecked, 0 is Indeterminate and 1 is Checked. Any
        ' other value leaves the box's current state untouched, and the same encoding is used for
        ' every bit flag below.
        Select Case criteria.m_bit_Blasting
            Case -1
                CheckBoxBlasting.CheckState = CheckState.Unchecked
            Case 0
                CheckBoxBlasting.CheckState = CheckState.Indeterminate
            Case 1
                CheckBoxBlasting.CheckState = CheckState.Checked

        End Select

        Select Case criteria.m_bit_Boring
            Case -1
                CheckBoxBoring.CheckState = CheckState.Unchecked
            Case 0
                CheckBoxBoring.CheckState = CheckState.Indeterminate
            Case 1
                CheckBoxBoring.CheckState = CheckState.Checked
        End Select

        Select Case criteria.m_bit_On_Going_Job
            Case -1
                CheckBoxOnGoing.CheckState = CheckState.Unchecked
            Case 0
                CheckBoxOnGoing.CheckState = CheckState.Indeterminate
            Case 1
                CheckBoxOnGoing.CheckState = CheckState.Checked

        End Select

        Select Case criteria.m_bit_RR
            Case -1
                CheckBoxRR.CheckState = CheckState.Unchecked
            Case 0
                CheckBoxRR.CheckState = CheckState.Indeterminate
            Case 1
                CheckBoxRR.CheckState = CheckState.Checked

        End Select

        Select Case criteria.m_bit_Meet
            Case -1
                CheckBoxMeet.CheckState = CheckState.Unchecked
            Case 0
                CheckBoxMeet.CheckState = CheckState.Indeterminate
            Case 1
                CheckBoxMeet.CheckState = CheckState.Checked

        End Select

        ' VUPS shows a second Meet check box, which is kept in step by copying the state just set
        ' on CheckBoxMeet.
        If m_AppData.m_szCenterName = "VUPS" Then
            CheckBoxMeet_VUPS.CheckState = CheckBoxMeet.CheckState
        End If

        Select Case criteria.m_bit_Polygon
            Case -1
                CheckBoxPolygon.CheckState = CheckState.Unchecked
            Case 0
                CheckBoxPolygon.CheckState = CheckState.Indeterminate
            Case 1
                CheckBoxPolygon.CheckState = CheckState.Checked

        End Select

        Select Case criteria.m_bit_Premarked
            Case -1
                CheckBoxPreMarked.CheckState = CheckState.Unchecked
            Case 0
                CheckBoxPreMarked.CheckState = CheckState.Indeterminate
            Case 1
                CheckBoxPreMarked.CheckState = CheckState.Checked
        End Select

        ' Each list item's Tag holds its CTicketColumn, and an item is checked only when the
        ' criteria already contain that column.
        For Each item In ListViewColumns.Items
            COLUMN = item.Tag
            item.Checked = criteria.ContainsColumn(COLUMN)
        Next

    End Sub

    '----------------------------------------------------------------------------------
    Private Sub CheckBox_Completed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_Completed.CheckedChanged
        ' The pickers follow the check box, and this handler also runs when InitControlData
        ' changes Checked, so the enabled state stays consistent after loading.
        DateTimePicker_Completed_FROM.Enabled = CheckBox_Completed.Checked
        DateTimePicker_Completed_TO.Enabled = CheckBox_Completed.Checked
    End Sub

    '----------------------------------------------------------------------------------
    Private Sub CheckBox_WorkDate_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CheckBox_WorkDate.CheckedChanged
        DateTimePicker_WorkDate_FROM.Enabled = CheckBox_WorkDate.Checked
        DateTimePicker_WorkDate_TO.Enabled = CheckBox_WorkDate.Checked
    End Sub

    '----------------------------------------------------------------------------------
    Private Sub FormSearch_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        Dim szColumnList As StringBuilder
        Dim COLUMN As CTicketColumn

        'If this form is closing with Search (OK) or Count Only (Retry)
        If (DialogResult = DialogResult.OK) Or (DialogResult = DialogResult.Retry) Then
            ' Only OK (Search) and Retry (Count Only) reach this point; any other result closes
            ' without reading or validating. Setting e.Cancel keeps the dialog open so the user
            ' can correct the input.
            If GET_FORM_DATA() = False Then
                e.Cancel = True
                Return
            End If

            If VALIDATE_SEARCH() = False Then
                e.Cancel = True

                Return
            End If

            ' Retry means the user asked for a count only, so the criteria record this for whoever
            ' runs the query.
            m_SearchCriteria.m_bCountRecordsOnly = (DialogResult = DialogResult.Retry)

            'Save the current column order if the user plans to do a search
            'or count.  Not necessary for an Abort.
            If m_SearchCriteria.m_bCountRecordsOnly = False Then
                ' The column names are joined with commas; for example, columns Ticket and Street
                ' give "Ticket,Street". This step is skipped for count-only runs and for an empty
                ' list, so the previously saved order is kept in those cases.
                If m_SearchCriteria.m_COLUMNS.Count > 0 Then
                    szColumnList = New StringBuilder

                    For Each COLUMN In m_SearchCriteria.m_COLUMNS
                        If szColumnList.Length > 0 Then
                            szColumnList.Append(",")
                        End If
                        szColumnList.Append(COLUMN.ColumnName)
                    Next

                    m_AppData.m_SearchWindowColumnOrder.SetColumnList(szColumnList.ToString)
                End If
            End If
        End If
    End Sub

    '----------------------------------------------------------------------------------
    'This is a sanity check on the search values after the search form is submitted.
    Private Function VALIDATE_SEARCH() As Boolean
        ' The checks run in order, and the first failure shows a message box and returns False,
        ' which makes the Closing handler cancel the close.
        Dim criteria As TicketSearchCriteria = m_SearchCriteria
        Dim szOutput As String
        ' 1 Jan 1995 is the floor on the long-term server unless a retention period below replaces
        ' it.
        Dim dtEarliestDate As Date = New Date(1995, 1, 1, 0, 0, 0)       'Earliest allowable search date
        Dim dtNow As Date
        Dim tsPeriod As TimeSpan

        'For the very old NCOC long server, do not let the user search for dates newer than the server is designed to retain.
        If m_AppData.DataSource = AppData.SearchDataSource.LongTermServer Then
            If m_AppData.m_nLongTermRetentionDays > 0 Then      'Special case for very old databases
                'Determine current date minus n days rounded down to the nearest day.
                dtNow = Date.Now
                ' The floor becomes midnight at the start of the day that lies the given number of
                ' days back. For example, 30 retention days during an afternoon run gives 00:00 on
                ' the date 30 days earlier, dropping the time of day.
                tsPeriod = New TimeSpan(m_AppData.m_nLongTermRetentionDays, 0, 0, 0)
                dtEarliestDate = dtNow.Subtract(tsPeriod)
                dtEarliestDate = New Date(dtEarliestDate.Year, dtEarliestDate.Month, dtEarliestDate.Day, 0, 0, 0)
            End If
        End If

        'Check the date range (if specified) if it exceeds the max
        'Only the Comp date is currently used in queries.

        If criteria.m_bCompletedDate Then
            ' A reversed range is rejected before any length check, so the spans computed below
            ' are never negative.
            If criteria.m_dtCompletedDate_From > criteria.m_dtCompletedDate_To Then
                MsgBox("Invalid Completed Date Range: From Date is later than the To Date.", MsgBoxStyle.Exclamation, Nothing)

                Return False
            End If

            'If searching the Main server, confirm the days range does not exceed the max
            If m_AppData.DataSource = AppData.SearchDataSource.MainServer Then
                ' TotalDays keeps fractions of a day. With a 31-day maximum, a range from midnight
                ' on one day to 00:01 thirty-one days later is about 31.0007 days and is rejected.
                tsPeriod = criteria.m_dtCompletedDate_To.Subtract(criteria.m_dtCompletedDate_From)
                If tsPeriod.TotalDays > m_nMaxSearchDays Then
                    MsgBox(String.Format("Invalid Completed Date Range: Maximum range of {0} days exceeded.", m_nMaxSearchDays), MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If

            If m_AppData.DataSource = AppData.SearchDataSource.LongTermServer Then
                ' Only the From date is compared with the floor, since a later To date cannot go
                ' below it.
                If criteria.m_dtCompletedDate_From < dtEarliestDate Then
                    MsgBox(String.Format("Invalid Completed Date: Earliest search date allowable is {0}", dtEarliestDate.ToString("MM/dd/yyyy")), MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If
        End If

        'Check Work Date Range
        If criteria.m_bWorkDate Then
            ' The work-date range follows the same three checks as the completed range: order,
            ' maximum span on the main server, and floor on the long-term server.
            If criteria.m_dtWorkDate_From > criteria.m_dtWorkDate_To Then
                MsgBox("Invalid Work Date Range: From Date is later than the To Date.", MsgBoxStyle.Exclamation)
                Return False
            End If

            'If searching the Main server, confirm the days range does not exceed the max
            If m_AppData.DataSource = AppData.SearchDataSource.MainServer Then
                tsPeriod = criteria.m_dtWorkDate_To.Subtract(criteria.m_dtWorkDate_From)
                If tsPeriod.TotalDays > m_nMaxSearchDays Then
                    MsgBox(String.Format("Invalid Work Date Range: Maximum range of {0} days exceeded.", m_nMaxSearchDays), MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If

            If m_AppData.DataSource = AppData.SearchDataSource.LongTermServer Then
                If criteria.m_dtWorkDate_From < dtEarliestDate Then
                    MsgBox(String.Format("Invalid Work Date Date: Earliest search date allowable is {0}", dtEarliestDate.ToString("MM/dd/yyyy")), MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If
        End If

        'If no date is specified then at least a ticket number must be specified.
        'In other words do not dump the entire Short term or Long term server.
        If criteria.m_bCompletedDate = False And criteria.m_bWorkDate = False Then
            ' A search with no dates and no ticket is refused only on the main server; the
            ' long-term server lets it through.
            If criteria.m_szTicket.Length = 0 Then
                If m_AppData.DataSource = AppData.SearchDataSource.MainServer Then
                    MsgBox("You must specify a Ticket or specify a Date Range using a Started, Completed and/or Work Date.", MsgBoxStyle.Exclamation)
                    Return False
                End If
            End If
        End If

        'Make sure there is at least one output column
        If criteria.m_COLUMNS.Count = 0 Then
            ' The output needs at least one column, and this check also protects the column-order
            ' saving in the Closing handler.
            MsgBox("No Output Columns specified for search.  Specify one or more output columns.", MsgBoxStyle.Exclamation)
            Return False
        End If

        ' The message is built once and shared by both branches below.
        szOutput = String.Format("You must specifiy at least one search criteria{0}when searching across more than 1 day.", ControlChars.NewLine)
        ' Because this is an If/ElseIf, when both date ranges are on only the completed range is
        ' tested here. The 24.1-hour threshold lets a single day pass, such as 00:00 to 23:59
        ' (about 23.98 hours), while two or more days need HaveSearchCriteria to be True.
        If criteria.m_bCompletedDate Then
            tsPeriod = criteria.m_dtCompletedDate_To.Subtract(criteria.m_dtCompletedDate_From)
            If tsPeriod.TotalHours > 24.1 Then
                If criteria.HaveSearchCriteria = False Then
                    MsgBox(szOutput, MsgBoxStyle.Information, "Ticket Search")
                    Return False
                End If
            End If
        ElseIf criteria.m_bWorkDate Then
            tsPeriod = criteria.m_dtWorkDate_To.Subtract(criteria.m_dtWorkDate_From)
            If tsPeriod.TotalHours > 24.1 Then
                If criteria.HaveSearchCriteria = False Then
                    MsgBox(szOutput, MsgBoxStyle.Information, "Ticket Search")
                    Return False
                End If
            End If
        End If

        Return True
    End Function

    '----------------------------------------------------------------------------------
    Private Function ExpandTicketNumber(ByVal szTicket As String, ByVal nTicketLength As Integer) As String
        ' A ticket comes back unchanged when it is empty, contains a * or % wildcard, or already
        ' has at least nTicketLength characters.
        Dim szNewTicket As String

        'If a complete ticket number is specified for LFL do not expand the ticket number
        If szTicket.Length = 0 Then Return ""

        If szTicket.IndexOf("*") >= 0 Then Return szTicket
        If szTicket.IndexOf("%") >= 0 Then Return szTicket

        If szTicket.Length >= nTicketLength Then Return szTicket

        ' A leading letter is kept and the rest is left-padded with zeros. For example, "B123"
        ' with length 10 becomes "B000000123". Replace turns every space into a zero, including
        ' any space inside the input.
        If Char.IsLetter(szTicket.Chars(0)) Then
            'Pad with leading zeros to create the appropriate length
            szNewTicket = String.Format("{0}{1}", szTicket.Chars(0), szTicket.Substring(1).PadLeft(nTicketLength - 1)).Replace(" ", "0")
        Else
            ' A ticket without a leading letter gets "A" in front, so "123" with length 10 becomes
            ' "A000000123".
            szNewTicket = String.Format("A{0}", szTicket.PadLeft(nTicketLength - 1)).Replace(" ", "0")
        End If

        Return szNewTicket
    End Function

End Class
