' Looks up a server's current time by route number and stores it in ResultTimes at that route's
' index. 返回时间xc maps the route to an address in UrlList and downloads the page. Route 0 goes
' through FetchPageWithReferer with a cookie string; the other routes use the nested 返回网页源码
' fetcher. The time text is cut out between fixed markers and becomes a DateTime in one of two
' ways: a seconds count added to a base date, or six pieces joined with separators and parsed.
' UrlList and ResultTimes must both be sized to hold the route index before the call.
Imports System.Text
Imports System.Threading
Imports System.Globalization
Imports System.Runtime.InteropServices

Partial Public Class LotteryDataLoader
    Public 全部彩票名称() As String, 高频属性(), 数字型属性() As Boolean, 一天或年销售期数() As Integer, 首开时间(), 末开时间(), 非官方彩票() As String
    ''' <summary>
    ''' RouteNLotteries lists the lotteries that route N serves, and RouteNCodes holds each one's
    ''' code in that route's addresses, at the same index. ScheduleTableA05 to A07, A42, A43, A46
    ''' and A47 are filled by the constructor but read nowhere.
    ''' </summary>
    Private Route0Lotteries, Route0Codes, Route1Lotteries, Route1Codes, ScheduleTableA05, ScheduleTableA06, ScheduleTableA07, Route3Lotteries, Route3Codes, Route4Lotteries As String()
    Private Route4Codes, Route5Lotteries, Route5Codes, Route6Lotteries, Route6Codes, Route7Lotteries, Route7Codes, Route8Lotteries, Route8Codes, Route9Lotteries As String()
    Private Route9Codes, Route11Lotteries, Route11Codes, Route12Lotteries, Route12Codes, Route13Lotteries, Route13Codes, Route14Lotteries, Route14Codes, Route15Lotteries As String()
    Private Route15Codes, Route16Lotteries, Route16Codes, Route17Lotteries, Route17Codes, Route18Lotteries, Route18Codes, Route19Lotteries, Route19Codes, Route20Lotteries As String()
    Private Route20Codes, ScheduleTableA42, ScheduleTableA43, Route22Lotteries, Route22Codes, ScheduleTableA46, ScheduleTableA47 As String()
    Private RouteNumbers() As Integer
    Private RouteLotteries()() As String
    Public 版本号, 彩票名称 As String
    Public 更新时间点 As DateTime
    Public StatusLabel As ToolStripStatusLabel
    ''' <summary>
    ''' The parameter of 返回时间xc is also named 线路 and hides this field, so that method indexes by its
    ''' argument, not by this field.
    ''' </summary>
    Public 线路, 失败次数 As Integer
    Public 禁止换线路, stopxc As Boolean
    Private CookieHeader As String
    Public 编码 As Encoding
    ''' <summary>
    ''' Indexed by route number; 返回时间xc reads the address for route t from here.
    ''' </summary>
    Private UrlList() As String
    ''' <summary>
    ''' Indexed by route number and written only at the end of 返回时间xc; it holds the fallback time
    ''' when parsing fails.
    ''' </summary>
    Private ResultTimes() As Date
    Private VersionThread, TrackingThread As Thread
    ''' <summary>
    ''' How many loaders have started the background threads. Shared, so the count covers every
    ''' loader instance, not only this one.
    ''' </summary>
    Private Shared ThreadStartCount As Integer
    Private ProbeRoutes As List(Of Integer)
    Private ProbeNewestIssues As List(Of String)
    Private ProbeUpdateTimes As List(Of DateTime)
    Private ProbeMilliseconds As List(Of Integer)
    Private Shared IsProbing As Boolean
    Private _responseText As String
    Private DrawNumbers, DrawTimes As List(Of String)
    Private LastSaleCloseTime As DateTime
    ''' <summary>
    ''' The arguments that FetchPageWithReferer and PostPageWithProxy hand to their request threads.
    ''' </summary>
    Private get参数, post参数 As 请求参数
    Private Structure 请求参数
        Public RefPageUri, GetPageUri, PostPageUri As Uri
        Public Cookies, PostMsg, Proxy As String
    End Structure
    Private Shared LunisolarCalendar As New ChineseLunisolarCalendar()
    Private Shared StemNames As String() = {"", "", "", "", "", "", "", "", "", ""}
    Private Shared BranchNames As String() = {"", "", "", "", "", "", "", "", "", "", "", ""}
    Private Shared ZodiacNames As String() = {"", "", "", "", "", "", "", "", "", "", "", ""}
    Private Shared MonthNames As String() = {"", "", "", "", "", "", "", "", "", "", "", ""}
    Private Shared DayPrefixes As String() = {"", "", "", ""}
    Private Shared NumeralNames As String() = {"", "", "", "", "", "", "", "", "", ""}

    ''' <summary>
    ''' Ansi entry points, so the strings are marshalled as ANSI text.
    ''' </summary>
    Public Declare Ansi Sub InternetGetCookie Lib "wininet.dll" Alias "InternetGetCookieA" (ByRef lpszUrl As String, ByRef lpszCookieName As String, ByRef lpCookieData As String, ByRef lpdwSize As Integer)
    Public Declare Ansi Sub InternetSetCookie Lib "wininet.dll" Alias "InternetSetCookieA" (ByRef lpszUrl As String, ByRef lpszCookieName As String, ByRef lpszCookieData As String)

    ''' <summary>
    ''' The caller passes a StringBuilder and its capacity in size. With SetLastError, a False
    ''' result can be followed by Marshal.GetLastWin32Error.
    ''' </summary>
    <DllImport("wininet.dll", EntryPoint:="InternetGetCookieEx", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function InternetGetCookieEx(url As String, cookieName As String, cookieData As StringBuilder, ByRef size As Integer, flags As Integer, reserved As IntPtr) As Boolean
    End Function

    <DllImport("wininet.dll", EntryPoint:="InternetSetCookieEx", CharSet:=CharSet.Auto, SetLastError:=True)>
    Private Shared Function InternetSetCookieEx(url As String, cookieName As String, cookieData As String, flags As Integer, reserved As IntPtr) As Integer
    End Function

    ''' <summary>
    ''' The class's page fetcher. A failed download gives "", which the callers take as a cue to
    ''' retry; a call with no address throws to the caller.
    ''' </summary>
    Private Class 返回网页源码
        ''' <summary>
        ''' Each call makes its own WebClient, which Using disposes. The bytes are decoded with the
        ''' caller's encoding, not the client's. Only WebException is caught, so other failures
        ''' reach the caller.
        ''' </summary>
        Public Function DownloadPage(url As String, encoding As Encoding) As String
            Using 客户端 As New Net.WebClient
                Try
                    Return encoding.GetString(客户端.DownloadData(url))
                Catch ex As Net.WebException
                    Return ""
                End Try
            End Using
        End Function
    End Class

    ''' <summary>
    ''' The route comes in as Object, so the method fits a parameterized thread start.
    ''' </summary>
    Public Sub 返回时间xc(线路 As Object)
        ' This Object-to-Integer conversion sits outside the Try. A non-numeric argument throws to
        ' the caller, and ResultTimes is left unwritten.
        Dim t As Integer = 线路
        Dim 结果 As New 返回网页源码
        ' A DateTime starts at DateTime.MinValue. A route outside the Select cases is stored as
        ' that value.
        Dim 时间 As DateTime
        ' Every parse step is inside the Try. A missing marker makes Split return one element, so
        ' index (1) throws, and the catch stores the fallback time.
        Try
            Dim PageContent As String = ""
            Select Case t
                Case 0
                    ' The same address is used as both referer and target, and its cookie string
                    ' comes from GetCookieString.
                    PageContent = Me.FetchPageWithReferer(New Uri(UrlList(t)), GetCookieString(UrlList(t)), New Uri(UrlList(t)))
                    ' Keeps only the text after the first marker and before the second one. The
                    ' expected result is a count of seconds.
                    PageContent = Split(Split(PageContent, "", -1, CompareMethod.Binary)(1), "", -1, CompareMethod.Binary)(0)
                    时间 = DateTime.Parse("")
                    时间 = 时间.AddSeconds(PageContent)
                    时间 = 时间.AddHours(8)
                ' The time is read like route 0, but with a plain download and the cut done in two
                ' steps. The implicit string-to-Double conversion in AddSeconds throws on
                ' non-numeric text. Example: a count of 3600 gives the base date plus 1 hour, then
                ' plus 8 more, so base plus 9 hours.
                Case 3
                    PageContent = 结果.DownloadPage(UrlList(t), System.Text.Encoding.UTF8)
                    PageContent = Split(PageContent, "", -1, CompareMethod.Binary)(1)
                    PageContent = Split(PageContent, "", -1, CompareMethod.Binary)(0)
                    时间 = DateTime.Parse("")
                    时间 = 时间.AddSeconds(PageContent)
                    时间 = 时间.AddHours(8)
                ' The page is first narrowed to one block. Six fields are then extracted from it
                ' into the even slots of the array.
                Case 1
                    PageContent = 结果.DownloadPage(UrlList(t), System.Text.Encoding.UTF8)
                    PageContent = Split(PageContent, "", -1, CompareMethod.Binary)(1)
                    PageContent = Split(PageContent, "", -1, CompareMethod.Binary)(0)
                    ' New String(10) makes eleven slots, 0 to 10. Even slots take the extracted
                    ' fields and odd slots take fixed separators, and Concat joins them into one
                    ' date-time string for Parse.
                    Dim 时间数组() As String = New String(10) {}
                    时间数组(0) = Split(Split(PageContent, "", -1, CompareMethod.Binary)(1), "", -1, CompareMethod.Binary)(0)
                    时间数组(1) = ""
                    时间数组(2) = Split(Split(PageContent, "", -1, CompareMethod.Binary)(1), "", -1, CompareMethod.Binary)(0)
                    时间数组(3) = ""
                    时间数组(4) = Split(Split(PageContent, "", -1, CompareMethod.Binary)(1), "", -1, CompareMethod.Binary)(0)
                    时间数组(5) = ""
                    时间数组(6) = Split(Split(PageContent, "", -1, CompareMethod.Binary)(1), "", -1, CompareMethod.Binary)(0)
                    时间数组(7) = ""
                    时间数组(8) = Split(Split(PageContent, "", -1, CompareMethod.Binary)(1), "", -1, CompareMethod.Binary)(0)
                    时间数组(9) = ""
                    时间数组(10) = Split(Split(PageContent, "", -1, CompareMethod.Binary)(1), "", -1, CompareMethod.Binary)(0)
                    时间 = DateTime.Parse(String.Concat(时间数组))
                ' The narrowed text is split into the part before a marker and the part after it.
                ' The first three fields come from the first part, with slot 0 taking the last
                ' piece there. The last three fields come from the second part.
                Case 2
                    PageContent = 结果.DownloadPage(UrlList(t), System.Text.Encoding.UTF8)
                    PageContent = Split(Split(PageContent, "", -1, CompareMethod.Binary)(1), "", -1, CompareMethod.Binary)(0)
                    Dim 时间数组() As String = New String(10) {}
                    时间数组(0) = Split(Split(PageContent, "", -1, CompareMethod.Binary)(0), "", -1, CompareMethod.Binary).Last()
                    时间数组(1) = ""
                    时间数组(2) = Split(Split(PageContent, "", -1, CompareMethod.Binary)(0), "", -1, CompareMethod.Binary)(1)
                    时间数组(3) = ""
                    时间数组(4) = Split(Split(PageContent, "", -1, CompareMethod.Binary)(0), "", -1, CompareMethod.Binary)(1)
                    时间数组(5) = ""
                    时间数组(6) = Split(Split(PageContent, "", -1, CompareMethod.Binary)(1), "", -1, CompareMethod.Binary)(0)
                    时间数组(7) = ""
                    时间数组(8) = Split(Split(PageContent, "", -1, CompareMethod.Binary)(1), "", -1, CompareMethod.Binary)(0)
                    时间数组(9) = ""
                    时间数组(10) = Split(Split(PageContent, "", -1, CompareMethod.Binary)(1), "", -1, CompareMethod.Binary)(0)
                    时间 = DateTime.Parse(String.Concat(时间数组))
                ' Parsed the same way as route 1: cut down to a block, then six fields joined with
                ' separators.
                Case 4
                    PageContent = 结果.DownloadPage(UrlList(t), System.Text.Encoding.UTF8)
                    PageContent = Split(PageContent, "", -1, CompareMethod.Binary)(1)
                    PageContent = Split(PageContent, "", -1, CompareMethod.Binary)(0)
                    Dim 时间数组() As String = New String(10) {}
                    时间数组(0) = Split(Split(PageContent, "", -1, CompareMethod.Binary)(1), "", -1, CompareMethod.Binary)(0)
                    时间数组(1) = ""
                    时间数组(2) = Split(Split(PageContent, "", -1, CompareMethod.Binary)(1), "", -1, CompareMethod.Binary)(0)
                    时间数组(3) = ""
                    时间数组(4) = Split(Split(PageContent, "", -1, CompareMethod.Binary)(1), "", -1, CompareMethod.Binary)(0)
                    时间数组(5) = ""
                    时间数组(6) = Split(Split(PageContent, "", -1, CompareMethod.Binary)(1), "", -1, CompareMethod.Binary)(0)
                    时间数组(7) = ""
                    时间数组(8) = Split(Split(PageContent, "", -1, CompareMethod.Binary)(1), "", -1, CompareMethod.Binary)(0)
                    时间数组(9) = ""
                    时间数组(10) = Split(Split(PageContent, "", -1, CompareMethod.Binary)(1), "", -1, CompareMethod.Binary)(0)
                    时间 = DateTime.Parse(String.Concat(时间数组))
                ' The whole body must be a bare seconds count. CInt rounds a fraction and throws
                ' past Int32's range, and unlike routes 0 and 3 no eight-hour shift is added.
                Case 5
                    PageContent = 结果.DownloadPage(UrlList(t), System.Text.Encoding.UTF8)
                    时间 = DateTime.Parse("").AddSeconds(CInt(PageContent))
            End Select
        Catch ex As Exception
            时间 = DateTime.Parse("")
        End Try
        ' The Object argument is converted again to index the array. This line is outside the Try,
        ' so an index beyond ResultTimes throws to the caller.
        ResultTimes(线路) = 时间
    End Sub
End Class
