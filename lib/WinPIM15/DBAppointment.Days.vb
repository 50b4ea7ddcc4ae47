Imports System.Globalization

Namespace WinPIM15
    ''' <summary>The appointments of each day, for the day, week and month views, and the colours of the appointment types.</summary>
    Partial Public Class DBAppointment

        ''' <summary>
        ''' The days of the six-week grid of the month of start (the month shown last when start is
        ''' empty) become CalStart to CalEnd, whose days BoldDates gives. Returns the days of the
        ''' grid that have appointments matching where ("" or " and ..."), as yyyy-MM-dd joined by
        ''' commas.
        ''' </summary>
        Public Function RefreshDaysInfo(ByVal start As Date, ByVal where As String) As String
            If start = New Date Then start = If(drawnMonth = New Date, Date.Today, drawnMonth)
            Dim first As New Date(start.Year, start.Month, 1)
            calFrom = first.AddDays(1 - Weekday(first, FirstDayOfWeek.System))
            calTo = calFrom.AddDays(41)
            Dim days As New List(Of String)
            For i As Integer = 0 To 41
                If GetOneDayList(calFrom.AddDays(i), New Date, where) <> "" Then days.Add(calFrom.AddDays(i).ToString("yyyy-MM-dd"))
            Next
            Return String.Join(",", days)
        End Function

        ''' <summary>
        ''' The appointments on a day that match where ("" or " and ..."), repeats included, in the
        ''' order of their start, joined by commas: the ROWID of one that starts that day, the
        ''' ROWID and two spaces of one that goes on from an earlier day. An appointment that ends
        ''' at midnight does not reach the day after, unless it lasts whole days (starts and ends at
        ''' midnight). The end date is accepted as the callers pass it.
        ''' </summary>
        Public Function GetOneDayList(ByVal day As Date, Optional ByVal endDate As Date = Nothing, Optional ByVal where As String = "") As String
            day = day.Date
            Dim found As New List(Of KeyValuePair(Of Date, String))
            Dim rows As String = Query("select ROWID,Start,End,RecurrenceType,Interval,DayOfWeekMask,PatternEndDate,ExceptList from main where length(DeletedTime)=0 and Type<>9 and Start<>'' and Start<'" &
                day.AddDays(1).ToString("yyyy-MM-dd", CultureInfo.InvariantCulture) & "'" & where)
            For Each r As String In Split(rows, ChrW(0))
                If r = "" Then Continue For
                Dim row() As String = Split(r, ChrW(1))
                Dim first As Date = CDate(ToValue(1, row(1))), last As Date = CDate(ToValue(2, row(2)))
                Dim wholeDays As Boolean = first.TimeOfDay.Ticks = 0 And last.TimeOfDay.Ticks = 0
                For Each start As Date In Occurrences(row, day, day)
                    If start.Date = day Then
                        found.Add(New KeyValuePair(Of Date, String)(start, row(0)))
                    ElseIf wholeDays OrElse start + (last - first) > day Then
                        found.Add(New KeyValuePair(Of Date, String)(start, row(0) & "  "))
                    End If
                Next
            Next
            found.Sort(Function(a, b) a.Key.CompareTo(b.Key))
            Return String.Join(",", found.Select(Function(f) f.Value))
        End Function

        ''' <summary>The colour an appointment type (0 to 16) has until the user sets one: hues spread over the types, light (dark for text).</summary>
        Public Function GetColorHSL(ByVal type As Integer, ByVal dark As Boolean) As Color
            Dim hue As Double = ((type Mod 17 + 17) Mod 17) * 360.0 / 17
            Dim light As Double = If(dark, 0.35, 0.85), saturation As Double = 0.6
            Dim c As Double = (1 - Math.Abs(2 * light - 1)) * saturation
            Dim x As Double = c * (1 - Math.Abs((hue / 60) Mod 2 - 1))
            Dim m As Double = light - c / 2
            Dim rgb() As Double = Choose(CInt(Math.Floor(hue / 60)) + 1, {c, x, 0.0}, {x, c, 0.0}, {0.0, c, x}, {0.0, x, c}, {x, 0.0, c}, {c, 0.0, x})
            Return Color.FromArgb(CInt((rgb(0) + m) * 255), CInt((rgb(1) + m) * 255), CInt((rgb(2) + m) * 255))
        End Function
    End Class
End Namespace
