Namespace WinPIM15
    ''' <summary>The appointment window and the date chooser of the calendar.</summary>
    Partial Public Class DBAppointment
        Private Function AppointmentWindow(ByVal id As Integer) As ItemWindow
            Dim w As New ItemWindow(Me, id, 30114)
            Dim page As TableLayoutPanel = w.Page(30100)
            w.AddField(page, AppointmentFields.Subject)
            w.AddField(page, AppointmentFields.Location)
            w.AddField(page, AppointmentFields.StartTime, "W"c)
            w.AddField(page, AppointmentFields.EndTime, "W"c)
            w.AddField(page, AppointmentFields.Reminder, "N"c)
            w.AddField(page, AppointmentFields.Contacts, "C"c)
            w.AddField(page, 18)
            w.AddField(page, AppointmentFields.Notes, "M"c)
            Return w
        End Function

        ''' <summary>
        ''' Opens the window of a new appointment on startDate, at the time of day of startTime
        ''' (all day when it has none) until that of endTime (half an hour when none), with the
        ''' contacts (UIDs), text, categories and subject given. The last two arguments are
        ''' accepted as the callers pass them.
        ''' </summary>
        Public Function NewWindow(ByVal startDate As Date, ByVal contacts As String, ByVal startTime As Date, ByVal endTime As Date, ByVal body As String, ByVal categories As String, ByVal subject As String, ByVal b As Boolean, Optional ByVal s As String = "") As ItemWindow
            Dim w As ItemWindow = AppointmentWindow(0)
            If startDate = New Date Then startDate = Today
            Dim start As Date = startDate.Date + startTime.TimeOfDay
            w.Value(AppointmentFields.StartTime) = start
            w.Value(AppointmentFields.EndTime) = If(endTime.TimeOfDay > TimeSpan.Zero, startDate.Date + endTime.TimeOfDay, If(start.TimeOfDay > TimeSpan.Zero, start.AddMinutes(30), start))
            w.Value(AppointmentFields.Contacts) = contacts & ""
            w.Value(AppointmentFields.Notes) = body & ""
            w.Value(18) = categories & ""
            w.Value(AppointmentFields.Subject) = subject & ""
            w.Show()
            Return w
        End Function

        ''' <summary>Opens the window of a new appointment filled from the first event of an iCalendar file.</summary>
        Public Function NewWindow(ByVal file As String) As ItemWindow
            Dim w As ItemWindow = AppointmentWindow(0)
            Dim f() As String = ImportICS(file, False)
            If f IsNot Nothing Then
                Dim map As Integer() = {1, 2, 5, 8, 18, 13, 15, 14, 16, 3, 4}
                For i As Integer = 0 To map.Length - 1
                    w.Value(map(i)) = ToValue(map(i), f(i))
                Next
            End If
            w.Show()
            Return w
        End Function

        ''' <summary>Opens the window of an appointment (the occurrence and list flag are accepted as the callers pass them).</summary>
        Public Function Show(ByVal id As Integer, Optional ByVal occurrence As Date = Nothing, Optional ByVal listOnly As Boolean = False) As ItemWindow
            Dim w As ItemWindow = OpenWindow(id)
            If w IsNot Nothing Then Return w
            w = AppointmentWindow(id)
            w.Show()
            Return w
        End Function

        ''' <summary>Asks for a day and time (from initial, else today); Nothing when cancelled.</summary>
        Public Function SelectDate(ByVal initial As Date, ByVal caption As String) As Date
            Dim picker As New DatePicker With {.Format = DateTimePickerFormat.Custom, .CustomFormat = "yyyy-MM-dd HH:mm"}
            picker.Value = If(initial < DateTimePicker.MinimumDateTime, Today, initial)
            If Not ItemWindow.Ask(caption, picker) Then Return Nothing
            Return picker.Value
        End Function
    End Class
End Namespace
