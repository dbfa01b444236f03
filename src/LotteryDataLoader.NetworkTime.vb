' Queries several time hosts on parallel threads and returns the first time any of them reports
' within ten seconds, optionally setting the system clock to it. Each thread is started with its
' index into UrlList and ResultTimes, the loop below watches ResultTimes for a value other than
' the year-one sentinel, and every thread is then aborted.
Imports Microsoft.VisualBasic.Devices
Imports System.Diagnostics
Imports System.Net.Sockets
Imports System.Threading

Partial Public Class LotteryDataLoader
    Public Function 返回时间(ByVal 校准 As Boolean) As Date
        UrlList = {"ipc.istc.ac.cn",
         "www.beijing-time.org",
         "www.worldtimeserver.com",
            "www.time.ac.cn",
        "time.nist.gov",
             "tycho.usno.navy.mil"
                }
        Dim 线列所储 As New List(Of Thread),
            最佳时间 As Date,
            秒表 As New Stopwatch
        最佳时间 = CDate("0001年1月1日 0:00:00")
        ReDim ResultTimes(UrlList.Length - 1)
        For i = 0 To ResultTimes.Length - 1
            ResultTimes(i) = CDate("0001年1月1日 0:00:00")
        Next
        For i = 0 To UrlList.Length - 1
            线列所储.Add(New Thread(AddressOf 返回时间xc))
        Next
        For i = 0 To 线列所储.Count - 1
            线列所储(i).Start(i)
        Next
        秒表.Restart()
        ' Each pass checks entries in index order, so the lowest set index wins; DoEvents keeps
        ' the UI responsive while waiting.
        Do Until 秒表.ElapsedMilliseconds >= 10000
            For i = 0 To 线列所储.Count - 1
                If ResultTimes(i) = CDate("0001年1月1日 0:00:00") Then
                    Application.DoEvents()
                Else
                    最佳时间 = ResultTimes(i)
                    Exit Do
                End If
            Next
        Loop
        秒表.Stop()
        For i = 0 To 线列所储.Count - 1
            线列所储(i).Abort()
        Next
        ' On timeout the sentinel is returned unchanged, and a time of exactly midnight is never
        ' applied to the clock.
        If 校准 = True AndAlso 最佳时间 <> CDate("0001年1月1日 0:00:00") Then
            If 最佳时间.Hour <> 0 OrElse 最佳时间.Minute <> 0 OrElse 最佳时间.Second <> 0 Then
                DateAndTime.Today = 最佳时间.Date
                DateAndTime.TimeOfDay = 最佳时间
            End If
        End If
        Return 最佳时间
    End Function
End Class
