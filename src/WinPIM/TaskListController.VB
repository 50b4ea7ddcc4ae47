Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility

Namespace WinPIM
    Partial Friend Class TaskListController

        Private sfield As String
        Private swhere As String

        Private Const Subject As Short = 1
        Private Const Importance As Short = 2
        Private Const Complete As Short = 3
        Private Const Att_count As Short = 4

        Private Const DueDate As Short = 1
        Private Const DateCompleted As Short = 2
        Private Const Percent As Short = 3
        Private Const Status As Short = 4
        Private Const Reminder As Short = 5

        Private SFD As SortField
        Public SortDirection As Integer
        Private Var_List_Temp() As String
        Private temtask As Collection
        Private Arr_Item_Task() As TaskRecord
        Private taskIdList As String
        Private mailIdList As String
        Private contactIdList As String
        Private calendarEntries() As CalendarEntry
        Public ParentKeys As Collection
        Private useBackColor As Boolean

        Public Sub LoadParentKeys(Optional ByRef AllTaskID As String = "")
            ParentKeys.Clear()
            ParentKeys.Add("", "C_0")
            If AllTaskID = "" Then
                AllTaskID = DirectCast(Class5.dbtask_0, WinPIM15.DBDirect).Query("select ROWID from main where DeletedTime='' and ROWID in (select Parent from main where Parent<>0 and DeletedTime='')")
            Else
                AllTaskID = AllTaskID.Trim
                If AllTaskID = "" Then Exit Sub
                Load_Task("", AllTaskID)
            End If

            If AllTaskID = "" Then Exit Sub

            Dim Records_for_Insert() As String
            Dim index_Insert As Integer
            Records_for_Insert = Split(AllTaskID, vbNullChar)
            For index_Insert = 0 To UBound(Records_for_Insert)
                Dim List_Record_Field() As String
                List_Record_Field = Split(Records_for_Insert(index_Insert), Chr(1))
                ParentKeys.Add("", "C_" & List_Record_Field(0))
            Next index_Insert
        End Sub

        Public Function GetItemState(ByRef index As Integer, ByRef level As Integer) As ExpandState
            level = CInt(My.Forms.frmMain.lvTask.Items(index).SubItems(1).Tag)
            GetItemState = CType(My.Forms.frmMain.lvTask.Items(index).StateImageIndex, ExpandState)
        End Function

        Public Function SetItemState(ByRef index As Integer, ByRef level As Integer, ByRef State As ExpandState) As Boolean
            Return SetItemState((My.Forms.frmMain.lvTask.Items(index)), level, State)
        End Function

        Public Function SetItemState(ByRef Obj As ListViewItem, ByRef level As Integer, ByRef State As ExpandState) As Boolean
            Obj.SubItems(1).Tag = level
            Obj.StateImageIndex = State
        End Function

        Public Sub RefreshTasks(ByVal where As String)
            My.Forms.frmMain.lvTask.Items.Clear()
            ReDim Arr_Item_Task(0)
            taskIdList = ","
            mailIdList = ","
            contactIdList = ","
            Dim ss1 As String
            ss1 = where & " and length(DeletedTime)=0"
            Dim Strfields As String
            Strfields = "DateCompleted,End,Start,CREATETIME,MODIFYTIME,Importance,Status,Attachments,Complete,ROWID,Type,Style,Body,Contacts,Categories,Creator,MODIFIER,ModifyAccess,RecurrenceType,Subject,ReadAccess"
            AppendFilters(ss1)
            Dim All_Record As String
            All_Record = DirectCast(Class5.dbtask_0, WinPIM15.DBDirect).Query("select " & Strfields & " from [main] where " & ss1)
            Dim index_Insert As Short
            Dim Row_Item() As ListViewItem
            Dim sortColumn As String
            Dim rootCount As Integer
            If All_Record <> "" Then
                Dim All_Record_list As Object = Split(All_Record, vbNullChar)
                Dim MyCol As New Collection
                If HasCategoriesColumn() Then Class5.ExtractFieldToCollection(All_Record_list, 13, MyCol)
                For index_Insert = 0 To UBound(All_Record_list)
                    Dim List_Record_Field As Object = Split(All_Record_list(index_Insert), Chr(1))
                    AddTaskRecord(List_Record_Field, 0, MyCol)
                Next index_Insert

                If SortDirection = 1 Then
                    SortAscending(Arr_Item_Task, 1, UBound(Arr_Item_Task))
                Else
                    SortDescending(Arr_Item_Task, 1, UBound(Arr_Item_Task))
                End If

                For index_Insert = 1 To UBound(Arr_Item_Task)
                    If Arr_Item_Task(index_Insert).ParentId = 0 Then
                        rootCount = rootCount + 1
                    End If
                Next

                ReDim Row_Item(rootCount - 1)
                rootCount = 0
                For index_Insert = 1 To UBound(Arr_Item_Task)
                    If Arr_Item_Task(index_Insert).ParentId = 0 Then
                        Row_Item(rootCount) = CreateListItem(index_Insert, MyCol, True)
                        rootCount = rootCount + 1
                    End If
                Next

                Call My.Forms.frmMain.lvTask.Items.AddRange(Row_Item)
                Call Class5.SortListView(My.Forms.frmMain.lvTask, sortColumn)
            End If
            My.Forms.frmMain.lvTask.SortDirection = System.Windows.Forms.SortOrder.None
        End Sub

        Private Sub AddItemToList(ByVal I As Short, Optional ByVal insertAt As Short = 0, Optional ByVal bChilds As Boolean = False)
            Dim parentLevel As Integer

            With Arr_Item_Task(I)
                On Error Resume Next
                Dim NewState As ExpandState
                Dim oItem As ListViewItem

                If .Kind = 3 Then
                    If bChilds Then
                        oItem = My.Forms.frmMain.lvTask.Items("Mail_" & CStr(.TaskId))
                        If oItem Is Nothing Then Exit Sub
                    Else
                        If insertAt = 0 Then
                            oItem = My.Forms.frmMain.lvTask.Items.Add("Mail_" & CStr(.TaskId), "", "")
                        Else
                            oItem = My.Forms.frmMain.lvTask.Items.Insert(insertAt, "Mail_" & CStr(.TaskId), "", "")
                        End If
                    End If
                ElseIf .Kind = 4 Then
                    If bChilds Then
                        oItem = My.Forms.frmMain.lvTask.Items("Contact_" & CStr(.TaskId))
                        If oItem Is Nothing Then Exit Sub
                    Else
                        If insertAt = 0 Then
                            oItem = My.Forms.frmMain.lvTask.Items.Add("Contact_" & CStr(.TaskId), "", "")
                        Else
                            oItem = My.Forms.frmMain.lvTask.Items.Insert(insertAt, "Contact_" & CStr(.TaskId), "", "")
                        End If
                    End If
                Else
                    If bChilds Then
                        oItem = My.Forms.frmMain.lvTask.Items("Task_" & CStr(.TaskId))
                        If oItem Is Nothing Then Exit Sub
                    Else
                        If insertAt = 0 Then
                            oItem = My.Forms.frmMain.lvTask.Items.Add("Task_" & CStr(.TaskId), "", "")
                        Else
                            oItem = My.Forms.frmMain.lvTask.Items.Insert(insertAt, "Task_" & CStr(.TaskId), "", "")
                        End If
                    End If
                End If
                useBackColor = CBool(Class5.smethod_86("Task", "BackColor", CStr(True)))

                ShowRecord(I, oItem, bChilds)

                If Not bChilds Then ' if not update
                    If .ParentId > 0 Then
                        NewState = GetItemState(My.Forms.frmMain.lvTask.Items("Task_" & CStr(.ParentId)).Index, parentLevel)
                        If NewState <> ExpandState.Expanded Then ' expand the parent
                            SetItemState(My.Forms.frmMain.lvTask.Items("Task_" & CStr(.ParentId)).Index, parentLevel, ExpandState.Expanded)
                        End If
                    End If
                    If .HasChildren Then
                        NewState = ExpandState.Collapsed
                    Else
                        NewState = ExpandState.None
                    End If

                    SetItemState(oItem.Index, IIf(.ParentId <> 0, parentLevel + 1, 0), NewState)
                End If
            End With
        End Sub

        Private Sub ShowRecord(ByVal index As Integer, ByVal oItem As ListViewItem, ByVal bChilds As Boolean)
            With Arr_Item_Task(index)
                If .Kind = 3 Then
                    oItem.ImageKey = "MAIL"
                ElseIf .Kind = 4 Then
                    oItem.ImageKey = "CONTACT"
                ElseIf Not .IsRepeating Then 'normal Task
                    If Not .HasAlarm Then
                        oItem.ImageKey = "TASK"
                    Else
                        oItem.ImageKey = "TaskAlarm"
                    End If
                Else
                    oItem.ImageKey = "REPEAT"
                End If

                oItem.Text = Class5.smethod_64(.Subject, .Creator)
                oItem.Tag = CStr(.TaskId)
                oItem.ForeColor = GetItemColor(.ColorCode, .Status, .Priority, .ReadAccess)
                oItem.Font = VB6.FontChangeBold(My.Forms.frmMain.lvTask.Font, False)

                'Completed tasks are struck out
                oItem.Font = VB6.FontChangeStrikeout(oItem.Font, .Status = 2)

                If .Status <> 2 Then
                    If .DueDate <> Nothing And .DueDate < Today Then
                        oItem.Font = VB6.FontChangeBold(oItem.Font, True)
                    End If
                End If

                Dim ict As Integer
                Dim collionname As Integer
                Dim infof1 As String
                For ict = 1 To My.Forms.frmMain.lvTask.Columns.Count - 1
                    Class5.ParseItemId(My.Forms.frmMain.lvTask.Columns(ict).Name, collionname)
                    Dim infof As String = ""

                    Select Case collionname
                        Case SortField.StartDate
                            If .StartDate = Nothing Then
                                infof1 = ""
                            Else
                                infof1 = Class5.common_0.FriendlyDate(.StartDate)
                            End If
                        Case SortField.DueDate
                            If .DueDate = Nothing Then
                                infof1 = ""
                            Else
                                infof1 = Class5.common_0.FriendlyDate(.DueDate)
                            End If
                        Case SortField.Categories
                            infof1 = .Contacts
                        Case SortField.Status
                            Select Case .Status
                                Case 0
                                    infof1 = ResourceStrings.GetString(22003)
                                Case 1
                                    infof1 = ResourceStrings.GetString(22005)
                                Case 2
                                    infof1 = ResourceStrings.GetString(22004)
                                Case 3
                                    infof1 = ResourceStrings.GetString(22008)
                                Case 4
                                    infof1 = ResourceStrings.GetString(22009)
                            End Select
                        Case SortField.PercentComplete
                            infof1 = CStr(.PercentComplete)
                        Case SortField.Attachments, SortField.Priority
                            infof1 = ""
                        Case SortField.CompletedDate
                            If .CompletedDate = Nothing Then
                                infof1 = ""
                            Else
                                infof1 = Class5.common_0.FriendlyDate(.CompletedDate)
                            End If
                        Case SortField.RecurrenceType
                            infof1 = .RecurrenceType
                        Case SortField.CreatedDate
                            If .CreatedDate = Nothing Then
                                infof1 = ""
                            Else
                                infof1 = Class5.common_0.FriendlyDate(.CreatedDate)
                            End If
                        Case SortField.ModifiedDate
                            If .ModifiedDate = Nothing Then
                                infof1 = ""
                            Else
                                infof1 = Class5.common_0.FriendlyDate(.ModifiedDate)
                            End If
                        Case 26
                            infof1 = .ReadAccess
                        Case 27
                            infof1 = .Type
                        Case 28
                            infof1 = .Style
                        Case 29
                            infof1 = .Modifier
                    End Select

                    If bChilds Then
                        oItem.SubItems(ict).Text = infof1
                    Else
                        oItem.SubItems.Add(infof1)
                    End If
                    If infof <> "" Then
                        oItem.SubItems(ict).Tag = infof
                    End If

                    Select Case collionname
                        Case SortField.Priority
                            Select Case .Priority
                                Case 0
                                    oItem.SubItems(ict).Text = Chr(1) & "LOW"
                                Case 1
                                    oItem.SubItems(ict).Text = ""
                                Case 2
                                    oItem.SubItems(ict).Text = Chr(1) & "HIGH"
                            End Select
                        Case 200
                            If .Status <> 2 Then
                                oItem.SubItems(ict).Text = Chr(1) & "CHECK_0"
                            Else
                                oItem.SubItems(ict).Text = Chr(1) & "CHECK_1"
                            End If
                        Case SortField.Attachments
                            If .Attachments = "" Then
                                oItem.SubItems(ict).Text = ""
                            Else
                                oItem.SubItems(ict).Text = Chr(1) & "ATTACH"
                                oItem.SubItems(ict).Name = Class5.common_0.GetAttachInfo(.Attachments)
                            End If
                    End Select
                Next ict

                oItem.SubItems(1).ForeColor = GetSubItemColor(.ColorCode, .Status, .Priority, .ReadAccess)
                If .ParentId = 0 And useBackColor AndAlso .HasChildren Then
                    oItem.SubItems(1).ForeColor = My.Forms.frmMain.RibMain.Renderer.ColorTable.ButtonGroupBackground
                End If
            End With
        End Sub

