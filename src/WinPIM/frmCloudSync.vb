' Lists the cloud sync accounts stored under the "SyncCloud" section, numbered from 1, and lets
' the user add, edit or delete them and then start a sync. RefreshServers rebuilds the list from
' those numbered keys and puts each account's number in the row's Tag, which Edit and Delete use
' to build the keys they pass on. Add and Edit open CloudAccountForm modally and rebuild the list
' when it closes. bStart is set True only by Start, so it tells a start apart from a plain close.
Namespace WinPIM
Friend Class frmCloudSync
    Inherits System.Windows.Forms.Form

    Public bStart As Boolean

    Private Sub RefreshServers()
        Dim i As Integer
        Dim lv As System.Windows.Forms.ListViewItem

        lvCloud.Items.Clear()

        i = 1
        ' The scan runs from account 1 until a number has an empty User value, so any account
        ' after the first gap is not listed. Deleted accounts are skipped but still use up a
        ' number. For example, with accounts 1 to 3 and account 2 deleted, the list gets two rows
        ' tagged 1 and 3.
        While WinPIM.Class5.smethod_86("SyncCloud", "MailAccount" & CStr(i) & "User", "") <> ""
            If WinPIM.Class5.smethod_86("SyncCloud", "MailAccount" & CStr(i) & "Deleted", "") <> "1" Then
                lv = lvCloud.Items.Add("")

                ' Types 0, 1 and 2 get a service name; any other value leaves the first column
                ' blank.
                Select Case WinPIM.Class5.smethod_86("SyncCloud", "MailAccount" & CStr(i) & "Type", 0)
                    Case 0
                        lv.Text = "Google"
                    Case 1
                        lv.Text = "iCloud"
                    Case 2
                        lv.Text = "Yahoo"
                End Select

                lv.SubItems.Add(WinPIM.Class5.smethod_86("SyncCloud", "MailAccount" & CStr(i) & "User", ""))

                ' Action defaults to 1. A value of 3 shows both texts, and any value outside 1 to
                ' 3 adds no third column.
                Select Case WinPIM.Class5.smethod_86("SyncCloud", "MailAccount" & CStr(i) & "Action", 1)
                    Case 1
                        lv.SubItems.Add(ResourceStrings.GetString(30111))
                    Case 2
                        lv.SubItems.Add(ResourceStrings.GetString(30110))
                    Case 3
                        lv.SubItems.Add(ResourceStrings.GetString(30110) & ", " & ResourceStrings.GetString(30111))
                End Select

                ' This number is the only link from a row back to its stored keys.
                lv.Tag = i
            End If
            i = i + 1
        End While
        ' Selecting the first row gives Edit and Delete a target without a click.
        If lvCloud.Items.Count Then
            lvCloud.Items(0).Selected = True
        End If
    End Sub

    Private Sub cmdStart_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStart.Click
        ' With an empty list, Start opens the add dialog first. If no account exists afterwards,
        ' the form stays open and bStart stays False.
        If lvCloud.Items.Count = 0 Then
            cmdAdd_Click(Nothing, Nothing)
            If lvCloud.Items.Count = 0 Then
                Exit Sub
            End If
        End If
        bStart = True
        Me.Close()
    End Sub

    Private Sub frmCloudSync_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The sync mode is saved on every close, including Escape and the close after Start.
        WinPIM.Class5.smethod_87("SyncCloud", "Sync_Auto", cboSync.SelectedIndex)
    End Sub

    Private Sub cmdAdd_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdAdd.Click
        Dim f As New WinPIM.CloudAccountForm
        f.ShowDialog()
        ' The list is rebuilt whether the dialog was saved or cancelled, because the ShowDialog
        ' result is not checked.
        RefreshServers()
        f.Dispose()
    End Sub

    Private Sub cmdEdit_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEdit.Click
        If lvCloud.SelectedItems.Count = 0 Then Exit Sub
        Dim f As New WinPIM.CloudAccountForm
        f.AccountNumber = lvCloud.SelectedItems(0).Tag
        f.ShowDialog()
        RefreshServers()
        f.Dispose()
    End Sub

    Private Sub lvCloud_MouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles lvCloud.MouseDown
        If eventArgs.Clicks = 2 And eventArgs.Button = System.Windows.Forms.MouseButtons.Left Then cmdEdit_Click(Nothing, Nothing)
    End Sub

    Private Sub cmdDel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdDel.Click
        If lvCloud.SelectedItems.Count = 0 Then Exit Sub
        ' Cancel is the default button. On OK the account is only flagged Deleted and its PWD
        ' cleared. Its User value stays, so the scan in RefreshServers still goes past it.
        If MsgBox(ResourceStrings.FormatString(21120, lvCloud.SelectedItems(0).Text, "", ""), CType(MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton2, MsgBoxStyle)) = MsgBoxResult.Ok Then
            WinPIM.Class5.smethod_87("SyncCloud", "MailAccount" & lvCloud.SelectedItems(0).Tag & "Deleted", 1)
            WinPIM.Class5.smethod_87("SyncCloud", "MailAccount" & lvCloud.SelectedItems(0).Tag & "PWD", "")
            RefreshServers()
        End If
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        WinPIM.Class5.smethod_15(Me, 1008)
    End Sub

    Private Sub frmCloudSync_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub frmCloudSync_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Me.Load
        Call WindowLayoutLoad(Me)
    End Sub

    ''' <summary>Puts the language texts on the dialog, lists the cloud accounts and selects the
    ''' saved sync mode (manual or automatic).</summary>
    Private Sub WindowLayoutLoad(ByVal frm As frmCloudSync)
        WinPIM15.Common.ResourceLoadFormStrings(frm)
        RefreshServers()
        cboSync.Items.Add(ResourceStrings.GetString(50503))
        cboSync.Items.Add(ResourceStrings.GetString(50504))
        ' This has to run after the two Adds, because a SelectedIndex beyond the item count
        ' throws. Val turns the stored value into 0 or 1 here.
        cboSync.SelectedIndex = CInt(Val(WinPIM.Class5.smethod_86("SyncCloud", "Sync_Auto", 0)))
    End Sub
End Class
End Namespace
