' Registers the application with Windows as a mail client and mailto handler, and drives the
' style, task and field editors of the options form. RegisterMailClient and RegisterMailtoHandler
' write registry trees by walking down a chain of keys with NextKey, which closes each parent as
' it opens the child. Tree selection handlers copy a node's text, image key, colors and Tag into
' editor controls and decide which editors are writable. Leave and SelectionChanged handlers then
' write the edits back into the selected node. A combo box floats over the third column of
' lvField, and a timer tick keeps it aligned while the list scrolls; _canEdit gates editing
' throughout.
Imports Microsoft.Win32
Imports System.Security.Principal

Namespace WinPIM
Partial Friend Class OptionsForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When False, the tree handlers force the editors read-only or disabled, and UpdateFieldEditor
    ''' keeps FieldCombo hidden.
    ''' </summary>
    Private _canEdit As Boolean
    Friend WithEvents CaptionLabel As System.Windows.Forms.Label
    Friend WithEvents QuotaCombo As System.Windows.Forms.ComboBox
    Public WithEvents chkBackUp As System.Windows.Forms.CheckBox
    Public WithEvents lvAccount As SortableListView
    Public WithEvents cmdDefault As System.Windows.Forms.Button
    Public WithEvents cmdOpen As System.Windows.Forms.Button
    Public WithEvents cmdDel As System.Windows.Forms.Button
    Public WithEvents colorTaskBack As WinPIM16.ComboBoxColorPicker
    Public WithEvents colorTaskFore As WinPIM16.ComboBoxColorPicker
    Public WithEvents txtTaskTag As System.Windows.Forms.TextBox
    Public WithEvents tvTask As System.Windows.Forms.TreeView
    Public WithEvents cboLunar As System.Windows.Forms.ComboBox
    Public WithEvents colorCalendarBack As WinPIM16.ComboBoxColorPicker
    Public WithEvents txtPre As System.Windows.Forms.TextBox
    Public WithEvents cboStyle As System.Windows.Forms.ComboBox
    Public WithEvents txtStyle As System.Windows.Forms.TextBox
    Public WithEvents lblPre As System.Windows.Forms.Label
    Public WithEvents colorCalendarFore As WinPIM16.ComboBoxColorPicker
    Public WithEvents tvType As System.Windows.Forms.TreeView
    Public WithEvents cmdRestore As System.Windows.Forms.Button
    Public WithEvents cmdChange As System.Windows.Forms.Button
    Public WithEvents lvField As SortableListView
    Friend WithEvents FieldCombo As System.Windows.Forms.ComboBox
    Public WithEvents cmdPreDefine As System.Windows.Forms.Button
    Public WithEvents chkBackupMail As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' _Name picks the Clients category, so "Mail" gives Software\Clients\Mail\WinPIM under
    ''' LocalMachine. The key is opened writable and created if it is absent. Any exception is
    ''' swallowed by the empty Catch, so registration stops quietly part way through, keeping the
    ''' writes already made, and the Finally block closes whatever keys are still open.
    ''' </summary>
    Private Sub RegisterMailClient(_Name As String, Optional _CanStartMail As Boolean = False)
        Dim regClients As RegistryKey = Nothing
        Dim reg As RegistryKey = Nothing
        Dim reg2 As RegistryKey = Nothing
        Try
            Dim regMachine As RegistryKey = Registry.LocalMachine
            ' create root 
            regClients = regMachine.OpenSubKey("Software\Clients\" & _Name & "\WinPIM", True)
            If regClients Is Nothing Then regClients = regMachine.CreateSubKey("Software\Clients\" & _Name & "\WinPIM")
            '---default value
            regClients.SetValue("", ResourceStrings.GetText(2000))
            ' From here on reg holds only the deepest open key, because NextKey closes the
            ' previous one each time it creates a child.
            reg = regClients.CreateSubKey("shell")
            reg = NextKey(reg, reg, "open")
            reg = NextKey(reg, reg, "command")
            ' gAppPath is concatenated directly, so it must end with a path separator. The exe
            ' path is quoted to survive spaces, and %1 receives the argument passed by the shell.
            reg.SetValue("", """" & AppState.gAppPath & "WinPIM.exe"" %1")

            If _CanStartMail Then
                ' Passing regClients as the parent starts a new branch at the client root while
                ' closing the command key held in reg.
                reg = NextKey(reg, regClients, "Capabilities")
                reg = NextKey(reg, reg, "StartMenu")
                reg = NextKey(reg, reg, "UrlAssociations")

                ' These values are written by full path through AppState.SetRegistryValue with the
                ' same hive handle value, not through the open keys. The path is fixed to the Mail
                ' category whatever _Name was.
                AppState.SetRegistryValue(&H80000002, "SOFTWARE\Clients\Mail\WinPIM\Capabilities", "ApplicationDescription", "WinPIM, all-in-one Personal Information Manager")


                AppState.SetRegistryValue(&H80000002, "SOFTWARE\Clients\Mail\WinPIM\Capabilities\StartMenu", "Mail", "WinPIM")

                ' The value WinPIM.Url.Mailto names the class that RegisterMailtoHandler creates
                ' under ClassesRoot.
                AppState.SetRegistryValue(&H80000002, "SOFTWARE\Clients\Mail\WinPIM\Capabilities\UrlAssociations", "mailto", "WinPIM.Url.Mailto")

                reg = NextKey(reg, regClients, "InstallInfo")
                ' Each InstallInfo command runs the same exe with its own switch.
                AppState.SetRegistryValue(&H80000002, "SOFTWARE\Clients\Mail\WinPIM\InstallInfo", "HideIconsCommand", """" & AppState.gAppPath & "WinPIM.exe"" /spadhideicons")
                AppState.SetRegistryValue(&H80000002, "SOFTWARE\Clients\Mail\WinPIM\InstallInfo", "IconsVisible", 1)
                AppState.SetRegistryValue(&H80000002, "SOFTWARE\Clients\Mail\WinPIM\InstallInfo", "ReinstallCommand", """" & AppState.gAppPath & "WinPIM.exe"" /spadreinstall")
                AppState.SetRegistryValue(&H80000002, "SOFTWARE\Clients\Mail\WinPIM\InstallInfo", "ShowIconsCommand", """" & AppState.gAppPath & "WinPIM.exe"" /spadshowicons")

                reg = NextKey(reg, regClients, "Protocols")

                ' reg2 keeps the mailto key open so that both DefaultIcon and shell can be created
                ' beneath it. It is closed only in Finally.
                reg2 = reg.CreateSubKey("mailto")
                reg = NextKey(reg, reg2, "DefaultIcon")
                Call AppState.SaveIntoRegistry(reg, "", AppState.gAppPath & "WinPIM.exe ")

                reg = NextKey(reg, reg2, "shell")
                reg = NextKey(reg, reg, "open")
                reg = NextKey(reg, reg, "command")
                Call AppState.SaveIntoRegistry(reg, "", """" & AppState.gAppPath & "WinPIM.exe"" %1")

                ' Runs only on the mail-start path, after all registry writes have succeeded.
                CreateSendToShortcut(AppState.gAppPath & "WinPIM.exe", "WinPIM")

            End If

        Catch

        Finally
            ' Closes the children before the client root. reg is Nothing only if an exception
            ' struck before the shell key was created.
            If reg2 IsNot Nothing Then reg2.Close()
            If reg IsNot Nothing Then reg.Close()
            If regClients IsNot Nothing Then regClients.Close()
        End Try


    End Sub
    ''' <summary>
    ''' Uses the late-bound WScript.Shell COM object to save &lt;_LinkName&gt;.lnk in the current
    ''' user's SendTo folder. The link runs _AppName with the fixed argument "mailto:?attach=". The
    ''' icon location takes the form "path,index", so with the default _IconIndex it becomes
    ''' "...WinPIM.exe,0". Errors are not caught here, so they propagate to the caller; from
    ''' RegisterMailClient they land in its empty Catch.
    ''' </summary>
    Private Sub CreateSendToShortcut(_AppName As String, _LinkName As String, Optional _WorkDir As String = "", Optional _WindowStyle As Int16 = 0, Optional _IconIndex As Int16 = 0)
        Dim wsh As Object
        wsh = CreateObject("WScript.Shell")

        Dim s As Object

        s = wsh.CreateShortcut(wsh.SpecialFolders("Sendto") & "\" & _LinkName & ".lnk")
        s.TargetPath = _AppName
        s.WorkingDirectory = _WorkDir
        s.WindowStyle = _WindowStyle
        s.Arguments = "mailto:?attach="
        s.IconLocation = _AppName & "," & CStr(_IconIndex)
        s.save()

    End Sub

    ''' <summary>
    ''' Creates the WinPIM.Url.Mailto class under ClassesRoot, with icon index 0 of the exe and an
    ''' open command that passes %1. Like RegisterMailClient, it swallows every exception and closes
    ''' its keys in Finally.
    ''' </summary>
    Private Sub RegisterMailtoHandler()
        Dim regUrl As RegistryKey = Nothing
        Dim reg As RegistryKey = Nothing
        Try
            Dim regClasses As RegistryKey = Registry.ClassesRoot
            regUrl = regClasses.CreateSubKey("WinPIM.Url.Mailto")
            reg = regUrl.CreateSubKey("DefaultIcon")
            Call AppState.SaveIntoRegistry(reg, "", AppState.gAppPath & "WinPIM.exe,0")
            reg = NextKey(reg, regUrl, "shell")
            reg = NextKey(reg, reg, "open")
            reg = NextKey(reg, reg, "command")
            Call AppState.SaveIntoRegistry(reg, "", """" & AppState.gAppPath & "WinPIM.exe"" %1")

        Catch

        Finally
            If reg IsNot Nothing Then reg.Close()
            If regUrl IsNot Nothing Then regUrl.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Creates name under parent and closes oldKey in Finally, even when CreateSubKey throws. When
    ''' oldKey and parent are the same key, the child is returned already open before the parent is
    ''' closed, so callers can chain calls such as NextKey(reg, reg, "open").
    ''' </summary>
    Private Shared Function NextKey(oldKey As RegistryKey, parent As RegistryKey, name As String) As RegistryKey
        Try
            Return parent.CreateSubKey(name)
        Finally
            oldKey.Close()
        End Try
    End Function

    ''' <summary>
    ''' Stores the trimmed prefix text in the Tag of the selected type node, which TypeNodeSelected
    ''' reads back into txtPre. A node must be selected.
    ''' </summary>
    Private Sub SaveNodeTag(sender As Object, e As System.EventArgs) Handles txtPre.Leave
        tvType.SelectedNode.Tag = Trim(txtPre.Text)
    End Sub

    ''' <summary>
    ''' Blank or whitespace-only input is rejected by restoring the node's current text. Non-blank
    ''' input is copied untrimmed.
    ''' </summary>
    Private Sub SyncStyleName(sender As Object, e As System.EventArgs) Handles txtStyle.Leave
        If Trim(txtStyle.Text) <> "" Then
            tvType.SelectedNode.Text = txtStyle.Text
        Else
            txtStyle.Text = tvType.SelectedNode.Text
        End If
    End Sub

    ''' <summary>
    ''' Same rule as SyncStyleName, applied to the task tree.
    ''' </summary>
    Private Sub SyncTaskName(sender As Object, e As System.EventArgs) Handles txtTaskTag.Leave
        If Trim(txtTaskTag.Text) <> "" Then
            tvTask.SelectedNode.Text = txtTaskTag.Text
        Else
            txtTaskTag.Text = tvTask.SelectedNode.Text
        End If
    End Sub

    ''' <summary>
    ''' Item 0 draws only the background and focus box. Item n draws image "WEATHER" &amp; n from
    ''' MainForm.ImageList1, so index 3 uses "WEATHER3".
    ''' </summary>
    Private Sub DrawWeatherItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs)
        e.DrawBackground()
        e.DrawFocusRectangle()
        If e.Index > 0 Then e.Graphics.DrawImage(My.Forms.MainForm.ImageList1.Images("WEATHER" & e.Index), e.Bounds.Left, e.Bounds.Top)
    End Sub


    ''' <summary>
    ''' Same scheme as DrawWeatherItem with "FACE" keys, so index 2 draws "FACE2".
    ''' </summary>
    Private Sub DrawFaceItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs)
        e.DrawBackground()
        e.DrawFocusRectangle()
        If e.Index > 0 Then e.Graphics.DrawImage(My.Forms.MainForm.ImageList1.Images("FACE" & e.Index), e.Bounds.Left, e.Bounds.Top)
    End Sub

    ''' <summary>
    ''' Fills the style editors from the selected type node and sets their editability. Nodes named
    ''' "T_&lt;n&gt;" are numbered kinds; any other node gets locked style and name fields. For
    ''' numbered kinds when _canEdit is True, kinds 1 and 2 allow a style change but no rename,
    ''' kinds 0 and 16 lock style, name and prefix, and every other kind allows all three. A False
    ''' _canEdit overrides everything at the end.
    ''' </summary>
    Private Sub TypeNodeSelected(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tvType.AfterSelect
        Dim npNode As TreeNode
        Dim bAllowEdit As Boolean

        npNode = tvType.SelectedNode
        txtStyle.Text = npNode.Text
        If npNode.SelectedImageKey <> "EMPTY" Then
            ' Image keys have the form "Style<n>", so Mid from position 6 yields n; "Style4"
            ' selects index 4. Setting SelectedIndex here does not write back, because
            ' ApplyStyleKey ignores changes when cboStyle is not the active control.
            cboStyle.SelectedIndex = Val(Mid(npNode.SelectedImageKey, 6))
        Else
            cboStyle.SelectedIndex = 0
        End If
        colorCalendarBack.SelectedColor = npNode.BackColor
        If tvType.SelectedNode.Name Like "T_*" Then
            Dim lType As Integer
            ' "T_12" gives Mid "12" and kind 12, which is passed to AppState.AppointmentIndex for
            ' that kind's default back color.
            lType = Val(Mid(tvType.SelectedNode.Name, 3))
            colorCalendarBack.DefaultColor = AppState.AppointmentIndex.AppearancePropertiesForKind(lType, True)
        Else
            colorCalendarBack.DefaultColor = tvType.BackColor
        End If
        colorCalendarFore.SelectedColor = npNode.ForeColor

        colorCalendarFore.DefaultColor = tvType.ForeColor
        ' CStr of a Nothing Tag gives an empty string, so nodes without a prefix clear txtPre.
        txtPre.Text = CStr(npNode.Tag)
        ' Resets the prefix editor to writable before the kind rules below may lock it again.
        lblPre.Enabled = True : txtPre.ReadOnly = False
        If Not (npNode.Name Like "T_*") Then
            cboStyle.SelectedIndex = 0
            cboStyle.Enabled = False
            bAllowEdit = False
        Else
            If _canEdit Then
                Select Case CInt(Val(Mid(npNode.Name, 3)))
                    Case 1, 2
                        cboStyle.Enabled = True
                        bAllowEdit = False
                    Case 0, 16
                        cboStyle.Enabled = False
                        bAllowEdit = False
                        txtPre.ReadOnly = True
                        lblPre.Enabled = False
                    Case Else
                        cboStyle.Enabled = True
                        bAllowEdit = True
                End Select
            Else
                cboStyle.Enabled = False
                bAllowEdit = False
            End If
        End If

        txtStyle.ReadOnly = Not bAllowEdit
        ' Applied last so that no branch above can leave an editor writable when editing is not
        ' allowed.
        If Not _canEdit Then
            txtStyle.ReadOnly = True
            txtPre.ReadOnly = True
            cboStyle.Enabled = False
        End If


    End Sub

    ''' <summary>
    ''' Repeats the selection refresh on key release. Passing Nothing is harmless because
    ''' TypeNodeSelected never reads e.
    ''' </summary>
    Private Sub TypeNodeKeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles tvType.KeyUp
        TypeNodeSelected(sender, Nothing)
    End Sub

    ''' <summary>
    ''' Fills the task editors from the selected node. The default fore color comes from
    ''' AppState.ColorSettings for numbered "T_&lt;n&gt;" nodes and from the tree's own ForeColor
    ''' otherwise. Renaming is allowed only for numbered nodes at sibling position 2 or later while
    ''' _canEdit is True; the first two nodes keep their names.
    ''' </summary>
    Private Sub TaskNodeSelected(sender As Object, e As System.Windows.Forms.TreeViewEventArgs) Handles tvTask.AfterSelect
        Dim nType As TreeNode
        Dim bAllowEdit As Boolean

        nType = tvTask.SelectedNode
        txtTaskTag.Text = nType.Text
        colorTaskBack.SelectedColor = nType.BackColor
        colorTaskFore.SelectedColor = nType.ForeColor

        If Not (tvTask.SelectedNode.Name Like "T_*") Then
            colorTaskFore.DefaultColor = tvTask.ForeColor
        Else
            Dim lType As Integer
            lType = Val(Mid(tvTask.SelectedNode.Name, 3))
            colorTaskFore.DefaultColor = AppState.ColorSettings.ReadColor(CShort(lType), 0, 1, AppState.AppTitle)

        End If

        If nType.Name Like "T_*" Then
            If _canEdit Then
                If nType.Index <= 1 Then
                    bAllowEdit = False
                Else
                    bAllowEdit = True
                End If
            Else
                bAllowEdit = False
            End If
        Else
            bAllowEdit = False
        End If
        txtTaskTag.ReadOnly = Not bAllowEdit
    End Sub

    Private Sub TaskNodeKeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles tvTask.KeyUp
        TaskNodeSelected(sender, Nothing)
    End Sub

    ''' <summary>
    ''' Draws image "Style" &amp; index, the same key form that ApplyStyleKey writes and
    ''' TypeNodeSelected parses. Index 0 draws no image.
    ''' </summary>
    Private Sub DrawStyleItem(sender As Object, e As System.Windows.Forms.DrawItemEventArgs) Handles cboStyle.DrawItem
        e.DrawBackground()
        e.DrawFocusRectangle()
        If e.Index > 0 Then e.Graphics.DrawImage(My.Forms.MainForm.ImageList1.Images("Style" & e.Index), e.Bounds.Left, e.Bounds.Top)
    End Sub

    ''' <summary>
    ''' Writes the style only when the user changed the combo, detected by cboStyle being the active
    ''' control. Errors, such as no active control or no selected node, jump to the end. Index 0
    ''' writes "Style0", not "EMPTY".
    ''' </summary>
    Private Sub ApplyStyleKey(sender As Object, e As System.EventArgs) Handles cboStyle.SelectedIndexChanged
        On Error GoTo here
        If Me.ActiveControl.Name <> "cboStyle" Then Exit Sub

        tvType.SelectedNode.ImageKey = "Style" & cboStyle.SelectedIndex
        tvType.SelectedNode.SelectedImageKey = "Style" & cboStyle.SelectedIndex
here:
    End Sub

    Private Sub UpdateQuotaLabel(sender As Object, e As System.EventArgs) Handles QuotaCombo.SelectedIndexChanged
        ' The caption shows only for choices 0 and 1. Choice 1 formats resource 22649 with "500
        ' MB"; every other choice uses "50 MB".
        CaptionLabel.Visible = QuotaCombo.SelectedIndex < 2

        If QuotaCombo.SelectedIndex <> 1 Then
            CaptionLabel.Text = ResourceStrings.FormatText(22649, "50 MB", "", "")
        Else
            CaptionLabel.Text = ResourceStrings.FormatText(22649, "500 MB", "", "")
        End If
    End Sub
    ''' <summary>
    ''' True when the current Windows identity is in the built-in Administrators role.
    ''' </summary>
    Private Function IsRunningAsAdmin() As Boolean
        Dim winID As WindowsIdentity = WindowsIdentity.GetCurrent()
        Dim winPrincipal As WindowsPrincipal = New WindowsPrincipal(winID)

        Return winPrincipal.IsInRole(WindowsBuiltInRole.Administrator)
    End Function

    ''' <summary>
    ''' Any non-zero choice is reset to 0 while AppState.IsEditLocked is True. The reset raises this
    ''' event again with index 0, which passes straight through.
    ''' </summary>
    Private Sub LunarComboChanged(sender As Object, e As System.EventArgs) Handles cboLunar.SelectedIndexChanged
        If cboLunar.SelectedIndex > 0 Then
            If AppState.IsEditLocked() Then
                cboLunar.SelectedIndex = 0
                Exit Sub
            End If

        End If

    End Sub

    ''' <summary>
    ''' The four color handlers write the picker's choice directly into the selected node of their
    ''' tree, with no check for a missing selection.
    ''' </summary>
    Private Sub ApplyCalendarFore() Handles colorCalendarFore.SelectionChanged
        tvType.SelectedNode.ForeColor = colorCalendarFore.SelectedColor
    End Sub

    Private Sub ApplyCalendarBack() Handles colorCalendarBack.SelectionChanged
        tvType.SelectedNode.BackColor = colorCalendarBack.SelectedColor
    End Sub

    Private Sub ApplyTaskBack() Handles colorTaskBack.SelectionChanged
        tvTask.SelectedNode.BackColor = colorTaskBack.SelectedColor
    End Sub

    Private Sub ApplyTaskFore() Handles colorTaskFore.SelectionChanged
        tvTask.SelectedNode.ForeColor = colorTaskFore.SelectedColor
    End Sub

#Region "Multi-screen form"
    ''' <summary>
    ''' On OS major versions above 5, adds WS_EX_COMPOSITED so the window and its children paint
    ''' double-buffered. The getter is compiled only when _no_PocketPC is not "1".
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams

#If _no_PocketPC <> "1" Then
        Get
            If Environment.OSVersion.Version.Major > 5 Then
                Dim lp As CreateParams = MyBase.CreateParams

                lp.ExStyle = lp.ExStyle Or LibWin.WS_EX_COMPOSITED
                Return lp
            Else
                Return MyBase.CreateParams
            End If

        End Get
#End If

    End Property
#End Region

    ''' <summary>
    ''' The TopItem index of lvField seen on the last timer tick; a change means the list has
    ''' scrolled.
    ''' </summary>
    Dim _lastTopIndex As Int32
    Private Sub HelpLinkClicked(sender As Object, e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles SendMessageLink.LinkClicked
        AppState.AdvanceMsg(Me, 600)
    End Sub

    ''' <summary>
    ''' Shows FieldCombo over the selected row's third column, or hides it. The method acts only
    ''' while lvField has focus, so timer-driven calls do nothing otherwise. The combo stays hidden
    ''' when lvField.GetNativeMessageResult() returns 0, for row indexes 20 and above, for rows
    ''' scrolled above TopItem, and when its bottom edge would pass the list's bottom. Otherwise it
    ''' is placed at the row top plus 2 and preselects the index stored in SubItems(2).Tag.
    ''' </summary>
    Private Sub UpdateFieldEditor(sender As Object, e As System.EventArgs) Handles lvField.SelectedIndexChanged
        Dim lr As Rectangle

        If Not lvField.Focused Then Exit Sub

        cmdChange.Enabled = True
        cmdRestore.Enabled = True

        If lvField.GetNativeMessageResult() = 0 Then
            FieldCombo.Visible = False
            Exit Sub
        End If


        If lvField.SelectedItems(0).Index >= 20 Then
            FieldCombo.Visible = False
        ElseIf lvField.SelectedItems(0).Index >= lvField.TopItem.Index Then
            lr = lvField.SelectedItems(0).Bounds
            FieldCombo.Top = lvField.Top + lr.Top + 2
            If FieldCombo.Top + FieldCombo.Height <= lvField.Top + lvField.Height Then
                FieldCombo.Visible = _canEdit
                FieldCombo.SelectedIndex = lvField.SelectedItems(0).SubItems(2).Tag
            Else
                FieldCombo.Visible = False
                Exit Sub
            End If
        Else
            FieldCombo.Visible = False
            Exit Sub
        End If

    End Sub


    ''' <summary>
    ''' Despite the name, this handles SelectedIndexChanged. Only user changes (the combo has focus)
    ''' are copied back into the row's text and Tag. Choice 2 on a row with no stored
    ''' "Items_&lt;row+1&gt;" setting opens the predefine dialog; row 0 checks "Items_1".
    ''' cmdPreDefine is refreshed on every change, programmatic ones included.
    ''' </summary>
    Private Sub FieldEditorLeave(sender As Object, e As System.EventArgs) Handles FieldCombo.SelectedIndexChanged
        If FieldCombo.Focused Then
            lvField.SelectedItems(0).SubItems(2).Text = FieldCombo.SelectedItem
            lvField.SelectedItems(0).SubItems(2).Tag = FieldCombo.SelectedIndex

            lvField.Focus()
            ' And does not short-circuit, so the setting is read even when the index is not 2.
            If FieldCombo.SelectedIndex = 2 And AppState.GetAppSetting("Fields", "Items_" & lvField.SelectedItems(0).Index + 1, "") = "" Then

                If Not ShowFieldEditDialog() Then Exit Sub
            End If
        End If

        cmdPreDefine.Enabled = FieldCombo.SelectedIndex = 2
    End Sub

    ''' <summary>
    ''' Polls on each timer tick because scrolling raises no event here. It re-evaluates visibility
    ''' when the top row changes, then aligns the combo horizontally with the third column. The
    ''' width is the smaller of the column width and the space left minus 24: a column at 200 of
    ''' width 150 in a list 320 wide gives min(150, 96) = 96.
    ''' </summary>
    Private Sub PositionFieldEditor(sender As Object, e As System.EventArgs) Handles Timer1.Tick
        If _lastTopIndex <> lvField.TopItem.Index Then
            _lastTopIndex = lvField.TopItem.Index
            UpdateFieldEditor(Nothing, Nothing)
        End If

        If FieldCombo.Visible Then
            Dim lvs As ListViewItem
            lvs = lvField.SelectedItems(0)

            FieldCombo.Left = lvField.Left + lvs.SubItems(2).Bounds.Left + 2
            FieldCombo.Width = Math.Min(lvs.SubItems(2).Bounds.Width, lvField.Width - lvs.SubItems(2).Bounds.Left - 24)
            lvs = Nothing
        End If

    End Sub


    Private Sub EditFieldClick(sender As System.Object, e As System.EventArgs) Handles cmdPreDefine.Click
        ShowFieldEditDialog()

    End Sub
    ''' <summary>
    ''' Opens PreDefineForm modally for set number row index + 1 and returns True if that row's
    ''' "Items_" setting is non-empty afterwards. Otherwise it falls back to choice 1 and stores
    ''' that in the row. The resulting SelectedIndexChanged only refreshes cmdPreDefine, because the
    ''' combo is not focused.
    ''' </summary>
    Private Function ShowFieldEditDialog() As Boolean
        Dim fNote As New PreDefineForm
        fNote.ItemSet = lvField.SelectedItems(0).Index + 1

        fNote.ShowDialog()

        If AppState.GetAppSetting("Fields", "Items_" & lvField.SelectedItems(0).Index + 1, "") <> "" Then
            Return True
        End If

        FieldCombo.SelectedIndex = 1
        lvField.SelectedItems(0).SubItems(2).Text = FieldCombo.SelectedItem
        lvField.SelectedItems(0).SubItems(2).Tag = FieldCombo.SelectedIndex
        Return False
    End Function

    ''' <summary>
    ''' Enables the account buttons on a user selection change; nothing here disables them again.
    ''' </summary>
    Private Sub UpdateAccountButtons(sender As Object, e As System.EventArgs) Handles lvAccount.SelectedIndexChanged
        If Not lvAccount.Focused Then Exit Sub

        cmdDel.Enabled = True
        cmdOpen.Enabled = True
        cmdDefault.Enabled = True
    End Sub

    ''' <summary>
    ''' The mail backup option is usable only while general backup is checked.
    ''' </summary>
    Private Sub BackupMailCheckChanged(sender As Object, e As System.EventArgs) Handles chkBackUp.CheckedChanged
        chkBackupMail.Enabled = chkBackUp.Checked
    End Sub

End Class
End Namespace
