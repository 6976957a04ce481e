' Copies the search form's controls into the shared ticket search criteria and keeps the form's
' inputs consistent while the user edits them. GET_FORM_DATA reads each control in turn, picks a
' long-term storage database when that source is active, and checks member, response and county
' entries against m_AppData. It stops with a message and returns False at the first failure, so
' callers should only search after a True result. The event handlers clamp date ranges for the
' main server, snap both date ranges to a chosen database's year, toggle date filters from the
' ticket box and reset the form. m_bInitialActivation stays True until the first activation and
' suppresses the date clamping until then.
Partial Public Class FormSearch
    Inherits System.Windows.Forms.Form


    Private Function GET_FORM_DATA() As Boolean

        ' m_SearchCriteria is a reference type (it is tested with Is Nothing in btnReset_Click),
        ' so this local points at the same object and every assignment below fills the form's
        ' shared criteria.
        Dim SearchCriteria As TicketSearchCriteria = m_SearchCriteria

        'Returned Tickets Combo Box
        m_SearchCriteria.m_nMaxRows = 5000

        ' Index-to-limit mapping: 0→500, 1→1000, 2→2500, 3→5000, 4→10000.
        If Me.ComboBoxMaxRows.SelectedIndex = 0 Then
            SearchCriteria.m_nMaxRows = 500
        End If
        If Me.ComboBoxMaxRows.SelectedIndex = 1 Then
            SearchCriteria.m_nMaxRows = 1000
        End If
        If Me.ComboBoxMaxRows.SelectedIndex = 2 Then
            SearchCriteria.m_nMaxRows = 2500
        End If
        If Me.ComboBoxMaxRows.SelectedIndex = 3 Then
            SearchCriteria.m_nMaxRows = 5000
        End If
        If Me.ComboBoxMaxRows.SelectedIndex = 4 Then
            SearchCriteria.m_nMaxRows = 10000
        End If

        'Completed Date - Normal Search
        SearchCriteria.m_bCompletedDate = Me.CheckBox_Completed.Checked
        ' Both pickers' values are stored even when the matching check box is off, so consumers
        ' must test m_bCompletedDate and m_bWorkDate before using the range.
        SearchCriteria.m_dtCompletedDate_From = Me.DateTimePicker_Completed_FROM.Value
        SearchCriteria.m_dtCompletedDate_To = Me.DateTimePicker_Completed_TO.Value

        'Work Date
        SearchCriteria.m_bWorkDate = Me.CheckBox_WorkDate.Checked
        SearchCriteria.m_dtWorkDate_From = Me.DateTimePicker_WorkDate_FROM.Value
        SearchCriteria.m_dtWorkDate_To = Me.DateTimePicker_WorkDate_TO.Value

        ' Cleared on every call so an earlier search's database does not carry over; for sources
        ' other than the long-term server it stays empty.
        SearchCriteria.m_szDatabase = ""


        ' Starts from the application's configured length and may be lowered to 8 below for older
        ' NCOC databases before ExpandTicketNumber pads the typed ticket.
        Dim nTicketLength As Integer = m_AppData.m_nTicketLength

        'DATABASE DROP DOWN LIST
        '-----------------------------
        'If user has not selected a database from the drop down list, then default to the closest year based upon the date range
        'in the search panel, except when searching by ticket number.
        '-----------------------------
        If m_AppData.DataSource = AppData.SearchDataSource.LongTermServer Then
            ' An index above 0 is taken as an explicit database choice; index 0 means the name is
            ' derived from the search dates.
            If Me.ComboBoxDatabase.SelectedIndex > 0 Then
                SearchCriteria.m_szDatabase = Me.ComboBoxDatabase.Text
            Else
                Dim szYear As String
                szYear = Nothing
                ' Completed date wins over work date, and only the year of the From date counts: a
                ' completed range from 2015-03-01 gives "<LongTermServerDatabase>_2015", but only
                ' if HAVE_LTS_DATABASE_YEAR("2015") is True.
                If SearchCriteria.m_bCompletedDate Then
                    szYear = SearchCriteria.m_dtCompletedDate_From.Year.ToString
                    If m_AppData.HAVE_LTS_DATABASE_YEAR(szYear) Then
                        SearchCriteria.m_szDatabase = String.Format("{0}_{1}", m_AppData.m_szLongTermServerDatabase, szYear)
                    End If
                    'END IF
                ElseIf SearchCriteria.m_bWorkDate Then
                    szYear = SearchCriteria.m_dtWorkDate_From.Year.ToString
                    If m_AppData.HAVE_LTS_DATABASE_YEAR(szYear) Then
                        SearchCriteria.m_szDatabase = String.Format("{0}_{1}", m_AppData.m_szLongTermServerDatabase, szYear)
                    End If
                    'END IF
                End If
                'END IF

                If SearchCriteria.m_szDatabase.Length = 0 Then
                    ' No usable year from the dates, so the current year is tried; the name is
                    ' accepted only if the database combo lists it, otherwise the user is told to
                    ' choose one and nothing is searched.
                    SearchCriteria.m_szDatabase = String.Format("{0}_{1}", m_AppData.m_szLongTermServerDatabase, Now.Year)
                    If Not Me.ComboBoxDatabase.Items.Contains(SearchCriteria.m_szDatabase) Then
                        MsgBox(String.Format("Unable to determine Long-Term Storage database year from{0}search criteria.  Please select the database manually.", vbCrLf), MsgBoxStyle.Information)
                        Return False
                    End If
                    'END IF
                End If
                'END IF
            End If
            'END IF

            If (SearchCriteria.m_szDatabase.Length > 0) And Not Me.ComboBoxDatabase.Items.Contains(SearchCriteria.m_szDatabase) Then
                ' Reached when the name from the combo or from a year is not among the combo's
                ' items; the name is cleared before returning False.
                SearchCriteria.m_szDatabase = String.Empty
                MsgBox("Invalid Database Year.  Check the Database selection list.", MsgBoxStyle.Information)
                Return False
            End If

            'UPDATE THE TICKET NUMBER LENGTH FOR DATA LOADED PRIOR TO 2007
            If m_AppData.m_szCenterName.StartsWith("NCOC") Then
                ' Takes the text after the last underscore as the year, so the database name must
                ' end in "_" plus digits; StartsWith also matches "NCOCC". For "..._2005" nYear is
                ' 2005 and the ticket length becomes 8.
                Dim nYear As Integer = Integer.Parse(SearchCriteria.m_szDatabase.Substring(SearchCriteria.m_szDatabase.LastIndexOf("_") + 1))
                If nYear < 2007 Then
                    nTicketLength = 8
                End If
                'END IF
            End If
            'END IF
        End If
        'END IF


        'Tickets Fields
        SearchCriteria.m_szTicket = ExpandTicketNumber(Me.txtTicket.Text.Trim, nTicketLength)
        SearchCriteria.m_szTicketType = ComboBox_TicketType.Text.Trim
        ' USAS enters priority in a free-text box; every other center picks it from a combo.
        If (m_AppData.m_szCenterName = "USAS") Then
            SearchCriteria.m_szTicketPriority = txtTicketPriority.Text.Trim
        Else
            SearchCriteria.m_szTicketPriority = ComboBox_TicketPriority.Text.Trim
        End If
        'END IF
        SearchCriteria.m_szTicketCategory = ComboBox_TicketCategory.Text.Trim
        SearchCriteria.m_szLookup = ComboBoxLookup.Text.Trim
        SearchCriteria.m_szChannel = ComboBox_Channel.Text.Trim
        SearchCriteria.m_szOperator = ComboBox_Operator.Text.Trim

        Select Case m_AppData.m_szCenterName
            Case "USAS"
                ' USAS takes a single member code, checked with HAVE_MEMBER(code, False).
                SearchCriteria.m_szMember = Me.txtMember.Text.Trim
                If SearchCriteria.m_szMember.Length > 0 Then
                    'If the member code does not exist in the member list, then it is likely a new member code situation.
                    'an example of a new member code situation is where user specifies Member Code SOU in the search criteria
                    If Not m_AppData.HAVE_MEMBER(SearchCriteria.m_szMember, False) Then
                        MsgBox("Invalid Member Code", MsgBoxStyle.Information)
                        Return False
                    End If
                End If

            ' NCOC centers accept several member codes separated by spaces, each checked with
            ' HAVE_MEMBER(code, True).
            Case "NCOC", "NCOCC"

                SearchCriteria.m_szMember = Me.txtMember.Text.Trim
                ' One Replace pass can still leave double spaces, so it repeats: "ABC   DEF"
                ' (three spaces) becomes "ABC  DEF", then "ABC DEF". The text is already trimmed,
                ' so no double space sits at index 0.
                While SearchCriteria.m_szMember.IndexOf("  ") > 0
                    SearchCriteria.m_szMember = SearchCriteria.m_szMember.Replace("  ", " ")
                End While

                If SearchCriteria.m_szMember.Length > 0 Then
                    ' Splitting on a single space works only because runs of spaces were collapsed
                    ' above; otherwise empty codes would reach HAVE_MEMBER.
                    Dim arr As String() = SearchCriteria.m_szMember.Split(" ".ToCharArray)
                    ' Codes are checked in the order typed, and the first unknown one is named in
                    ' the message and stops the method.
                    For Each MemberCode As String In arr
                        'If the member code does not exist in the member list, then it is likely a new member code situation.
                        'an example of a new member code situation is where user specifies Member Code SOU in the search criteria
                        If Not m_AppData.HAVE_MEMBER(MemberCode, True) Then
                            MsgBox("Invalid Member Code: " & MemberCode, MsgBoxStyle.Information)
                            Return False
                        End If
                    Next
                End If

            Case Else
                ' Other centers use a member combo: a typed entry has no SelectedItem and is
                ' looked up by text, while a picked CMemberCode supplies its code directly.
                SearchCriteria.m_szMember = String.Empty
                If Me.ComboBox_Member.SelectedItem Is Nothing Then
                    SearchCriteria.m_szMember = Me.ComboBox_Member.Text.Trim
                    If SearchCriteria.m_szMember.Length > 0 Then
                        'If the member code does not exist in the member list, then it is likely a new member code situation.
                        'an example of a new member code situation is where user specifies Member Code SOU in the search criteria
                        If Not m_AppData.HAVE_MEMBER(SearchCriteria.m_szMember, False) Then
                            MsgBox("Invalid Member Code", MsgBoxStyle.Information)
                            Return False
                        End If
                    End If
                Else
                    Dim MemberCode As CMemberCode = Me.ComboBox_Member.SelectedItem
                    SearchCriteria.m_szMember = MemberCode.m_szMemberCode
                End If

        End Select

        'Response Field
        If m_AppData.TicketResponseSearchingEnabled Then

            ' Reset only while response searching is enabled; when it is disabled the earlier
            ' value is left as it was.
            SearchCriteria.m_szResponse = String.Empty
            If Me.ComboBoxResponse.SelectedItem Is Nothing Then
                If Me.ComboBoxResponse.Text.Length > 0 Then
                    SearchCriteria.m_szResponse = Me.ComboBoxResponse.Text.Trim
                    ' A typed abbreviation is valid only if it is a key in the response-type hash;
                    ' a Nothing lookup result is treated as an unknown code.
                    If m_AppData.m_RESPONSE_TYPES_HASH.Item(SearchCriteria.m_szResponse) Is Nothing Then
                        MsgBox("Invalid Response Code", MsgBoxStyle.Information)
                        Return False
                    End If
                End If
            Else
                Dim ResponseType As CResponseType = Me.ComboBoxResponse.SelectedItem
                SearchCriteria.m_szResponse = ResponseType.m_szAbbrev
            End If
        End If

        ' A disabled check box forces False whatever its checked state, so a stale tick never
        ' links response to member.
        If Me.CheckBoxLinkResponseToMember.Enabled Then
            SearchCriteria.m_bLinkResponseToMember = Me.CheckBoxLinkResponseToMember.Checked
        Else
            SearchCriteria.m_bLinkResponseToMember = False
        End If

        'UOB Field
        If ComboBoxUOB.SelectedIndex > 0 Then
            ' Index 0 of the UOB combo means no UOB filter and stores an empty string.
            SearchCriteria.m_szUOB = Me.ComboBoxUOB.Text.Trim
        Else
            SearchCriteria.m_szUOB = ""
        End If
        ' Depth mapping: 0 gives no filter, 1 "Y", 2 "N", 3 "U"; any other index leaves the
        ' earlier value.
        Select Case Me.ComboBoxDepth7ft.SelectedIndex
            Case 0 : SearchCriteria.m_szDepth7ft = String.Empty
            Case 1 : SearchCriteria.m_szDepth7ft = "Y"
            Case 2 : SearchCriteria.m_szDepth7ft = "N"
            Case 3 : SearchCriteria.m_szDepth7ft = "U"
        End Select
        ' The raw combo index is stored as the verified filter, and only while the combo is
        ' enabled; otherwise the earlier value stays.
        If Me.ComboBoxVerified.Enabled Then
            SearchCriteria.m_nVerified = ComboBoxVerified.SelectedIndex
        End If

        'Grids Field
        SearchCriteria.m_szGrids1 = txtGrids1.Text.Trim
        SearchCriteria.m_szGrids2 = txtGrids2.Text.Trim
        SearchCriteria.m_szGrids3 = txtGrids3.Text.Trim
        SearchCriteria.m_szGrids4 = txtGrids4.Text.Trim

        'County Field
        If m_bDropListCountyCombo Then
            ' Drop-list mode stores the selected county item itself; index 0 means no county
            ' filter.
            If Me.ComboBox_County.SelectedIndex > 0 Then
                SearchCriteria.m_COUNTY = Me.ComboBox_County.SelectedItem
            Else
                SearchCriteria.m_COUNTY = Nothing
            End If
        Else
            ' Free-text mode looks the name up with GET_COUNTY; an unknown name stops the search
            ' with a message, and blank text means no county filter.
            Dim szCounty As String
            szCounty = Me.ComboBox_County.Text.Trim
            If szCounty.Length > 0 Then
                SearchCriteria.m_COUNTY = m_AppData.GET_COUNTY(szCounty)
                If SearchCriteria.m_COUNTY Is Nothing Then
                    MsgBox("County Name Not Found!", MsgBoxStyle.Information)
                    Return False
                End If
            Else
                SearchCriteria.m_COUNTY = Nothing
            End If
        End If
        'Place Field
        SearchCriteria.m_szPlace = txtPlace.Text.Trim

        'Subdivision Field
        SearchCriteria.m_szSubdivision = txtSubdivision.Text.Trim

        'Address Field
        SearchCriteria.m_szAddress = txtAddress.Text.Trim

        'Lot Field
        SearchCriteria.m_szLot = txtLot.Text.Trim

        'Street Field
        SearchCriteria.m_szStreet = txtStreet.Text.Trim

        'Cross Streets Fields
        SearchCriteria.m_szCross1 = txtCross1.Text.Trim
        SearchCriteria.m_szCross2 = txtCross2.Text.Trim

        'Company End Caller Fields
        SearchCriteria.m_szCompany = Me.txtCompany.Text.Trim
        ' Only the company phone passes through UnformatPhone; the caller phone below is stored as
        ' typed.
        SearchCriteria.m_szCompanyPhone = HelperFunc.UnformatPhone(Me.txtCompanyPhone.Text.Trim)
        SearchCriteria.m_szCompanyAddress = Me.txtCompanyAddress.Text.Trim
        SearchCriteria.m_szCaller = Me.txtCaller.Text.Trim
        SearchCriteria.m_szCallerType = ComboBox_CallerType.Text.Trim
        SearchCriteria.m_szCallerPhone = txtCallerPhone.Text.Trim

        'Done For Field
        SearchCriteria.m_szDoneFor = Me.txtDoneFor.Text.Trim

        'Work Type Field
        SearchCriteria.m_szWorkType = Me.txtWorkType.Text.Trim

        'Location Field
        SearchCriteria.m_szLocation = Me.txtLocation.Text.Trim

        'Contact Field
        SearchCriteria.m_szContact = txtContact.Text.Trim

        'Header Field
        SearchCriteria.m_szHeader = Me.txtHeader.Text.Trim

        'Remarks Field
        SearchCriteria.m_szRemarks = Me.txtRemarks.Text.Trim

        'Comment Field
        SearchCriteria.m_szComments = Me.txtComments.Text.Trim

        'Extent Field
        SearchCriteria.m_szExtent = txtExtent.Text.Trim

        'Best Time Field
        SearchCriteria.m_szBestTime = txtBestTime.Text.Trim

        'Check Boxes Fields
        '-----------------------------------------------

        Select Case CheckBoxBlasting.CheckState
            ' Tri-state mapping used by every check box below: Checked gives 1, Indeterminate 0
            ' and Unchecked -1.
            Case CheckState.Checked
                SearchCriteria.m_bit_Blasting = 1
            Case CheckState.Indeterminate
                SearchCriteria.m_bit_Blasting = 0
            Case CheckState.Unchecked
                SearchCriteria.m_bit_Blasting = -1
        End Select

        Select Case CheckBoxBoring.CheckState
            Case CheckState.Checked
                SearchCriteria.m_bit_Boring = 1
            Case CheckState.Indeterminate
                SearchCriteria.m_bit_Boring = 0
            Case CheckState.Unchecked
                SearchCriteria.m_bit_Boring = -1
        End Select

        Select Case CheckBoxOnGoing.CheckState
            Case CheckState.Checked
                SearchCriteria.m_bit_On_Going_Job = 1
            Case CheckState.Indeterminate
                SearchCriteria.m_bit_On_Going_Job = 0
            Case CheckState.Unchecked
                SearchCriteria.m_bit_On_Going_Job = -1
        End Select

        Select Case CheckBoxRR.CheckState
            Case CheckState.Checked
                SearchCriteria.m_bit_RR = 1
            Case CheckState.Indeterminate
                SearchCriteria.m_bit_RR = 0
            Case CheckState.Unchecked
                SearchCriteria.m_bit_RR = -1
        End Select

        ' VUPS shows its own meet check box, so the meet value is read from whichever control that
        ' center uses.
        If m_AppData.m_szCenterName = "VUPS" Then
            Select Case CheckBoxMeet_VUPS.CheckState
                Case CheckState.Checked
                    SearchCriteria.m_bit_Meet = 1
                Case CheckState.Indeterminate
                    SearchCriteria.m_bit_Meet = 0
                Case CheckState.Unchecked
                    SearchCriteria.m_bit_Meet = -1
            End Select
        Else
            Select Case CheckBoxMeet.CheckState
                Case CheckState.Checked
                    SearchCriteria.m_bit_Meet = 1
                Case CheckState.Indeterminate
                    SearchCriteria.m_bit_Meet = 0
                Case CheckState.Unchecked
                    SearchCriteria.m_bit_Meet = -1
            End Select
        End If

        Select Case CheckBoxPolygon.CheckState
            Case CheckState.Checked
                SearchCriteria.m_bit_Polygon = 1
            Case CheckState.Indeterminate
                SearchCriteria.m_bit_Polygon = 0
            Case CheckState.Unchecked
                SearchCriteria.m_bit_Polygon = -1
        End Select

        Select Case CheckBoxPreMarked.CheckState
            Case CheckState.Checked
                SearchCriteria.m_bit_Premarked = 1
            Case CheckState.Indeterminate
                SearchCriteria.m_bit_Premarked = 0
            Case CheckState.Unchecked
                SearchCriteria.m_bit_Premarked = -1
        End Select

        ' The column list is rebuilt on each call: the "ticket" and "revision" columns come first,
        ' in GET_TICKET_COLUMNS order, then the checked items' columns.
        SearchCriteria.m_COLUMNS.Clear()
        Dim TicketColumn As CTicketColumn
        For Each TicketColumn In m_AppData.GET_TICKET_COLUMNS
            If TicketColumn.ColumnName = "ticket" Or TicketColumn.ColumnName = "revision" Then
                SearchCriteria.m_COLUMNS.Add(TicketColumn)
            End If
            'END IF
        Next
        ' Each list item's Tag holds the column object to add, taken in the list's display order.
        Dim ItemSet As ListViewItem
        For Each ItemSet In Me.ListViewColumns.Items
            If ItemSet.Checked Then
                SearchCriteria.m_COLUMNS.Add(ItemSet.Tag)
            End If
            'END IF
        Next


        ' True is returned only after every check has passed; an early False leaves the criteria
        ' partly filled from this call.
        Return True 'Sucess
    End Function 'GET_FORM_DATA

    ''' <summary>
    ''' Asks for confirmation and then returns criteria, archive date ranges, the main form's ticket
    ''' list and the controls to their defaults.
    ''' </summary>
    Private Sub btnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnReset.Click
        Dim response As Integer
        response = MsgBox("Reset Search Form To Default?", MsgBoxStyle.OKCancel Or MsgBoxStyle.Question)
        If response = MsgBoxResult.Cancel Then ' User chose Cancel.
            Return
        End If

        ' Resets the criteria against the application's current ticket column set.
        m_SearchCriteria.Clear(m_AppData.GET_TICKET_COLUMNS)

        'Date Fields are initialized to the default values
        '----------------------------------------------
        If m_AppData.DataSource = AppData.SearchDataSource.ArchiveFile Then
            If Me.m_SearchCriteria Is Nothing Then
                Me.m_SearchCriteria = New TicketSearchCriteria(m_AppData.GET_TICKET_COLUMNS)
            End If

            ' For an archive file the default date ranges span the archive's own minimum and
            ' maximum completed and work dates.
            m_SearchCriteria.m_dtCompletedDate_From = m_AppData.ArchiveFile.Min_CompletedDate
            m_SearchCriteria.m_dtCompletedDate_To = m_AppData.ArchiveFile.Max_CompletedDate
            '-----------------------------------
            m_SearchCriteria.m_dtWorkDate_From = m_AppData.ArchiveFile.Min_WorkDate
            m_SearchCriteria.m_dtWorkDate_To = m_AppData.ArchiveFile.Max_WorkDate
        End If

        ' Clears the results shown on the main form; BeginUpdate and EndUpdate keep the ListView
        ' from repainting during the clear.
        If m_Form1 IsNot Nothing Then
            m_Form1.ListViewTickets.BeginUpdate()
            m_Form1.ListViewTickets.Clear()
            m_Form1.ListViewTickets.EndUpdate()
        End If

        ' Runs after the criteria and the results list are reset; focus then returns to the ticket
        ' box for the next search.
        Me.InitControlData()
        Me.txtTicket.Focus()
    End Sub

    Private Sub txtTicket_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTicket.Leave

    End Sub

    Private Sub FormSearch_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' Escape closes the search form.
        If e.KeyCode = Keys.Escape Then
            e.Handled = True
            Close()
        End If
        'END IF
        e.Handled = False
    End Sub

    ''' <summary>
    ''' Choosing a database moves both date ranges into that database's year; index 0 is ignored.
    ''' The year is the text after the first underscore.
    ''' </summary>
    Private Sub ComboBoxDatabase_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxDatabase.SelectedIndexChanged

        If Me.ComboBoxDatabase.SelectedIndex <= 0 Then
            Return
        End If
        Dim szDatabase As String = Me.ComboBoxDatabase.Text.Trim
        Dim nYear As Integer = Integer.Parse(szDatabase.Substring(szDatabase.IndexOf("_") + 1))

        ' Both ends must already fall in the chosen year, or the whole range is replaced: picking
        ' "..._2012" with completed dates 2011-06-01 to 2012-02-01 gives 2012-01-01 00:00:00 to
        ' 2012-12-31 23:59:59.
        If Me.DateTimePicker_Completed_FROM.Value.Year <> nYear Or Me.DateTimePicker_Completed_TO.Value.Year <> nYear Then
            Me.DateTimePicker_Completed_FROM.Value = New DateTime(nYear, 1, 1)
            Me.DateTimePicker_Completed_TO.Value = New DateTime(nYear, 12, 31, 23, 59, 59)
        End If

        If Me.DateTimePicker_WorkDate_FROM.Value.Year <> nYear Or Me.DateTimePicker_WorkDate_TO.Value.Year <> nYear Then
            Me.DateTimePicker_WorkDate_FROM.Value = New DateTime(nYear, 1, 1)
            Me.DateTimePicker_WorkDate_TO.Value = New DateTime(nYear, 12, 31, 23, 59, 59)
        End If

    End Sub

    Private Sub txtTicket_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTicket.TextChanged

        ' When this option is on, typing a ticket number turns off both date filters; clearing the
        ' box turns only the completed-date filter back on.
        If m_bTicketNumberClearDates Then
            If Me.txtTicket.Text.Trim.Length > 0 Then
                Me.CheckBox_Completed.Checked = False
                Me.CheckBox_WorkDate.Checked = False
            Else
                Me.CheckBox_Completed.Checked = True
            End If

        End If
        'If m_bTicketNumberClearDates
    End Sub

    Private Sub FormSearch_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Activated
        ' Only the first activation moves focus to the ticket box; clearing the flag here also
        ' enables the date-clamping handlers below.
        If Me.m_bInitialActivation Then
            Me.m_bInitialActivation = False
            Me.txtTicket.Focus()
        End If

    End Sub


