' Downloads draw results for the selected lottery, page by page, and returns them as lists of
' string rows, oldest first, with the issue number in the first field. 获取缺少数据 does the core work.
' It checks the selected route, then walks result pages from newest to oldest until it reaches a
' known issue or a requested count. On empty pages it retries or switches route through 获取最快线路,
' and at the end it moves the shared 更新时间点 to the next expected draw. 手动下载数据 calls it with a start
' issue or a count and trims the result by issues or days, and both read and write shared state
' such as 彩票名称, 线路, 失败次数 and StatusLabel.
Partial Public Class LotteryDataLoader

#Region " 获取缺少数据 "
    ''' <summary>
    ''' 获取缺少数据
    ''' </summary>
    ''' <param name="最新期号">最新期号</param>
    ''' <param name="备用期数">备用期数 : 即用于计算遗漏的补充期数. 为0时不受此限制</param>
    ''' <returns>标准格式数据</returns>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Function 获取缺少数据(ByVal 最新期号 As String, ByVal 备用期数 As Integer, ByVal 自动模式 As Boolean) As List(Of String())
        ' intExitLoop starts at 0 and is set to 1 once a stop condition is met; 计数 counts the rows
        ' kept so far and is compared with 备用期数.
        Dim intExitLoop As Integer, for_I As Integer
        Dim arrData_Temp()() As String
        Dim i As Integer, 计数 As Integer
        Dim lst_Data As New List(Of String())
        Dim 农历 As String
        Dim 正在刷新 As New Stopwatch
        Dim 是否mobile数字样式期号 As String = ""
        ' dic数据 records the issue numbers already kept, so overlapping pages in the paged branch
        ' add each issue only once.
        Dim dic数据 As Dictionary(Of String, Integer)

        Dim int_Line_Order As Integer, for_Line_Order_i As Integer

        dic数据 = New Dictionary(Of String, Integer)

        ' Stock and index names skip the default-start and auto-mode age checks below.
        If 彩票名称 = "上证A股" Then GoTo label_01
        If 彩票名称 = "深证A股" Then GoTo label_01
        If 彩票名称 = "道琼斯" Then GoTo label_01
        If 最新期号 = "" Then
            最新期号 = Format(Now.AddDays(-20), "yyyyMMdd") & "-001"
        End If
        If 自动模式 = True Then
            ' Both sides are yyyyMMdd strings of equal length, so the string comparison orders
            ' them by date; in auto mode a start older than 20 days shows the message and returns
            ' an empty list.
            If 最新期号.Split("-")(0) < Format(Now.AddDays(-20), "yyyyMMdd") Then
                MsgBox("最后期号超过今天的20天,使用自动模式,数据量太大")
                Return lst_Data
            End If
        End If
label_01:
        ' The current route is kept only if it is listed in RouteNumbers and its RouteLotteries
        ' entry names this lottery.
        If Array.IndexOf(RouteNumbers, 线路) <> -1 AndAlso RouteLotteries(Array.IndexOf(RouteNumbers, 线路)).Contains(彩票名称) Then GoTo label_10

        ' Otherwise the first route serving this lottery is chosen, 获取最快线路 is called and an empty
        ' list is returned, so this call downloads nothing; if no route serves it, execution falls
        ' through with the current route.
        For for_Line_Order_i = 0 To RouteNumbers.Length - 1
            If RouteLotteries(for_Line_Order_i).Contains(彩票名称) Then
                线路 = RouteNumbers(for_Line_Order_i)
                获取最快线路()
                Return lst_Data
            End If
        Next

