Namespace WinPIM15
    ''' <summary>
    ''' tasks.wpx: tasks; a subtask has the ROWID of its task as Parent (0 at the top), and
    ''' SortValue orders the tasks of one parent.
    ''' </summary>
    Partial Public Class DBTask
        Inherits DBDirect

        ''' <summary>Column positions of main in tasks.wpx, under every name the callers use.</summary>
        Public Enum TaskFields
            ID = 0
            StartDate = 1
            DueDate = 2
            DateTime_Renamed = 2
            Subject = 3
            cfTaskSubject = 3
            Body = 4
            Description = 4
            Location = 5
            ReminderDate = 5
            Attachments = 6
            Reminder = 7
            Contacts = 8
            Status = 9
            Complete = 10
            Importance = 11
            Priority = 11
            DateCompleted = 12
            CompletedDate = 12
            Style = 13
            RecurrenceType = 15
            RecurrenceInterval = 16
            RecurrenceDays = 17
            RecurrenceEnd = 18
            Parent = 21
            ParentUID = 21
            DeletedTime = 23
            CreateTime = 25
            ReadAccess = 28
            Ownership = 28
            Access = 29
            UID = 30
        End Enum

        Protected Overrides ReadOnly Property Layout As String
            Get
                Return "Start:D End:D Subject Body Location Attachments Reminder:I:-1 Contacts Status:I Complete:I " &
                    "Importance:I DateCompleted:D Style:I Type:I RecurrenceType:I Interval:I DayOfWeekMask:I PatternEndDate:D Regenerate:I SortValue " &
                    "Parent:I Categories DeletedTime:D ModifyTime:D CREATETIME:D Creator MODIFIER ReadAccess ModifyAccess UID"
            End Get
        End Property

        Protected Friend Overrides ReadOnly Property DataFile As String
            Get
                Return "tasks.wpx"
            End Get
        End Property

        Public Sub NewTask()
            NewRecord()
        End Sub

        Public Function AddTask(Optional ByVal notify As Boolean = False) As Integer
            Return AddRecord()
        End Function

        ''' <summary>Puts task id before (or after) task target, under the same parent.</summary>
        Public Sub Move2(ByVal id As Integer, ByVal target As Integer, ByVal before As Boolean)
            Dim parent As String = QueryValue("select Parent from main where ROWID=@p0", target)
            ' Lists the other live tasks under that parent, SortValue taken as a number (+0) and
            ' ROWID breaking ties; the rows come back joined by Chr(0), and the moved task is left
            ' out so it is not counted twice.
            Dim order As New List(Of String)(Split(Query("select ROWID from main where Parent=" & CInt(Val(parent)) & " and ROWID<>" & id & " and length(DeletedTime)=0 order by SortValue+0,ROWID"), ChrW(0)))
            ' Split gives one empty entry when the parent has no other task; removing it leaves an
            ' empty list, and the task then gets SortValue 1.
            order.Remove("")
            ' When the target is not in the list, IndexOf gives -1 and Max turns it into 0.
            ' Example: order {5,7,9}, target 7, after: 1+1=2, giving {5,7,id,9}.
            order.Insert(Math.Max(0, order.IndexOf(CStr(target))) + If(before, 0, 1), CStr(id))
            ' Both updates run in one transaction, so the Parent change and the renumbering are
            ' written together.
            BeginTransaction("move")
            ExecuteParams("update main set Parent=@p0 where ROWID=@p1", CInt(Val(parent)), id)
            ' Every sibling is renumbered 1 to n in list order, so gaps and equal SortValues left
            ' by earlier moves disappear. In the example above, id gets 3 and task 9 gets 4.
            For i As Integer = 0 To order.Count - 1
                ExecuteParams("update main set SortValue=@p0 where ROWID=@p1", i + 1, CInt(order(i)))
            Next
            Commit("move")
            ' The change is raised only after the commit.
            OnDBChange(4, CStr(id))
        End Sub

        ''' <summary>A task of the last opened tasks file.</summary>
        Public Class Item
            Inherits DBItem

            Public Sub New(Optional ByVal id As String = "")
                MyBase.New(GetType(DBTask), id)
            End Sub
        End Class
    End Class
End Namespace
