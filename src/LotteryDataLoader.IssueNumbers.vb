' Turns raw lottery issue numbers into a standard text form and steps them forward or backward by
' whole issues. The current lottery's position in 全部彩票名称 selects its entries in 高频属性, 一天或年销售期数 and
' 数字型属性, and those entries decide the number's layout and how many issues make a year or a day.
' 求下期期号 and 求上期期号 each move one issue, and 求下N期号 and 求上N期号 repeat them. The helpers at the end
' pick digits or numeric items out of strings and arrays.
Imports System.Text
Partial Public Class LotteryDataLoader


#Region "传入变量"

#End Region

#Region "相关期号计算"
    ''' <summary>
    ''' The first Select only inserts a separator or adds a century prefix, for example template
    ''' "20200505-99" turns "20200505123" into "20200505-123". The second Select splits on "-",
    ''' pads, or prefixes the current year or today's yyyyMMdd.
    ''' </summary>
    Function 期号转标准(ByVal 期号样板 As String, ByVal 非标准期号 As String) As String
        Select Case 期号样板
            Case "20200505"
                Return 非标准期号
            Case "20200505-99"
                Return 非标准期号.Insert(8, "-")
            Case "202005"
                ' The century comes from the current year's first two digits, so in a year
                ' starting "20", raw "2405" becomes "202405".
                Return Now.Year.ToString.Substring(0, 2) & 非标准期号
            Case "2002-05"
                Return Now.Year.ToString.Substring(0, 2) & 非标准期号.Insert(6, "-")
            Case "年月"
                Return Now.Year.ToString.Substring(0, 2) & 非标准期号.Insert(6, "年")

            Case Else
        End Select


        Dim arr() As String
        Select Case 期号样板
            Case "样板10510", "样板10534"
                arr = Split(非标准期号, "-")
                ' The part after "-" is padded to three digits, so "2024-7" becomes "2024-007".
                Return arr(0) & "-" & Format(CInt(arr(1)), "000")

            Case "Day19章"
                Return Now.Year.ToString & 非标准期号
            Case "Day19年"
                Return Now.Year.ToString & 非标准期号.Insert(4, "-")

            Case "Day2002"
                arr = Split(非标准期号, "-")
                Return Now.Year.ToString & arr(0) & "-" & Format(CInt(arr(1)), "000")

            Case "Day202007"
                Return Format(Now, "yyyyMMdd") & "-" & 非标准期号

            Case "Day20200702"
                Return Format(Now, "yyyyMMdd") & "-" & Format(CInt(非标准期号), "000")

        End Select

        ' An unmatched template yields an empty string rather than the raw input.
        Return ""
    End Function
    ''' <summary>
    ''' A lottery found in the list and not marked high-frequency uses a seven-character yyyy+NNN
    ''' form; past the yearly count, "2024153" with a count of 153 becomes "2025001". A number
    ''' containing "-" is read as date-NNN and rolls to the next day's 001 past the daily count. Any
    ''' other number is incremented with its width kept, so "0099" gives "0100".
    ''' </summary>
    Function 求下期期号(ByVal 最新期号 As String) As String
        Dim arr() As String
        Dim d1 As DateTime
        If Array.IndexOf(全部彩票名称, 彩票名称) >= 0 AndAlso 高频属性(Array.IndexOf(全部彩票名称, 彩票名称)) = False Then


            ' Strings shorter than seven characters throw here.
            arr = {最新期号.Substring(0, 4), 最新期号.Substring(4, 3)}

            If (CInt(arr(1)) + 1) <= 一天或年销售期数(Array.IndexOf(全部彩票名称, 彩票名称)) Then
                求下期期号 = arr(0) & Format(CInt(arr(1)) + 1, "000")
            Else
                arr(0) = Format(CInt(arr(0)), "0000")
                求下期期号 = Format(CInt(arr(0)) + 1, "0000") & "001"
            End If
        ElseIf 最新期号.Contains("-") Then
            arr = 最新期号.Split("-"c)

            If 数字型属性(Array.IndexOf(全部彩票名称, 彩票名称)) Then
                If (CInt(arr(1)) + 1) <= 一天或年销售期数(Array.IndexOf(全部彩票名称, 彩票名称)) Then
                    求下期期号 = arr(0) & "-" & Format(CInt(arr(1)) + 1, "000")
                Else
                    ' The yyyyMMdd digits are regrouped as yyyy-MM-dd so DateTime.Parse can read
                    ' them, and AddDays then handles month and year ends.
                    arr(0) = Format(CInt(arr(0)), "0000-00-00")
                    d1 = DateTime.Parse(arr(0))
                    求下期期号 = Format(d1.AddDays(+1), "yyyyMMdd") & "-" & "001"
                End If
            Else
                If (CInt(arr(1)) + 1) <= 一天或年销售期数(Array.IndexOf(全部彩票名称, 彩票名称)) Then
                    求下期期号 = arr(0) & "-" & Format(CInt(arr(1)) + 1, "000")

                Else
                    arr(0) = Format(CInt(arr(0)), "0000-00-00")
                    d1 = DateTime.Parse(arr(0))
                    求下期期号 = Format(d1.AddDays(+1), "yyyyMMdd") & "-" & "001"

                End If
            End If
        Else
            求下期期号 = Format(CInt(最新期号) + 1, StrDup(最新期号.Length, "0"))
        End If
    End Function
    ''' <summary>
    ''' N=0 returns the input. Because the loop starts at 2, N=1 and any negative N both give a
    ''' single step.
    ''' </summary>
    Function 求下N期号(ByVal 最新期号 As String, ByVal N As Integer) As String
        If N = 0 Then Return 最新期号
        求下N期号 = 求下期期号(最新期号)
        For i = 2 To N
            求下N期号 = 求下期期号(求下N期号)
        Next i
    End Function
    Function 求上N期号(ByVal 最新期号 As String, ByVal N As Integer) As String
        If N = 0 Then Return 最新期号
        求上N期号 = 求上期期号(最新期号)
        For i = 2 To N
            求上N期号 = 求上期期号(求上N期号)
        Next i
    End Function
    ''' <summary>
    ''' Counting down to zero wraps to the last issue of the previous year or day, taken from
    ''' 一天或年销售期数; with a count of 153, "2025001" becomes "2024153".
    ''' </summary>
    Function 求上期期号(ByVal 最新期号 As String) As String
        Dim arr() As String
        Dim d1 As DateTime
        If Array.IndexOf(全部彩票名称, 彩票名称) >= 0 AndAlso 高频属性(Array.IndexOf(全部彩票名称, 彩票名称)) = False Then


            arr = {最新期号.Substring(0, 4), 最新期号.Substring(4, 3)}

            If (CInt(arr(1)) - 1) > 0 Then
                求上期期号 = arr(0) & Format(CInt(arr(1)) - 1, "000")
            Else
                arr(0) = Format(CInt(arr(0)), "0000")
                求上期期号 = Format(CInt(arr(0)) - 1, "0000") & 一天或年销售期数(Array.IndexOf(全部彩票名称, 彩票名称))

            End If
        ElseIf 最新期号.Contains("-") Then
            arr = 最新期号.Split("-"c)

            If 数字型属性(Array.IndexOf(全部彩票名称, 彩票名称)) Then
                If (CInt(arr(1)) - 1) > 0 Then
                    求上期期号 = arr(0) & "-" & Format(CInt(arr(1)) - 1, "000")
                Else
                    ' The previous day's last issue is padded to three digits, for example "-153".
                    arr(0) = Format(CInt(arr(0)), "0000-00-00")
                    d1 = DateTime.Parse(arr(0))
                    求上期期号 = Format(d1.AddDays(-1), "yyyyMMdd") & "-" & Format(一天或年销售期数(Array.IndexOf(全部彩票名称, 彩票名称)), "000")
                End If
            Else
                If (CInt(arr(1)) - 1) > 0 Then
                    求上期期号 = arr(0) & "-" & Format(CInt(arr(1)) - 1, "000")

                Else
                    arr(0) = Format(CInt(arr(0)), "0000-00-00")
                    d1 = DateTime.Parse(arr(0))
                    求上期期号 = Format(d1.AddDays(-1), "yyyyMMdd") & "-" & Format(一天或年销售期数(Array.IndexOf(全部彩票名称, 彩票名称)), "000")

                End If
            End If
        Else
            求上期期号 = Format(CInt(最新期号) - 1, StrDup(最新期号.Length, "0"))
        End If
    End Function
#End Region
    '#######################################################################################################################################################################################################

#Region "字符数组操作"
    ''' <summary>
    ''' Keeps each character IsNumeric accepts, so "2024-001期" gives "2024001".
    ''' </summary>
    Private Function ExtractDigits(ByVal o As String) As String
        Dim s As New StringBuilder
        For i = 0 To o.Length - 1
            If IsNumeric(o(i)) Then s.Append(o(i))
        Next
        ExtractDigits = s.ToString
    End Function
    ''' <summary>
    ''' Keeps only entries that parse as numbers in full.
    ''' </summary>
    Private Function FilterNumericItems(ByVal o() As String) As String()
        Dim s As New List(Of String)
        For i = 0 To o.Length - 1
            If IsNumeric(o(i)) Then s.Add(o(i))
        Next
        Return s.ToArray
    End Function

    ''' <summary>
    ''' Checks only the first and last characters, so "12-05" is kept while "-12" is dropped; an
    ''' empty entry throws at o(i)(0).
    ''' </summary>
    Private Function FilterNumericBoundedItems(ByVal o() As String) As String()
        Dim s As New List(Of String)
        For i = 0 To o.Length - 1
            If IsNumeric(o(i)(0)) AndAlso IsNumeric(o(i).Last) Then
                s.Add(o(i))
            End If
        Next
        Return s.ToArray
    End Function

#End Region
End Class
