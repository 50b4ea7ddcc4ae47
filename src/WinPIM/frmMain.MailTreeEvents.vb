' Handles the mail folder tree on the main form. Selecting a node first saves the mail list's
' column layout and sort for the folder in int_0, then switches int_0 to the node's Tag and
' reloads the list. Dragging list items over the tree checks each node under the cursor, keeps the
' one highlighted target in treeNode_0, and shows DragMenu on drop. Helpers also read a date from
' a node name and gather account From values by type.
Imports System.Threading
Imports Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm
    Implements System.Windows.Forms.IMessageFilter

#Region "Variable"
    Friend WithEvents Button_1 As Divelements.SandRibbon.Button

    ''' <summary>
    ''' Set by OnItemDrag to the tree node being dragged.
    ''' </summary>
    Private treeNode_1 As TreeNode

#End Region

#Region "Eigenschaften"

    ''' <summary>
    ''' Reads the digits after the first underscore in the node's Name. Four digits give 1 January
    ''' of that year, six give year and month on day 1, and eight give year, month and day. Any
    ''' other length, or no underscore, falls through and returns the default Date.
    ''' </summary>
    Private Function method_157(ByVal tn4 As TreeNode) As Date
        Dim textval As String = tn4.Name
        ' InStr gives 0 when there is no underscore, so index becomes 1 and the check below fails.
        Dim index As Short = InStr(textval, "_") + 1
        If index > 1 Then
            Select Case Len(Mid(textval, index))
                Case 4 : Return DateSerial(CInt(Mid(textval, index, 4)), 1, 1)
                Case 6 : Return DateSerial(CInt(Mid(textval, index, 4)), CInt(Mid(textval, index + 4, 2)), 1)
                Case 8 : Return DateSerial(CInt(Mid(textval, index, 4)), CInt(Mid(textval, index + 4, 2)), CInt(Mid(textval, index + 6, 2)))
            End Select
        End If
    End Function

#End Region

#Region "Events"

