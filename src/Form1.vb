Public Class Form1 : Inherits System.Windows.Forms.Form

	Public m_AppData As AppData = Nothing
	''' <summary>
	''' The same criteria every time, so the search form opens again with the last search.
	''' </summary>
	Public m_SearchCriteria As TicketSearchCriteria = Nothing

	''' <summary>
	''' The DataSet menu gets an item for each table of the data file.
	''' </summary>
	Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		For Each table As DataTable In m_AppData.m_DATASET.Tables
			Me.MenuItemDataSet.MenuItems.Add(table.TableName, AddressOf MenuItemTable_Click)
		Next
	End Sub

	''' <summary>
	''' A search (OK) lays out the result list with a column for each output column. Running the
	''' ticket query is not part of this program, so the list gets no rows.
	''' </summary>
	Private Sub MenuItemSearch_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItemSearch.Click
		Dim SearchForm As New FormSearch
		SearchForm.m_AppData = Me.m_AppData
		SearchForm.m_SearchCriteria = Me.m_SearchCriteria
		SearchForm.m_Form1 = Me
		If (SearchForm.ShowDialog(Me) = Windows.Forms.DialogResult.OK) Then
			Me.ListViewTickets.BeginUpdate()
			Me.ListViewTickets.Clear()
			For Each COLUMN As CTicketColumn In m_SearchCriteria.m_COLUMNS
				Me.ListViewTickets.Columns.Add(COLUMN.ToString, 100, HorizontalAlignment.Left)
			Next
			Me.ListViewTickets.EndUpdate()
		End If
		SearchForm.Dispose() : SearchForm = Nothing
	End Sub

	Private Sub MenuItemTable_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
		Dim TableForm As New FormShowDataSet
		TableForm.m_DATATABLE = m_AppData.m_DATASET.Tables(CType(sender, MenuItem).Text)
		TableForm.ShowDialog(Me)
		TableForm.Dispose() : TableForm = Nothing
	End Sub

End Class
