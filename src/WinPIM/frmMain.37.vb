Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

#Region "Task module"

    ''' <summary>
    ''' Appointments of the day list beside the tasks (lvPlan, a comma list of ids) dropped on a day
    ''' of dpNav move to that day at their own time. A repeated appointment moves only its
    ''' occurrence of the day shown (AppointmentView.MoveAppointment); subscribed ones stay.
    ''' </summary>
    Private Sub lvModuleFunction(ByVal ids As String, ByVal day As Date)
        If ids = "" Or Class5.smethod_19() Then Exit Sub
        For Each id As String In Split(ids, ",")
            If Val(id) = 0 Then Continue For
            Class5.dbappointment_0.GetBuffer(CInt(id))
            If Class5.class6_0.HasUrl Then
                MsgBox(Class8.smethod_2(50149), MsgBoxStyle.Exclamation, Nothing)
                Continue For
            End If
            Dim startTime As Date = CDate(Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.StartTime))
            Class5.class6_0.MoveAppointment(CInt(id), day.Date.Add(startTime.TimeOfDay), dpNav.SelectionStart.Date.Add(startTime.TimeOfDay), startTime.TimeOfDay.TotalMinutes = 0)
        Next
    End Sub

#End Region

End Class
End Namespace
