' Downloads draw histories from web pages and turns HTML table rows into lists of string arrays.
' Page text comes from interchangeable helpers: a WebClient download, a hidden WebBrowser polled
' until it has loaded, a browser select-all-and-copy read back from the clipboard, an asynchronous
' COM HTTP object, and request threads that leave their result in the shared field _responseText.
' Each waiting helper keeps the form responsive by calling Application.DoEvents inside a loop
' bounded by a Stopwatch timeout. The request methods pass their settings through the shared
' fields get参数, post参数 and CookieHeader, so a second call overwrites the first call's settings.
Imports System.Text
Imports System.Security.Cryptography
Partial Public Class LotteryDataLoader

    ''' <summary>
    ''' Chooses the history page from 彩票名称, renders it with 返回网页源码2, keeps only the text between the
    ''' "&lt;td&gt;期号&lt;/td&gt;" cell and the next "&lt;/tr&gt;", then splits rows on "&lt;tr" and
    ''' cells on "&lt;td&gt;". Any exception is swallowed and the rows collected so far are
    ''' returned. An unmatched name leaves 网页地址 as Nothing, New Uri then throws, and the result is
    ''' an empty list.
    ''' </summary>
    Function 返回低频彩票数据() As List(Of String())
        Dim 网页地址 As String
        Dim DataListSplit() As String
        Dim AryData As List(Of String) = New List(Of String)
        Dim TempList As List(Of String) = New List(Of String)
        Dim TempList1 As List(Of String) = New List(Of String)
        Dim DatArray As List(Of String()) = New List(Of String())
        If 彩票名称 = "极速赛车" Then
            网页地址 = "http://buy.caipiao.163.com/paiPrizeInfo-jisusaiche/history.html"
        End If
        If 彩票名称 = "时时乐" Then
            网页地址 = "http://buy.caipiao.163.com/paiPrizeInfo-shishile/history.html"
        End If
        If 彩票名称 = "福彩3D" Then
            网页地址 = "http://buy.caipiao.163.com/paiPrizeInfo-fucai3d/history.html"
        End If
        If 彩票名称 = "体彩p3" Then
            网页地址 = "http://buy.caipiao.163.com/paiPrizeInfo-tiancai3d/history.html"
        End If
        If 彩票名称 = "足彩胜负" Then
            网页地址 = "http://buy.caipiao.163.com/paiPrizeInfo-shengfucai/history.html"
        End If
        If 彩票名称 = "进球彩" Then
            网页地址 = "http://buy.caipiao.163.com/paiPrizeInfo-jinqiu/history.html"
        End If
        If 彩票名称 = "龙35" Then
            网页地址 = "http://buy.caipiao.163.com/paiPrizeInfo-lotto/history.html"
        End If
        Dim ss As String
        Try
            ss = 返回网页源码2(网页地址)
            ' Split(...)(1) throws when the page lacks the header cell, and the Catch turns that
            ' into an empty result.
            ss = Split(Split(ss, "<td>期号</td>")(1), "</tr>")(0)
            If 彩票名称 = "极速赛车" Then
                AryData = ss.Split(New String() {"<tr"}, StringSplitOptions.RemoveEmptyEntries).ToList()
                '循环每一行数据
                For i As Integer = 0 To AryData.Count - 1
                    ' Each cell string holds everything after its "<td>" up to the next one,
                    ' closing tags included.
                    DataListSplit = AryData(i).Split(New String() {"<td>"}, StringSplitOptions.RemoveEmptyEntries)

                    ' Resize pads short rows with Nothing so the fixed indexes below do not throw,
                    ' and it truncates longer rows to 8 cells.
                    Array.Resize(DataListSplit, 8)
                    TempList.Clear()
                    For j As Integer = 2 To 4
                        TempList.Add(DataListSplit(j))
                    Next
                    TempList1.Clear()
                    '添列从第6列至第8列的历史开奖号码
                    For j As Integer = 5 To 7
                        TempList1.Add(DataListSplit(j))
                    Next
                    ' Each row becomes three fields: cell 0, cells 2–4 joined, and cells 5–7
                    ' joined.
                    DatArray.Add(New String() {DataListSplit(0), Join(TempList.ToArray, ""), Join(TempList1.ToArray, "")})
                Next
            End If
            If 彩票名称 = "时时乐" Then
                AryData = ss.Split(New String() {"<tr"}, StringSplitOptions.RemoveEmptyEntries).ToList()
                '第1行为列标题，需要删除。
                AryData.RemoveAt(0)
                '循环每一行数据
                For i As Integer = 0 To AryData.Count - 1
                    DataListSplit = AryData(i).Split(New String() {"<td>"}, StringSplitOptions.RemoveEmptyEntries)

                    Array.Resize(DataListSplit, 5)
                    TempList.Clear()
                    For j As Integer = 2 To 4
                        TempList.Add(DataListSplit(j))
                    Next
                    DatArray.Add(New String() {DataListSplit(0), Join(TempList.ToArray, "")})
                Next
            End If
            If 彩票名称 = "福彩3D" Then
                AryData = ss.Split(New String() {"<tr"}, StringSplitOptions.RemoveEmptyEntries).ToList()
                '循环每一行数据
                For i As Integer = 0 To AryData.Count - 1
                    DataListSplit = AryData(i).Split(New String() {"<td>"}, StringSplitOptions.RemoveEmptyEntries)
                    Array.Resize(DataListSplit, 7)
                    TempList.Clear()
                    For j As Integer = 2 To 6
                        TempList.Add(DataListSplit(j))
                    Next
                    DatArray.Add(New String() {DataListSplit(0), Join(TempList.ToArray, "")})
                Next
            End If
            If 彩票名称 = "体彩p3" Then
                AryData = ss.Split(New String() {"<tr"}, StringSplitOptions.RemoveEmptyEntries).ToList()
                '循环每一行数据
                For i As Integer = 0 To AryData.Count - 1
                    DataListSplit = AryData(i).Split(New String() {"<td>"}, StringSplitOptions.RemoveEmptyEntries)
                    Array.Resize(DataListSplit, 15)
                    TempList.Clear()
                    For j As Integer = 2 To 8
                        TempList.Add(DataListSplit(j))
                    Next
                    ' Joining with "<td>" lets a later split recover the separate cells, while the
                    ' branches that join with "" run the digits together.
                    DatArray.Add(New String() {DataListSplit(0), Join(TempList.ToArray, "<td>")})
                Next
            End If
            If 彩票名称 = "足彩胜负" Then
                AryData = ss.Split(New String() {"<tr"}, StringSplitOptions.RemoveEmptyEntries).ToList()
                '去掉第1个空元素
                AryData.RemoveAt(0)
                '循环每一行数据
                For i As Integer = 0 To AryData.Count - 1
                    DataListSplit = AryData(i).Split(New String() {"<td>"}, StringSplitOptions.RemoveEmptyEntries)
                    Array.Resize(DataListSplit, 9)
                    TempList.Clear()
                    For j As Integer = 2 To 8
                        TempList.Add(DataListSplit(j))
                    Next
                    DatArray.Add(New String() {DataListSplit(0), Join(TempList.ToArray, "")})
                Next
            End If
            If 彩票名称 = "进球彩" Then
                AryData = ss.Split(New String() {"<tr"}, StringSplitOptions.RemoveEmptyEntries).ToList()
                '循环每一行数据
                For i As Integer = 0 To AryData.Count - 1
                    DataListSplit = AryData(i).Split(New String() {"<td>"}, StringSplitOptions.RemoveEmptyEntries)
                    Array.Resize(DataListSplit, 9)
                    TempList.Clear()
                    For j As Integer = 2 To 8
                        TempList.Add(DataListSplit(j))
                    Next
                    DatArray.Add(New String() {DataListSplit(0), Join(TempList.ToArray, "<td>")})
                Next
            End If

            If 彩票名称 = "龙35" Then
                AryData = ss.Split(New String() {"<tr"}, StringSplitOptions.RemoveEmptyEntries).ToList()
                '循环每一行数据
                For i As Integer = 0 To AryData.Count - 1
                    DataListSplit = AryData(i).Split(New String() {"<td>"}, StringSplitOptions.RemoveEmptyEntries)
                    Array.Resize(DataListSplit, 10)
                    TempList.Clear()
                    For j As Integer = 2 To 9
                        TempList.Add(DataListSplit(j))
                    Next
                    DatArray.Add(New String() {DataListSplit(0), Join(TempList.ToArray, "<td>")})
                Next
            End If
        Catch ex As Exception
        End Try
        Return DatArray
    End Function
    ''' <summary>
    ''' Reads one year's chart page at a time, starting with the current year and going back. It
    ''' stops at the row whose issue equals 最新期号, at year 1975, or when a page fails to load or
    ''' parse a second time. Only rows newer than 最新期号 are returned.
    ''' </summary>
    Function 返回六合彩数据(ByVal 最新期号 As String) As List(Of String())
        Dim datSplit As String() = New String(2) {}
        Dim DataList As List(Of String) = New List(Of String)
        Dim DatArray As List(Of String()) = New List(Of String())
        Dim nowdate As Date = Now
        Dim AddStr As String, TempValue As String()
        Dim url As Uri = New Uri("http://www.lehecai.com/chart/")
        ' RunGetRequest sends this shared cookie string, so each chart read starts without
        ' cookies.
        CookieHeader = ""
        Dim j, i, intExitLoop As Integer
        ' intExitLoop becomes 1 only when the stored latest issue is reached; the other exits
        ' leave by Exit While.
        While intExitLoop = 0
            If nowdate.Year = 1975 Then Exit While
            Try
                Dim respHtml As String
                ' Repeats the download until it returns text, stopxc is set, or 失败次数 exceeds 1. A
                ' download that throws skips this loop and goes to the Catch.
                Do
