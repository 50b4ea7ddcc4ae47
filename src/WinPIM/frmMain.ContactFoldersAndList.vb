Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

    ' The display position of each contact list column (GetColumnOrder), saved with the folder's
    ' column layout.
    Private ColumnOrder() As Integer

#Region "Contact folders"

    ''' <summary>
    ''' Builds the contact folder tree again from the folder rows (Type 9) of the contacts file:
    ''' nodes of folders that are gone are removed, new ones added, moved ones put under their
    ''' new parent, and each folder shows how many contacts it holds.
    ''' </summary>
    Private Sub method_51()
        Dim addChildNodes As New Microsoft.VisualBasic.Collection
        Dim removeChildNodes As New Microsoft.VisualBasic.Collection
        Dim v As Integer
        Dim itmX As TreeNode

        ' Every node below the root, by name: those still in addChildNodes after the loop are
        ' deleted. removeChildNodes maps each key to its live node, including the root C_0.
        removeChildNodes.Add(tvTreeView.Nodes("C_0"), "C_0")
        AddNodesByName(tvTreeView.Nodes("C_0").Nodes, addChildNodes)
        AddNodesByName(tvTreeView.Nodes("C_0").Nodes, removeChildNodes)

        Dim strQuery As String = "select ROWID,FullName,Parent,CustomField4 from [main] where length(DeletedTime)=0 and Type=9 order by FullName"
        Dim countQuery As String = "select parent,count(parent) from main where length(DeletedTime)=0 and type=0 group by parent"
        Dim subItemFind, itemCountFind As String

        tvTreeView.StartBatchUpdate()

        ' From here on, any failing statement is skipped silently and execution continues with the
        ' next one.
        On Error Resume Next

        ' A data folder on a server answers both queries in one call, each prefixed by its
        ' database; the results come back in the same order.
        If Class5.bool_0 Then
            Dim arrValues As String() = Class5.common_0.QueryJoin(iUsersDB & vbTab & strQuery & vbCr & iUsersDB & vbTab & countQuery)
            subItemFind = arrValues(0)
            itemCountFind = arrValues(1)
        Else
            subItemFind = Class5.dbcontact_0.Query(strQuery)
            itemCountFind = Class5.dbcontact_0.Query(countQuery)
        End If

        Dim addNodes As New Microsoft.VisualBasic.Collection()
        Dim countSubItems As New Microsoft.VisualBasic.Collection()
        Dim tempString() As String, tempStringReal() As String

        ' Rows are separated by Chr(0) and fields by Chr(1). Each count row is stored under its
        ' parent id.
        itemCountFind = Trim(itemCountFind)
        If itemCountFind <> "" Then
            For Each temStringI As String In Split(itemCountFind, Chr(0))
                tempStringReal = Split(temStringI, Chr(1))
                If Not countSubItems.Contains(tempStringReal(0)) Then countSubItems.Add(tempStringReal(1), tempStringReal(0))
            Next
        End If

        subItemFind = Trim(subItemFind)
        Dim totalInFolders As Integer
        If subItemFind <> "" Then
            tempString = Split(subItemFind, Chr(0))
            Dim idx As Integer
            ' This first pass indexes every folder row by key. That way a parent that sorts later
            ' by FullName can still be created on demand by FindOrCreateFolderNode.
            For idx = 0 To tempString.Length - 1
                tempStringReal = Split(tempString(idx), Chr(1))
                addNodes.Add(tempString(idx), "C_" & tempStringReal(0))
            Next
            For idx = 0 To UBound(tempString)
                tempStringReal = Split(tempString(idx), Chr(1))
                ' Folders whose parent is row 1 are placed directly under the root, alongside row
                ' 1 itself.
                If tempStringReal(2) = "1" Then tempStringReal(2) = "0"

                Dim strKey As String = "C_" & tempStringReal(0)
                If Trim(tempStringReal(1)) = "" Then
                    If tempStringReal(0) = "1" Then
                        tempStringReal(1) = ResourceStrings.GetString(50094)
                    Else
                        tempStringReal(1) = "(no name)"
                    End If
                End If
                If removeChildNodes.Contains(strKey) Then
                    itmX = removeChildNodes(strKey)
                    ' A folder whose parent has changed moves, with its subfolders, under the new
                    ' parent.
                    If itmX.Parent.Name <> "C_" & tempStringReal(2) Then
                        Dim newParent As TreeNode = FindOrCreateFolderNode("C_" & tempStringReal(2), addNodes, removeChildNodes)
                        If Not newParent Is Nothing Then
                            itmX.Remove()
                            newParent.Nodes.Add(itmX)
                        End If
                    End If
                    If Class5.smethod_100(itmX.Text) <> tempStringReal(1) Then itmX.Text = tempStringReal(1)
                    ' Taking the node out of addChildNodes keeps it from being deleted after the
                    ' loop.
                    If addChildNodes.Contains(itmX.Name) Then addChildNodes.Remove(itmX.Name)
                Else
                    ' If the parent is found in neither collection, the result is Nothing and this
                    ' folder is skipped.
                    Dim parentNode As TreeNode = FindOrCreateFolderNode("C_" & tempStringReal(2), addNodes, removeChildNodes)
                    If Not parentNode Is Nothing Then
                        If removeChildNodes.Contains(strKey) Then
                            itmX = removeChildNodes(strKey)
                        Else
                            itmX = parentNode.Nodes.Add(strKey, tempStringReal(1), "FOLDER", "FOLDER")
                            itmX.Tag = tempStringReal(0)
                            removeChildNodes.Add(itmX, strKey)
                        End If
                    Else
                        itmX = Nothing
                    End If
                End If
                If Not itmX Is Nothing Then
                    If tempStringReal(3) <> "" Then itmX.ForeColor = Class5.calendarModule.GetLabelColor(Val(tempStringReal(3)), True)
                    ' The folder shows how many contacts it holds.
                    Dim count As Integer = 0
                    If countSubItems.Contains(tempStringReal(0)) Then count = CInt(countSubItems(tempStringReal(0)))
                    itmX.Text = Class5.smethod_100(itmX.Text) & IIf(count > 0, " (" & count & ")", "")
                    totalInFolders = totalInFolders + count
                End If
            Next idx
        End If

        ' The loop runs backwards because nodes are removed while iterating. C_1 is never removed;
        ' instead its row is made again or undeleted. The "Recent" node is also kept.
        For v = addChildNodes.Count To 1 Step -1
            If addChildNodes(v).Name = "C_1" Then
                If Class5.dbcontact_0.Query("select rowid from main where rowid=1") = "" Then
                    Class5.dbcontact_0.Execute("Insert Into Main (ROWID,Type) Values (1,9)", True)
                Else
                    Class5.dbcontact_0.Execute("update main set DeletedTime='',Type=9 where ROWID=1", True)
                End If
            ElseIf addChildNodes(v).Name <> "Recent" Then
                addChildNodes(v).Remove()
            End If
        Next

        itmX = tvTreeView.Nodes("C_0")
        itmX.Text = ResourceStrings.GetString(30214) & IIf(totalInFolders > 0, " (" & totalInFolders & ")", "")

        ' Nodes added after the sorter is set are not sorted under Mono, so the tree is sorted here.
        tvTreeView.Sort()
        tvTreeView.Nodes.Find("C_1", True)(0).Expand()

        tvTreeView.EndBatchUpdate()
    End Sub

    Private Sub AddNodesByName(ByVal nodes As TreeNodeCollection, ByVal target As Microsoft.VisualBasic.Collection)
        For Each node As TreeNode In nodes
            If node.Name <> "" AndAlso Not target.Contains(node.Name) Then target.Add(node, node.Name)
            AddNodesByName(node.Nodes, target)
        Next
    End Sub

    ''' <summary>
    ''' The node of a folder key, made with its ancestors when it is not in the tree yet; Nothing
    ''' when no folder row has that key.
    ''' </summary>
    Private Function FindOrCreateFolderNode(ByVal currentValue As String, ByVal fullListChildToAdd As Microsoft.VisualBasic.Collection, ByVal fullListChildToRemove As Microsoft.VisualBasic.Collection) As TreeNode
        If fullListChildToRemove.Contains(currentValue) Then
            Return fullListChildToRemove(currentValue)
        ElseIf fullListChildToAdd.Contains(currentValue) Then
            Dim tempString() As String = Split(fullListChildToAdd(currentValue), Chr(1))
            If tempString(2) = "1" Then tempString(2) = "0"
            Dim parentRoot As TreeNode = FindOrCreateFolderNode("C_" & tempString(2), fullListChildToAdd, fullListChildToRemove)
            If Not parentRoot Is Nothing Then
                Dim objectToAdd As TreeNode = parentRoot.Nodes.Add(currentValue, tempString(1), "FOLDER", "FOLDER")
                objectToAdd.Tag = tempString(0)
                fullListChildToRemove.Add(objectToAdd, currentValue)
                Return objectToAdd
            End If
        End If
        Return Nothing
    End Function

#End Region

#Region "Contact list"

    ''' <summary>
    ''' A folder picked in the contact tree shows its contacts in the layout kept for it (the Photo
    ''' field of its row, as GetListColumns writes it); the root shows the contacts of every
    ''' folder, Recent the contacts changed lately.
    ''' </summary>
    Private Sub method_56(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvTreeView.AfterSelect
        Dim nodex As TreeNode = e.Node
        Dim folderId As Integer
        If nodex.Parent Is Nothing Then
            If nodex.IsExpanded = False Then nodex.Expand()
        End If

        On Error Resume Next

        ' The results of a search stay in the list.
        If nodex.Name = "search" Then Exit Sub

        Class5.ParseItemId(nodex.Name, folderId)
        ' An id of 0 falls back to row 1, the folder of new contacts.
        If folderId = 0 Then folderId = 1
        ' New contacts go to the folder picked (CountTreeCount lists those of the folder shown).
        Class5.dbcontact_0.Group = folderId

        ' Slots 2 to 5 of the layout hold the widths, the sort direction, the sort column and the
        ' column order.
        Dim slots() As String = Split(Class5.dbcontact_0.Query("select Photo from main where rowid=" & folderId) & "", vbTab)
        ReDim Preserve slots(5)
        object_0 = slots
        If Class5.ColumnOrder Is Nothing Then Class5.contactModule.LoadColumnTypes()
        _PublicColumns(slots(2))
        Dim order() As String = Split(slots(5), ",")
        For i As Integer = 0 To Math.Min(UBound(order), lvListView.Columns.Count - 1)
            If IsNumeric(order(i)) AndAlso CInt(order(i)) < lvListView.Columns.Count Then lvListView.Columns(i).DisplayIndex = CInt(order(i))
        Next
        If IsNumeric(slots(3)) Then lvListView.SortDirection = CInt(slots(3))
        If IsNumeric(slots(4)) Then lvListView.SortColumn = CInt(slots(4))
        ' The layout as shown; SaveFolderColumns writes it back only when it changes.
        lvListView.Tag = GetListColumns()

        If nodex.Name = "Recent" Then
            Class5.contactModule.ShowData(lvListView, RecentContactsCondition(), -1, False)
        Else
            Class5.contactModule.ShowData(lvListView, "", folderId, nodex.Name = "C_0")
        End If

        If CStr(nodex.Tag) <> "" Then
            SetStatusText(ResourceStrings.FormatString(30167, CStr(lvListView.Items.Count), "", ""))
        Else
            SetStatusText(ResourceStrings.GetString(30119))
        End If

        UpdateTitle()
        nodex.EnsureVisible()
        If lvListView.Items.Count > 0 AndAlso lvListView.FocusedItem Is Nothing Then Class5.SelectListItem(lvListView, 0)
        ' An empty folder empties the reading pane.
        BackSeachToComm()
    End Sub

    ''' <summary>
    ''' The contacts changed within the period of Contact\Recent_Date: 1 today, 2 the last week
    ''' (the default), 3 the last month.
    ''' </summary>
    Private Function RecentContactsCondition() As String
        Dim since As Date
        Select Case CInt(Val(Class5.smethod_86("Contact", "Recent_Date", 2)))
            Case 1
                since = Today
            Case 3
                since = Today.AddMonths(-1)
            Case Else
                since = Today.AddDays(-7)
        End Select
        Return "ModifyTime>='" & Class5.FormatDbDate(since, True) & "'"
    End Function

    ''' <summary>The contact list of the selected folder again.</summary>
    Private Sub RefreshContactList()
        If Class5.CurrentView > 6 Or tvTreeView.SelectedNode Is Nothing Then Exit Sub
        method_56(tvTreeView, New TreeViewEventArgs(tvTreeView.SelectedNode))
    End Sub

    ''' <summary>The display position of each column of a list, in ColumnOrder.</summary>
    Private Sub GetColumnOrder(ByVal list As ListView)
        ReDim ColumnOrder(Math.Max(list.Columns.Count - 1, 0))
        For i As Integer = 0 To list.Columns.Count - 1
            ColumnOrder(i) = list.Columns(i).DisplayIndex
        Next
    End Sub

#End Region

End Class
End Namespace
