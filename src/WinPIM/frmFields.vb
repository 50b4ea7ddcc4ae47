' Lets the user choose and order the fields shown as list columns for the current view, using two
' list views: lstSource holds the fields not shown and lstDesc the shown ones in display order. On
' load, Class5.CurrentView (9, 11 or 13) picks a fixed set of labelled fields, each tagged with a
' numeric code, and the current selection is moved across in its stored order. Add and Remove move
' items between the lists, Up and Down reorder lstDesc, and OK joins lstDesc's codes into a comma
' list and stores it for that view before closing.
Imports Microsoft.VisualBasic.Compatibility
Namespace WinPIM
Friend Class frmFields
	Inherits System.Windows.Forms.Form
	
    Const c_FormValue As Short = 101
	''' <summary>
	''' Set True only by the OK handler, just before the form closes; Cancel leaves it unchanged.
	''' </summary>
	Public bool_0 As Boolean
    Private Sub cmdAdd_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd.Click
        ' cmdAdd is a control array whose button index becomes the MoveItems mode, so index 0
        ' moves only checked items and 1 moves every item.
        Dim index As Short = cmdAdd.GetIndex(sender)
        MoveItems(lstSource, lstDesc, index)
    End Sub
    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub
	Private Sub cmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDown.Click
		With lstDesc
			If .SelectedItems.Count > 0 Then
				' The item is already last, so there is nowhere to move it.
				If .SelectedItems(0).Index = .Items.Count - 1 Then Exit Sub
                ' Inserting at Index+1 would leave the copy right after the original and change
                ' nothing, so the copy goes one further; after the original is removed it lands
                ' one place down. For example, an item at 2 is copied to 4, the original at 2 is
                ' removed, and the copy ends at 3.
                Dim li_New As ListViewItem = .Items.Insert(.SelectedItems(0).Index + 2, .SelectedItems(0).Text)
                li_New.Tag = .SelectedItems(0).Tag
                li_New.Checked = .SelectedItems(0).Checked
				' SelectedItems(0) is still the original here because the copy is only selected
				' afterwards.
				.Items.RemoveAt(.SelectedItems(0).Index)
				li_New.Selected = True
			End If
		End With
	End Sub
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim li_Item As Short = 0
        Dim strList As String
        For li_Item = 0 To lstDesc.Items.Count - 1
            ' strList starts as Nothing, which VB compares equal to "", so no leading comma is
            ' added; an empty lstDesc stores an empty string.
            If strList <> "" Then
                strList = strList & ","
            End If
            strList = strList & lstDesc.Items(li_Item).Tag
        Next
        ' Any other view stores nothing, but bool_0 is still set and the form closes.
        Select Case Class5.CurrentView
            Case 9
                Class5.smethod_87("Task", "ListFields", strList)
                ' The stored column widths are emptied along with the new field list, then the
                ' task columns are reset and tasks are reloaded for frmMain.dateTime_0.
                Class5.smethod_87("Task", "ColumnsWidth", "")
                Class5.taskModule.ResetColumns()
                Class5.taskModule.LoadTasks(My.Forms.frmMain.dateTime_0, False, False)
            Case 11
                ' Nodes whose name starts with "S_" use the diary keys and all other nodes use the
                ' memo keys, matching the same test in Load so both read and write the same
                ' setting.
                If My.Forms.frmMain.tvInfo.SelectedNode.Name Like "S_*" Then
                    Class5.smethod_87("Memo", "DiaryListFields", strList)
                    Class5.smethod_87("Memo", "DiaryColumnsWidth", "")
                Else
                    Class5.smethod_87("Memo", "ListFields", strList)
                    Class5.smethod_87("Memo", "ColumnsWidth", "")
                End If
                Class5.noteModule.ResetColumns()
                Class5.smethod_87("Memo", "SelectedNodeKey", My.Forms.frmMain.tvInfo.SelectedNode.Name)
                My.Forms.frmMain.method_203()
            Case 13
                ' For mail, the list is written to the CC column of the main row whose rowid is
                ' the selected tvMail node's Tag, not to a setting.
                Class5.dbmail_0.Execute("update main set CC='" & strList & "' where rowid=" & My.Forms.frmMain.tvMail.SelectedNode.Tag, True)
        End Select
        bool_0 = True
        Me.Close()
    End Sub
	Private Sub cmdUP_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUP.Click
		With lstDesc
			If .SelectedItems.Count > 0 Then
				If .SelectedItems(0).Index > 0 Then
                    ' Inserting above shifts the original down one, and SelectedItems(0).Index
                    ' then reports that new position, so the following RemoveAt removes the
                    ' original. For example, an item at 2 is copied to 1, the original moves to 3
                    ' and is removed there.
                    Dim li_New As ListViewItem = .Items.Insert(.SelectedItems(0).Index - 1, .SelectedItems(0).Text)
                    li_New.Tag = .SelectedItems(0).Tag
                    li_New.Checked = .SelectedItems(0).Checked
					.Items.RemoveAt(.SelectedItems(0).Index)
					li_New.Selected = True
				End If
			End If
		End With
	End Sub

    Private Sub frmFields_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim intField As Integer
        Class5.common_0.ResourceLoadFormStrings(Me)
        Me.Icon = Nothing
        ' Column widths start at header size and are fitted to the content once the lists are
        ' filled.
        lstSource.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
        lstDesc.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
        Dim li As Short
        Dim li2 As Short
        Dim vFields As Object
        Dim strFields As String
        Select Case Class5.CurrentView
            Case 9
                ' Each label comes from the resource strings and its numeric code goes into Tag;
                ' only the codes are saved and compared.
                AddToSourceList(ResourceStrings.GetString(21917), 11)
                AddToSourceList(ResourceStrings.GetString(21243), 6)
                AddToSourceList(ResourceStrings.GetString(22002), 9)
                AddToSourceList("%", 10)
                AddToSourceList(ResourceStrings.GetString(21905), 1)
                AddToSourceList(ResourceStrings.GetString(21906), 2)
                AddToSourceList(ResourceStrings.GetString(30207), 12)
                AddToSourceList(ResourceStrings.GetString(30110), 8)
                AddToSourceList(ResourceStrings.GetString(21950), 22)
                AddToSourceList(ResourceStrings.GetString(21929), 25)
                AddToSourceList(ResourceStrings.GetString(30037), 24)
                AddToSourceList(ResourceStrings.GetString(30074), 26)
                AddToSourceList(ResourceStrings.GetString(30077), 27)
                AddToSourceList(ResourceStrings.GetString(33405), 28)
                AddToSourceList(ResourceStrings.GetString(33406), 29)
                ' The stored value is a comma list of field codes in the same form that cmdOK
                ' writes, and the third argument gives codes in that form too.
                strFields = Class5.smethod_86("Task", "ListFields", CStr(11) & "," & CStr(6) & "," & CStr(2) & "," & CStr(9) & "," & CStr(22))
                vFields = Split(strFields, ",")
                ' Each saved code is handled in turn: its item is checked and moved on its own, so
                ' lstDesc ends up in saved order. Codes with no match, or repeated codes whose
                ' item has already left lstSource, are skipped.
                For li = 0 To UBound(vFields)
                    For li2 = 0 To lstSource.Items.Count - 1
                        If lstSource.Items(li2).Tag = Val(vFields(li)) Then
                            lstSource.Items(li2).Checked = True
                            MoveItems(lstSource, lstDesc, 0)
                            Exit For
                        End If
                    Next
                Next
            Case 11
                AddToSourceList(ResourceStrings.GetString(33028), 21)
                AddToSourceList(ResourceStrings.GetString(33033), 20)
                AddToSourceList(ResourceStrings.GetString(30110), 22)
                AddToSourceList(ResourceStrings.GetString(21929), 14)
                AddToSourceList(ResourceStrings.GetString(30037), 13)
                AddToSourceList(ResourceStrings.GetString(30074), 15)
                AddToSourceList(ResourceStrings.GetString(30077), 16)
                AddToSourceList(ResourceStrings.GetString(33405), 17)
                AddToSourceList(ResourceStrings.GetString(33406), 18)
                If My.Forms.frmMain.tvInfo.SelectedNode.Name Like "S_*" Then
                    strFields = Class5.smethod_86("Memo", "DiaryListFields", CStr(21) & "," & CStr(20))
                Else
                    strFields = Class5.smethod_86("Memo", "ListFields", CStr(14) & "," & CStr(13))
                End If
                vFields = Split(strFields, ",")
                For li = 0 To UBound(vFields)
                    For li2 = 0 To lstSource.Items.Count - 1
                        If lstSource.Items(li2).Tag = Val(vFields(li)) Then
                            lstSource.Items(li2).Checked = True
                            MoveItems(lstSource, lstDesc, 0)
                            Exit For
                        End If
                    Next
                Next
            Case 13
                AddToSourceList(ResourceStrings.GetString(21917), 9)
                AddToSourceList(ResourceStrings.GetString(21243), 8)
                AddToSourceList(ResourceStrings.GetString(33007), 1)
                AddToSourceList(ResourceStrings.GetString(33008), 2)
                AddToSourceList(ResourceStrings.GetString(21921), 5)
                AddToSourceList(ResourceStrings.GetString(33017), 23)
                AddToSourceList(ResourceStrings.GetString(33010), 10)
                AddToSourceList(ResourceStrings.GetString(32001), 11)
                AddToSourceList(ResourceStrings.GetString(21950), 20)
                AddToSourceList(ResourceStrings.GetString(32084), 16)
                AddToSourceList(ResourceStrings.GetString(32019), 15)
                AddToSourceList(ResourceStrings.GetString(30037), 22)
                AddToSourceList(ResourceStrings.GetString(33405), 26)
                AddToSourceList(ResourceStrings.GetString(33406), 27)
                AddToSourceList(ResourceStrings.GetString(33025), 6)
                ' For mail, the current selection comes from frmMain.lvMail's columns in column
                ' order, using the value ParseItemId leaves in intField for each column name.
                For li = 0 To My.Forms.frmMain.lvMail.Columns.Count - 1
                    Class5.ParseItemId((My.Forms.frmMain.lvMail.Columns(li).Name), intField)
                    For li2 = 0 To lstSource.Items.Count - 1
                        If lstSource.Items(li2).Tag = intField Then
                            lstSource.Items(li2).Checked = True
                            MoveItems(lstSource, lstDesc, 0)
                            Exit For
                        End If
                    Next
                Next
        End Select
        ' Fitting runs after both lists are filled so the widths match their final contents.
        Class5.FitColumns(lstSource)
        Class5.FitColumns(lstDesc)
    End Sub
	''' <summary>
	''' Despite its name, str_subtype is the numeric field code kept in the new item's Tag.
	''' </summary>
	Private Sub AddToSourceList(ByVal str_field As String, ByVal str_subtype As Short)
		With lstSource
            .Items.Add(str_field)
            .Items(.Items.Count - 1).Tag = str_subtype
        End With
    End Sub
    ''' <summary>
    ''' Mode 0 moves only checked items, mode 1 moves all of them, and any other mode does nothing.
    ''' Moved items are appended to lvTo with their text and Tag, but their Checked state is not
    ''' copied.
    ''' </summary>
    Private Sub MoveItems(ByRef lvFrom As ListView, ByRef lvTo As ListView, ByVal intMode As Short)
        With lvFrom
            Select Case intMode
                Case 0
                    ' The loop runs backwards so RemoveAt does not shift items not yet visited. As
                    ' a result, several checked items arrive reversed: if A and C are checked in
                    ' A, B, C, then C is appended before A.
                    For counter As Short = .Items.Count - 1 To 0 Step -1
                        If .Items(counter).Checked = True Then
                            lvTo.Items.Add(.Items(counter).Text)
                            lvTo.Items(lvTo.Items.Count - 1).Tag() = .Items(counter).Tag
                            .Items.RemoveAt(counter)
                        End If
                    Next counter
                Case 1
                    For counter As Short = 0 To .Items.Count - 1
                        lvTo.Items.Add(.Items(counter).Text)
                        lvTo.Items(lvTo.Items.Count - 1).Tag() = .Items(counter).Tag
                    Next counter
                    ' The source list is emptied only after every item has been copied.
                    .Items.Clear()
            End Select
        End With
    End Sub
    Private Sub cmdRemove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRemove.Click
        ' This is the same control-array indexing as Add, with the direction reversed, so moved
        ' items return to the end of lstSource.
        Dim index As Short = cmdRemove.GetIndex(sender)
        MoveItems(lstDesc, lstSource, index)
    End Sub
End Class
End Namespace
