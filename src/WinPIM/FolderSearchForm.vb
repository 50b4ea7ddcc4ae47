' Searches a chosen folder tree on a background worker for directories holding *.wpx files, or
' failing that *.wpf files, and lists each hit with its total size, newest file time and a type
' marker. The Find button starts the worker when idle and requests cancellation while it runs. The
' recursive search reports each hit through ReportProgress as one tab-joined string, which
' ProgressChanged splits into a list row on the UI thread. RunWorkerCompleted unlocks the
' controls, and OK stores the selected folder path in SelectedItemText before closing.
Namespace WinPIM
Public Class FolderSearchForm
    ''' <summary>
    ''' ProgressPercentage carries a type code, 1 for .wpx and 2 for .wpf, rather than a percentage.
    ''' </summary>
    Dim WithEvents bgSearch As New System.ComponentModel.BackgroundWorker
    Public SelectedItemText As String

    Private Sub FolderSearchForm_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Class5.common_0.ResourceLoadFormStrings(Me)
        BrowseButton.Height = FolderTextBox.Height
        FindButton.Height = FolderTextBox.Height
        ' Both flags must be set before RunWorkerAsync, or CancelAsync and ReportProgress throw
        ' InvalidOperationException.
        bgSearch.WorkerSupportsCancellation = True
        bgSearch.WorkerReportsProgress = True
        Class5.common_0.ResourceLoadFormStrings(FolderListView)
        FolderTextBox.Text = "C:\"
    End Sub

    Private Sub SearcFunc(sender As Object, e As EventArgs) Handles FindButton.Click
        ' The same button acts as Cancel, and cancellation is only noticed at the next directory
        ' or file check.
        If bgSearch.IsBusy Then
            bgSearch.CancelAsync()
        Else
            ' The path is checked before the controls are locked, so a bad path leaves the form
            ' editable.
            If Not IO.Directory.Exists(FolderTextBox.Text) Then
                MsgBox(ResourceStrings.GetString(41032), MsgBoxStyle.Exclamation)
                Exit Sub
            End If
            FindButton.Text = ResourceStrings.GetString(46013)
            FolderTextBox.ReadOnly = True
            BrowseButton.Enabled = False
            bgSearch.RunWorkerAsync()
        End If

    End Sub
    Private Sub Search4Data(ByVal path As String)
        ' Recursion is depth-first, and this return stops further descent once cancellation is
        ' requested.
        If bgSearch.CancellationPending Then Return
        ' Any exception, such as denied access, skips this directory and its subtree while sibling
        ' directories are still searched.
        Try
            Dim objWorkDir As New IO.DirectoryInfo(path)
            ' *.wpf is searched only when no *.wpx exists here, so each folder is reported at most
            ' once.
            If Not SearchFiles(objWorkDir, "*.wpx", 1) Then ' Haben wir hier WP-Daten ?
                SearchFiles(objWorkDir, "*.wpf", 2)
            End If
            For Each objSubDir As IO.DirectoryInfo In objWorkDir.GetDirectories
                Search4Data(objSubDir.FullName)
            Next
        Catch
            ' Really Nothing here ..
        End Try
    End Sub
    Private Function SearchFiles(objWorkDir As System.IO.DirectoryInfo, pattern As String, tipy As Integer) As Boolean
        ' Returning True on cancel also keeps the caller from running the *.wpf search.
        If bgSearch.CancellationPending Then Return True
        Dim objFileList As IO.FileInfo() = objWorkDir.GetFiles(pattern)
        Dim objFile As IO.FileInfo
        If objFileList.Length > 0 Then
            Dim mSize As Long
            Dim mLastTime As Date
            For Each objFile In objFileList
                ' mLastTime starts at Date.MinValue, so the first file's time always replaces it.
                mSize += FileLen(objFile.FullName)
                If mLastTime < FileDateTime(objFile.FullName) Then
                    mLastTime = FileDateTime(objFile.FullName)
                End If
            Next
            ' For files of 1000 and 3000 bytes, the message is the path, a tab, "4000", a tab and
            ' the newest time.
            bgSearch.ReportProgress(tipy, objWorkDir.FullName + vbTab + CStr(mSize) + vbTab + mLastTime.ToString)
            Return True
        End If
        Return False
    End Function
    Private Sub bgSearch_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles bgSearch.DoWork
        Search4Data(FolderTextBox.Text)
    End Sub
    Private Sub bgSearch_ProgressChanged(sender As Object, e As System.ComponentModel.ProgressChangedEventArgs) Handles bgSearch.ProgressChanged
        Dim T = Split(e.UserState.ToString(), vbTab)
        Dim oLL As ListViewItem = FolderListView.Items.Add(T(0))
        ' Integer division gives whole kilobytes, so 4000 \ 1024 shows "3 K".
        oLL.SubItems.Add(CStr(CLng(Val(T(1))) \ 1024) + " K")
        oLL.SubItems.Add(Class5.ParseDate(T(2)).Date)
        If e.ProgressPercentage = 1 Then
            oLL.SubItems.Add("")
        Else
            oLL.SubItems.Add(ResourceStrings.GetString(60036))
        End If
    End Sub

    Private Sub bgSearch_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles bgSearch.RunWorkerCompleted
        ' Runs after both normal completion and cancellation, restoring the button text and input.
        FindButton.Text = ResourceStrings.GetString(21902)
        FolderTextBox.ReadOnly = False
        BrowseButton.Enabled = True
        Class5.common_0.ResourceLoadFormStrings(FolderListView)
    End Sub

    Private Sub BrowseButton_Click(sender As Object, e As EventArgs) Handles BrowseButton.Click
        Dim o = New FolderBrowserDialog
        o.ShowNewFolderButton = False
        If o.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If
        FolderTextBox.Text = o.SelectedPath
    End Sub

    Private Sub OkButton_Click(sender As Object, e As EventArgs) Handles OkButton.Click
        If FolderListView.GetNativeMessageResult() <> 0 Then
            SelectedItemText = FolderListView.SelectedItems(0).Text
        End If
        Me.Close()
    End Sub
    Private Sub OpenMenuItem_Click(sender As Object, e As EventArgs) Handles OpenMenuItem.Click
        ' The guard keeps SelectedItems(0) from being read on an empty selection.
        If FolderListView.SelectedItems.Count = 0 Then Return
        Class5.smethod_17(FolderListView.SelectedItems(0).Text, 0)
    End Sub

    Private Sub FolderContextMenu_Opening(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles FolderContextMenu.Opening
        ' A numeric item text means the menu strings have not been loaded yet.
        If IsNumeric(OpenMenuItem.Text) Then
            Class5.common_0.ResourceLoadMenuStrings(Me.FolderContextMenu)
        End If
        If FolderListView.GetNativeMessageResult() = 0 Then
            e.Cancel = True
        End If
    End Sub
End Class
End Namespace
