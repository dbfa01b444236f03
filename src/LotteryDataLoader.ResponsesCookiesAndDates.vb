' Networking and date helpers for the loader. The POST path builds a form request from post参数,
' attaches cookies from CookieHeader, writes the body synchronously and hands the response to
' OnPostResponse, which stores the page text in _responseText. The GET callback does the same and
' also refreshes CookieHeader from the request's cookie container. Other helpers read cookies
' through InternetGetCookieEx, save and load a CookieContainer with BinaryFormatter, and apply DES
' with Base64. The draw-schedule helpers rebuild DrawNumbers and DrawTimes and derive periods,
' sale cut-offs and draw times from them.
Imports System.Threading
Imports System.Globalization
Imports System.Net
Imports System.IO
Imports System.Text
Imports System.Text.Encoding
Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Runtime.InteropServices
Imports System.Security.Cryptography


Partial Public Class LotteryDataLoader

    ''' <summary>
    ''' The response is requested asynchronously, so the method returns before _responseText is set,
    ''' and callers must wait for OnPostResponse.
    ''' </summary>
    Private Sub BeginPostRequest()
        Dim Request As HttpWebRequest
        GC.Collect()
        ' Created outside the Try, so a failure here reaches the caller, whereas failures after
        ' this point only abort the request.
        Request = HttpWebRequest.Create(post参数.PostPageUri)

        Try
            Request.Method = "POST"
            Request.Accept = "*/*"
            Request.Headers("Accept-Language") = "zh-cn,en-us"
            Request.Timeout = 20000
            Request.ReadWriteTimeout = Request.Timeout
            Request.Headers.Set("Keep-alive", "300")
            Request.Referer = post参数.RefPageUri.AbsoluteUri
            Request.ContentType = "application/x-www-form-urlencoded"
            Request.UserAgent = "Mozilla/4.0 (compatible; MSIE 5.00; Windows 98)" ' 此行内容可以任意设置，类似于客户端类型，只是一个说明。用来反爬虫


            Request.KeepAlive = True

            '代理
            Request.Proxy = Nothing

            'Cookie 添加
            Request.CookieContainer = New CookieContainer
            ' CookieHeader is parsed as cookies for PostPageUri. A malformed value throws here and
            ' the Catch aborts the request.
            Request.CookieContainer.SetCookies(post参数.PostPageUri, CookieHeader)


            ' A non-empty proxy string replaces the Nothing set above. Otherwise no proxy is used,
            ' not even the system default.
            If post参数.Proxy IsNot Nothing AndAlso post参数.Proxy <> "" Then
                Request.Proxy = New WebProxy(post参数.Proxy)
            End If
            ' The body is always encoded as UTF-8, whatever 编码 holds. 编码 is used only to read
            ' responses.
            Dim postData As Byte() = UTF8.GetBytes(post参数.PostMsg)
            Request.ContentLength = postData.Length
            Dim requestStream As Stream = Request.GetRequestStream()
            requestStream.Write(postData, 0, postData.Length)

            requestStream.Close()

            ' The request object itself is passed as the async state, and the callback recovers it
            ' from AsyncState.
            Request.BeginGetResponse(AddressOf OnPostResponse, Request)


        Catch ex As Exception
            Request.Abort()
        End Try

    End Sub
    ''' <summary>
    ''' Callback for GET requests. If the response can't be obtained, _responseText is set to "", so
    ''' a waiting caller sees an empty page rather than the previous one.
    ''' </summary>
    Private Sub OnGetResponse(ByVal result As IAsyncResult)
        Dim ResponseReader As StreamReader
        Dim request As HttpWebRequest = TryCast(result.AsyncState, HttpWebRequest)
        Dim response As HttpWebResponse
        Try
            response = TryCast(request.EndGetResponse(result), HttpWebResponse)

        Catch ex As Exception
            _responseText = ""
            request.Abort()
            Exit Sub

        End Try
        ' The body is decoded with 编码, not with the charset the server reports.
        ResponseReader = New StreamReader(response.GetResponseStream, 编码)

        Try
            If result Is Nothing Then Exit Sub
            _responseText = ResponseReader.ReadToEnd


            '读取get后的cookie
            CookieHeader = request.CookieContainer.GetCookieHeader(get参数.GetPageUri)
            CookieHeader = CookieHeader.Replace(";", ";")


            request.Abort()

            response.Close()
            ResponseReader.Close()
        Catch ex As Exception

            request.Abort()
            response.Close()
            ResponseReader.Close()
        End Try

    End Sub

    'post后的回调读取
    Private Sub OnPostResponse(ByVal result As IAsyncResult)
        Dim ResponseReader As StreamReader
        Dim request As HttpWebRequest = TryCast(result.AsyncState, HttpWebRequest)
        Dim response As HttpWebResponse
        Try
            response = TryCast(request.EndGetResponse(result), HttpWebResponse)

        Catch ex As Exception
            _responseText = ""
            request.Abort()

            Exit Sub

        End Try
        ResponseReader = New StreamReader(response.GetResponseStream, 编码)

        Try
            If result Is Nothing Then Exit Sub
            ' Unlike the GET callback, this one does not read cookies back, so CookieHeader keeps
            ' the value it had before the POST.
            _responseText = ResponseReader.ReadToEnd

            request.Abort()

            response.Close()
            ResponseReader.Close()
        Catch ex As Exception

            request.Abort()
            response.Close()
            ResponseReader.Close()
        End Try

    End Sub



    ''' <summary>
    ''' The first call uses a 256-character buffer. If that call fails and size is not negative, a
    ''' second call uses a buffer of capacity size. Nothing is returned when size is negative or the
    ''' second call also fails.
    ''' </summary>
    Private Shared Function GetCookieString(ByVal o As String) As String
        Dim size = 256
        Dim result As New StringBuilder(size)
        If Not InternetGetCookieEx(o,
                                                    Nothing, result, size, 8192, IntPtr.Zero) Then
            If size < 0 Then
                Return Nothing
            End If
            ' Buffer not large enough - reallocate cookie size and try again  
            result = New StringBuilder(size)
            If Not InternetGetCookieEx(o,
                Nothing, result, size, 8192, IntPtr.Zero) _
                Then
                Return Nothing
            End If

        End If
        Return result.ToString().Replace(";", ";")
    End Function

#Region "使用二进制方式序列化classic cookiejar"
    ''' <summary>
    ''' File.Create is outside the Try, so path errors propagate. A serialization error is only
    ''' written to the console, which can leave an empty or partly written file.
    ''' </summary>
    Public Shared Sub WriteCookiesToDisk(ByVal path As String, ByVal cookieJar As CookieContainer)

        Using stream As Stream = File.Create(path)
            Try

                Console.Out.Write("Writing CollectionsOnly CookieContainer to Disk... ")

                Dim formatter As New BinaryFormatter()

                formatter.Serialize(stream, cookieJar)

                Console.Out.WriteLine("Done.")
            Catch e As Exception
                Console.Out.WriteLine(("Problem writing cookies to disk: " _
                                + e.GetType().ToString()))
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Any failure, including a missing file or unreadable content, yields a new empty
    ''' CookieContainer instead of an exception.
    ''' </summary>
    Public Shared Function ReadCookiesFromDisk(ByVal path As String) As CookieContainer
        Dim cookieJar As CookieContainer
        Try

            Using stream As Stream = File.Open(path, FileMode.Open)

                Console.Out.Write("Reading CollectionsOnly CookieContainer from Disk... ")

                Dim formatter As New BinaryFormatter()

                Console.Out.WriteLine("Done.")

                cookieJar = DirectCast(formatter.Deserialize(stream), CookieContainer)
            End Using
        Catch e As Exception
            Console.Out.WriteLine(("Problem reading cookies from disk: " _
                            + e.GetType().ToString()))
            cookieJar = New CookieContainer()
        End Try

        Return cookieJar
    End Function
#End Region

    ''' <summary>
    ''' The key bytes serve as both DES key and IV. Unicode gives two bytes per character, so a
    ''' four-character key yields the eight bytes DES requires.
    ''' </summary>
    Public Function Encrypt(ByVal str As String, ByVal EncryptKey As String) As String

        Dim u As New DESCryptoServiceProvider()
        Dim key = Encoding.Unicode.GetBytes(EncryptKey)
        Dim data = Encoding.Unicode.GetBytes(str)
        Dim m As New MemoryStream()
        Dim cs As New CryptoStream(m, u.CreateEncryptor(key, key), CryptoStreamMode.Write)
        cs.Write(data, 0, data.Length)
        cs.FlushFinalBlock()
        Return System.Convert.ToBase64String(m.ToArray())
    End Function

    ''' <summary>
    ''' Reverses Encrypt and needs the same key string. The decrypted bytes are read back as Unicode
    ''' text.
    ''' </summary>
    Public Function Decrypt(ByVal str As String, ByVal EncryptKey As String) As String

        Dim u As New DESCryptoServiceProvider()
        Dim key = Encoding.Unicode.GetBytes(EncryptKey)
        Dim data = System.Convert.FromBase64String(str)
        Dim m As New MemoryStream()
        Dim cs As New CryptoStream(m, u.CreateDecryptor(key, key), CryptoStreamMode.Write)
        cs.Write(data, 0, data.Length)
        cs.FlushFinalBlock()
        Return Encoding.Unicode.GetString(m.ToArray())

    End Function


    '提取所有期号及其开始销售倒计时时间
    Private Sub 返回理论期号()
        ' Both lists are rebuilt from scratch on every call. Index i in DrawNumbers and index i in
        ' DrawTimes describe the same period.
        DrawNumbers.Clear()
        DrawTimes.Clear()
        Dim time As Date

        '另一种字典数据检索方式
        Dim index As Integer = Array.IndexOf(全部彩票名称, 彩票名称)


        ' The schedule has three blocks: periods 1–23 every 5 minutes from 00:10 (ending 02:00),
        ' periods 24–96 every 10 minutes from 10:00 (ending 22:00), and periods 97–120 every 5
        ' minutes from 22:05. Period 120 lands on "00:00".
        If 彩票名称 = "重庆时时彩" Then

            time = Date.Parse("00:10")
            For i = 1 To 23
                DrawNumbers.Add(Format(i, "000"))
                DrawTimes.Add(Format(time, "HH:mm"))
                time = time.AddMinutes(5)
            Next
            time = Date.Parse("10:00")
            For i = 24 To 96
                DrawNumbers.Add(Format(i, "000"))
                DrawTimes.Add(Format(time, "HH:mm"))
                time = time.AddMinutes(10)
            Next
            time = Date.Parse("22:05")
            For i = 97 To 120
                DrawNumbers.Add(Format(i, "000"))
                DrawTimes.Add(Format(time, "HH:mm"))
                time = time.AddMinutes(5)
            Next
        ElseIf 彩票名称 = "新疆时时彩" Then
            time = Date.Parse("10:00")
            For i = 1 To 83
                DrawNumbers.Add(Format(i, "000"))
                DrawTimes.Add(Format(time, "HH:mm"))
                time = time.AddMinutes(10)
            Next
            ' Periods 84–96 start at 23:20 and run every 10 minutes, so the later ones fall after
            ' midnight; for example, period 96 is "01:20".
            time = Date.Parse("23:20")
            For i = 84 To 96
                DrawNumbers.Add(Format(i, "000"))
                DrawTimes.Add(Format(time, "HH:mm"))
                time = time.AddMinutes(10)
            Next
        ElseIf 彩票名称 = "福彩4D" Then

            ' Uses 30-minute spacing from this lottery's first-open time. The period count comes
            ' from 一天或年销售期数.
            time = Date.Parse(首开时间(index))
            For i = 1 To 一天或年销售期数(index)
                DrawNumbers.Add(Format(i, "000"))
                DrawTimes.Add(Format(time, "HH:mm"))
                time = time.AddMinutes(30)
            Next
        Else
            ' Every other name uses 10-minute spacing. A name missing from 全部彩票名称 gives index -1,
            ' and the array access throws.
            time = Date.Parse(首开时间(index))
            For i = 1 To 一天或年销售期数(index)
                DrawNumbers.Add(Format(i, "000"))
                DrawTimes.Add(Format(time, "HH:mm"))
                time = time.AddMinutes(10)
            Next
        End If

    End Sub
    ''' <summary>
    ''' Expects "yyyyMMdd-NNN". With the first schedule above, "20240102-003" maps to "00:20",
    ''' giving 2024-01-02 00:19. A suffix missing from DrawNumbers gives IndexOf -1, and the lookup
    ''' throws.
    ''' </summary>
    Public Function 返回理论销售截止时间(ByVal 标准期号 As String) As Date
        返回理论期号()
        Dim 标志 = 标准期号.Split("-")(1)
        Dim 开奖时间 As String
        开奖时间 = 标准期号.Substring(0, 4) & "-" & 标准期号.Substring(4, 2) & "-" & 标准期号.Substring(6, 2) & " " & DrawTimes(DrawNumbers.IndexOf(标志))

        Return Date.Parse(开奖时间).AddMinutes(-1)

    End Function
    Public Function 返回理论当前销售期(ByVal 提前截止秒数 As Integer) As String
        返回理论期号()
        Dim nowTime As Date = Now

        For a = 0 To DrawTimes.Count - 1

            ' Zero-padded 24-hour strings compare in time order. For example, at 09:58 on the
            ' first schedule, the first later entry is index 23, "10:00".
            If DrawTimes(a) > Format(nowTime, "HH:mm") Then


                ' Before the lead cut-off the found period is current; for example, with a
                ' 60-second lead, 09:58 is before 09:59, so the result ends "-024". After the
                ' cut-off the next period is current, and Mod wraps past the last index to period
                ' 001.
                If nowTime < (Date.Parse(Format(Now, "yyyy-MM-dd") & " " & DrawTimes(a))).AddSeconds(-提前截止秒数) Then
                    Return Format(Now, "yyyyMMdd-") & DrawNumbers(a Mod DrawNumbers.Count)
                End If
                Return Format(Now, "yyyyMMdd-") & DrawNumbers((a + 1) Mod DrawNumbers.Count)



            End If
        Next
        ' When no draw time is later than now, today's period 001 is returned.
        Return Format(Now, "yyyyMMdd-001")
    End Function
    Public Function 返回理论销售截止时间(ByVal 提前截止秒数 As Integer) As Date
        返回理论期号()
        Dim 当前期号 As String = 返回理论当前销售期(提前截止秒数)
        Dim 标志 = 当前期号.Split("-")(1)
        ' The period number minus one is used as the list index, which holds because DrawNumbers
        ' is built as 001 to N in order. Today's date is always used.
        Dim d As Date = (Date.Parse(Format(Now, "yyyy-MM-dd") & " " & DrawTimes(CInt(标志) - 1))).AddSeconds(-提前截止秒数)
        LastSaleCloseTime = d
        Return d

    End Function
    '根据标准期号返回开奖时间 
    Public Function 返回理论开奖时间(ByVal 标准期号 As String) As Date
        返回理论期号()
        Dim time As Date
        Dim 标志 = 标准期号.Split("-")(1)
        time = Date.Parse(标准期号.Substring(0, 4) & "-" & 标准期号.Substring(4, 2) & "-" & 标准期号.Substring(6, 2))
        If 彩票名称 = "重庆时时彩" Then
            ' Period 120 of this schedule is "00:00", so its draw falls on the next calendar day;
            ' for example, "20240102-120" gives 2024-01-03 00:00.
            If 标志 = "120" Then
                Return Date.Parse(Format(time.AddDays(1), "yyyy-MM-dd") & " " & DrawTimes(DrawNumbers.IndexOf(标志)))


            End If
            Return Date.Parse(Format(time, "yyyy-MM-dd") & " " & DrawTimes(DrawNumbers.IndexOf(标志)))

        ElseIf 彩票名称 = "新疆时时彩" AndAlso CInt(标志) >= 84 Then

            ' Every period from 84 up is dated the day after the issue date.
            Return Date.Parse(Format(time.AddDays(1), "yyyy-MM-dd") & " " & DrawTimes(DrawNumbers.IndexOf(标志)))

        Else
            Return Date.Parse(Format(time, "yyyy-MM-dd") & " " & DrawTimes(DrawNumbers.IndexOf(标志)))
        End If


    End Function

