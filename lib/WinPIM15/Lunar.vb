Namespace WinPIM15
    ''' <summary>
    ''' The Chinese lunar calendar date of a day (China time, UTC+8). Set DateNow and
    ''' ChineseDateType, then read ChineseDate, ChineseGanZhi, ChineseAnimal and ChineseSolarTerm.
    ''' The dates are worked out from the sun and moon: new moons after Meeus (Astronomical
    ''' Algorithms, ch. 49), the sun's apparent longitude after ch. 25; a month starts on the day of
    ''' its new moon, the month holding the winter solstice is the eleventh, and in a year of 13
    ''' months the first month without a principal solar term is the leap month.
    ''' </summary>
    Public Class Lunar
        Public Enum TypesOfChineseDate
            ' Month and day, such as 三月初五 (闰二月初五 in a leap month).
            LongDate = 0
            ChineseDateName = 0
            Normal = 0
            FullChineseDate = 0
            ' The day alone, such as 初五; on the first day of a month its month, such as 三月.
            ShortDate = 1
            ChineseDateSymbol = 1
        End Enum

        Private Const Stems As String = "甲乙丙丁戊己庚辛壬癸"
        Private Const Branches As String = "子丑寅卯辰巳午未申酉戌亥"
        Private Const Animals As String = "鼠牛虎兔龙蛇马羊猴鸡狗猪"
        Private Shared ReadOnly MonthNames() As String = {"正", "二", "三", "四", "五", "六", "七", "八", "九", "十", "十一", "十二"}
        Private Shared ReadOnly DayTens() As String = {"初", "十", "廿", "三"}
        Private Const Digits As String = "一二三四五六七八九十"
        ' The 24 solar terms from the spring equinox (sun at 0 degrees), 15 degrees apart.
        Private Shared ReadOnly Terms() As String = {"春分", "清明", "谷雨", "立夏", "小满", "芒种", "夏至", "小暑", "大暑", "立秋", "处暑", "白露",
            "秋分", "寒露", "霜降", "立冬", "小雪", "大雪", "冬至", "小寒", "大寒", "立春", "雨水", "惊蛰"}
        ' Simplified and traditional forms of the characters above that differ.
        Private Const Simplified As String = "闰龙马鸡猪谷满种处惊蛰"
        Private Const Traditional As String = "閏龍馬雞豬穀滿種處驚蟄"

        Private dayNumber As Integer
        Private dateType As TypesOfChineseDate
        Private lunarYear, lunarMonth, lunarDay As Integer
        Private isLeapMonth As Boolean

        ' The last year worked out: the first days (day numbers) of its months from the eleventh
        ' month after one winter solstice to that after the next, their numbers and leap flags.
        Private cycleStart As Integer = Integer.MaxValue, cycleEnd As Integer
        Private cycleYear As Integer
        Private monthStarts As New List(Of Integer)
        Private monthNumbers As New List(Of Integer)
        Private leapFlags As New List(Of Boolean)

        Public Property DateNow() As Date
            Get
                Return New Date(2000, 1, 1).AddDays(dayNumber - 2451545)
            End Get
            Set(ByVal value As Date)
                dayNumber = CInt((value.Date - New Date(2000, 1, 1)).TotalDays) + 2451545
                Convert()
            End Set
        End Property

        Public Property ChineseDateType() As TypesOfChineseDate
            Get
                Return dateType
            End Get
            Set(ByVal value As TypesOfChineseDate)
                dateType = value
            End Set
        End Property

        Public ReadOnly Property ChineseDate() As String
            Get
                Dim monthText As String = If(isLeapMonth, "闰", "") & MonthNames(lunarMonth - 1) & "月"
                Dim dayText As String = If(lunarDay = 10, "初十", If(lunarDay = 20, "二十", If(lunarDay = 30, "三十",
                    DayTens((lunarDay - 1) \ 10) & Mid(Digits, (lunarDay - 1) Mod 10 + 1, 1))))
                If dateType = TypesOfChineseDate.ShortDate Then
                    Return Localize(If(lunarDay = 1, monthText, dayText))
                End If
                Return Localize(monthText & dayText)
            End Get
        End Property

        ''' <summary>The stem and branch of the lunar year, such as 丙午年.</summary>
        Public ReadOnly Property ChineseGanZhi() As String
            Get
                Dim n As Integer = ((lunarYear - 4) Mod 60 + 60) Mod 60
                Return Mid(Stems, n Mod 10 + 1, 1) & Mid(Branches, n Mod 12 + 1, 1) & "年"
            End Get
        End Property

        ''' <summary>The animal of the lunar year, such as 马.</summary>
        Public ReadOnly Property ChineseAnimal() As String
            Get
                Return Localize(Mid(Animals, (((lunarYear - 4) Mod 12 + 12) Mod 12) + 1, 1))
            End Get
        End Property

        ''' <summary>The solar term that falls on the day, or "".</summary>
        Public ReadOnly Property ChineseSolarTerm() As String
            Get
                Dim startOfDay As Double = dayNumber - 0.5 - 8 / 24.0
                Dim a As Integer = CInt(Math.Floor(SunLongitude(startOfDay) / 15))
                Dim b As Integer = CInt(Math.Floor(SunLongitude(startOfDay + 1) / 15))
                If a = b Then Return ""
                Return Localize(Terms(b Mod 24))
            End Get
        End Property

        Private Shared Function Localize(ByVal text As String) As String
            If Language.LanguageCode <> "cht" Then Return text
            For i As Integer = 1 To Len(Simplified)
                text = Replace(text, Mid(Simplified, i, 1), Mid(Traditional, i, 1))
            Next
            Return text
        End Function

        Private Sub Convert()
            If dayNumber < cycleStart OrElse dayNumber >= cycleEnd Then
                ' The eleventh month of a year starts in November or December.
                BuildCycle(DateNow.Year)
                If dayNumber < cycleStart Then BuildCycle(DateNow.Year - 1)
            End If
            Dim i As Integer = monthStarts.Count - 2
            Do While monthStarts(i) > dayNumber
                i -= 1
            Loop
            lunarMonth = monthNumbers(i)
            isLeapMonth = leapFlags(i)
            lunarDay = dayNumber - monthStarts(i) + 1
            lunarYear = cycleYear + If(i >= monthNumbers.IndexOf(1), 1, 0)
        End Sub

        ' The months from the one holding the winter solstice of year y to the one holding the
        ' next.
        Private Sub BuildCycle(ByVal y As Integer)
            Dim k0 As Integer = NewMoonIndexOnOrBefore(DayOf(TermTime(y, 270)))
            Dim k1 As Integer = NewMoonIndexOnOrBefore(DayOf(TermTime(y + 1, 270)))
            monthStarts.Clear() : monthNumbers.Clear() : leapFlags.Clear()
            For k As Integer = k0 To k1
                monthStarts.Add(DayOf(NewMoon(k)))
            Next
            ' Days of the principal terms (sun at a multiple of 30 degrees) from solstice to solstice.
            Dim principal As New List(Of Integer)
            For j As Integer = 0 To 12
                principal.Add(DayOf(TermTime(If(j < 3, y, y + 1), (270 + 30 * j) Mod 360)))
            Next
            Dim leapIndex As Integer = -1
            If k1 - k0 = 13 Then
                For i As Integer = 1 To 12
                    Dim s As Integer = monthStarts(i), e As Integer = monthStarts(i + 1)
                    If Not principal.Exists(Function(d) d >= s AndAlso d < e) Then
                        leapIndex = i
                        Exit For
                    End If
                Next
            End If
            For i As Integer = 0 To k1 - k0
                Dim n As Integer = 11 + i - If(leapIndex >= 0 AndAlso i >= leapIndex, 1, 0)
                monthNumbers.Add((n - 1) Mod 12 + 1)
                leapFlags.Add(i = leapIndex)
            Next
            cycleStart = monthStarts(0)
            cycleEnd = monthStarts(k1 - k0)
            cycleYear = y
        End Sub

        ' Day number (Julian day number) in China time of a moment given as a Julian day (UT).
        Private Shared Function DayOf(ByVal jd As Double) As Integer
            Return CInt(Math.Floor(jd + 0.5 + 8 / 24.0))
        End Function

        Private Shared Function NewMoonIndexOnOrBefore(ByVal day As Integer) As Integer
            Dim k As Integer = CInt(Math.Floor((day - 2451550.1) / 29.530588861))
            Do While DayOf(NewMoon(k + 1)) <= day
                k += 1
            Loop
            Do While DayOf(NewMoon(k)) > day
                k -= 1
            Loop
            Return k
        End Function

        Private Shared Function Sin(ByVal degrees As Double) As Double
            Return Math.Sin(degrees * Math.PI / 180)
        End Function

        ' Difference between dynamical and universal time, in days (a parabola fitted to the
        ' observed values; within half a minute for 1900-2100).
        Private Shared Function DeltaT(ByVal jd As Double) As Double
            Dim t As Double = (2000 + (jd - 2451545) / 365.25 - 1820) / 100
            Return (32 * t * t - 20) / 86400
        End Function

        ' The moment (Julian day, UT) of new moon number k (k = 0 on 6 January 2000).
        Private Shared Function NewMoon(ByVal k As Integer) As Double
            Dim t As Double = k / 1236.85
            Dim jde As Double = 2451550.09766 + 29.530588861 * k + 0.00015437 * t * t - 0.00000015 * t ^ 3 + 0.00000000073 * t ^ 4
            Dim e As Double = 1 - 0.002516 * t - 0.0000074 * t * t
            Dim m As Double = 2.5534 + 29.1053567 * k - 0.0000014 * t * t - 0.00000011 * t ^ 3
            Dim mm As Double = 201.5643 + 385.81693528 * k + 0.0107582 * t * t + 0.00001238 * t ^ 3 - 0.000000058 * t ^ 4
            Dim f As Double = 160.7108 + 390.67050284 * k - 0.0016118 * t * t - 0.00000227 * t ^ 3 + 0.000000011 * t ^ 4
            Dim o As Double = 124.7746 - 1.56375588 * k + 0.0020672 * t * t + 0.00000215 * t ^ 3
            jde += -0.4072 * Sin(mm) + 0.17241 * e * Sin(m) + 0.01608 * Sin(2 * mm) + 0.01039 * Sin(2 * f) _
                + 0.00739 * e * Sin(mm - m) - 0.00514 * e * Sin(mm + m) + 0.00208 * e * e * Sin(2 * m) _
                - 0.00111 * Sin(mm - 2 * f) - 0.00057 * Sin(mm + 2 * f) + 0.00056 * e * Sin(2 * mm + m) _
                - 0.00042 * Sin(3 * mm) + 0.00042 * e * Sin(m + 2 * f) + 0.00038 * e * Sin(m - 2 * f) _
                - 0.00024 * e * Sin(2 * mm - m) - 0.00017 * Sin(o) - 0.00007 * Sin(mm + 2 * m) _
                + 0.00004 * Sin(2 * mm - 2 * f) + 0.00004 * Sin(3 * m) + 0.00003 * Sin(mm + m - 2 * f) _
                + 0.00003 * Sin(2 * mm + 2 * f) - 0.00003 * Sin(mm + m + 2 * f) + 0.00003 * Sin(mm - m + 2 * f) _
                - 0.00002 * Sin(mm - m - 2 * f) - 0.00002 * Sin(3 * mm + m) + 0.00002 * Sin(4 * mm)
            ' Planetary arguments.
            jde += 0.000325 * Sin(299.77 + 0.107408 * k - 0.009173 * t * t) + 0.000165 * Sin(251.88 + 0.016321 * k) _
                + 0.000164 * Sin(251.83 + 26.651886 * k) + 0.000126 * Sin(349.42 + 36.412478 * k) _
                + 0.00011 * Sin(84.66 + 18.206239 * k) + 0.000062 * Sin(141.74 + 53.303771 * k) _
                + 0.00006 * Sin(207.14 + 2.453732 * k) + 0.000056 * Sin(154.84 + 7.30686 * k) _
                + 0.000047 * Sin(34.52 + 27.261239 * k) + 0.000042 * Sin(207.19 + 0.121824 * k) _
                + 0.00004 * Sin(291.34 + 1.844379 * k) + 0.000037 * Sin(161.72 + 24.198154 * k) _
                + 0.000035 * Sin(239.56 + 25.513099 * k) + 0.000023 * Sin(331.55 + 3.592518 * k)
            Return jde - DeltaT(jde)
        End Function

        ' The sun's apparent longitude in degrees (0 to 360) at a moment (Julian day, UT).
        Private Shared Function SunLongitude(ByVal jd As Double) As Double
            Dim t As Double = (jd + DeltaT(jd) - 2451545) / 36525
            Dim l0 As Double = 280.46646 + 36000.76983 * t + 0.0003032 * t * t
            Dim m As Double = 357.52911 + 35999.05029 * t - 0.0001537 * t * t
            Dim c As Double = (1.914602 - 0.004817 * t - 0.000014 * t * t) * Sin(m) + (0.019993 - 0.000101 * t) * Sin(2 * m) + 0.000289 * Sin(3 * m)
            Dim lambda As Double = l0 + c - 0.00569 - 0.00478 * Sin(125.04 - 1934.136 * t)
            Return ((lambda Mod 360) + 360) Mod 360
        End Function

        ' The moment (Julian day, UT) the sun reaches the given longitude in the twelve months
        ' after the spring equinox of year y.
        Private Shared Function TermTime(ByVal y As Integer, ByVal degrees As Integer) As Double
            Dim jd As Double = (New Date(y, 3, 20) - New Date(2000, 1, 1)).TotalDays + 2451544.5 + degrees / 360.0 * 365.2422
            For i As Integer = 1 To 6
                Dim diff As Double = ((degrees - SunLongitude(jd)) Mod 360 + 540) Mod 360 - 180
                jd += diff * 365.2422 / 360
            Next
            Return jd
        End Function
    End Class
End Namespace