#Region "ADD Item"
        Private Function AddMailItem(ByVal id As Integer) As Short
            Dim I As Short
            Dim j As Short
            If InStr(mailIdList, "," & CStr(id) & ",") <> 0 Then
                For j = 0 To UBound(Arr_Item_Task)
                    If Arr_Item_Task(j).Kind = 3 And Arr_Item_Task(j).TaskId = id Then
                        I = j
                        Exit For
                    End If
                Next
            Else
                ReDim Preserve Arr_Item_Task(UBound(Arr_Item_Task) + 1)
                I = UBound(Arr_Item_Task)
            End If

            With Arr_Item_Task(I)
                .Kind = 3
                .ParentId = 0
                .TaskId = id
                .Creator = CStr(Class5.mailModule.GetFieldByCol(WinPIM15.DBMail.EMailFields.From))

                If (Class5.mailModule.GetFieldByCol(WinPIM15.DBMail.EMailFields.FlagStatus) And 2) > 0 Then
                    ' flag completed
                    .PercentComplete = 100
                    .CompletedDate = CDate(Class5.mailModule.GetFieldByCol(WinPIM15.DBMail.EMailFields.FlagDate))
                    .Status = 2
                    .StartDate = Nothing
                    .DueDate = Nothing
                Else
                    .StartDate = CDate(Class5.mailModule.GetFieldByCol(WinPIM15.DBMail.EMailFields.FlagDate))
                    .DueDate = .StartDate.AddDays(Class5.mailModule.GetFlagDays(CInt(Class5.mailModule.GetFieldByCol(WinPIM15.DBMail.EMailFields.FlagStatus))))
                    .Status = 0
                    .PercentComplete = 0
                    .CompletedDate = Nothing
                End If

                .Attachments = CStr(Class5.mailModule.GetFieldByCol(WinPIM15.DBMail.EMailFields.Attachments))

                Select Case Class5.mailModule.GetFieldByCol(WinPIM15.DBMail.EMailFields.Priority)
                    Case 1, 2
                        .Priority = 2
                    Case 3
                        .Priority = 1
                    Case 4, 5
                        .Priority = 0
                End Select

                .RecurrenceType = CStr(Class5.mailModule.GetFieldByCol(WinPIM15.DBMail.EMailFields.Categories))
                .ReadAccess = CStr(Class5.mailModule.GetFieldByCol(WinPIM15.DBMail.EMailFields.ReadAccess))
                .Style = CStr(Class5.mailModule.GetFieldByCol(WinPIM15.DBMail.EMailFields.Style))
                .Modifier = CStr(Class5.mailModule.GetFieldByCol(WinPIM15.DBMail.EMailFields.Modifier))
                .Type = CStr(Class5.mailModule.GetFieldByCol(WinPIM15.DBMail.EMailFields.ItemType))
                .ModifiedDate = CDate(Class5.mailModule.GetFieldByCol(WinPIM15.DBMail.EMailFields.ModifyTime))
                .CreatedDate = CDate(Class5.mailModule.GetFieldByCol(WinPIM15.DBMail.EMailFields.CreateTime))
            End With
            mailIdList = mailIdList & CStr(id) & ","
            AddMailItem = I
        End Function

        Private Function AddContactItem(ByVal id As Integer) As Short
            Dim I As Short
            Dim j As Short
            If InStr(contactIdList, "," & CStr(id) & ",") <> 0 Then
                For j = 0 To UBound(Arr_Item_Task)
                    If Arr_Item_Task(j).Kind = 4 And Arr_Item_Task(j).TaskId = id Then
                        I = j
                        Exit For
                    End If
                Next
            Else
                ReDim Preserve Arr_Item_Task(UBound(Arr_Item_Task) + 1)
                I = UBound(Arr_Item_Task)
            End If

            With Arr_Item_Task(I)
                .Kind = 4
                .ParentId = 0
                .TaskId = id
                .Creator = Class5.contactModule.ComposeDisplayName(CStr(Class5.contactModule.GetRecordField(WinPIM15.DBContact.ContactFields.FileAs)), CStr(Class5.contactModule.GetRecordField(WinPIM15.DBContact.ContactFields.Company)))

                If Not ((Class5.contactModule.GetRecordField(WinPIM15.DBContact.ContactFields.FollowUpFlag) And 2) > 0) Then
                    .StartDate = CDate(Class5.contactModule.GetRecordField(WinPIM15.DBContact.ContactFields.FollowUpDate))
                    .DueDate = .StartDate.AddDays(Class5.mailModule.GetFlagDays(CInt(Class5.contactModule.GetRecordField(WinPIM15.DBContact.ContactFields.FollowUpFlag))))
                    .Status = 0
                    .PercentComplete = 0
                    .CompletedDate = Nothing
                Else
                    ' follow-up completed
                    .PercentComplete = 100
                    .CompletedDate = CDate(Class5.contactModule.GetRecordField(WinPIM15.DBContact.ContactFields.FollowUpDate))
                    .Status = 2
                    .StartDate = Nothing
                    .DueDate = Nothing
                End If
                .Attachments = CStr(Class5.contactModule.GetRecordField(WinPIM15.DBContact.ContactFields.Attachments))
                .Priority = 1

                .RecurrenceType = CStr(Class5.contactModule.GetRecordField(WinPIM15.DBContact.ContactFields.Categories))
                .ReadAccess = CStr(Class5.contactModule.GetRecordField(WinPIM15.DBContact.ContactFields.ReadAccess))
                .Style = CStr(Class5.contactModule.GetRecordField(WinPIM15.DBContact.ContactFields.Style))
                .Modifier = CStr(Class5.contactModule.GetRecordField(WinPIM15.DBContact.ContactFields.Modifier))
                .Type = CStr(Class5.contactModule.GetRecordField(WinPIM15.DBContact.ContactFields.ItemType))
                .ModifiedDate = CDate(Class5.contactModule.GetRecordField(WinPIM15.DBContact.ContactFields.ModifyTime))
                .CreatedDate = CDate(Class5.contactModule.GetRecordField(WinPIM15.DBContact.ContactFields.CreateTime))
            End With
            contactIdList = contactIdList & CStr(id) & ","
            AddContactItem = I
        End Function
