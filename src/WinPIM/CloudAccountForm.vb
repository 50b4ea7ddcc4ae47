' Dialog for adding or editing one cloud sync account, whose fields are read and written as
' SyncCloud entries keyed "MailAccount" plus the account number plus a field name. A nonzero
' AccountNumber set before the form loads selects an existing account to edit; zero means a new
' one, and OK then picks a free number. The service type drives which controls are shown, and OK
' saves only the options that are visible. The contacts group is kept as a numeric key in
' txtGroup.Tag, with readable text in txtGroup.
Imports WinPIM15.DBContact
Namespace WinPIM
Public Class CloudAccountForm
    Public AccountNumber As Integer
    Private Sub CloudAccountForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Class5.common_0.ResourceLoadFormStrings(Me)
        With CboType
            .Items.Add("Google")
            .Items.Add("iCloud")
            .Items.Add("Yahoo")
            .Items.Add("ownCloud")
            .Items.Add("CardDav")
            .Items.Add("CalDav")
            .SelectedIndex = 0
        End With
        ' Any nonzero AccountNumber counts as true here, so this branch edits an existing account.
        If AccountNumber Then
            CboType.SelectedIndex = CInt(Class5.smethod_86("SyncCloud", "MailAccount" & AccountNumber & "Type", 0))
            TxtUser.Text = Class5.smethod_86("SyncCloud", "MailAccount" & AccountNumber & "User", "")
            txtPwd.Text = StringDecode(Class5.smethod_86("SyncCloud", "MailAccount" & AccountNumber & "PWD", ""))
            TxtUrl.Text = Class5.smethod_86("SyncCloud", "MailAccount" & AccountNumber & "URL", "")
            FillGroup(CInt(Class5.smethod_86("SyncCloud", "MailAccount" & AccountNumber & "GROUP", "0")))
            chkGroup.Checked = CBool(Class5.smethod_86("SyncCloud", "MailAccount" & AccountNumber & "SUBGROUP", "1"))
            Dim iAction As Integer
            iAction = CInt(Class5.smethod_86("SyncCloud", "MailAccount" & AccountNumber & "Action", 1))
            ' Bit 0 of Action is calendar and bit 1 is contacts; the default of 1 turns on
            ' calendar only, and a stored 3 turns on both.
            ChkCalendar.Checked = Class5.smethod_40(iAction, 0)
            ChkContacts.Checked = Class5.smethod_40(iAction, 1)
        Else
            FillGroup(0)
        End If
    End Sub
    Private Sub FillGroup(ByVal iKey As Integer)
        ' The Tag holds the group key that OK saves; the text is only for display.
        txtGroup.Tag = iKey
        Select Case iKey
        ' Key 0 shows the root name, key 1 a fixed subgroup under it, and any other key takes its
        ' name from the contact group field.
        Case 0
            txtGroup.Text = ResourceStrings.GetString(30214)
        Case 1
            txtGroup.Text = ResourceStrings.GetString(30214) & "\" & ResourceStrings.GetString(50094)
        Case Else
            Dim cContact As New WinPIM15.DBContact.Item
            txtGroup.Text = ResourceStrings.GetString(30214) & cContact.FieldString(WinPIM15.DBContact.Item.FieldIndex.GROUP, CStr(iKey))
        End Select
    End Sub

    Private Sub CloudAccountForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub CboType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboType.SelectedIndexChanged
        ' Type indexes follow the order added on load: contacts are hidden for CalDav (5),
        ' calendar for CardDav (4), and the URL is shown for ownCloud, CardDav and CalDav (3 to
        ' 5).
        ChkContacts.Visible = CboType.SelectedIndex < 5
        ChkCalendar.Visible = Not (CboType.SelectedIndex = 4)
        ShowGroup(CboType.SelectedIndex < 5 And ChkContacts.Checked)
        TxtUrl.Visible = CboType.SelectedIndex >= 3
        lblURL.Visible = CboType.SelectedIndex >= 3
        LinkiCloud.Visible = CboType.SelectedIndex = 1
    End Sub

    Private Sub CmdOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CmdOk.Click
        If TxtUser.Text.Trim = "" Then
            MsgBox(ResourceStrings.GetString(20820), MsgBoxStyle.Exclamation)
            TxtUser.Focus()
            Exit Sub
        End If
        If txtPwd.Text.Trim = "" Then
            MsgBox(ResourceStrings.GetString(20820), MsgBoxStyle.Exclamation)
            txtPwd.Focus()
            Exit Sub
        End If
        ' The URL is required only when the selected type shows it.
        If TxtUrl.Visible And TxtUrl.Text.Trim = "" Then
            MsgBox(ResourceStrings.GetString(20820), MsgBoxStyle.Exclamation)
            TxtUrl.Focus()
            Exit Sub
        End If

        ' A new account takes the first number from 1 up whose User is empty or whose Deleted flag
        ' is "1"; with accounts 1 and 2 in use and 3 empty, it gets 3.
        If AccountNumber = 0 Then
            Do
                AccountNumber = AccountNumber + 1
            Loop Until Class5.smethod_86("SyncCloud", "MailAccount" & AccountNumber & "User", "") = "" Or _
            Class5.smethod_86("SyncCloud", "MailAccount" & AccountNumber & "Deleted", "") = "1"
        End If
        Class5.smethod_87("SyncCloud", "MailAccount" & AccountNumber & "Type", CboType.SelectedIndex)
        Class5.smethod_87("SyncCloud", "MailAccount" & AccountNumber & "User", TxtUser.Text)
        Class5.smethod_87("SyncCloud", "MailAccount" & AccountNumber & "PWD", StringEncode(txtPwd.Text))
        ' Clearing Deleted makes a reused slot active again.
        Class5.smethod_87("SyncCloud", "MailAccount" & AccountNumber & "Deleted", "")
        Class5.smethod_87("SyncCloud", "MailAccount" & AccountNumber & "URL", TxtUrl.Text.Trim)

        Class5.smethod_87("SyncCloud", "MailAccount" & AccountNumber & "GROUP", txtGroup.Tag)
        Class5.smethod_87("SyncCloud", "MailAccount" & AccountNumber & "SUBGROUP", chkGroup.Checked)
        Dim iAction As Integer
        ' Hidden boxes are left out, so CardDav never stores the calendar bit even if its box is
        ' checked; Google with both boxes checked stores 3.
        If ChkCalendar.Checked And ChkCalendar.Visible Then Class5.SetBit(iAction, 0)
        If ChkContacts.Checked And ChkContacts.Visible Then Class5.SetBit(iAction, 1)
        Class5.smethod_87("SyncCloud", "MailAccount" & AccountNumber & "Action", iAction)

        Me.Close()
    End Sub
    Private Sub ShowGroup(ByVal bVisible As Boolean)
        lblGroup.Visible = bVisible
        txtGroup.Visible = bVisible
        chkGroup.Visible = bVisible
        cmdGroup.Visible = bVisible
    End Sub

    Private Sub ChkContacts_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkContacts.CheckedChanged
        ShowGroup(ChkContacts.Checked)
    End Sub

    Private Sub cmdGroup_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdGroup.Click
        ' Val turns an empty or non-numeric Tag into 0, the root group.
        Dim iCurrentKey As Integer = CInt(Val(txtGroup.Tag))
        Dim sTitle As String = ResourceStrings.GetString(30214)
        Dim sNewGroup As String
        ' The text and key are updated only when BrowseFolder returns True, so cancelling keeps
        ' the current group.
        If Class5.common_0.BrowseFolder(sTitle, sNewGroup, iCurrentKey) Then
            txtGroup.Text = sNewGroup
            txtGroup.Tag = iCurrentKey
        End If
    End Sub

    Private Sub LinkiCloud_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkiCloud.LinkClicked
        Class5.smethod_17("https://appleid.apple.com/account/home", 0)
    End Sub
End Class
End Namespace
