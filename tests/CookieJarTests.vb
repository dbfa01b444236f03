' Checks that cookies written by LotteryDataLoader.WriteCookiesToDisk come back from
' ReadCookiesFromDisk with the same names and values, and that reading a path with no file gives
' an empty container.
Imports System.IO
Imports System.Net
Imports Updater
Imports Xunit

Public Class CookieJarTests
    <Fact>
    Public Sub WrittenCookiesComeBackFromTheFile()
        Dim 地址 As New Uri("http://example.test/")
        ' GetTempFileName creates the file on disk, so the Finally block deletes it even when an
        ' assertion fails.
        Dim 文件 As String = Path.GetTempFileName()
        Dim jar As New CookieContainer
        jar.Add(地址, New Cookie("a", "1"))
        jar.Add(地址, New Cookie("b", "2"))
        Try
            LotteryDataLoader.WriteCookiesToDisk(文件, jar)
            Dim 读回 As CookieCollection = LotteryDataLoader.ReadCookiesFromDisk(文件).GetCookies(地址)
            Assert.Equal(2, 读回.Count)
            Assert.Equal("1", 读回("a").Value)
            Assert.Equal("2", 读回("b").Value)
        Finally
            File.Delete(文件)
        End Try
    End Sub

    <Fact>
    Public Sub MissingFileGivesAnEmptyJar()
        Dim 文件 As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString())
        Assert.Equal(0, LotteryDataLoader.ReadCookiesFromDisk(文件).Count)
    End Sub
End Class
