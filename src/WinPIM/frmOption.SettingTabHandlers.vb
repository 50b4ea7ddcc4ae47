' Handlers for the option dialog's tabs that keep controls in step with one another as the user
' edits. Colour and style pickers write straight onto the selected node of tvType or tvTask. In
' the data-field tab, cboSelection floats over the third column of the selected lvField row as an
' in-place editor. Timer1_Tick re-runs the positioning whenever the list scrolls. Choosing item 2
' there opens frmPreDefine through ShowPreDefine for that row's list of values.
Imports System.Management
Imports WinPIM15
Namespace WinPIM
Partial Class frmOption
    Inherits System.Windows.Forms.Form
    Private int_0 As Integer
    ''' <summary>
    ''' Top visible row index of lvField as last seen by Timer1_Tick; a change means the list has
    ''' scrolled.
    ''' </summary>
    Private al As Integer
    Public WithEvents cmdDefault As System.Windows.Forms.Button
    Public WithEvents cmdDel As System.Windows.Forms.Button
#Region "Basic Setting"
    Private Sub cboStyle_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboStyle.SelectedIndexChanged
        On Error GoTo errosr
        ' Only a change made by the user in the combo itself updates the node, so setting the
        ' combo from code is ignored; a missing active control or selected node raises an error
        ' that jumps to errosr and ends the handler.
        If Me.ActiveControl.Name <> "cboStyle" Then Exit Sub
        ' The key is "Style" plus the index, e.g. index 3 gives "Style3"; both keys are set so the
        ' icon stays the same when the node is selected.
        tvType.SelectedNode.ImageKey = "Style" + cboStyle.SelectedIndex.ToString
        tvType.SelectedNode.SelectedImageKey = "Style" + cboStyle.SelectedIndex.ToString
errosr:
    End Sub

    Private Sub cboAttach_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboAttach.SelectedIndexChanged
        ' The limit label shows only for index 0 (50 MB) and index 1 (500 MB).
        lblSizeLimit.Visible = cboAttach.SelectedIndex < 2
        If cboAttach.SelectedIndex = 1 Then
            lblSizeLimit.Text = ResourceStrings.FormatString(22649, "500 MB", "", "")
        Else
            lblSizeLimit.Text = ResourceStrings.FormatString(22649, "50 MB", "", "")
        End If
    End Sub
    ''' <summary>
    ''' Builds a principal from the current Windows identity and checks membership in the built-in
    ''' Administrators role.
    ''' </summary>
    Private Function IsAdmin() As Boolean

        Dim wiCurrent As System.Security.Principal.WindowsIdentity
        Dim wpCurrent As System.Security.Principal.WindowsPrincipal

        wiCurrent = System.Security.Principal.WindowsIdentity.GetCurrent()
        wpCurrent = New System.Security.Principal.WindowsPrincipal(wiCurrent)

        Return wpCurrent.IsInRole(System.Security.Principal.WindowsBuiltInRole.Administrator)

    End Function
    Private Sub cboLunar_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLunar.SelectedIndexChanged
        ' When the data may not be changed (IsReadOnlyMode), any choice past the first is set back
        ' to index 0.
        If cboLunar.SelectedIndex > 0 Then
            If Class5.IsReadOnlyMode() = True Then cboLunar.SelectedIndex = 0
        End If
    End Sub
#End Region

#Region "Calendar And Mailbox"
    ''' <summary>
    ''' Colour changes are applied to the selected node at once, so the tree shows the result while
    ''' editing.
    ''' </summary>
    Private Sub colorCalendarFore_SelectionChanged() Handles colorCalendarFore.SelectionChanged
        tvType.SelectedNode.ForeColor = colorCalendarFore.SelectedColor
    End Sub
    Private Sub colorCalendarBack_SelectionChanged() Handles colorCalendarBack.SelectionChanged
        tvType.SelectedNode.BackColor = colorCalendarBack.SelectedColor
    End Sub
#End Region
#Region "Task Setting"
    Private Sub colorTaskBack_SelectionChanged() Handles colorTaskBack.SelectionChanged
        tvTask.SelectedNode.BackColor = colorTaskBack.SelectedColor
    End Sub
    Private Sub colorTaskFore_SelectionChanged() Handles colorTaskFore.SelectionChanged
        tvTask.SelectedNode.ForeColor = colorTaskFore.SelectedColor
    End Sub
