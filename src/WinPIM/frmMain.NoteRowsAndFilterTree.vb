' DisplayRecips takes a comma-separated list of ROWIDs and reads those rows from the note store.
' Rows of type 9 are added or updated as folders in tvInfo, and all other rows are added or
' updated as lvInfo items. Those list items are then removed again if they do not match the node
' selected in tvInfo. Afterwards a list item is selected and ShowSelectedInfo or ShowNoItem is
' called. The tvFilter handlers save expand and collapse state through Class5.smethod_87, save
' renamed labels, and pass left clicks on checkbox and option nodes to method_174 and then
' method_200.
Imports System.Data.SqlTypes
Imports System.Data.SQLite
Imports Divelements.SandRibbon
Imports CyveRo
Imports Rebex.Mail
Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmMain
    Inherits RibbonForm

    Implements IMessageFilter

    Private bool_6 As Boolean

    Friend Sub DisplayRecips(ByVal sList As String, ByVal pictureID As Integer)

        Dim note As DBNote = Class5.dbnote_0

        Dim sSearch As String
        ' Single quotes are doubled before each comma becomes "','", so the list "1,2" gives "
        ' ROWID in ('1','2')" and a quote inside an id stays literal text.
        sSearch = " ROWID in ('" & Replace(Replace(sList, "'", "''"), ",", "','") & "')"

        Dim sFields As String

        Dim oldDiary As Boolean = CBool(Class5.smethod_86("Memo", "HideDiary", 0))

        If Me.tvInfo.SelectedNode.Name = "search" Then

            ' The search node always uses codes 13 and int_23, so Memo settings are not read for
            ' it.
            sFields = 13 & "," & int_23

        ElseIf Me.tvInfo.SelectedNode.Name Like "S_*" Then

            sFields = Class5.smethod_86("Memo", "DiaryListFields", int_23 & "," & 20)

        Else

            sFields = Class5.smethod_86("Memo", "ListFields", 14 & "," & 13)

        End If

        Dim desc() As String
        desc = Split(sFields, ",")

        ' The order of these columns fixes every index used below: 0 ROWID, 1 Type, 2 Subject, 3
        ' CREATETIME, 4 ModifyTime, 5 Parent, 6 MapList, 7 Left, 8 Categories, 9 Creator, 10
        ' MODIFIER, 11 READACCESS, 12 ModifyAccess, 13 Tag, 14 Date, 15 BodyText.
        Dim q1 As String = note.Query("select ROWID,Type,Subject,CREATETIME,ModifyTime,Parent,MapList,Left,Categories,Creator,MODIFIER,READACCESS,ModifyAccess,Tag,Date,BodyText from main where" & sSearch)

        ' An empty result leaves both trees and the current selection untouched.
        If q1 = "" Then Exit Sub

        Dim A As Integer

        Dim ok As Boolean = False

        ' Chr(0) separates the rows and Chr(1) separates the fields inside each row.
        Dim arrMails() As String = Split(q1, Chr(&H0))
        Dim _sFields() As String

        Dim newItem As ListViewItem.ListViewSubItem
        Dim listItem As ListViewItem
        Dim i As Integer
        Dim histKey As Double
        Dim no As Double

        For A = 0 To UBound(arrMails)  ' A xem tren moi Mail

            _sFields = Split(arrMails(A), Chr(&H1))

            If CDbl(_sFields(1)) = 9 Then

                ' A new folder is created only when its parent folder node already exists, and
                ' otherwise the row is skipped. An existing folder only gets a new text and color.
                If Me.tvInfo.Nodes.Find("C_" & _sFields(0), True).Length = 0 Then

                    If Me.tvInfo.Nodes.Find("C_" & _sFields(5), True).Length <> 0 Then 'parrent

                        Dim t As TreeNode = Me.tvInfo.Nodes.Find("C_" & _sFields(5), True)(0)
                        t.Expand()
                        t = t.Nodes.Add("C_" & _sFields(0), _sFields(2), "FOLDER", "FOLDER")
                        t.Tag = _sFields(0)
                        t.ForeColor = ColorTranslator.FromOle(Class5.contactModule.GetLabelColor(CShort(_sFields(7))))

                    End If

                Else

                    Dim t As TreeNode = Me.tvInfo.Nodes.Find("C_" & _sFields(0), True)(0)

                    t.Text = _sFields(2)
                    t.ForeColor = ColorTranslator.FromOle(Class5.contactModule.GetLabelColor(CShort(_sFields(7))))
                    t = Nothing

                End If


            Else

                listItem = Nothing

                ' Lookup order is first the plain key "C_<id>", then the ghost key
                ' "C_<id>_<pictureID>". A new item is created only when neither key exists.
                If Not Me.lvInfo.Items.ContainsKey(("C_" + _sFields(0))) Then
                    If Not Me.lvInfo.Items.ContainsKey(("C_" + _sFields(0) + "_" & CInt(pictureID))) Then

                        ' MapList must be wrapped in commas to match. For example, ",8," matches
                        ' pictureID 8 but "8" alone does not. S_ and T_ nodes admit every row here
                        ' and leave filtering to the checks further down.
                        If (CDbl(_sFields(5)) = pictureID Or InStr(_sFields(6), "," & pictureID & ",") Or (Me.tvInfo.SelectedNode.Name Like "S_*") Or (Me.tvInfo.SelectedNode.Name Like "T_*")) Then

                            listItem = Me.lvInfo.Items.Add("")
                            listItem.Name = "C_" & _sFields(0)

                            Dim imageKey As String

                            If _sFields(14) = "" Then
                                imageKey = "ANote"

                            Else
                                imageKey = "RDiary"

                            End If

                            ' A row shown under a folder other than its Parent is a ghost. For
                            ' example, with Parent 5, pictureID 8 and MapList ",8,", the key is
                            ' "C_<id>_8" and the image key is "GHOSTED_ANote".
                            If CDbl(_sFields(5)) <> pictureID Then

                                listItem.Name = listItem.Name & "_" & pictureID

                                imageKey = "GHOSTED_" + imageKey

                            End If

                            listItem.ImageKey = imageKey


                        End If

                    Else

                        listItem = Me.lvInfo.Items("C_" & _sFields(0) & "_" & pictureID)

                    End If

                Else
                    listItem = Me.lvInfo.Items("C_" & _sFields(0))

                End If

                If Not listItem Is Nothing Then
                    ok = True

                    ' Preview mode 0 shows the subject and 1 shows the body. Mode 2 shows the
                    ' subject, or the body when the subject is empty. Mode 3 keeps the existing
                    ' text.
                    no = Val(Class5.smethod_86("Memo", "Preview", "2"))
                    If no = 0 Then
                        listItem.Text = Class5.TextCutter(_sFields(2))
                    ElseIf no = 1 Then
                        listItem.Text = Class5.TextCutter(_sFields(15))
                    ElseIf no = 2 Then
                        If _sFields(2) = "" Then
                            listItem.Text = Class5.TextCutter(_sFields(15))
                        Else
                            listItem.Text = Class5.TextCutter(_sFields(2))
                        End If
                    ElseIf no = 3 Then

                    End If


                    ' Sub-item i+1 holds code desc(i), because sub-item 0 is the item text.
                    ' Existing sub-items are reused, so a refresh updates cells in place. A code
                    ' not listed below gives an empty cell.
                    For i = 0 To desc.Length - 1
                        Dim value As String = ""
                        ' Nothing here is DateTime.MinValue, and the test further down treats that
                        ' value as "no date".
                        Dim dTime As DateTime = Nothing
                        histKey = Val(desc(i))
                        If histKey = 21 Then
                            value = Class5.noteModule.FormatTags(_sFields(13))
                        ElseIf histKey = 11 Then
                            value = _sFields(8)
                        ElseIf histKey = 14 Then
                            value = _sFields(3)
                            dTime = Class5.ParseDate(_sFields(3))
                        ElseIf histKey = 13 Then
                            value = _sFields(4)
                            dTime = Class5.ParseDate(_sFields(4))
                        ElseIf histKey = 15 Then
                            value = _sFields(9)
                        ElseIf histKey = 16 Then
                            value = _sFields(10)
                        ElseIf histKey = 17 Then
                            value = _sFields(11)
                        ElseIf histKey = 18 Then
                            value = _sFields(12)
                        ElseIf histKey = 20 Then
                            ' Code 20 leaves value empty, so the cell shows only a parsed Date.
                            dTime = Class5.ParseDate(_sFields(14))
                        End If

                        If (listItem.SubItems.Count <= i + 1) Then
                            newItem = listItem.SubItems.Add(value)
                        Else
                            newItem = listItem.SubItems(i + 1)
                        End If

                        If dTime <> Nothing Then
                            newItem.Text = Class5.common_0.FriendlyDate(dTime)
                            newItem.Tag = dTime
                        Else
                            newItem.Text = value
                        End If
                    Next

                    listItem.Tag = _sFields(0)

                    ' Items are built first and then removed if they do not match the selected
                    ' node. Under a T_ node, Tag must contain ",<name after T_>,". Under other
                    ' non-S_ nodes, rows that have a Date are dropped while HideDiary is on.
                    If Not (Me.tvInfo.SelectedNode.Name Like "S_*") Then
                        If Me.tvInfo.SelectedNode.Name Like "T_*" Then
                            If InStr(_sFields(13), "," & Me.tvInfo.SelectedNode.Name.Substring(2) & ",") Then
                            Else
                                listItem.Remove()
                            End If
                        ElseIf oldDiary Then

                            If _sFields(14) = "" Then
                            Else
                                listItem.Remove()
                            End If
                        End If
                    Else
                        ' Under an S_ node, the Tag also carries the Date. Undated rows are
                        ' dropped, and dated rows must match the node name as a prefix of
                        ' "S_yyyyMMdd". A node named "S_" plus a year and month therefore keeps
                        ' every day of that month.
                        listItem.Tag = _sFields(0) & "_" & _sFields(14)
                        If (_sFields(14) = "") Then
                            listItem.Remove()
                        ElseIf (Me.tvInfo.SelectedNode.Name <> Class5.ParseDate(_sFields(14)).ToString("S_yyyyMMdd").Substring(0, Me.tvInfo.SelectedNode.Name.Length)) Then
                            listItem.Remove()
                        End If
                    End If

                End If

            End If

        Next

        ' ok is true when at least one row produced an item, even if filtering removed every item
        ' afterwards. That case ends in ShowNoItem.
        If ok Then

            If Not Me.lvInfo.FocusedItem Is Nothing Then
                Me.lvInfo.FocusedItem.Selected = True

                ' Details are refreshed only when BindPanel.Tag does not already hold "Note_" plus
                ' the focused item's Tag. BindPanel.Tag is cleared before ShowSelectedInfo runs.
                If "Note_" & Me.lvInfo.FocusedItem.Tag <> Class5.dbmail_0.BindPanel.Tag Then
                    Class5.dbmail_0.BindPanel.Tag = ""

                    ShowSelectedInfo(Me.lvInfo.FocusedItem, False)


                End If


            ElseIf Me.lvInfo.Items.Count = 0 Then
                ShowNoItem("nonote.htm")


            Else

                ' With no focused item, the first item is selected and shown.
                Me.lvInfo.Items.Item(0).Selected = True
                ShowSelectedInfo(Me.lvInfo.Items.Item(0), False)
            End If

        End If

        note = Nothing
    End Sub

    Private Sub PanelFilter_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelFilter.Resize
        ' Sizing is skipped while LanguageCode is empty or bool_6 is set.
        If Class5.LanguageCode = "" Or bool_6 Then Exit Sub

        ' In views 7 and 9 the first column spans the whole list and the second column is hidden
        ' at width 0. Views 10 to 13 change nothing.
        Select Case Class5.CurrentView
            Case 7, 9

                Me.lvPlan.Columns(0).Width = Me.lvPlan.Width
                Me.lvPlan.Columns(1).Width = 0

            Case 10
            Case 11
            Case 12
            Case 13

        End Select

    End Sub

    Private Sub PanelFilter_SplitterMoved(ByVal sender As System.Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles PanelFilter.SplitterMoved
        ' Moving the splitter reuses the resize sizing, including its early exit.
        PanelFilter_Resize(sender, e)
    End Sub

    Private Sub tvFilter_AfterCollapse(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvFilter.AfterCollapse
        TreeExpand(e.Node, 0)
    End Sub

    Private Sub tvFilter_AfterExpand(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvFilter.AfterExpand
        TreeExpand(e.Node, 1)
    End Sub

    ''' <summary>
    ''' Each known node name maps to a section and key that receive expanded, which is 1 after
    ''' expanding and 0 after collapsing. Any other node name stores nothing.
    ''' </summary>
    Private Sub TreeExpand(ByVal node As TreeNode, ByVal expanded As Int16)

        Dim s As String
        Dim r As String

        s = node.Name

        If s = "TasksRange" Then
            Class5.smethod_87("Task", "ExpandRange", expanded)

        ElseIf s = "TasksAll" Then

            Class5.smethod_87("Task", "ExpandState", expanded)

        ElseIf s = "UsersAll" Then

            ' The UsersAll state goes to the Task section in view 9 and to Calendar in every other
            ' view.
            Class5.smethod_87(IIf(Class5.CurrentView = 9, "Task", "Calendar"), "ExpandUser", expanded)

        ElseIf s = "CatAll" Then


            ' In any view other than 7, 9 or 13, r is still Nothing when smethod_87 is called.
            If Class5.CurrentView = 7 Then
                r = "Calendar"

            ElseIf Class5.CurrentView = 9 Then
                r = "Task"

            ElseIf Class5.CurrentView = 13 Then
                r = "Mail"

            End If

            Class5.smethod_87(r, "ExpandCat", expanded)

        ElseIf s = "ShowTasksInCalendar" Then
            Class5.smethod_87("Calendar", "ExpandTask", expanded)

        ElseIf s = "ShowNotDoneTasksInCalendar" Then
            Class5.smethod_87("Calendar", "ExpandNotDoneTasks", expanded)

        ElseIf s = "MailAllAccounts" Then
            Class5.smethod_87("Mail", "ExpandAccounts", expanded)

        ElseIf s = "MailFilters" Then
            Class5.smethod_87("Mail", "ExpandFilter", expanded)

        End If

    End Sub

    ''' <summary>
    ''' The checked state is kept in ImageKey: CHECK_1 for both checkbox tags and OPTION_1 for
    ''' option nodes. Any other Tag returns False.
    ''' </summary>
    Private Function IsViewCheckButton2(ByVal node As TreeNode) As Boolean

        Dim o As Object = node.Tag

        If o = "CHECKBOX" Or o = "CHECKBOX2" Then
            Return node.ImageKey = "CHECK_1"

        ElseIf o = "OPTION" Then
            Return node.ImageKey = "OPTION_1"

        End If

        Return False

    End Function

    Private Sub tvFilter_AfterLabelEdit(ByVal sender As Object, ByVal e As System.Windows.Forms.NodeLabelEditEventArgs) Handles tvFilter.AfterLabelEdit

        If e.Label = "" Then
            ' An empty label cancels the edit, so the node keeps its old text and nothing is
            ' saved.
            e.CancelEdit = True

        Else

            ' The key is the node name from its fifth character on. The stored value is
            ' tab-separated, with the label in field 1.
            Dim s As String = Class5.smethod_86("Calendar", Mid(e.Node.Name, 5), "")
            Dim sArray() As String = Split(s, vbTab)

            ' Fewer than two fields are grown to five while field 0 is kept. For example, "x"
            ' becomes "x", Label and three empty fields once the label is set.
            If sArray.Length < 2 Then ReDim Preserve sArray(4)

            sArray(1) = e.Label
            s = Join(sArray, vbTab)

            Class5.smethod_87("Calendar", Mid(e.Node.Name, 5), s)

        End If

        ' Label editing is switched off after every edit, whether it was saved or cancelled, so it
        ' stays off until set again.
        Me.tvFilter.LabelEdit = False

    End Sub

    Private Sub tvFilter_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles tvFilter.MouseDown

        ' Clicks that hit no node are ignored.
        Dim tn As TreeNode = tvFilter.HitTest(e.Location).Node

        If tn Is Nothing Then Exit Sub

        If e.Button = Windows.Forms.MouseButtons.Right Then

            ' A right click never changes the selection. Only URL_ nodes open iCalMenu, with the
            ' node stored in its Tag.
            If tn.Name Like "URL_*" Then

                Me.iCalMenu.Tag = tn
                iCalMenu.Show(Me.tvFilter, e.Location)

            End If

            Return
        End If

        Me.tvFilter.SelectedNode = tn

        If tn.Tag = "CHECKBOX" Or tn.Tag = "CHECKBOX2" Then

            ' Clicks at or left of Bounds.X - 20 are ignored. The third argument is True only when
            ' the click lies past Bounds.X. For example, with Bounds.X 60, X up to 40 is ignored,
            ' 41 to 60 gives False, and 61 or more gives True.
            If e.X <= tn.Bounds.X - 20 Then Exit Sub

            method_174(tn, Not IsViewCheckButton2(tn), e.X > tn.Bounds.X)

        ElseIf tn.Tag = "OPTION" Then 'Global option

            ' When Class5.bool_2 is off, clicking an option that is already on does nothing, so an
            ' option cannot be unset this way. When bool_2 is on, a child node passes its parent's
            ' first child to method_174 and returns before method_200.
            If Not Class5.bool_2 Then
                If IsViewCheckButton2(tn) Then Exit Sub

                method_174(tn, True, False)

            Else

                If Not tn.Parent Is Nothing Then
                    method_174(tn.FirstNode, True, False)

                    Return

                End If

            End If

        End If
        ' Every left click that reaches this point runs method_200, including clicks on plain
        ' nodes and on root option nodes while bool_2 is on.
        method_200(tn)

    End Sub
End Class
End Namespace
