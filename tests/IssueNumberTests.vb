' Checks the loader's draw-number arithmetic with 120 draws a day: stepping across midnight,
' numbering a time by its own day, and theoretical draw times.
Imports Xunit

Public Class IssueNumberTests
    <Fact>
    Public Sub StepsAcrossTheDayAfterItsLastDraw()
        Dim loader = NewLoader("彩")
        ' Draw 120 is the day's last, so the next one is draw 001 of the following date.
        Assert.Equal("20240101-001", loader.求下期期号("20231231-120"))
        Assert.Equal("20231231-120", loader.求上期期号("20240101-001"))
    End Sub

    <Fact>
    Public Sub CountsFiveMinuteDrawsFromTheDrawsOwnDay()
        Assert.Equal("2023-12-31-002", NewLoader("彩").PK10期号转标准("x", New Date(2023, 12, 31, 0, 12, 0)))
    End Sub

    <Fact>
    Public Sub GivesTheDrawTimesOfTheThreeDailyBlocks()
        Dim loader = NewLoader("重庆时时彩")
        SetField(loader, "DrawNumbers", New List(Of String))
        SetField(loader, "DrawTimes", New List(Of String))
        Assert.Equal(New Date(2023, 12, 31, 10, 0, 0), loader.返回理论开奖时间("20231231-024"))
        Assert.Equal(New Date(2023, 12, 31, 22, 5, 0), loader.返回理论开奖时间("20231231-097"))
        ' The day's last draw falls at midnight of the next date.
        Assert.Equal(New Date(2024, 1, 1, 0, 0, 0), loader.返回理论开奖时间("20231231-120"))
    End Sub
End Class
