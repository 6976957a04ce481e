Partial Public Class FormSearchMembers : Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

	Public Sub New()
		MyBase.New()

		'This call is required by the Windows Form Designer.
		InitializeComponent()

		'Add any initialization after the InitializeComponent() call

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

	Friend WithEvents txtMembers As System.Windows.Forms.TextBox
	Friend WithEvents ListViewMembers As System.Windows.Forms.ListView
	Friend WithEvents ButtonOK As System.Windows.Forms.Button
	Friend WithEvents ButtonCancel As System.Windows.Forms.Button

	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.  
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
		Me.ButtonOK = New System.Windows.Forms.Button
		Me.ButtonCancel = New System.Windows.Forms.Button
		Me.ListViewMembers = New System.Windows.Forms.ListView
		Me.txtMembers = New System.Windows.Forms.TextBox
		Me.SuspendLayout()
		'
		'ButtonOK
		'
		Me.ButtonOK.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ButtonOK.DialogResult = System.Windows.Forms.DialogResult.OK
		Me.ButtonOK.Location = New System.Drawing.Point(328, 8)
		Me.ButtonOK.Name = "ButtonOK"
		Me.ButtonOK.TabIndex = 0
		Me.ButtonOK.Text = "&OK"
		'
		'ButtonCancel
		'
		Me.ButtonCancel.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ButtonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
		Me.ButtonCancel.Location = New System.Drawing.Point(328, 40)
		Me.ButtonCancel.Name = "ButtonCancel"
		Me.ButtonCancel.TabIndex = 1
		Me.ButtonCancel.Text = "&Cancel"
		'
		'ListViewMembers
		'
		Me.ListViewMembers.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
					Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.ListViewMembers.CheckBoxes = True
		Me.ListViewMembers.Location = New System.Drawing.Point(8, 32)
		Me.ListViewMembers.Name = "ListViewMembers"
		Me.ListViewMembers.Size = New System.Drawing.Size(312, 144)
		Me.ListViewMembers.TabIndex = 2
		Me.ListViewMembers.View = System.Windows.Forms.View.List
		'
		'txtMembers
		'
		Me.txtMembers.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
					Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
		Me.txtMembers.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper
		Me.txtMembers.Location = New System.Drawing.Point(8, 8)
		Me.txtMembers.MaxLength = 80
		Me.txtMembers.Name = "txtMembers"
		Me.txtMembers.ReadOnly = True
		Me.txtMembers.Size = New System.Drawing.Size(312, 20)
		Me.txtMembers.TabIndex = 3
		Me.txtMembers.Text = ""
		'
		'FormSearchMembers
		'
		Me.AcceptButton = Me.ButtonOK
		Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
		Me.CancelButton = Me.ButtonCancel
		Me.ClientSize = New System.Drawing.Size(408, 182)
		Me.Controls.Add(Me.txtMembers)
		Me.Controls.Add(Me.ListViewMembers)
		Me.Controls.Add(Me.ButtonCancel)
		Me.Controls.Add(Me.ButtonOK)
		Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.SizableToolWindow
		Me.Name = "FormSearchMembers"
		Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
		Me.Text = "Select Member(s)"
		Me.ResumeLayout(False)

	End Sub

#End Region

End Class
