' Partial form logic for picking which result columns are shown and which members a search covers.
' The three link labels set the column list's check boxes to none, all, or each column's default.
' The member picker passes the member text box contents to FormSearchMembers and copies the result
' back only on OK. Changes to the member combo or text box call UpdateUI, which keeps the rest of
' the form in step.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Security.Cryptography

Partial Public Class FormSearch : Inherits System.Windows.Forms.Form

	Private Sub Panel_BOTTOM_CHECKS_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel_BOTTOM_CHECKS.Paint
		' Draws a 4-pixel black bar down the left edge, from y=3 to two pixels past the check box
		' position, only when more than one check box is shown and that position is below the top.
		If (m_nCheckBoxesVisible > 1) And (m_ptCheckBoxPosition.Y > 0) Then
			Using pen As New Pen(Color.Black, 4)
				e.Graphics.DrawLine(pen, 0, 3, 0, m_ptCheckBoxPosition.Y + 2)
			End Using
		End If
	End Sub

	Private Sub LinkLabel_Columns_Check_None_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel_Columns_Check_None.LinkClicked
		For Each it As ListViewItem In Me.ListViewColumns.Items
			it.Checked = False
		Next
	End Sub

	Private Sub LinkLabel_Columns_Check_All_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel_Columns_Check_All.LinkClicked
		For Each it As ListViewItem In Me.ListViewColumns.Items
			it.Checked = True
		Next
	End Sub

	Private Sub LinkLabel_Columns_Check_Default_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkLabel_Columns_Check_Default.LinkClicked
		Dim tc As CTicketColumn
		For Each it As ListViewItem In Me.ListViewColumns.Items
			' Each item's Tag is expected to hold the CTicketColumn it represents, which decides
			' whether the column is checked by default.
			tc = it.Tag
			it.Checked = tc.IsDefault()
		Next
	End Sub

#Region "MEMBERS"

	Private Sub ButtonSelectMembers_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonSelectMembers.Click
		' The dialog receives the app data and the current member text before it loads, because
		' its Load handler reads both.
		Dim MembersForm As New FormSearchMembers
		MembersForm.m_AppData = Me.m_AppData
		MembersForm.m_szMembers = Me.txtMember.Text
		If (MembersForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
			' A cancelled dialog leaves the text box unchanged.
			Me.txtMember.Text = MembersForm.m_szMembers
		End If
		' A modal dialog is not disposed when it closes, so it is released here.
		MembersForm.Dispose() : MembersForm = Nothing
	End Sub

	Private Sub ComboBox_Member_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ComboBox_Member.SelectedIndexChanged
		UpdateUI()
	End Sub

	Private Sub txtMember_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtMember.TextChanged
		UpdateUI()
	End Sub

#End Region

End Class
