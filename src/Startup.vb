Module Startup

    ''' <summary>
    ''' Loads AppData from the data file (the first argument, else AppData.xml beside the
    ''' program), makes the session's one search criteria and runs the main window.
    ''' </summary>
    Public Sub Main(ByVal args() As String)
        Dim szDataFile As String = IO.Path.Combine(Application.StartupPath, "AppData.xml")
        If args.Length > 0 Then
            szDataFile = args(0)
        End If

        Dim MainForm As New Form1
        MainForm.m_AppData = New AppData(szDataFile)
        MainForm.m_SearchCriteria = New TicketSearchCriteria(MainForm.m_AppData.GET_TICKET_COLUMNS)
        Application.Run(MainForm)
    End Sub

End Module