1:                  respHtml = 返回网页源码1(url.ToString & "all_" & nowdate.Year & "_1.html")
                Loop Until (respHtml <> "") Or stopxc OrElse 失败次数 > 1 ' 如果没有获得网页源码，再次重新获得。
                ' Each piece after the first starts inside one option tag; piece 0 is the page
                ' text before the first option, so the loop starts at 1.
                DataList = Split(respHtml, "<option").ToList
                For index As Integer = 1 To DataList.Count - 1
                    AddStr = DataList(index)
                    datSplit(2) = Split(Split(AddStr, "nowvalue=""")(1), """")(0)
                    datSplit(0) = Split(Split(AddStr, ">")(1), "<")(0)
                    ' The issue is built from the part of nowvalue before "-" plus the option text
                    ' padded to three digits. For example, a nowvalue of "2020-05" with option
                    ' text "7" gives "2020007".
                    datSplit(0) = Split(datSplit(2), "-")(0) & Format(CInt(datSplit(0)), "000")
                    ' Split(...)(1) throws for a piece that contains no "</select>", which sends
                    ' control to the Catch and counts as a failure.
                    datSplit(1) = Split(Split(AddStr, "</select>")(1), """")(0)
                    If datSplit(1) = "" Then Continue For
                    '第3个数据为空的是无效数据，不需要处理。
                    If datSplit(0) = 最新期号 Then
                        intExitLoop = 1
                        Exit While
                    End If
                    ' datSplit is reused for every option, so a clone is stored; without it every
                    ' stored row would be the same array.
                    DatArray.Add(CType(datSplit.Clone, String()))
                Next
                StatusLabel.Text = 彩票名称 & nowdate.Year & "年历史数据读取成功。"
                Application.DoEvents()
                ' Steps back one year, which sets the page for the next pass.
                nowdate = nowdate.AddYears(-1)

            Catch ex As Exception
                失败次数 = 失败次数 + 1
                ' Only the first failure retries the same year through label 1. Because 失败次数 is
                ' not reset here, a later failure ends the loop and keeps the rows already
                ' gathered.
                If 失败次数 <= 1 Then GoTo 1
                Exit While
            End Try
        End While


        '对开奖号码进行格式化
        For i = 0 To DatArray.Count - 1
            ' Field 1 holds comma-separated numbers. Each is padded to two digits and the numbers
            ' are rejoined with "<td>", so "3,15,42" becomes "03<td>15<td>42". A non-numeric entry
            ' makes CInt throw outside any Try.
            TempValue = DatArray.Item(i)(1).Split(",")
            For j = 0 To TempValue.Length - 1
                TempValue(j) = Format(CInt(TempValue(j)), "00")
            Next
            DatArray.Item(i)(1) = Join(TempValue, "<td>")
        Next
        Application.DoEvents()
        ' Years are read newest first, and reversing the whole list puts the last row read at the
        ' front.
        DatArray.Reverse()
        StatusLabel.Text = 彩票名称 & "读取完毕"
        Application.DoEvents()

        Return DatArray
    End Function
    ''' <summary>
    ''' Exceptions from DownloadString reach the caller. Setting Proxy to Nothing skips proxy
    ''' lookup.
    ''' </summary>
    Function 返回网页源码1(ByVal 地址 As String) As String
        Using A As System.Net.WebClient = New System.Net.WebClient
            '要用webclient要清除代理问题。
            A.Proxy = Nothing
            Return A.DownloadString(地址)
        End Using
    End Function
    ''' <summary>
    ''' The control is never shown. Refresh with the Completely option reloads the page past the
    ''' cache, and the loop pumps messages until ReadyState is Complete or 15 seconds pass.
    ''' DocumentText is returned even after a timeout, so it can be partial.
    ''' </summary>
    Function 返回网页源码2(ByVal 地址 As String) As String
        Dim newWebb As New Windows.Forms.WebBrowser '创建一个ie控件
        Dim sw As New Stopwatch
        newWebb.Url = New Uri(地址)
        newWebb.Visible = False
        newWebb.ScriptErrorsSuppressed = True
        sw.Restart()
        newWebb.Refresh(WebBrowserRefreshOption.Completely)
        While newWebb.ReadyState <> WebBrowserReadyState.Complete AndAlso sw.ElapsedMilliseconds < 15000
            Application.DoEvents()
        End While
        sw.Stop()

        返回网页源码2 = newWebb.DocumentText
        newWebb.Dispose()
    End Function
    Function 返回网页源码3(ByVal 地址 As String) As String
        Dim newWebb As New Windows.Forms.WebBrowser '创建一个ie控件
        Dim sw As New Stopwatch
        Dim 是否加载成功 As List(Of String) = New List(Of String)
        newWebb.Url = New Uri(地址)
        newWebb.Visible = False
        newWebb.ScriptErrorsSuppressed = True
        sw.Restart()
        newWebb.Refresh(WebBrowserRefreshOption.Completely)
        ' The loop ends after five distinct URLs have each been seen with ReadyState Complete, or
        ' after 15 seconds. A page that completes only once therefore keeps it waiting for the
        ' full timeout.
        While 是否加载成功.Count <= 4 AndAlso sw.ElapsedMilliseconds < 15000
            If newWebb.ReadyState <> WebBrowserReadyState.Complete Then
                Application.DoEvents()
            Else
                If 是否加载成功.Contains(newWebb.Url.ToString) Then
                Else
                    是否加载成功.Add(newWebb.Url.ToString)
                End If
                Application.DoEvents()
            End If
        End While
        sw.Stop()
        newWebb.Select()
        ' Select-all and Copy put the page's visible text on the clipboard, so the result is plain
        ' text rather than HTML, and the user's clipboard content is replaced.
        newWebb.Document.ExecCommand("SelectAll", False, 0)       '全选
        sw.Restart()
        ' Pumps messages for 2 seconds between selecting and copying.
        While sw.ElapsedMilliseconds < 2000

            Application.DoEvents()
        End While
        newWebb.Document.ExecCommand("Copy", False, 0)    '复制
        返回网页源码3 = My.Computer.Clipboard.GetText()
        newWebb.Dispose()
    End Function
    Function 返回网页源码4(ByVal 地址 As String) As String
        Dim XmlHttp As MSXML.XMLHTTPRequest
        Dim guid As Guid = New Guid("88d96a0b-f192-11d4-a65f-0040963251e5")
        ' The COM object is created from its class ID and opened in asynchronous mode, so send
        ' returns at once.
        XmlHttp = Activator.CreateInstance(Type.GetTypeFromCLSID(guid))
        Dim sp As New System.Diagnostics.Stopwatch
        XmlHttp.open("GET", 地址, True) ' 异步调用
        XmlHttp.setRequestHeader("User-Agent", "Mozilla/5.0 (Windows NT 6.1; rv:2.0.1) Gecko/20100101 Firefox/4.0.1")
        XmlHttp.send()
        sp.Start()
        ' A readyState of 4 means the request has finished. The loop gives up after 10 seconds,
        ' and a responseText that cannot be read yields "".
        While XmlHttp.readyState <> 4 And sp.ElapsedMilliseconds <= 10000
            Application.DoEvents()
        End While
        sp.Stop()
        Try
            返回网页源码4 = XmlHttp.responseText
        Catch ex As Exception
            返回网页源码4 = ""
        End Try
    End Function
    ''' <summary>
    ''' Copies the arguments into get参数, starts RunGetRequest on a background thread, then pumps
    ''' messages until _responseText is non-empty, 20 seconds pass, or stopxc is set. It returns ""
    ''' on timeout or stop. RunGetRequest sends CookieHeader, not the cookies argument.
    ''' </summary>
    Friend Function FetchPageWithReferer(ByVal refPageUri As Uri, ByRef cookies As String, ByVal getPageUri As Uri) As String
        get参数.RefPageUri = refPageUri
        get参数.Cookies = cookies
        get参数.GetPageUri = getPageUri
        ' This is a process-wide setting, so it also affects every later request the program
        ' makes.
        System.Net.ServicePointManager.DefaultConnectionLimit = 10000
        _responseText = ""
        Dim requestThread As New System.Threading.Thread(AddressOf RunGetRequest)
        Dim sw As New Stopwatch
        requestThread.IsBackground = True
        requestThread.Start()
        sw.Restart()
        While _responseText = "" And sw.ElapsedMilliseconds < 20000
            Application.DoEvents()
            If stopxc Then Exit While
        End While
        sw.Stop()
        ' RunGetRequest only starts BeginGetResponse and returns. The response is handled on the
        ' OnGetResponse callback, so aborting this thread does not cancel the request.
        requestThread.Abort()
        Return _responseText
    End Function
    ''' <summary>
    ''' Builds the request from get参数 and takes its method, user agent, Accept values and one extra
    ''' header from StringTable entries. If setup throws, the request is aborted and _responseText
    ''' stays "", so the caller waits out its timeout.
    ''' </summary>
    Private Sub RunGetRequest()
        GC.Collect()
        Dim request As System.Net.HttpWebRequest = CType(System.Net.WebRequest.Create(get参数.GetPageUri), System.Net.HttpWebRequest)
        Try
            request.Method = StringResources.StringTable.GfVYcw6Lte(11870)
            request.Timeout = 20000
            request.ReadWriteTimeout = request.Timeout
            request.Referer = get参数.RefPageUri.AbsoluteUri
            request.UserAgent = StringResources.StringTable.GfVYcw6Lte(11880)
            request.KeepAlive = True
            request.Proxy = Nothing
            request.Accept = StringResources.StringTable.GfVYcw6Lte(12014)
            ' This second assignment replaces the Accept value set just above.
            request.Accept = StringResources.StringTable.GfVYcw6Lte(12188)
            request.Headers.Set(StringResources.StringTable.GfVYcw6Lte(12238), StringResources.StringTable.GfVYcw6Lte(12274))
            request.CookieContainer = New System.Net.CookieContainer
            ' SetCookies parses CookieHeader as a Set-Cookie style list for the target URI and
            ' throws on text it cannot parse, which the Catch handles.
            request.CookieContainer.SetCookies(get参数.GetPageUri, CookieHeader)
            request.BeginGetResponse(New AsyncCallback(AddressOf OnGetResponse), request)
        Catch ex As Exception
            request.Abort()
        End Try
    End Sub
    ''' <summary>
    ''' Follows the same thread-and-poll pattern as FetchPageWithReferer, with post参数 and
    ''' BeginPostRequest. It waits 10 seconds instead of 20 and does not check stopxc.
    ''' </summary>
    Private Function PostPageWithProxy(ByVal refPageUri As Uri, ByRef cookies As String, ByVal postPageUri As Uri, ByVal postMessage As String, ByVal proxyAddress As String) As String
        post参数.RefPageUri = refPageUri
        post参数.Cookies = cookies
        post参数.PostPageUri = postPageUri
        post参数.PostMsg = postMessage
        post参数.Proxy = proxyAddress
        System.Net.ServicePointManager.DefaultConnectionLimit = 10000
        _responseText = ""
        Dim requestThread As New System.Threading.Thread(AddressOf BeginPostRequest)
        Dim sw As New Stopwatch
        requestThread.IsBackground = True
        requestThread.Start()
        sw.Restart()
        While _responseText = "" And sw.ElapsedMilliseconds < 10000
            Application.DoEvents()
        End While
        sw.Stop()
        requestThread.Abort()
        Return _responseText
    End Function
End Class
