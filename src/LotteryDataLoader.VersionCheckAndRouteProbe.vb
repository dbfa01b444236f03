' Checks the program's version against a number fetched from its site, extracts an archive, and
' picks the fastest data route. 获取最快线路 fills four parallel Probe lists with one slot per candidate
' route. It then starts one MeasureLine thread per slot, passing the slot index. It waits up to
' ten seconds for them. Among the routes that report the largest newest issue, it keeps the one
' that answered fastest. IsProbing and the swapped StatusLabel are shared state for the length of
' a probe.
Imports System.Text
Partial Public Class LotteryDataLoader


    Private Sub CheckVersion()
        版本号 = FetchText("version")
        ' "alltrue" is the value FetchText returns on any failure, so a failed fetch or a
        ' non-numeric reply skips the check.
        If Not 版本号 = "alltrue" And IsNumeric(版本号) Then
            ' This is a plain string comparison with the file version of updt.exe in the startup
            ' folder. On a mismatch the user is told, the update is opened and the process exits.
            If 版本号 <> FileVersionInfo.GetVersionInfo(IO.Path.Combine(Application.StartupPath, "updt.exe")).FileVersion Then
                MsgBox("请重新更新资料包")
                Process.Start("http://brirora.github.io/update.rar")
                Environment.Exit(0)
            End If
        End If
        VersionThread.Abort()
    End Sub

    ''' <summary>
    ''' Reports this start to the program's own site once. A failed send changes nothing.
    ''' </summary>
    Private Sub SendTrackingData()
        Dim 网站 As New Uri("http://tornevia.github.io/")
        PostPageWithProxy(网站, CookieHeader, 网站, My.Application.Info.Title, "")
    End Sub

    ''' <summary>
    ''' Appends o to the site root and reads the reply as UTF-8. Any exception turns into "alltrue".
    ''' </summary>
    Private Function FetchText(o As String) As String
        Try
            Dim 网页获取 As New 返回网页源码
            FetchText = 网页获取.DownloadPage("http://tornevia.github.io/" + o, Encoding.UTF8)
        Catch ex As Exception
            FetchText = "alltrue"
        End Try

    End Function

    Public Sub uncompress()

        Dim newProcess As New Diagnostics.Process()
        newProcess.StartInfo.FileName = "rar.exe"
        ' Quotes are stripped from the name so it cannot end the quoted archive argument early.
        newProcess.StartInfo.Arguments = "x -y """ + "lzma_" + Replace(彩票名称, """", "") + ".rar" + """"
        newProcess.StartInfo.WindowStyle = ProcessWindowStyle.Hidden
        newProcess.Start()

        ' Waits at most three seconds, so extraction may still be running when this returns.
        newProcess.WaitForExit(3000)
    End Sub

    ''' <summary>
    '''  线路
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub 获取最快线路()
        ' This guard is needed because the DoEvents calls below could otherwise start a second
        ' probe.
        If IsProbing Then Return
        If 禁止换线路 Then Return

        If Not 彩票名称.Contains("加拿大28") AndAlso Not 彩票名称.Contains("台湾28") AndAlso Not 彩票名称.Contains("北京赛车") AndAlso Not 彩票名称.Contains("幸运农场") Then Return
        IsProbing = True
        Dim i As Integer


        Dim t As New List(Of Threading.Thread)
        Dim a As Integer
        Dim 最新期号 As String

        Dim 计时器 As New Diagnostics.Stopwatch

        Dim 原状态栏 As ToolStripStatusLabel = StatusLabel
        StatusLabel.Text = "客户端自动选择最快的服务器线路..."
        Application.DoEvents()
        ' Status text written during the probe goes to this detached label. The visible one is
        ' restored afterwards.
        StatusLabel = New ToolStripStatusLabel

        ProbeRoutes.Clear()
        ProbeNewestIssues.Clear()
        ProbeUpdateTimes.Clear()
        ProbeMilliseconds.Clear()

        ' Each RouteNumbers entry whose RouteLotteries group contains the lottery name becomes a
        ' candidate route. List index i matches the argument passed to thread i.
        For i = 0 To RouteNumbers.Length - 1
            If RouteLotteries(i).Contains(彩票名称) Then
                ProbeRoutes.Add(RouteNumbers(i))
                ProbeNewestIssues.Add("")
                ' A slot whose thread fails or times out keeps these defaults: an empty issue and
                ' 0 ms.
                ProbeUpdateTimes.Add(CDate("2000-01-01 00:00:00"))
                ProbeMilliseconds.Add(0)
                t.Add(New Threading.Thread(AddressOf MeasureLine))
            End If
        Next
        For i = 0 To t.Count - 1
            t(i).IsBackground = True
            t(i).Start(i)
        Next

        计时器.Restart()
        ' a counts finished threads. Polling ends when every thread is done or ten seconds pass.
        While a <> t.Count AndAlso 计时器.ElapsedMilliseconds < 10000
            a = 0
            For i = 0 To t.Count - 1
                Application.DoEvents()
                If Not t(i).IsAlive Then
                    a += 1
                End If
            Next
        End While
        计时器.[Stop]()

        For i = 0 To t.Count - 1
            t(i).Abort()
        Next
        Dim min速度 As Integer = Integer.MaxValue
        Dim min线路 As Integer = -1
        最新期号 = ProbeNewestIssues.Max()
        For i = 0 To ProbeNewestIssues.Count - 1
            If ProbeNewestIssues(i) = 最新期号 Then
                If min速度 > ProbeMilliseconds(i) Then
                    min速度 = ProbeMilliseconds(i)
                    min线路 = ProbeRoutes(i)
                End If
            End If
        Next
        If min线路 <> -1 Then
            线路 = min线路
        End If

        StatusLabel = 原状态栏
        StatusLabel.Text = "客户端选择" & CStr(min线路) & "号线路"
        Application.DoEvents()


        IsProbing = False

    End Sub
    ''' <summary>
    ''' Uses a fresh loader, so probing never changes this instance's 线路. Each thread writes only
    ''' its own slot.
    ''' </summary>
    Private Sub MeasureLine(o As Object)
        Dim 记录q As New List(Of String())
        Dim 计时器 As New Diagnostics.Stopwatch
        Dim n As LotteryDataLoader = New LotteryDataLoader()
        n.彩票名称 = 彩票名称
        n.线路 = ProbeRoutes(CInt(o))
        Try
            计时器.Restart()
            记录q = n.手动下载数据("最新期数", 1, 0)
            计时器.[Stop]()
            If 记录q.Count > 0 Then
                ProbeNewestIssues(CInt(o)) = 记录q(记录q.Count - 1)(0)
                ProbeUpdateTimes(CInt(o)) = n.更新时间点
                ProbeMilliseconds(CInt(o)) = CInt(计时器.ElapsedMilliseconds)
            End If
        Catch ex As Exception

        End Try
    End Sub

End Class
