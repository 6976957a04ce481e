''' <summary>
''' The program as a user starts it: the main window, its Search command and its DataSet menu.
''' </summary>
Public Class ProgramTests

    ''' <summary>
    ''' Starts the program through Sub Main with the data file's path as its argument, as a user
    ''' does, rather than through StartApp.
    ''' </summary>
    <Fact>
    Public Sub SubMain_SearchLaysOutColumns_ResetEmptiesThem()
        Dim szTitle As String = Nothing, szColumns As String = Nothing, szReset As String = Nothing
        ' Starts at -1 so that a step that never ran cannot pass for an empty column list.
        Dim nColumnsAfterReset As Integer = -1
        Run(Sub() Startup.Main(New String() {DataFile()}),
            Sub() Top(Of Form1).MenuItemSearch.PerformClick(),
            Sub()
                szTitle = Top(Of FormSearch).Text
                Top(Of FormSearch).btnSearch.PerformClick()
            End Sub,
            Sub()
                szColumns = Texts(Top(Of Form1).ListViewTickets.Columns)
                Top(Of Form1).MenuItemSearch.PerformClick()
            End Sub,
            Sub() Top(Of FormSearch).btnReset.PerformClick(),
            Sub() szReset = AnswerMessage(DialogResult.OK),
            Sub()
                ' Read while the reopened dialog is still open: Reset alone has already cleared
                ' the main list's columns.
                nColumnsAfterReset = Top(Of Form1).ListViewTickets.Columns.Count
                Top(Of FormSearch).Close()
            End Sub,
            Sub() Top(Of Form1).Close())

        Assert.Equal("TICKET SEARCH - [UTAH] - Limit 31 Days", szTitle)
        Assert.Equal("Ticket,Revision,Completed,County", szColumns)
        Assert.Equal("Reset Search Form To Default?", szReset)
        Assert.Equal(0, nColumnsAfterReset)
    End Sub

    <Fact>
    Public Sub DataSetMenu_ShowsTheTableWithNumberedRows()
        Dim frm As Form1 = StartApp()
        Dim szColumns As String = Nothing, szRows As String = Nothing
        ' StartApp only creates the main window, so Application.Run shows it and returns when the
        ' last step closes it.
        Run(Sub() Application.Run(frm),
            Sub() frm.MenuItemDataSet.MenuItems.Cast(Of MenuItem)().Single(Function(m) m.Text = "MemberCode").PerformClick(),
            Sub()
                Dim lv As ListView = Top(Of FormShowDataSet).ListView1
                szColumns = Texts(lv.Columns)
                szRows = String.Join(";", lv.Items.Cast(Of ListViewItem)().Select(Function(it) Texts(it.SubItems)))
                Top(Of FormShowDataSet).Close()
            End Sub,
            Sub() frm.Close())

        Assert.Equal("#,Code,MemberID", szColumns)
        ' The # column numbers the rows from 1 by position, while MemberID keeps its own values,
        ' so the third row reads 3 beside ID 4.
        Assert.Equal("1,ATT,1;2,GASCO,2;3,WATER,4", szRows)
    End Sub

End Class
