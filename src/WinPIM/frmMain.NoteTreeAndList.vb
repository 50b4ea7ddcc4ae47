Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

#Region "Note tree"

    ''' <summary>
    ''' Builds the note tree again from the notes file: the folders (rows of Type 9, group 1 under
    ''' the root C_0) with the count of their notes, the tags (T_) and the diary months (S_). With
    ''' bReload the node saved at the last close (Memo\SelectedNodeKey) is selected.
    ''' </summary>
    Private Sub method_205(ByVal bReload As Boolean)
        tvInfo.StartBatchUpdate()
        ' A failing statement is skipped, so one bad row does not stop the rest of the tree.
        On Error Resume Next

        Dim rows As String = Class5.dbnote_0.Query("select ROWID,Subject,Parent from main where length(DeletedTime)=0 and Type=9 order by Subject")
        Dim counts As String = Class5.dbnote_0.Query("select Parent,count(Parent) from main where length(DeletedTime)=0 and Type<>9 group by Parent")
        Dim countOf As New Hashtable
        If counts <> "" Then
            For Each row As String In Split(counts, vbNullChar)
                Dim fields() As String = Split(row, Chr(1))
                countOf(fields(0)) = CInt(fields(1))
            Next
        End If

        ' Folder nodes of rows that are gone are removed; C_0 and C_1 always stay.
        Dim existing As New Microsoft.VisualBasic.Collection
        AddNodesByName(tvInfo.Nodes("C_0").Nodes, existing)
        Dim shown As New Hashtable
        If rows <> "" Then
            For Each row As String In Split(rows, vbNullChar)
                Dim fields() As String = Split(row, Chr(1))
                shown("C_" & fields(0)) = row
            Next
        End If
        For v As Integer = existing.Count To 1 Step -1
            Dim node As TreeNode = existing(v)
            If node.Name Like "C_*" And node.Name <> "C_1" And Not shown.ContainsKey(node.Name) Then node.Remove()
        Next

        If rows <> "" Then
            For Each row As String In Split(rows, vbNullChar)
                Dim fields() As String = Split(row, Chr(1))
                If fields(0) = "1" Then Continue For
                Dim node As TreeNode = FindNoteFolderNode("C_" & fields(0), shown)
                If Not node Is Nothing Then
                    node.Text = IIf(fields(1) = "", "(no name)", fields(1))
                End If
            Next
        End If

        ' Every folder shows how many notes it holds; the root shows the notes of group 1.
        Dim all As New Microsoft.VisualBasic.Collection
        AddNodesByName(tvInfo.Nodes("C_0").Nodes, all)
        all.Add(tvInfo.Nodes("C_0"), "C_0")
        For Each node As TreeNode In all
            Dim id As String = CStr(IIf(node.Name = "C_0", "1", Mid(node.Name, 3)))
            Dim caption As String = Class5.smethod_100(node.Text)
            If node.Name = "C_0" Then caption = ResourceStrings.GetString(30117)
            If node.Name = "C_1" Then caption = ResourceStrings.GetString(50094)
            If countOf.ContainsKey(id) AndAlso CInt(countOf(id)) > 0 Then caption = caption & " (" & countOf(id) & ")"
            node.Text = caption
        Next

        ' Tags: each note keeps its tags between commas (",work,home,"). The table holds
        ' "name,count" under the lower-case name, as UpdateTagNodes reads it.
        If tvInfo.Nodes.ContainsKey("T_") Then
            Dim tagCounts As New Hashtable
            Dim total As Integer
            Dim tags As String = Class5.dbnote_0.Query("select Tag from main where length(DeletedTime)=0 and Type<>9 and length(Tag)>1")
            If tags <> "" Then
                For Each noteTags As String In Split(tags, vbNullChar)
                    total += 1
                    For Each tag As String In Split(noteTags, ",")
                        If tag = "" Then Continue For
                        Dim key As String = LCase(tag)
                        If tagCounts.ContainsKey(key) Then
                            Dim entry As String = CStr(tagCounts(key))
                            tagCounts(key) = entry.Substring(0, InStr(entry, ",") - 1) & "," & (CInt(entry.Substring(InStr(entry, ","))) + 1)
                        Else
                            tagCounts(key) = tag & ",1"
                        End If
                    Next
                Next
            End If
            tvInfo.Nodes("T_").Text = ResourceStrings.GetString(33028)
            UpdateTagNodes(tagCounts, total)
        End If

        ' Diary: one node a month (S_YYYYMM) under one a year (S_YYYY) for the notes with a date.
        Dim months As New Hashtable
        Dim dates As String = Class5.dbnote_0.Query("select distinct substr(Date,1,7) from main where length(DeletedTime)=0 and Type<>9 and length(Date)>0")
        If dates <> "" Then
            For Each month As String In Split(dates, vbNullChar)
                If month.Length = 7 Then months("S_" & month.Replace("-", "")) = DateSerial(CInt(month.Substring(0, 4)), CInt(month.Substring(5, 2)), 1)
            Next
        End If
        LoadDiaryNodes(months)

        ' Nodes added after the sorter is set are not sorted under Mono, so the tree is sorted here.
        tvInfo.Sort()
        tvInfo.EndBatchUpdate()

        If bReload Then
            Dim selectedKey As String = Class5.smethod_86("Memo", "SelectedNodeKey", "")
            If selectedKey = "" OrElse tvInfo.Nodes.Find(selectedKey, True).Length = 0 Then
                tvInfo.SelectedNode = tvInfo.Nodes("C_0")
            Else
                tvInfo.SelectedNode = tvInfo.Nodes.Find(selectedKey, True)(0)
            End If
        End If
    End Sub

    ''' <summary>The node of a note folder, made with its ancestors when it is not in the tree yet.</summary>
    Private Function FindNoteFolderNode(ByVal key As String, ByVal rows As Hashtable) As TreeNode
        If key = "C_0" Or key = "C_1" Then Return tvInfo.Nodes("C_0")
        Dim found() As TreeNode = tvInfo.Nodes.Find(key, True)
        If Not rows.ContainsKey(key) Then Return Nothing
        Dim fields() As String = Split(CStr(rows(key)), Chr(1))
        Dim parentNode As TreeNode = FindNoteFolderNode("C_" & fields(2), rows)
        If parentNode Is Nothing Then Return Nothing
        If found.Length > 0 Then
            ' A folder whose parent has changed moves, with its subfolders, under the new parent.
            If found(0).Parent IsNot parentNode Then
                found(0).Remove()
                parentNode.Nodes.Add(found(0))
            End If
            Return found(0)
        End If
        Dim node As TreeNode = parentNode.Nodes.Add(key, fields(1), "FOLDER", "FOLDER")
        node.Tag = CInt(fields(0))
        Return node
    End Function

    ''' <summary>
    ''' The month nodes of the diary (S_YYYYMM, under their year S_YYYY) for the months in the table,
    ''' each tagged with a date of its month; month nodes no longer in the table go.
    ''' </summary>
    Private Sub LoadDiaryNodes(ByVal table As Hashtable)
        If Not tvInfo.Nodes.ContainsKey("S_") Then Exit Sub
        Dim diary As TreeNode = tvInfo.Nodes("S_")
        diary.Text = ResourceStrings.GetString(30112)
        ' An error skips its statement and execution continues, as for a value CDate cannot
        ' convert.
        On Error Resume Next
        Dim memos As New Microsoft.VisualBasic.Collection
        AddNodesByName(diary.Nodes, memos)
        For j As Integer = memos.Count To 1 Step -1
            If CStr(memos(j).Name).Length = 8 And Not table.ContainsKey(memos(j).Name) Then memos(j).Remove()
        Next
        Dim yearNode As TreeNode
        For Each key As String In table.Keys
            If key.Length <> 8 Then Continue For
            If diary.Nodes.ContainsKey(key.Substring(0, 6)) Then
                yearNode = diary.Nodes(key.Substring(0, 6))
            Else
                yearNode = diary.Nodes.Add(key.Substring(0, 6), "")
            End If
            yearNode.Text = CDate(table(key)).Year & ResourceStrings.GetString(10701)
            If yearNode.Nodes.ContainsKey(key) Then
                yearNode.Nodes(key).Text = CDate(table(key)).ToString("MMM")
            Else
                yearNode.Nodes.Add(key, CDate(table(key)).ToString("MMM")).Tag = table(key)
            End If
        Next
        ' Year nodes left without months go too.
        For j As Integer = diary.Nodes.Count - 1 To 0 Step -1
            If diary.Nodes(j).Nodes.Count = 0 Then diary.Nodes(j).Remove()
        Next
    End Sub

    ''' <summary>The note list columns and the sort saved with them (SaveMemoColumns).</summary>
    Private Sub method_32()
        Class5.noteModule.ResetColumns()
        Dim sPrefix As String = ""
        If tvInfo.SelectedNode IsNot Nothing AndAlso tvInfo.SelectedNode.Name Like "S_*" Then sPrefix = "Diary"
        lvInfo.SortColumn = CInt(Val(Class5.smethod_86("Memo", sPrefix & "SortIndex", 0)))
        lvInfo.SortDirection = CInt(Val(Class5.smethod_86("Memo", sPrefix & "SortOrder", SortOrder.Descending)))
        Dim order() As String = Split(Class5.smethod_86("Memo", sPrefix & "ColumnsOrder", ""), ",")
        For i As Integer = 0 To Math.Min(UBound(order), lvInfo.Columns.Count - 1)
            If IsNumeric(order(i)) AndAlso CInt(order(i)) < lvInfo.Columns.Count Then lvInfo.Columns(i).DisplayIndex = CInt(order(i))
        Next
    End Sub

#End Region

#Region "Note list"

    ''' <summary>
    ''' A node picked in the note tree lists its notes: a folder its own and those linked into it
    ''' (the root all), a tag the notes carrying it or any of the checked tags, the diary its month
    ''' or year (the diary root every dated note). Other nodes list their child nodes.
    ''' </summary>
    Private Sub method_115(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvInfo.AfterSelect
        Dim node As TreeNode = e.Node
        If node Is Nothing Then Exit Sub
        ' The results of a search stay in the list.
        If node.Name = "search" Then Exit Sub
        Class5.smethod_99()

        Dim query As String = ""
        If node.Name Like "C_*" Then
            If node.Name = "C_0" Then
                query = "1=1"
            Else
                query = "Parent=" & CInt(Val(node.Tag)) & " or instr(MapList,'," & CInt(Val(node.Tag)) & ",')"
            End If
        ElseIf node.Name = "S_" Then
            query = "length(Date)>0"
        ElseIf node.Name Like "S_*" Then
            ' S_YYYY is a year, S_YYYYMM a month; dates are stored as yyyy-MM-dd.
            Dim period As String = Mid(node.Name, 3, 4)
            If node.Name.Length = 8 Then period = period & "-" & Mid(node.Name, 7, 2)
            query = "Date like '" & period & "-%'"
        ElseIf node.Name = "T_" Then
            query = "length(Tag)>1"
        ElseIf node.Name Like "T_*" Then
            Dim tags As String = ""
            For Each tagNode As TreeNode In tvInfo.Nodes("T_").Nodes
                If tagNode.Checked Or tagNode Is node Then
                    Class5.AppendDelimited(tags, "Tag like '%," & Replace(tagNode.Name.Substring(2), "'", "''") & ",%'", " or ", False)
                End If
            Next
            query = tags
        End If

        If query <> "" Then
            LoadItemsByQuery(query, 0, True)
        Else
            ' Other nodes list their child nodes; a double-click opens one (method_132).
            ExitBindView()
            lvInfo.Items.Clear()
            If lvInfo.Columns.Count = 0 Then Class5.noteModule.ResetColumns()
            For Each child As TreeNode In node.Nodes
                If child.Name <> "" Then lvInfo.Items.Add(child.Name, child.Text, child.ImageKey)
            Next
            If lvInfo.Items.Count = 0 Then ShowNoItem("nonote.htm")
        End If
        UpdateTitle()
        SetStatusText(ResourceStrings.FormatString(30131, CStr(lvInfo.Items.Count), CStr(lvInfo.GetNativeMessageResult()), ""))
    End Sub

    ''' <summary>
    ''' A node with only its empty placeholder child gets its children when it opens: the Info node
    ''' the info books of the data folder (info_*.xml).
    ''' </summary>
    Private Sub tvInfo_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvInfo.AfterExpand
        If e.Node.Nodes.Count <> 1 OrElse e.Node.Nodes(0).Name <> "" OrElse e.Node.Nodes(0).Text <> "" Then Exit Sub
        If e.Node.Name = "Info" Then
            e.Node.Nodes.Clear()
            LoadInfoFiles()
        End If
    End Sub

    Private Sub LoadInfoFiles()
        On Error Resume Next
        Dim infoFiles() As String = IO.Directory.GetFiles(Class5.DataFolder, "info_*.xml")
        For Each infoFile As String In infoFiles
            Dim items As String = Class5.dbnote_0.GetInfo("WinPIMInfo", "Items", infoFile)
            If items = "" Then Continue For
            Dim itemNames() As String = Split(items, ",")
            For i As Integer = 0 To UBound(itemNames)
                ' The key includes the entry's position, so two entries with the same text still
                ' get distinct keys; Tag keeps the file path.
                Dim infoNode As TreeNode = tvInfo.Nodes("Info").Nodes.Add("InfoEx_" & itemNames(i) & "_" & i, itemNames(i))
                infoNode.Tag = infoFile
                If Class5.dbnote_0.GetInfo("WinPIMInfo", "Property", infoFile) = "1" Then infoNode.Nodes.Add("")
            Next
        Next
    End Sub

    ''' <summary>
    ''' A change of the notes file while the notes module is open: deleted notes leave the list,
    ''' others show again; the tree counts follow.
    ''' </summary>
    Private Sub method_188(ByVal action As Short, ByVal ids As String, ByVal flag As Short)
        If Class5.CurrentView <> 11 Or Not bool_3 Then Exit Sub
        If tvInfo.SelectedNode Is Nothing Then Exit Sub
        Select Case action
            Case 2
                ' Only the ids matter; an entry may carry its folder after a tab.
                Dim list As String = ""
                For Each entry As String In Split(ids, ",")
                    Class5.AppendDelimited(list, Split(entry, vbTab)(0), ",", False)
                Next
                NoteNewItem(list)
                method_205(False)
            Case 1, 3, 4
                method_205(False)
                method_115(tvInfo, New TreeViewEventArgs(tvInfo.SelectedNode))
        End Select
    End Sub

#End Region

End Class
End Namespace
