' Manages accounts and groups in a two-page dialog. Page 0 shows a tree of All plus one node per
' group, and the accounts under the chosen node. Page 1 edits the name, password, level, access
' rights and e-mail. cmdNext_Click drives both pages and tells them apart by its own caption: on
' page 0 it moves forward, and on page 1 it calls ValidateData and then CreateUser, CreateGroup or
' ChangeUser. Rights are packed as level times 256 plus five access bits; GetAccessRights writes
' them, and opening an account for change reads them back.
Imports Microsoft.VisualBasic.Compatibility
Namespace WinPIM
Partial Friend Class frmUser
	Inherits System.Windows.Forms.Form
	Private Const UNKNOWN As Short = 0
	Private Const BLANK As Short = 1
	Private Const NUMSTRING As Short = 2
	Private Const NUMERIC As Short = 3
	Private Const ALPHA As Short = 4
	''' <summary>
	''' Random digits put into both password boxes when an account is opened for change; if they are
	''' still there on finish, the stored password is left as it is.
	''' </summary>
	Private DummyPassword As String
	''' <summary>
	''' Takes the name of the account or group last created, or the first listed name after a
	''' conversion.
	''' </summary>
	Public PUSER As String
	Public Password As String
    ''' <summary>
    ''' When set, Load starts in new-user mode, CreateUser closes the form after creating the
    ''' account, the user limit check is skipped, and remove is enabled even for non-admins.
    ''' </summary>
    Public bNew As Boolean
    Private m_AllUsers As New Collection
    Private m_UserList As New Collection
    ''' <summary>
    ''' The tree node last highlighted during a drag; tvGroup_DragDrop adds the user to this node's
    ''' group, not to the node under the drop point.
    ''' </summary>
    Private m_DragNode As TreeNode
    ''' <summary>
    ''' Set to 438 just before the edition message is shown, so that help asked from that message
    ''' opens the matching topic.
    ''' </summary>
    Private HelpID As Integer
    Public Sub New()
        MyBase.New()
        InitializeComponent()
        ' Wired here rather than with Handles. Setting SelectedNode in Load then raises
        ' AfterSelect, which fills the list for the first time.
        AddHandler Me.Load, AddressOf frmUser_Load
        AddHandler tvGroup.AfterSelect, AddressOf tvGroup_AfterSelect
    End Sub

    ''' <summary>Fills the levels, the access rights and the groups, and lists the users of
    ''' all groups; a first user (bNew) is made as a new user.</summary>
    Private Sub frmUser_Load(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim i As Short
        Class5.common_0.ResourceLoadFormStrings(Me)
        ' Levels 1 to 5; 5 administers the users, and a first user gets it.
        For i = 1 To 5
            cboLevel.Items.Add(CStr(i))
        Next
        cboLevel.SelectedIndex = 4
        ' One access right for each kind of data, kept as bits 0 to 4, all granted at first.
        For Each id As Integer In New Integer() {30110, 30111, 30115, 30117, 10414}
            lstAccess.Items.Add(ResourceStrings.GetString(id)).Checked = True
        Next
        ' The tree: all accounts, then one node a group.
        Dim users() As String = Class5.GetUserList(True, False)
        tvGroup.Nodes.Add("All", ResourceStrings.GetString(21111))
        For Each name As String In Class5.GetUserList(True, True)
            If Array.IndexOf(users, name) < 0 Then tvGroup.Nodes.Add("U_" & name, name, "GROUP", "GROUP")
        Next
        If bNew Then optNew.Checked = True
        tvGroup.SelectedNode = tvGroup.Nodes("All")
    End Sub

    ''' <summary>Lists the users and groups under All, or the members of the chosen group, with
    ''' their level.</summary>
    Private Sub tvGroup_AfterSelect(ByVal sender As Object, ByVal e As TreeViewEventArgs)
        Dim row As String
        Dim fields() As String
        lvUser.Items.Clear()
        ' Rows are split on Chr(0) and fields on Chr(1). Membership is tested against the Groups
        ' field with commas on both sides of the group name, so a group named "A" does not match
        ' one named "AB".
        For Each row In Split(Class5.user_0.Query("select name,Rights,IsGroup,Groups from users order by ROWID"), Chr(0))
            fields = Split(row, Chr(1))
            ' Skips any row with fewer than four fields, such as an empty row.
            If UBound(fields) < 3 Then Continue For
            If e.Node.Name = "All" OrElse InStr(fields(3), "," & e.Node.Text & ",") > 0 Then
                With lvUser.Items.Add(fields(0))
                    .ImageKey = IIf(Val(fields(2)) <> 0, "GROUP", "USER")
                    ' The level column is the high byte of Rights; for example, 799 \ 256 = 3.
                    .SubItems.Add(CStr(CInt(Val(fields(1))) \ 256))
                End With
            End If
        Next
        If lvUser.Items.Count > 0 Then
            lvUser.Items(0).Selected = True
            lvUser.Items(0).Focused = True
            ' Updates the remove button for the item just selected, as a click would.
            lvUser_MouseUp(lvUser, Nothing)
        End If
    End Sub

    ''' <summary>The rights of the account being made or changed: the level (1 to 5) in the high
    ''' byte, the checked access rights as bits 0 to 4 of the low byte.</summary>
    Private Function GetAccessRights() As Integer
        Dim rights As Integer
        Dim i As Short
        For i = 0 To 4
            If lstAccess.Items(i).Checked Then Class5.SetBit(rights, i)
        Next
        ' Level index 2 with all five boxes checked gives 3 * 256 + 31 = 799.
        Return (cboLevel.SelectedIndex + 1) * 256 + rights
    End Function

    Private Sub CreateUser()
        Dim strUser As String
        ' Tabs are stripped because the list from GetUsersList is split on tabs.
        strUser = Replace(Trim(txtName.Text), Chr(9), "")
        Me.PUSER = strUser
        Password = txtPassword.Text
        Class5.user_0.CreateUser(Me.PUSER, GetAccessRights(), Password, False, txtEMail.Text)
        ' A new user made while a group node is selected is also put into that group.
        If tvGroup.SelectedNode.Name = "All" Then
        Else
            Class5.user_0.AddUserToGroup(Me.PUSER, tvGroup.SelectedNode.Text)
        End If
        If Me.bNew = True Then
            Me.Close()
        End If
    End Sub
    Private Sub CreateGroup()
        Dim strGroup As String
        strGroup = Replace(Trim(txtName.Text), Chr(9), "")
        Me.PUSER = strGroup
        ' A group is stored as an account flagged as a group, with no password and no e-mail.
        Class5.user_0.CreateUser(Me.PUSER, GetAccessRights(), "", True, "")
        tvGroup.Nodes.Add("U_" & Me.PUSER, Me.PUSER, "GROUP", "GROUP")
    End Sub

    Private Function IsGroupView() As Boolean
        Dim result As Boolean = optGroup.Checked
        If result = False Then
            ' While changing an account, a focused group item also counts as a group view.
            If Not lvUser.FocusedItem Is Nothing And optChange.Checked Then
                result = lvUser.FocusedItem.ImageKey = "GROUP"
            End If
        End If
        Return result
    End Function

    ''' <summary>
    ''' Returns False unless the end is reached, so each Exit Function rejects the input.
    ''' </summary>
    Private Function ValidateData() As Boolean
        If Not txtName.ReadOnly Then
            Dim strValidName As String
            ' The name is normalized before any check, and the box is rewritten with the result.
            strValidName = Class5.common_0.GetValidFileName(txtName.Text, "")
            txtName.Text = Trim(strValidName)
            If txtName.Text = "" Then
                MsgBox(ResourceStrings.GetString(20709), MsgBoxStyle.Exclamation)
                txtName.Focus()
                Exit Function
            End If
            ' The duplicate check runs only while some list item is focused.
            If Not lvUser.FocusedItem Is Nothing Then
                Dim I As Short
                Dim AllUsers As Object
                Dim strExisting As String
                Dim strNewName As String
                AllUsers = Split(Class5.user_0.GetUsersList(), Chr(9))
                strNewName = LCase(txtName.Text)
                For I = 0 To UBound(AllUsers) Step 3
                    strExisting = LCase(AllUsers(I))
                    ' And binds tighter than Or. When changing, a name equal to another account's
                    ' name is rejected, but keeping the focused name passes, so "Ann" can become
                    ' "ann". When creating a user or a group, any match is rejected.
                    If strExisting = strNewName And strNewName <> LCase(lvUser.FocusedItem.Text) And (optNew.Checked = False And optGroup.Checked = False) Or (optNew.Checked Or optGroup.Checked) And strNewName = strExisting Then
                        MsgBox(ResourceStrings.GetString(41027), MsgBoxStyle.Exclamation)
                        txtName.Focus()
                        Exit Function
                    End If
                Next
            End If
        End If
        ' Groups have no password, so the password checks are skipped.
        If optGroup.Checked = True Then
        ElseIf Not txtPassword.ReadOnly Then
            If txtPassword.Text <> txtVerify.Text Then
                MsgBox(ResourceStrings.GetString(41028), MsgBoxStyle.Exclamation)
                Exit Function
            End If
            If txtPassword.Text = "" Then
                ' An empty password is accepted only after the user answers Yes.
                If MsgBox(ResourceStrings.GetString(41029), MsgBoxStyle.YesNo Or MsgBoxStyle.Exclamation) = MsgBoxResult.No Then
                    Exit Function
                End If
            End If
        End If
        ValidateData = True
    End Function

    Private Sub cboLevel_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboLevel.SelectedIndexChanged
        ' With edition 1, only level 5 may be chosen. Setting the index back to 4 raises this
        ' event again, but index 4 passes the test, so it does not loop.
        If cboLevel.SelectedIndex <> 4 AndAlso Class5.gEdition = 1 Then
            HelpID = 438
            MsgBox(ResourceStrings.GetString(20716), MsgBoxStyle.MsgBoxHelp)
            cboLevel.SelectedIndex = 4
        End If
    End Sub

    Private Sub cmdBack_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBack.Click
        cmdBack.Enabled = False
        fraPage(0).Visible = True
        fraPage(1).Visible = False
        ' Restoring this caption is what makes cmdNext_Click treat the next click as a page-0
        ' click.
        cmdNext.Text = ResourceStrings.GetString(21320)
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdEMail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEMail.Click
        Class5.smethod_15(Me, 426)
    End Sub

	Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click
        Dim iPos As Short
        Dim bytAccess(1) As Byte
		' Any caption other than string 21320 means page 1 is showing, so this click finishes the
		' action.
		If cmdNext.Text <> ResourceStrings.GetString(21320) Then
			If ValidateData Then
				If optNew.Checked Then
					CreateUser()
				ElseIf optGroup.Checked Then 
                    CreateGroup()
				Else
					' The dummy password is unchanged, so Nothing is passed as the password.
					If txtPassword.Text = DummyPassword Then
                        Class5.user_0.ChangeUser(Me.lvUser.FocusedItem.Text, txtName.Text, GetAccessRights(), txtEMail.Text, Nothing)
					Else
                        Class5.user_0.ChangeUser(Me.lvUser.FocusedItem.Text, txtName.Text, GetAccessRights(), txtEMail.Text, txtPassword.Text)
                        ' When the edited account is the one in Class5.string_4, the password kept
                        ' in Class5 is updated too.
                        If Me.lvUser.FocusedItem.Text = Class5.string_4 Then
                            Class5.gUserPassword = txtPassword.Text
                        End If
                        ' Runs after every password change, keyed by the data folder plus the new
                        ' name.
                        Class5.smethod_2("WinPIM", "UserPWD", Class5.DataFolder & txtName.Text, "")
					End If
                    ' A rename that only changes case does not count as a rename here.
                    If LCase(Me.lvUser.FocusedItem.Text) <> LCase(txtName.Text) Then
                        If Me.lvUser.FocusedItem.Text = Class5.string_4 Then
                            Class5.string_4 = txtName.Text
                            If Class5.IsMainRunning(0) <> 0 Then
                                ' If the main window is running, it is sent the data folder and
                                ' the new name, joined by a tab.
                                My.Forms.frmMain.txtMsg.Text = Class5.DataFolder & Chr(9) & Class5.string_4
                            End If
                        End If
                        Me.lvUser.FocusedItem.Text = txtName.Text
                    End If
                End If
                ' Unless the form closed, the list is reloaded and the dialog returns to page 0.
                If cmdBack.Visible And cmdBack.Enabled Then
                    tvGroup_AfterSelect(tvGroup, New TreeViewEventArgs(tvGroup.SelectedNode))
                    cmdBack_Click(cmdBack, New System.EventArgs())
                End If
			End If
        Else
            ' The limit is checked only for creation, and never in first-user mode.
            If bNew = False AndAlso (optGroup.Checked Or optNew.Checked) And Class5.IsUserLimitReached() Then
                Exit Sub
            End If
            ' Change works on the focused account; with none (e.g. an empty group shown) the
            ' dialog stays on page 0.
            If optChange.Checked AndAlso lvUser.FocusedItem Is Nothing Then Exit Sub
            ' Edition 1 cannot create groups; the dialog stays on page 0.
            If optGroup.Checked Then
                If Class5.gEdition = 1 Then
                    HelpID = 438
                    MsgBox(ResourceStrings.GetString(20716), MsgBoxStyle.MsgBoxHelp)
                    Exit Sub
                End If
            End If
			cmdNext.Text = ResourceStrings.GetString(21329)
			cmdBack.Enabled = True
			fraPage(0).Visible = False
			fraPage(1).Visible = True
			If optChange.Checked Then
                Dim I As Short
                Dim lvUser_Renamed As System.Windows.Forms.ListView
                Dim AllUsers As Object
                Dim NR As Short
                Dim DATA_Renamed As Integer
                AllUsers = Split(Class5.user_0.GetUsersList, Chr(9))
                ' GetUsersList gives name, rights and a third field for each account, so the loop
                ' steps by 3, and I + 1 is the rights field.
                For I = 0 To UBound(AllUsers) Step 3
                    If lvUser.FocusedItem.Text = AllUsers(I) Then
                        NR = CShort(Val(Mid(AllUsers(I + 1), iPos + 1)))
                        ' The first byte is taken as the access bits. Bit positions 0 to 4 set the
                        ' same five boxes that GetAccessRights reads.
                        Class5.common_0.CopyMemory(bytAccess, NR)
                        DATA_Renamed = bytAccess(0)
                        lstAccess.Items(0).Checked = Class5.smethod_40(DATA_Renamed, 0)
                        lstAccess.Items(1).Checked = Class5.smethod_40(DATA_Renamed, 1)
                        lstAccess.Items(2).Checked = Class5.smethod_40(DATA_Renamed, 2)
                        lstAccess.Items(3).Checked = Class5.smethod_40(DATA_Renamed, 3)
                        lstAccess.Items(4).Checked = Class5.smethod_40(DATA_Renamed, 4)
                        Exit For
                    End If
                Next
                lvUser_Renamed = lvUser
                Class5.RefreshListView(lvUser_Renamed)
                lvUser = CType(lvUser_Renamed, SortableListView)
                ' The level is read back from the list's level column, so 3 selects index 2.
                ' Edition 1 keeps the level 5 chosen in Load.
                If Class5.gEdition <> 1 And lvUser.FocusedItem.SubItems.Count > 1 Then
                    cboLevel.SelectedIndex = CInt(Val(lvUser.FocusedItem.SubItems.Item(1).Text) - 1)
                End If
				lblInfo.Text = ResourceStrings.GetString(21116) & lvUser.FocusedItem.Text
				lblNew.Text = ResourceStrings.GetString(21114)
                txtName.Text = lvUser.FocusedItem.Text
                Randomize()
                ' For example, 1234567.89 becomes "123456789" once the point is removed, and it is
                ' cut to at most 10 characters.
                DummyPassword = CStr(Rnd() * 10000000)
                DummyPassword = Microsoft.VisualBasic.Left(Replace(DummyPassword, ".", ""), 10)
                txtPassword.Text = DummyPassword
                txtVerify.Text = DummyPassword
                ' Quotes in the name are doubled so that the name stays inside the SQL string
                ' literal.
                txtEMail.Text = Class5.dbcontact_0.Query("select email from users where name='" & Replace(txtName.Text, "'", "''") & "'")
            ElseIf optNew.Checked Then
                lblInfo.Text = ResourceStrings.GetString(21125)
                lblNew.Text = ResourceStrings.GetString(21114)
                txtName.Text = ""
                txtPassword.Text = ""
                txtVerify.Text = ""
                txtEMail.Text = ""
            ElseIf optGroup.Checked Then
                lblInfo.Text = ResourceStrings.GetString(21130)
                lblNew.Text = ResourceStrings.GetString(21131)
                txtName.Text = ""
                txtEMail.Text = ""
            End If
            ' Hides the level, access and e-mail controls whenever a group is being made or
            ' changed.
            bGroupView()
        End If
    End Sub

    Private Sub bGroupView()
        Dim b As Boolean = IsGroupView()
        fraAccess.Visible = Not b
        lblLevel.Visible = Not b
        cboLevel.Visible = Not b
        lblEMail.Visible = Not b
        txtEMail.Visible = Not b
        cmdEMail.Visible = Not b
    End Sub

    Private Sub cmdRemove_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdRemove.Click
        If lvUser.FocusedItem Is Nothing Then Exit Sub
        ' The Class5.string_4 account cannot be deleted from All. lvUser_MouseUp applies the same
        ' test to the remove button.
        If lvUser.FocusedItem.Text = Class5.string_4 And tvGroup.SelectedNode.Index = 0 Then Exit Sub
        Dim SettingPath As String
        Dim res As MsgBoxResult
        res = MsgBox(ResourceStrings.FormatString(21120, lvUser.FocusedItem.Text, "", ""), MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.DefaultButton2)
        If res = MsgBoxResult.Ok Then
            ' Under All, the account is deleted along with its settings file. Under a group node,
            ' only its membership in that group is removed.
            If tvGroup.SelectedNode.Name = "All" Then
                Class5.user_0.DeleteUser(lvUser.FocusedItem.Text)
                ' Remove any user settings for this user
                SettingPath = Class5.DataFolder & "setting10_" & lvUser.FocusedItem.Text & ".INI"
                If Class5.FileExists(SettingPath) Then
                    Class5.smethod_126(SettingPath)
                End If

            Else
                Class5.user_0.RemoveUserFromGroup(lvUser.FocusedItem.Text, tvGroup.SelectedNode.Text)
            End If
            ' The tree node is removed before the list item, while FocusedItem still gives its
            ' name.
            If lvUser.FocusedItem.ImageKey = "GROUP" Then
                tvGroup.Nodes.RemoveByKey("U_" & lvUser.FocusedItem.Text)
            End If
            lvUser.Items.RemoveAt(lvUser.FocusedItem.Index)
        End If
    End Sub

    Private Sub frmUser_HelpRequested(ByVal sender As System.Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles MyBase.HelpRequested
        Class5.smethod_15(Me, HelpID)

    End Sub

    Private Sub hlblUpgrade_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles hlblUpgrade.Click
        Dim AllUsers As String
        Dim Pcount As Object
        ' Shell5 waits for the converter to exit, so the user list is read only after the
        ' conversion finishes.
        ' Both paths are quoted, as they may hold spaces; the folder's closing "\" is doubled so
        ' it does not escape the closing quote.
        Shell5("""" & Class5.string_29 & "convert7.exe"" """ & System.Text.RegularExpressions.Regex.Replace(Class5.user_0.DataFolder, "\\+$", "$0$0") & """")
        AllUsers = Class5.user_0.GetUsersList()
        If AllUsers = "" Then
            Exit Sub
        End If
        Pcount = Split(AllUsers, Chr(9))
        ' The first tab-separated field, the first account's name, is returned through PUSER.
        Me.PUSER = Pcount(0)
        Me.Close()
    End Sub
    Private Sub Shell5(ByRef strCommand As String, Optional ByRef intWindowStyle As Integer = 0)
        ' Wait is True, so the call blocks until the program exits. Style 0 runs it hidden.
        Shell(strCommand, CShort(intWindowStyle), True)
    End Sub
#Region "listviewDragDrop"

    Private Sub tvGroup_DragDrop(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvGroup.DragDrop
        If Not m_DragNode Is Nothing Then
            RemoverHighlight()
            Class5.user_0.AddUserToGroup(lvUser.FocusedItem.Text, m_DragNode.Text)
        End If
    End Sub
    Private Sub tvGroup_DragOver(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles tvGroup.DragOver
        Dim pt As Point = New Point(e.X, e.Y)
        pt = tvGroup.PointToClient(pt)
        Dim n As TreeNode
        n = CType(sender, System.Windows.Forms.TreeView).GetNodeAt(pt)
        Dim bContact As Boolean
        If Not n Is Nothing Then
            ' The target must be a group node, not All at index 0, and not the node already
            ' selected.
            If n.Name <> tvGroup.SelectedNode.Name And n.Index > 0 Then
                bContact = True
            End If
        End If
        If Not bContact Then
            e.Effect = DragDropEffects.None
            ' The previous highlight is always cleared first, so at most one node stays coloured.
            RemoverHighlight()
            Exit Sub
        End If
        e.Effect = DragDropEffects.Copy
        RemoverHighlight()
        n.BackColor = My.Forms.frmMain.RibbonManager1.Renderer.ColorTable.HighlightColor
        m_DragNode = n
    End Sub
    Private Sub RemoverHighlight()
        If Not m_DragNode Is Nothing Then
            m_DragNode.BackColor = Color.White
        End If

    End Sub
#End Region
    Private Sub txtPassword_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtPassword.Enter
        txtPassword.SelectionStart = 0
        ' Selects the whole text on entry, so typing replaces the dummy password rather than
        ' adding to it.
        txtPassword.SelectionLength = Len(txtPassword.Text)
    End Sub
    Private Sub txtVerify_Enter(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles txtVerify.Enter
        txtVerify.SelectionStart = 0
        txtVerify.SelectionLength = Len(txtVerify.Text)
    End Sub

    Private Sub lvUser_ItemDrag(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs) Handles lvUser.ItemDrag
        ' Groups start a drag with no allowed effect, so a group can never be dropped into another
        ' group.
        If lvUser.FocusedItem.ImageKey = "GROUP" Then
            DoDragDrop(e.Item, DragDropEffects.None)
        Else
            DoDragDrop(e.Item, DragDropEffects.Copy)
        End If

    End Sub

    Private Sub lvUser_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles lvUser.KeyUp
        ' Keyboard moves update the remove button too. Nothing is passed because lvUser_MouseUp
        ' does not read the event data.
        lvUser_MouseUp(sender, Nothing)
    End Sub

    Private Sub lvUser_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvUser.MouseUp
        If Not lvUser.FocusedItem Is Nothing Then
            ' Needs admin rights or first-user mode. The Class5.string_4 account can be removed
            ' only from a group node (index above 0), never from All.
            cmdRemove.Enabled = (Class5.gIsAdmin Or bNew) And (lvUser.FocusedItem.Text <> Class5.string_4 Or tvGroup.SelectedNode.Index > 0)
        End If
    End Sub
End Class
End Namespace