#End Region

        Private Sub SortAscending(ByRef items() As TaskRecord, ByRef first As Integer, ByRef last As Integer)
            Dim temp As TaskRecord
            Dim low As Integer = first
            Dim high As Integer = last
            Dim pivot As Object = GetSortValue(items, CInt((first + last) / 2))

            Do While low <= high
                If TypeOf pivot Is String Then
                    Do While StrComp(CStr(GetSortValue(items, low)), CStr(pivot), CompareMethod.Text) < 0 And low < last
                        low = low + 1
                    Loop
                    Do While StrComp(CStr(pivot), CStr(GetSortValue(items, high)), CompareMethod.Text) < 0 And high > first
                        high = high - 1
                    Loop
                Else
                    Do While GetSortValue(items, low) < pivot And low < last
                        low = low + 1
                    Loop
                    Do While pivot < GetSortValue(items, high) And high > first
                        high = high - 1
                    Loop
                End If

                If low <= high Then
                    CopyRecord(items(low), temp)
                    CopyRecord(items(high), items(low))
                    CopyRecord(temp, items(high))
                    low = low + 1
                    high = high - 1
                End If
            Loop

            If first < high Then
                SortAscending(items, first, high)
            End If
            If low < last Then
                SortAscending(items, low, last)
            End If
        End Sub

        Private Sub SortDescending(ByRef items() As TaskRecord, ByRef first As Integer, ByRef last As Integer)
            Dim temp As TaskRecord
            Dim low As Integer = first
            Dim high As Integer = last
            Dim pivot As Object = GetSortValue(items, CInt((first + last) / 2))

            Do While low <= high
                If TypeOf pivot Is String Then
                    Do While StrComp(CStr(GetSortValue(items, low)), CStr(pivot), CompareMethod.Text) > 0 And low < last
                        low = low + 1
                    Loop
                    Do While StrComp(CStr(pivot), CStr(GetSortValue(items, high)), CompareMethod.Text) > 0 And high > first
                        high = high - 1
                    Loop
                Else
                    Do While GetSortValue(items, low) > pivot And low < last
                        low = low + 1
                    Loop
                    Do While pivot > GetSortValue(items, high) And high > first
                        high = high - 1
                    Loop
                End If

                If low <= high Then
                    CopyRecord(items(low), temp)
                    CopyRecord(items(high), items(low))
                    CopyRecord(temp, items(high))
                    low = low + 1
                    high = high - 1
                End If
            Loop

            If first < high Then
                SortDescending(items, first, high)
            End If
            If low < last Then
                SortDescending(items, low, last)
            End If
        End Sub

        Private Function GetSortValue(ByRef items() As TaskRecord, ByVal index As Integer) As Object
            Select Case SFD
                Case SortField.StartDate
                    GetSortValue = items(index).StartDate.ToOADate()
                Case SortField.DueDate
                    GetSortValue = items(index).DueDate.ToOADate()
                Case SortField.Subject
                    GetSortValue = Class5.smethod_64(items(index).Subject, items(index).Creator)
                Case SortField.Attachments
                    GetSortValue = items(index).Attachments
                Case SortField.Categories
                    GetSortValue = items(index).Categories
                Case SortField.Status
                    GetSortValue = items(index).Status
                Case SortField.PercentComplete
                    GetSortValue = items(index).PercentComplete
                Case SortField.Priority
                    GetSortValue = items(index).Priority
                Case SortField.CompletedDate
                    GetSortValue = items(index).CompletedDate.ToOADate()
                Case SortField.RecurrenceType
                    GetSortValue = items(index).RecurrenceType
                Case SortField.CreatedDate
                    GetSortValue = items(index).CreatedDate.ToOADate()
                Case SortField.ModifiedDate
                    GetSortValue = items(index).ModifiedDate.ToOADate()
            End Select
        End Function

        Private Sub CopyRecord(ByRef source As TaskRecord, ByRef target As TaskRecord)
            target.Kind = source.Kind
            target.CompletedDate = source.CompletedDate
            target.DueDate = source.DueDate
            target.StartDate = source.StartDate
            target.Priority = source.Priority
            target.Status = source.Status
            target.PercentComplete = source.PercentComplete
            target.Attachments = source.Attachments
            target.TaskId = source.TaskId
            target.ModifiedDate = source.ModifiedDate
            target.CreatedDate = source.CreatedDate
            target.HasChildren = source.HasChildren
            target.ParentId = source.ParentId
            target.ColorCode = source.ColorCode
            target.Creator = source.Creator
            target.Categories = source.Categories
            target.Contacts = source.Contacts
            target.RecurrenceType = source.RecurrenceType
            target.ReadAccess = source.ReadAccess
            target.Type = source.Type
            target.Style = source.Style
            target.Modifier = source.Modifier
            target.IsRepeating = source.IsRepeating
            target.Subject = source.Subject
            target.HasAlarm = source.HasAlarm
        End Sub

        Public Sub UpdateSortImages()
            For I As Int16 = 0 To My.Forms.frmMain.lvTask.Columns.Count - 1
                If Len(My.Forms.frmMain.lvTask.Columns.Item(I).Text) > 1 Then
                    Dim sss As Integer
                    Class5.ParseItemId(My.Forms.frmMain.lvTask.Columns.Item(I).Name, sss)
                    If sss <> SFD Then
                        My.Forms.frmMain.lvTask.Columns.Item(I).ImageKey = ""
                    Else
                        My.Forms.frmMain.lvTask.Columns.Item(I).ImageKey = IIf(SortDirection = 1, "UP", "DOWN")
                    End If
                End If
            Next
        End Sub

        Private Function GetColumnCaption(ByVal key As String) As String
            Dim resourceId As Integer
            Select Case Val(key)
                Case SortField.Status
                    resourceId = 22002
                Case SortField.StartDate
                    resourceId = 21905
                Case SortField.DueDate
                    resourceId = 21906
                Case SortField.CompletedDate
                    resourceId = 30207
                Case SortField.Subject
                    resourceId = 30115
                Case SortField.Categories
                    resourceId = 30110
                Case SortField.RecurrenceType
                    resourceId = 21950
                Case SortField.ModifiedDate
                    resourceId = 21929
                Case SortField.CreatedDate
                    resourceId = 30037
                Case 26
                    resourceId = 30074
                Case 27
                    resourceId = 30077
                Case 29
                    resourceId = 33406
                Case 28
                    resourceId = 33405
                Case SortField.PercentComplete
                    GetColumnCaption = "%"
            End Select

            If resourceId = 0 Then
                If GetColumnCaption = "" Then
                    GetColumnCaption = " "
                End If
            Else
                GetColumnCaption = ResourceStrings.GetString(resourceId)
            End If
        End Function

        Private Function GetColKey(ByVal key As String) As String
            Select Case Val(key)
                Case SortField.Priority
                    GetColKey = "IMPORTANCE"
                Case SortField.Attachments
                    GetColKey = "ATTACHMENT"
                Case SortField.PercentComplete
                    GetColKey = "PERCENT"
            End Select
        End Function

        Private Function GetColumnWidth(ByVal key As String) As Short
            Select Case Val(key)
                Case 200
                    GetColumnWidth = 28
                Case SortField.Priority
                    GetColumnWidth = 26
                Case SortField.Attachments
                    GetColumnWidth = 27
                Case SortField.PercentComplete
                    GetColumnWidth = 60
                Case SortField.Status
                    GetColumnWidth = 68
                Case SortField.StartDate, SortField.DueDate, SortField.CompletedDate
                    GetColumnWidth = 90
                Case SortField.ModifiedDate, SortField.CreatedDate
                    GetColumnWidth = 108
                Case Else
                    GetColumnWidth = 100
            End Select
        End Function

        Public Function GetItemColor(Optional ByVal itemType As Short = 0, Optional ByVal itemStatus As Short = 0, Optional ByVal itemPriority As Short = 0, Optional ByVal owner As String = Nothing) As System.Drawing.Color
            Dim cols(11) As Integer
            cols(0) = -2147483630
            cols(1) = RGB(192, 0, 0)
            cols(2) = RGB(0, 0, 192)
            cols(3) = RGB(0, 192, 0)
            cols(4) = RGB(192, 192, 0)
            cols(5) = RGB(192, 0, 192)
            cols(6) = RGB(0, 192, 192)

            If owner Is Nothing Then
                owner = CStr(GetFieldByCol(WinPIM15.DBTask.TaskFields.ReadAccess))
                itemStatus = CShort(GetFieldByCol(WinPIM15.DBTask.TaskFields.Status))
                itemType = CShort(GetFieldByCol(WinPIM15.DBTask.TaskFields.Style))
                itemPriority = CShort(GetFieldByCol(WinPIM15.DBTask.TaskFields.Importance))
            End If

            'U_ = user colour is set, FU_ = text colour of the user, FT_ = text colour of the type
            Dim Col1 As Integer
            If itemStatus <> 2 Then
                itemType = CShort(GetColorIndex(itemPriority, itemType))
                If Not (owner = Class5.string_4 Or CDbl(Class5.smethod_86("Task", "U_" & owner, CStr(-2147483633))) = -2147483633) Then
                    Col1 = CInt(Class5.smethod_86("Task", "FU_" & owner, CStr(-2147483630)))
                Else
                    Col1 = CInt(Class5.smethod_86("Task", "FT_" & CStr(itemType), CStr(cols(itemType))))
                End If
            Else
                Col1 = &H888888
            End If
            Return ColorTranslator.FromOle(Col1)
        End Function

        Public Function GetSubItemColor(Optional ByVal itemType As Short = 0, Optional ByVal itemStatus As Short = 0, Optional ByVal itemPriority As Short = 0, Optional ByVal owner As String = Nothing) As System.Drawing.Color
            If owner Is Nothing Then
                owner = CStr(GetFieldByCol(WinPIM15.DBTask.TaskFields.ReadAccess))
                itemStatus = CShort(GetFieldByCol(WinPIM15.DBTask.TaskFields.Status))
                itemType = CShort(GetFieldByCol(WinPIM15.DBTask.TaskFields.Style))
                itemPriority = CShort(GetFieldByCol(WinPIM15.DBTask.TaskFields.Importance))
            End If

            Dim Col1 As Integer
            If itemStatus <> 2 Then
                itemType = CShort(GetColorIndex(itemPriority, itemType))
                If owner = Class5.string_4 Or CDbl(Class5.smethod_86("Task", "U_" & owner, CStr(-2147483643))) = -2147483643 Then
                    Col1 = CInt(Class5.smethod_86("Task", "T_" & CStr(itemType), CStr(-2147483643)))
                Else
                    Col1 = CInt(Class5.smethod_86("Task", "U_" & owner, CStr(14540253)))
                End If
            Else
                Col1 = -2147483643
            End If
            GetSubItemColor = ColorTranslator.FromOle(Col1)
        End Function

        Private Function GetColorIndex(ByVal itemPriority As Short, ByVal itemType As Short) As Integer
            Select Case itemPriority
                Case 0
                    GetColorIndex = 2
                Case 1
                    GetColorIndex = itemType
                Case 2
                    GetColorIndex = 1
            End Select
        End Function

        Public Function RecordExists(ByVal MyID As String, Optional ByVal id As Integer = -1, Optional ByVal MyWhere As String = "") As Boolean
            Return Class5.CanOpenFolder(MyID, id, Class5.dbtask_0, MyWhere)
        End Function

        Private Sub Load_Tmp_Col()
            temtask = New Collection
        End Sub

        Public Sub LoadChildren(ByVal BodyID As Integer)
            If BodyID = 0 Then Exit Sub
            If Not temtask.Contains("C_" & CStr(BodyID)) Then
                Load_Task(CStr(BodyID), "")
            End If

            Var_List_Temp = DirectCast(temtask("C_" & CStr(BodyID)), String())
        End Sub

        Public Function GetDateRangeText() As String
            Dim dateFrom As Date = CDate(GetFieldByCol(WinPIM15.DBTask.TaskFields.StartDate))
            Dim dateTo As Date
            dateTo = CDate(GetFieldByCol(WinPIM15.DBTask.TaskFields.DueDate))
            If dateFrom = Nothing Then
                If dateTo = Nothing Then
                Else
                    GetDateRangeText = " - " & CStr(dateTo)
                End If
            ElseIf dateTo = Nothing Then
                GetDateRangeText = CStr(dateFrom) & " - "
            Else
                GetDateRangeText = CStr(dateFrom) & " - " & CStr(dateTo)
            End If
        End Function

        Private Function GetImportanceText() As String
            Select Case GetFieldByCol(WinPIM15.DBTask.TaskFields.Importance)
                Case 0
                    GetImportanceText = ResourceStrings.GetString(21235)
                Case 1
                    GetImportanceText = ResourceStrings.GetString(21236)
                Case 2
                    GetImportanceText = ResourceStrings.GetString(21237)
            End Select
        End Function

        Private Function GetStatusText(ByVal itemStatus As Integer, ByVal percentDone As Integer) As String
            If percentDone <> 100 Then
                Select Case itemStatus
                    Case 0
                        GetStatusText = ResourceStrings.GetString(22003)
                    Case 1
                        GetStatusText = ResourceStrings.GetString(22005)
                    Case 2
                        GetStatusText = ResourceStrings.GetString(22004)
                    Case 3
                        GetStatusText = ResourceStrings.GetString(22008)
                    Case 4
                        GetStatusText = ResourceStrings.GetString(22009)
                End Select
            Else
                GetStatusText = ResourceStrings.GetString(22004)
            End If
        End Function

        Private Function GetPercentText(ByVal itemStatus As Integer, ByVal percentDone As Integer) As String
            If Not itemStatus = 2 And percentDone < 100 Then
                Return CStr(Val(percentDone)) & "%"
            End If
            Return "100%"
        End Function

        Public Function GetTaskTooltip(ByVal Aid As Integer, Optional ByVal ok As Boolean = False) As String
            Dim tip As String
            Dim detail As String
            Dim reminderValue As Short
            Dim weekDays As String
            Dim Ttf As TaskListController = Class5.taskModule
            LoadChildren(Aid)

            If ok Then
                tip = ResourceStrings.GetString(21921) & ": " & Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.Subject) & vbCrLf
            End If
            tip = tip & ResourceStrings.GetString(21917) & ": " & GetImportanceText() & vbCrLf

            Dim parts As Object
            Dim count As Integer
            Dim interval As Short
            Dim easter As Date
            Dim dataformat As Date = CDate(Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.StartDate))
            Dim mask As Integer
            Dim created As Date

            If dataformat = Nothing Then
            Else
                Class5.AppendDelimited(tip, ResourceStrings.GetString(21905) & ": " & CStr(dataformat), vbCrLf, False)
            End If
            dataformat = CDate(Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.DueDate))
            If dataformat <> Nothing Then
                Class5.AppendDelimited(tip, ResourceStrings.GetString(21906) & ": " & CStr(dataformat), vbCrLf, False)
            End If

            If Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.Status) = 2 Then
                dataformat = CDate(Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.DateCompleted))
                If dataformat <> Nothing Then
                    Class5.AppendDelimited(tip, ResourceStrings.GetString(30207) & ": " & CStr(dataformat), vbCrLf, False)
                End If
            End If

            If Not ok Then
                If Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.RecurrenceType) > 0 Then
                    dataformat = CDate(Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.StartDate))
                    If dataformat <> Nothing Then
                    Else
                        created = CDate(GetFieldByCol(WinPIM15.DBTask.TaskFields.CreateTime))
                        dataformat = created.Date
                        Class5.AppendDelimited(tip, ResourceStrings.FormatString(30160, VB6.Format(dataformat, "long date"), "", ""), vbCrLf, False)
                    End If
                    interval = CShort(Val(Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.RecurrenceInterval)))
                    If interval <> 0 Then
                    Else
                        interval = 1
                    End If
                    Class5.LunarCalendar.DateNow = dataformat

                    If Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.RecurrenceEnd) <> New Date Then
                        tip = tip & vbCrLf & ResourceStrings.FormatString(30161, VB6.Format(Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.RecurrenceEnd), "long date"), "", "")
                    End If
                    tip = tip & vbCrLf & ResourceStrings.GetString(30162)

                    mask = CInt(Val(Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.RecurrenceDays)))
                    Select Case Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.RecurrenceType) - 1
                        Case 0
                            tip &= ResourceStrings.FormatString(30163, CStr(interval), ResourceStrings.GetString(21016), " ")
                        Case 1
                            Dim dayIndex As Short
                            For dayIndex = 0 To 6
                                If Class5.smethod_40(mask, dayIndex) Then
                                    weekDays = weekDays & WeekdayName(dayIndex + 1, False, FirstDayOfWeek.Monday) & ","
                                End If
                            Next
                            tip &= ResourceStrings.FormatString(30163, CStr(interval), ResourceStrings.GetString(21018), weekDays)
                            tip = Left(tip, Len(tip) - 1)
                        Case 2
                            Select Case mask
                                Case 0
                                    detail = ResourceStrings.FormatString(21210, ResourceStrings.OrdinalText(CShort(DateAndTime.Day(dataformat))), "", "")
                                Case 1
                                    detail = ResourceStrings.FormatString(21211, ResourceStrings.FormatString(21228, ResourceStrings.OrdinalText(Class5.common_0.WeekDayNumberInMonth(dataformat)), "", ""), WeekdayName(Weekday(dataformat, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday), "")
                                Case 2
                                    Class5.LunarCalendar.ChineseDateType = WinPIM15.Lunar.TypesOfChineseDate.FullChineseDate
                                    detail = ResourceStrings.FormatString(21229, Right(CStr(Class5.LunarCalendar.ChineseDate), 2), "", "")
                                Case 3
                                    detail = ResourceStrings.FormatString(21211, ResourceStrings.GetString(20311), WeekdayName(Weekday(dataformat, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday), "")
                                Case 4
                                    ' counted from the last day of the month
                                    detail = ResourceStrings.FormatString(21210, ResourceStrings.FormatString(21247, ResourceStrings.OrdinalText(CShort(Class5.common_0.DaysInMonth(dataformat, 0, 0) - DateAndTime.Day(dataformat) + 1)), "", ""), "", "")
                            End Select
                            tip &= ResourceStrings.FormatString(30163, CStr(interval), ResourceStrings.GetString(21019), detail)
                        Case 3
                            Select Case mask
                                Case 0
                                    detail = ResourceStrings.FormatString(21212, ResourceStrings.FormatString(21227, MonthName(Month(dataformat), False), CStr(DateAndTime.Day(dataformat)), ""), "", "")
                                Case 1
                                    detail = ResourceStrings.FormatString(21213, MonthName(Month(dataformat), False), ResourceStrings.FormatString(21228, ResourceStrings.OrdinalText(Class5.common_0.WeekDayNumberInMonth(dataformat)), "", ""), WeekdayName(Weekday(dataformat, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday))
                                Case 2
                                    Class5.LunarCalendar.ChineseDateType = WinPIM15.Lunar.TypesOfChineseDate.FullChineseDate
                                    detail = ResourceStrings.FormatString(21230, CStr(Class5.LunarCalendar.ChineseDate), "", "")
                                Case 3
                                    detail = ResourceStrings.FormatString(21213, MonthName(Month(dataformat), False), ResourceStrings.GetString(20311), WeekdayName(Weekday(dataformat, FirstDayOfWeek.Sunday), False, FirstDayOfWeek.Sunday))
                                Case 4
                                    easter = Class5.common_0.EasterDate(CShort(Year(dataformat)))
                                    If easter = dataformat Then
                                        detail = ResourceStrings.GetString(21238)
                                    ElseIf easter <= dataformat Then
                                        detail = ResourceStrings.FormatString(21240, CStr(DateDiff(DateInterval.Day, easter, dataformat)), "", "")
                                    Else
                                        detail = ResourceStrings.FormatString(21239, CStr(DateDiff(DateInterval.Day, dataformat, easter)), "", "")
                                    End If
                            End Select
                            tip &= ResourceStrings.FormatString(30163, CStr(interval), ResourceStrings.GetString(21020), detail)
                    End Select
                End If

                count = CInt(Val(Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.Reminder)))
                If count >= 0 Then
                    If tip = "" Then
                    Else
                        tip &= vbCrLf & vbCrLf
                    End If
                    If count <> 0 Then
                        reminderValue = CShort(count)
                        detail = ResourceStrings.GetString(21016)
                    End If
                    tip &= ResourceStrings.FormatString(30164, CStr(reminderValue), detail, "")
                    If Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.Location) <> "" Then
                        tip = tip & vbCrLf & ResourceStrings.FormatString(30165, CStr(Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.Location)), "", "")
                    End If
                End If

                If Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.Attachments) <> "" Then
                    detail = CStr(Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.Attachments))
                    parts = Split(detail, "?")
                    If tip = "" Then
                    Else
                        tip &= vbCrLf & vbCrLf
                    End If
                    tip = tip & ResourceStrings.GetString(21243) & " (" & CStr(UBound(parts) + 1) & "):"
                    tip = tip & vbCrLf & Class5.common_0.GetAttachInfo(detail)
                End If
            End If

            tip = tip & vbCrLf & vbCrLf & ResourceStrings.GetString(22002) & ": " & _
                GetStatusText(CInt(Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.Status)), CInt(Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.Complete))) & " " & _
                GetPercentText(CInt(Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.Status)), CInt(Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.Complete)))

            If Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.Contacts) <> "" Then
                If tip <> "" Then
                    tip &= vbCrLf & vbCrLf
                End If
                tip = tip & ResourceStrings.GetString(30110) & ": " & Class5.dbcontact_0.GetContactsFromID(CStr(Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.Contacts)), ", ", False, False)
            End If

            If Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.ReadAccess) <> Class5.string_4 Then
                tip = tip & vbCrLf & vbCrLf & ResourceStrings.GetString(30074) & ": " & Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.ReadAccess)
            End If

            If Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.Body) <> "" Then
                If tip = "" Then
                Else
                    tip &= vbCrLf & vbCrLf
                End If
                tip &= Left(CStr(Ttf.GetFieldByCol(WinPIM15.DBTask.TaskFields.Body)), 200)
                tip = Class5.common_0.GetFormattedTips(tip)
            End If

            If tip <> "" Then
            Else
                tip = " "
            End If
            GetTaskTooltip = tip
            Ttf = Nothing
        End Function

        Public Property CategoryFilter() As String
            Get
                CategoryFilter = sfield
            End Get
            Set(ByVal Value As String)
                If Value <> "" Then
                    If DirectCast(Class5.dbtask_0, WinPIM15.DBDirect).Categories = "" Then
                        Value = ""
                    End If
                End If
                sfield = Value
            End Set
        End Property

        Public Property UserFilter() As String
            Get
                UserFilter = swhere
            End Get
            Set(ByVal Value As String)
                If Value <> "" Then
                    If UBound(Class5.GetUserList(True, False)) = 0 Then
                        Value = ""
                    End If
                End If
                swhere = Value
            End Set
        End Property

        Public Property SortKey() As SortField
            Get
                SortKey = SFD
            End Get
            Set(ByVal Value As SortField)
                SFD = Value
            End Set
        End Property

        Public ReadOnly Property IsCompleted(Optional ByVal index As Integer = -1) As Boolean
            Get
                If My.Forms.frmMain.lvTask.Items.Count() = 0 Then Exit Property
                If index = -1 Then
                    If Not My.Forms.frmMain.lvTask.FocusedItem Is Nothing Then
                        index = My.Forms.frmMain.lvTask.FocusedItem.Index
                    Else
                        Exit Property
                    End If
                End If
                Dim j As Short
                j = GetCheckSubItemIndex()
                If j = 0 Then
                ElseIf My.Forms.frmMain.lvTask.Items(index).SubItems(j).Text = Chr(1) & "CHECK_1" Then
                    IsCompleted = True
                End If
            End Get
        End Property

        Public Sub DeleteTask(ByVal BodyID As Integer)
            Dim iY As WinPIM15.DBTask.Item
            iY = New WinPIM15.DBTask.Item(CStr(BodyID))
            Dim parentTaskId As Integer = iY.Parent
            Dim CTR As SortableListView
            CTR = My.Forms.frmMain.lvTask
            If Not ParentKeys.Contains("C_" & CStr(parentTaskId)) Then
                ParentKeys.Add("", "C_" & CStr(parentTaskId))
            End If
            Dim oldParentId As Integer
            Dim itemIndex As Integer

            itemIndex = CTR.Items("Task_" & CStr(BodyID)).Index
            oldParentId = GetParentTaskId(CShort(itemIndex))
            CountChildren(CShort(itemIndex))
            RemoveItemWithChildren(itemIndex)

            CTR.BeginUpdate()
            CTR.Items.RemoveAt(itemIndex)
            CTR.EndUpdate()

            Dim level As Integer
            Dim insertAt As Integer = FindLastChildIndex(parentTaskId) + 1
            If insertAt > 1 Or parentTaskId = 0 Then
                InsertTaskItem(iY, BodyID, CShort(insertAt), False)
            Else
                ShowChildren(parentTaskId, True)
            End If

            If oldParentId > 0 Then
                itemIndex = CTR.Items("Task_" & CStr(oldParentId)).Index
                If CountChildren(CShort(itemIndex)) = 0 Then
                    GetItemState(itemIndex, level)
                    SetItemState(itemIndex, level, ExpandState.None)
                    If ParentKeys.Contains("C_" & CStr(oldParentId)) Then
                        ParentKeys.Remove("C_" & CStr(oldParentId))
                    End If
                End If
            End If
            CTR = Nothing
        End Sub

        Public Sub MoveTask(ByVal base1 As Integer, ByVal base2 As Integer)
            Dim ss As SortableListView
            ss = My.Forms.frmMain.lvTask

            Dim sss As Integer
            sss = ss.Items("Task_" & CStr(base1)).Index
            ss.BeginUpdate()
            ss.Items.RemoveAt(sss)
            ss.EndUpdate()
            Dim abc As WinPIM15.DBTask.Item = New WinPIM15.DBTask.Item(CStr(base1))
            InsertTaskItem(abc, base1, CShort(base2), False)
            ss = Nothing
        End Sub

        Public Sub RemoveTasks(ByVal ID As String)
            Dim parentTaskId As Integer, level As Integer
            On Error Resume Next
            Dim lvID As SortableListView
            Dim ids() As String
            ids = Split(ID, ",")

            My.Forms.frmMain.lvTask.BeginUpdate()
            For i As Integer = 0 To ids.Length - 1
                lvID = My.Forms.frmMain.lvTask
                Dim itemIndex As Integer
                If lvID.Items.ContainsKey("Task_" & ids(i)) Then
                    itemIndex = lvID.Items("Task_" & ids(i)).Index
                    parentTaskId = GetParentTaskId(CShort(itemIndex))
                    RemoveItemWithChildren(itemIndex)
                    lvID.Items.RemoveAt(itemIndex)
                End If
                If parentTaskId > 0 Then
                Else
                    ChildDelete(CInt(ids(i)))
                    GoTo nextemail
                End If
                itemIndex = lvID.Items("Task_" & CStr(parentTaskId)).Index

                If CountChildren(CShort(itemIndex)) <> 0 Then
                Else
                    GetItemState(itemIndex, level)
                    SetItemState(itemIndex, level, ExpandState.None)
                    If ParentKeys.Contains("C_" & CStr(parentTaskId)) Then
                        ParentKeys.Remove("C_" & CStr(parentTaskId))
                    End If
                End If
