' Downloads a page of low-frequency draw results from one of two lines and turns it into a list of
' string arrays, one per draw. 彩票名称 picks both the address and the parser. Each parser splits the
' page into row chunks on two string-table separators, then splits each chunk into fields. On the
' first line, fields are read by fixed position after the array is padded. On the second line,
' rows are de-duplicated by issue number. A failed download propagates to the caller, while a
' failed parse ends parsing and returns the rows collected so far.
Imports System.Text
Partial Public Class LotteryDataLoader


    ''' <summary>
    ''' Returns one array per row, with the issue number first. No rows are parsed when 彩票名称 matches
    ''' no parser on the chosen line.
    ''' </summary>
    Public Function 返回低频彩票数据(ByVal 低频线路 As Integer) As List(Of String())
        ' Holds the row chunks of the page, and each parser reassigns it from a fresh split.
        Dim 彩票数据 As New List(Of String)
        ' 号码行 and 开奖行 are shared by every row and cleared before each fill, so no row carries
        ' fields left over from the previous one.
        Dim 号码行 As New List(Of String)
        Dim 开奖行 As New List(Of String)
        Dim 返回的彩票数据 As New List(Of String())

        ' Records issue numbers already returned on the second line.
        Dim 字典 As New Dictionary(Of String, Integer)

        ' Stays Nothing when 彩票名称 matches none of the names checked, and that Nothing is what
        ' DownloadPage receives.
        Dim 彩票网址 As String = Nothing

        ' Used only for the single DownloadPage call on whichever line runs.
        Dim 返回源码 As New 返回网页源码
        ' Only 0 selects the first line. Any other value takes the second.
        If 低频线路 = 0 Then

            ' Each name is tested in a separate If rather than ElseIf, so the last matching test
            ' decides the address.
            If 彩票名称 = StringResources.StringTable.GfVYcw6Lte(1296) Then
                彩票网址 = StringResources.StringTable.GfVYcw6Lte(10692)
            End If

            If 彩票名称 = StringResources.StringTable.GfVYcw6Lte(1308) Then
                彩票网址 = StringResources.StringTable.GfVYcw6Lte(10764)
            End If

            If 彩票名称 = StringResources.StringTable.GfVYcw6Lte(1470) Then
                彩票网址 = StringResources.StringTable.GfVYcw6Lte(10836)
            End If

            If 彩票名称 = StringResources.StringTable.GfVYcw6Lte(1504) Then
                彩票网址 = StringResources.StringTable.GfVYcw6Lte(10908)
            End If

            If 彩票名称 = StringResources.StringTable.GfVYcw6Lte(1484) Then
                彩票网址 = StringResources.StringTable.GfVYcw6Lte(10982)
            End If

            If 彩票名称 = StringResources.StringTable.GfVYcw6Lte(1494) Then
                彩票网址 = StringResources.StringTable.GfVYcw6Lte(11056)
            End If
            ' The download sits outside the Try, so a failure here reaches the caller instead of
            ' being swallowed.
            Dim 源码 As String = 返回源码.DownloadPage(彩票网址, System.Text.Encoding.UTF8)
            ' Any parse error stops the remaining rows. Rows added before it are still returned at
            ' the end.
            Try
                ' Every parser except the last returns straight from inside the Try, so the later
                ' name tests are never reached once one has matched.
                If 彩票名称 = StringResources.StringTable.GfVYcw6Lte(1296) Then
                    彩票数据 = 源码.Split(New String() {StringResources.StringTable.GfVYcw6Lte(6056), StringResources.StringTable.GfVYcw6Lte(6556)}, StringSplitOptions.RemoveEmptyEntries).ToList
                    For u = 0 To 彩票数据.Count - 1
                        Dim 数组 As String() = 彩票数据(u).Split(New String() {StringResources.StringTable.GfVYcw6Lte(480)}, StringSplitOptions.RemoveEmptyEntries)
                        ' Padding to eight slots lets short rows be read up to index 7 without an
                        ' IndexOutOfRangeException. Missing slots hold Nothing, and fields past
                        ' index 7 are dropped.
                        ReDim Preserve 数组(7)
                        号码行.Clear()
                        ' Field 0 is the issue number and field 1 is skipped. Fields
                        ' {"001","x","3","5","7","1","2","4"} give {"001","357","124"}.
                        For c = 2 To 4
                            号码行.Add(数组(c))
                        Next
                        开奖行.Clear()
                        ' Fields 5 to 7 form the third element. When a row had fewer than eight
                        ' fields, the Nothing slots join as empty strings.
                        For cd = 5 To 7
                            开奖行.Add(数组(cd))
                        Next
                        返回的彩票数据.Add({数组(0), Join(号码行.ToArray, ""), Join(开奖行.ToArray, "")})
                    Next
                    Return 返回的彩票数据
                End If
                ' The first chunk is dropped before parsing. If the split yields no chunks,
                ' RemoveAt throws, and the Catch leads to an empty list being returned.
                If 彩票名称 = StringResources.StringTable.GfVYcw6Lte(1308) Then
                    彩票数据 = 源码.Split(New String() {StringResources.StringTable.GfVYcw6Lte(6056), StringResources.StringTable.GfVYcw6Lte(6556)}, StringSplitOptions.RemoveEmptyEntries).ToList
                    彩票数据.RemoveAt(0)
                    For u = 0 To 彩票数据.Count - 1
                        Dim 数组 As String() = 彩票数据(u).Split(New String() {StringResources.StringTable.GfVYcw6Lte(480)}, StringSplitOptions.RemoveEmptyEntries)
                        ' Five slots cover fields 0 to 4. The row becomes two elements: the issue
                        ' number, then fields 2 to 4 joined with no separator.
                        ReDim Preserve 数组(4)
                        号码行.Clear()
                        For c = 2 To 4
                            号码行.Add(数组(c))
                        Next
                        返回的彩票数据.Add({数组(0), Join(号码行.ToArray, "")})
                    Next
                    Return 返回的彩票数据
                End If
                If 彩票名称 = StringResources.StringTable.GfVYcw6Lte(1470) Then
                    彩票数据 = 源码.Split(New String() {StringResources.StringTable.GfVYcw6Lte(6056), StringResources.StringTable.GfVYcw6Lte(6556)}, StringSplitOptions.RemoveEmptyEntries).ToList
                    For u = 0 To 彩票数据.Count - 1
                        Dim 数组 As String() = 彩票数据(u).Split(New String() {StringResources.StringTable.GfVYcw6Lte(480)}, StringSplitOptions.RemoveEmptyEntries)
                        ' Seven slots cover fields 0 to 6. Fields 2 to 6 are joined without a
                        ' separator into the second element.
                        ReDim Preserve 数组(6)
                        号码行.Clear()
                        For c = 2 To 6
                            号码行.Add(数组(c))
                        Next
                        返回的彩票数据.Add({数组(0), Join(号码行.ToArray, "")})
                    Next
                    Return 返回的彩票数据
                End If
                If 彩票名称 = StringResources.StringTable.GfVYcw6Lte(1504) Then
                    彩票数据 = 源码.Split(New String() {StringResources.StringTable.GfVYcw6Lte(6056), StringResources.StringTable.GfVYcw6Lte(6556)}, StringSplitOptions.RemoveEmptyEntries).ToList
                    For u = 0 To 彩票数据.Count - 1
                        Dim 数组 As String() = 彩票数据(u).Split(New String() {StringResources.StringTable.GfVYcw6Lte(480)}, StringSplitOptions.RemoveEmptyEntries)
                        ' Fifteen slots are kept, but only fields 2 to 8 are read.
                        ReDim Preserve 数组(14)
                        号码行.Clear()
                        ' Joining with the same separator used for splitting keeps the seven
                        ' numbers apart, unlike the games joined with "".
                        For c = 2 To 8
                            号码行.Add(数组(c))
                        Next
                        返回的彩票数据.Add({数组(0), Join(号码行.ToArray, StringResources.StringTable.GfVYcw6Lte(480))})
                    Next
                    Return 返回的彩票数据
                End If
                ' Same layout as the earlier branch that drops the first chunk, but it reads seven
                ' fields, 2 to 8, and joins them with no separator.
                If 彩票名称 = StringResources.StringTable.GfVYcw6Lte(1484) Then
                    彩票数据 = 源码.Split(New String() {StringResources.StringTable.GfVYcw6Lte(6056), StringResources.StringTable.GfVYcw6Lte(6556)}, StringSplitOptions.RemoveEmptyEntries).ToList
                    彩票数据.RemoveAt(0)
                    For u = 0 To 彩票数据.Count - 1
                        Dim 数组 As String() = 彩票数据(u).Split(New String() {StringResources.StringTable.GfVYcw6Lte(480)}, StringSplitOptions.RemoveEmptyEntries)
                        ReDim Preserve 数组(8)
                        号码行.Clear()
                        For c = 2 To 8
                            号码行.Add(数组(c))
                        Next
                        返回的彩票数据.Add({数组(0), Join(号码行.ToArray, "")})
                    Next
                    Return 返回的彩票数据
                End If
                ' This branch has no Return of its own and reaches the final Return with the same
                ' list.
                If 彩票名称 = StringResources.StringTable.GfVYcw6Lte(1494) Then
                    彩票数据 = 源码.Split(New String() {StringResources.StringTable.GfVYcw6Lte(6056), StringResources.StringTable.GfVYcw6Lte(6556)}, StringSplitOptions.RemoveEmptyEntries).ToList
                    ' Reads the same fields as the previous branch, but joins them with the
                    ' splitting separator, so the numbers stay apart.
                    For u = 0 To 彩票数据.Count - 1
                        Dim 数组 As String() = 彩票数据(u).Split(New String() {StringResources.StringTable.GfVYcw6Lte(480)}, StringSplitOptions.RemoveEmptyEntries)
                        ReDim Preserve 数组(8)
                        号码行.Clear()
                        For c = 2 To 8
                            号码行.Add(数组(c))
                        Next
                        返回的彩票数据.Add({数组(0), Join(号码行.ToArray, StringResources.StringTable.GfVYcw6Lte(480))})
                    Next
                End If

            Catch ex As Exception

            End Try

        Else
            ' On the second line only three names get an address, and the last two share entry
            ' 11210. Any other name leaves the address Nothing.
            If 彩票名称 = StringResources.StringTable.GfVYcw6Lte(1296) Then
                彩票网址 = StringResources.StringTable.GfVYcw6Lte(11130)
            End If

            If 彩票名称 = StringResources.StringTable.GfVYcw6Lte(1308) Then
                彩票网址 = StringResources.StringTable.GfVYcw6Lte(11210)
            End If

            If 彩票名称 = StringResources.StringTable.GfVYcw6Lte(1470) Then
                彩票网址 = StringResources.StringTable.GfVYcw6Lte(11210)
            End If

            ' As on the first line, the download is outside the Try, so its errors reach the
            ' caller.
            Dim 源码 As String = 返回源码.DownloadPage(彩票网址, System.Text.Encoding.UTF8)
            Try
                If 彩票名称 = StringResources.StringTable.GfVYcw6Lte(1296) Then
                    彩票数据 = 源码.Split(New String() {StringResources.StringTable.GfVYcw6Lte(6056), StringResources.StringTable.GfVYcw6Lte(6556)}, StringSplitOptions.RemoveEmptyEntries).ToList
                    For u = 0 To 彩票数据.Count - 1
                        ' Fields on this line are split on entry 9310, not the separator used on
                        ' the first line. Field 0 is the issue number and field 1 the numbers.
                        Dim 数组 As String() = 彩票数据(u).Split(New String() {StringResources.StringTable.GfVYcw6Lte(9310)}, StringSplitOptions.RemoveEmptyEntries)
                        ' The second line can repeat an issue number, and only its first row is
                        ' kept. A chunk with no fields makes 数组(0) throw and ends parsing.
                        If Not 字典.ContainsKey(数组(0)) Then
                            字典.Add(数组(0), 0)
                            返回的彩票数据.Add({数组(0), 数组(1)})
                        End If
                    Next
                    Return 返回的彩票数据
                End If
                If 彩票名称 = StringResources.StringTable.GfVYcw6Lte(1308) Then
                    彩票数据 = 源码.Split(New String() {StringResources.StringTable.GfVYcw6Lte(6056), StringResources.StringTable.GfVYcw6Lte(6556)}, StringSplitOptions.RemoveEmptyEntries).ToList
                    For u = 0 To 彩票数据.Count - 1
                        Dim 数组 As String() = 彩票数据(u).Split(New String() {StringResources.StringTable.GfVYcw6Lte(9310)}, StringSplitOptions.RemoveEmptyEntries)
                        ' 字典 starts empty on each call and only one branch runs, so de-duplication
                        ' applies within a single page.
                        If Not 字典.ContainsKey(数组(0)) Then
                            字典.Add(数组(0), 0)
                            返回的彩票数据.Add({数组(0), 数组(1).Substring(0, 3)})
                        End If
                    Next
                    Return 返回的彩票数据
                End If
                If 彩票名称 = StringResources.StringTable.GfVYcw6Lte(1470) Then
                    彩票数据 = 源码.Split(New String() {StringResources.StringTable.GfVYcw6Lte(6056), StringResources.StringTable.GfVYcw6Lte(6556)}, StringSplitOptions.RemoveEmptyEntries).ToList
                    For u = 0 To 彩票数据.Count - 1
                        Dim 数组 As String() = 彩票数据(u).Split(New String() {StringResources.StringTable.GfVYcw6Lte(9310)}, StringSplitOptions.RemoveEmptyEntries)
                        If Not 字典.ContainsKey(数组(0)) Then
                            字典.Add(数组(0), 0)
                            返回的彩票数据.Add({数组(0), 数组(1)})
                        End If
                    Next
                End If

            Catch ex As Exception

            End Try
        End If
        ' Reached after a caught parse error, after the two branches that do not return, or when
        ' no name matched; in that last case the list is empty.
        Return 返回的彩票数据
    End Function

End Class
