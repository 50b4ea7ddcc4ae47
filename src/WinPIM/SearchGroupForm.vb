' Edits one named search group, made of a name, a target group id, a check state and a list of
' rules, all held as one delimited string. On load, a non-empty EditingRule is split on ",;" into
' a header (split on ",,") and rule strings. Each rule is loaded into the combos by ShowRule and
' then listed by AddRule, which builds its caption from those combos. cmdOK_Click rebuilds the
' string from the header and the list item tags. It then merges it into the module's groups,
' joined by ";;", either replacing the entry equal to EditingRule or appending it.
Namespace WinPIM
Public Class SearchGroupForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Set only by cmdOK_Click after the groups have been written, so a caller can check it after
    ''' the form closes.
    ''' </summary>
    Public SavedFlag As String
    ''' <summary>
    ''' The serialized group being edited, or empty for a new group; cmdOK_Click also uses it to
    ''' allow the group's own name and to find the entry to replace.
    ''' </summary>
    Public EditingRule As String

    Private ControlBinder As New SearchDialog

    Private Sub lnkClose_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles CloseLink.LinkClicked
        Me.Close()
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Class5.common_0.ResourceLoadFormStrings(Me)

        ' Stretches LineLabel from 10 px right of lblCondition to 20 px short of the form's right
        ' edge.
        LineLabel.Left = lblCondition.Left + lblCondition.Width + 10
        LineLabel.Width = Me.Width - LineLabel.Left - 20

        ControlBinder.BindControls(txtGroup, cmdGroup, cboFields, cboType, cboLogic, txtFind, cboValue)
        ControlBinder.LoadFieldList(Class5.CurrentView)

        If EditingRule <> "" Then
            Dim rules As String()
            Dim index As Integer
            Dim header As String()
            ' For example, "Work,,12,,1,;3,,0,,2,,abc,,-1" gives the header Work / 12 / 1 and one
            ' five-field rule.
            rules = Split(EditingRule, ",;")
            header = Split(rules(0), ",,")
            txtName.Text = header(0)
            ' If no node "C_" plus the id exists anywhere in the tree, a resource string is shown,
            ' but Tag still keeps the id.
            If Class5.treeView_0.Nodes.Find("C_" & header(1), True).Length = 0 Then
                txtGroup.Text = ResourceStrings.GetString(33101)
            Else
                txtGroup.Text = Class5.smethod_100(Class5.treeView_0.Nodes.Find("C_" & header(1), True)(0).FullPath)
            End If
            txtGroup.Tag = header(1)
            chkGroup.CheckState = CInt(header(2))

            ' ShowRule must run first, because AddRule reads its caption from the controls
            ' ShowRule has just set.
            For index = 1 To rules.Length - 1
                ShowRule(rules(index))
                Call AddRule(rules(index))
            Next index
            RuleList.Items(0).Selected = True
        End If
        Class5.FitColumns(RuleList)
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles OkButton.Click
        Dim ruleText As String
        Dim savedGroups As String
        Dim index As Integer
        Dim groupName As String
        Dim moduleName As String

        If Class5.IsReadOnlyMode() Then Exit Sub

        If txtName.Text.Trim = "" Then
            MsgBox(ResourceStrings.GetString(20820), MsgBoxStyle.Exclamation)
            txtName.Focus()
            Exit Sub
        ElseIf RuleList.Items.Count = 0 Then
            MsgBox(ResourceStrings.GetString(60014), MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        ' View 11 is stored under Memo, 13 under Mail, and any other view under Contact.
        Select Case Class5.CurrentView
            Case 11
                moduleName = "Memo"
            Case 13
                moduleName = "Mail"
            Case Else
                moduleName = "Contact"
        End Select

        ' Shrinks the separator pairs in the name so it cannot split the serialized group.
        groupName = txtName.Text.Trim.Replace(",,", ",").Replace(";;", ";").Replace(",;", ",")

        ' A node with this name whose Tag differs from EditingRule belongs to another group; an
        ' equal Tag is the group being edited.
        If Class5.treeView_0.Nodes("search").Nodes.ContainsKey("search" & groupName) Then
            If Class5.treeView_0.Nodes("search").Nodes("search" & groupName).Tag <> EditingRule Then
                MsgBox(ResourceStrings.GetString(60013), MsgBoxStyle.Exclamation)
                txtName.Focus()
                Exit Sub
            End If
        End If


        ' Header first, for example "Work,,12,,1", then ",;" and the tag of each rule in list
        ' order.
        ruleText = groupName & ",," & txtGroup.Tag & ",," & chkGroup.CheckState
        For index = 0 To RuleList.Items.Count - 1
            ruleText = ruleText & ",;" & RuleList.Items(index).Tag
        Next index
        savedGroups = Class5.smethod_86(moduleName, "SearchGroup", "")
        ' With nothing saved yet, ruleText alone is written.
        If savedGroups <> "" Then
            If EditingRule = "" Then
                ruleText = savedGroups & ";;" & ruleText
            Else
                Dim groups As String() = Split(savedGroups, ";;")
                For index = 0 To groups.Length - 1
                    ' Entries are matched by whole-string equality; if none matches, the saved
                    ' groups are written back unchanged.
                    If groups(index) = EditingRule Then
                        groups(index) = ruleText
                        Exit For
                    End If
                Next index
                ruleText = Join(groups, ";;")
            End If
        End If
        Class5.smethod_87(moduleName, "SearchGroup", ruleText)
        Me.SavedFlag = True
        Me.Close()
    End Sub

    Private Sub cmdSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles SaveButton.Click
        Dim findValue As String, ruleText As String


        ' A visible value combo supplies its text as is; otherwise the typed text is trimmed and
        ' its separator pairs shrunk.
        If cboValue.Visible = True Then
            findValue = cboValue.Text
        Else
            findValue = txtFind.Text.Trim.Replace(",,", ",").Replace(";;", ";").Replace(",;", ",")
        End If
        ' Five fields joined by ",,": field item data, type index, logic item data, value text,
        ' value index, for example "3,,0,,2,,abc,,-1".
        ruleText = CStr(Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(cboFields, cboFields.SelectedIndex)) & ",," & CStr(cboType.SelectedIndex) & ",," & CStr(Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(cboLogic, cboLogic.SelectedIndex)) & ",," & findValue & ",," & CStr(cboValue.SelectedIndex)
        AddRule(ruleText)
    End Sub

    Private Sub AddRule(ByVal rule As String)
        Dim item As ListViewItem
        Dim caption As String

        ' The rule string serves as the item key, so a duplicate rule is only scrolled to and
        ' focused, never added twice.
        If RuleList.Items.ContainsKey(rule) = True Then
            RuleList.Items.Item(rule).EnsureVisible()
            RuleList.Items.Item(rule).Focused = True
        Else
            caption = cboFields.Text & " "
            If cboType.Visible = True Then caption = caption & " " & cboType.Text & " "
            caption = caption & cboLogic.Text & " "
            If cboValue.Visible = False Then
                caption = caption & txtFind.Text
            Else
                caption = caption & cboValue.Text
            End If
            item = RuleList.Items.Add(caption)
            item.Name = rule
            item.Tag = rule
        End If
    End Sub

    Private Sub ShowRule(ByVal rule As String)
        Dim parts As String()
        parts = Split(rule, ",,")
        ' A negative field id selects the first field.
        If parts(0) >= 0 Then
            SelectByItemData(cboFields, parts(0))
        Else
            cboFields.SelectedIndex = 0
        End If
        cboType.SelectedIndex = parts(1)
        SelectByItemData(cboLogic, parts(2))
        txtFind.Text = parts(3)
        cboValue.SelectedIndex = parts(4)
    End Sub

    ''' <summary>
    ''' Linear search by item data; with no match, index ends equal to Count and the selection is
    ''' left as it was.
    ''' </summary>
    Private Sub SelectByItemData(ByVal combo As System.Windows.Forms.ComboBox, ByVal value As Integer)
        Dim index As Integer
        For index = 0 To combo.Items.Count - 1
            If Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(combo, index) = value Then
                Exit For
            End If
        Next
        If index < combo.Items.Count Then
            combo.SelectedIndex = index
        End If
    End Sub

    Private Sub cmdRemove_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RemoveButton.Click
        ' Removes the focused item, which may differ from the selected one; does nothing if no
        ' item is focused.
        If Not RuleList.FocusedItem Is Nothing Then RuleList.FocusedItem.Remove()
    End Sub

    Private Sub lvRule_ItemSelectionChanged(ByVal sender As Object, ByVal e As System.Windows.Forms.ListViewItemSelectionChangedEventArgs) Handles RuleList.ItemSelectionChanged
        If Not RuleList.FocusedItem Is Nothing Then
            ' Name holds the rule string, so this reloads the focused rule into the editing
            ' controls.
            ShowRule(RuleList.FocusedItem.Name)
        End If
    End Sub

End Class
End Namespace
