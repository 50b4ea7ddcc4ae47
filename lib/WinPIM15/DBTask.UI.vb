Namespace WinPIM15
    ''' <summary>The task window.</summary>
    Partial Public Class DBTask
        Private Function TaskWindow(ByVal id As Integer) As ItemWindow
            Dim w As New ItemWindow(Me, id, 30115)
            Dim page As TableLayoutPanel = w.Page(30100)
            w.AddField(page, TaskFields.Subject)
            w.AddField(page, TaskFields.StartDate, "D"c)
            w.AddField(page, TaskFields.DueDate, "D"c)
            For Each f As Integer In New Integer() {TaskFields.Status, TaskFields.Complete, TaskFields.Importance, TaskFields.Reminder}
                w.AddField(page, f, "N"c)
            Next
            w.AddField(page, TaskFields.Contacts, "C"c)
            w.AddField(page, 22)
            w.AddField(page, TaskFields.Body, "M"c)
            Return w
        End Function

        ''' <summary>
        ''' Opens the window of a new task under parent (0 at the top) with the contacts (UIDs),
        ''' text, categories, subject and due day given (a due value in year 1 is none). The last
        ''' argument is accepted as the callers pass it.
        ''' </summary>
        Public Function NewWindow(ByVal contacts As String, ByVal body As String, ByVal categories As String, ByVal parent As Integer, ByVal subject As String, ByVal due As Date, ByVal b As Boolean) As ItemWindow
            Dim w As ItemWindow = TaskWindow(0)
            w.Value(TaskFields.Parent) = parent
            w.Value(TaskFields.Contacts) = contacts & ""
            w.Value(TaskFields.Body) = body & ""
            w.Value(22) = categories & ""
            w.Value(TaskFields.Subject) = subject & ""
            If due.Year > 1 Then w.Value(TaskFields.DueDate) = due
            w.Show()
            Return w
        End Function

        ''' <summary>Opens the window of a task (asNew is accepted as the callers pass it).</summary>
        Public Function Show(ByVal id As Integer, Optional ByVal asNew As Boolean = False) As ItemWindow
            Dim w As ItemWindow = OpenWindow(id)
            If w IsNot Nothing Then Return w
            w = TaskWindow(id)
            w.Show()
            Return w
        End Function
    End Class
End Namespace
