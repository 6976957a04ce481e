Partial Public Class Form1 : Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

	End Sub

	'Form overrides dispose to clean up the component list.
	Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
		If disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(disposing)
	End Sub

	'Required by the Windows Form Designer
	Private components As System.ComponentModel.IContainer

	Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
	Friend WithEvents MenuItemSearch As System.Windows.Forms.MenuItem
	Friend WithEvents MenuItemDataSet As System.Windows.Forms.MenuItem
	Friend WithEvents ListViewTickets As System.Windows.Forms.ListView

	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.MainMenu1 = New System.Windows.Forms.MainMenu
		Me.MenuItemSearch = New System.Windows.Forms.MenuItem
		Me.MenuItemDataSet = New System.Windows.Forms.MenuItem
		Me.ListViewTickets = New System.Windows.Forms.ListView
		Me.SuspendLayout()
		'
		'MainMenu1
		'
		Me.MainMenu1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.MenuItemSearch, Me.MenuItemDataSet})
		'
		'MenuItemSearch
		'
		Me.MenuItemSearch.Index = 0
		Me.MenuItemSearch.Text = "&Search"
		'
		'MenuItemDataSet
		'
		Me.MenuItemDataSet.Index = 1
		Me.MenuItemDataSet.Text = "&DataSet"
		'
		'ListViewTickets
		'
		Me.ListViewTickets.Dock = System.Windows.Forms.DockStyle.Fill
		Me.ListViewTickets.FullRowSelect = True
		Me.ListViewTickets.GridLines = True
		Me.ListViewTickets.Location = New System.Drawing.Point(0, 0)
		Me.ListViewTickets.MultiSelect = False
		Me.ListViewTickets.Name = "ListViewTickets"
		Me.ListViewTickets.Size = New System.Drawing.Size(792, 433)
		Me.ListViewTickets.TabIndex = 0
		Me.ListViewTickets.View = System.Windows.Forms.View.Details
		'
		'Form1
		'
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.ClientSize = New System.Drawing.Size(792, 433)
		Me.Controls.Add(Me.ListViewTickets)
		Me.Menu = Me.MainMenu1
		Me.Name = "Form1"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
		Me.Text = "Ticket Search"
		Me.ResumeLayout(False)

	End Sub

#End Region

End Class
