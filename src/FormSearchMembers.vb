' Dialog that lets the user tick member codes and returns them as one space-separated, sorted
' string in m_szMembers. The caller sets m_AppData and m_szMembers before showing it. Load then
' checks the listed codes that the incoming string names. The check handler rebuilds the string
' after each change, and the caller reads it after OK.
Imports System.Data.SqlClient
Imports System.Math
Imports System.Text

Public Class FormSearchMembers : Inherits System.Windows.Forms.Form

	Public m_AppData As AppData = Nothing
	Public m_szMembers As String = String.Empty
	''' <summary>
	''' Stays True while Load checks items, so ItemCheck does not rebuild the string during setup.
	''' </summary>
	Public m_bInit As Boolean = True

	Private Sub FormSearchMembers_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		m_szMembers = m_szMembers.Trim
		' Repeated spaces are collapsed so that Split yields no empty entries between codes.
		While (m_szMembers.IndexOf("  ") >= 0)
			m_szMembers = m_szMembers.Replace("  ", " ")
		End While

		Dim aItems As String() = m_szMembers.Split(" ".ToCharArray())
		Dim sbItems As New System.Text.StringBuilder
		For Each szItem As String In aItems
			If (m_AppData.HAVE_MEMBER(szItem, True)) Then
				' Brackets make the later match exact, so a code "AB" does not match inside
				' "[ABC]".
				sbItems.Append("[" & szItem & "]")
			End If
		Next
		Dim szSearch As String = sbItems.ToString()

		Dim aMembers As System.Collections.ArrayList = m_AppData.GET_MEMBER_CODES_ARRAY()
		For Each oMemberCode As CMemberCode In aMembers
			' An empty user-member list means every member code is listed.
			If (m_AppData.m_USER_MEMBERS.Count = 0) OrElse (m_AppData.m_USER_MEMBERS.Contains(oMemberCode.m_nMemberID)) Then
				Dim oItem As ListViewItem = Me.ListViewMembers.Items.Add(oMemberCode.m_szMemberCode)
				If (szSearch.IndexOf("[" & oMemberCode.m_szMemberCode & "]") >= 0) Then oItem.Checked = True
				oItem.Tag = oMemberCode
			End If
		Next

		' The string is rebuilt from the checked items, so codes that are not listed are dropped
		' and the order becomes sorted.
		Dim aSel As New System.Collections.ArrayList
		For Each oItem As ListViewItem In ListViewMembers.Items
			If (oItem.Checked) Then aSel.Add(oItem.Text)
		Next
		aSel.Sort()
		m_szMembers = Join(aSel.ToArray, " ")
		Me.txtMembers.Text = m_szMembers

		Me.m_bInit = False
	End Sub

	Private Sub ListViewMembers_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles ListViewMembers.ItemCheck
		' ItemCheck fires before the new state applies, so the changed item's state comes from
		' e.NewValue and the other items' from Checked. For example, with "B" checked and "A"
		' being ticked, the result is "A B".
		If Me.m_bInit = True Then Exit Sub
		Dim aSel As New System.Collections.ArrayList
		For I As Integer = 0 To Me.ListViewMembers.Items.Count - 1
			If (I = e.Index) Then
				If (e.NewValue = CheckState.Checked) Then aSel.Add(ListViewMembers.Items(I).Text)
			Else
				If (ListViewMembers.Items(I).Checked) Then aSel.Add(ListViewMembers.Items(I).Text)
			End If
		Next
		aSel.Sort()
		m_szMembers = Join(aSel.ToArray, " ")
		Me.txtMembers.Text = m_szMembers
	End Sub

End Class
