' Copies the program folder to a removable drive chosen in cboDisc, and the data folders too
' unless in portable mode or the smethod_56 check fails. It then writes a winpim.ini there that
' points at the copied data. Timer1 keeps cboDisc in step with the ready removable drives.
' cmdGo_Click walks each folder twice through FileSysDialog: first to count files for the progress
' bar, then to copy. strTargetDataFolder must be set before each copying pass, because
' FileSysDialog builds its default target from it.
Imports System.IO
Namespace WinPIM
Public Class frmMoveable
    ''' <summary>
    ''' Sum of the counting passes; becomes the progress bar maximum.
    ''' </summary>
    Private lngTotalFiles As Integer
    ''' <summary>
    ''' Root that FileSysDialog copies folders into; kept ending in "\".
    ''' </summary>
    Private strTargetDataFolder As String

    Private Sub frmMoveable_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub
    Private Sub frmMoveable_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' A disabled cmdGo marks a copy in progress, so the user cannot close the form mid-copy.
        If e.CloseReason = CloseReason.UserClosing And cmdGo.Enabled = False Then
            e.Cancel = True

        End If
    End Sub
    Private Sub frmMoveable_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Class5.common_0.ResourceLoadFormStrings(Me)
    End Sub
    Private Sub cmdGo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdGo.Click
        Dim lngCopiedFiles As Integer
        If Class5.IsReadOnlyMode() Then Exit Sub
        Dim TargetDrive As String
        ' When smethod_56(False, 3) returns False, the user is warned and the data folders are
        ' left out below.
        Dim bolNotTransportable As Boolean = Not Class5.smethod_56(False, 3)
        If bolNotTransportable Then
            If MsgBox(TextFormatter(ResourceStrings.GetString(50408), ResourceStrings.GetString(21339), "", "") & Chr(13) & Chr(10) & ResourceStrings.GetString(50410), MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation) = MsgBoxResult.Cancel Then Exit Sub
        End If
        If Class5.IsPortableMode Then If MsgBox(ResourceStrings.GetString(50409) & Chr(13) & Chr(10) & ResourceStrings.GetString(50410), MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation) = MsgBoxResult.Cancel Then Exit Sub

        If cboDisc.Items.Count = 0 Then
            MsgBox(ResourceStrings.GetString(50405), MsgBoxStyle.Exclamation)
            Me.Close()
            Exit Sub
        End If

        ' Items read "label (X:)" as built by Timer1, so "USB (E:)" yields "E:" and then
        ' "E:\WinPIM".
        TargetDrive = Me.cboDisc.Text.Substring(Me.cboDisc.Text.Length - 3, 2)

        TargetDrive = TargetDrive & "\WinPIM"
        If Not Class5.FileExists(TargetDrive) Then
            MkDir(TargetDrive)
        Else
            ' The copies below overwrite files of the same name, so an existing folder needs
            ' consent.
            If MsgBox(ResourceStrings.GetString(50406), MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then Exit Sub
        End If

        TargetDrive = TargetDrive & "\"
        ' Finally re-enables the button even when a copy throws, which also lets the form close
        ' again.
        cmdGo.Enabled = False
        Try
        ' The program folder is walked with subfolders; the data folders only at their top level.
        FileSysDialog(Class5.string_29, True, True, lngTotalFiles)
        ' Data folders are skipped in portable mode or when the user may not take the data.
        If Not (Class5.IsPortableMode Or bolNotTransportable) Then FileSysDialog(Class5.DataFolder, False, True, lngTotalFiles)
        If Not (Class5.IsPortableMode Or bolNotTransportable) Then FileSysDialog(Class5.DataFolder & "attach", False, True, lngTotalFiles)
        If Not (Class5.IsPortableMode Or bolNotTransportable) Then FileSysDialog(Class5.DataFolder & "photo", False, True, lngTotalFiles)

        pb.Visible = True
        pb.Maximum = lngTotalFiles
        ' string_29 with a closing "\" gives an empty last name, so program files land directly in
        ' the WinPIM folder.
        strTargetDataFolder = TargetDrive
        FileSysDialog(Class5.string_29, True, False, lngCopiedFiles)
        ' The program goes to the WinPIM folder. The data folders below go to its Data
        ' subfolder, which matches LocalDataFolder in the INI file.
        strTargetDataFolder = TargetDrive & "Data"
        If Not Class5.FileExists(strTargetDataFolder) Then
            MkDir(strTargetDataFolder)
        End If
        ' The trailing "\" is needed because FileSysDialog appends the folder name directly.
        strTargetDataFolder = strTargetDataFolder & "\"

        ' With its closing "\", DataFolder lands in Data itself; "attach" and "photo" become
        ' Data\attach and Data\photo.
        If Not (Class5.IsPortableMode Or bolNotTransportable) Then FileSysDialog(Class5.DataFolder, False, False, lngCopiedFiles)
        If Not (Class5.IsPortableMode Or bolNotTransportable) Then FileSysDialog(Class5.DataFolder & "attach", False, False, lngCopiedFiles)
        If Not (Class5.IsPortableMode Or bolNotTransportable) Then FileSysDialog(Class5.DataFolder & "photo", False, False, lngCopiedFiles)

        'Save INI file
        Class5.common_0.SaveSettingEx(TargetDrive & "winpim.ini", "Setting", "UseINI", CStr(1))
        Class5.common_0.SaveSettingEx(TargetDrive & "winpim.ini", "Setting", "LocalDataFolder", "Data")
        ' Registration values are copied from the stored settings, written empty when missing.
        Class5.common_0.SaveSettingEx(TargetDrive & "winpim.ini", "Register6", "Name71", (Class5.smethod_1("WinPIM", "Register6", "Name71", "")))
        Class5.common_0.SaveSettingEx(TargetDrive & "winpim.ini", "Register6", "SN11", Class5.smethod_1("WinPIM", "Register6", "SN11", ""))
        Class5.common_0.SaveSettingEx(TargetDrive & "winpim.ini", "Setting", "Name71", Class5.smethod_1("WinPIM", "Setting", "Name71", ""))
        Class5.common_0.SaveSettingEx(TargetDrive & "winpim.ini", "Register6", "WABName", Class5.smethod_1("WinPIM", "Register6", "WABName", ""))
        Class5.common_0.SaveSettingEx(TargetDrive & "winpim.ini", "Register6", "WABCode", Class5.smethod_1("WinPIM", "Register6", "WABCode", ""))
        MsgBox(ResourceStrings.GetString(50407), MsgBoxStyle.Information)
        Finally
        cmdGo.Enabled = True
        End Try

        Me.Close()
    End Sub



    ''' <summary>
    ''' Every current item starts out in col, keyed by its text. Each ready removable drive is added
    ''' if absent and struck from col, so what remains in col are drives that have gone, and they
    ''' are removed from the list.
    ''' </summary>
    Private Sub Timer1_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            Dim col As Collection = New Collection
            Dim i, j As Integer
            For i = 0 To cboDisc.Items.Count - 1
                col.Add(cboDisc.Items.Item(i), CStr(cboDisc.Items.Item(i)))
            Next
            For Each d As IO.DriveInfo In My.Computer.FileSystem.Drives
                If d.DriveType = IO.DriveType.Removable And d.IsReady Then
                    Dim s As String
                    ' Label "USB" on "E:\" gives "USB (E:)".
                    s = d.VolumeLabel & " (" & d.Name.Substring(0, 2) & ")"
                    If Not cboDisc.Items.Contains(s) Then
                        cboDisc.Items.Add(s)
                    End If
                    If col.Contains(s) Then col.Remove(s)
                End If
            Next

            ' For each leftover, the last matching item is removed; Continue For skips the removal
            ' when none matches.
            For i = 1 To col.Count
                For j = cboDisc.Items.Count - 1 To 0 Step -1
                    If cboDisc.Items.Item(j) = col.Item(i) Then
                        GoTo L
                    End If
                Next
                Continue For
L:              cboDisc.Items.RemoveAt(j)
            Next
            ' Selects the first drive when nothing is selected.
            If cboDisc.Items.Count > 0 And cboDisc.SelectedIndex < 0 Then cboDisc.SelectedIndex = 0

        Catch
        End Try
    End Sub

    ''' <summary>Counts (countOnly) or copies the files of a folder, with its subfolders when asked,
    ''' into strTargetDataFolder: a folder named with a closing "\" into it, another into its own
    ''' subfolder there. count grows by one a file; a copied file moves the progress bar.</summary>
    Private Sub FileSysDialog(ByVal folder As String, ByVal withSubfolders As Boolean, ByVal countOnly As Boolean, ByRef count As Integer, Optional ByVal target As String = Nothing)
        ' Folder "C:\App\photo" with root "E:\WinPIM\Data\" gives "E:\WinPIM\Data\photo";
        ' "C:\App\" gives "E:\WinPIM\Data".
        If target Is Nothing Then target = (strTargetDataFolder & Mid(folder, InStrRev(folder, "\") + 1)).TrimEnd("\"c)
        If Not Directory.Exists(folder) Then Exit Sub
        ' A counting pass leaves the disk untouched.
        If Not countOnly Then Directory.CreateDirectory(target)
        For Each f As String In Directory.GetFiles(folder)
            count += 1
            If Not countOnly Then
                File.Copy(f, target & "\" & Path.GetFileName(f), True)
                ' Capping at Maximum avoids an out-of-range Value if files appeared since
                ' counting.
                pb.Value = Math.Min(count, pb.Maximum)
                ' Lets the bar repaint and messages run during the copy, which is why FormClosing
                ' must refuse closes.
                Application.DoEvents()
            End If
        Next
        If withSubfolders Then
            For Each d As String In Directory.GetDirectories(folder)
                ' Passing the target nests each subfolder under its parent's target; count is
                ' shared ByRef across the recursion.
                FileSysDialog(d, True, countOnly, count, target & "\" & Path.GetFileName(d))
            Next
        End If
    End Sub


End Class
End Namespace