#Region "农历函数不推荐使用，银联的时间戳和现在不一样"


    ''' <summary>
    ''' The stem index is (year - 4) Mod 10 and the branch/zodiac index is (year - 4) Mod 12; for
    ''' example, 2024 gives 0 and 4. Years up to 3 throw.
    ''' </summary>
    Public Shared Function GetLunisolarYear(ByVal year As Integer) As String
        If year > 3 Then
            Dim nCyl As Integer
            Dim nAnimal As Integer
            nCyl = (year - 4) Mod 10
            nAnimal = (year - 4) Mod 12
            Return StemNames(nCyl) + BranchNames(nAnimal) + "年(" + ZodiacNames(nAnimal) + "年)"
        Else : Throw New ArgumentOutOfRangeException("year")
        End If
    End Function

    Public Shared Function GetLunisolarMonth(ByVal month As Integer) As String

        If month < 13 AndAlso month > 0 Then
            Return MonthNames(month - 1)
        Else : Throw New ArgumentOutOfRangeException("month")
        End If
    End Function


    ''' <summary>
    ''' Days 1–31 are split into a tens index (day - 1) \ 10 and a units index (day - 1) Mod 10; for
    ''' example, 15 gives prefix 1 and numeral 4. Days 20 and 30 instead combine a numeral from the
    ''' tens index with DayPrefixes(1).
    ''' </summary>
    Public Shared Function GetLunisolarDay(ByVal day As Integer) As String
        If day > 0 AndAlso day < 32 Then
            Select Case day
                Case 20, 30
                    Return NumeralNames(Math.Floor((day - 1) / 10)) + DayPrefixes(1)
                Case Else
                    Return DayPrefixes(Math.Floor((day - 1) / 10)) + NumeralNames(((day - 1) Mod 10))
            End Select
        Else : Throw New ArgumentOutOfRangeException("day")
        End If
    End Function

    Public Shared Function 返回农历(ByVal datetime As Date) As String
        Dim year, month, day, nLeapMonth As Integer
        Dim isLeapMonth As Boolean
        year = LunisolarCalendar.GetYear(datetime)
        month = LunisolarCalendar.GetMonth(datetime)
        day = LunisolarCalendar.GetDayOfMonth(datetime)
        nLeapMonth = LunisolarCalendar.GetLeapMonth(year)
        isLeapMonth = False

        ' With leap month 5, a GetMonth result of 5 is reported as leap month 4, and 7 becomes 6.
        ' Months before the leap month are unchanged.
        If 0 < nLeapMonth Then
            If nLeapMonth = month Then
                isLeapMonth = True
                month -= 1
            ElseIf month > nLeapMonth Then
                month -= 1
            End If
        End If
        返回农历 = GetLunisolarYear(year) + "" + (If(isLeapMonth, "(闰)", String.Empty)) + GetLunisolarMonth(month) + "" + GetLunisolarDay(day)
    End Function

#End Region

    '获取本机时间戳（毫秒）
    Private Function TimestampMilliseconds() As String
        ' Milliseconds elapsed on the local clock since 1970-01-01 08:00, which equals Unix time
        ' when the machine's zone is UTC+8.
        Return CLng((Now - Date.Parse("1970-1-1 8:00:00")).TotalMilliseconds).ToString

    End Function
    '简单字符串转换 asc码+a
    Private Function EncodeBytesWithOffset(ByVal s As String, ByVal a As Integer) As String
        Dim m As New List(Of String)
        Dim x() As Byte = System.Text.Encoding.UTF8.GetBytes(s)
        For i = 0 To x.Length - 1

            m.Add((x(i) + a).ToString)
        Next
        Return Join(m.ToArray, " ")

    End Function

    ''' <summary>
    ''' Reverses EncodeBytesWithOffset. Each token minus a must fall in 0–255 or CByte throws, and
    ''' an empty input string fails in CInt.
    ''' </summary>
    Private Function DecodeBytesWithOffset(ByVal s As String, ByVal a As Integer) As String
        Dim d As New List(Of Byte)
        Dim dd() As String = Split(s, " ")
        For i = 0 To dd.Length - 1
            d.Add(CByte(CInt(dd(i)) - a))
        Next
        Return Encoding.UTF8.GetString(d.ToArray)
    End Function


End Class
