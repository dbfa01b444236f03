' Downloads one page of draw results for the lottery named in 彩票名称 from the source chosen by 线路
' and turns the page text into a jagged array of rows, most of three cells: a label that usually
' gets a separator put at index 8, a joined number list, and a time string that Date.Parse reads.
' Each route builds its address from its own index-aligned name and code tables, cuts one block
' out of the page with StringTable markers, splits it into rows and then reformats labels and
' numbers by the two-way 数字型 flag. On page 1 most routes also set the shared 更新时间点 from a row's
' time plus a fixed number of minutes. The shared fields 失败次数 and stopxc decide whether an empty
' page is fetched again. Parse errors inside a route's Try give an empty array, and an unhandled
' 线路 gives Nothing.
Imports System.Text
Imports StringResources

Partial Public Class LotteryDataLoader

    ''' <summary>
    ''' 页号 1 is the first page: routes that work by date turn it into Now.AddDays(1 - 页号), so page 1
    ''' means today and page 2 yesterday, unless a route moves back one more day. Callers must
    ''' handle both an empty array (parse failure) and Nothing (a 线路 with no branch).
    ''' </summary>
    Function 获取某页数据(ByVal 页号 As Integer) As String()()
        ' The outer loop repeats only through Continue Do after an empty page, or when 线路 2 is
        ' rewritten to 3 and control falls through to Loop. Every other path leaves with Return,
        ' so route 2 has no code of its own and fetches exactly as route 3.
        Do
            ' Route 0 builds its address from the Route0Codes entry and a signed page offset, cuts
            ' one block from the page, and turns each row into three cells, swapping the contents
            ' of cells 1 and 2 along the way.
            If 线路 = 0 Then
                Dim url1 As Uri, url2 As Uri, html1 As String
                Dim 数组() As String
                Dim numofp, i, j As Integer
                Dim lst As List(Of String), lst2 As List(Of String())
                Dim s2, s3 As String
                Dim 网页获取 As 返回网页源码
                Dim 数字型 As String
                html1 = ""
                lst = New List(Of String)
                lst2 = New List(Of String())
                ' 数字型属性 only selects one of two StringTable strings (4828 or 4838), used as a
                ' two-way flag. The ElseIf tests further down assume 数字型 holds exactly one of
                ' them. Lotteries flagged here get their numbers run together; the others get
                ' them joined by the 480 separator.
                If 数字型属性(Array.IndexOf(全部彩票名称, 彩票名称)) = True Then
                    数字型 = StringTable.GfVYcw6Lte(4828)
                Else
                    数字型 = StringTable.GfVYcw6Lte(4838)
                End If
                ' numofp is the page actually requested. 页号 stays unchanged because the page-1
                ' checks and the status text below read it.
                numofp = 页号
                If numofp = 1 Then
                    ' While Now lies between the two StringTable times 4848 and 4862, page 1 is
                    ' requested as page 2; outside that window it stays 1. Only page 1 is shifted,
                    ' so inside the window pages 1 and 2 both request the same address.
                    If (Now >= Date.Parse(StringTable.GfVYcw6Lte(4848))) And (Now <= Date.Parse(StringTable.GfVYcw6Lte(4862))) Then
                        numofp = 2
                    Else
                        numofp = 1
                    End If
                End If
                编码 = System.Text.Encoding.UTF8
                ' Array.IndexOf gives -1 when 彩票名称 is not in Route0Lotteries.
                ' Route0Codes(-1) then throws outside the Try and the exception reaches
                ' the caller. The two tables must stay index-aligned.
                j = Array.IndexOf(Route0Lotteries, 彩票名称)
                ' Lotteries in this five-name list take address part 4972; all others take 4988.
                ' The rest of the address is the same for both.
                If {StringTable.GfVYcw6Lte(1406), StringTable.GfVYcw6Lte(1454), StringTable.GfVYcw6Lte(1350), StringTable.GfVYcw6Lte(1336), StringTable.GfVYcw6Lte(1364)}.Contains(彩票名称) Then
                    ' -(numofp - 1) maps page 1 to 0, page 2 to -1 and page 3 to -2. The &
                    ' operator turns the integer into text, so the address ends in 0, -1 or -2.
                    url1 = New Uri(StringTable.GfVYcw6Lte(4876) & Route0Codes(j) & StringTable.GfVYcw6Lte(4972) & -(numofp - 1))
                Else
                    url1 = New Uri(StringTable.GfVYcw6Lte(4876) & Route0Codes(j) & StringTable.GfVYcw6Lte(4988) & -(numofp - 1))
                End If
                url2 = New Uri(StringTable.GfVYcw6Lte(4876) & Route0Codes(j))
                网页获取 = New 返回网页源码
                ' The page is decoded as UTF-8. An empty string is the only failure signal checked
                ' before parsing.
                html1 = 网页获取.DownloadPage(url1.ToString, System.Text.Encoding.UTF8)
                ' An empty page with stopxc False adds one to 失败次数. This function never resets the
                ' counter, so if it enters at 0 the first empty page retries through Continue Do
                ' and a second one (counter 2) goes on to parse the empty text. When stopxc is
                ' True, nothing is counted and no retry happens.
                If html1 = "" And stopxc = False Then
                    失败次数 = 失败次数 + 1
                    If 失败次数 <= 1 Then
                        Continue Do
                    End If
                End If
                ' With empty text every Split returns one empty piece, RemoveAt(0) leaves no rows,
                ' and on page 1 the lst2(0) lookup throws into the Catch. On later pages the empty
                ' array is returned after the status update.
                Try
                    ' .Last keeps the text after the final 5004, and the next line cuts it at the
                    ' first 5016, so only that slice is parsed. A page with no 5004 is parsed
                    ' whole.
                    html1 = Split(html1, StringTable.GfVYcw6Lte(5004)).Last
                    html1 = Split(html1, StringTable.GfVYcw6Lte(5016))(0)
                    ' Rows are separated by 5036. RemoveAt(0) drops the text before the first row
                    ' marker, so a slice with no marker yields no rows.
                    lst = Split(html1, StringTable.GfVYcw6Lte(5036)).ToList
                    lst.RemoveAt(0)
                    For i = 0 To lst.Count - 1
                        ' RemoveEmptyEntries drops empty pieces between adjacent 5048 markers, so
                        ' cell indexes count only the non-empty pieces.
                        lst2.Add(lst(i).Split({StringTable.GfVYcw6Lte(5048)}, StringSplitOptions.RemoveEmptyEntries))
                    Next
                    ' The loop runs from the end because the RemoveAt below deletes the current
                    ' row. Going backwards keeps the indexes of rows still to be visited valid.
                    For i = lst2.Count - 1 To 0 Step -1
                        ' ReDim Preserve pads a short row to three cells with Nothing and trims a
                        ' longer row to three. A Nothing in cell 2 makes s3.Split throw, which
                        ' empties the whole page through the Catch.
                        ReDim Preserve lst2(i)(2)
                        ' Split(...)(1) yields only the text between the first and second 5062,
                        ' here and in similar calls below. A cell without 5062 makes index 1 throw
                        ' and ends the page in the Catch.
                        lst2(i)(0) = Split(lst2(i)(0), StringTable.GfVYcw6Lte(5062))(1)
                        ' The old cells 1 and 2 are saved in s2 and s3 before either is
                        ' overwritten. The number list for cell 1 comes from the old cell 2, and
                        ' cell 2 becomes the part of the old cell 1 after its first 5062. Changing
                        ' the order of these writes would read a cell that has already been
                        ' rewritten.
                        s2 = lst2(i)(1)
                        s3 = lst2(i)(2)
                        数组 = s3.Split({StringTable.GfVYcw6Lte(5068), StringTable.GfVYcw6Lte(5062)}, StringSplitOptions.RemoveEmptyEntries)
                        数组 = FilterNumericItems(数组)
                        ' A row with no usable numbers gets an empty cell 1, and the check after
                        ' the formatting removes that row.
                        If 数组.Length = 0 Then
                            lst2(i)(1) = ""
                        Else
                            lst2(i)(1) = Join(数组, StringTable.GfVYcw6Lte(436))
                        End If
                        lst2(i)(2) = Split(s2, StringTable.GfVYcw6Lte(5062))(1)
                        ' Only the listed lotteries get a separator in their label: 442 for four
                        ' names and 5074 for 1392. The rest keep the label as parsed. Insert(8,
                        ' ...) needs at least eight characters, and a shorter label throws and
                        ' empties the page.
                        If 数字型 = StringTable.GfVYcw6Lte(4828) Then
                            Select Case 彩票名称
                                Case StringTable.GfVYcw6Lte(1322), StringTable.GfVYcw6Lte(1336), StringTable.GfVYcw6Lte(1350), StringTable.GfVYcw6Lte(1364)
                                    ' Example: the label ABCDEFGHIJ becomes ABCDEFGH, then the 442
                                    ' string, then IJ.
                                    lst2(i)(0) = lst2(i)(0).Insert(8, StringTable.GfVYcw6Lte(442))
                                Case StringTable.GfVYcw6Lte(1392)
                                    lst2(i)(0) = lst2(i)(0).Insert(8, StringTable.GfVYcw6Lte(5074))
                            End Select
                            ' Removing every 436 runs the numbers together, so three numbers
                            ' joined as n1, 436, n2, 436, n3 become n1n2n3.
                            lst2(i)(1) = lst2(i)(1).Replace(StringTable.GfVYcw6Lte(436), "")
                        ElseIf 数字型 = StringTable.GfVYcw6Lte(4838) Then
                            Select Case 彩票名称
                                Case StringTable.GfVYcw6Lte(1406), StringTable.GfVYcw6Lte(1454), StringTable.GfVYcw6Lte(1438), StringTable.GfVYcw6Lte(1422)
                                    lst2(i)(0) = lst2(i)(0).Insert(8, StringTable.GfVYcw6Lte(5074))
                            End Select
                            ' For 4838 lotteries each 436 between numbers becomes the 480 string.
                            ' The numbers themselves stay as filtered.
                            lst2(i)(1) = lst2(i)(1).Replace(StringTable.GfVYcw6Lte(436), StringTable.GfVYcw6Lte(480))
                        End If
                        ' Rows whose number list ended up empty are removed here, after
                        ' formatting, so they never reach the time calculation or the result.
                        If lst2(i)(1) = "" Then
                            lst2.RemoveAt(i)
                        End If
                    Next
                    ' Only page 1 sets 更新时间点, and it reads row 0 before the Reverse below.
                    If 页号 = 1 Then
                        If 彩票名称 = StringTable.GfVYcw6Lte(1322) Then
                            ' For 1322 the time part after the first space is compared strictly
                            ' with the two StringTable times 5082 and 5096. Inside that window the
                            ' next update is 10 minutes after the row time, outside it 5 minutes.
                            ' Example: a row at 12:00 inside the window gives 12:10. A time string
                            ' with no space makes Split(" ")(1) throw and empties the page.
                            If (Date.Parse(lst2(0)(2).Split(" ")(1)) > Date.Parse(StringTable.GfVYcw6Lte(5082))) And (Date.Parse(lst2(0)(2).Split(" ")(1)) < Date.Parse(StringTable.GfVYcw6Lte(5096))) Then
                                更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(10)
                            Else
                                更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(5)
                            End If
                        ElseIf 彩票名称 = StringTable.GfVYcw6Lte(1392) Then
                            更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(30)
                        Else
                            更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(10)
                        End If
                    End If
                    ' The label shows the lottery name, the route and the page, joined by the
                    ' 5110, 5118 and 5124 strings.
                    StatusLabel.Text = 彩票名称 & StringTable.GfVYcw6Lte(5110) & 线路 & StringTable.GfVYcw6Lte(5118) & 页号 & StringTable.GfVYcw6Lte(5124)
                    ' DoEvents lets the form repaint the label and handle queued messages before
                    ' the method returns. Any event handler waiting in the queue runs inside this
                    ' call.
                    Windows.Forms.Application.DoEvents()
                    ' Reverse flips the rows, so the row used for 更新时间点 comes last in the returned
                    ' array.
                    lst2.Reverse()
                    Return lst2.ToArray
                Catch ex As Exception
                    ' Any exception in parsing is swallowed and an empty array is returned, so
                    ' callers cannot tell a bad page from a page with no rows.
                    lst2.Clear()
                    Return lst2.ToArray
                End Try
            ElseIf 线路 = 1 Then
                ' Route 1 reads pages in the encoding named by StringTable 4268 and parses each
                ' row under its own Try, so one bad row does not discard the page.
                Dim url1 As Uri, url2 As Uri, html1 As String
                Dim 数字型 As String
                Dim 数组2() As String
                Dim i, j As Integer
                Dim lst As List(Of String), lst2 As List(Of String())
                Dim s As String
                Dim 数组4()() As String
                Dim 网页获取 As 返回网页源码
                html1 = ""
                lst = New List(Of String)
                lst2 = New List(Of String())
                数组4 = New String()() {}
                If 数字型属性(Array.IndexOf(全部彩票名称, 彩票名称)) = True Then
                    数字型 = StringTable.GfVYcw6Lte(4828)
                Else
                    数字型 = StringTable.GfVYcw6Lte(4838)
                End If
                编码 = System.Text.Encoding.GetEncoding(StringTable.GfVYcw6Lte(4268))
                ' For an unlisted name, i is -1 and Route1Codes(i) throws outside the
                ' Try.
                i = Array.IndexOf(Route1Lotteries, 彩票名称)
                ' Unlike route 0, the page number goes into the address unchanged after part 5204,
                ' so page 3 ends the address in 3.
                url1 = New Uri(StringTable.GfVYcw6Lte(5140) & Route1Codes(i) & StringTable.GfVYcw6Lte(5204) & 页号)
                url2 = New Uri(StringTable.GfVYcw6Lte(5140) & Route1Codes(i) & StringTable.GfVYcw6Lte(5244))
                网页获取 = New 返回网页源码
                html1 = 网页获取.DownloadPage(url1.ToString, System.Text.Encoding.GetEncoding(StringTable.GfVYcw6Lte(4268)))
                If html1 = "" And stopxc = False Then
                    失败次数 = 失败次数 + 1
                    If 失败次数 <= 1 Then
                        Continue Do
                    End If
                End If
                Try
                    ' Takes the text between the first 5250 and the next 5016. A page without
                    ' 5250, the empty page included, makes index 1 throw, and the Catch returns an
                    ' empty array.
                    html1 = Split(Split(html1, StringTable.GfVYcw6Lte(5250))(1), StringTable.GfVYcw6Lte(5016))(0)
                    ' Rows are split on 5306 with empty pieces removed, and RemoveAt(0) drops the
                    ' first piece. If no pieces were found, RemoveAt(0) itself throws and the
                    ' result is empty.
                    lst = html1.Split({StringTable.GfVYcw6Lte(5306)}, StringSplitOptions.RemoveEmptyEntries).ToList
                    lst.RemoveAt(0)
                    ' ReDim gives one slot per row. Each slot then takes that row's cells split on
                    ' 5048 with empties removed.
                    ReDim 数组4(lst.Count - 1)
                    For i = 0 To lst.Count - 1
                        数组4(i) = lst(i).Split({StringTable.GfVYcw6Lte(5048)}, StringSplitOptions.RemoveEmptyEntries)
                    Next
                    ' The two loops differ only in the join of the numbers: run together for 4828,
                    ' joined with 480 for 4838. A row with fewer than three cells throws inside
                    ' its own Try and is skipped.
                    If 数字型 = StringTable.GfVYcw6Lte(4828) Then
                        For j = 0 To 数组4.Length - 1
                            Try
                                ' Cell 0 takes the text before the first 5320, then whatever
                                ' follows the last 5062 in it. Because .Last is used, a cell
                                ' without 5062 keeps its whole text instead of throwing.
                                s = 数组4(j)(0)
                                数组4(j)(0) = Split(Split(s, StringTable.GfVYcw6Lte(5320))(0), StringTable.GfVYcw6Lte(5062)).Last
                                ' As in route 0, cells 1 and 2 trade roles: the numbers come from
                                ' the old cell 2 split on 346, and the time is the part of the old
                                ' cell 1 after its last 5062. s holds each old value before it is
                                ' overwritten.
                                s = 数组4(j)(2)
                                数组2 = s.Split({StringTable.GfVYcw6Lte(346)}, StringSplitOptions.RemoveEmptyEntries)
                                数组2 = FilterNumericItems(数组2)
                                s = 数组4(j)(1)
                                数组4(j)(1) = Join(数组2, "")
                                数组4(j)(2) = Split(s, StringTable.GfVYcw6Lte(5062)).Last
                                ' A new three-cell array is added, so any extra cells in the raw
                                ' row are dropped here.
                                lst2.Add({数组4(j)(0), 数组4(j)(1), 数组4(j)(2)})
                            Catch ex As Exception

                            End Try
                        Next
                    ElseIf 数字型 = StringTable.GfVYcw6Lte(4838) Then
                        ' Same steps as the 4828 loop above, except that the numbers are joined
                        ' with 480.
                        For j = 0 To 数组4.Length - 1
                            Try
                                s = 数组4(j)(0)
                                数组4(j)(0) = Split(Split(s, StringTable.GfVYcw6Lte(5320))(0), StringTable.GfVYcw6Lte(5062)).Last
                                s = 数组4(j)(2)
                                数组2 = s.Split({StringTable.GfVYcw6Lte(346)}, StringSplitOptions.RemoveEmptyEntries)
                                数组2 = FilterNumericItems(数组2)
                                s = 数组4(j)(1)
                                数组4(j)(1) = Join(数组2, StringTable.GfVYcw6Lte(480))
                                数组4(j)(2) = Split(s, StringTable.GfVYcw6Lte(5062)).Last
                                lst2.Add({数组4(j)(0), 数组4(j)(1), 数组4(j)(2)})
                            Catch ex As Exception

                            End Try
                        Next
                    End If
                    ' Labels are changed only after all rows are built. Every 4828 lottery gets
                    ' 442 at index 8, and every 4838 lottery gets 5074 there except 1616, whose
                    ' labels stay as parsed.
                    For j = lst2.Count - 1 To 0 Step -1
                        If 数字型 = StringTable.GfVYcw6Lte(4828) Then
                            lst2(j)(0) = lst2(j)(0).Insert(8, StringTable.GfVYcw6Lte(442))
                        ElseIf 数字型 = StringTable.GfVYcw6Lte(4838) Then
                            If 彩票名称 <> StringTable.GfVYcw6Lte(1616) Then
                                lst2(j)(0) = lst2(j)(0).Insert(8, StringTable.GfVYcw6Lte(5074))
                            End If
                        End If
                    Next
                    数组4 = lst2.ToArray
                    ' Page 1 sets 更新时间点 from row 0 of the cleaned rows, before the Reverse below.
                    ' The minute offsets match route 0, with an extra 5-minute case for 1616.
                    If 页号 = 1 Then
                        If 彩票名称 = StringTable.GfVYcw6Lte(1322) Then
                            If (Date.Parse(数组4(0)(2).Split(" ")(1)) > Date.Parse(StringTable.GfVYcw6Lte(5082))) And (Date.Parse(数组4(0)(2).Split(" ")(1)) < Date.Parse(StringTable.GfVYcw6Lte(5096))) Then
                                更新时间点 = Date.Parse(数组4(0)(2)).AddMinutes(10)
                            Else
                                更新时间点 = Date.Parse(数组4(0)(2)).AddMinutes(5)
                            End If
                        ElseIf 彩票名称 = StringTable.GfVYcw6Lte(1392) Then
                            更新时间点 = Date.Parse(数组4(0)(2)).AddMinutes(30)
                            ' For 1392, and only on page 1, every 442 in its labels becomes 5074.
                            ' Later pages keep whatever separator the loop above inserted.
                            For j = 0 To 数组4.Length - 1
                                数组4(j)(0) = Replace(数组4(j)(0), StringTable.GfVYcw6Lte(442), StringTable.GfVYcw6Lte(5074))
                            Next
                        ElseIf 彩票名称 = StringTable.GfVYcw6Lte(1616) Then
                            更新时间点 = Date.Parse(数组4(0)(2)).AddMinutes(5)
                        Else
                            更新时间点 = Date.Parse(数组4(0)(2)).AddMinutes(10)
                        End If
                    End If
                    StatusLabel.Text = 彩票名称 & StringTable.GfVYcw6Lte(5110) & 线路 & StringTable.GfVYcw6Lte(5118) & 页号 & StringTable.GfVYcw6Lte(5124)
                    Windows.Forms.Application.DoEvents()
                    ' Array.Reverse works in place, so the row that set 更新时间点 is returned last.
                    Array.Reverse(数组4)
                    Return 数组4
                Catch ex As Exception
                    数组4 = New String()() {}
                    ' A failure outside the per-row Trys, such as a missing 5250 or an empty
                    ' page-1 result, returns a new empty array.
                    Return 数组4
                End Try
            ElseIf 线路 = 2 Then
                线路 = 3

            ElseIf 线路 = 4 Then
                ' Route 4 merges two sources. Rows come from the 5326 page, then one row from the
                ' 5532 page is appended at the end and dropped again if its label matches the row
                ' before it.
                Dim html As String
                Dim url1, url2 As Uri
                Dim 数组() As String
                Dim 数组0()() As String
                Dim i As Integer
                Dim lst As List(Of String)
                html = ""
                lst = New List(Of String)
                数组0 = New String()() {}
                数组 = New String() {}
                编码 = System.Text.Encoding.GetEncoding(StringTable.GfVYcw6Lte(4268))
                ' url1 and url2 hold the same address. url2 is passed both as the address and as
                ' the third argument.
                url2 = New Uri(StringTable.GfVYcw6Lte(5326))
                url1 = New Uri(StringTable.GfVYcw6Lte(5326))
                html = FetchPageWithReferer(url2, CookieHeader, url2)
                If html = "" And stopxc = False Then
                    失败次数 = 失败次数 + 1
                    If 失败次数 <= 1 Then
                        Continue Do
                    End If
                End If
                Try
                    ' Keeps the text between the first 5448 and the next 5494. Without 5448, index
                    ' 1 throws and an empty array is returned before the second source is fetched.
                    html = Split(html, StringTable.GfVYcw6Lte(5448))(1)
                    html = Split(html, StringTable.GfVYcw6Lte(5494))(0)
                    ' Rows are split on 5522 without removing empties, and the piece before the
                    ' first marker is dropped.
                    lst = Split(html, StringTable.GfVYcw6Lte(5522)).ToList
                    lst.RemoveAt(0)
                    ' One slot per row. A slice with no marker gives zero rows, and the second
                    ' source then has no previous row to compare with.
                    ReDim 数组0(lst.Count - 1)
                    For i = 0 To lst.Count - 1
                        数组 = lst(i).Split({StringTable.GfVYcw6Lte(5068), StringTable.GfVYcw6Lte(5062)}, StringSplitOptions.RemoveEmptyEntries)
                        数组 = FilterNumericItems(数组)
                        ' Each row gets exactly two cells. Cell 0 is filtered piece 1 with 442 put
                        ' at index 8, and cell 1 is filtered piece 2; piece 0 is ignored. Example:
                        ' pieces {P, L, N} give the row {L with 442 at index 8, N}. A row with
                        ' fewer than three filtered pieces throws and empties the whole result.
                        ReDim 数组0(i)(1)
                        数组0(i)(0) = 数组(1)
                        数组0(i)(0) = 数组0(i)(0).Insert(8, StringTable.GfVYcw6Lte(442))
                        数组0(i)(1) = 数组(2)
                    Next
                Catch ex As Exception
                    数组0 = New String()() {}
                    Return 数组0
                End Try
                ' The second source is read as UTF-8, while the first page was fetched with 编码 set
                ' to the 4268 encoding.
                url2 = New Uri(StringTable.GfVYcw6Lte(5532))
                Dim 返回网页内容 As New 返回网页源码
                html = 返回网页内容.DownloadPage(url2.ToString, System.Text.Encoding.UTF8)
                ' An empty page counts a failure like the first one. Continue Do reruns the
                ' whole branch, first page included, while the counter is at most 1.
                If html = "" And stopxc = False Then
                    失败次数 = 失败次数 + 1
                    If 失败次数 <= 1 Then
                        Continue Do
                    End If
                End If
                Try
                    ' Split(...)(3) needs at least three 5582 markers. The next two steps narrow
                    ' the slice to the text after the first 4704 and before the first 5594.
                    html = Split(html, StringTable.GfVYcw6Lte(5582))(3)
                    html = Split(html, StringTable.GfVYcw6Lte(4704))(1)
                    html = Split(html, StringTable.GfVYcw6Lte(5594))(0)
                    ' ReDim Preserve grows the array by one and keeps every row, and the next
                    ' ReDim gives the new last slot two empty cells. Example: five rows at indexes
                    ' 0 to 4 become six, and the appended row is index 5.
                    ReDim Preserve 数组0(数组0.Length)
                    ' The new row's label is the text between the first 5118 and the next 5320,
                    ' with 5074 put at index 8. Its numbers are all the filtered pieces run
                    ' together.
                    ReDim 数组0(数组0.Length - 1)(1)
                    数组0(数组0.Length - 1)(0) = Split(Split(html, StringTable.GfVYcw6Lte(5118))(1), StringTable.GfVYcw6Lte(5320))(0)
                    数组0(数组0.Length - 1)(0) = 数组0(数组0.Length - 1)(0).Insert(8, StringTable.GfVYcw6Lte(5074))
                    数组 = html.Split({StringTable.GfVYcw6Lte(5068), StringTable.GfVYcw6Lte(5062)}, StringSplitOptions.RemoveEmptyEntries)
                    数组 = FilterNumericItems(数组)
                    数组0(数组0.Length - 1)(1) = Join(数组, "")
                    ' A label equal to the previous row's means the same draw is already listed,
                    ' so the array shrinks back by one. Example: six rows with labels equal at
                    ' indexes 4 and 5 become five. With zero first-page rows, index Length - 2 is
                    ' -1, which throws, and the result is empty.
                    If 数组0(数组0.Length - 1)(0) = 数组0(数组0.Length - 2)(0) Then
                        ReDim Preserve 数组0(数组0.Length - 2)
                    End If
                Catch ex As Exception
                    数组0 = New String()() {}
                    Return 数组0
                End Try
                ' This route shows only the lottery name and 5610, without the route and page that
                ' the others show.
                StatusLabel.Text = 彩票名称 & StringTable.GfVYcw6Lte(5610)
                Windows.Forms.Application.DoEvents()
                ' Route 4 sets no 更新时间点 and returns the rows in page order, with the second
                ' source's row last.
                Return 数组0
            ElseIf 线路 = 3 Then
                ' Route 3 reads page 1 from an address carrying today's date and retries inside
                ' its own inner loop. Later pages come from a second address that carries the day
                ' asked for.
                Dim url1 As Uri, html1, 号码 As String
                Dim 数组, 日期, 数字型 As String
                Dim 数组2(), 数组3()() As String
                Dim 数组1() As String
                Dim i, j As Integer
                Dim lst As List(Of String), lst2 As List(Of String())
                Dim s, s2, s3 As String
                html1 = ""
                lst = New List(Of String)
                数组3 = New String()() {}
                数组1 = New String() {}
                lst2 = New List(Of String())
                If 数字型属性(Array.IndexOf(全部彩票名称, 彩票名称)) = True Then
                    数字型 = StringTable.GfVYcw6Lte(4828)
                Else
                    数字型 = StringTable.GfVYcw6Lte(4838)
                End If
                编码 = System.Text.Encoding.UTF8
                ' On page 1 the Route3Codes(j) lookup happens inside the Try, so an unlisted name
                ' (j = -1) ends in the Catch. On later pages it is outside any Try and the
                ' exception reaches the caller.
                j = Array.IndexOf(Route3Lotteries, 彩票名称)
                ' Both paths leave their rows in 数组3, which the shared status update and Return at
                ' the end of this branch use.
                If 页号 = 1 Then

                    ' Continue Do inside this loop restarts only this inner loop, so a retry
                    ' rebuilds the address from the current time and fetches again. The Exit Do
                    ' after the Try leaves after one pass.
                    Do
                        Try
                            ' The address ends in Now formatted with 5798, so page 1 always asks
                            ' for the current day.
                            url1 = New Uri(StringTable.GfVYcw6Lte(5624) & Route3Codes(j) & StringTable.GfVYcw6Lte(5782) & Format(Now, StringTable.GfVYcw6Lte(5798)))

                            ' The same Uri is passed as both the first and the third argument.
                            html1 = FetchPageWithReferer(url1, CookieHeader, url1)
                            ' An empty page counts a failure and restarts the inner loop
                            ' while the counter is at most 1.
                            If html1 = "" And stopxc = False Then
                                失败次数 = 失败次数 + 1
                                If 失败次数 <= 1 Then
                                    Continue Do
                                End If
                            End If
                            ' Rows are split on 5822, and RemoveAt(0) drops the text before the
                            ' first row.
                            lst = Split(html1, StringTable.GfVYcw6Lte(5822)).ToList
                            lst.RemoveAt(0)
                            For i = 0 To lst.Count - 1

                                ' The label is the text between 5844 and the next 346. Cell 1 is
                                ' the text between 5864 and 5882 with every 346 removed, and a row
                                ' whose numbers come out empty is skipped before its time is read.
                                s = lst(i)
                                号码 = Split(s, StringTable.GfVYcw6Lte(5844))(1)
                                号码 = Split(号码, StringTable.GfVYcw6Lte(346))(0)
                                s3 = Split(s, StringTable.GfVYcw6Lte(5864))(1)
                                s3 = Split(s3, StringTable.GfVYcw6Lte(5882))(0)
                                s3 = Replace(s3, StringTable.GfVYcw6Lte(346), "")
                                If s3 = "" Then
                                    Continue For
                                End If
                                ' The time is the text between 5888 and the next 346.
                                s2 = Split(Split(s, StringTable.GfVYcw6Lte(5888))(1), StringTable.GfVYcw6Lte(346))(0)
                                If 数字型 = StringTable.GfVYcw6Lte(4828) Then

                                    ' For names containing 5916 the label gets the first two
                                    ' digits of the current year in front and 442 after its sixth
                                    ' character. Example: an eight-character label ABCDEFGH
                                    ' becomes two year digits, ABCDEF, 442, GH, which puts the
                                    ' separator at index 8 as the Insert(8) form does.
                                    If 彩票名称.Contains(StringTable.GfVYcw6Lte(5916)) = True Then
                                        号码 = Now.Year.ToString.Substring(0, 2) & 号码.Insert(6, StringTable.GfVYcw6Lte(442))
                                    Else
                                        号码 = 号码.Insert(8, StringTable.GfVYcw6Lte(442))
                                    End If

                                    s3 = s3.Replace(StringTable.GfVYcw6Lte(436), "")
                                ElseIf 数字型 = StringTable.GfVYcw6Lte(4838) Then

                                    ' Only 1438 keeps its label length and gets 5074 at index 8.
                                    ' Every other 4838 lottery gets the year prefix with 5074
                                    ' after the sixth character.
                                    If 彩票名称 = StringTable.GfVYcw6Lte(1438) Then
                                        号码 = 号码.Insert(8, StringTable.GfVYcw6Lte(5074))
                                    Else
                                        号码 = Now.Year.ToString.Substring(0, 2) & 号码.Insert(6, StringTable.GfVYcw6Lte(5074))
                                    End If
                                    s3 = s3.Replace(StringTable.GfVYcw6Lte(436), StringTable.GfVYcw6Lte(480))
                                End If
                                ' Each row is a new array literal, so no Clone is needed here.
                                lst2.Add({号码, s3, s2})

                            Next
                            数组3 = lst2.ToArray
                            ' This block runs only for page 1, so no 页号 test is needed. Row 0 is
                            ' read before the Reverse below.
                            If 彩票名称 = StringTable.GfVYcw6Lte(1322) Then
                                If (Date.Parse(数组3(0)(2).Split(" ")(1)) > Date.Parse(StringTable.GfVYcw6Lte(5082))) And (Date.Parse(数组3(0)(2).Split(" ")(1)) < Date.Parse(StringTable.GfVYcw6Lte(5096))) Then
                                    更新时间点 = Date.Parse(数组3(0)(2)).AddMinutes(10)
                                Else
                                    更新时间点 = Date.Parse(数组3(0)(2)).AddMinutes(5)
                                End If
                            ElseIf 彩票名称 = StringTable.GfVYcw6Lte(1392) Then
                                更新时间点 = Date.Parse(数组3(0)(2)).AddMinutes(30)
                            Else
                                更新时间点 = Date.Parse(数组3(0)(2)).AddMinutes(10)
                            End If
                            ' Reversed in place, so the row that set 更新时间点 ends up last.
                            Array.Reverse(数组3)

                        Catch ex As Exception
                            ' An exception counts as a failure only when the page was empty. On a
                            ' non-empty page the parse error falls through to Exit Do, and the
                            ' function returns whatever 数组3 then holds. Trace for an empty page
                            ' with the counter already above 1: no rows, 数組3(0) throws, the
                            ' counter rises again with no retry, and an empty array is returned.
                            If html1 = "" And stopxc = False Then
                                失败次数 = 失败次数 + 1
                                If 失败次数 <= 1 Then
                                    Continue Do
                                End If
                            End If
                        End Try
                        ' Reached after a successful pass, or after a Catch that did not ask for a
                        ' retry.
                        Exit Do
                    Loop
                Else

                    日期 = Format(Now.AddDays(1 - 页号), StringTable.GfVYcw6Lte(5798))
                    ' Later pages use 日期, which is today minus (页号 - 1) days in format 5798, so
                    ' page 2 asks for yesterday.
                    url1 = New Uri(StringTable.GfVYcw6Lte(5924) & Route3Codes(j) & StringTable.GfVYcw6Lte(6008) & 日期)
                    html1 = FetchPageWithReferer(url1, CookieHeader, url1)
                    If html1 = "" And stopxc = False Then
                        失败次数 = 失败次数 + 1
                        If 失败次数 <= 1 Then
                            Continue Do
                        End If
                    End If

                    Try
                        ' Keeps the text between the first 6018 and the next 6036.
                        s = Split(html1, StringTable.GfVYcw6Lte(6018))(1)
                        s = Split(s, StringTable.GfVYcw6Lte(6036))(0)
                        lst = Split(s, StringTable.GfVYcw6Lte(5306)).ToList
                        ' Rows are split on 5306, and the last piece, the text after the final
                        ' marker, is dropped rather than the first.
                        lst.RemoveAt(lst.Count - 1)

                        ' One slot per row. If the slice held no 5306, the only piece was just
                        ' removed and ReDim(-1) gives an empty array.
                        ReDim 数组3(lst.Count - 1)

                        For i = 0 To lst.Count - 1
                            ' Each row gets three cells. The raw row is split on 5048 without
                            ' removing empties, so positions count empty gaps. The label is the
                            ' part of piece 1 after its first 5062 with 480 and 6056 removed, the
                            ' numbers come from piece 2, and the time cell is left empty.
                            ReDim 数组3(i)(2)
                            数组1 = Split(lst(i), StringTable.GfVYcw6Lte(5048))
                            数组3(i)(0) = Split(数组1(1), StringTable.GfVYcw6Lte(5062))(1)
                            数组3(i)(0) = Replace(Replace(数组3(i)(0), StringTable.GfVYcw6Lte(480), ""), StringTable.GfVYcw6Lte(6056), "")
                            数组 = 数组1(2)
                            数组2 = 数组.Split({StringTable.GfVYcw6Lte(5062), StringTable.GfVYcw6Lte(5068), StringTable.GfVYcw6Lte(480)}, StringSplitOptions.RemoveEmptyEntries)
                            数组2 = FilterNumericItems(数组2)
                            数组3(i)(1) = Join(数组2, StringTable.GfVYcw6Lte(436))
                            数组3(i)(2) = ""
                            ' 4828 labels get 442 at index 8, and their numbers are run together.
                            If 数字型 = StringTable.GfVYcw6Lte(4828) Then
                                数组3(i)(0) = 数组3(i)(0).Insert(8, StringTable.GfVYcw6Lte(442))

                                数组3(i)(1) = 数组3(i)(1).Replace(StringTable.GfVYcw6Lte(436), "")
                            ElseIf 数字型 = StringTable.GfVYcw6Lte(4838) Then
                                ' Lottery 1438 keeps the eight-character form. The others get
                                ' the first two characters of 日期 in front and the separator
                                ' after the sixth character, which again puts it at index 8.
                                If 彩票名称 = StringTable.GfVYcw6Lte(1438) Then
                                    数组3(i)(0) = 数组3(i)(0).Insert(8, StringTable.GfVYcw6Lte(5074))
                                Else
                                    数组3(i)(0) = 日期.Substring(0, 2) & 数组3(i)(0).Insert(6, StringTable.GfVYcw6Lte(5074))
                                End If
                                数组3(i)(1) = 数组3(i)(1).Replace(StringTable.GfVYcw6Lte(436), StringTable.GfVYcw6Lte(480))
                            End If
                        Next
                        ' Later pages are also reversed, but they do not set 更新时间点.
                        Array.Reverse(数组3)
                    Catch
                        ' Any parse error is counted, and the whole branch reruns once through
                        ' the outer loop. After that, an empty array is returned.
                        If stopxc = False Then
                            失败次数 = 失败次数 + 1
                            If 失败次数 <= 1 Then
                                Continue Do
                            End If
                        End If
                        数组3 = New String()() {}
                    End Try


                End If
                ' Both page paths end here, so the status update and Return cover page 1 and later
                ' pages alike.
                StatusLabel.Text = 彩票名称 & StringTable.GfVYcw6Lte(5110) & 线路 & StringTable.GfVYcw6Lte(5118) & 页号 & StringTable.GfVYcw6Lte(5124)
                Windows.Forms.Application.DoEvents()
                Return 数组3
            ElseIf 线路 = 5 Then
                ' Route 5 picks the day first, then the address. Page 1 finds the real page
                ' through a link on a landing page, and later pages go straight to a dated
                ' address.
                Dim url1 As Uri, url2 As Uri, html2 As String
                Dim 日期, 数字型 As String
                Dim 数组4(), 数组3()() As String
                Dim 数组1() As String
                Dim i, j As Integer
                Dim lst As List(Of String)
                Dim 数组5() As String
                html2 = ""
                lst = New List(Of String)
                数组3 = New String()() {}
                数组1 = New String() {}
                数组5 = New String() {}
                ' The flag picks the 4828 or 4838 formatting below. Only the 4838 case actually
                ' fills the row cells.
                If 数字型属性(Array.IndexOf(全部彩票名称, 彩票名称)) = True Then
                    数字型 = StringTable.GfVYcw6Lte(4828)
                Else
                    数字型 = StringTable.GfVYcw6Lte(4838)
                End If
                ' The current time formatted with 6062 is compared as text with this lottery's
                ' 首开时间 entry, so both must share one fixed-width format for text order to follow
                ' time order. At or before that entry, page 1 means yesterday; after it, today.
                If Format(Now, StringTable.GfVYcw6Lte(6062)) <= 首开时间(Array.IndexOf(全部彩票名称, 彩票名称)) Then
                    日期 = Format(Now.AddDays(-页号), StringTable.GfVYcw6Lte(5798))
                Else
                    日期 = Format(Now.AddDays(1 - 页号), StringTable.GfVYcw6Lte(5798))
                End If
                数组1 = 日期.Split("-")
                编码 = System.Text.Encoding.GetEncoding(StringTable.GfVYcw6Lte(4268))
                ' j is looked up in Route5Lotteries, but the addresses built below use only the
                ' date parts and fixed StringTable strings.
                j = Array.IndexOf(Route5Lotteries, 彩票名称)
                ' url1 is the same fixed address for every request of this route. The dated
                ' address goes in the third argument.
                url1 = New Uri(StringTable.GfVYcw6Lte(6076))
                If 页号 = 1 Then
                    ' The three parts of 日期 split on "-" go into the address after 6170, 6282 and
                    ' 6306. A 5798 format with fewer than three hyphen-separated parts makes this
                    ' indexing throw outside any Try.
                    url2 = New Uri(StringTable.GfVYcw6Lte(6170) & 数组1(0) & StringTable.GfVYcw6Lte(6282) & 数组1(1) & StringTable.GfVYcw6Lte(6306) & 数组1(2))
                    html2 = FetchPageWithReferer(url1, CookieHeader, url2)
                    ' As with the second page of 线路 4, an empty page counts a failure.
                    If html2 = "" And stopxc = False Then
                        失败次数 = 失败次数 + 1
                        If 失败次数 <= 1 Then
                            Continue Do
                        End If
                    End If
                    ' A page without the markers returns an empty array, as a parse error
                    ' does below. What remains is a link, taken between the 6386 marker and
                    ' the next 346.
                    Try
                        html2 = Split(html2, StringTable.GfVYcw6Lte(6326))(1)
                        html2 = Split(html2, StringTable.GfVYcw6Lte(6364))(0)
                        html2 = Split(html2, StringTable.GfVYcw6Lte(6386))(1)
                        html2 = Split(html2, StringTable.GfVYcw6Lte(346))(0)
                        url2 = New Uri(html2)
                    Catch ex As Exception
                        Return New String()() {}
                    End Try

                    ' Fetches the linked page at url2, built once from the link above. With the
                    ' counter entering at 0 this makes at most two attempts (0 to 1 repeats, 1
                    ' to 2 stops). A True stopxc or a non-empty page ends the loop at once.
                    Do
                        html2 = FetchPageWithReferer(url1, CookieHeader, url2)

                        If html2 <> "" Or stopxc = True Then
                            Exit Do
                        End If
                        失败次数 = 失败次数 + 1
                    Loop While 失败次数 <= 1
                Else
                    ' Later pages put 日期 straight into the URL, with no link lookup.
                    url2 = New Uri(StringTable.GfVYcw6Lte(6400) & 日期 & StringTable.GfVYcw6Lte(6498))
                    ' Later pages skip the link lookup and go straight to the dated address built
                    ' just above.
                    html2 = FetchPageWithReferer(url1, CookieHeader, url2)
                    If html2 = "" And stopxc = False Then
                        失败次数 = 失败次数 + 1
                        If 失败次数 <= 1 Then
                            Continue Do
                        End If
                    End If
                End If
                Try
                    ' Keeps the text between the first 6512 and the next 5016.
                    html2 = Split(html2, StringTable.GfVYcw6Lte(6512))(1)
                    html2 = Split(html2, StringTable.GfVYcw6Lte(5016))(0)
                    ' Rows are split on 5522 with empties removed, and the first three pieces are
                    ' dropped. Fewer than three pieces makes RemoveAt throw, and the result is
                    ' empty.
                    lst = html2.Split({StringTable.GfVYcw6Lte(5522)}, StringSplitOptions.RemoveEmptyEntries).ToList
                    lst.RemoveAt(0)
                    lst.RemoveAt(0)
                    lst.RemoveAt(0)
                    ' One slot per remaining row. The loop below may shrink the array.
                    ReDim 数组3(lst.Count - 1)
                    For i = 0 To lst.Count - 1
                        ' A row containing 6528 ends the list: the array is cut to the rows before
                        ' it. Example: the marker in row 7 keeps rows 0 to 6, and the marker in
                        ' row 0 gives ReDim Preserve(-1), an empty array.
                        If lst(i).Contains(StringTable.GfVYcw6Lte(6528)) Then
                            ReDim Preserve 数组3(i - 1)
                            Exit For
                        End If
                        ' Each row starts as three Nothing cells.
                        ReDim 数组3(i)(2)
                        数组4 = lst(i).Split({StringTable.GfVYcw6Lte(6538), StringTable.GfVYcw6Lte(5048), StringTable.GfVYcw6Lte(6550), StringTable.GfVYcw6Lte(6556), StringTable.GfVYcw6Lte(6056)}, StringSplitOptions.RemoveEmptyEntries)
                        ' This branch is empty, so for 4828 lotteries the three cells stay Nothing
                        ' and nothing fills them.
                        If 数字型 = StringTable.GfVYcw6Lte(4828) Then


                        ElseIf 数字型 = StringTable.GfVYcw6Lte(4838) Then
                            数组3(i)(0) = 期号转标准(StringTable.GfVYcw6Lte(6562), 数组4(1))
                            ' When cell 3 contains 6582, cell 2 is a time of day (prefixed
                            ' with 日期) and cell 3 holds the numbers. Otherwise cell 2 holds
                            ' the numbers and the time stays empty.
                            If 数组4(3).Contains(StringTable.GfVYcw6Lte(6582)) = True Then
                                数组3(i)(2) = 日期 & StringTable.GfVYcw6Lte(480) & 数组4(2)
                                数组5 = 数组4(3).Split({StringTable.GfVYcw6Lte(6592), StringTable.GfVYcw6Lte(5244)}, StringSplitOptions.RemoveEmptyEntries)
                                数组5 = FilterNumericItems(数组5)
                                数组3(i)(1) = Join(数组5, StringTable.GfVYcw6Lte(480))
                            Else
                                数组3(i)(2) = ""
                                数组5 = 数组4(2).Split({StringTable.GfVYcw6Lte(6592), StringTable.GfVYcw6Lte(5244)}, StringSplitOptions.RemoveEmptyEntries)
                                数组5 = FilterNumericItems(数组5)
                                数组3(i)(1) = Join(数组5, StringTable.GfVYcw6Lte(480))
                            End If
                        End If

                    Next
                    ' The first Reverse brings the page's last row to index 0 for the 更新时间点
                    ' calculation, and the second Reverse below restores page order. Example: rows
                    ' A, B, C become C, B, A, the time comes from C, and A, B, C are returned.
                    Array.Reverse(数组3)
                    If 页号 = 1 Then
                        If 彩票名称 = StringTable.GfVYcw6Lte(1322) Then
                            If (Date.Parse(数组3(0)(2).Split(" ")(1)) > Date.Parse(StringTable.GfVYcw6Lte(5082))) And (Date.Parse(数组3(0)(2).Split(" ")(1)) < Date.Parse(StringTable.GfVYcw6Lte(5096))) Then
                                更新时间点 = Date.Parse(数组3(0)(2)).AddMinutes(10)
                            Else
                                更新时间点 = Date.Parse(数组3(0)(2)).AddMinutes(5)
                            End If
                        ElseIf 彩票名称 = StringTable.GfVYcw6Lte(1392) Then
                            更新时间点 = Date.Parse(数组3(0)(2)).AddMinutes(30)
                        Else
                            更新时间点 = Date.Parse(数组3(0)(2)).AddMinutes(10)

                        End If
                    End If
                    StatusLabel.Text = 彩票名称 & StringTable.GfVYcw6Lte(5110) & 线路 & StringTable.GfVYcw6Lte(5118) & 页号 & StringTable.GfVYcw6Lte(5124)
                    Windows.Forms.Application.DoEvents()
                    ' The second Reverse undoes the first one, so this route returns its rows in
                    ' page order.
                    Array.Reverse(数组3)
                    Return 数组3
                Catch ex As Exception
                    数组3 = New String()() {}
                    Return 数组3
                End Try
            ElseIf 线路 = 6 Then


                ' Route 6 reads one fixed address, trims a few characters from both ends of the
                ' text, and cuts each row by fixed positions and markers.
                Dim html2 As String
                Dim 数字型 As String
                Dim i, j As Integer
                Dim lst As List(Of String)
                Dim lst2 As List(Of String())
                Dim s As String
                Dim s2() As String

                html2 = ""
                lst = New List(Of String)
                lst2 = New List(Of String())
                s2 = New String(2) {}
                If 数字型属性(Array.IndexOf(全部彩票名称, 彩票名称)) = True Then
                    数字型 = StringTable.GfVYcw6Lte(4828)
                Else
                    数字型 = StringTable.GfVYcw6Lte(4838)
                End If

                编码 = System.Text.Encoding.UTF8
                j = Array.IndexOf(Route6Lotteries, 彩票名称)
                Dim 返回网页内容 As New 返回网页源码
                ' The address is the StringTable 6604 string alone, with no page or lottery part,
                ' so every 页号 fetches the same text.
                html2 = 返回网页内容.DownloadPage(StringTable.GfVYcw6Lte(6604), System.Text.Encoding.UTF8)
                If html2 = "" And stopxc = False Then
                    失败次数 = 失败次数 + 1
                    If 失败次数 <= 1 Then
                        Continue Do
                    End If
                End If
                Try
                    ' Drops the first two and the last three characters. Example: 20 characters
                    ' become 18, then Remove(15, 3) leaves 15. Text shorter than five characters
                    ' makes a Remove throw, and the result is empty.
                    html2 = html2.Remove(0, 2)
                    html2 = html2.Remove(html2.Length - 3, 3)

                    ' Rows are split on 6846 without removing empties, and no piece is dropped, so
                    ' the first piece is parsed too.
                    lst = Split(html2, StringTable.GfVYcw6Lte(6846)).ToList
                    For i = 0 To lst.Count - 1
                        s = lst(i)
                        s2 = New String(2) {}
                        ' The label is the first six characters of the row. A shorter piece throws
                        ' and empties the whole result.
                        s2(0) = s.Substring(0, 6)
                        ' The numbers are the text between 6858 and the next 346.
                        s2(1) = Split(s, StringTable.GfVYcw6Lte(6858))(1)
                        s2(1) = Split(s2(1), StringTable.GfVYcw6Lte(346))(0)
                        ' The time is the text between the first and second 6880, or the rest of
                        ' the row if there is only one.
                        s2(2) = Split(s, StringTable.GfVYcw6Lte(6880))(1)
                        ' Clone adds a copy of s2. Here s2 is rebuilt on each pass anyway, so
                        ' every row stays separate.
                        lst2.Add(s2.Clone)
                    Next
                    ' Labels are never altered on this route. Only 4838 lotteries get 436 turned
                    ' into 480 in their numbers.
                    For i = lst2.Count - 1 To 0 Step -1
                        If 数字型 = StringTable.GfVYcw6Lte(4828) Then
                        ElseIf 数字型 = StringTable.GfVYcw6Lte(4838) Then
                            lst2(i)(1) = lst2(i)(1).Replace(StringTable.GfVYcw6Lte(436), StringTable.GfVYcw6Lte(480))
                        End If
                    Next
                    ' Page 1 sets 更新时间点 from row 0 before the Reverse, with the same offsets as
                    ' route 0.
                    If 页号 = 1 Then
                        If 彩票名称 = StringTable.GfVYcw6Lte(1322) Then
                            If (Date.Parse(lst2(0)(2).Split(" ")(1)) > Date.Parse(StringTable.GfVYcw6Lte(5082))) And (Date.Parse(lst2(0)(2).Split(" ")(1)) < Date.Parse(StringTable.GfVYcw6Lte(5096))) Then
                                更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(10)
                            Else
                                更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(5)
                            End If
                        ElseIf 彩票名称 = StringTable.GfVYcw6Lte(1392) Then
                            更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(30)
                        Else
                            更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(10)
                        End If
                    End If
                    StatusLabel.Text = 彩票名称 & StringTable.GfVYcw6Lte(5110) & 线路 & StringTable.GfVYcw6Lte(5118) & 页号 & StringTable.GfVYcw6Lte(5124)
                    Windows.Forms.Application.DoEvents()
                    ' Reversed so the row that set 更新时间点 comes last.
                    lst2.Reverse()
                    Return lst2.ToArray
                Catch ex As Exception
                    lst2.Clear()
                    Return lst2.ToArray
                End Try
            ElseIf 线路 = 7 OrElse 线路 = 14 OrElse 线路 = 15 OrElse 线路 = 16 OrElse 线路 = 17 Then
                ' Routes 7 and 14 to 17 share one parser and differ only in one address part
                ' picked from addb.
                Dim url1 As Uri, url2 As Uri, html2 As String
                Dim 数字型, 日期 As String
                Dim 数组 As String()
                Dim i, j, k As Integer
                Dim lst As List(Of String), lst2 As List(Of String())
                Dim s As String
                Dim s2() As String
                ' addb is reversed before use, so route 7 takes 6978 and route 17 takes 6906.
                ' Example: route 14 has index 1 in addbc, which after the reverse holds 6960, and
                ' route 15 keeps the middle entry 6942.
                Dim addb As String() = {StringTable.GfVYcw6Lte(6906), StringTable.GfVYcw6Lte(6924), StringTable.GfVYcw6Lte(6942), StringTable.GfVYcw6Lte(6960), StringTable.GfVYcw6Lte(6978)}
                Array.Reverse(addb)
                Dim addbc() As Integer = {7, 14, 15, 16, 17}
                ' k2 is the position of 线路 in addbc. Only the five listed routes reach this
                ' branch, so it is never -1 here.
                Dim k2 As Integer = Array.IndexOf(addbc, 线路)
                html2 = ""
                lst = New List(Of String)
                lst2 = New List(Of String())
                s2 = New String(2) {}
                If 数字型属性(Array.IndexOf(全部彩票名称, 彩票名称)) = True Then
                    数字型 = StringTable.GfVYcw6Lte(4828)
                Else
                    数字型 = StringTable.GfVYcw6Lte(4838)
                End If
                ' Only lottery 1364 checks its first-draw time. At or before that time, page 1
                ' means yesterday; every other name uses today for page 1.
                If 彩票名称 = StringTable.GfVYcw6Lte(1364) AndAlso Format(Now, StringTable.GfVYcw6Lte(6996)) <= 首开时间(Array.IndexOf(全部彩票名称, 彩票名称)) Then
                    日期 = Format(Now.AddDays(-页号), StringTable.GfVYcw6Lte(5798))
                Else
                    日期 = Format(Now.AddDays(1 - 页号), StringTable.GfVYcw6Lte(5798))
                End If
                编码 = System.Text.Encoding.UTF8
                j = Array.IndexOf(Route7Lotteries, 彩票名称)
                ' The tests run in order and the first match wins, so a name containing two of
                ' these strings takes the earlier branch. If no test matches, url1 and url2 stay
                ' unassigned before the fetch.
                If 彩票名称.Contains(StringTable.GfVYcw6Lte(4704)) Then
                    url1 = New Uri(StringTable.GfVYcw6Lte(7016) & addb(k2) & StringTable.GfVYcw6Lte(7034))
                    url2 = New Uri(StringTable.GfVYcw6Lte(7128) & 日期 & StringTable.GfVYcw6Lte(7248) & Route7Codes(j))
                ElseIf 彩票名称.Contains(StringTable.GfVYcw6Lte(4714)) Then
                    url1 = New Uri(StringTable.GfVYcw6Lte(7016) & addb(k2) & StringTable.GfVYcw6Lte(7270))
                    url2 = New Uri(StringTable.GfVYcw6Lte(7352) & 日期 & StringTable.GfVYcw6Lte(7248) & Route7Codes(j))
                ElseIf 彩票名称.Contains(StringTable.GfVYcw6Lte(1616)) OrElse 彩票名称 = StringTable.GfVYcw6Lte(1750) Then
                    url1 = New Uri(StringTable.GfVYcw6Lte(7016) & addb(k2) & StringTable.GfVYcw6Lte(7472))
                    url2 = New Uri(StringTable.GfVYcw6Lte(7554) & 日期 & StringTable.GfVYcw6Lte(7248) & Route7Codes(j))

                ElseIf 彩票名称.Contains(StringTable.GfVYcw6Lte(7660)) Then
                    url1 = New Uri(StringTable.GfVYcw6Lte(7016) & addb(k2) & StringTable.GfVYcw6Lte(7672))
                    url2 = New Uri(StringTable.GfVYcw6Lte(7752) & 日期 & StringTable.GfVYcw6Lte(7248) & Route7Codes(j))
                ElseIf 彩票名称.Contains(StringTable.GfVYcw6Lte(1766)) Then
                    url1 = New Uri(StringTable.GfVYcw6Lte(7016) & addb(k2) & StringTable.GfVYcw6Lte(7868))
                    url2 = New Uri(StringTable.GfVYcw6Lte(7968) & 日期)
                ElseIf 彩票名称.Contains(StringTable.GfVYcw6Lte(5916)) Then
                    url1 = New Uri(StringTable.GfVYcw6Lte(7016) & addb(k2) & StringTable.GfVYcw6Lte(8086))
                    url2 = New Uri(StringTable.GfVYcw6Lte(8176) & 日期 & StringTable.GfVYcw6Lte(7248) & Route7Codes(j))

                End If
                ' Emptied so this request gets an empty CookieHeader rather than a value left by
                ' another source. 线路 11 stores a cookie string in it.
                CookieHeader = ""

                ' url1 is the fixed address and url2, the one carrying 日期, goes in the third
                ' argument.
                html2 = FetchPageWithReferer(url1, CookieHeader, url2)
                If html2 = "" And stopxc = False Then
                    失败次数 = 失败次数 + 1
                    If 失败次数 <= 1 Then
                        Continue Do
                    End If
                End If
                Try
                    ' Rows are split on 8314, and the first piece is parsed too. Every piece needs
                    ' the 8324 and 8356 markers, or index 1 throws and the whole result is empty.
                    lst = Split(html2, StringTable.GfVYcw6Lte(8314)).ToList
                    For i = 0 To lst.Count - 1
                        s = lst(i)
                        ' The label is the text between 8324 and the next 436.
                        s2(0) = Split(Split(s, StringTable.GfVYcw6Lte(8324))(1), StringTable.GfVYcw6Lte(436))(0)
                        s2(1) = Split(Split(s, StringTable.GfVYcw6Lte(8356))(1), StringTable.GfVYcw6Lte(8388))(0)
                        ' A row with no numbers is skipped before its time is read.
                        If s2(1) = "" Then
                            Continue For
                        End If
                        ' The time is the text between 8396 and the next 8388.
                        s2(2) = Split(Split(s, StringTable.GfVYcw6Lte(8396))(1), StringTable.GfVYcw6Lte(8388))(0)

                        ' s2 is one array reused for every row. Without Clone each list entry
                        ' would be the same array and all rows would show the last row's values.
                        lst2.Add(s2.Clone)
                    Next
                    ' Formatting runs forwards over the clones, so each row is changed in place.
                    For i = 0 To lst2.Count - 1
                        If 数字型 = StringTable.GfVYcw6Lte(4828) Then
                            Select Case 彩票名称
                                Case StringTable.GfVYcw6Lte(1322), StringTable.GfVYcw6Lte(1350)
                                    lst2(i)(0) = lst2(i)(0).Insert(8, StringTable.GfVYcw6Lte(442))
                                Case StringTable.GfVYcw6Lte(1364)
                                    lst2(i)(0) = lst2(i)(0).Insert(8, StringTable.GfVYcw6Lte(5074))
                                Case StringTable.GfVYcw6Lte(1560)
                                    ' Lottery 1560 gets the first two characters of 日期 in
                                    ' front and the separator after the sixth character.
                                    lst2(i)(0) = 日期.Substring(0, 2) & lst2(i)(0).Insert(6, StringTable.GfVYcw6Lte(442))
                            End Select
                            lst2(i)(1) = lst2(i)(1).Replace(StringTable.GfVYcw6Lte(436), "")

                        ElseIf 数字型 = StringTable.GfVYcw6Lte(4838) Then
                            Select Case 彩票名称
                                Case StringTable.GfVYcw6Lte(1406)
                                    lst2(i)(0) = 日期.Substring(0, 2) & lst2(i)(0).Insert(6, StringTable.GfVYcw6Lte(5074))
                                ' These four 4838 names get 5074 at index 8, while 1406 above gets
                                ' the date prefix and the separator after the sixth character.
                                Case StringTable.GfVYcw6Lte(1438), StringTable.GfVYcw6Lte(1686), StringTable.GfVYcw6Lte(1656), StringTable.GfVYcw6Lte(1422)
                                    lst2(i)(0) = lst2(i)(0).Insert(8, StringTable.GfVYcw6Lte(5074))

                                ' 1734 and 1816 are 4838 lotteries that still get the 442
                                ' separator.
                                Case StringTable.GfVYcw6Lte(1734), StringTable.GfVYcw6Lte(1816)
                                    lst2(i)(0) = lst2(i)(0).Insert(8, StringTable.GfVYcw6Lte(442))

                            End Select

                            数组 = lst2(i)(1).Split(",")
                            ' Each item is parsed with CInt and rewritten with format 8428, then
                            ' joined with 480. A piece that CInt cannot read throws, and the whole
                            ' page is empty.
                            For k = 0 To 数组.Length - 1
                                数组(k) = Format(CInt(数组(k)), StringTable.GfVYcw6Lte(8428))
                            Next
                            lst2(i)(1) = Join(数组, StringTable.GfVYcw6Lte(480))
                        End If
                        If lst2(i)(1) = "" Then
                            lst2.RemoveAt(i)
                        End If
                    Next
                    ' Page 1 reads row 0 before the Reverse. 1322 keeps its window rule, and other
                    ' names take 5, 1 or 10 minutes.
                    If 页号 = 1 Then
                        If 彩票名称 = StringTable.GfVYcw6Lte(1322) Then
                            If (Date.Parse(lst2(0)(2).Split(" ")(1)) > Date.Parse(StringTable.GfVYcw6Lte(5082))) And (Date.Parse(lst2(0)(2).Split(" ")(1)) < Date.Parse(StringTable.GfVYcw6Lte(5096))) Then
                                更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(10)
                            Else
                                更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(5)
                            End If
                        Else
                            Select Case 彩票名称
                                ' These four names add 5 minutes, and 1628 below adds 1.
                                Case StringTable.GfVYcw6Lte(1616), StringTable.GfVYcw6Lte(1750), StringTable.GfVYcw6Lte(1644), StringTable.GfVYcw6Lte(1766)
                                    更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(5)
                                Case StringTable.GfVYcw6Lte(1628)
                                    更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(1)
                                Case Else
                                    更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(10)
                            End Select
                        End If
                    End If
                    StatusLabel.Text = 彩票名称 & StringTable.GfVYcw6Lte(5110) & 线路 & StringTable.GfVYcw6Lte(5118) & 页号 & StringTable.GfVYcw6Lte(5124)
                    Windows.Forms.Application.DoEvents()
                    ' Reversed, so the row that set 更新时间点 comes last.
                    lst2.Reverse()
                    Return lst2.ToArray
                Catch ex As Exception
                    lst2.Clear()
                    Return lst2.ToArray
                End Try
            ElseIf 线路 = 8 Then
                ' Route 8 reads a plain text list of two-cell rows and sets 更新时间点 on every page
                ' from the last row's label, not from a time cell.
                Dim url2 As Uri
                Dim html2 As String
                Dim 数字型, 日期 As String
                Dim 数组, 数组5 As String()
                Dim 数组4 As List(Of String())
                Dim i, j, k As Integer
                Dim lst As List(Of String), lst2 As List(Of String())
                Dim s2() As String

                html2 = ""
                lst = New List(Of String)
                lst2 = New List(Of String())
                数组4 = New List(Of String())
                s2 = New String(2) {}
                If 数字型属性(Array.IndexOf(全部彩票名称, 彩票名称)) = True Then
                    数字型 = StringTable.GfVYcw6Lte(4828)
                Else
                    数字型 = StringTable.GfVYcw6Lte(4838)
                End If
                日期 = Format(Now.AddDays(-页号), StringTable.GfVYcw6Lte(8436))
                编码 = System.Text.Encoding.UTF8
                ' j picks the Route8Codes entry at the end of the address.
                j = Array.IndexOf(Route8Lotteries, 彩票名称)

                ' 日期 is Now.AddDays(-页号) in format 8436, so page 1 already means yesterday on this
                ' route.
                url2 = New Uri(StringTable.GfVYcw6Lte(8456) & 日期 & StringTable.GfVYcw6Lte(8556) & Route8Codes(j))
                Dim 返回网页内容 As New 返回网页源码
                html2 = 返回网页内容.DownloadPage(url2.ToString, System.Text.Encoding.UTF8)
                If html2 = "" And stopxc = False Then
                    失败次数 = 失败次数 + 1
                    If 失败次数 <= 1 Then
                        Continue Do
                    End If
                End If
                Try
                    s2 = New String(1) {}
                    ' Rows are split on 8584 and cells on 480, both with empties removed.
                    lst = html2.Split({StringTable.GfVYcw6Lte(8584)}, StringSplitOptions.RemoveEmptyEntries).ToList
                    For i = 0 To lst.Count - 1
                        数组5 = lst(i).Split({StringTable.GfVYcw6Lte(480)}, StringSplitOptions.RemoveEmptyEntries)
                        ' A row needs at least two cells; with fewer, index 1 throws and the
                        ' result is empty. Cells past the second are dropped.
                        lst2.Add({数组5(0), 数组5(1)})
                    Next
                    ' Each row is copied through the reused two-cell s2 with Clone, so 数组4 holds
                    ' separate arrays.
                    For i = 0 To lst2.Count - 1
                        s2(0) = lst2(i)(0)
                        s2(1) = lst2(i)(1)
                        数组4.Add(s2.Clone)
                    Next


                    ' Runs from the end because rows with empty numbers are removed in the same
                    ' pass.
                    For i = 数组4.Count - 1 To 0 Step -1

                        If 数字型 = StringTable.GfVYcw6Lte(4828) Then
                            Select Case 彩票名称
                                Case StringTable.GfVYcw6Lte(1322), StringTable.GfVYcw6Lte(1336), StringTable.GfVYcw6Lte(1350)
                                    数组4(i)(0) = 数组4(i)(0).Insert(8, StringTable.GfVYcw6Lte(442))
                                Case StringTable.GfVYcw6Lte(1364), StringTable.GfVYcw6Lte(1392)
                                    数组4(i)(0) = 数组4(i)(0).Insert(8, StringTable.GfVYcw6Lte(5074))
                            End Select

                            数组4(i)(1) = 数组4(i)(1).Replace(StringTable.GfVYcw6Lte(436), "")

                        ElseIf 数字型 = StringTable.GfVYcw6Lte(4838) Then
                            Select Case 彩票名称
                                ' These three 4838 names get the first two characters of 日期 in
                                ' front and 5074 after the sixth character; 1438 below gets 5074
                                ' at index 8.
                                Case StringTable.GfVYcw6Lte(1406), StringTable.GfVYcw6Lte(1454), StringTable.GfVYcw6Lte(1422)
                                    数组4(i)(0) = 日期.Substring(0, 2) & 数组4(i)(0).Insert(6, StringTable.GfVYcw6Lte(5074))
                                Case StringTable.GfVYcw6Lte(1438)
                                    数组4(i)(0) = 数组4(i)(0).Insert(8, StringTable.GfVYcw6Lte(5074))
                            End Select
                            数组 = 数组4(i)(1).Split(",")
                            For k = 0 To 数组.Length - 1
                                数组(k) = Format(CInt(数组(k)), StringTable.GfVYcw6Lte(8428))
                            Next
                            数组4(i)(1) = Join(数组, StringTable.GfVYcw6Lte(480))
                        End If
                        If 数组4(i)(1) = "" Then
                            数组4.RemoveAt(i)
                        End If
                    Next
                    更新时间点 = 返回理论开奖时间(求下期期号(数组4(数组4.Count - 1)(0)))

                    ' 更新时间点 was just set from 返回理论开奖时间 applied to 求下期期号 of the last row's label,
                    ' on every page. With no rows left, that index throws and the result is empty.
                    StatusLabel.Text = 彩票名称 & StringTable.GfVYcw6Lte(5110) & 线路 & StringTable.GfVYcw6Lte(5118) & 页号 & StringTable.GfVYcw6Lte(5124)
                    Windows.Forms.Application.DoEvents()
                    ' Rows are returned in page order with two cells each, without the Reverse
                    ' most routes apply.
                    Return 数组4.ToArray
                Catch ex As Exception
                    数组4.Clear()
                    Return 数组4.ToArray
                End Try
            ElseIf 线路 = 9 Then
                ' Route 9 has two parsers: 1616 reads three cells per row with a number cap of 10,
                ' and every other lottery reads two cells.
                Dim url2 As Uri
                Dim html2 As String
                Dim 数字型, 月 As String
                Dim 数组 As String()
                Dim 数组3() As String
                Dim 数组4 As List(Of String())
                Dim i, j As Integer
                Dim lst As List(Of String)
                Dim s2() As String

                html2 = ""
                lst = New List(Of String)
                数组4 = New List(Of String())
                s2 = New String(2) {}
                If 数字型属性(Array.IndexOf(全部彩票名称, 彩票名称)) = True Then
                    数字型 = StringTable.GfVYcw6Lte(4828)
                Else
                    数字型 = StringTable.GfVYcw6Lte(4838)
                End If
                月 = Format(Now.AddDays(1 - 页号), StringTable.GfVYcw6Lte(8436))
                编码 = System.Text.Encoding.UTF8
                j = Array.IndexOf(Route9Lotteries, 彩票名称)
                ' 月 is Now.AddDays(1 - 页号) in format 8436, followed by part 8704 and the
                ' Route9Codes entry.
                url2 = New Uri(StringTable.GfVYcw6Lte(8596) & 月 & StringTable.GfVYcw6Lte(8704) & Route9Codes(j))

                ' Unlike most routes, the page comes from 返回网页源码2 with only the address, and no
                ' cookie or third address is passed.
                html2 = 返回网页源码2(url2.ToString)
                If html2 = "" And stopxc = False Then
                    失败次数 = 失败次数 + 1
                    If 失败次数 <= 1 Then
                        Continue Do
                    End If
                End If
                Try
                    ' The 1616 path builds three-cell rows and reverses them itself.
                    If 彩票名称 = StringTable.GfVYcw6Lte(1616) Then
                        s2 = New String(2) {}
                        ' Rows are split on 5522 with empties removed.
                        lst = html2.Split({StringTable.GfVYcw6Lte(5522)}, StringSplitOptions.RemoveEmptyEntries).ToList

                        ' Runs backwards because pieces without 8722 are removed during the same
                        ' pass.
                        For i = lst.Count - 1 To 0 Step -1
                            If lst(i).Contains(StringTable.GfVYcw6Lte(8722)) = False Then
                                lst.RemoveAt(i)
                            End If
                        Next
                        ' The loop stops at Count - 2, so the last kept piece is never parsed.
                        For i = 0 To lst.Count - 2

                            ' The label is the text between 8736 and the next 346. 月 is then
                            ' reused to hold the row text, since the date is no longer needed.
                            s2(0) = Split(Split(lst(i), StringTable.GfVYcw6Lte(8736))(1), StringTable.GfVYcw6Lte(346))(0)
                            月 = lst(i)

                            月 = Split(Split(月, StringTable.GfVYcw6Lte(8752))(3), StringTable.GfVYcw6Lte(5048))(0)
                            数组3 = 月.Split({StringTable.GfVYcw6Lte(5068), StringTable.GfVYcw6Lte(5062)}, StringSplitOptions.RemoveEmptyEntries)
                            数组3 = FilterNumericItems(数组3)
                            数组3 = 数组3.Take(10).ToArray
                            ' At most the first 10 filtered items are kept, joined with 436. A row
                            ' with none is skipped.
                            s2(1) = Join(数组3, StringTable.GfVYcw6Lte(436))
                            If s2(1) = "" Then
                                Continue For
                            End If
                            ' The time is the text between the first 6538 and the next 5048.
                            s2(2) = Split(Split(lst(i), StringTable.GfVYcw6Lte(6538))(1), StringTable.GfVYcw6Lte(5048))(0)

                            数组4.Add(s2.Clone)
                        Next


                        数组4.Reverse()
                    Else

                        ' Other lotteries get two-cell rows: label and numbers, with no time.
                        s2 = New String(1) {}
                        ' Text after the final 5594 is dropped, and the rest is joined back
                        ' without the 5594 markers before rows are split on 5522.
                        lst = Split(html2, StringTable.GfVYcw6Lte(5594)).ToList
                        lst.RemoveAt(lst.Count - 1)
                        html2 = Join(lst.ToArray, "")
                        lst = html2.Split({StringTable.GfVYcw6Lte(5522)}, StringSplitOptions.RemoveEmptyEntries).ToList

                        ' The same 8722 filter as above. Here every kept piece is parsed,
                        ' including the last.
                        For i = lst.Count - 1 To 0 Step -1
                            If lst(i).Contains(StringTable.GfVYcw6Lte(8722)) = False Then
                                lst.RemoveAt(i)
                            End If
                        Next


                        For i = 0 To lst.Count - 1
                            ' The label is the text between 8736 and the next 346, and the numbers
                            ' the text between 8762 and the next 8772.
                            s2(0) = Split(Split(lst(i), StringTable.GfVYcw6Lte(8736))(1), StringTable.GfVYcw6Lte(346))(0)

                            s2(1) = Split(Split(lst(i), StringTable.GfVYcw6Lte(8762))(1), StringTable.GfVYcw6Lte(8772))(0)

                            If s2(1) = "" Then
                                Continue For
                            End If
                            数组4.Add(s2.Clone)


                        Next

                    End If

                    ' Runs backwards because rows with empty numbers are removed in the same pass.
                    ' j is only a loop counter from here on.
                    For i = 数组4.Count - 1 To 0 Step -1

                        If 数字型 = StringTable.GfVYcw6Lte(4828) Then
                            Select Case 彩票名称
                                Case StringTable.GfVYcw6Lte(1322)
                                    数组4(i)(0) = 数组4(i)(0).Insert(8, StringTable.GfVYcw6Lte(442))
                                Case StringTable.GfVYcw6Lte(1336), StringTable.GfVYcw6Lte(1350), StringTable.GfVYcw6Lte(1364)
                                    数组4(i)(0) = 数组4(i)(0).Insert(8, StringTable.GfVYcw6Lte(5074))

                            End Select
                            数组4(i)(1) = 数组4(i)(1).Replace(StringTable.GfVYcw6Lte(436), "")
                        ElseIf 数字型 = StringTable.GfVYcw6Lte(4838) Then
                            Select Case 彩票名称
                                Case StringTable.GfVYcw6Lte(1406), StringTable.GfVYcw6Lte(1454), StringTable.GfVYcw6Lte(1422), StringTable.GfVYcw6Lte(1438)
                                    数组4(i)(0) = 数组4(i)(0).Insert(8, StringTable.GfVYcw6Lte(5074))

                            End Select
                            数组 = 数组4(i)(1).Split(",")
                            For j = 0 To 数组.Length - 1
                                数组(j) = Format(CInt(数组(j)), StringTable.GfVYcw6Lte(8428))
                            Next
                            数组4(i)(1) = Join(数组, StringTable.GfVYcw6Lte(480))
                        End If
                        If 数组4(i)(1) = "" Then
                            数组4.RemoveAt(i)
                        End If
                    Next
                    ' Only 1616 sets 更新时间点, from the last row plus 5 minutes. 1322 and the others
                    ' leave it as it was.
                    If 页号 = 1 Then
                        If 彩票名称 = StringTable.GfVYcw6Lte(1322) Then

                        ElseIf 彩票名称 = StringTable.GfVYcw6Lte(1616) Then
                            更新时间点 = Date.Parse(数组4(数组4.Count - 1)(2)).AddMinutes(5)
                        End If
                    End If
                    StatusLabel.Text = 彩票名称 & StringTable.GfVYcw6Lte(5110) & 线路 & StringTable.GfVYcw6Lte(5118) & 页号 & StringTable.GfVYcw6Lte(5124)
                    Windows.Forms.Application.DoEvents()
                    ' Returned without a final Reverse. The 1616 rows were already reversed after
                    ' parsing.
                    Return 数组4.ToArray
                Catch ex As Exception
                    数组4.Clear()
                    Return 数组4.ToArray
                End Try
            ElseIf 线路 = 10 Then
                ' Route 10 reads a monthly page addressed through the route 6 tables and cuts the
                ' label between two literal characters.
                Dim html2 As String
                Dim 数字型, 月 As String
                Dim 数组2() As String
                Dim 数组4 As List(Of String())
                Dim i, j As Integer
                Dim lst As List(Of String)
                Dim s2() As String

                html2 = ""
                lst = New List(Of String)
                数组4 = New List(Of String())
                s2 = New String(2) {}
                If 数字型属性(Array.IndexOf(全部彩票名称, 彩票名称)) = True Then
                    数字型 = StringTable.GfVYcw6Lte(4828)
                Else
                    数字型 = StringTable.GfVYcw6Lte(4838)
                End If
                编码 = System.Text.Encoding.UTF8


                ' Route 10 shares route 6's tables: the Route6Lotteries index picks the matching
                ' Route6Codes entry.
                j = Array.IndexOf(Route6Lotteries, 彩票名称)
                月 = Format(Now.AddDays(1 - 页号), StringTable.GfVYcw6Lte(8436))

                Dim 返回网页内容 As New 返回网页源码
                ' The address is 8784, the Route6Codes entry, 8860 and 月, read as UTF-8.
                html2 = 返回网页内容.DownloadPage(StringTable.GfVYcw6Lte(8784) & Route6Codes(j) & StringTable.GfVYcw6Lte(8860) & 月, System.Text.Encoding.UTF8)

                If html2 = "" And stopxc = False Then
                    失败次数 = 失败次数 + 1
                    If 失败次数 <= 1 Then
                        Continue Do
                    End If
                End If
                Try

                    ' Keeps the text between the first 8886 and the next 5016.
                    html2 = Split(Split(html2, StringTable.GfVYcw6Lte(8886))(1), StringTable.GfVYcw6Lte(5016))(0)

                    ' Rows are split on 5036 with empties removed, and every piece is parsed.
                    lst = html2.Split({StringTable.GfVYcw6Lte(5036)}, StringSplitOptions.RemoveEmptyEntries).ToList
                    For i = 0 To lst.Count - 1

                        月 = lst(i)

                        ' ReDim gives a new array for each row, so the rows added below stay
                        ' separate.
                        ReDim s2(2)
                        ' The label is the text after the first 第, up to the next 期. A piece
                        ' without 第 throws and empties the result.
                        s2(0) = 月.Split("第")(1).Split("期")(0)

                        数组2 = 月.Split({StringTable.GfVYcw6Lte(5068), StringTable.GfVYcw6Lte(5062)}, StringSplitOptions.RemoveEmptyEntries)
                        数组2 = FilterNumericItems(数组2)
                        ' 1616 keeps at most 10 filtered items; every other lottery keeps at most
                        ' 5.
                        If 彩票名称 = StringTable.GfVYcw6Lte(1616) Then
                            数组2 = 数组2.Take(10).ToArray
                        Else
                            数组2 = 数组2.Take(5).ToArray
                        End If
                        s2(1) = Join(数组2, StringTable.GfVYcw6Lte(436))
                        ' The time is taken from the text before the first 8918: the part between
                        ' its first and second >. Example: a>b>c gives b.
                        s2(2) = Split(月, StringTable.GfVYcw6Lte(8918))(0).Split(">")(1)
                        数组4.Add(s2.Clone)
                    Next
                    ' Only 4838 lotteries change here, with 436 replaced by 480. Labels stay as
                    ' parsed.
                    For i = 数组4.Count - 1 To 0 Step -1


                        If 数字型 = StringTable.GfVYcw6Lte(4828) Then


                        ElseIf 数字型 = StringTable.GfVYcw6Lte(4838) Then
                            数组4(i)(1) = 数组4(i)(1).Replace(StringTable.GfVYcw6Lte(436), StringTable.GfVYcw6Lte(480))
                        End If


                    Next
                    ' Page 1 reads row 0 before the Reverse, with the same offsets as route 0.
                    If 页号 = 1 Then
                        If 彩票名称 = StringTable.GfVYcw6Lte(1322) Then
                            If (Date.Parse(数组4(0)(2).Split(" ")(1)) > Date.Parse(StringTable.GfVYcw6Lte(5082))) And (Date.Parse(数组4(0)(2).Split(" ")(1)) < Date.Parse(StringTable.GfVYcw6Lte(5096))) Then
                                更新时间点 = Date.Parse(数组4(0)(2)).AddMinutes(10)
                            Else
                                更新时间点 = Date.Parse(数组4(0)(2)).AddMinutes(5)
                            End If
                        ElseIf 彩票名称 = StringTable.GfVYcw6Lte(1392) Then
                            更新时间点 = Date.Parse(数组4(0)(2)).AddMinutes(30)
                        Else
                            更新时间点 = Date.Parse(数组4(0)(2)).AddMinutes(10)

                        End If
                    End If
                    StatusLabel.Text = 彩票名称 & StringTable.GfVYcw6Lte(5110) & 线路 & StringTable.GfVYcw6Lte(5118) & 页号 & StringTable.GfVYcw6Lte(5124)
                    Windows.Forms.Application.DoEvents()
                    数组4.Reverse()
                    Return 数组4.ToArray
                Catch ex As Exception
                    数组4.Clear()
                    Return 数组4.ToArray
                End Try
            ElseIf 线路 = 11 Then
                ' Route 11 finds its table by a marker, reads label, time and numbers out of the
                ' first two cells of each row, and skips bad rows one by one.
                Dim url1, url2 As Uri
                Dim html2 As String
                Dim 数字型, 月, 月2, 月3 As String
                Dim 数组4 As List(Of String())
                Dim i, j, k2, k3 As Integer
                Dim lst As List(Of String)
                Dim s As String
                Dim s2() As String
                Dim 数组() As String
                Dim 数组3() As String
                html2 = ""
                lst = New List(Of String)
                数组4 = New List(Of String())
                s2 = New String(2) {}
                If 数字型属性(Array.IndexOf(全部彩票名称, 彩票名称)) = True Then
                    数字型 = StringTable.GfVYcw6Lte(4828)
                Else
                    数字型 = StringTable.GfVYcw6Lte(4838)
                End If

                编码 = System.Text.Encoding.UTF8
                k3 = Array.IndexOf(Route11Lotteries, 彩票名称)
                ' For 1364 and 1644, the first-draw check moves all three date strings one day
                ' back, as route 7 does for 1364 alone.
                If 彩票名称 = StringTable.GfVYcw6Lte(1364) OrElse 彩票名称 = StringTable.GfVYcw6Lte(1644) Then
                    If Format(Now, StringTable.GfVYcw6Lte(6996)) <= 首开时间(Array.IndexOf(全部彩票名称, 彩票名称)) Then
                        月 = Format(Now.AddDays(-页号), StringTable.GfVYcw6Lte(5798))
                        月2 = Format(Now.AddDays(-页号), StringTable.GfVYcw6Lte(8936))
                        月3 = Format(Now.AddDays(-页号), StringTable.GfVYcw6Lte(8962))
                    Else
                        月 = Format(Now.AddDays(1 - 页号), StringTable.GfVYcw6Lte(5798))
                        月2 = Format(Now.AddDays(1 - 页号), StringTable.GfVYcw6Lte(8936))
                        月3 = Format(Now.AddDays(1 - 页号), StringTable.GfVYcw6Lte(8962))

                    End If
                Else
                    月 = Format(Now.AddDays(1 - 页号), StringTable.GfVYcw6Lte(5798))
                    月2 = Format(Now.AddDays(1 - 页号), StringTable.GfVYcw6Lte(8936))
                    月3 = Format(Now.AddDays(1 - 页号), StringTable.GfVYcw6Lte(8962))
                End If
                url2 = New Uri(StringTable.GfVYcw6Lte(8976) & Route11Codes(k3) & StringTable.GfVYcw6Lte(9024))
                ' TimestampMilliseconds is appended so the URL differs on every request.
                url1 = New Uri(StringTable.GfVYcw6Lte(8976) & Route11Codes(k3) & StringTable.GfVYcw6Lte(9048) & 月 & StringTable.GfVYcw6Lte(9082) & TimestampMilliseconds())
                ' On this source, CookieHeader holds a cookie string for the 8976 address.
                CookieHeader = GetCookieString(StringTable.GfVYcw6Lte(8976))
                ' The page is read with 返回网页源码2 from url1 alone.
                html2 = 返回网页源码2(url1.ToString)
                If html2 = "" And stopxc = False Then
                    失败次数 = 失败次数 + 1
                    If 失败次数 <= 1 Then
                        Continue Do
                    End If
                End If
                Try
                    数组3 = Split(html2, StringTable.GfVYcw6Lte(6512))
                    ' k2 becomes the index of the piece after the first one containing 9092, and
                    ' stays 0 if none does. Example: a marker in piece 2 selects piece 3. A marker
                    ' in the last piece makes 数组3(k2) throw, and the result is empty.
                    k2 = 0
                    For i = 0 To 数组3.Length - 1
                        If 数组3(i).Contains(StringTable.GfVYcw6Lte(9092)) = True Then
                            k2 = i + 1
                            Exit For
                        End If
                    Next
                    ' Without the 9092 marker, piece 0, the text before the first 6512, is parsed
                    ' instead.
                    html2 = 数组3(k2)
                    html2 = Split(html2, StringTable.GfVYcw6Lte(5016))(0)
                    ' Rows are split on 5522 with empties removed. The loop starts at index 2, so
                    ' the first two pieces are skipped.
                    lst = html2.Split({StringTable.GfVYcw6Lte(5522)}, StringSplitOptions.RemoveEmptyEntries).ToList
                    For i = 2 To lst.Count - 1
                        ' Each row has its own Try, so a row with fewer than two filtered items is
                        ' dropped and the rest are kept.
                        Try

                            ' Only the first two 5048 cells are kept and joined with 480 before
                            ' the split on 5068 and 5062.
                            s = lst(i)
                            数组3 = Split(s, StringTable.GfVYcw6Lte(5048))
                            数组3 = 数组3.Take(2).ToArray
                            s = Join(数组3.ToArray, StringTable.GfVYcw6Lte(480))
                            数组 = s.Split({StringTable.GfVYcw6Lte(5068), StringTable.GfVYcw6Lte(5062)}, StringSplitOptions.RemoveEmptyEntries)
                            数组 = FilterNumericBoundedItems(数组)

                            s2 = New String(2) {}
                            ' Item 0 is the label and item 1 a time appended to 月3 for 1616 or 月2
                            ' for the others. The remaining items become the numbers. Example:
                            ' items {A, T, n1, n2} give label A, time 月2 followed by T, and
                            ' numbers n1, 436, n2.
                            s2(0) = 数组(0)
                            If 彩票名称 = StringTable.GfVYcw6Lte(1616) Then
                                s2(2) = 月3 & 数组(1)
                            Else
                                s2(2) = 月2 & 数组(1)
                            End If
                            数组 = 数组.Skip(2).ToArray
                            ' A row with exactly two items gets empty numbers, and this route does
                            ' not remove such rows.
                            s2(1) = Join(数组, StringTable.GfVYcw6Lte(436))

                            数组4.Add(s2.Clone)
                        Catch

                        End Try

                    Next
                    For i = 数组4.Count - 1 To 0 Step -1


                        ' 4828 lotteries only have 436 removed from their numbers. Their labels
                        ' are not changed.
                        If 数字型 = StringTable.GfVYcw6Lte(4828) Then

                            数组4(i)(1) = 数组4(i)(1).Replace(StringTable.GfVYcw6Lte(436), "")
                        ElseIf 数字型 = StringTable.GfVYcw6Lte(4838) Then

                            ' Other than 1616 and 1644, 4838 labels get 9108 at index 9 rather
                            ' than 8. A label of eight characters or fewer makes Insert throw and
                            ' empties the page.
                            If 彩票名称 <> StringTable.GfVYcw6Lte(1616) AndAlso 彩票名称 <> StringTable.GfVYcw6Lte(1644) Then
                                数组4(i)(0) = 数组4(i)(0).Insert(9, StringTable.GfVYcw6Lte(9108))
                            End If
                            数组3 = 数组4(i)(1).Split(",")

                            ' Each item is rewritten through CInt and format 8428, then joined
                            ' with 480, and any remaining 436 is also turned into 480.
                            For j = 0 To 数组3.Length - 1
                                数组3(j) = Format(CInt(数组3(j)), StringTable.GfVYcw6Lte(8428))
                            Next
                            数组4(i)(1) = Join(数组3, StringTable.GfVYcw6Lte(480))
                            数组4(i)(1) = 数组4(i)(1).Replace(StringTable.GfVYcw6Lte(436), StringTable.GfVYcw6Lte(480))
                        End If

                    Next
                    ' Page 1 reads row 0 before the Reverse. 1616 and 1644 add 5 minutes, and the
                    ' rest follow route 0.
                    If 页号 = 1 Then
                        If 彩票名称 = StringTable.GfVYcw6Lte(1322) Then
                            If (Date.Parse(数组4(0)(2).Split(" ")(1)) > Date.Parse(StringTable.GfVYcw6Lte(5082))) And (Date.Parse(数组4(0)(2).Split(" ")(1)) < Date.Parse(StringTable.GfVYcw6Lte(5096))) Then
                                更新时间点 = Date.Parse(数组4(0)(2)).AddMinutes(10)
                            Else
                                更新时间点 = Date.Parse(数组4(0)(2)).AddMinutes(5)
                            End If
                        ElseIf 彩票名称 = StringTable.GfVYcw6Lte(1392) Then
                            更新时间点 = Date.Parse(数组4(0)(2)).AddMinutes(30)
                        ElseIf 彩票名称 = StringTable.GfVYcw6Lte(1616) OrElse 彩票名称 = StringTable.GfVYcw6Lte(1644) Then
                            更新时间点 = Date.Parse(数组4(0)(2)).AddMinutes(5)

                        Else
                            更新时间点 = Date.Parse(数组4(0)(2)).AddMinutes(10)

                        End If
                    End If
                    StatusLabel.Text = 彩票名称 & StringTable.GfVYcw6Lte(5110) & 线路 & StringTable.GfVYcw6Lte(5118) & 页号 & StringTable.GfVYcw6Lte(5124)
                    Windows.Forms.Application.DoEvents()
                    数组4.Reverse()
                    Return 数组4.ToArray
                Catch ex As Exception
                    数组4.Clear()
                    Return 数组4.ToArray

                End Try
            ElseIf 线路 = 12 Then
                ' Route 12 pages by number and reads label, numbers and time from cells separated
                ' by 6538.
                Dim url2 As Uri
                Dim html2 As String
                Dim 数字型 As String
                Dim 数组 As String()
                Dim 数组4 As List(Of String())
                Dim i, j, k As Integer
                Dim lst As List(Of String)
                Dim s2() As String

                html2 = ""
                lst = New List(Of String)
                数组4 = New List(Of String())
                s2 = New String(2) {}
                If 数字型属性(Array.IndexOf(全部彩票名称, 彩票名称)) = True Then
                    数字型 = StringTable.GfVYcw6Lte(4828)
                Else
                    数字型 = StringTable.GfVYcw6Lte(4838)
                End If

                编码 = System.Text.Encoding.UTF8
                k = Array.IndexOf(Route12Lotteries, 彩票名称)

                ' The page number goes into the address unchanged after part 9178.
                url2 = New Uri(StringTable.GfVYcw6Lte(9114) & Route12Codes(k) & StringTable.GfVYcw6Lte(9178) & 页号)


                Dim 返回网页内容 As New 返回网页源码
                html2 = 返回网页内容.DownloadPage(url2.ToString, System.Text.Encoding.UTF8)


                If html2 = "" And stopxc = False Then
                    失败次数 = 失败次数 + 1
                    If 失败次数 <= 1 Then
                        Continue Do
                    End If
                End If
                Try
                    ' Keeps the text between the first 5004 and the next 9204.
                    html2 = Split(html2, StringTable.GfVYcw6Lte(5004))(1)
                    html2 = Split(html2, StringTable.GfVYcw6Lte(9204))(0)

                    ' Rows are split on 5522 without removing empties, and the piece before the
                    ' first row is dropped.
                    lst = Split(html2, StringTable.GfVYcw6Lte(5522)).ToList
                    lst.RemoveAt(0)

                    ' One array is reused for every row, so the Clone below is what keeps the rows
                    ' separate.
                    ReDim s2(2)
                    For i = 0 To lst.Count - 1
                        ' Cell 0 follows the first 6538 and cell 1 the second, each cut at the
                        ' next 5048. A row with only one 6538 throws and empties the result.
                        s2(0) = Split(Split(lst(i), StringTable.GfVYcw6Lte(6538))(1), StringTable.GfVYcw6Lte(5048))(0)
                        s2(1) = Split(Split(lst(i), StringTable.GfVYcw6Lte(6538))(2), StringTable.GfVYcw6Lte(5048))(0)

                        If s2(1) = "" Then
                            Continue For
                        End If
                        ' For 1672 the third cell is added to the numbers after a 436, so it gets
                        ' the same formatting as the others.
                        If 彩票名称 = StringTable.GfVYcw6Lte(1672) Then
                            s2(1) = s2(1) & StringTable.GfVYcw6Lte(436) & Split(Split(lst(i), StringTable.GfVYcw6Lte(6538))(3), StringTable.GfVYcw6Lte(5048))(0)
                        End If
                        ' The time comes from the last 6538 cell, so extra cells between the
                        ' numbers and the time do not shift it.
                        s2(2) = Split(Split(lst(i), StringTable.GfVYcw6Lte(6538)).Last, StringTable.GfVYcw6Lte(5048))(0)

                        数组4.Add(s2.Clone)
                    Next
                    ' Runs backwards because rows with empty numbers are removed in the same pass.
                    For i = 数组4.Count - 1 To 0 Step -1


                        If 数字型 = StringTable.GfVYcw6Lte(4828) Then
                            Select Case 彩票名称
                                Case StringTable.GfVYcw6Lte(1322)
                                    数组4(i)(0) = 数组4(i)(0).Insert(8, StringTable.GfVYcw6Lte(442))
                                Case StringTable.GfVYcw6Lte(1336), StringTable.GfVYcw6Lte(1350), StringTable.GfVYcw6Lte(1364)
                                    数组4(i)(0) = 数组4(i)(0).Insert(8, StringTable.GfVYcw6Lte(5074))

                            End Select
                            数组4(i)(1) = 数组4(i)(1).Replace(StringTable.GfVYcw6Lte(436), "")



                        ElseIf 数字型 = StringTable.GfVYcw6Lte(4838) Then
                            Select Case 彩票名称
                                Case StringTable.GfVYcw6Lte(1406), StringTable.GfVYcw6Lte(1454), StringTable.GfVYcw6Lte(1422), StringTable.GfVYcw6Lte(1438)
                                    数组4(i)(0) = 数组4(i)(0).Insert(8, StringTable.GfVYcw6Lte(5074))


                            End Select
                            数组 = 数组4(i)(1).Split(",")

                            For j = 0 To 数组.Length - 1
                                数组(j) = Format(CInt(数组(j)), StringTable.GfVYcw6Lte(8428))
                            Next
                            数组4(i)(1) = Join(数组, StringTable.GfVYcw6Lte(480))
                        End If
                        If 数组4(i)(1) = "" Then
                            数组4.RemoveAt(i)
                        End If
                    Next


                    ' Every lottery on this route adds 5 minutes to row 0's time on page 1, and
                    ' there is no 1322 window.
                    If 页号 = 1 Then
                        更新时间点 = Date.Parse(数组4(0)(2)).AddMinutes(5)

                    End If
                    StatusLabel.Text = 彩票名称 & StringTable.GfVYcw6Lte(5110) & 线路 & StringTable.GfVYcw6Lte(5118) & 页号 & StringTable.GfVYcw6Lte(5124)
                    Windows.Forms.Application.DoEvents()
                    数组4.Reverse()
                    Return 数组4.ToArray
                Catch ex As Exception
                    数组4.Clear()
                    Return 数组4.ToArray

                End Try
            ElseIf 线路 = 13 Then
                ' Route 13 reads a plain list whose parts are separated by 9302 and 9310, and
                ' drops rows without numbers while copying them.
                Dim url2 As Uri
                Dim html2 As String
                Dim 数字型, 月 As String
                Dim 数组, 数组2 As String()
                Dim 数组1 As List(Of String())
                Dim i, j, k As Integer
                Dim lst As List(Of String), lst2 As List(Of String())
                Dim s As String
                Dim s3() As String

                html2 = ""
                lst = New List(Of String)
                lst2 = New List(Of String())
                数组1 = New List(Of String())
                s3 = New String(2) {}
                If 数字型属性(Array.IndexOf(全部彩票名称, 彩票名称)) = True Then
                    数字型 = StringTable.GfVYcw6Lte(4828)
                Else
                    数字型 = StringTable.GfVYcw6Lte(4838)
                End If

                月 = Format(Now.AddDays(1 - 页号), StringTable.GfVYcw6Lte(8436))
                编码 = System.Text.Encoding.UTF8
                k = Array.IndexOf(Route13Lotteries, 彩票名称)
                ' The Route13Codes entry and 月 are joined directly, with no StringTable part
                ' between them.
                url2 = New Uri(StringTable.GfVYcw6Lte(9220) & Route13Codes(k) & 月 & StringTable.GfVYcw6Lte(9290))

                Dim 返回网页内容 As New 返回网页源码
                html2 = 返回网页内容.DownloadPage(url2.ToString, System.Text.Encoding.UTF8)
                If html2 = "" And stopxc = False Then
                    失败次数 = 失败次数 + 1
                    If 失败次数 <= 1 Then
                        Continue Do
                    End If
                End If
                Try
                    ' Rows are split on 9302 and cells on 9310, both with empties removed. A row
                    ' needs at least three cells, or the result is empty.
                    lst = html2.Split({StringTable.GfVYcw6Lte(9302)}, StringSplitOptions.RemoveEmptyEntries).ToList

                    For i = 0 To lst.Count - 1
                        s = lst(i)
                        数组 = s.Split({StringTable.GfVYcw6Lte(9310)}, StringSplitOptions.RemoveEmptyEntries)
                        ' Extra cells are dropped because only the first three go into the new
                        ' array.
                        lst2.Add({数组(0), 数组(1), 数组(2)})
                    Next
                    ' Copying runs from the last row to the first, so 数组1 starts in reverse page
                    ' order. s3 is reused, so Clone keeps each added row separate.
                    For i = lst2.Count - 1 To 0 Step -1

                        s3(0) = lst2(i)(0)
                        s = lst2(i)(1)
                        If s = "" Then
                            s3(1) = ""
                        Else
                            s3(1) = s
                            s = lst2(i)(2)
                            s3(2) = s

                            数组1.Add(s3.Clone)
                        End If

                    Next


                    ' The rows are formatted in place. Labels for three 4838 names take the first
                    ' two characters of 月 as a prefix.
                    For i = 0 To 数组1.Count - 1

                        If 数字型 = StringTable.GfVYcw6Lte(4828) Then
                            Select Case 彩票名称
                                Case StringTable.GfVYcw6Lte(1322), StringTable.GfVYcw6Lte(1336), StringTable.GfVYcw6Lte(1350)
                                    数组1(i)(0) = 数组1(i)(0).Insert(8, StringTable.GfVYcw6Lte(442))
                                Case StringTable.GfVYcw6Lte(1364), StringTable.GfVYcw6Lte(1392)
                                    数组1(i)(0) = 数组1(i)(0).Insert(8, StringTable.GfVYcw6Lte(5074))

                            End Select
                            数组1(i)(1) = 数组1(i)(1).Replace(StringTable.GfVYcw6Lte(436), "")


                        ElseIf 数字型 = StringTable.GfVYcw6Lte(4838) Then
                            Select Case 彩票名称
                                Case StringTable.GfVYcw6Lte(1406), StringTable.GfVYcw6Lte(1454), StringTable.GfVYcw6Lte(1422)
                                    数组1(i)(0) = 月.Substring(0, 2) & 数组1(i)(0).Insert(6, StringTable.GfVYcw6Lte(5074))
                                Case StringTable.GfVYcw6Lte(1438), StringTable.GfVYcw6Lte(1686), StringTable.GfVYcw6Lte(1656)
                                    数组1(i)(0) = 数组1(i)(0).Insert(8, StringTable.GfVYcw6Lte(5074))

                            End Select
                            数组2 = 数组1(i)(1).Split(",")

                            For j = 0 To 数组2.Length - 1
                                数组2(j) = Format(CInt(数组2(j)), StringTable.GfVYcw6Lte(8428))
                            Next
                            数组1(i)(1) = Join(数组2, StringTable.GfVYcw6Lte(480))

                        End If
                        If 数组1(i)(1) = "" Then
                            数组1.RemoveAt(i)
                        End If
                    Next

                    ' Row 0 here is the page's last row, because the copy loop reversed the order.
                    ' The Reverse below then restores page order for the result.
                    If 页号 = 1 Then
                        If 彩票名称 = StringTable.GfVYcw6Lte(1322) Then
                            If (Date.Parse(数组1(0)(2).Split(" ")(1)) > Date.Parse(StringTable.GfVYcw6Lte(5082))) And (Date.Parse(数组1(0)(2).Split(" ")(1)) < Date.Parse(StringTable.GfVYcw6Lte(5096))) Then
                                更新时间点 = Date.Parse(数组1(0)(2)).AddMinutes(10)
                            Else
                                更新时间点 = Date.Parse(数组1(0)(2)).AddMinutes(5)
                            End If
                        ElseIf 彩票名称 = StringTable.GfVYcw6Lte(1616) Then
                            更新时间点 = Date.Parse(数组1(0)(2)).AddMinutes(5)
                        Else
                            更新时间点 = Date.Parse(数组1(0)(2)).AddMinutes(10)

                        End If
                    End If
                    StatusLabel.Text = 彩票名称 & StringTable.GfVYcw6Lte(5110) & 线路 & StringTable.GfVYcw6Lte(5118) & 页号 & StringTable.GfVYcw6Lte(5124)
                    Windows.Forms.Application.DoEvents()
                    数组1.Reverse()
                    Return 数组1.ToArray
                Catch ex As Exception
                    数组1.Clear()
                    Return 数组1.ToArray
                End Try
            ElseIf 线路 = 18 Then
                ' Route 18 reads rows whose time of day is given alone and prefixes 日期_结束 so that
                ' Date.Parse gets a full time.
                Dim url1, url2 As Uri
                Dim html2 As String
                Dim 数字型, 日期_开始, 日期_结束 As String
                Dim 数组7 As String()
                Dim 数组5 As List(Of String())
                Dim i, j As Integer
                Dim lst As List(Of String)
                Dim s As String
                Dim s3() As String
                Dim 数组6() As String

                html2 = ""
                lst = New List(Of String)
                数组5 = New List(Of String())
                s3 = New String(2) {}
                If 数字型属性(Array.IndexOf(全部彩票名称, 彩票名称)) = True Then
                    数字型 = StringTable.GfVYcw6Lte(4828)
                Else
                    数字型 = StringTable.GfVYcw6Lte(4838)
                End If
                ' 1364 and 1644 move both dates one day back at or before their first-draw time,
                ' as route 11 does.
                If 彩票名称 = StringTable.GfVYcw6Lte(1364) OrElse 彩票名称 = StringTable.GfVYcw6Lte(1644) Then
                    If Format(Now, StringTable.GfVYcw6Lte(6996)) <= 首开时间(Array.IndexOf(全部彩票名称, 彩票名称)) Then
                        日期_开始 = Format(Now.AddDays(-页号), StringTable.GfVYcw6Lte(8436))
                        日期_结束 = Format(Now.AddDays(-页号), StringTable.GfVYcw6Lte(8936))
                    Else
                        日期_开始 = Format(Now.AddDays(1 - 页号), StringTable.GfVYcw6Lte(8436))
                        日期_结束 = Format(Now.AddDays(1 - 页号), StringTable.GfVYcw6Lte(8936))
                    End If
                Else
                    日期_开始 = Format(Now.AddDays(1 - 页号), StringTable.GfVYcw6Lte(8436))
                    日期_结束 = Format(Now.AddDays(1 - 页号), StringTable.GfVYcw6Lte(8936))
                End If
                编码 = System.Text.Encoding.UTF8
                j = Array.IndexOf(Route18Lotteries, 彩票名称)
                ' url2 is the fixed address and url1 carries 442 and 日期_开始. As in routes 5 and 7,
                ' the dated address goes in the third argument.
                url2 = New Uri(StringTable.GfVYcw6Lte(9316) & Route18Codes(j) & StringTable.GfVYcw6Lte(9374))
                url1 = New Uri(StringTable.GfVYcw6Lte(9316) & Route18Codes(j) & StringTable.GfVYcw6Lte(442) & 日期_开始 & StringTable.GfVYcw6Lte(6498))
                CookieHeader = ""


                html2 = FetchPageWithReferer(url2, CookieHeader, url1)
                If html2 = "" And stopxc = False Then
                    失败次数 = 失败次数 + 1
                    If 失败次数 <= 1 Then

                        Continue Do
                    End If
                End If
                Try

                    ' .Last keeps the text after the final 6512, cut at the first 5016.
                    html2 = Split(html2, StringTable.GfVYcw6Lte(6512)).Last
                    html2 = Split(html2, StringTable.GfVYcw6Lte(5016))(0)
                    lst = Split(html2, StringTable.GfVYcw6Lte(5522)).ToList
                    ' Rows are split on 5522 without removing empties, and parsing starts at index
                    ' 2.
                    For i = 2 To lst.Count - 1
                        s = lst(i)
                        ' The label is the text between 9400 and the next 346. The time is the
                        ' text between 9410 and the next 480.
                        s3(0) = Split(Split(s, StringTable.GfVYcw6Lte(9400))(1), StringTable.GfVYcw6Lte(346))(0)
                        s3(2) = Split(Split(s, StringTable.GfVYcw6Lte(9410))(1), StringTable.GfVYcw6Lte(480))(0)
                        ' The time of day gets the 日期_结束 date in front so it can be parsed as
                        ' a full time.
                        s3(2) = 日期_结束 & s3(2)
                        ' The numbers are the text between 9438 and the next 5594, split, filtered
                        ' and joined with 436.
                        s = Split(Split(s, StringTable.GfVYcw6Lte(9438))(1), StringTable.GfVYcw6Lte(5594))(0)
                        数组7 = s.Split({StringTable.GfVYcw6Lte(5068), StringTable.GfVYcw6Lte(5062)}, StringSplitOptions.RemoveEmptyEntries)
                        数组7 = FilterNumericItems(数组7)
                        s3(1) = Join(数组7, StringTable.GfVYcw6Lte(436))
                        ' Rows with no numbers are skipped. s3 is reused, so Clone keeps each
                        ' added row separate.
                        If s3(1) = "" Then
                            Continue For
                        End If
                        数组5.Add(s3.Clone)
                    Next
                    For i = 0 To 数组5.Count - 1

                        If 数字型 = StringTable.GfVYcw6Lte(4828) Then
                            Select Case 彩票名称
                                Case StringTable.GfVYcw6Lte(1322), StringTable.GfVYcw6Lte(1350), StringTable.GfVYcw6Lte(1364), StringTable.GfVYcw6Lte(1560)
                                    数组5(i)(0) = 数组5(i)(0).Insert(8, StringTable.GfVYcw6Lte(442))
                            End Select
                            数组5(i)(1) = 数组5(i)(1).Replace(StringTable.GfVYcw6Lte(436), "")
                        ElseIf 数字型 = StringTable.GfVYcw6Lte(4838) Then
                            Select Case 彩票名称
                                ' These 4838 names get 442 at index 8; 1560 is listed in both the
                                ' 4828 and 4838 cases.
                                Case StringTable.GfVYcw6Lte(1656), StringTable.GfVYcw6Lte(1644), StringTable.GfVYcw6Lte(1560)
                                    数组5(i)(0) = 数组5(i)(0).Insert(8, StringTable.GfVYcw6Lte(442))
                            End Select
                            数组6 = 数组5(i)(1).Split(",")

                            For j = 0 To 数组6.Length - 1
                                数组6(j) = Format(CInt(数组6(j)), StringTable.GfVYcw6Lte(8428))
                            Next
                            数组5(i)(1) = Join(数组6, StringTable.GfVYcw6Lte(480))

                        End If
                        If 数组5(i)(1) = "" Then
                            数组5.RemoveAt(i)
                        End If
                    Next


                    ' On page 1, names containing 9450 or 9458 add 1 minute, three listed names
                    ' add 5, 1322 keeps its window, and the rest add 10.
                    If 页号 = 1 Then
                        If 彩票名称 = StringTable.GfVYcw6Lte(1322) Then
                            If (Date.Parse(数组5(0)(2).Split(" ")(1)) > Date.Parse(StringTable.GfVYcw6Lte(5082))) And (Date.Parse(数组5(0)(2).Split(" ")(1)) < Date.Parse(StringTable.GfVYcw6Lte(5096))) Then
                                更新时间点 = Date.Parse(数组5(0)(2)).AddMinutes(10)
                            Else
                                更新时间点 = Date.Parse(数组5(0)(2)).AddMinutes(5)
                            End If
                        ElseIf 彩票名称 = StringTable.GfVYcw6Lte(1616) OrElse 彩票名称 = StringTable.GfVYcw6Lte(1750) OrElse 彩票名称 = StringTable.GfVYcw6Lte(1644) Then
                            更新时间点 = Date.Parse(数组5(0)(2)).AddMinutes(5)
                        ElseIf 彩票名称.Contains(StringTable.GfVYcw6Lte(9450)) OrElse 彩票名称.Contains(StringTable.GfVYcw6Lte(9458)) Then
                            更新时间点 = Date.Parse(数组5(0)(2)).AddMinutes(1)
                        Else
                            更新时间点 = Date.Parse(数组5(0)(2)).AddMinutes(10)

                        End If
                    End If


                    StatusLabel.Text = 彩票名称 & StringTable.GfVYcw6Lte(5110) & 线路 & StringTable.GfVYcw6Lte(5118) & 页号 & StringTable.GfVYcw6Lte(5124)
                    Windows.Forms.Application.DoEvents()
                    数组5.Reverse()
                    Return 数组5.ToArray
                Catch ex As Exception
                    数组5.Clear()
                    Return 数组5.ToArray

                End Try
            ElseIf 线路 = 19 Then
                ' Route 19 uses the same row markers as route 7, with a timestamped address and
                ' its own label markers.
                Dim url1, url2 As Uri
                Dim html2 As String
                Dim 数字型, 日期 As String
                Dim 数组 As String()
                Dim i, j As Integer
                Dim lst As List(Of String), lst2 As List(Of String())
                Dim s As String
                Dim s2() As String

                html2 = ""
                lst = New List(Of String)
                lst2 = New List(Of String())
                s2 = New String(2) {}
                If 数字型属性(Array.IndexOf(全部彩票名称, 彩票名称)) = True Then
                    数字型 = StringTable.GfVYcw6Lte(4828)
                Else
                    数字型 = StringTable.GfVYcw6Lte(4838)
                End If
                j = Array.IndexOf(Route19Lotteries, 彩票名称)

                ' As in route 7, only 1364 moves page 1 back a day at or before its first-draw
                ' time.
                If 彩票名称 = StringTable.GfVYcw6Lte(1364) AndAlso Format(Now, StringTable.GfVYcw6Lte(6996)) <= 首开时间(Array.IndexOf(全部彩票名称, 彩票名称)) Then
                    日期 = Format(Now.AddDays(-页号), StringTable.GfVYcw6Lte(8436))
                Else
                    日期 = Format(Now.AddDays(1 - 页号), StringTable.GfVYcw6Lte(8436))
                End If
                编码 = System.Text.Encoding.UTF8


                ' Both URLs get TimestampMilliseconds so each request differs.
                url1 = New Uri(StringTable.GfVYcw6Lte(9466) & TimestampMilliseconds())
                url2 = New Uri(StringTable.GfVYcw6Lte(9578) & 日期 & Route19Codes(j) & StringTable.GfVYcw6Lte(9664) & TimestampMilliseconds())

                CookieHeader = ""

                ' url1 is the fixed timestamped address, and url2, carrying 日期 and the
                ' Route19Codes entry, goes in the third argument.
                html2 = FetchPageWithReferer(url1, CookieHeader, url2)

                If html2 = "" And stopxc = False Then

                    失败次数 = 失败次数 + 1
                    If 失败次数 <= 1 Then

                        Continue Do
                    End If

                End If
                Try
                    ' Rows are split on 8314, and the first piece is parsed too, so every piece
                    ' needs the 9712 and 9736 markers.
                    lst = Split(html2, StringTable.GfVYcw6Lte(8314)).ToList


                    For i = 0 To lst.Count - 1

                        s = lst(i)
                        ' The label is the text between 9712 and the next 346. The numbers are
                        ' between 9736 and the next 8388, and the time between 9760 and the next
                        ' 8388.
                        s2(0) = Split(Split(s, StringTable.GfVYcw6Lte(9712))(1), StringTable.GfVYcw6Lte(346))(0)
                        s2(1) = Split(Split(s, StringTable.GfVYcw6Lte(9736))(1), StringTable.GfVYcw6Lte(8388))(0)
                        If s2(1) = "" Then
                            Continue For
                        End If
                        s2(2) = Split(Split(s, StringTable.GfVYcw6Lte(9760))(1), StringTable.GfVYcw6Lte(8388))(0)
                        lst2.Add(s2.Clone)
                    Next
                    ' Formatting runs forwards over the clones. j is reused as the inner loop
                    ' counter, since the address no longer needs it.
                    For i = 0 To lst2.Count - 1
                        If 数字型 = StringTable.GfVYcw6Lte(4828) Then
                            Select Case 彩票名称
                                Case StringTable.GfVYcw6Lte(1322), StringTable.GfVYcw6Lte(1350)
                                    lst2(i)(0) = lst2(i)(0).Insert(8, StringTable.GfVYcw6Lte(442))
                                Case StringTable.GfVYcw6Lte(1364)
                                    lst2(i)(0) = lst2(i)(0).Insert(8, StringTable.GfVYcw6Lte(5074))

                            End Select
                            lst2(i)(1) = lst2(i)(1).Replace(StringTable.GfVYcw6Lte(436), "")
                        ElseIf 数字型 = StringTable.GfVYcw6Lte(4838) Then
                            ' 1406 gets the first two characters of 日期 and 5074 after the sixth
                            ' character; four names get 5074 at index 8 and 1734 gets 442.
                            Select Case 彩票名称
                                Case StringTable.GfVYcw6Lte(1406)
                                    lst2(i)(0) = 日期.Substring(0, 2) & lst2(i)(0).Insert(6, StringTable.GfVYcw6Lte(5074))
                                Case StringTable.GfVYcw6Lte(1438), StringTable.GfVYcw6Lte(1686), StringTable.GfVYcw6Lte(1656), StringTable.GfVYcw6Lte(1422)
                                    lst2(i)(0) = lst2(i)(0).Insert(8, StringTable.GfVYcw6Lte(5074))

                                Case StringTable.GfVYcw6Lte(1734)
                                    lst2(i)(0) = lst2(i)(0).Insert(8, StringTable.GfVYcw6Lte(442))

                            End Select

                            数组 = lst2(i)(1).Split(",")
                            For j = 0 To 数组.Length - 1
                                数组(j) = Format(CInt(数组(j)), StringTable.GfVYcw6Lte(8428))
                            Next
                            lst2(i)(1) = Join(数组, StringTable.GfVYcw6Lte(480))
                        End If
                        If lst2(i)(1) = "" Then
                            lst2.RemoveAt(i)
                        End If
                    Next
                    ' Page 1 reads row 0 before the Reverse. 1628 and 1778 add 1 minute, four
                    ' names add 5, and the rest add 10.
                    If 页号 = 1 Then
                        If 彩票名称 = StringTable.GfVYcw6Lte(1322) Then
                            If (Date.Parse(lst2(0)(2).Split(" ")(1)) > Date.Parse(StringTable.GfVYcw6Lte(5082))) And (Date.Parse(lst2(0)(2).Split(" ")(1)) < Date.Parse(StringTable.GfVYcw6Lte(5096))) Then
                                更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(10)
                            Else
                                更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(5)
                            End If
                        Else
                            Select Case 彩票名称
                                Case StringTable.GfVYcw6Lte(1616), StringTable.GfVYcw6Lte(1750), StringTable.GfVYcw6Lte(1644), StringTable.GfVYcw6Lte(1766)
                                    更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(5)
                                Case StringTable.GfVYcw6Lte(1628), StringTable.GfVYcw6Lte(1778)
                                    更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(1)
                                Case Else
                                    更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(10)
                            End Select
                        End If
                    End If
                    StatusLabel.Text = 彩票名称 & StringTable.GfVYcw6Lte(5110) & 线路 & StringTable.GfVYcw6Lte(5118) & 页号 & StringTable.GfVYcw6Lte(5124)
                    Windows.Forms.Application.DoEvents()
                    lst2.Reverse()
                    Return lst2.ToArray
                Catch ex As Exception
                    lst2.Clear()
                    Return lst2.ToArray
                End Try
            ElseIf 线路 = 20 Then
                ' Route 20 reads a dated page whose rows carry the label and numbers as one run of
                ' filtered items.
                Dim url1, url2 As Uri
                Dim html2 As String
                Dim 数字型, 月 As String
                Dim 数组, 数组4 As String()
                Dim k, j, i As Integer
                Dim lst As List(Of String), lst2 As List(Of String())
                Dim s As String
                Dim s2() As String
                html2 = ""
                lst = New List(Of String)
                lst2 = New List(Of String())
                s2 = New String(2) {}
                If 数字型属性(Array.IndexOf(全部彩票名称, 彩票名称)) = True Then
                    数字型 = StringTable.GfVYcw6Lte(4828)
                Else
                    数字型 = StringTable.GfVYcw6Lte(4838)
                End If
                ' j holds the table index only until the URLs are built. It is reused
                ' below as a loop counter.
                j = Array.IndexOf(Route20Lotteries, 彩票名称)

                ' As in route 7, only 1364 moves page 1 back a day at or before its first-draw
                ' time.
                If 彩票名称 = StringTable.GfVYcw6Lte(1364) AndAlso Format(Now, StringTable.GfVYcw6Lte(6996)) <= 首开时间(Array.IndexOf(全部彩票名称, 彩票名称)) Then
                    月 = Format(Now.AddDays(-页号), StringTable.GfVYcw6Lte(5798))
                Else
                    月 = Format(Now.AddDays(1 - 页号), StringTable.GfVYcw6Lte(5798))
                End If


                编码 = System.Text.Encoding.UTF8

                url1 = New Uri(StringTable.GfVYcw6Lte(9786) & Route20Codes(j))
                ' The page is fetched from url2 alone, which carries 月 and part 9880.
                url2 = New Uri(StringTable.GfVYcw6Lte(9786) & Route20Codes(j) & StringTable.GfVYcw6Lte(5782) & 月 & StringTable.GfVYcw6Lte(9880))
                CookieHeader = ""


                ' 返回网页源码2 gets only the address, so the emptied CookieHeader is not passed to this
                ' fetch.
                html2 = 返回网页源码2(url2.ToString)
                If html2 = "" And stopxc = False Then
                    失败次数 = 失败次数 + 1
                    If 失败次数 <= 1 Then
                        Continue Do
                    End If
                End If
                Try

                    ' Keeps the text between the first 6512 and the next one. The next line then
                    ' takes the part between the first and second 5016, not the part before them.
                    html2 = Split(html2, StringTable.GfVYcw6Lte(6512))(1)
                    html2 = Split(html2, StringTable.GfVYcw6Lte(5016))(1)
                    lst = Split(html2, StringTable.GfVYcw6Lte(5036)).ToList
                    ' Rows are split on 5036, and parsing starts at index 1, so the text before
                    ' the first marker is skipped.
                    For k = 1 To lst.Count - 1
                        s = lst(k)
                        数组 = s.Split({StringTable.GfVYcw6Lte(5068), StringTable.GfVYcw6Lte(5062)}, StringSplitOptions.RemoveEmptyEntries)
                        数组 = FilterNumericItems(数组)
                        ' Filtered item 0 is the label and the rest are the numbers joined with
                        ' 480. Example: {L, n1, n2} gives label L and numbers n1, 480, n2. No
                        ' items at all makes index 0 throw and empties the result.
                        s2(0) = 数组(0)
                        s2(1) = Join(数组.Skip(1).ToArray, StringTable.GfVYcw6Lte(480))
                        If s2(1) = "" Then
                            Continue For
                        End If

                        ' The time is the text between 9900 and the next 5068.
                        s2(2) = Split(Split(s, StringTable.GfVYcw6Lte(9900))(1), StringTable.GfVYcw6Lte(5068))(0)
                        lst2.Add(s2.Clone)

                    Next
                    For i = 0 To lst2.Count - 1
                        If 数字型 = StringTable.GfVYcw6Lte(4828) Then
                            Select Case 彩票名称
                                Case StringTable.GfVYcw6Lte(1322), StringTable.GfVYcw6Lte(1350)
                                    lst2(i)(0) = lst2(i)(0).Insert(8, StringTable.GfVYcw6Lte(442))
                                Case StringTable.GfVYcw6Lte(1364)
                                    lst2(i)(0) = lst2(i)(0).Insert(8, StringTable.GfVYcw6Lte(5074))

                            End Select
                            lst2(i)(1) = lst2(i)(1).Replace(StringTable.GfVYcw6Lte(436), "")
                        ElseIf 数字型 = StringTable.GfVYcw6Lte(4838) Then
                            Select Case 彩票名称
                                Case StringTable.GfVYcw6Lte(1406)
                                    lst2(i)(0) = 月.Substring(0, 2) & lst2(i)(0).Insert(6, StringTable.GfVYcw6Lte(5074))
                                Case StringTable.GfVYcw6Lte(1438), StringTable.GfVYcw6Lte(1686), StringTable.GfVYcw6Lte(1656), StringTable.GfVYcw6Lte(1422)
                                    lst2(i)(0) = lst2(i)(0).Insert(8, StringTable.GfVYcw6Lte(5074))

                                Case StringTable.GfVYcw6Lte(1734)
                                    lst2(i)(0) = lst2(i)(0).Insert(8, StringTable.GfVYcw6Lte(442))

                            End Select

                            数组4 = lst2(i)(1).Split(",")
                            ' j no longer holds the table index here.
                            For j = 0 To 数组4.Length - 1
                                数组4(j) = Format(CInt(数组4(j)), StringTable.GfVYcw6Lte(8428))
                            Next
                            lst2(i)(1) = Join(数组4, StringTable.GfVYcw6Lte(480))
                        End If
                        If lst2(i)(1) = "" Then
                            lst2.RemoveAt(i)
                        End If
                    Next
                    ' Page 1 reads row 0 before the Reverse, with the same name groups as route
                    ' 19.
                    If 页号 = 1 Then
                        If 彩票名称 = StringTable.GfVYcw6Lte(1322) Then
                            If (Date.Parse(lst2(0)(2).Split(" ")(1)) > Date.Parse(StringTable.GfVYcw6Lte(5082))) And (Date.Parse(lst2(0)(2).Split(" ")(1)) < Date.Parse(StringTable.GfVYcw6Lte(5096))) Then
                                更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(10)
                            Else
                                更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(5)
                            End If
                        Else
                            Select Case 彩票名称
                                Case StringTable.GfVYcw6Lte(1616), StringTable.GfVYcw6Lte(1750), StringTable.GfVYcw6Lte(1644), StringTable.GfVYcw6Lte(1766)
                                    更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(5)
                                Case StringTable.GfVYcw6Lte(1628), StringTable.GfVYcw6Lte(1778)
                                    更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(1)
                                Case Else
                                    更新时间点 = Date.Parse(lst2(0)(2)).AddMinutes(10)

                            End Select
                        End If
                    End If
                    StatusLabel.Text = 彩票名称 & StringTable.GfVYcw6Lte(5110) & 线路 & StringTable.GfVYcw6Lte(5118) & 页号 & StringTable.GfVYcw6Lte(5124)
                    Windows.Forms.Application.DoEvents()
                    lst2.Reverse()
                    Return lst2.ToArray
                Catch ex As Exception
                    lst2.Clear()
                    Return lst2.ToArray

                End Try
            ElseIf 线路 = 22 Then
                ' Route 22 reads a timestamped list, keeps pieces that contain 8722, and reverses
                ' the rows once before formatting.
                Dim url1, url2 As Uri
                Dim html2, 月, 数字型 As String
                Dim i, j, k As Integer
                Dim lst As List(Of String)
                Dim s As String
                Dim s2() As String
                Dim 数组4() As String
                Dim 数组5 As List(Of String())
                html2 = ""
                lst = New List(Of String)
                数组5 = New List(Of String())
                s2 = New String(2) {}


                If 数字型属性(Array.IndexOf(全部彩票名称, 彩票名称)) = True Then
                    数字型 = StringTable.GfVYcw6Lte(4828)
                Else
                    数字型 = StringTable.GfVYcw6Lte(4838)
                End If
                月 = Format(Now.AddDays(1 - 页号), StringTable.GfVYcw6Lte(5798))
                编码 = System.Text.Encoding.UTF8
                j = Array.IndexOf(Route22Lotteries, 彩票名称)
                ' The address ends in a timestamp, and url2 is the same Uri, passed both as the
                ' address and as the third argument.
                url1 = New Uri(StringTable.GfVYcw6Lte(9924) & Route22Codes(j) & StringTable.GfVYcw6Lte(9982) & 月 & StringTable.GfVYcw6Lte(10012) & TimestampMilliseconds())
                url2 = url1
                ' CookieHeader is passed as earlier calls left it, because this branch does not
                ' clear it.
                html2 = FetchPageWithReferer(url2, CookieHeader, url1)
                If html2 = "" And stopxc = False Then
                    失败次数 = 失败次数 + 1
                    If 失败次数 <= 1 Then
                        Continue Do
                    End If

                End If
                Try
                    s2 = New String(2) {}
                    ' Rows are split on 8314 with empties removed. The backward loop then deletes
                    ' every piece without 8722.
                    lst = html2.Split({StringTable.GfVYcw6Lte(8314)}, StringSplitOptions.RemoveEmptyEntries).ToList
                    For i = lst.Count - 1 To 0 Step -1

                        If lst(i).Contains(StringTable.GfVYcw6Lte(8722)) = False Then
                            lst.RemoveAt(i)

                        End If
                    Next
                    For i = 0 To lst.Count - 1
                        s = lst(i)
                        ' The label is the text between 10028 and the next 346. 月 is reused to
                        ' hold the row text once the address is built.
                        s2(0) = Split(Split(s, StringTable.GfVYcw6Lte(10028))(1), StringTable.GfVYcw6Lte(346))(0)
                        月 = s
                        月 = Split(Split(月, StringTable.GfVYcw6Lte(10048))(1), StringTable.GfVYcw6Lte(5882))(0)
                        数组4 = 月.Split({StringTable.GfVYcw6Lte(436)}, StringSplitOptions.RemoveEmptyEntries)
                        ' Splitting on 436 with empties removed and joining again collapses
                        ' doubled separators and drops leading or trailing ones.
                        s2(1) = Join(数组4, StringTable.GfVYcw6Lte(436))
                        If s2(1) = "" Then

                            Continue For
                        End If
                        ' The time is the text between 10072 and the next 346.
                        s2(2) = Split(Split(s, StringTable.GfVYcw6Lte(10072))(1), StringTable.GfVYcw6Lte(346))(0)
                        数组5.Add(s2.Clone)

                    Next
                    数组5.Reverse()
                    ' The rows were reversed just above, and this loop walks from the end so that
                    ' removals do not skip rows.
                    For k = 数组5.Count - 1 To 0 Step -1


                        If 数字型 = StringTable.GfVYcw6Lte(4828) Then
                            Select Case 彩票名称
                                Case StringTable.GfVYcw6Lte(1322), StringTable.GfVYcw6Lte(1350)
                                    数组5(k)(0) = 数组5(k)(0).Insert(8, StringTable.GfVYcw6Lte(442))
                                Case StringTable.GfVYcw6Lte(1364)
                                    数组5(k)(0) = 数组5(k)(0).Insert(8, StringTable.GfVYcw6Lte(5074))

                            End Select

                            数组5(k)(1) = 数组5(k)(1).Replace(StringTable.GfVYcw6Lte(436), "")
                        ElseIf 数字型 = StringTable.GfVYcw6Lte(4838) Then
                            Select Case 彩票名称
                                ' 1422 gets the StringTable 3482 string in front and 5074 after
                                ' the sixth character of its label.
                                Case StringTable.GfVYcw6Lte(1422)
                                    数组5(k)(0) = StringTable.GfVYcw6Lte(3482) & 数组5(k)(0).Insert(6, StringTable.GfVYcw6Lte(5074))

                            End Select

                            数组4 = 数组5(k)(1).Split(",")
                            For j = 0 To 数组4.Length - 1
                                数组4(j) = Format(CInt(数组4(j)), StringTable.GfVYcw6Lte(8428))
                            Next
                            数组5(k)(1) = Join(数组4, StringTable.GfVYcw6Lte(480))
                        End If
                        If 数组5(k)(1) = "" Then
                            数组5.RemoveAt(k)
                        End If
                    Next

                    ' Only 1616 (5 minutes) and 1778 (1 minute) set 更新时间点, reading the last row
                    ' after the earlier Reverse.
                    If 页号 = 1 Then
                        If 彩票名称 = StringTable.GfVYcw6Lte(1616) Then
                            更新时间点 = Date.Parse(数组5(数组5.Count - 1)(2)).AddMinutes(5)
                        ElseIf 彩票名称 = StringTable.GfVYcw6Lte(1778) Then
                            更新时间点 = Date.Parse(数组5(数组5.Count - 1)(2)).AddMinutes(1)

                        End If
                    End If

                    StatusLabel.Text = 彩票名称 & StringTable.GfVYcw6Lte(5110) & 线路 & StringTable.GfVYcw6Lte(5118) & 页号 & StringTable.GfVYcw6Lte(5124)
                    Windows.Forms.Application.DoEvents()
                    ' Returned without a final Reverse, unlike most routes.
                    Return 数组5.ToArray
                Catch ex As Exception
                    数组5.Clear()
                    Return 数组5.ToArray

                End Try
            Else
                ' Any 线路 without a branch, such as 21 or 23, returns Nothing rather than an empty
                ' array.
                Return Nothing
            End If

        Loop
    End Function
End Class
