' Event handlers on the export form for choosing the target folder and file, and for enabling the
' Next button. The main part maps source columns, held as MappingList rows, onto fields listed in
' FieldCombo. Each row's Tag holds the FieldCombo index it maps to, or -1 for a bracketed combined
' column. A floating FieldCombo is kept over the selected row, and a timer re-places it when the
' list scrolls. Mappings can be saved to and loaded from tab-separated text files, one
' "column<TAB>field" pair per line.
Imports System.IO
Imports Microsoft.VisualBasic
Imports System
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Namespace WinPIM
Partial Friend Class ExportForm
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' The MappingList top item index seen on the last timer tick, used to notice scrolling.
    ''' </summary>
    Private _lastTopIndex As Integer

    Public WithEvents cmdMapFile As System.Windows.Forms.Button

    Private Sub OnBrowseFolderClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim f As New FolderBrowserDialog
        f.ShowDialog()
        Dim filename As String
        filename = f.SelectedPath
        If filename = "" Then
            Exit Sub
        Else
            txtFolder.Text = filename
        End If
    End Sub

    ''' <summary>
    ''' Adds the field to both ContactListView, with the number in Tag, and FieldCombo, with the
    ''' number as item data. A field whose definition name is empty is left out of both.
    ''' </summary>
    Private Sub AddFieldItem(ByVal 필드번호_1 As Short)
        Dim 이름_1 As String
        이름_1 = AppState.FieldDefinitions.FieldDefineName(필드번호_1)
        If 이름_1 = "" Then
            '이름에 빈칸이면 해당 번호의 필드는 콤보에 존재하지 않는다.
        Else
            ContactListView.Items.Add(이름_1)
            ContactListView.Items(ContactListView.Items.Count - 1).Tag = 필드번호_1
            FieldCombo.Items.Add(이름_1)
            If 필드번호_1 <> 78 Then
                VB6.SetItemData(FieldCombo, FieldCombo.Items.Count - 1, 필드번호_1)
            Else
                VB6.SetItemData(FieldCombo, FieldCombo.Items.Count - 1, 78)
            End If
        End If
    End Sub

    Private Sub ApplyBorderFormat(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtBorder.TextChanged
        AppState.OnlyNumber(txtBorder)
    End Sub

    Private Sub UpdateNextButtonState(ByVal sender As Object, ByVal e As System.EventArgs)
        On Error GoTo 에러

        ' A blank file name always disables Next. Otherwise the name is cached in _currentFileName
        ' for the checks below.
        If Trim(txtFileName.Text) = "" Then
            cmdNext.Enabled = False
            Exit Sub
        Else
            _currentFileName = txtFileName.Text
        End If

        ' When Operation is above zero the file must already exist and be non-empty. FileLen
        ' raises an error for a missing file, and the handler then disables Next.
        If Operation <= 0 Then
            If AppState.ReportMode = False Then
                If FileType = 1 Or ImportSource = 13 Then
                    cmdNext.Enabled = AppState.IsValidFileOrFolderName(_currentFileName)
                Else
                    cmdNext.Enabled = Len(_currentFileName) > 0
                End If
            Else
                If chkOne.CheckState Or FileType = 1 Or FileType = 4 Or FileType = 5 Or FileType = 9 Or FileType = 10 Then
                    cmdNext.Enabled = AppState.IsValidFileOrFolderName(_currentFileName)
                Else
                    cmdNext.Enabled = Len(_currentFileName) > 0
                End If
            End If
        Else
            cmdNext.Enabled = FileLen(_currentFileName) > 0
        End If

        Exit Sub
에러:
        cmdNext.Enabled = False
    End Sub

    Private Sub ValidateFolderChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim tmpstring As String

        ' The text goes through AppState.CheckPath on a copy. Next is enabled only when the result
        ' differs from AppState.MainPath.
        tmpstring = txtFolder.Text
        AppState.CheckPath(tmpstring)
        cmdNext.Enabled = tmpstring <> AppState.MainPath
    End Sub

    Private Sub CopyPartFile(ByVal xyb_filename As String, ByVal path_name As String)
        ' Tries the exact name, then the ".yqb1" and ".yqb2" variants, and copies the first one
        ' found over any existing target. If none exists, nothing is copied.
        If AppState.FileExists(xyb_filename) Then
            My.Computer.FileSystem.CopyFile(xyb_filename, path_name, True)
        ElseIf AppState.FileExists(xyb_filename & ".yqb1") Then
            My.Computer.FileSystem.CopyFile(xyb_filename & ".yqb1", path_name, True)
        ElseIf AppState.FileExists(xyb_filename & ".yqb2") Then
            My.Computer.FileSystem.CopyFile(xyb_filename & ".yqb2", path_name, True)
        End If
    End Sub

    Private Sub DownloadServerFile(ByVal filename As String, ByVal path_name As String)
        ' An empty result means nothing was fetched. path_name is joined directly to filename, so
        ' it must already end with a separator.
        Dim filepath As String = AppState.MhtBuilder.GetFileFromServer(":" & filename, 2, "")

        If filepath = "" Then Exit Sub

        If filename <> "settings.xml" Then
            My.Computer.FileSystem.CopyFile(filepath, path_name & filename, True)
            AppState.InitFileAttributes(filepath)
        Else
            ' For settings.xml the returned string is written as the file's contents instead of
            ' being copied as a path.
            System.IO.File.WriteAllText(path_name & filename, filepath)
        End If
    End Sub
    Private Sub OnMappingItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles MappingList.ItemCheck
        ' Checking a mapped row unchecks the first other row with the same Tag, so that field is
        ' mapped from only one column. Rows tagged -1 never displace others.
        If e.NewValue = CheckState.Checked AndAlso MappingList.Items(e.Index).Tag <> -1 Then
            For i As Short = 0 To MappingList.Items.Count - 1
                If Not (i = e.Index) And MappingList.Items(i).Tag = MappingList.Items(e.Index).Tag Then
                    MappingList.Items(i).Checked = False
                    Exit For
                End If
            Next
        End If
    End Sub
    Private Sub SyncComboPosition(ByVal sender As Object, ByVal e As System.EventArgs) Handles MappingList.SelectedIndexChanged
        ' Errors are ignored, so an empty selection or a missing subitem simply skips the line
        ' that fails.
        On Error Resume Next

        FieldCombo.SelectedIndex = CInt(MappingList.SelectedItems(0).Tag)

        If MappingList.Focused Or FieldCombo.Focused Then
        Else
            FieldCombo.Visible = False
            Exit Sub
        End If

        If MappingList.SelectedItems.Count = 0 Then
            FieldCombo.Visible = False
            Exit Sub
        End If

        If MappingList.SelectedItems(0).Index < MappingList.TopItem.Index Then
            FieldCombo.Visible = False
            Exit Sub
        End If

        Dim r As Rectangle
        r = MappingList.SelectedItems(0).Bounds

        ' The combo is laid over the selected row. With the list at top 100 and the row's top at
        ' 40, the combo goes to 142. It stays visible only if 142 plus its height fits within the
        ' list's bottom edge, here 100 plus the list height.
        FieldCombo.Top = MappingList.Top + r.Top + 2
        If FieldCombo.Top + FieldCombo.Height > MappingList.Top + MappingList.Height Then
            FieldCombo.Visible = False
        Else
            FieldCombo.Visible = True
            FieldCombo.SelectedIndex = CInt(MappingList.SelectedItems(0).SubItems(2).Tag)
        End If
    End Sub
    ''' <summary>
    ''' Each timer tick compares the top item with the last one seen, and re-places the combo only
    ''' when the list has scrolled.
    ''' </summary>
    Private Sub OnListScroll(ByVal sender As Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        If _lastTopIndex <> MappingList.TopItem.Index Then
            _lastTopIndex = MappingList.TopItem.Index
            SyncComboPosition(Nothing, Nothing)
        End If
    End Sub
    Private Sub ExportMappingFile(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SaveMenuItem.Click
        Dim SaveFile As New SaveFileDialog
        SaveFile.ShowDialog()
        Dim tmpFileName As String
        tmpFileName = SaveFile.FileName
        If tmpFileName = "" Then Exit Sub

        ' An existing target file goes through AppState.InitFileAttributes before it is opened for
        ' output and overwritten.
        If Dir(tmpFileName) <> "" Then AppState.InitFileAttributes(tmpFileName)

        Dim i As Short
        Dim yn As Short

        yn = FreeFile()
        FileOpen(CInt(yn), tmpFileName, OpenMode.Output)

        For i = 0 To MappingList.Items.Count - 1
            If MappingList.Items(i).Checked = True Then
                ' Each checked row is written as its text, a tab, then the FieldCombo entry at the
                ' row's Tag index. ImportMappingFile reads this same layout back.
                PrintLine(CInt(yn), MappingList.Items(i).Text & vbTab & VB6.GetItemString(FieldCombo, MappingList.Items(i).Tag))
            End If
        Next

        FileClose(CInt(yn))
    End Sub
    Private Sub ImportMappingFile(ByVal sender As Object, ByVal e As System.EventArgs) Handles ExportMenuItem.Click
        Dim OpenFile As New OpenFileDialog
        OpenFile.ShowDialog()

        Dim tmpFileName As String
        tmpFileName = OpenFile.FileName
        If tmpFileName = "" Then Exit Sub

        Dim FNum As Short
        Dim LineStr As String

        Dim FindField As String
        Dim FieldValue As String
        Dim ItemFind As Short
        Dim li As ListViewItem

        FNum = FreeFile()
        FileOpen(CInt(FNum), tmpFileName, OpenMode.Input)
        Do While EOF(CInt(FNum)) = False
            LineStr = LineInput(CInt(FNum))

            ' InStr is 1-based. For "Name" & vbTab & "Full name" it returns 5, so FindField is
            ' "Name" and FieldValue is "Full name". Lines without a tab are ignored.
            ItemFind = InStr(1, LineStr, vbTab)

            If ItemFind <> 0 Then
                FindField = Strings.Left(LineStr, ItemFind - 1)
                FieldValue = Mid(LineStr, ItemFind + 1)

                For ItemFind = 0 To MappingList.Items.Count - 1
                    If MappingList.Items(ItemFind).Text = FindField Then
                        Call MatchFieldItem(FieldValue, ItemFind)
                        Exit For
                    End If
                Next

                ' When no row matched, the For loop leaves ItemFind equal to the item count. That
                ' value is also the index the new row will get, so MatchFieldItem then targets the
                ' newly added row. Only names containing "[" and "]" are added this way, tagged -1
                ' and blank until matched.
                If ItemFind = MappingList.Items.Count And FindField.IndexOf("[") >= 0 And FindField.IndexOf("]") > 0 Then
                    li = MappingList.Items.Add(FindField)
                    li.SubItems.Add("")
                    li.Tag = -1
                    Call MatchFieldItem(FieldValue, ItemFind)
                End If
            End If
        Loop

        FileClose(CInt(FNum))
        ' Re-places the combo over the current selection now that checks and Tags may have
        ' changed.
        SyncComboPosition(MappingList, New EventArgs)
    End Sub
    Private Sub MatchFieldItem(ByVal 아이템내용 As String, ByVal itemIndex As Integer)
        Dim i As Integer

        ' Looks for the FieldCombo entry whose text equals the saved field name. If found, the row
        ' is checked, its Tag becomes that combo index and column 1 shows the name. If not, the
        ' row is left unchanged.
        For i = 0 To FieldCombo.Items.Count - 1
            If VB6.GetItemString(FieldCombo, i) = 아이템내용 Then
                '찾은 필드와 같은 게 있으면
                MappingList.Items(itemIndex).Checked = True
                MappingList.Items(itemIndex).Tag = i
                MappingList.Items(itemIndex).SubItems.Item(1).Text = 아이템내용
                Exit For
            End If
        Next i
    End Sub
    Private Sub OnMapFileMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Button = Windows.Forms.MouseButtons.Left Then
            ListContextMenu.Show(cmdMapFile, e.X, e.Y)
        End If
    End Sub
    Private Sub OnMenuOpening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ListContextMenu.Opening
        ' A numeric item caption means the menu still shows resource ids. Its strings are then
        ' loaded once, on the first opening.
        If IsNumeric(ExportMenuItem.Text) Then
            AppState.MhtBuilder.ResourceLoadMenuStrings(Me.ListContextMenu)
        End If
    End Sub
    ''' <summary>
    ''' Double-clicking a selected entry behaves like pressing Next. Double-clicking empty space
    ''' does nothing.
    ''' </summary>
    Private Sub OnSelectionMouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles EntryListBox.MouseDoubleClick
        If EntryListBox.SelectedItems.Count = 0 Then Exit Sub
        OnNextClick(Nothing, Nothing)
    End Sub
    Private Sub OnBrowserNavigating(ByVal sender As Object, ByVal e As System.Windows.Forms.WebBrowserNavigatingEventArgs) Handles WebBrowser1.Navigating
        ' Only file URLs may load in the embedded browser; every other navigation is cancelled.
        If e.Url.IsFile = False Then e.Cancel = True
    End Sub
End Class
End Namespace
