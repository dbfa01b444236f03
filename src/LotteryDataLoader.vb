Imports System.Text
Imports System.Threading
Imports System.Globalization
Imports System.Runtime.InteropServices

Partial Public Class LotteryDataLoader
    Public 全部彩票名称() As String, 高频属性(), 数字型属性() As Boolean, 一天或年销售期数() As Integer, 首开时间(), 末开时间(), 非官方彩票() As String
    Private ScheduleTableA01, ScheduleTableA02, ScheduleTableA03, ScheduleTableA04, ScheduleTableA05, ScheduleTableA06, ScheduleTableA07, ScheduleTableA08, ScheduleTableA09, ScheduleTableA10 As String()
    Private ScheduleTableA11, ScheduleTableA12, ScheduleTableA13, ScheduleTableA14, ScheduleTableA15, ScheduleTableA16, ScheduleTableA17, ScheduleTableA18, ScheduleTableA19, ScheduleTableA20 As String()
    Private ScheduleTableA21, ScheduleTableA22, ScheduleTableA23, ScheduleTableA24, ScheduleTableA25, ScheduleTableA26, ScheduleTableA27, ScheduleTableA28, ScheduleTableA29, ScheduleTableA30 As String()
    Private ScheduleTableA31, ScheduleTableA32, ScheduleTableA33, ScheduleTableA34, ScheduleTableA35, ScheduleTableA36, ScheduleTableA37, ScheduleTableA38, ScheduleTableA39, ScheduleTableA40 As String()
    Private ScheduleTableA41, ScheduleTableA42, ScheduleTableA43, ScheduleTableA44, ScheduleTableA45, ScheduleTableA46, ScheduleTableA47 As String()
    Private DayCounts() As Integer
    Private PeriodGroups()() As String
    Public 版本号, 彩票名称 As String
    Public 更新时间点 As DateTime
    Public StatusLabel As ToolStripStatusLabel
    Public 线路, 失败次数 As Integer
    Public 禁止换线路, stopxc As Boolean
    Private CurrentUrl As String
    Public 编码 As Encoding
    Private UrlList() As String
    ''' <summary>
    ''' One entry per route index, filled by 返回时间xc.
    ''' </summary>
    Private ResultTimes() As Date
    Private WorkerThreadA, WorkerThreadB As Thread
    ''' <summary>
    ''' Shared, so the count covers every loader instance, not only this one.
    ''' </summary>
    Private Shared ActiveRequestCount As Integer
    Private ErrorCodes As List(Of Integer)
    Private ErrorMessages As List(Of String)
    Private RetryTimes As List(Of DateTime)
    Private RouteIndexes As List(Of Integer)
    Private Shared IsInitialized As Boolean
    Private _responseText As String
    Private TimeStrings, LinkStrings As List(Of String)
    Private LastUpdateTime As DateTime
    ''' <summary>
    ''' The arguments that FetchPageWithReferer and PostPageWithProxy hand to their request threads.
    ''' </summary>
    Private get参数, post参数 As 请求参数
    Private Structure 请求参数
        Public RefPageUri, GetPageUri, PostPageUri As Uri
        Public Cookies, PostMsg, Proxy As String
    End Structure
    ''' <summary>
    ''' One calendar instance shared by every loader.
    ''' </summary>
    Private Shared LunisolarCalendar As New ChineseLunisolarCalendar()
    Private Shared StemNames As String() = {"", "", "", "", "", "", "", "", "", ""}
    Private Shared BranchNamesA As String() = {"", "", "", "", "", "", "", "", "", "", "", ""}
    Private Shared BranchNamesB As String() = {"", "", "", "", "", "", "", "", "", "", "", ""}
    Private Shared BranchNamesC As String() = {"", "", "", "", "", "", "", "", "", "", "", ""}
    Private Shared ShortNames As String() = {"", "", "", ""}
    Private Shared SpecialDates As String() = {"", "", "", "", "", "", "", "", "", ""}

    Public Declare Ansi Sub InternetGetCookie Lib "wininet.dll" Alias "InternetGetCookieA" (ByRef lpszUrl As String, ByRef lpszCookieName As String, ByRef lpCookieData As String, ByRef lpdwSize As Integer)
    Public Declare Ansi Sub InternetSetCookie Lib "wininet.dll" Alias "InternetSetCookieA" (ByRef lpszUrl As String, ByRef lpszCookieName As String, ByRef lpszCookieData As String)

    ''' <summary>
    ''' SetLastError lets Marshal.GetLastWin32Error report why a False return happened.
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
    ''' Takes the route as Object so the method matches the ParameterizedThreadStart signature;
    ''' each call writes only its own ResultTimes slot.
    ''' </summary>
    Public Sub 返回时间xc(线路 As Object)
        ' Implicit conversion runs before the Try, so a non-numeric route throws to the caller
        ' instead of storing the fallback time.
        Dim t As Integer = 线路
        Dim 结果 As New 返回网页源码
        Dim 时间 As DateTime
        Try
            Dim PageContent As String = ""
            ' Cases 0, 3 and 5 read a count of seconds and add it to a fixed base date. Cases
            ' 1, 2 and 4 piece together date text from page fragments.
            Select Case t
                Case 0
                    PageContent = Me.FetchPageWithReferer(New Uri(UrlList(t)), Me.GetCookieString(UrlList(t)), New Uri(UrlList(t)))
                    ' Split(...)(1) throws IndexOutOfRangeException when the opening marker is
                    ' missing, and the Catch turns that into the fallback time.
                    PageContent = Split(Split(PageContent, "", -1, CompareMethod.Binary)(1), "", -1, CompareMethod.Binary)(0)
                    时间 = DateTime.Parse("")
                    时间 = 时间.AddSeconds(PageContent)
                    时间 = 时间.AddHours(8)
                ' Same as case 0 but fetched without cookie or referer. AddHours(8) shifts the
                ' UTC-based count to UTC+8, so 3600 seconds ends up 9 hours after the base.
                Case 3
                    PageContent = 结果.DownloadPage(UrlList(t), System.Text.Encoding.UTF8)
                    PageContent = Split(PageContent, "", -1, CompareMethod.Binary)(1)
                    PageContent = Split(PageContent, "", -1, CompareMethod.Binary)(0)
                    时间 = DateTime.Parse("")
                    时间 = 时间.AddSeconds(PageContent)
                    时间 = 时间.AddHours(8)
                Case 1
                    PageContent = 结果.DownloadPage(UrlList(t), System.Text.Encoding.UTF8)
                    PageContent = Split(PageContent, "", -1, CompareMethod.Binary)(1)
                    PageContent = Split(PageContent, "", -1, CompareMethod.Binary)(0)
                    ' Eleven slots: even slots hold the fields cut from the page and odd slots
                    ' hold the separators, so String.Concat yields one string for
                    ' DateTime.Parse under the current culture.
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
                Case 2
                    PageContent = 结果.DownloadPage(UrlList(t), System.Text.Encoding.UTF8)
                    PageContent = Split(Split(PageContent, "", -1, CompareMethod.Binary)(1), "", -1, CompareMethod.Binary)(0)
                    ' Unlike cases 1 and 4, the first fields come from the part before the
                    ' second marker, and slot 0 uses Last() to take the final piece.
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
                ' Case 5 adds no hour offset, unlike cases 0 and 3.
                Case 5
                    PageContent = 结果.DownloadPage(UrlList(t), System.Text.Encoding.UTF8)
                    时间 = DateTime.Parse("").AddSeconds(CInt(PageContent))
            End Select
        Catch ex As Exception
            时间 = DateTime.Parse("")
        End Try
        ' The index is the original Object argument, so ResultTimes must have a slot for
        ' routes 0 to 5. An index out of range throws here, outside the Try.
        ResultTimes(线路) = 时间
    End Sub
End Class