#Region "TreeView"
    Private Sub method_159(ByVal sender As System.Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvMail.AfterSelect
        Dim tn As TreeNode = e.Node

        ' Selecting the temporary search node does nothing. Selecting any other node removes the
        ' search node.
        If tn.Name = "search" Then Exit Sub

        If tvMail.Nodes.ContainsKey("search") Then
            tvMail.Nodes.RemoveByKey("search")
        End If
        Class5.smethod_99()

        If Not lvMail.BackgroundImage Is Nothing Then lvMail.BackgroundImage = Nothing
        If tn.Parent Is Nothing Then
            If tn.IsExpanded = False Then tn.Expand()
        End If
        ' Aborts a background thread that is still running. DoEvents then lets the form process
        ' pending messages before the list is reloaded.
        If Not thread_0 Is Nothing Then
            ProgressBar_0.Visible = False
            If thread_0.IsAlive Then
                thread_0.Abort()
                Application.DoEvents()
            End If
        End If

        ' Nodes with an empty Tag leave the list and int_0 unchanged.
        If CStr(tn.Tag) = "" Then
        Else
            ' This must run before int_0 is overwritten, so the layout is stored against the
            ' folder being left and not the one being opened.
            Me.SaveMailCcBcc(int_0)

            Me.method_168()

            int_0 = CInt(Val(tn.Tag))

            Me.SearchMail()

            If lvMail.Items.Count = 0 Then
                Me.ShowNoItem("nomail.htm")
            End If
            Me.UpdateTitle()
        End If
    End Sub

    Private Sub method_160(ByVal sender As System.Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvMail.BeforeLabelEdit
        Button_1.Enabled = False
    End Sub

    Private Sub OnFolderDragOver(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvMail.DragOver
        Dim pt As New Point(e.X, e.Y)
        pt = Class5.treeView_0.PointToClient(pt)
        Dim node As TreeNode = CType(sender, TreeView).GetNodeAt(pt)
        Dim boo As Boolean = True

        If Not node Is Nothing Then
            ' When Class5.gclass0_0 has focus, the allowed targets depend on the selected node.
            ' From inbox, sent or deleted, the outbox is refused. A folder_ source needs a target
            ' with a non-empty Tag in the same account. Without that focus, every folder_ node is
            ' refused.
            If Class5.gclass0_0.Focused = True Then
                If Not tvMail.SelectedNode.Name Like "folder_*" Then
                    Select Case tvMail.SelectedNode.Name
                        Case "inbox", "sent", "deleted"
                            Select Case node.Name
                                Case "outbox" : boo = False
                            End Select
                        Case "outbox"
                    End Select
                Else
                    Dim src As Short = Class5.mailModule.GetAccountNumber(Nothing)
                    Dim tg As Short = Class5.mailModule.GetAccountNumber(node)
                    If (src <> tg) Or node.Tag = "" Then
                        boo = False
                    End If
                    If boo Then
                        Dim accounts As String = Class5.smethod_86("MailAccount" & CStr(src), "NotSelectable", "")
                        ' For account 2 the prefix "folder_2\" has 9 characters, so
                        ' "folder_2\Work" yields "Work". That name is refused if "?Work?" occurs
                        ' in the account's NotSelectable setting.
                        Dim nodename As String = Mid(node.Name, ("folder_" & CStr(src) & "\").Length + 1)
                        If InStr(accounts, "?" & nodename & "?") Then boo = False
                    End If
                End If
                ' A node can never be its own drop target.
                If tvMail.SelectedNode.Name = node.Name Then boo = False
            Else
                If node.Name Like "folder_*" Then boo = False
            End If
        Else
            boo = False
        End If

        ' Only one node stays highlighted: moving onto a different valid node clears the previous
        ' one before treeNode_0 is replaced.
        If boo = False Then
            e.Effect = DragDropEffects.None
            ClearDropTarget()
        Else
            e.Effect = DragDropEffects.Move
            If Not treeNode_0 Is Nothing Then
                If node.Name <> treeNode_0.Name Then ClearDropTarget()
            End If
            ' Colours are compared as strings, and BackColor is only assigned when it differs.
            If node.BackColor.ToString <> RibbonManager_0.Renderer.ColorTable.HighlightColor.ToString Then
                node.BackColor = RibbonManager_0.Renderer.ColorTable.HighlightColor
            End If
            treeNode_0 = node
        End If
    End Sub

    Private Sub OnMailDragEnter(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvMail.DragEnter
        If e.Data.GetDataPresent("System.Windows.Forms.ListViewItem()") Then
            e.Effect = DragDropEffects.Move
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub method_163(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tvMail.DragLeave
        ClearDropTarget()
    End Sub

    Private Sub ShowMailDropMenu(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvMail.DragDrop
        Dim pt As New Point(e.X, e.Y)
        pt = tvMail.PointToClient(pt)
        ' The drop menu opens only if DragOver left a valid target in treeNode_0.
        If Not treeNode_0 Is Nothing Then
            DragMenu.Show(tvMail, pt)
        End If
    End Sub


    Private Sub OnItemDrag(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles tvMail.ItemDrag
        ' Names without an underscore, such as "inbox", cannot be dragged.
        If InStr(e.Item.name, "_") = 0 Then Exit Sub
        treeNode_1 = CType(e.Item, TreeNode)
        sender.DoDragDrop(New DataObject("System.Windows.Forms.TreeNode", treeNode_1), DragDropEffects.Move)
    End Sub

    Private Sub TvMailMouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvMail.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            FolderMenu.Show(tvMail, e.X, e.Y)
        End If
    End Sub

    Sub SaveMailCcBcc(ByVal int_25 As Integer)
        ' Count is combined bitwise with a Boolean, and True acts as -1. The block therefore runs
        ' only when columns exist and int_25 is positive.
        If (lvMail.Columns.Count And int_25 > 0) Then
            Dim i As Short
            Dim colId As Integer
            Dim lng_2, lng_3 As String
            ' Builds one comma list of column ids and a matching list of widths in twips.
            For i = 0 To lvMail.Columns.Count - 1
                Class5.ParseItemId(lvMail.Columns(i).Name, colId)
                Class5.AppendDelimited(lng_2, CStr(colId), ",", False)
                Class5.AppendDelimited(lng_3, CStr(CInt(PixelsToTwipsX(lvMail.Columns(i).Width))), ",", False)
            Next

            Dim lng As Integer = lvMail.SortColumn
            Dim VOrder As Integer = CInt(lvMail.SortDirection)

            Dim _P As String()
            ' The row's fields arrive separated by Chr(1). CC holds "ids<Tab>widths" and BCC holds
            ' "sortColumn<Tab>direction". The row is rewritten only when either value has changed.
            _P = Split(Class5.dbmail_0.Query("select CC,BCC from main where rowid=" & CStr(int_25)), Chr(1))

            If _P.Length >= 2 Then
                If (_P(0) <> (lng_2 & vbTab & lng_3)) Or _
                    (_P(1) <> (CStr(lng) & vbTab & CStr(VOrder))) Then
                    Class5.dbmail_0.Execute("update main set CC='" & lng_2 & vbTab & lng_3 & "',BCC='" & CStr(lng) & vbTab & CStr(VOrder) & "' where rowid=" & CStr(int_25), True)
                End If
            Else
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>
    ''' Walks MailAccount1, MailAccount2 and onward, stopping at the first account whose Mail
    ''' setting is empty. It skips accounts marked Deleted and collects the From value of each
    ''' account whose Type equals int_25. The result is wrapped in commas, so no match gives ",,".
    ''' </summary>
    Private Function GetAccountIdsByType(ByVal int_25 As Integer) As String
        Dim i As Integer = 1
        Dim lng_2 As String
        Do Until Class5.smethod_86("MailAccount" & CStr(i), "Mail", "") = ""
            If Class5.smethod_86("MailAccount" & CStr(i), "Deleted", "") = "" Then
                If Class5.smethod_86("MailAccount" & CStr(i), "Type", CStr(0)) = int_25 Then
                    Class5.AppendDelimited(lng_2, Class5.smethod_86("MailAccount" & CStr(i), "From", ""), ",", False)
                End If
            End If
            i = i + 1
        Loop
        Return "," & lng_2 & ","
    End Function

#End Region

#End Region

End Class
End Namespace
