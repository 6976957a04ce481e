Module Startup

    Public Sub Main(ByVal args() As String)
        Application.Run(CREATE_FORM1(args))
    End Sub

    ''' <summary>
    ''' Loads AppData from the data file (the first argument, else AppData.xml beside the program)
    ''' and makes the session's one search criteria, for the main window.
    ''' </summary>
    Public Function CREATE_FORM1(ByVal args() As String) As Form1
        Dim szDataFile As String = IO.Path.Combine(Application.StartupPath, "AppData.xml")
        If args.Length > 0 Then
            szDataFile = args(0)
        End If

        Dim MainForm As New Form1
        MainForm.m_AppData = New AppData(szDataFile)
        MainForm.m_SearchCriteria = New TicketSearchCriteria(MainForm.m_AppData.GET_TICKET_COLUMNS)
        Return MainForm
    End Function

End Module