#End Region
#Region "Data field"
    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            ' Only on an OS major version above 5 is the composited extended style added; older
            ' versions keep the base parameters unchanged.
            If Environment.OSVersion.Version.Major > 5 Then
                Dim cp As CreateParams = MyBase.CreateParams

                cp.ExStyle = cp.ExStyle Or &H2000000
                '0x2000000 = WS_EX_COMPOSITED  ' Paint all descendants of a window in bottom-to-top painting order using double-buffering. Windows 2000 and later only.
                Return cp
            Else
                Return MyBase.CreateParams
            End If
        End Get
    End Property
 

    Private Sub lnkSendMsg_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lnkSendMsg.LinkClicked
        Call Class5.smethod_15(Me, 600)
    End Sub
    Private Sub lvField_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvField.SelectedIndexChanged
        ' Also applies when Timer1_Tick calls this handler, so the combo is repositioned only
        ' while the list has focus.
        If Not lvField.Focused Then Exit Sub
        cmdChange.Enabled = True
        cmdRestore.Enabled = True
        If lvField.SelectedItems.Count = 0 Then
            cboSelection.Visible = False
            Exit Sub
        End If
        ' Only the first 20 rows (indexes 0 to 19) get the in-place combo.
        If lvField.SelectedItems(0).Index >= 20 Then
            cboSelection.Visible = False
            Exit Sub
        End If
        If lvField.SelectedItems(0).Index >= lvField.TopItem.Index Then
            Dim ft As System.Drawing.Rectangle
            ft = lvField.SelectedItems(0).Bounds
            ' Row bounds are relative to the list, so a list at Top 100 with a row at 40 puts the
            ' combo at 142.
            cboSelection.Top = lvField.Top + ft.Top + 2
            ' The combo is hidden if its bottom edge would fall below the list's bottom edge.
            If cboSelection.Top + cboSelection.Height <= lvField.Top + lvField.Height Then
                cboSelection.Visible = True
                ' The Tag of the third column holds the combo index chosen for that row.
                cboSelection.SelectedIndex = CInt(lvField.SelectedItems(0).SubItems(2).Tag)
            Else
                cboSelection.Visible = False
                Exit Sub
            End If
        Else
            cboSelection.Visible = False
            Exit Sub
        End If
    End Sub

    Private Sub cboSelection_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboSelection.SelectedIndexChanged
        If cboSelection.Focused Then
            lvField.SelectedItems(0).SubItems(2).Text = CStr(cboSelection.SelectedItem)
            lvField.SelectedItems(0).SubItems(2).Tag = cboSelection.SelectedIndex
            ' Focus moves back to the list before ShowPreDefine runs, so the nested index change
            ' it causes skips this write-back and only updates cmdPreDefine.
            lvField.Focus()
            ' Index 2 with an empty value list for row index+1 opens the dialog; if the list is
            ' still empty afterwards, the handler leaves early.
            If cboSelection.SelectedIndex = 2 And _
            Class5.smethod_86("Fields", "Items_" & lvField.SelectedItems(0).Index + 1, "") = "" AndAlso _
            Not ShowPreDefine() Then Exit Sub
        End If
        cmdPreDefine.Enabled = (cboSelection.SelectedIndex = 2)
    End Sub
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        ' Polls the top visible row; when it changes, the combo's vertical position and visibility
        ' are recomputed.
        If al <> lvField.TopItem.Index Then
            al = lvField.TopItem.Index
            lvField_SelectedIndexChanged(Nothing, Nothing)
        End If
        If cboSelection.Visible Then
            Dim lv As System.Windows.Forms.ListViewItem
            lv = lvField.SelectedItems(0)
            cboSelection.Left = lvField.Left + lv.SubItems(2).Bounds.Left + 2
            ' The width is capped so the combo ends 24 pixels before the list's right edge; e.g.
            ' list width 300, column left 200, column width 150 gives Min(150, 76) = 76.
            cboSelection.Width = Math.Min(lv.SubItems(2).Bounds.Width, lvField.Width - lv.SubItems(2).Bounds.Left - 24)
            lv = Nothing
        End If
    End Sub

    Private Sub cmdPreDefine_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPreDefine.Click
        ShowPreDefine()
    End Sub
    ''' <summary>
    ''' Returns True when the row's value list is non-empty after the dialog closes; otherwise falls
    ''' back to index 1, writes it into the row and returns False.
    ''' </summary>
    Private Function ShowPreDefine() As Boolean
        Dim New_PreDefine As frmPreDefine
        New_PreDefine = New frmPreDefine
        New_PreDefine.int_0 = lvField.SelectedItems(0).Index + 1
        New_PreDefine.ShowDialog()
        New_PreDefine.Dispose()
        If Class5.smethod_86("Fields", "Items_" & lvField.SelectedItems(0).Index + 1, "") = "" Then
            cboSelection.SelectedIndex = 1
            lvField.SelectedItems(0).SubItems(2).Text = CStr(cboSelection.SelectedItem)
            lvField.SelectedItems(0).SubItems(2).Tag = cboSelection.SelectedIndex
            Return False
        End If
        Return True
    End Function
#End Region
#Region "Reservation"

    Private Sub lvAccount_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lvAccount.SelectedIndexChanged
        If Not lvAccount.Focused Then Exit Sub
        ' Any selection made by the user enables the account buttons.
        cmdDel.Enabled = True
        cmdOpen.Enabled = True
        cmdDefault.Enabled = True
    End Sub
#End Region
#Region "Backup And DataBase"
  

    Private Sub chkBackUp_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkBackUp.CheckedChanged
        ' The backup-mail option is usable only while backup is on.
        chkBackupMail.Enabled = chkBackUp.Checked
    End Sub
#End Region

End Class
End Namespace
