' Builds the lottery lookup tables for a loader, resets its working lists, and starts background
' threads on the first construction only. Every table entry is text fetched from
' StringTable.GetString by numeric id, so the same id always yields the same entry wherever it is
' reused. The per-lottery arrays line up by index, and each RouteN Lotteries array lines up by
' position with its Codes array. RouteNumbers and RouteLotteries turn a route number into its name
' table. ThreadStartCount decides whether any thread starts at all, and the application title
' decides whether the version thread joins the tracking thread.
Imports System.Threading
Imports System.Windows.Forms
Imports StringResources

Partial Public Class LotteryDataLoader

    ''' <summary>
    ''' 全部彩票名称, 高频属性, 数字型属性, 一天或年销售期数, 首开时间 and 末开时间 each get 40 entries that line up by index. For
    ''' example, index 6 has 高频属性 True, 数字型属性 True and 1152 in 一天或年销售期数, while index 0 has False,
    ''' True and 358. 首开时间 is empty at exactly the indexes where 高频属性 is False: 0, 1, 12 to 16 and
    ''' 37. Name id 1644 sits at both index 25 and index 34, so a name search returns the first of
    ''' the two.
    ''' </summary>
    Public Sub New()

        全部彩票名称 = New String() {StringTable.GetString(1296), StringTable.GetString(1308), StringTable.GetString(1322), StringTable.GetString(1336), StringTable.GetString(1350), StringTable.GetString(1364), StringTable.GetString(1378), StringTable.GetString(1392), StringTable.GetString(1406), StringTable.GetString(1422),
            StringTable.GetString(1438), StringTable.GetString(1454), StringTable.GetString(1470), StringTable.GetString(1484), StringTable.GetString(1494), StringTable.GetString(1504), StringTable.GetString(1514), StringTable.GetString(1524), StringTable.GetString(1542), StringTable.GetString(1560),
            StringTable.GetString(1572), StringTable.GetString(1584), StringTable.GetString(1600), StringTable.GetString(1616), StringTable.GetString(1628), StringTable.GetString(1644), StringTable.GetString(1656), StringTable.GetString(1672), StringTable.GetString(1686), StringTable.GetString(1702),
            StringTable.GetString(1718), StringTable.GetString(1734), StringTable.GetString(1750), StringTable.GetString(1766), StringTable.GetString(1644), StringTable.GetString(1778), StringTable.GetString(1794), StringTable.GetString(1806), StringTable.GetString(1816), StringTable.GetString(1832)}
        高频属性 = New Boolean() {False, False, True, True, True, True, True, True, True, True, True, True, False, False, False, False, False, True, True, True, True, True, True, True, True, True, True, True, True, True, True, True, True, True, True, True, True, False, True, True}
        数字型属性 = New Boolean() {True, True, True, True, True, True, True, True, False, False, False, False, True, True, False, False, False, False, False, True, True, False, True, False, False, False, False, False, False, False, False, False, False, True, False, False, False, False, False, True}
        一天或年销售期数 = New Integer() {358, 358, 120, 84, 84, 96, 1152, 23, 87, 84, 84, 79, 358, 153, 153, 154, 153, 79, 84, 82, 80, 84, 84, 179, 1152, 180, 84, 179, 90, 83, 50, 84, 288, 179, 180, 985, 1152, 152, 97, 78}
        首开时间 = New String() {"", "", StringTable.GetString(1844), StringTable.GetString(1864), StringTable.GetString(1884), StringTable.GetString(1904), StringTable.GetString(1924), StringTable.GetString(1944), StringTable.GetString(1964), StringTable.GetString(1984),
            StringTable.GetString(1984), StringTable.GetString(1884), "", "", "", "", "", StringTable.GetString(2004), StringTable.GetString(2024), StringTable.GetString(2044),
            StringTable.GetString(2064), StringTable.GetString(2084), StringTable.GetString(2104), StringTable.GetString(2124), StringTable.GetString(2144), StringTable.GetString(2164), StringTable.GetString(2184), StringTable.GetString(2204), StringTable.GetString(2224), StringTable.GetString(2244),
            StringTable.GetString(2264), StringTable.GetString(2284), StringTable.GetString(2304), StringTable.GetString(2204), StringTable.GetString(2324), StringTable.GetString(2344), StringTable.GetString(2364), "", StringTable.GetString(2384), StringTable.GetString(2404)}
        末开时间 = New String() {StringTable.GetString(2424), StringTable.GetString(2424), StringTable.GetString(2438), StringTable.GetString(2458), StringTable.GetString(2478), StringTable.GetString(2498), StringTable.GetString(2518), StringTable.GetString(2538), StringTable.GetString(2558), StringTable.GetString(2578),
            StringTable.GetString(2578), StringTable.GetString(2578), StringTable.GetString(2598), StringTable.GetString(2598), StringTable.GetString(2598), StringTable.GetString(2618), StringTable.GetString(2618), StringTable.GetString(2638), StringTable.GetString(2658), StringTable.GetString(2678),
            StringTable.GetString(2698), StringTable.GetString(2718), StringTable.GetString(2738), StringTable.GetString(2758), StringTable.GetString(2778), StringTable.GetString(2798), StringTable.GetString(2818), StringTable.GetString(2838), StringTable.GetString(2858), StringTable.GetString(2878),
            StringTable.GetString(2898), StringTable.GetString(2918), StringTable.GetString(2938), StringTable.GetString(2838), StringTable.GetString(2798), StringTable.GetString(2958), StringTable.GetString(2518), StringTable.GetString(2978), StringTable.GetString(2998), StringTable.GetString(3018)}
        非官方彩票 = New String() {StringTable.GetString(1644), StringTable.GetString(1628), StringTable.GetString(1378), StringTable.GetString(1750), StringTable.GetString(1778), StringTable.GetString(1794)}
        ' The Lotteries tables and ScheduleTableA05 reuse string ids from the name list. Routes 0
        ' and 1 hold ten entries each, ScheduleTableA05 to A07 eight, and route 3 eleven.
        Route0Lotteries = New String() {StringTable.GetString(1296), StringTable.GetString(1308), StringTable.GetString(1322), StringTable.GetString(1336), StringTable.GetString(1350), StringTable.GetString(1364), StringTable.GetString(1406), StringTable.GetString(1422), StringTable.GetString(1438), StringTable.GetString(1454)}
        ' Route0Codes(i) goes with Route0Lotteries(i). For example, Route0Lotteries(5) (id 1364)
        ' pairs with Route0Codes(5) (id 3096).
        Route0Codes = New String() {StringTable.GetString(3038), StringTable.GetString(3046), StringTable.GetString(3054), StringTable.GetString(3068), StringTable.GetString(3082), StringTable.GetString(3096), StringTable.GetString(3110), StringTable.GetString(3122), StringTable.GetString(3134), StringTable.GetString(3144)}
        ' Route1Lotteries includes ids 1392 and 1616 where route 0 has 1336 and 1454. Its codes
        ' come from a separate id range, 3156 to 3292.
        Route1Lotteries = New String() {StringTable.GetString(1296), StringTable.GetString(1308), StringTable.GetString(1322), StringTable.GetString(1350), StringTable.GetString(1364), StringTable.GetString(1392), StringTable.GetString(1406), StringTable.GetString(1422), StringTable.GetString(1438), StringTable.GetString(1616)}
        Route1Codes = New String() {StringTable.GetString(3156), StringTable.GetString(3164), StringTable.GetString(3174), StringTable.GetString(3190), StringTable.GetString(3206), StringTable.GetString(3222), StringTable.GetString(3232), StringTable.GetString(3256), StringTable.GetString(3274), StringTable.GetString(3292)}
        ' ScheduleTableA05 starts with ids 1322 and 1336, and ScheduleTableA06 starts with 3054
        ' and 3068. Route8Lotteries and Route8Codes hold these same two pairs.
        ScheduleTableA05 = New String() {StringTable.GetString(1322), StringTable.GetString(1336), StringTable.GetString(1406), StringTable.GetString(1422), StringTable.GetString(1438), StringTable.GetString(1454), StringTable.GetString(1560), StringTable.GetString(1572)}
        ScheduleTableA06 = New String() {StringTable.GetString(3054), StringTable.GetString(3068), StringTable.GetString(3308), StringTable.GetString(3324), StringTable.GetString(3340), StringTable.GetString(3356), StringTable.GetString(3372), StringTable.GetString(3384)}
        ' Ids 3396, 3402, 3424 and 3440 from ScheduleTableA07 reappear in Route3Codes and
        ' Route19Codes.
        ScheduleTableA07 = New String() {StringTable.GetString(3396), StringTable.GetString(3402), StringTable.GetString(3408), StringTable.GetString(3416), StringTable.GetString(3424), StringTable.GetString(3432), StringTable.GetString(3440), StringTable.GetString(3446)}
        ' Routes 0, 1 and 3 are not placed in RouteLotteries, so a lookup through RouteNumbers
        ' never reaches them.
        Route3Lotteries = New String() {StringTable.GetString(1296), StringTable.GetString(1308), StringTable.GetString(1322), StringTable.GetString(1336), StringTable.GetString(1406), StringTable.GetString(1422), StringTable.GetString(1438), StringTable.GetString(1454), StringTable.GetString(1560), StringTable.GetString(1572), StringTable.GetString(1584)}
        Route3Codes = New String() {StringTable.GetString(3454), StringTable.GetString(3440), StringTable.GetString(3462), StringTable.GetString(3472), StringTable.GetString(3482), StringTable.GetString(3424), StringTable.GetString(3490), StringTable.GetString(3498), StringTable.GetString(3508), StringTable.GetString(3518), StringTable.GetString(3528)}

        ' From route 4 to route 13, each Lotteries table lists lottery names, and its Codes table
        ' has the same number of entries: 1, 1, 1, 18, 2, 8, 11, 2 and 1.
        Route4Lotteries = New String() {StringTable.GetString(1364)}
        Route4Codes = New String() {StringTable.GetString(3538)}
        Route5Lotteries = New String() {StringTable.GetString(1524)}
        Route5Codes = New String() {StringTable.GetString(3554)}
        Route6Lotteries = New String() {StringTable.GetString(1542)}
        Route6Codes = New String() {StringTable.GetString(3570)}
        Route7Lotteries = New String() {StringTable.GetString(1322), StringTable.GetString(1350), StringTable.GetString(1364), StringTable.GetString(1378), StringTable.GetString(1406), StringTable.GetString(1422), StringTable.GetString(1438), StringTable.GetString(1686), StringTable.GetString(1702),
            StringTable.GetString(1616), StringTable.GetString(1628), StringTable.GetString(1656), StringTable.GetString(1718), StringTable.GetString(1734), StringTable.GetString(1750), StringTable.GetString(1766), StringTable.GetString(1560), StringTable.GetString(1816)}
        ' The empty string at index 15 keeps Route7Codes at 18 entries, the same count as
        ' Route7Lotteries.
        Route7Codes = New String() {StringTable.GetString(3588), StringTable.GetString(3602), StringTable.GetString(3616), StringTable.GetString(3630), StringTable.GetString(3644), StringTable.GetString(3658), StringTable.GetString(3672), StringTable.GetString(3686), StringTable.GetString(3700),
            StringTable.GetString(3714), StringTable.GetString(3728), StringTable.GetString(3742), StringTable.GetString(3756), StringTable.GetString(3770), StringTable.GetString(3784), "", StringTable.GetString(3798), StringTable.GetString(3812)}
        Route8Lotteries = New String() {StringTable.GetString(1322), StringTable.GetString(1336)}
        Route8Codes = New String() {StringTable.GetString(3054), StringTable.GetString(3068)}
        Route9Lotteries = New String() {StringTable.GetString(1322), StringTable.GetString(1336), StringTable.GetString(1364), StringTable.GetString(1350), StringTable.GetString(1438), StringTable.GetString(1406), StringTable.GetString(1422), StringTable.GetString(1616)}
        ' Route9 keeps the route 0 name-to-code pairs in a different order. Id 1364 pairs with
        ' 3096 at index 2 here and at index 5 in route 0, and 1350 pairs with 3082 at index 3 here
        ' and at index 4 there.
        Route9Codes = New String() {StringTable.GetString(3054), StringTable.GetString(3068), StringTable.GetString(3096), StringTable.GetString(3082), StringTable.GetString(3826), StringTable.GetString(3840), StringTable.GetString(3854), StringTable.GetString(3868)}
        Route11Lotteries = New String() {StringTable.GetString(1322), StringTable.GetString(1336), StringTable.GetString(1364), StringTable.GetString(1350), StringTable.GetString(1406), StringTable.GetString(1438), StringTable.GetString(1422), StringTable.GetString(1616), StringTable.GetString(1644), StringTable.GetString(1656), StringTable.GetString(1816)}
        ' Only index 0 (3880) breaks from Route9's pairing for id 1322. Id 1616 again pairs with
        ' 3868, as it does in routes 9 and 18.
        Route11Codes = New String() {StringTable.GetString(3880), StringTable.GetString(3068), StringTable.GetString(3096), StringTable.GetString(3082), StringTable.GetString(3902), StringTable.GetString(3340), StringTable.GetString(3324), StringTable.GetString(3868), StringTable.GetString(3916), StringTable.GetString(3928), StringTable.GetString(3944)}
        Route12Lotteries = New String() {StringTable.GetString(1616), StringTable.GetString(1672)}
        Route12Codes = New String() {StringTable.GetString(3956), StringTable.GetString(3968)}
        Route13Lotteries = New String() {StringTable.GetString(1322)}
        Route13Codes = New String() {StringTable.GetString(3054)}

        ' These assignments share the arrays rather than copying them. Routes 14 to 17 use the
        ' same Lotteries and Codes objects as route 7, so writing an element through any of them
        ' changes all of them.
        Route14Lotteries = Route7Lotteries
        ' Because of this sharing, RouteLotteries slots 3 and 9 to 12 all refer to one array.
        Route14Codes = Route7Codes
        Route15Lotteries = Route7Lotteries
        Route15Codes = Route7Codes
        Route16Lotteries = Route7Lotteries
        Route16Codes = Route7Codes
        Route17Lotteries = Route7Lotteries
        Route17Codes = Route7Codes
        Route18Lotteries = New String() {StringTable.GetString(1322), StringTable.GetString(1350), StringTable.GetString(1364), StringTable.GetString(1378), StringTable.GetString(1560), StringTable.GetString(1616), StringTable.GetString(1628), StringTable.GetString(1656), StringTable.GetString(1644), StringTable.GetString(1794)}
        ' Route18 pairs id 1644 with code 3916, the same pair Route11 uses.
        Route18Codes = New String() {StringTable.GetString(3980), StringTable.GetString(3996), StringTable.GetString(4012), StringTable.GetString(4028), StringTable.GetString(4044), StringTable.GetString(3868), StringTable.GetString(4058), StringTable.GetString(4076), StringTable.GetString(3916), StringTable.GetString(4094)}
        Route19Lotteries = New String() {StringTable.GetString(1322), StringTable.GetString(1350), StringTable.GetString(1364), StringTable.GetString(1778), StringTable.GetString(1616), StringTable.GetString(1656), StringTable.GetString(1422), StringTable.GetString(1766)}
        ' Route19Codes reuses 3402 and 3396 from ScheduleTableA07 but pairs them with lottery ids
        ' 1350 and 1364.
        Route19Codes = New String() {StringTable.GetString(4106), StringTable.GetString(3402), StringTable.GetString(3396), StringTable.GetString(4112), StringTable.GetString(4120), StringTable.GetString(4128), StringTable.GetString(4136), StringTable.GetString(4144)}
        Route20Lotteries = New String() {StringTable.GetString(1628), StringTable.GetString(1794)}
        ' Both Route20 names, ids 1628 and 1794, also appear in 非官方彩票.
        Route20Codes = New String() {StringTable.GetString(4152), StringTable.GetString(4170)}
        ' Id 1806 is 全部彩票名称(37), the only index past 16 whose 高频属性 is False and whose 首开时间 is
        ' empty.
        ScheduleTableA42 = New String() {StringTable.GetString(1806)}
        ' ScheduleTableA43 holds the same ids as Route20Codes but is a separate array, so changing
        ' one leaves the other as it is.
        ScheduleTableA43 = New String() {StringTable.GetString(4152), StringTable.GetString(4170)}
        Route22Lotteries = New String() {StringTable.GetString(1322), StringTable.GetString(1350), StringTable.GetString(1778), StringTable.GetString(1616), StringTable.GetString(1656), StringTable.GetString(1422)}
        ' Route22Codes(3) is 3292, paired with 1616 as in Route1Codes(9).
        Route22Codes = New String() {StringTable.GetString(3054), StringTable.GetString(3082), StringTable.GetString(4188), StringTable.GetString(3292), StringTable.GetString(3928), StringTable.GetString(3324)}
        ' The first four ids come from the name list, and the last four (4204 to 4252) come from a
        ' range no other table here uses.
        ScheduleTableA46 = New String() {StringTable.GetString(1406), StringTable.GetString(1422), StringTable.GetString(1438), StringTable.GetString(1686), StringTable.GetString(4204), StringTable.GetString(4220), StringTable.GetString(4236), StringTable.GetString(4252)}

        ' ScheduleTableA47 holds one element, an empty string, so its Length is 1, not 0.
        ScheduleTableA47 = New String() {""}
        ' RouteNumbers and RouteLotteries both have 17 entries and pair by position.
        ' RouteNumbers(0) = 4 goes with Route4Lotteries, RouteNumbers(3) = 7 with Route7Lotteries,
        ' and RouteNumbers(16) = 22 with Route22Lotteries. Inserting into one list without the
        ' other shifts every later pair. RouteLotteries holds the tables themselves, so its route
        ' 14 to 17 slots are the Route7Lotteries array.
        RouteNumbers = New Integer() {4, 5, 6, 7, 8, 9, 11, 12, 13, 14, 15, 16, 17, 18, 19, 20, 22}
        ' The lookup runs through position. Route 12 sits at index 7 of RouteNumbers, so
        ' RouteLotteries(7) is Route12Lotteries. RouteNumbers skips 10 and 21, and only name
        ' tables are collected here. The Codes arrays are reachable only through their own fields.
        RouteLotteries = New String()() {Route4Lotteries, Route5Lotteries, Route6Lotteries, Route7Lotteries, Route8Lotteries, Route9Lotteries, Route11Lotteries, Route12Lotteries, Route13Lotteries, Route14Lotteries, Route15Lotteries, Route16Lotteries, Route17Lotteries, Route18Lotteries, Route19Lotteries, Route20Lotteries, Route22Lotteries}
        ' A new status label is created on each construction and is not attached to any strip
        ' here.
        StatusLabel = New ToolStripStatusLabel

        CookieHeader = ""
        编码 = System.Text.Encoding.GetEncoding(StringTable.GetString(4268))
        ' Both Thread objects are recreated on every construction, but only a construction that
        ' passes the ThreadStartCount check starts them. A Thread object can be started only once.
        VersionThread = New Thread(AddressOf CheckVersion)
        TrackingThread = New Thread(AddressOf SendTrackingData)
        ProbeRoutes = New List(Of Integer)
        ' The four probe lists start empty on each construction, replacing any lists an earlier
        ' call left in these fields.
        ProbeNewestIssues = New List(Of String)
        ProbeUpdateTimes = New List(Of Date)
        ProbeMilliseconds = New List(Of Integer)
        _responseText = ""

        ' DrawNumbers and DrawTimes start empty, so any draws gathered earlier are dropped.
        DrawNumbers = New List(Of String)
        DrawTimes = New List(Of String)

        ' 禁止换线路 is reset only when IsProbing is True; otherwise it keeps its earlier value.
        If IsProbing = True Then
            禁止换线路 = False
        End If
        ' When an earlier loader has already started the threads, construction stops here. All
        ' tables and lists above have been rebuilt, but neither thread starts. This method only
        ' ever raises the count, never lowers it.
        If ThreadStartCount > 0 Then
            Exit Sub
        End If
        ' The count goes from 0 to 1 before any thread starts, so the check above turns back every
        ' later construction.
        ThreadStartCount += 1
        ' This Windows Forms setting is static, so it applies to every control in the process. It
        ' is turned off before either thread starts.
        Control.CheckForIllegalCrossThreadCalls = False
        ' The apartment state must be set before Start. Setting it after the thread has started
        ' throws.
        TrackingThread.SetApartmentState(ApartmentState.STA)
        ' As a background thread, it does not keep the process alive after the last foreground
        ' thread ends.
        TrackingThread.IsBackground = True
        ' The tracking thread starts before the title check, so it runs whether or not the version
        ' thread starts.
        TrackingThread.Start()

        Dim t() As String = {StringTable.GetString(4284), StringTable.GetString(4296)}
        For q = 0 To t.Length - 1
            ' The match uses String.Contains, which is case-sensitive. If the title contains
            ' either entry of t, construction ends here. VersionThread then stays unstarted and
            ' 版本号 keeps its earlier value.
            If My.Application.Info.Title.Contains(t(q)) Then
                Exit Sub
            End If
        Next

        版本号 = ""
        ' 版本号 is cleared just before this, so the version thread begins from an empty value.
        VersionThread.IsBackground = True
        VersionThread.Start()

    End Sub
End Class