nextemail:
                lvID = Nothing
            Next
            My.Forms.frmMain.lvTask.EndUpdate()
        End Sub

        Public Sub AppendFilters(ByRef where As String)
            Dim sql As String
            If sfield <> "" Then
                sql = Class5.GetCategorySql(sfield, Class5.dbtask_0)
                If sql <> "" Then
                    where = where & " and (" & sql & ")"
                End If
            End If

            If swhere = "" Then
            Else
                Dim users As Object
                Dim names As String = ""
                Dim i As Short
                sql = ""
                users = Split(swhere, ",")
                For i = 1 To UBound(users) - 1
                    If users(i) <> "" Then
                        Class5.AppendDelimited(names, users(i), ",", False)
                    End If
                Next
                If names <> "" Then
                    Dim userIds As String
                    userIds = DirectCast(Class5.dbtask_0, WinPIM15.DBDirect).Query("select ROWID from users where name in ('" & Replace(Replace(names, "'", "''"), ",", "','") & "')")
                    users = Split(userIds, vbNullChar)
                    For i = 0 To UBound(users)
                        If sql <> "" Then
                            sql &= " or "
                        End If
                        sql = sql & "Creator='" & users(i) & "' or instr(ModifyAccess,'," & users(i) & ",') or instr(ReadAccess,'," & users(i) & ",')"
                    Next
                End If
                If sql <> "" Then
                    where = where & " and (" & sql & ")"
                End If
            End If
        End Sub

        Public Sub ShowTask(ByVal taskId As Integer, Optional ByVal asNew As Boolean = False)
            Class5.dbtask_0.Show(taskId, asNew)
        End Sub

        Public Sub LoadCalendarTasks(ByVal daat As Date, ByVal days As Short)
            Dim visited As String
            Dim childIds As String
            Dim excluded As String
            ReDim calendarEntries(-1)

            If CBool(Class5.smethod_86("Calendar", "ShowTasksInCalendar", CStr(1))) And Not Class5.HideTasks Then
                Load_Tmp_Col()
                Dim showDone As Boolean = CBool(Class5.smethod_86("Calendar", "ShowDoneTasksInCalendar", CStr(1)))
                Dim fromDate As String = Class5.FormatDbDate(daat, False)
                Dim toDate As String
                toDate = Class5.FormatDbDate(daat.AddDays(days), False)
                Class5.GetChildFolders(0, excluded, True, Nothing)
                Dim where As String

                If excluded <> "" Then
                    where = "(length(DeletedTime)=0 and Parent not in (" & excluded & "))"
                Else
                    where = "length(DeletedTime)=0"
                End If

                If Not showDone Then
                    If Not showDone Then
                        where = where & " and (Status<>'2' and not (End<'1900-01-01' and Start<'1900-01-01') and (Start <= '" & toDate & "' or End <= '" & toDate & "'))"
                    Else
                        where = where & " and (Status='2' and DateCompleted between '" & fromDate & "' and '" & toDate & "')"
                    End If
                Else
                    where = where & " and (Status<>'2' and not (End<'1900-01-01' and Start<'1900-01-01') and (Start <= '" & toDate & "' or End <= '" & toDate & "')"
                    where = where & " or Status='2' and DateCompleted between '" & fromDate & "' and '" & toDate & "')"
                End If

                Dim filter As String
                filter = Class5.calendarModule.CategoryFilter
                If filter <> "" Then
                    Dim sql As String = Class5.GetCategorySql(filter, Class5.dbtask_0)
                    If sql = "" Then
                        where &= " and ROWID<0"
                    Else
                        where = where & " and (" & sql & ")"
                    End If
                End If

                Dim tasks As String
                If Class5.UseQueryJoin Then
                    Dim query As String
                    Dim results() As String
                    query = CStr(Class5.MySetHead) & vbTab & "select * from [main] where " & where
                    query = query & vbCr & CStr(Class5.MySetHead) & vbTab & "select * from main where DeletedTime='' and ROWID in (select Parent from main where Parent<>0 and DeletedTime='')"
                    results = Class5.common_0.QueryJoin(query)
                    tasks = results(0)
                    childIds = results(1)
                Else
                    tasks = DirectCast(Class5.dbtask_0, WinPIM15.DBDirect).Query("select * from [main] where " & where)
                    If tasks = "" Then
                        tasks = " "
                    End If
                End If

                BuildCalendarEntries(tasks, CBool(Class5.smethod_86("Calendar", "ShowInStart", CStr(0))))
                LoadParentKeys(childIds)

                Dim i As Short
                Dim parentTaskId As Integer
                For i = 0 To UBound(calendarEntries)
                    With calendarEntries(i)
                        LoadChildren(.TaskId)
                        parentTaskId = CInt(GetFieldByCol(WinPIM15.DBTask.TaskFields.Parent))
                        If parentTaskId > 0 Then
                            ' hide the task when one of its parents is deleted or done
                            Do While parentTaskId <> 0
                                If Not ParentKeys.Contains("C_" & CStr(parentTaskId)) OrElse InStr(visited, "," & CStr(parentTaskId) & ",") <> 0 Then
                                    Exit Do
                                End If
                                visited = visited & "," & CStr(parentTaskId) & ","
                                LoadChildren(parentTaskId)
                                If GetFieldByCol(WinPIM15.DBTask.TaskFields.DeletedTime) <> New Date Then
                                    .TaskId = 0
                                    .Date = Nothing
                                    Exit Do
                                End If
                                If Not showDone AndAlso Val(GetFieldByCol(WinPIM15.DBTask.TaskFields.Status)) = 2 Then
                                    .TaskId = 0
                                    .Date = Nothing
                                    Exit Do
                                End If
                                parentTaskId = CInt(GetFieldByCol(WinPIM15.DBTask.TaskFields.Parent))
                            Loop
                        End If
                    End With
                Next
            End If
        End Sub

        Public Function GetTaskIdsForDate(ByVal onDate As Date) As String
            Dim ids As String
            Dim i As Short
            For i = 0 To UBound(calendarEntries)
                With calendarEntries(i)
                    If .Date = onDate Then
                        If ids <> "" Then
                            ids &= ","
                        End If
                        ids = ids & "T_" & CStr(.TaskId)
                    End If
                End With
            Next
            GetTaskIdsForDate = ids
        End Function

        Private Sub BuildCalendarEntries(ByRef tasks As String, ByVal showInStart As Boolean)
            Load_Task("", tasks)
            ReDim Preserve calendarEntries(temtask.Count - 1)
            Dim i As Short
            For i = 1 To temtask.Count
                Var_List_Temp = DirectCast(temtask(i), String())
                Dim startDate As Date = CDate(GetFieldByCol(WinPIM15.DBTask.TaskFields.StartDate))
                Dim entryDate As Date
                Dim endDate As Date = CDate(GetFieldByCol(WinPIM15.DBTask.TaskFields.DueDate))
                If GetFieldByCol(WinPIM15.DBTask.TaskFields.Status) = 2 Then
                    entryDate = CDate(GetFieldByCol(WinPIM15.DBTask.TaskFields.DateCompleted))
                ElseIf Not showInStart Then
                    If endDate <> Nothing Then
                        If endDate >= Today Then
                            entryDate = endDate
                        Else
                            entryDate = Today
                        End If
                    ElseIf startDate >= Today Then
                        entryDate = startDate
                    Else
                        entryDate = Today
                    End If
                ElseIf startDate = Nothing Then
                    If endDate < Today Then
                        entryDate = Today
                    Else
                        entryDate = endDate
                    End If
                ElseIf startDate < Today Then
                    entryDate = Today
                Else
                    entryDate = startDate
                End If
                calendarEntries(i - 1).Date = entryDate
                calendarEntries(i - 1).TaskId = CInt(GetFieldByCol(WinPIM15.DBTask.TaskFields.ID))
            Next
        End Sub

        Private Sub Load_Task(ByVal ids As String, Optional ByRef records As String = "")
            If records <> "" Then
                records = records.Trim
            Else
                records = DirectCast(Class5.dbtask_0, WinPIM15.DBDirect).Query("select * from [main] where ROWID in ('" & Replace(ids, "'", "''") & "')")
            End If

            If records = "" Then
            Else
                Dim fields() As String
                Dim rows() As String = Split(records, vbNullChar)
                Dim i As Short
                For i = 0 To UBound(rows)
                    fields = Split(rows(i), Chr(1))
                    If temtask.Contains("C_" & fields(0)) Then
                        temtask.Remove("C_" & fields(0))
                    End If
                    temtask.Add(fields, "C_" & fields(0))
                Next
            End If
        End Sub

        Private Sub ClearCalendarEntries()
            ReDim calendarEntries(-1)
            temtask.Clear()
        End Sub

        Public Sub New()
            temtask = New Collection
            ParentKeys = New Collection
            ClearCalendarEntries()
        End Sub

        Public Sub CreateTasksFromData(ByRef data As Object)
            Dim bytes() As Byte = data.GetData(2352)
            Dim text As String = System.Text.Encoding.Default.GetString(bytes)
            Dim rows As Object = Split(text, vbNullChar)
            Dim i As Short
            For i = 0 To UBound(rows)
                Dim fields As Object = Split(rows(i), Chr(1))
                Class5.dbtask_0.NewWindow(fields(1), fields(0), fields(2), 0, fields(3), #12:00:00 PM#, False)
            Next
        End Sub

        Public Sub OpenFocusedItem(Optional ByVal ids As String = "")
            Dim records As String
            If ids = "" Then
                records = Class5.GetSelectedIds(My.Forms.frmMain.lvTask, "")
            Else
                records = ids
            End If
            Dim i As Short
            Dim rows() As String
            Dim fields() As String
            Dim MyCol As New Collection
            Dim index As Short

            If My.Forms.frmMain.lvTask.FocusedItem.Name Like "Mail_*" Then
                Class5.mailModule.LoadChildren(CInt(My.Forms.frmMain.lvTask.FocusedItem.Tag))
                index = AddMailItem(CInt(My.Forms.frmMain.lvTask.FocusedItem.Tag))
                AddItemToList(index, 0, True)
            ElseIf Not My.Forms.frmMain.lvTask.FocusedItem.Name Like "Contact_*" Then
                Dim Strfields As String = "DateCompleted,End,Start,CREATETIME,ModifyTime,Importance,Status,Attachments,Complete,ROWID,Type,Style,Body,Contacts,Categories,Creator,MODIFIER,ModifyAccess,RecurrenceType,Subject,ReadAccess,Parent"
                records = DirectCast(Class5.dbtask_0, WinPIM15.DBDirect).Query("select " & Strfields & " from [main] where ROWID in ('" & Replace(Replace(records, "'", "''"), ",", "','") & "')")
                If records <> "" Then
                    rows = Split(records, vbNullChar)
                    If HasCategoriesColumn() Then Class5.ExtractFieldToCollection(rows, 13, MyCol)
                    For i = 0 To UBound(rows)
                        fields = Split(rows(i), Chr(1))
                        index = AddTaskRecord(fields, CInt(fields(21)), MyCol)
                        AddItemToList(index, 0, True)
                    Next
                End If
            Else
                Class5.contactModule.SelectTask(CInt(My.Forms.frmMain.lvTask.FocusedItem.Tag))
                index = AddContactItem(CInt(My.Forms.frmMain.lvTask.FocusedItem.Tag))
                AddItemToList(index, 0, True)
            End If
        End Sub

        Private Function HasCategoriesColumn() As Boolean
            Dim fid As Integer
            For i As Integer = 1 To My.Forms.frmMain.lvTask.Columns.Count - 1
                Class5.ParseItemId(My.Forms.frmMain.lvTask.Columns(i).Name, fid)
                If fid = SortField.Categories Then
                    Return True
                End If
            Next
            Return False
        End Function

        Public Function FindLastChildIndex(ByVal parentTaskId As Integer) As Integer
            Dim level As Integer
            If parentTaskId < 1 Then
                FindLastChildIndex = My.Forms.frmMain.lvTask.Items.Count - 1
            Else
                Dim index As Short = CShort(My.Forms.frmMain.lvTask.Items("Task_" & CStr(parentTaskId)).Index)
                Dim parentLevel As Integer
                Dim j As Short
                Dim state As ExpandState = GetItemState(index, level)
                parentLevel = level
                Select Case state
                    Case ExpandState.None
                        FindLastChildIndex = index
                    Case ExpandState.Expanded
                        For j = index + 1 To My.Forms.frmMain.lvTask.Items.Count - 1
                            state = GetItemState(j, level)
                            If level < parentLevel + 1 Then
                                If level = parentLevel Then Exit For
                            Else
                                FindLastChildIndex = j
                            End If
                        Next
                End Select
            End If
        End Function

        Public Function IsDescendantAt(ByVal index As Short, ByVal target As Integer) As Boolean
            Dim level As Integer
            Dim parentLevel As Integer = Class5.taskModule.GetItemLevel(index)
            Dim count As Integer = My.Forms.frmMain.lvTask.Items.Count
            For i As Integer = index + 1 To count - 1
                GetItemState(i, level)
                If level <= parentLevel Then Return False
                If i = target Then Return True
            Next
            Return False
        End Function

        Public Function HasChildren(Optional ByVal index As Short = 0) As Boolean
            If index = 0 AndAlso My.Forms.frmMain.lvTask.Items.Count > 0 Then
                index = CShort(My.Forms.frmMain.lvTask.FocusedItem.Index)
            End If
            If index <> 0 AndAlso GetItemLevel(index) > 0 Then
                HasChildren = True
            End If
        End Function

        Private Function GetItemLevel(ByVal index As Short) As Integer
            Dim level As Integer
            Dim state As ExpandState = GetItemState(index, level)
            GetItemLevel = level
        End Function

        Public Function GetParentTaskId(Optional ByVal index As Short = -1) As Integer
            Dim result As Integer = 0
            If index = -1 AndAlso My.Forms.frmMain.lvTask.FocusedItem IsNot Nothing Then
                index = CShort(My.Forms.frmMain.lvTask.FocusedItem.Index)
            End If
            If index > 0 Then
                Dim level As Integer = GetItemLevel(index)
                If level <> 0 Then
                    Dim j As Short
                    For j = index - 1 To 0 Step -1
                        If GetItemLevel(j) < level Then
                            result = CInt(My.Forms.frmMain.lvTask.Items(j).Tag)
                            Exit For
                        End If
                    Next
                End If
            End If
            Return result
        End Function

        Public Sub RemoveItemWithChildren(ByRef index As Integer)
            Dim level As Integer
            Dim childLevel As Integer
            Dim state As ExpandState = GetItemState(index, level)
            If state = ExpandState.None Then Exit Sub

            level = GetItemLevel(CShort(index))
            Cursor.Current = Cursors.WaitCursor
            SetItemState(index, level, ExpandState.Collapsed)
            Dim lastIndex As Integer = My.Forms.frmMain.lvTask.Items.Count - 1
            If index <> lastIndex Then
                My.Forms.frmMain.lvTask.BeginUpdate()
                Do
                    GetItemState(index + 1, childLevel)
                    If childLevel > level Then
                        My.Forms.frmMain.lvTask.Items.RemoveAt(index + 1)
                        lastIndex = lastIndex - 1
                    End If
                Loop While childLevel > level And index + 1 <= lastIndex
                My.Forms.frmMain.lvTask.EndUpdate()
            End If
        End Sub

        Public Function CountChildren(ByVal index As Short) As Short
            Dim level As Integer = GetItemLevel(index)
            Dim count As Integer = My.Forms.frmMain.lvTask.Items.Count
            Dim childCount As Short
            Dim childLevel As Integer
            For i As Integer = index + 1 To count - 1
                GetItemState(i, childLevel)
                If childLevel <= level Then Exit For
                childCount = CShort(childCount + 1)
            Next
            CountChildren = childCount
        End Function

        Public Function GetPreviousSiblingId(ByVal index As Integer) As Integer
            Dim level As Integer
            Dim itemLevel As Integer = GetItemLevel(CShort(index))
            If itemLevel <> 0 Then
                For j As Integer = index - 1 To 0 Step -1
                    GetItemState(j, level)
                    If level < itemLevel Then
                        Return CInt(My.Forms.frmMain.lvTask.Items(j).Tag)
                    End If
                Next
                Return 0
            End If
            Return 0
        End Function

        Public Function GetCheckSubItemIndex() As Short
            Return 1
        End Function

        Public Sub ShowAppointments(ByVal BodyID As String, ByVal time As Date)
            If BodyID <> "" Then
                Dim records As String
                Dim RS() As String

                records = DirectCast(Class5.dbtask_0, WinPIM15.DBDirect).Query("select Body,Contacts,Categories,Subject,UID" & _
                " from main where ROWID in ('" & Replace(Replace(BodyID, "'", "''"), ",", "','") & "')")
                RS = Split(records, vbNullChar)
                Dim I As Integer
                For I = 0 To UBound(RS)
                    Dim x() As String
                    x = Split(RS(I), Chr(1))
                    Class5.dbappointment_0.NewWindow(time, x(1), Date.MinValue, Date.MinValue, x(0), x(2), x(3), False, x(4))
                Next I
            End If
        End Sub

        ''' <summary>The task row at this list index shows as done (Not Item(-1): the focused row is open).</summary>
        Default Public ReadOnly Property Item(ByVal index As Integer) As Boolean
            Get
                Return IsCompleted(index)
            End Get
        End Property

        ''' <summary>A field of the task LoadChildren loaded: dates as Date, numbers as Integer, else text.</summary>
        Public Function GetFieldByCol(ByVal field As WinPIM15.DBTask.TaskFields) As Object
            If Var_List_Temp Is Nothing OrElse field > UBound(Var_List_Temp) Then Return ""
            Dim value As String = Var_List_Temp(field)
            Select Case field
                Case WinPIM15.DBTask.TaskFields.StartDate, WinPIM15.DBTask.TaskFields.DueDate, WinPIM15.DBTask.TaskFields.DateCompleted,
                     WinPIM15.DBTask.TaskFields.RecurrenceEnd, WinPIM15.DBTask.TaskFields.CreateTime, 26, WinPIM15.DBTask.TaskFields.DeletedTime
                    Return Class5.ParseDate(value)
                Case WinPIM15.DBTask.TaskFields.Reminder, WinPIM15.DBTask.TaskFields.Status, WinPIM15.DBTask.TaskFields.Complete,
                     WinPIM15.DBTask.TaskFields.Importance, WinPIM15.DBTask.TaskFields.Style, 14, WinPIM15.DBTask.TaskFields.RecurrenceType,
                     WinPIM15.DBTask.TaskFields.RecurrenceInterval, WinPIM15.DBTask.TaskFields.RecurrenceDays, 19, WinPIM15.DBTask.TaskFields.Parent
                    Return CInt(Val(value))
                Case Else
                    Return value
            End Select
        End Function

        ''' <summary>
        ''' Keeps a task row (the fields of the RefreshTasks select) in the list records, once per
        ''' task; returns its index.
        ''' </summary>
        Private Function AddTaskRecord(ByVal fields As Object, ByVal parentId As Integer, ByVal MyCol As Collection) As Short
            Dim I As Short
            Dim id As Integer = CInt(fields(9))
            If InStr(taskIdList, "," & CStr(id) & ",") <> 0 Then
                For j As Short = 1 To CShort(UBound(Arr_Item_Task))
                    If Arr_Item_Task(j).Kind < 3 And Arr_Item_Task(j).TaskId = id Then I = j : Exit For
                Next
            End If
            If I = 0 Then
                ReDim Preserve Arr_Item_Task(UBound(Arr_Item_Task) + 1)
                I = CShort(UBound(Arr_Item_Task))
                taskIdList = taskIdList & CStr(id) & ","
            End If
            With Arr_Item_Task(I)
                .Kind = 0
                .TaskId = id
                .ParentId = parentId
                .CompletedDate = Class5.ParseDate(fields(0))
                .DueDate = Class5.ParseDate(fields(1))
                .StartDate = Class5.ParseDate(fields(2))
                .CreatedDate = Class5.ParseDate(fields(3))
                .ModifiedDate = Class5.ParseDate(fields(4))
                .Priority = CShort(Val(fields(5)))
                .Status = CShort(Val(fields(6)))
                .Attachments = fields(7)
                .PercentComplete = CShort(Val(fields(8)))
                .Type = fields(10)
                .Style = fields(11)
                .ColorCode = CShort(Val(fields(11)))
                .Creator = fields(12)
                .Contacts = ""
                If MyCol.Count > 0 And fields(13) <> "" Then .Contacts = Class5.dbcontact_0.GetContactsFromID(fields(13), ", ", False, False)
                .Categories = fields(14)
                .Modifier = fields(16)
                .RecurrenceType = fields(18)
                .IsRepeating = Val(fields(18)) > 0
                .Subject = fields(19)
                .ReadAccess = fields(20)
                .HasChildren = ParentKeys.Contains("C_" & CStr(id))
            End With
            Return I
        End Function

        ''' <summary>A new row of the list for a kept task record, at the level of the list top.</summary>
        Private Function CreateListItem(ByVal index As Short, ByVal MyCol As Collection, ByVal isTopLevel As Boolean) As ListViewItem
            Dim oItem As New ListViewItem("")
            oItem.Name = "Task_" & CStr(Arr_Item_Task(index).TaskId)
            useBackColor = CBool(Class5.smethod_86("Task", "BackColor", CStr(True)))
            ShowRecord(index, oItem, False)
            If oItem.SubItems.Count > 1 Then SetItemState(oItem, IIf(isTopLevel, 0, 1), IIf(Arr_Item_Task(index).HasChildren, ExpandState.Collapsed, ExpandState.None))
            Return oItem
        End Function

        ''' <summary>Inserts the rows of tasks (a comma list of ids) from a list index on; bChilds refreshes rows already shown.</summary>
        Public Sub InsertTaskItem(ByVal taskIds As String, ByVal insertAt As Short, ByVal bChilds As Boolean)
            Dim Strfields As String = "DateCompleted,End,Start,CREATETIME,ModifyTime,Importance,Status,Attachments,Complete,ROWID,Type,Style,Body,Contacts,Categories,Creator,MODIFIER,ModifyAccess,RecurrenceType,Subject,ReadAccess,Parent"
            Dim records As String = DirectCast(Class5.dbtask_0, WinPIM15.DBDirect).Query("select " & Strfields & " from [main] where ROWID in ('" & Replace(Replace(taskIds, "'", "''"), ",", "','") & "') order by SortValue+0,ROWID")
            If records = "" Then Exit Sub
            Dim rows() As String = Split(records, vbNullChar)
            Dim MyCol As New Collection
            If HasCategoriesColumn() Then Class5.ExtractFieldToCollection(rows, 13, MyCol)
            For i As Integer = 0 To UBound(rows)
                Dim fields() As String = Split(rows(i), Chr(1))
                Dim parentId As Integer = CInt(Val(fields(21)))
                If Not My.Forms.frmMain.lvTask.Items.ContainsKey("Task_" & CStr(parentId)) Then parentId = 0
                AddItemToList(AddTaskRecord(fields, parentId, MyCol), CShort(insertAt + i), bChilds)
            Next
        End Sub

        Private Sub InsertTaskItem(ByVal item As WinPIM15.DBTask.Item, ByVal taskId As Integer, ByVal insertAt As Short, ByVal bChilds As Boolean)
            InsertTaskItem(CStr(taskId), insertAt, bChilds)
        End Sub

        ''' <summary>Shows the subtasks under a task row (expand), or takes them out of the list.</summary>
        Public Sub ShowChildren(ByVal parentTaskId As Integer, ByVal expand As Boolean)
            Dim lv As SortableListView = My.Forms.frmMain.lvTask
            If Not lv.Items.ContainsKey("Task_" & CStr(parentTaskId)) Then Exit Sub
            Dim index As Integer = lv.Items("Task_" & CStr(parentTaskId)).Index
            RemoveItemWithChildren(index)
            If Not expand Then Exit Sub
            Dim ids As String = DirectCast(Class5.dbtask_0, WinPIM15.DBDirect).Query("select ROWID from main where Parent=" & CStr(parentTaskId) & " and length(DeletedTime)=0")
            If ids <> "" Then InsertTaskItem(Replace(ids, vbNullChar, ","), CShort(index + 1), False)
        End Sub

        ''' <summary>Takes the shown subtasks of a task row out of the list.</summary>
        Public Sub ChildDelete(ByVal taskId As Integer)
            Dim lv As SortableListView = My.Forms.frmMain.lvTask
            If lv.Items.ContainsKey("Task_" & CStr(taskId)) Then RemoveItemWithChildren(lv.Items("Task_" & CStr(taskId)).Index)
        End Sub

        ''' <summary>Builds the columns of the task list: subject, done check, then Task\ListFields with Task\ColumnsWidth.</summary>
        Public Sub ResetColumns()
            Dim lv As SortableListView = My.Forms.frmMain.lvTask
            Dim keys() As String = Split("4,200," & Class5.smethod_86("Task", "ListFields", "11,6,2,9,22"), ",")
            Dim widths() As String = Split(Class5.smethod_86("Task", "ColumnsWidth", ""), ",")
            lv.Columns.Clear()
            For i As Integer = 0 To UBound(keys)
                Dim column As ColumnHeader = lv.Columns.Add("C_" & keys(i), GetColumnCaption(keys(i)), GetColumnWidth(keys(i)))
                If i <= UBound(widths) AndAlso Val(widths(i)) > 0 Then column.Width = CInt(Val(widths(i)))
                column.ImageKey = GetColKey(keys(i))
            Next
        End Sub

        ''' <summary>
        ''' Fills the task list with the top-level tasks of the task range around onDate (Task\Range:
        ''' 1 year, 2 month, 3 week) and of the checked states (Task\TaskStatusFilter), done tasks
        ''' left out with hideDone, then the flagged mails and contacts; keepFocus selects the focused task again.
        ''' </summary>
        Public Sub LoadTasks(ByVal onDate As Date, ByVal keepFocus As Boolean, ByVal hideDone As Boolean)
            Dim lv As SortableListView = My.Forms.frmMain.lvTask
            Dim focusedKey As String = ""
            If keepFocus AndAlso lv.FocusedItem IsNot Nothing Then focusedKey = lv.FocusedItem.Name
            Dim folders As String = ""
            Class5.GetChildFolders(0, folders, False, Nothing)
            Dim where As String = "Type<>9 and Parent in (0" & IIf(folders = "", "", "," & folders) & ")"
            Dim fromDate, toDate As Date
            Select Case CShort(Val(Class5.smethod_86("Task", "Range", "0")))
                Case 1
                    fromDate = DateSerial(Year(onDate), 1, 1)
                    toDate = DateSerial(Year(onDate), 12, 31)
                Case 2
                    fromDate = onDate.AddDays(-onDate.Day + 1)
                    toDate = fromDate.AddMonths(1).AddDays(-1)
                Case 3
                    fromDate = onDate.AddDays(-Weekday(onDate, FirstDayOfWeek.Sunday) + 1)
                    toDate = fromDate.AddDays(6)
            End Select
            If fromDate <> Nothing Then
                Dim a As String = Class5.FormatDbDate(fromDate, True)
                Dim b As String = Class5.FormatDbDate(toDate.AddDays(1), True)
                where = where & " and ((Start>='" & a & "' and Start<'" & b & "') or (End>='" & a & "' and End<'" & b & "'))"
            End If
            Dim statusFilter As Integer = CInt(Val(Class5.smethod_86("Task", "TaskStatusFilter", "255")))
            Dim states As String = ""
            For i As Integer = 0 To 4
                If Class5.smethod_40(statusFilter, i) And Not (hideDone And i = 2) Then Class5.AppendDelimited(states, CStr(i), ",", False)
            Next
            where = where & " and Status in (" & IIf(states = "", "-1", states) & ")"
            LoadParentKeys()
            RefreshTasks(where)
            ' The flagged mails and contacts (TaskTag) are listed after the tasks.
            Dim flagged As String = "select ROWID from main where length(DeletedTime)=0 and Type<>9 and TaskTag>0"
            For Each id As String In Split(Class5.dbmail_0.Query(flagged), vbNullChar)
                If id = "" Then Continue For
                Class5.mailModule.LoadChildren(CInt(id))
                AddItemToList(AddMailItem(CInt(id)))
            Next
            For Each id As String In Split(Class5.dbcontact_0.Query(flagged), vbNullChar)
                If id = "" Then Continue For
                Class5.contactModule.SelectTask(CInt(id))
                AddItemToList(AddContactItem(CInt(id)))
            Next
            UpdateSortImages()
            If focusedKey <> "" Then Class5.SelectListItem(lv, focusedKey)
        End Sub

        Public Enum SortField As Integer
            Priority = 11
            Status = 9
            PercentComplete = 10
            StartDate = 1
            DueDate = 2
            CompletedDate = 12
            Attachments = 6
            ModifiedDate = 25
            CreatedDate = 24
            Contacts = 3
            Subject = 4
            Categories = 8
            RecurrenceType = 22
        End Enum

        Private Structure CalendarEntry
            Dim [Date] As Date
            Dim TaskId As Integer
        End Structure

        Private Structure TaskRecord
            Dim Kind As Byte
            Dim TaskId As Integer
            Dim Priority As Short
            Dim Status As Short
            Dim PercentComplete As Short
            Dim StartDate As Date
            Dim DueDate As Date
            Dim CompletedDate As Date
            Dim Attachments As String
            Dim ModifiedDate As Date
            Dim CreatedDate As Date
            Dim HasChildren As Boolean
            Dim ParentId As Integer
            Dim ColorCode As Short
            Dim Creator As String
            Dim Categories As String
            Dim Contacts As String
            Dim RecurrenceType As String
            Dim ReadAccess As String
            Dim [Type] As String
            Dim Style As String
            Dim Modifier As String
            Dim IsRepeating As Boolean
            Dim Subject As String
            Dim HasAlarm As Boolean
        End Structure

        Public Enum ExpandState As Integer
            None = 0
            Collapsed = 1
            Expanded = 2
        End Enum
    End Class
End Namespace