label_10:
        If 数字型属性(Array.IndexOf(全部彩票名称, 彩票名称)) = True Then
            是否mobile数字样式期号 = "用数字型样式"
        Else
            是否mobile数字样式期号 = "用日期型样式"
        End If

        失败次数 = 0

        ' Route 8 requests by a day count rather than a page number: the days from the start
        ' issue's date to now, plus one.
        If 线路 = 8 Then
            for_I = 1
            Do While intExitLoop = 0

                StatusLabel.Text = 彩票名称 & " 正在搜索第" & 线路 & "线路...."
                Application.DoEvents()

                ' The yyyyMMdd part becomes yyyy-MM-dd by inserting a dash at 6 and then at 4;
                ' inserting at 6 first keeps position 4 valid. A start issue dated today requests
                ' 0 + 1 = 1.
                arrData_Temp = 获取某页数据((Now - Date.Parse(最新期号.Split("-")(0).Insert(6, "-").Insert(4, "-"))).Days + 1)
                正在刷新.Restart()
                ' Busy-waits about half a second while pumping UI messages, which spaces the
                ' requests without freezing the form.
                Do While 正在刷新.ElapsedMilliseconds <= 500
                    Application.DoEvents()
                Loop
                正在刷新.Stop()

                ' An empty page is retried unless stopxc is set, and Continue Do repeats the same
                ' request; the third consecutive failure switches route and returns what was
                ' gathered, reversed.
                If arrData_Temp.Length = 0 And stopxc = False Then           '期数据是空

                    失败次数 += 1
                    If 失败次数 <= 2 Then
                        Continue Do
                    Else
                        失败次数 = 0
                        获取最快线路()
                        lst_Data.Reverse()
                        Return lst_Data
                    End If

                Else
                    失败次数 = 0
                    ' When stopxc is set, the loop ends after this page is consumed.
                    If stopxc Then intExitLoop = 1
                    ' Rows are walked from the last index down, so lst_Data fills newest first.
                    ' With 备用期数 = 0 the walk stops at the first issue not newer than 最新期号 (a
                    ' string comparison); otherwise it stops once 备用期数 rows are kept.
                    For i = arrData_Temp.Length - 1 To 0 Step -1

                        If 备用期数 = 0 AndAlso arrData_Temp(i)(0) <= 最新期号 Then
                            intExitLoop = 1
                            Exit For
                        End If

                        If 备用期数 <> 0 AndAlso 计数 = 备用期数 Then
                            intExitLoop = 1
                            Exit For
                        End If

                        lst_Data.Add(arrData_Temp(i))
                        计数 += 1

                    Next

                End If
                for_I += 1
            Loop

        Else '不是8线路

            for_I = 1
            Do While intExitLoop = 0

                ' for_I is both the page number and a day offset: page 1 pairs with today's
                ' calendar text, page 2 with yesterday's.
                StatusLabel.Text = 彩票名称 & " 正在搜索第" & 线路 & "线路第" & for_I & "页...."
                Application.DoEvents()

                农历 = 返回农历(Now.AddDays(1 - for_I))
                ' For official lotteries, two kinds of day are skipped without a request: a
                ' Saturday whose text after 第 is among the first six NumeralNames, and a 休市 entry
                ' ending in 周六.
                If 非官方彩票.Contains(彩票名称) = False Then

                    If (农历.Contains("周六") AndAlso 农历.Contains("第") AndAlso Array.IndexOf(NumeralNames, Split(农历, "第")(1), 0, 6) <> -1) OrElse (农历.Contains("休市") AndAlso Split(农历, "休市")(1) = "周六") Then

                        If 农历.Contains("周六") AndAlso 农历.Contains("第") AndAlso Array.IndexOf(NumeralNames, Split(农历, "第")(1), 0, 6) <> -1 Then
                            ' The number of pages skipped is the position in NumeralNames plus
                            ' one. Position 2 skips 3 pages.
                            int_Line_Order = Array.IndexOf(NumeralNames, Split(农历, "第")(1)) + 1
                            for_I += int_Line_Order
                            Continue Do
                        End If

                        ' A closed Saturday skips only that day's page.
                        If 农历.Contains("休市") AndAlso Split(农历, "休市")(1) = "周六" Then
                            for_I += 1
                            Continue Do
                        End If

                        GoTo label_20
                    End If

                End If

                arrData_Temp = 获取某页数据(for_I)
                正在刷新.Restart()
                Do While 正在刷新.ElapsedMilliseconds <= 500
                    Application.DoEvents()
                Loop
                正在刷新.Stop()

                ' For an unofficial lottery on a closed Saturday, an empty page moves on to the
                ' next page; otherwise the outcome depends on whether anything has been kept and
                ' on the time of day.
                If arrData_Temp.Length = 0 And stopxc = False Then           '期数据是空

                    失败次数 += 1

                    If 农历.Contains("休市") Then
                        If Split(农历, "休市")(1) = "周六" Then
                            If 非官方彩票.Contains(彩票名称) Then
                                GoTo label_20
                            End If
                        End If
                    End If

                    ' Before today's last draw (HHmmss compared as a string with 末开时间) and with
                    ' nothing kept, the call switches route and returns when 更新时间点 lies in the
                    ' tested window. Otherwise it reaches label_20 with an empty page, and for_I
                    ' moves on to the previous day.
                    If lst_Data.Count = 0 AndAlso Format(Now, "HHmmss") < 末开时间(Array.IndexOf(全部彩票名称, 彩票名称)) Then
                        If 彩票名称 = "上海11选5" OrElse 彩票名称 = "江西11选5" Then
                            ' For these two lotteries the window test is at or before the last
                            ' draw, or at or after the first draw, instead of the between test
                            ' used for the others.
                            If 更新时间点 <= Format(Now, "yyyy-MM-dd") & 末开时间(Array.IndexOf(全部彩票名称, 彩票名称)) OrElse 更新时间点 >= Format(Now, "yyyy-MM-dd") & 首开时间(Array.IndexOf(全部彩票名称, 彩票名称)) Then
                                获取最快线路()
                                lst_Data.Reverse()
                                Return lst_Data
                            End If
                        Else
                            If 更新时间点 > Format(Now, "yyyy-MM-dd") & 首开时间(Array.IndexOf(全部彩票名称, 彩票名称)) AndAlso 更新时间点 < Format(Now, "yyyy-MM-dd") & 末开时间(Array.IndexOf(全部彩票名称, 彩票名称)) Then
                                获取最快线路()
                                lst_Data.Reverse()
                                Return lst_Data
                            End If
                        End If
                    Else
                        ' Once data has been kept, or after the last draw, an empty page is
                        ' retried at the same for_I; the third consecutive failure switches route
                        ' and returns the partial list.
                        If 失败次数 >= 3 Then
                            失败次数 = 0
                            获取最快线路()
                            lst_Data.Reverse()
                            Return lst_Data
                        End If
                        Continue Do
                    End If
                Else
                    失败次数 = 0
                    If stopxc Then intExitLoop = 1
                End If
