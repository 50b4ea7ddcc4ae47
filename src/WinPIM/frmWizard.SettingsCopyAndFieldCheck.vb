' Copies settings files into a local folder, either one at a time from what
' Class5.common_0.GetFileFromServer returns or in bulk from a folder by file filter. It also keeps
' the checks in lsSourceField so that checking an item clears one other item with the same Tag. A
' timer watches the list's top item and reruns the selection handler when it changes.
Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmWizard
    Inherits System.Windows.Forms.Form

    Private Sub CopySettingsFromString(ByVal strFile As String, ByVal strDestFolder As String)
        Dim strTemp As String
        strTemp = Class5.common_0.GetFileFromServer(":" & strFile, 2, "")
        ' An empty result leaves the destination untouched.
        If strTemp = "" Then Exit Sub
        ' For settings.xml the returned string is the file content itself; for any other name it
        ' is a path to a file, which overwrites the destination and is then passed to
        ' Class5.smethod_126.
        If strFile = "settings.xml" Then
            System.IO.File.WriteAllText(strDestFolder & strFile, strTemp)
        Else
            My.Computer.FileSystem.CopyFile(strTemp, strDestFolder & strFile, True)
            Class5.smethod_126(strTemp)
        End If
    End Sub

    Private Sub CopySettingsFromServer(ByVal strFromFolder As String, ByVal strToFolder As String, ByVal strFilter As String)
        ' Any error, such as a missing source folder or a locked file, is skipped, so a copy can
        ' end partway without notice.
        On Error Resume Next
        Dim i As Integer
        Dim str() As String
        str = System.IO.Directory.GetFiles(strFromFolder, strFilter)
        If str.Length > 0 Then
            For i = 0 To str.Length - 1
                ' The destination folder is only created when at least one file matches the
                ' filter.
                If FolderExists(strToFolder) = False Then
                    MkDir(strToFolder)
                End If
                My.Computer.FileSystem.CopyFile(str(i), strToFolder & GetFileName(str(i)), True)
            Next
        End If
    End Sub

    Private Sub lsSourceField_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles lsSourceField.ItemCheck
        If e.NewValue = CheckState.Checked Then
            ' Items tagged -1 may be checked alongside others. With two items tagged 3, checking
            ' the second unchecks the first, and Exit For clears only the first match found.
            If lsSourceField.Items(e.Index).Tag <> -1 Then
                Dim i As Short
                For i = 0 To lsSourceField.Items.Count - 1
                    If i <> e.Index And lsSourceField.Items(i).Tag = lsSourceField.Items(e.Index).Tag Then
                        lsSourceField.Items(i).Checked = False
                        Exit For
                    End If
                Next
            End If
        End If
    End Sub

    Private aj As Integer
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        ' Calls the selection handler with Nothing for both arguments whenever the top visible
        ' item changes.
        If aj <> lsSourceField.TopItem.Index Then
            aj = lsSourceField.TopItem.Index
            lsSourceField_SelectedIndexChanged(Nothing, Nothing)
        End If
    End Sub

End Class
End Namespace
