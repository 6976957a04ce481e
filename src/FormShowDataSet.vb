' Shows the rows of m_DATATABLE in a list view, with a running row number followed by one column
' per data column. The caller must set m_DATATABLE before the form loads.
Imports System.Data.SqlClient
Imports System.Math

Public Class FormShowDataSet
	Public m_DATATABLE As System.Data.DataTable = Nothing

	Private Sub FormShowDataSet_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
		Call InitView()
	End Sub

	Private Sub InitView()
		ListView1.Columns.Add("#", 80, HorizontalAlignment.Left)
		For Each column As DataColumn In m_DATATABLE.Columns
			ListView1.Columns.Add(column.ColumnName, 80, HorizontalAlignment.Left)
		Next
		Dim nCounter As Integer = 0
		For Each row As DataRow In m_DATATABLE.Rows
			nCounter += 1
			Dim it As ListViewItem = ListView1.Items.Add(nCounter.ToString())
			For Each column As DataColumn In m_DATATABLE.Columns
				' Each cell is formatted through String.Format, which turns a null value into an
				' empty string.
				it.SubItems.Add(String.Format("{0}", row(column.ColumnName)))
			Next
		Next
		For Each c As ColumnHeader In Me.ListView1.Columns
			' A width of -2 sizes each column to fit both its header and its contents.
			c.Width = -2
		Next
	End Sub

End Class
