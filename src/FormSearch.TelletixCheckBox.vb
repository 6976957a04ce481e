Partial Public Class FormSearch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' WithEvents lets methods with a Handles clause receive this check box's events, rewired on
    ''' reassignment.
    ''' </summary>
    Friend WithEvents CheckBoxMeet_TELLETIX As System.Windows.Forms.CheckBox

End Class
