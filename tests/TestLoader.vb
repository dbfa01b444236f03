Imports System.Reflection
Imports System.Runtime.Serialization
Imports Updater

''' <summary>
''' New LotteryDataLoader() needs the hidden string store, so the tests make the loader without
''' its constructor and set, with made-up values, only the fields that the member under test reads:
''' here one high-frequency, numeric lottery with 120 draws a day.
''' </summary>
Friend Module TestLoader
    Friend Function NewLoader(彩票名称 As String) As LotteryDataLoader
        Dim loader = CType(FormatterServices.GetUninitializedObject(GetType(LotteryDataLoader)), LotteryDataLoader)
        loader.彩票名称 = 彩票名称
        loader.全部彩票名称 = {彩票名称}
        loader.高频属性 = {True}
        loader.数字型属性 = {True}
        loader.一天或年销售期数 = {120}
        Return loader
    End Function

    Friend Sub SetField(loader As LotteryDataLoader, name As String, value As Object)
        GetType(LotteryDataLoader).GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic).SetValue(loader, value)
    End Sub
End Module