label_20:
                For i = arrData_Temp.Length - 1 To 0 Step -1

                    If 备用期数 = 0 AndAlso arrData_Temp(i)(0) <= 最新期号 Then
                        intExitLoop = 1
                        Exit For
                    End If

                    If 备用期数 <> 0 AndAlso 计数 = 备用期数 Then
                        intExitLoop = 1
                        Exit For
                    End If

                    ' Duplicates are dropped by issue number, and 计数 grows only for rows actually
                    ' added, so 备用期数 counts distinct issues.
                    If dic数据.ContainsKey(arrData_Temp(i)(0)) = False Then
                        dic数据.Add(arrData_Temp(i)(0), 0)
                        lst_Data.Add(arrData_Temp(i))
                        计数 += 1
                    End If

                Next
                for_I += 1
            Loop


        End If

        StatusLabel.Text = 彩票名称 & " 第" & 线路 & "线路,得到最新数据时间为:" & Format(Now, "yyyy-MM-dd HH:mm:ss") & " 更新数据OK..！"
        Application.DoEvents()

        ' Reversing gives the caller oldest first, so the last element is the newest issue.
        lst_Data.Reverse()

        ' Except for the listed stock, racing and two 11选5 names, 更新时间点 becomes the theoretical
        ' draw time of the issue after the newest one seen.
        If 彩票名称.Contains("上证A股") = False AndAlso 彩票名称 <> "深证A股" AndAlso 彩票名称 <> "道琼斯" AndAlso 彩票名称.Contains("北京赛车") = False AndAlso 彩票名称.Contains("SKPK") = False AndAlso 彩票名称.Contains("韩国PK") = False AndAlso 彩票名称 <> "GD11选5" AndAlso 彩票名称 <> "SD11选5" Then

            If lst_Data.Count > 0 Then
                更新时间点 = 返回理论开奖时间(求下期期号(lst_Data(lst_Data.Count - 1)(0)))
            Else
                ' With nothing kept, the newest row of the last page fetched is used instead, and
                ' 更新时间点 is then moved near the next opening when now is outside the draw hours.
                If arrData_Temp.Length > 0 Then
                    更新时间点 = 返回理论开奖时间(求下期期号(arrData_Temp(arrData_Temp.Length - 1)(0)))
                End If

                ' For 上海11选5 and 江西11选5, the move applies only when now is more than 5 minutes
                ' past the last draw and also more than 5 minutes before the first draw, and it
                ' never targets tomorrow.
                If 彩票名称 = "上海11选5" OrElse 彩票名称 = "江西11选5" Then
                    Dim 时间差 As TimeSpan = Now - CDate(Format(Now, "yyyy-MM-dd") & 末开时间(Array.IndexOf(全部彩票名称, 彩票名称)))
                    If 时间差.TotalMinutes > 5 Then
                        If (Now - CDate(Format(Now, "yyyy-MM-dd") & 首开时间(Array.IndexOf(全部彩票名称, 彩票名称)))).TotalMinutes < -5 Then
                            更新时间点 = CDate(Format(Now, "yyyy-MM-dd") & 首开时间(Array.IndexOf(全部彩票名称, 彩票名称))).AddMinutes(-2)
                        End If
                    End If
                Else
                    ' Example: with the first draw at 09:00 and the last at 23:00, at 23:30 the
                    ' 30-minute gap exceeds 5, so 更新时间点 becomes 08:58 tomorrow; at 08:00 it
                    ' becomes 08:58 today.
                    If (Now - CDate(Format(Now, "yyyy-MM-dd") & 末开时间(Array.IndexOf(全部彩票名称, 彩票名称)))).TotalMinutes > 5 Then
                        更新时间点 = CDate(Format(Now.AddDays(1), "yyyy-MM-dd") & 首开时间(Array.IndexOf(全部彩票名称, 彩票名称))).AddMinutes(-2)
                    ElseIf (Now - CDate(Format(Now, "yyyy-MM-dd") & 首开时间(Array.IndexOf(全部彩票名称, 彩票名称)))).TotalMinutes < -5 Then
                        更新时间点 = CDate(Format(Now, "yyyy-MM-dd") & 首开时间(Array.IndexOf(全部彩票名称, 彩票名称))).AddMinutes(-2)
                    End If
                End If
            End If
        End If

        for_I = Array.IndexOf(全部彩票名称, 彩票名称)
        ' The route is refreshed when at least 40 seconds have passed since 更新时间点 and fewer rows
        ' than one period's issue count came back; both branches return lst_Data, the first by
        ' assigning the function name.
        If (Now - 更新时间点).TotalSeconds >= 40 AndAlso lst_Data.Count < 一天或年销售期数(for_I) Then           '时间小于40秒时,不更新数据
            获取缺少数据 = lst_Data
            获取最快线路()
        Else
            Return lst_Data
        End If

    End Function
