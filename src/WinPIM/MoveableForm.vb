' Prepares a removable drive to run WinPIM: it creates a WinPIM folder on the chosen drive, copies
' the resource folder and, unless skipped, the data, attach and photo folders into it, and writes
' a winpim.ini there. A timer keeps the drive list in the combo box in step with the removable
' drives that are currently ready. The Go handler makes two passes over the same folders. The
' first only adds to a total so the progress bar gets its maximum, and the second copies into the
' destination held in strUse.
Imports System.IO

Namespace WinPIM
Public Class MoveableForm
    ''' <summary>
    ''' Running total from the counting pass, used as the progress bar maximum.
    ''' </summary>
    Dim intTotal As Integer
    ''' <summary>
    ''' Destination folder for the copy pass; it is set before each SubDirCount call that copies.
    ''' </summary>
    Dim strUse As String

    Private Sub MoveableForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub MoveableForm_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' GoButton is disabled only while the copy runs, so the user cannot close the form in the
        ' middle of it; other close reasons still go through.
        If e.CloseReason = CloseReason.UserClosing And GoButton.Enabled = False Then e.Cancel = True
    End Sub

    Private Sub MoveableForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        MhtBuilder.ResourceLoadFormStrings(Me)
    End Sub

    Private Sub GoButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles GoButton.Click
        Dim intDone As Integer
        If CheckSetting() Then Exit Sub
        Dim blnNoIni As Boolean
        Dim strInstallPath As String

        ' When blnNoIni or AutoSwitch is set, the user must confirm, and both passes skip the data
        ' folders.
        blnNoIni = Not CheckSetting(False, 3)
        If blnNoIni Then
            If MsgBox(ResourceFormatString(CInt(ResourceGetFormString(50408)), ResourceGetFormString(21339), "", "") & vbCrLf & ResourceGetFormString(50410), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question) = MsgBoxResult.Cancel Then Exit Sub
        End If
        If AutoSwitch Then
            If MsgBox(ResourceGetFormString(50409) & vbCrLf & ResourceGetFormString(50410), MsgBoxStyle.OkCancel Or MsgBoxStyle.Critical Or MsgBoxStyle.Question) = MsgBoxResult.Cancel Then Exit Sub
        End If

        If DiscCombo.Items.Count = 0 Then
            MsgBox(ResourceGetFormString(50405), MsgBoxStyle.Exclamation)
            Me.Close()
            Exit Sub
        End If
        ' The drive letter is taken from the entry built by the timer, e.g. "STICK (E:)" has
        ' length 10, so Substring(7, 2) gives "E:".
        strInstallPath = DiscCombo.Text.Substring(DiscCombo.Text.Length - 3, 2)
        strInstallPath &= "\WinPIM"
        If Not FolderExist(strInstallPath) Then
            MkDir(strInstallPath)
        Else
            If MsgBox(ResourceGetFormString(50406), MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
        End If

        strInstallPath &= "\"

        ' The Finally block re-enables the button, so the close lock lifts even if a step throws.
        GoButton.Enabled = False
        Try
        ' Counting pass: the third argument True only adds to intTotal and copies nothing.
        SubDirCount(ResourcePath, True, True, intTotal)
        If Not (AutoSwitch Or blnNoIni) Then
            SubDirCount(DataPath, False, True, intTotal)
            SubDirCount(DataPath & "attach", False, True, intTotal)
            SubDirCount(DataPath & "photo", False, True, intTotal)
        End If

        Progress.Visible = True
        Progress.Maximum = intTotal

        strUse = strInstallPath
        ' Copy pass with the same folders and flags as the counting pass, so intDone can reach
        ' Progress.Maximum.
        SubDirCount(ResourcePath, True, False, intDone)
        strUse = strInstallPath & "Data"

        If Not FolderExist(strUse) Then MkDir(strUse)
        strUse &= "\"

        If Not (AutoSwitch Or blnNoIni) Then
            SubDirCount(DataPath, False, False, intDone)
            SubDirCount(DataPath & "attach", False, False, intDone)
            SubDirCount(DataPath & "photo", False, False, intDone)
        End If

        MhtBuilder.SaveSettingEx(strInstallPath & "winpim.ini", "Setting", "UseINI", 1)
        MhtBuilder.SaveSettingEx(strInstallPath & "winpim.ini", "Setting", "LocalDataFolder", "Data")

        ' Registration values are read from the current settings and copied into the new ini.
        MhtBuilder.SaveSettingEx(strInstallPath & "winpim.ini", "Register6", "Name71", GetSTR("WinPIM", "Register6", "Name71", ""))
        MhtBuilder.SaveSettingEx(strInstallPath & "winpim.ini", "Register6", "SN11", GetSTR("WinPIM", "Register6", "SN11", ""))
        MhtBuilder.SaveSettingEx(strInstallPath & "winpim.ini", "Setting", "Name71", GetSTR("WinPIM", "Setting", "Name71", ""))
        MhtBuilder.SaveSettingEx(strInstallPath & "winpim.ini", "Register6", "WABName", GetSTR("WinPIM", "Register6", "WABName", ""))
        MhtBuilder.SaveSettingEx(strInstallPath & "winpim.ini", "Register6", "WABCode", GetSTR("WinPIM", "Register6", "WABCode", ""))

        MsgBox(ResourceGetFormString(50407), MsgBoxStyle.Information)
        Finally
        GoButton.Enabled = True
        End Try
        Me.Close()
    End Sub

    Private Sub PollTimer_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles PollTimer.Tick
        Try
            ' The collection starts with every listed entry, keyed by its text. Drives still
            ' present are removed from it, so whatever is left belongs to drives that have gone.
            Dim coll As New Collection
            Dim i, j As Integer
            For i = 0 To DiscCombo.Items.Count - 1
                coll.Add(DiscCombo.Items(i), DiscCombo.Items(i))
            Next


            For Each Drive As DriveInfo In My.Computer.FileSystem.Drives
                Dim strPath As String
                If Drive.DriveType = System.IO.DriveType.Removable And Drive.IsReady Then
                    strPath = Drive.VolumeLabel & " (" & Drive.Name.Substring(0, 2) & ")"
                    If Not DiscCombo.Items.Contains(strPath) Then DiscCombo.Items.Add(strPath)
                    If coll.Contains(strPath) Then coll.Remove(strPath)
                End If
            Next
            For j = 1 To coll.Count
                ' Searches backwards and stops at the first match, so each leftover removes one
                ' entry.
                For i = DiscCombo.Items.Count - 1 To 0 Step -1
                    If DiscCombo.Items(i) = coll(j) Then
                        DiscCombo.Items.RemoveAt(i)
                        Exit For
                    End If
                Next
            Next
            ' Selects the first drive when nothing is selected, so the GoButton handler can read a
            ' drive letter from DiscCombo.Text.
            If DiscCombo.Items.Count > 0 And DiscCombo.SelectedIndex < 0 Then DiscCombo.SelectedIndex = 0
        Catch
        End Try
    End Sub
End Class
End Namespace
