Imports System.IO
Imports System.Reflection

''' <summary>
''' Starts the program from the tests' data file, as Sub Main does, and drives its windows.
''' </summary>
Friend Module Ui

    ''' <summary>
    ''' Writes the tests' data file with the settings given as name, value pairs and returns its
    ''' path. A Nothing value empties the list of that name instead.
    ''' </summary>
    Public Function DataFile(ByVal ParamArray settings() As String) As String
        Dim ds As New DataSet
        ds.ReadXml(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AppData.xml"))
        For i As Integer = 0 To settings.Length - 1 Step 2
            If settings(i + 1) Is Nothing Then
                ds.Tables(settings(i)).Rows.Clear()
            Else
                ds.Tables("Settings").Rows(0)(settings(i)) = settings(i + 1)
            End If
        Next
        Dim szFile As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "AppData.changed.xml")
        ds.WriteXml(szFile)
        Return szFile
    End Function

    Public Function StartApp(ByVal ParamArray settings() As String) As Form1
        Return Startup.CREATE_FORM1(New String() {DataFile(settings)})
    End Function

    ''' <summary>
    ''' Calls start, which shows a window and returns when it closes, while each step runs on a
    ''' Forms timer of its own, 100 ms after the step before: a step that opens a modal dialog or
    ''' message box leaves the next step to act on it. When a step fails, or a window is still open
    ''' 5 s after the last step, the open windows are closed, the newest first, and Run throws.
    ''' </summary>
    Public Sub Run(ByVal start As Action, ByVal ParamArray steps() As Action)
        WindowsFormsSynchronizationContext.AutoInstall = False
        Dim failure As Exception = Nothing
        Dim nDone As Integer = 0
        Dim timers As New List(Of Timer)
        For i As Integer = 0 To steps.Length
            timers.Add(New Timer With {.Interval = If(i < steps.Length, 100, 5000)})
        Next
        For i As Integer = 0 To steps.Length
            Dim k As Integer = i
            AddHandler timers(k).Tick,
                Sub()
                    If k < steps.Length Then timers(k).Stop()
                    Try
                        If k = steps.Length Then Throw New TimeoutException("A window is still open after the last step.")
                        timers(k + 1).Start()
                        steps(k)()
                        nDone += 1
                    Catch ex As Exception
                        If failure Is Nothing Then failure = ex
                        timers.ForEach(Sub(t) t.Stop())
                        ' The last timer goes on closing the newest window, one at a time, until none is left.
                        timers(steps.Length).Interval = 500
                        timers(steps.Length).Start()
                        Dim f As Form = Application.OpenForms.Cast(Of Form)().LastOrDefault()
                        If f IsNot Nothing AndAlso f.Modal Then
                            f.DialogResult = DialogResult.Cancel
                        ElseIf f IsNot Nothing Then
                            f.Close()
                        End If
                    End Try
                End Sub
        Next
        timers(0).Start()
        start()
        timers.ForEach(Sub(t) t.Dispose())
        If failure IsNot Nothing Then Runtime.ExceptionServices.ExceptionDispatchInfo.Capture(failure).Throw()
        Assert.Equal(steps.Length, nDone)
    End Sub

    ''' <summary>
    ''' Opens the search dialog with the main window's Search command and runs the steps on it.
    ''' </summary>
    Public Sub Search(ByVal frm As Form1, ByVal ParamArray steps() As Action(Of FormSearch))
        Run(Sub() frm.MenuItemSearch.PerformClick(), steps.Select(Function(s) CType(Sub() s(Top(Of FormSearch)()), Action)).ToArray())
    End Sub

    ''' <summary>
    ''' The newest open window of type T.
    ''' </summary>
    Public Function Top(Of T As Form)() As T
        Return Application.OpenForms.OfType(Of T)().Last()
    End Function

    ''' <summary>
    ''' Answers the open message box with result and returns its text, which Mono's message box
    ''' keeps in its field msgbox_text.
    ''' </summary>
    Public Function AnswerMessage(ByVal result As DialogResult) As String
        Dim box As Form = Application.OpenForms.Cast(Of Form)().Last(Function(f) f.GetType().Name = "MessageBoxForm")
        Dim szText As String = box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box)
        box.DialogResult = result
        Return szText
    End Function

    ''' <summary>
    ''' The texts of list view items or column headers, joined with commas.
    ''' </summary>
    Public Function Texts(ByVal items As IEnumerable) As String
        Return String.Join(",", items.Cast(Of Object)().Select(Function(o) CStr(o.Text)))
    End Function

End Module