#End Region

#Region " 手动下载数据 "
    ''' <summary>
    ''' 手动下载数据 
    ''' </summary>
    ''' <param name="方式">下载方式</param>
    ''' <param name="期数">取多少期以后的数据</param>
    ''' <param name="天数">取多少天的数据</param>
    ''' <returns>标准格式数组</returns>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Function 手动下载数据(ByVal 方式 As String, ByVal 期数 As Integer, ByVal 天数 As Integer) As List(Of String())
        Dim for_I As Integer
        Dim arrData() As String = {}
        Dim lst_Data As New List(Of String())
        Dim str日期 As String, intOrder As Integer, intInputted As Integer
        Dim lstTemp As New List(Of String())

        ' Non high-frequency lotteries bypass paging and jump past the trimming straight to the
        ' status update.
        If 高频属性(Array.IndexOf(全部彩票名称, 彩票名称)) = False Then
            lst_Data = 返回低频彩票数据()
            GoTo label_Done
        End If

        ' These names are fetched by issue count even when 方式 asks for days; 方式 still selects the
        ' trimming below.
        If 彩票名称 = "上证A股" OrElse 彩票名称 = "深证A股" OrElse 彩票名称 = "道琼斯" OrElse 彩票名称 = "GD11选5" Then
            lstTemp = 获取缺少数据("", 期数, False) : lst_Data.Clear()
            GoTo label_End
        End If

        ' 最新天数 starts 天数 days back; any 方式 other than the two named starts 10 days back with no
        ' count limit.
        If 方式 = "最新天数" Then
            lstTemp = 获取缺少数据(Format(Now.AddDays(-天数), "yyyyMMdd") & "-001", 0, False) : lst_Data.Clear()
        ElseIf 方式 = "最新期数" Then
            lstTemp = 获取缺少数据("", 期数, False) : lst_Data.Clear()
        Else
            lstTemp = 获取缺少数据(Format(Now.AddDays(-10), "yyyyMMdd") & "-001", 0, False) : lst_Data.Clear()
        End If

label_End:
        For for_I = 0 To lstTemp.Count - 1
            lst_Data.Add(lstTemp(for_I))
        Next

        If lst_Data.Count > 0 Then

            Select Case 方式
                ' 全部 returns before the status text is updated.
                Case "全部"
                    Return lst_Data

                Case "最新期数"
                    ' Removes all but the newest 期数 rows: with 12 rows and 期数 = 10, indexes 1 and
                    ' 0 go. When 期数 is at or above the count, nothing is removed.
                    For for_I = lst_Data.Count - 期数 - 1 To 0 Step -1
                        lst_Data.RemoveAt(for_I)
                    Next

                Case "最新天数"
                    str日期 = lst_Data(lst_Data.Count - 1)(0).Split("-")(0)
                    intInputted = 0

                    ' Walks back from the newest row, counting date changes; at the row where the
                    ' count reaches 天数, that row and everything older are removed. With dates D1,
                    ' D2, D2, D3, D3 and 天数 = 2, the second change comes at index 0, leaving D2
                    ' and D3. With 天数 = 0 the first row matches at once and the list is emptied.
                    For for_I = lst_Data.Count - 1 To 0 Step -1
                        If lst_Data(for_I)(0).Split("-")(0) <> str日期 Then
                            intInputted += 1
                            str日期 = lst_Data(for_I)(0).Split("-")(0)
                        End If
                        If intInputted = 天数 Then
                            For intOrder = for_I To 0 Step -1
                                lst_Data.RemoveAt(intOrder)
                            Next
                            Exit For
                        End If
                    Next

            End Select

        End If

label_Done:
        StatusLabel.Text = 彩票名称 & " 彩种更新数据OK..！"
        Application.DoEvents()

        Return lst_Data
    End Function
#End Region


    ''' <summary>
    ''' 以5分钟为一期来计算
    ''' </summary>
    <Runtime.CompilerServices.MethodImpl(Runtime.CompilerServices.MethodImplOptions.NoInlining)>
    Public Function PK10期号转标准(ByVal 期号 As String, ByVal 开奖时间 As Date) As String
        Dim intOrder As Integer
        Dim begin_time As Date = CDate(Format(开奖时间, "yyyy-MM-dd") & " 00:05:00")
        Dim end_time As Date = CDate(Format(开奖时间, "yyyy-MM-dd") & " 23:55:00")

        ' The number counts 5-minute slots from 00:05: 00:05 gives 1, and 00:17 is 12 minutes in,
        ' so floor(2.4) = 2 gives 3. Times before 00:05 give 0.
        intOrder = 1 + Math.Floor((开奖时间 - begin_time).TotalMinutes / 5)

        ' The number, formatted as -000, is added to the date pattern, so the result reads as the
        ' date followed by a three-digit sequence such as -003.
        Return Format(开奖时间, "yyyy-MM-dd" & Format(intOrder, "-000"))

    End Function

End Class
