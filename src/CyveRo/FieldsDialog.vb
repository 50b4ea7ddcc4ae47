' Lets the user choose and order the list columns shown for the active module, then saves that
' choice. On load, every field the module offers goes into SourceList as an item tagged with its
' numeric field id. The fields that are currently selected are then moved into TargetList in their
' stored order. The Add, Remove, Up and Down buttons edit TargetList. OK writes TargetList's tags,
' in order, as a comma-separated id list to the module's settings or its database row, and sets
' Saved.
Option Strict Off
Option Explicit On
Namespace CyveRo
Friend Class FieldsDialog
    Private Const DialogId As Short = 101
    ''' <summary>
    ''' Set to True only by cmdOK just before closing, so a caller can tell OK from Cancel or
    ''' closing the window.
    ''' </summary>
    Public Saved As Boolean
    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        ' cmdAdd is a control array, and the button's index becomes the MoveItems mode: 0 moves
        ' only checked items, 1 moves every item.
        Dim index As Short = cmdAdd.GetIndex(eventSender)
        MoveItems(SourceList, TargetList, index)
    End Sub
    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
    Private Sub cmdDown_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDown.Click
        With TargetList
            If .SelectedItems.Count > 0 Then
                ' The last item cannot go lower.
                If .SelectedItems(0).Index <> .Items.Count - 1 Then
                    ' A copy is inserted two places on, after the next item, and then the original
                    ' is removed. For example, with the selected item at 1 the copy goes to 3,
                    ' removing index 1 leaves it at 2, and the old item 2 shifts up to 1.
                    ' SelectedItems(0) still refers to the original, because the copy is inserted
                    ' unselected.
                    Dim newItem As ListViewItem = .Items.Insert(.SelectedItems(0).Index + 2, .SelectedItems(0).Text)
                    newItem.Tag = .SelectedItems(0).Tag
                    newItem.Checked = .SelectedItems(0).Checked
                    .Items.RemoveAt(.SelectedItems(0).Index)
                    newItem.Selected = True
                End If
            End If
        End With
    End Sub
    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        Dim fieldList As String
        Dim i As Short

        ' Joins the tags in the order they appear, so items tagged 11, 6 and 2 give "11,6,2". An
        ' empty TargetList gives an empty string.
        For i = 0 To TargetList.Items.Count - 1
            If fieldList <> "" Then fieldList = fieldList & ","
            fieldList = fieldList & TargetList.Items.Item(i).Tag
        Next i
        Select Case AppState.ActiveModule
            Case 9
                AppState.WriteSetting("Task", "ListFields", fieldList)
                ' The stored column widths are cleared together with the new field list before the
                ' view's columns are reset and the view is refilled.
                AppState.WriteSetting("Task", "ColumnsWidth", "")
                AppState.TaskView.ResetColumns()
                AppState.TaskView.FillTree(MainForm.tvTask, False)
            Case 11
                ' This uses the same "S_*" node-name test as the load code, so the Diary keys are
                ' written only when they were the ones read.
                If MainForm.tvInfo.SelectedNode.Name Like "S_*" Then
                    AppState.WriteSetting("Memo", "DiaryListFields", fieldList)
                    AppState.WriteSetting("Memo", "DiaryColumnsWidth", "")
                Else
                    AppState.WriteSetting("Memo", "ListFields", fieldList)
                    AppState.WriteSetting("Memo", "ColumnsWidth", "")
                End If
                AppState.MemoView.ResetColumns()
                AppState.WriteSetting("Memo", "SelectedNodeKey", MainForm.tvInfo.SelectedNode.Name)
                MainForm.RefreshMemoList()
            Case 13
                ' For module 13 the list is not written to settings. It is stored in the CC column
                ' of the main row whose rowid is the selected mail node's Tag.
                CType(AppState.Database, CyveRo16.DBDirect).Execute("update main set CC='" & fieldList & "' where rowid=" & MainForm.tvMail.SelectedNode.Tag, True)
        End Select
        Me.Saved = True
        Me.Close()
    End Sub
    Private Sub cmdUP_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUP.Click
        With TargetList
            If .SelectedItems.Count > 0 Then
                If .SelectedItems(0).Index > 0 Then
                    ' Inserting one place above pushes the original from index i to i+1. RemoveAt
                    ' reads the original's index again after the insert, so it removes the
                    ' original and not the copy.
                    Dim newItem As ListViewItem = .Items.Insert(.SelectedItems(0).Index - 1, .SelectedItems(0).Text)
                    newItem.Tag = .SelectedItems(0).Tag
                    newItem.Checked = .SelectedItems(0).Checked
                    .Items.RemoveAt(.SelectedItems(0).Index)
                    newItem.Selected = True
                End If
            End If
        End With
    End Sub
    Private Sub frmFields_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim fieldId As Integer
        AppState.MhtBuilder.ResourceLoadFormStrings(Me)
        Me.Icon = Nothing
        ' Columns are sized to their headers before any items exist; FitColumns runs again after
        ' the lists are filled.
        Me.SourceList.Columns.Item(0).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
        Me.TargetList.Columns.Item(0).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
        Dim i As Short
        Dim j As Short
        Dim fieldText As String
        Dim fields As Object
        Select Case AppState.ActiveModule
            Case 9
                AddField(ResourceStrings.GetText(21917), 11)
                AddField(ResourceStrings.GetText(21243), 6)
                AddField(ResourceStrings.GetText(22002), 9)
                AddField("%", 10)
                AddField(ResourceStrings.GetText(21905), 1)
                AddField(ResourceStrings.GetText(21906), 2)
                AddField(ResourceStrings.GetText(30207), 12)
                AddField(ResourceStrings.GetText(30110), 8)
                AddField(ResourceStrings.GetText(21950), 22)
                AddField(ResourceStrings.GetText(21929), 25)
                AddField(ResourceStrings.GetText(30037), 24)
                AddField(ResourceStrings.GetText(30074), 26)
                AddField(ResourceStrings.GetText(30077), 27)
                AddField(ResourceStrings.GetText(33405), 28)
                AddField(ResourceStrings.GetText(33406), 29)
                ' The stored ids are matched one at a time, so TargetList follows the order in the
                ' setting. Ids with no matching item are skipped. Non-numeric text gives Val 0,
                ' and no item here is tagged 0. A repeated id finds nothing the second time,
                ' because its item has already left SourceList.
                fieldText = AppState.ReadSetting("Task", "ListFields", "11,6,2,9,22")
                fields = Split(fieldText, ",")
                For j = 0 To UBound(fields)
                    For i = 0 To SourceList.Items.Count - 1
                        ' With Option Strict Off, the Short tag is compared loosely with the
                        ' numeric value of the string taken from the setting.
                        If SourceList.Items.Item(i).Tag = Val(fields(j)) Then
                            Me.SourceList.Items.Item(i).Checked = True
                            ' Only this one item is checked, so mode 0 moves just that item to the
                            ' end of TargetList. Exit For is needed because SourceList has just
                            ' shrunk.
                            Me.MoveItems(Me.SourceList, Me.TargetList, 0)
                            Exit For
                        End If
                    Next
                Next j
                ' This runs after the stored fields have moved, so it only takes these ids out of
                ' SourceList. If any of them are already in TargetList, they stay there.
                Me.RemoveFields("26,27,28,29")
            Case 11
                AddField(ResourceStrings.GetText(33028), 21)
                AddField(ResourceStrings.GetText(33033), 20)
                AddField(ResourceStrings.GetText(30110), 22)
                AddField(ResourceStrings.GetText(21929), 14)
                AddField(ResourceStrings.GetText(30037), 13)
                AddField(ResourceStrings.GetText(30074), 15)
                AddField(ResourceStrings.GetText(30077), 16)
                AddField(ResourceStrings.GetText(33405), 17)
                AddField(ResourceStrings.GetText(33406), 18)
                If MainForm.tvInfo.SelectedNode.Name Like "S_*" Then
                    fieldText = AppState.ReadSetting("Memo", "DiaryListFields", "21,20")
                Else
                    fieldText = AppState.ReadSetting("Memo", "ListFields", "14,13")
                End If
                fields = Split(fieldText, ",")
                For j = 0 To UBound(fields)
                    For i = 0 To SourceList.Items.Count - 1
                        If SourceList.Items.Item(i).Tag = Val(fields(j)) Then
                            Me.SourceList.Items.Item(i).Checked = True
                            Me.MoveItems(Me.SourceList, Me.TargetList, 0)
                            Exit For
                        End If
                    Next
                Next j
                Me.RemoveFields("15,16,17,18")
            Case 13
                AddField(ResourceStrings.GetText(21917), 9)
                AddField(ResourceStrings.GetText(21243), 8)
                AddField(ResourceStrings.GetText(33007), 1)
                AddField(ResourceStrings.GetText(33008), 2)
                AddField(ResourceStrings.GetText(21921), 5)
                AddField(ResourceStrings.GetText(33017), 23)
                AddField(ResourceStrings.GetText(33010), 10)
                AddField(ResourceStrings.GetText(32001), 11)
                AddField(ResourceStrings.GetText(21950), 20)
                AddField(ResourceStrings.GetText(32084), 16)
                AddField(ResourceStrings.GetText(32019), 15)
                AddField(ResourceStrings.GetText(30037), 22)
                AddField(ResourceStrings.GetText(33405), 26)
                AddField(ResourceStrings.GetText(33406), 27)
                AddField(ResourceStrings.GetText(33025), 6)
                ' For this module the current choice is read from the mail list view's columns,
                ' not from a setting. Each column name is mapped to a field id and matched against
                ' the tags, and the column order sets the TargetList order.
                For j = 0 To MainForm.lvMail.Columns.Count - 1
                    AppState.GetFieldId(MainForm.lvMail.Columns(j).Name, fieldId)
                    For i = 0 To SourceList.Items.Count - 1
                        If SourceList.Items.Item(i).Tag = fieldId Then
                            Me.SourceList.Items.Item(i).Checked = True
                            Me.MoveItems(Me.SourceList, Me.TargetList, 0)
                            Exit For
                        End If
                    Next
                Next j
                Me.RemoveFields("26,27")
        End Select
        AppState.FitColumns(Me.SourceList)
        AppState.FitColumns(Me.TargetList)
    End Sub
    Private Sub RemoveFields(ByVal fieldList As String)
        Dim i As Integer
        ' Does nothing when LimitedMode returns 0.
        If AppState.LimitedMode() = 0 Then Exit Sub
        ' Adding commas around both the list and the tag makes the search match whole ids only.
        ' For example, tag 2 looks for ",2," and does not match inside ",22,".
        fieldList = "," & fieldList & ","
        ' Goes backwards so that RemoveAt does not shift items that have not been checked yet.
        For i = Me.SourceList.Items.Count - 1 To 0 Step -1
            If (fieldList.IndexOf("," & Me.SourceList.Items.Item(i).Tag & ",") >= 0) Then Me.SourceList.Items.RemoveAt(i)
        Next i
    End Sub
    Private Sub AddField(ByVal caption As String, ByVal fieldId As Short)
        With SourceList
            .Items.Add(caption)
            ' The tag holds the field id, and cmdOK writes it back out.
            .Items.Item(.Items.Count - 1).Tag = fieldId
        End With
    End Sub
    Private Sub MoveItems(ByRef fromList As System.Windows.Forms.ListView, ByRef toList As System.Windows.Forms.ListView, ByVal mode As Short)
        Dim i As Short
        With fromList
            Select Case mode
                Case 0
                    ' Goes backwards so removals leave earlier indexes valid. As a result, several
                    ' checked items arrive in toList in reverse order. Only Text and Tag are
                    ' copied, so moved items arrive unchecked.
                    For i = .Items.Count - 1 To 0 Step -1
                        If .Items.Item(i).Checked Then
                            toList.Items.Add(.Items.Item(i).Text)
                            toList.Items.Item(toList.Items.Count - 1).Tag = .Items.Item(i).Tag
                            .Items.RemoveAt(i)
                        End If
                    Next i
                Case 1
                    ' Copies every item in order, then empties the source list. A mode other than
                    ' 0 or 1 moves nothing.
                    For i = 0 To .Items.Count - 1
                        toList.Items.Add(.Items.Item(i).Text)
                        toList.Items.Item(toList.Items.Count - 1).Tag = .Items.Item(i).Tag
                    Next i
                    .Items.Clear()
            End Select
        End With
    End Sub
    Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
        ' The Remove button's index picks the MoveItems mode just as Add's does, with the two
        ' lists swapped.
        Dim index As Short = cmdRemove.GetIndex(eventSender)
        MoveItems(TargetList, SourceList, index)
    End Sub
End Class
End Namespace
