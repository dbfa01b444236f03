' Checks the lunar-date text from LotteryDataLoader.返回农历 and the range checks of its lunisolar
' year, month and day helpers.
Imports Updater
Imports Xunit

Public Class LunarDateTests
    <Fact>
    Public Sub MarksOnlyDaysInsideALeapMonth()
        ' 2023-04-01 lies in the leap second month of lunar 2023; 2023-05-01 does not.
        Assert.Contains("(闰)", LotteryDataLoader.返回农历(New Date(2023, 4, 1)))
        Assert.DoesNotContain("(闰)", LotteryDataLoader.返回农历(New Date(2023, 5, 1)))
    End Sub

    ''' <summary>
    ''' Besides the missing leap mark, this shows the call returns text rather than throwing for a
    ''' thirteenth month.
    ''' </summary>
    <Fact>
    Public Sub GivesTextForTheThirteenthMonthOfALeapYear()
        ' 2024-01-20 lies in the last (thirteenth) month of lunar 2023.
        Assert.DoesNotContain("(闰)", LotteryDataLoader.返回农历(New Date(2024, 1, 20)))
    End Sub

    <Fact>
    Public Sub RejectsYearMonthAndDayOutOfRange()
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() LotteryDataLoader.GetLunisolarYear(3))
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() LotteryDataLoader.GetLunisolarMonth(0))
        ' Month 13 is refused here even though 返回农历 still handles a thirteenth month, as the test
        ' above shows.
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() LotteryDataLoader.GetLunisolarMonth(13))
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() LotteryDataLoader.GetLunisolarDay(0))
        Assert.Throws(Of ArgumentOutOfRangeException)(Function() LotteryDataLoader.GetLunisolarDay(32))
    End Sub
End Class
