Option Strict Off
Option Explicit On

Imports WinPIM15
Imports WinPIM15.DBNote

Namespace WinPIM
    ''' <summary>
    ''' The list controller of the notes module (Class5.noteModule): the columns and items of lvInfo,
    ''' deleting and linking notes, and the diary entries of the calendar.
    ''' </summary>
    Friend Class NoteListController
        Private _record As DBNote.Item
        Private _calendarEntries As New List(Of KeyValuePair(Of Date, Integer))

#Region "Current record"
        ''' <summary>Makes a note the one GetFieldByCol reads, beside the current record of the notes file.</summary>
        Public Sub LoadChildren(ByVal id As Integer)
            _record = New DBNote.Item(CStr(id))
        End Sub

        Public Function GetFieldByCol(ByVal field As NoteFields) As Object
            If _record Is Nothing Then Return ""
            Return _record.GetField(field)
        End Function
#End Region

#Region "List"
        ''' <summary>The field codes of the note list columns (Memo\ListFields, Memo\DiaryListFields in the diary).</summary>
        Private Function ListFields(ByRef widthsKey As String) As String
            If My.Forms.frmMain.tvInfo.SelectedNode IsNot Nothing AndAlso My.Forms.frmMain.tvInfo.SelectedNode.Name Like "S_*" Then
                widthsKey = "DiaryColumnsWidth"
                Return Class5.smethod_86("Memo", "DiaryListFields", "21,20")
            End If
            widthsKey = "ColumnsWidth"
            Return Class5.smethod_86("Memo", "ListFields", "14,13")
        End Function

        ''' <summary>Builds the columns of lvInfo: the note's text, then one per list field, with the saved widths.</summary>
        Public Sub ResetColumns()
            Dim list As ListView = My.Forms.frmMain.lvInfo
            Dim widthsKey As String = ""
            Dim fields() As String = Split("0," & ListFields(widthsKey), ",")
            Dim widths() As String = Split(Class5.smethod_86("Memo", widthsKey, ""), ",")
            list.Columns.Clear()
            For i As Integer = 0 To UBound(fields)
                Dim caption As String = ""
                Select Case CInt(Val(fields(i)))
                    Case 0 : caption = ResourceStrings.GetString(21921)
                    Case 21 : caption = ResourceStrings.GetString(33028)
                    Case 20 : caption = ResourceStrings.GetString(33033)
                    Case 22 : caption = ResourceStrings.GetString(30110)
                    Case 11 : caption = ResourceStrings.GetString(21950)
                    Case 14 : caption = ResourceStrings.GetString(21929)
                    Case 13 : caption = ResourceStrings.GetString(30037)
                    Case 15 : caption = ResourceStrings.GetString(30074)
                    Case 16 : caption = ResourceStrings.GetString(30077)
                    Case 17 : caption = ResourceStrings.GetString(33405)
                    Case 18 : caption = ResourceStrings.GetString(33406)
                End Select
                Dim column As ColumnHeader = list.Columns.Add("C_" & fields(i), caption, IIf(i = 0, 200, 100))
                If i <= UBound(widths) AndAlso Val(widths(i)) > 0 Then column.Width = CInt(Val(widths(i)))
            Next
        End Sub

        ''' <summary>Fills lvInfo with the notes that match a condition, in the folder selected; then selects the row at selectedIndex.</summary>
        Public Sub LoadItems(ByVal query As String, Optional ByRef selectedIndex As Integer = 0)
            Dim list As ListView = My.Forms.frmMain.lvInfo
            list.Items.Clear()
            Dim ids As String = Class5.dbnote_0.Query("select ROWID from main where length(DeletedTime)=0 and Type<>9 and (" & query & ")")
            If ids = "" Then Exit Sub
            My.Forms.frmMain.DisplayRecips(Replace(ids, vbNullChar, ","), CInt(Val(My.Forms.frmMain.tvInfo.SelectedNode.Tag)))
            If selectedIndex >= 0 And selectedIndex < list.Items.Count Then Class5.SelectListItem(list, selectedIndex)
        End Sub

        ''' <summary>The tags of a note (",a,b,") as the list shows them ("a, b").</summary>
        Public Function FormatTags(ByVal tags As String) As String
            Dim result As String = ""
            For Each tag As String In Split(tags & "", ",")
                If tag <> "" Then Class5.AppendDelimited(result, tag, ", ", False)
            Next
            Return result
        End Function
#End Region

#Region "Delete and link"
        ''' <summary>Moves notes or folders (a comma list of ids) to the recycle bin, after asking.</summary>
        Public Function Delete(ByVal ids As String, ByVal parentId As Integer, ByVal caption As String) As Boolean
            Return Class5.CanOpenFolder(ids, parentId, Class5.dbnote_0, caption)
        End Function

        ''' <summary>Moves folders picked in the list (a comma list of ids) to the recycle bin with the notes the caller deletes.</summary>
        Public Sub DeleteFolders(ByVal ids As String)
            Class5.dbnote_0.Execute("update main set DeletedTime='" & Class5.FormatDbDate(Now, False) & "' where ROWID in ('" & Replace(Replace(ids, "'", "''"), ",", "','") & "')", True)
        End Sub

        ''' <summary>Links ghosts of the list ("C_id_folder", comma separated) into another folder: it joins their MapList.</summary>
        Public Sub SetMapListEntry(ByVal keys As String, ByVal folderId As Integer)
            For Each key As String In Split(keys, ",")
                Dim parts() As String = Split(key, "_")
                If parts.Length < 2 Then Continue For
                Dim id As Integer = CInt(Val(parts(1)))
                Dim mapList As String = Class5.dbnote_0.Query("select MapList from main where ROWID=" & id)
                If mapList = "" Then mapList = ","
                If InStr(mapList, "," & folderId & ",") = 0 Then
                    Class5.dbnote_0.Execute("update main set MapList='" & Replace(mapList, "'", "''") & folderId & ",' where ROWID=" & id, True)
                End If
            Next
        End Sub
#End Region

#Region "Calendar"
        ''' <summary>Keeps the diary entries (notes with a Date) of the calendar days from startDate on.</summary>
        Public Sub LoadCalendarTasks(ByVal startDate As Date, ByVal days As Short)
            _calendarEntries.Clear()
            Dim rows As String = Class5.dbnote_0.Query("select ROWID,Date from main where length(DeletedTime)=0 and Type<>9 and Date>='" & Class5.FormatDbDate(startDate, True) & "' and Date<'" & Class5.FormatDbDate(startDate.AddDays(days + 1), True) & "'")
            If rows = "" Then Exit Sub
            For Each row As String In Split(rows, vbNullChar)
                Dim fields() As String = Split(row, Chr(1))
                _calendarEntries.Add(New KeyValuePair(Of Date, Integer)(Class5.ParseDate(fields(1)).Date, CInt(fields(0))))
            Next
        End Sub

        ''' <summary>The keys (D_id, comma separated) of the diary entries LoadCalendarTasks put on a day.</summary>
        Public Function GetTaskIdsForDate(ByVal onDate As Date) As String
            Dim ids As String = ""
            For Each entry As KeyValuePair(Of Date, Integer) In _calendarEntries
                If entry.Key = onDate.Date Then Class5.AppendDelimited(ids, "D_" & CStr(entry.Value), ",", False)
            Next
            Return ids
        End Function
#End Region
    End Class
End Namespace