#Region "COMPLETED DATE SELECTION CONTROLS"
    ''' <summary>
    ''' Keeps the completed range valid after the To date changes, only for main-server searches and
    ''' only after the first activation.
    ''' </summary>
    Private Sub DateTimePicker_Completed_TO_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker_Completed_TO.LostFocus
        If m_AppData Is Nothing Then
            Return
        End If
        If m_bInitialActivation Then
            'The control initialization was incomplete
            Return
        End If
        If m_AppData.DataSource <> AppData.SearchDataSource.MainServer Then
            Return
        End If

        ' The range may cover m_nMaxSearchDays calendar days counting both ends, so the offset is
        ' one less.
        Dim nLimit As Integer = m_nMaxSearchDays - 1

        Dim dt_from, dt_to As Date
        dt_from = DateTimePicker_Completed_FROM.Value
        dt_to = DateTimePicker_Completed_TO.Value
        ' A To date before From pulls From back to midnight of To's day; a range that is too long
        ' moves From forward. With m_nMaxSearchDays = 31 and To on March 31, From can be no
        ' earlier than March 1 00:00:00.
        If dt_to < dt_from Then
            DateTimePicker_Completed_FROM.Value = New DateTime(dt_to.Year, dt_to.Month, dt_to.Day, 0, 0, 0)
        Else
            If dt_from < dt_to.AddDays(-nLimit) Then
                dt_from = dt_to.AddDays(-nLimit)
                DateTimePicker_Completed_FROM.Value = New DateTime(dt_from.Year, dt_from.Month, dt_from.Day, 0, 0, 0)
            End If
            'END IF
        End If 'END IF

    End Sub

    ''' <summary>
    ''' Mirror of the To handler: the From date stays fixed and To is moved.
    ''' </summary>
    Private Sub DateTimePicker_Completed_FROM_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker_Completed_FROM.LostFocus
        If m_AppData Is Nothing Then
            Return
        End If
        If m_bInitialActivation Then
            'The control initialization was incomplete
            Return
        End If
        If m_AppData.DataSource <> AppData.SearchDataSource.MainServer Then
            Return
        End If

        Dim nLimit As Integer = m_nMaxSearchDays - 1

        Dim dt_from, dt_to As Date
        dt_from = DateTimePicker_Completed_FROM.Value
        dt_to = DateTimePicker_Completed_TO.Value
        ' A From date after To pushes To to 23:59:59 on From's day; otherwise To is capped at From
        ' plus m_nMaxSearchDays - 1 days, also at 23:59:59, so the last day is fully covered.
        If dt_from > dt_to Then
            DateTimePicker_Completed_TO.Value = New DateTime(dt_from.Year, dt_from.Month, dt_from.Day, 23, 59, 59)
        Else
            If dt_to > dt_from.AddDays(nLimit) Then
                dt_to = dt_from.AddDays(nLimit)
                DateTimePicker_Completed_TO.Value = New DateTime(dt_to.Year, dt_to.Month, dt_to.Day, 23, 59, 59)
            End If
            'END IF
        End If 'END IF
    End Sub
#End Region 'COMPLETED DATE SELECTION CONTROLS

#Region "WORK DATE SELECTION CONTROLS"
    ''' <summary>
    ''' Same clamping as the completed To handler, applied to the work-date pickers.
    ''' </summary>
    Private Sub DateTimePicker_WorkDate_TO_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker_WorkDate_TO.LostFocus
        If m_AppData Is Nothing Then
            Return
        End If
        If m_bInitialActivation Then
            'The control initialization was incomplete
            Return
        End If
        If m_AppData.DataSource <> AppData.SearchDataSource.MainServer Then
            Return
        End If

        Dim nLimit As Integer = m_nMaxSearchDays - 1

        Dim dt_from, dt_to As Date
        dt_from = DateTimePicker_WorkDate_FROM.Value
        dt_to = DateTimePicker_WorkDate_TO.Value
        If dt_to < dt_from Then
            DateTimePicker_WorkDate_FROM.Value = New DateTime(dt_to.Year, dt_to.Month, dt_to.Day, 0, 0, 0)
        Else
            If dt_from < dt_to.AddDays(-nLimit) Then
                dt_from = dt_to.AddDays(-nLimit)
                DateTimePicker_WorkDate_FROM.Value = New DateTime(dt_from.Year, dt_from.Month, dt_from.Day, 0, 0, 0)
            End If
            'END IF
        End If 'END IF
    End Sub

    ''' <summary>
    ''' Same clamping as the completed From handler, applied to the work-date pickers.
    ''' </summary>
    Private Sub DateTimePicker_WorkDate_FROM_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles DateTimePicker_WorkDate_FROM.LostFocus
        If m_AppData Is Nothing Then
            Return
        End If
        If m_bInitialActivation Then
            'The control initialization was incomplete
            Return
        End If
        If m_AppData.DataSource <> AppData.SearchDataSource.MainServer Then
            Return
        End If

        Dim nLimit As Integer = m_nMaxSearchDays - 1

        Dim dt_from, dt_to As Date
        dt_from = DateTimePicker_WorkDate_FROM.Value
        dt_to = DateTimePicker_WorkDate_TO.Value
        If dt_from > dt_to Then
            DateTimePicker_WorkDate_TO.Value = New DateTime(dt_from.Year, dt_from.Month, dt_from.Day, 23, 59, 59)
        Else
            If dt_to > dt_from.AddDays(nLimit) Then
                dt_to = dt_from.AddDays(nLimit)
                DateTimePicker_WorkDate_TO.Value = New DateTime(dt_to.Year, dt_to.Month, dt_to.Day, 23, 59, 59)
            End If
            'END IF
        End If 'END IF
    End Sub

#End Region 'WORK DATE SELECTION CONTROLS

    ''' <summary>
    ''' Both a pick from the list and typed text refresh the UI, so a typed response code updates
    ''' the form as a pick would.
    ''' </summary>
    Private Sub ComboBoxResponse_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBoxResponse.SelectedIndexChanged
        Me.UpdateUI()
    End Sub

    Private Sub ComboBoxResponse_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ComboBoxResponse.TextChanged
        UpdateUI()
    End Sub

    ''' <summary>
    ''' In free-text county mode, checks the name when the combo loses focus; drop-list mode needs
    ''' no check.
    ''' </summary>
    Private Sub ComboBox_County_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ComboBox_County.Validating
        If Not m_bDropListCountyCombo Then
            Dim szCounty As String = Me.ComboBox_County.Text.Trim.ToUpper
            If szCounty.Length > 0 Then
                Dim County As CCounty = m_AppData.GET_COUNTY(szCounty)
                If County Is Nothing Then
                    MsgBox("Unknown County", MsgBoxStyle.Information)
                    ' Cancelling the Validating event keeps focus in the county box until the name
                    ' is fixed or cleared.
                    e.Cancel = True
                    Return
                End If
                ' Replaces the typed text with the county's own name, so GET_FORM_DATA later looks
                ' up the canonical spelling.
                ComboBox_County.Text = County.m_szCOUNTY
            End If
            'END IF
        End If
        'END IF
    End Sub

End Class 'FormSearch
