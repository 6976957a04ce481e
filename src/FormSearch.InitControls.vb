' Sets up the ticket search form when it loads, adjusting its controls for the data source, the
' configured center name and the user's access. The Load handler fixes the title and the
' maximum-days value, then calls InitControls and InitControlData, then UpdateUI. InitControls
' shows, hides, moves and fills the controls for each center. It also builds the bottom checkbox
' column, stacks the bottom panels and fills the result-column list. UpdateUI runs last because it
' reads the text the earlier steps leave in the response and member controls. Most branches read
' m_AppData, which the form shares with its other parts.
Partial Public Class FormSearch
    Inherits System.Windows.Forms.Form

    Private Sub FormSearch_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The day limit is copied first because the main-server title and header text below both
        ' show it.
        Me.m_nMaxSearchDays = m_AppData.MaxSearchDays
        ' Only the main-server source shows the center name and the day limit; the other two
        ' sources get fixed titles.
        Select Case m_AppData.DataSource
            Case AppData.SearchDataSource.MainServer
                Me.Text = String.Format("TICKET SEARCH - [{0}] - Limit {1} Days", m_AppData.m_szCenterName, Me.m_nMaxSearchDays)
                ' The limit is appended to the header text already on the label rather than
                ' replacing it.
                Me.Label_Header.Text = String.Format("{0}  Maximum number of days per search is {1}", Me.Label_Header.Text, Me.m_nMaxSearchDays)

            Case AppData.SearchDataSource.LongTermServer
                Me.Text = "TICKET SEARCH   [Long-Term Server]"

            Case AppData.SearchDataSource.ArchiveFile
                Me.Text = "TICKET SEARCH   [Archive File]"
        End Select

        ' The flag cleared here is read by InitControls when the county combo is filled, so it has
        ' to be set before that call.
        If m_AppData.m_szDefaultState = "VA" Then
            m_bDropListCountyCombo = False
        End If
        InitControls()
        InitControlData()
        ' The search tab is selected only after the controls are configured, so the first page
        ' shown already has its final layout.
        Me.TabControl1.SelectedTab = Me.TabPage_SEARCH
        UpdateUI()

    End Sub
    ''' <summary>
    ''' Enables the link-response-to-member checkbox only when both a response and a member are
    ''' entered. The member value is read from whichever member control is visible, because some
    ''' centers swap ComboBox_Member for txtMember.
    ''' </summary>
    Private Sub UpdateUI()


        If m_AppData.TicketResponseSearchingEnabled Then
            If Me.ComboBox_Member.Visible Then
                Me.CheckBoxLinkResponseToMember.Enabled = (ComboBoxResponse.Text.Trim.Length > 0 AndAlso ComboBox_Member.Text.Trim.Length > 0)
            Else
                Me.CheckBoxLinkResponseToMember.Enabled = (ComboBoxResponse.Text.Trim.Length > 0 AndAlso txtMember.Text.Trim.Length > 0)
            End If
        Else
            ' The response controls stay disabled while response searching is off. A separate flag
            ' decides whether they are also hidden or left visible but greyed.
            Me.LabelResponse.Enabled = False
            Me.ComboBoxResponse.Enabled = False
            Me.CheckBoxLinkResponseToMember.Enabled = False
            If Not m_AppData.m_bTicketResponseSearching Then
                Me.LabelResponse.Visible = False
                Me.ComboBoxResponse.Visible = False
                Me.CheckBoxLinkResponseToMember.Visible = False
            End If
        End If
    End Sub
    Private Sub InitControls()
        Dim dc As CTicketColumn
        ' When the source is not an archive file and the Tickets table has no work_date index, the
        ' Completed box is forced on and locked.
        If m_AppData.DataSource <> AppData.SearchDataSource.ArchiveFile AndAlso Not m_AppData.HAVE_DB_INDEX("Tickets", "work_date") Then
            Me.CheckBox_Completed.Checked = True
            Me.CheckBox_Completed.Enabled = False
        End If
        ' Center-specific layout. Hidden combos are replaced by text boxes moved to the combo's
        ' position, so the freed slot is reused.
        Select Case m_AppData.m_szCenterName
            Case "USAS"
                Label_PLACE.Text = "City"
                Label_CATEGORY.Visible = False
                Label_CATEGORY.Enabled = False
                ComboBox_TicketCategory.Visible = False
                ComboBox_TicketCategory.Enabled = False
                ComboBox_TicketPriority.Enabled = False
                ComboBox_TicketPriority.Visible = False
                Me.txtTicketPriority.Visible = True
                txtTicketPriority.Enabled = True
                Me.txtTicketPriority.Location = ComboBox_TicketPriority.Location
                ComboBox_Member.Enabled = False
                ComboBox_Member.Visible = False
                Me.txtMember.Visible = True
                txtMember.Enabled = True
                Me.txtMember.Location = ComboBox_Member.Location
                ' Because this uses Or, both conditions are always evaluated. Either one hides the
                ' channel, operator and verified controls.
                If m_AppData.IsWebUser Or m_AppData.m_szUserIngroup.ToUpper.StartsWith("WEB") Then
                    ComboBox_Channel.Enabled = False
                    ComboBox_Channel.Visible = False
                    Label1.Enabled = False
                    Label1.Visible = False
                    Label2.Visible = False
                    ComboBox_Operator.Enabled = False
                    ComboBox_Operator.Visible = False
                    Me.LabelVerified.Visible = False
                    Me.ComboBoxVerified.Enabled = False
                    Me.ComboBoxVerified.Visible = False

                End If

                Me.LabelRemarks.Visible = False
                Me.txtRemarks.Visible = False

            Case "NCOC", "NCOCC"
                Me.ComboBox_Member.Enabled = False
                Me.ComboBox_Member.Visible = False
                Me.txtMember.Visible = True
                Me.txtMember.Enabled = True
                Me.txtMember.Location = Me.ComboBox_Member.Location
                Me.LabelMember.Text = "Member(s)"
                With LabelUOB
                    ' This moves LabelUOB onto LabelVerified's column. For example, Left 300 and
                    ' LabelVerified.Left 200 gives 300 + (200 - 300) = 200.
                    .Left = .Left + (Me.LabelVerified.Left - Me.LabelUOB.Left)
                End With
                Me.ComboBoxUOB.Left = ComboBoxVerified.Left
                With txtMember
                    ' The member box is widened so it can take several members, up to 80
                    ' characters. The select button then sits 6 pixels past its right edge, on the
                    ' same top line.
                    .Width += 176
                End With
                Me.txtMember.MaxLength = 80
                Me.ButtonSelectMembers.Visible = True
                Me.ButtonSelectMembers.Enabled = True
                Me.ButtonSelectMembers.Left = txtMember.Left + txtMember.Width + 6
                Me.ButtonSelectMembers.Top = txtMember.Top
        End Select

        ' The verified filter is shown only for these two center names, and its three choices are
        ' added only here, so other centers get an empty, hidden combo.
        If m_AppData.m_szCenterName = "USAS" Or m_AppData.m_szCenterName = "UTAH" Then


            Me.ComboBoxVerified.Enabled = True
            Me.ComboBoxVerified.Visible = True
            Me.LabelVerified.Visible = True

            Me.ComboBoxVerified.Items.Add("<Any>")
            Me.ComboBoxVerified.Items.Add("Not Verified")
            Me.ComboBoxVerified.Items.Add("Verified")
        Else
            Me.ComboBoxVerified.Enabled = False
            Me.ComboBoxVerified.Visible = False
            Me.LabelVerified.Visible = False
        End If
        ' StartsWith covers both center names handled in the member branch above, keeping the UOB
        ' filter for them alone.
        If Not m_AppData.m_szCenterName.StartsWith("NCOC") Then
            Me.LabelUOB.Visible = False
            Me.ComboBoxUOB.Visible = False
            Me.ComboBoxUOB.Enabled = False
        End If
        If m_AppData.m_szCenterName = "OUPS" Then
            Me.Label19.Enabled = False
            Me.Label19.Visible = False
            Me.txtHeader.Enabled = False
            Me.txtHeader.Visible = False
        End If

        If m_AppData.m_szCenterName <> "UTAH" Then
            Me.txtLot.Enabled = False
            Me.txtLot.Visible = False
            Me.Label_Lot.Enabled = False
            Me.Label_Lot.Visible = False
            ' Every center except the one named here also loses the help tab, not just the lot
            ' field.
            Me.TabControl1.TabPages.Remove(Me.TabPage_HELP)
        End If
        If m_AppData.m_szCenterName <> "JULIE" Then
            Me.Label_Depth.Visible = False
            Me.Label_Depth.Enabled = False
            Me.ComboBoxDepth7ft.Enabled = False
            Me.ComboBoxDepth7ft.Visible = False
        End If
        If m_AppData.m_szCenterName = "UTAH" Then
            Me.LabelContact.Text = "Field Contact"
        End If

        ' The comments field follows the same setting that later removes the comments column from
        ' the column list.
        Me.Label_Comments.Visible = m_AppData.CommentsTabVisible
        Me.txtComments.Visible = m_AppData.CommentsTabVisible
        Me.txtComments.Enabled = m_AppData.CommentsTabVisible

        If m_AppData.m_szCenterName = "JULIE" Then
            Me.Label_Extent.Visible = True
            Me.txtExtent.Visible = True
            Me.txtExtent.Enabled = True

        Else
            Me.Label_Extent.Visible = False
            Me.txtExtent.Visible = False
            Me.txtExtent.Enabled = False
        End If

        Me.ComboBoxMaxRows.Items.Add("Limit 500")
        Me.ComboBoxMaxRows.Items.Add("Limit 1,000")
        Me.ComboBoxMaxRows.Items.Add("Limit 2,500")
        Me.ComboBoxMaxRows.Items.Add("Limit 5,000")
        ' One center gets an extra, larger row limit as the fifth item; all others have four
        ' items.
        If m_AppData.m_szCenterName = "USAS" Then
            Me.ComboBoxMaxRows.Items.Add("Limit 10,000")
        End If

        ' For the long-term source, the database combo lists <Auto Select> and then only databases
        ' whose year is at or after a cutoff.
        If m_AppData.DataSource = AppData.SearchDataSource.LongTermServer Then

            ComboBoxDatabase.Items.Add("<Auto Select>")


            Dim dblimit_year As Integer = 1995
            ' A positive retention period moves the cutoff to the year of today minus that many
            ' days. Zero or negative keeps the default year.
            If m_AppData.m_nLongTermRetentionDays > 0 Then
                Dim dt As DateTime = DateTime.Now
                Dim span As New TimeSpan(m_AppData.m_nLongTermRetentionDays, 0, 0, 0)
                Dim newdate As DateTime = dt.Subtract(span)
                dblimit_year = newdate.Year
            End If

            ' For one center with this setting, a fixed year replaces any cutoff computed from
            ' retention.
            If (m_AppData.m_szCenterName = "OUPS" AndAlso Me.m_AppData.GetLimitLTSearchForNewtin) Then
                dblimit_year = 2008
            End If
            For Each dbname As String In m_AppData.m_LTS_DATABASES
                ' The year is the text after the first underscore. A name with no underscore gives
                ' IndexOf -1, so Substring(0) returns the whole name. Integer.Parse throws if the
                ' text is not a number.
                Dim si_year As String = dbname.Substring(dbname.IndexOf("_") + 1)
                If Integer.Parse(si_year) >= dblimit_year Then
                    ComboBoxDatabase.Items.Add(dbname)
                End If
            Next

        Else
            ComboBoxDatabase.Enabled = False
            ComboBoxDatabase.Visible = False
            Label_Database.Visible = False

        End If
        ' The list variable is reused for each lookup below, so each loop reads the list fetched
        ' just before it.
        Dim list As ArrayList = m_AppData.GET_TICKET_TYPES
        For Each tt As CTicketType In list
            Me.ComboBox_TicketType.Items.Add(tt)
        Next


        ' The first test is a prefix match, so any center name starting with it gets the lookup
        ' filter; the second is an exact match.
        If (m_AppData.m_szCenterName.StartsWith("JULIE")) Or (m_AppData.m_szCenterName = "UTAH") Then

            list = m_AppData.GET_TICKET_LOOKUPS
            For Each szLookup As String In list
                Me.ComboBoxLookup.Items.Add(szLookup)
            Next
        Else
            Me.LabelLookup.Visible = False
            Me.ComboBoxLookup.Visible = False
            Me.ComboBoxLookup.Enabled = False
        End If

        list = m_AppData.GET_TICKET_PRIORITIES
        For Each tp As CTicketPriority In list
            Me.ComboBox_TicketPriority.Items.Add(tp)
        Next
        list = m_AppData.GET_TICKET_CATEGORIES
        For Each tc As CTicketCategory In list
            Me.ComboBox_TicketCategory.Items.Add(tc)
        Next
        If m_AppData.m_szCenterName <> "USAS" Then


            list = m_AppData.GET_USER_CHANNELS
            If m_AppData.m_szCenterName = "UTAH" Then
                ' Three channel codes are added to the fetched list if absent, then the whole list
                ' is sorted. The channel combo therefore shows them in sorted order with the rest.
                If Not list.Contains("ITE") Then
                    list.Add("ITE")
                End If
                If Not list.Contains("OTR") Then
                    list.Add("OTR")
                End If
                If Not list.Contains("DUP") Then
                    list.Add("DUP")
                End If
                list.Sort()
            End If
            For Each szChannel As String In list
                Me.ComboBox_Channel.Items.Add(szChannel)
            Next

        End If

        If m_AppData.m_szCenterName <> "USAS" Then
            list = m_AppData.GET_USER_OPERATORS
            For Each szOperator As String In list
                Me.ComboBox_Operator.Items.Add(szOperator)
            Next

        End If
        ' Members are listed only with full access or a non-empty user member list. With an empty
        ' user list every code is added; otherwise only codes whose id is in it. With neither, the
        ' combo stays empty.
        If m_AppData.m_bMemberAccess_FULL Or m_AppData.m_USER_MEMBERS.Count > 0 Then
            '-- restricting members to this users member list only
            list = m_AppData.GET_MEMBER_CODES_ARRAY()
            For Each smc As CMemberCode In list
                If (m_AppData.m_USER_MEMBERS.Count = 0) OrElse m_AppData.m_USER_MEMBERS.Contains(smc.m_nMemberID) Then
                    Me.ComboBox_Member.Items.Add(smc)
                End If
            Next
        End If
        If m_AppData.TicketResponseSearchingEnabled Then
            For Each rt As CResponseType In m_AppData.m_RESPONSE_TYPES
                Me.ComboBoxResponse.Items.Add(rt)
            Next
        End If

        ' These fixed choices are added whatever the center, even when the combos were hidden
        ' above.
        Me.ComboBoxUOB.Items.Add("<Any>")
        Me.ComboBoxUOB.Items.Add("U")
        Me.ComboBoxUOB.Items.Add("O")
        Me.ComboBoxUOB.Items.Add("B")

        Me.ComboBoxDepth7ft.Items.Add("<Any>")
        Me.ComboBoxDepth7ft.Items.Add("YES")
        Me.ComboBoxDepth7ft.Items.Add("NO")
        Me.ComboBoxDepth7ft.Items.Add("UNSURE")

        If m_AppData.m_szCenterName = "JULIE" Then
            Me.Label_BestTime.Text = "Callback"

        Else

            Me.Label_BestTime.Visible = False
            Me.Label_BestTime.Enabled = False

            Me.txtBestTime.Visible = False
            Me.txtBestTime.Enabled = False
        End If


        list = m_AppData.GET_COUNTIES()
        ' In drop-list mode, a blank first item allows no county and the items are county objects.
        ' Otherwise the combo becomes editable and holds only the county name strings.
        If m_bDropListCountyCombo Then
            Me.ComboBox_County.Items.Add("")
            For Each County As CCounty In list
                Me.ComboBox_County.Items.Add(County)
            Next
        Else
            Me.ComboBox_County.DropDownStyle = ComboBoxStyle.DropDown
            For Each County As CCounty In list
                Me.ComboBox_County.Items.Add(County.m_szCOUNTY)
            Next
        End If


        list = m_AppData.GET_CALLER_TYPES
        For Each CallerType As CCallerType In list
            Me.ComboBox_CallerType.Items.Add(CallerType)
        Next

        ' Every bottom checkbox is first hidden and disabled; the Select below turns on only those
        ' each center uses.
        Me.CheckBoxBlasting.Visible = False
        Me.CheckBoxBlasting.Enabled = False
        Me.CheckBoxBoring.Visible = False
        Me.CheckBoxBoring.Enabled = False
        Me.CheckBoxOnGoing.Visible = False
        Me.CheckBoxOnGoing.Enabled = False
        Me.CheckBoxRR.Visible = False
        Me.CheckBoxRR.Enabled = False
        Me.CheckBoxMeet.Visible = False
        Me.CheckBoxMeet.Enabled = False
        Me.CheckBoxMeet_VUPS.Visible = False
        Me.CheckBoxMeet_VUPS.Enabled = False
        Me.CheckBoxPolygon.Visible = False
        Me.CheckBoxPolygon.Enabled = False
        Me.CheckBoxPreMarked.Visible = False
        Me.CheckBoxPreMarked.Enabled = False
        Select Case m_AppData.m_szCenterName
            Case "MISDIG", "MISSDIG"
                Me.CheckBoxBoring.Visible = True
                CheckBoxBoring.Enabled = True
                Me.CheckBoxOnGoing.Visible = True
                CheckBoxOnGoing.Enabled = True
                Me.CheckBoxRR.Visible = True
                Me.CheckBoxRR.Enabled = True
                Me.CheckBoxMeet.Visible = True
                Me.CheckBoxMeet.Enabled = True
            Case "VUPS"
                Me.CheckBoxBlasting.Visible = True
                Me.CheckBoxBlasting.Enabled = True
                Me.CheckBoxBoring.Visible = True
                Me.CheckBoxBoring.Enabled = True
                Me.CheckBoxMeet_VUPS.Visible = True
                Me.CheckBoxMeet_VUPS.Enabled = True
            Case "UTAH"

                Me.CheckBoxMeet.Visible = True
                Me.CheckBoxMeet.Enabled = True

            Case "JULIE"
                If m_AppData.m_szUserIngroup.ToUpper.StartsWith("ADMIN") Then
                    Me.CheckBoxPolygon.Visible = True
                    Me.CheckBoxPolygon.Enabled = True
                End If

                Me.CheckBoxBoring.Visible = True
                Me.CheckBoxBoring.Enabled = True

                Me.CheckBoxPreMarked.Visible = True
                Me.CheckBoxPreMarked.Enabled = True

        End Select

        ' Enabled checkboxes in the bottom panel are stacked from (8, 0), each placed its height
        ' plus 2 below the last. Three boxes 17 high land at Y 0, 19 and 38. The count of those
        ' placed is kept in m_nCheckBoxesVisible.
        Me.m_nCheckBoxesVisible = 0
        Me.m_ptCheckBoxPosition = New Point(8, 0)
        For Each cb As System.Windows.Forms.CheckBox In Me.Panel_BOTTOM_CHECKS.Controls
            If cb.Enabled Then
                m_nCheckBoxesVisible = m_nCheckBoxesVisible + 1
                cb.Location = m_ptCheckBoxPosition
                m_ptCheckBoxPosition.Y += cb.Height + 2
            End If
        Next

        Me.Panel_RESPONSE.BackColor = System.Drawing.SystemColors.Control
        Me.Panel_GRIDS.BackColor = System.Drawing.SystemColors.Control
        Me.Panel_BOTTOM_FIELDS.BackColor = System.Drawing.SystemColors.Control
        Me.Panel_BOTTOM_CHECKS.BackColor = System.Drawing.SystemColors.Control

        ' The panels are stacked from the response panel's position. When response searching is
        ' off, that panel is hidden and the grids panel takes its place.
        Dim ptPosition_bottom_field_grid As Point = Me.Panel_RESPONSE.Location
        If Not Me.m_AppData.TicketResponseSearchingEnabled Then
            Me.Panel_RESPONSE.Visible = False
            Me.Panel_RESPONSE.Enabled = False
        Else
            ptPosition_bottom_field_grid.Y += Me.Panel_RESPONSE.Height
        End If
        Me.Panel_GRIDS.Location = ptPosition_bottom_field_grid
        ptPosition_bottom_field_grid.Y += Me.Panel_GRIDS.Height
        Me.Panel_BOTTOM_FIELDS.Location = ptPosition_bottom_field_grid
        ptPosition_bottom_field_grid.Y += Me.Panel_BOTTOM_FIELDS.Height


        ' Fills the column chooser, skipping ticket and revision. The comments column is left out
        ' when the comments tab is hidden.
        list = m_AppData.GET_TICKET_COLUMNS

        For Each dc In list
            If dc.ColumnName = "ticket" Or dc.ColumnName = "revision" Then
                Continue For
            End If
            Dim OK_TO_ADD As Boolean = True
            If dc.ColumnName.ToLower = "comments" AndAlso Not m_AppData.CommentsTabVisible Then
                OK_TO_ADD = False
            End If
            If OK_TO_ADD Then
                Dim item As ListViewItem = Me.ListViewColumns.Items.Add(dc.ToString)
                ' The Tag keeps the column object, so other code can get the column back from a
                ' list item.
                item.Tag = dc
                ' Without a saved column order, each column's default flag decides its check. With
                ' one, a column is checked only if the saved order contains its name.
                If Not m_AppData.m_SearchWindowColumnOrder.HaveData Then
                    item.Checked = dc.IsDefault
                Else
                    item.Checked = m_AppData.m_SearchWindowColumnOrder.HaveColumn(dc.ColumnName)
                End If
            End If
        Next
    End Sub


End Class
