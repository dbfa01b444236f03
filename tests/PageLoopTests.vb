Imports System.Threading
Imports Xunit

Public Class PageLoopTests
    ''' <summary>
    ''' Route 6 reads one fixed address; with the stand-in store it is no page, so every fetch
    ''' comes back empty. Needs an X display (xvfb-run), as the status label measures its text.
    ''' </summary>
    <Fact>
    Public Sub StopFlagEndsTheLoopOverEmptyPages()
        Dim loader = NewLoader("彩")
        loader.首开时间 = {" 09:00"}
        loader.末开时间 = {" 23:00"}
        loader.非官方彩票 = {}
        loader.StatusLabel = New Windows.Forms.ToolStripStatusLabel
        loader.线路 = 6
        loader.禁止换线路 = True
        loader.stopxc = True
        SetField(loader, "RouteNumbers", New Integer() {6})
        SetField(loader, "RouteLotteries", New String()() {New String() {"彩"}})
        SetField(loader, "Route6Lotteries", New String() {"彩"})
        Dim rows As List(Of String()) = Nothing
        Dim worker As New Thread(Sub() rows = loader.获取缺少数据("", 0, False)) With {.IsBackground = True}
        worker.Start()
        Assert.True(worker.Join(10000))
        Assert.Empty(rows)
    End Sub
End Class
