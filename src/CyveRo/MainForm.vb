' Handles the main ribbon window: a shutdown sequence that can cancel or minimize instead of
' closing, the search box events, and a message filter for calendar navigation keys and Ctrl+S.
' Shared state lives in AppState, and AppState.nEditModule picks which tree, list and settings
' section each handler works on. On close, the window's position is saved. The stored file name is
' then put through a byte transform and compared with the result of ReadLicenseFile and
' DecodeHexWords, and a mismatch clears the registration data. DecodeHexWords must reset the seed
' fields before HexToChar and NextRandom run, because NextRandom changes them after every
' character.
Imports System.IO
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace CyveRo
Partial Friend Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter

    Private WithEvents SyncWorker As System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Leaves report mode and gives focus back to the WorkHours window, but only if that window is
    ''' still open.
    ''' </summary>
    Private Sub RestoreFocus(ByVal sender As Object, ByVal e As System.EventArgs)
        AppState.ReportMode = False
        If My.MyApplication.FormInstances.WorkHours.IsOpen Then
            My.MyApplication.FormInstances.WorkHours.Focus()
        End If
    End Sub

    ''' <summary>
    ''' Runs its steps in a fixed order: the unsaved-content prompt, closing the other forms, the
    ''' minimize-instead option, saving the layout, registration checks, and finally saving the
    ''' active module. Any step that sets e.Cancel returns before later steps write settings or
    ''' files.
    ''' </summary>
    Private Sub MainFormClosing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosingEventArgs)
        Dim i As Short
        Dim k As Integer
        Dim tmpStr As String
        Dim sKey As String
        Dim FormName As String
        Dim sSection As String
        Dim sValue As String
        Dim temp() As Byte
        Dim startTime2 As Single

        ' The prompt appears only when the content view is visible and archiving is on. Cancel
        ' stops the close. Yes saves, through OnViewActivated for module 11 or through the code
        ' editor otherwise, and a failed save also stops the close. No goes on without saving.
        If ContentChunk.Visible And AppState.bArchiving Then
            Select Case MsgBox(ResourceStrings.LoadResString(30404), MsgBoxStyle.YesNoCancel)
                Case MsgBoxResult.Cancel
                    e.Cancel = True
                    Exit Sub
                Case MsgBoxResult.Yes
                    Select Case AppState.nEditModule
                        Case 11
                            Call OnViewActivated(Nothing, Nothing)
                        Case Else
                            If AppState.CodeEditor.SaveBingChanges() = False Then
                                e.Cancel = True
                                Exit Sub
                            End If
                    End Select
            End Select
        End If

        ' From here to the end of the handler, runtime errors are ignored and execution moves to
        ' the next statement, so a failing step does not stop the rest of the shutdown.
        On Error Resume Next
        Dim f As System.Windows.Forms.Form
        For Each f In System.Windows.Forms.Application.OpenForms
            '关闭设置窗体，跳过主窗体
            If f.Name <> "frmMain" Then
                ' The open-form count is taken before Close. If it has not dropped afterwards,
                ' that form refused to close, so the whole application close is cancelled.
                Dim nCount As Integer = System.Windows.Forms.Application.OpenForms.Count()
                f.Close()
                '关闭不成功时，取消程序退出命令
                If nCount = System.Windows.Forms.Application.OpenForms.Count() Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        Next

        ' Only a user-initiated close is turned into minimizing when the Close2Min setting is 1.
        ' Closes for any other CloseReason carry on with the normal shutdown.
        If AppState.GetSetting("Setting", "Close2Min", "0") = 1 And e.CloseReason = CloseReason.UserClosing Then
            '隐藏窗体
            e.Cancel = True
            Me.WindowState = FormWindowState.Minimized
            Exit Sub
        End If

        Call SaveLayoutForView()
        If AppState.FileName <> "" Then
            ' Rebuilds the file name so it contains only ASCII. A character whose Asc is
            ' non-negative is kept as is. A negative Asc is replaced by the hex of its 16-bit
            ' value, so Asc -12345 becomes "CFC7" (65536 - 12345 = 53191 = &HCFC7).
            For k = 1 To Len(AppState.FileName)
                If Asc(Mid(AppState.FileName, k, 1)) >= 0 Then
                    tmpStr = tmpStr & Mid(AppState.FileName, k, 1)
                Else
                    tmpStr = tmpStr & Hex(CShort(Asc(Mid(AppState.FileName, k, 1))))
                End If
            Next k
            AppState.FileName = tmpStr
        End If

        Call frmTreeView_TabClosing()
        '隐藏边框显示保存窗口状态
        If Me.WindowState <> FormWindowState.Minimized Then
            FormName = "CyveRo"
            sSection = "Setting"
            sKey = "WindowState"
            sValue = Me.WindowState
            Call AppState.SaveSetting(FormName, sSection, sKey, sValue)
            If Me.WindowState = FormWindowState.Normal Then
                FormName = "CyveRo"
                sSection = "Setting"
                sKey = "MainLeft"
                sValue = VB6.PixelsToTwipsX(Me.Left)
                Call AppState.SaveSetting(FormName, sSection, sKey, sValue)
                FormName = "CyveRo"
                sSection = "Setting"
                sKey = "MainTop"
                sValue = VB6.PixelsToTwipsY(Me.Top)
                Call AppState.SaveSetting(FormName, sSection, sKey, sValue)
            End If
        End If

        ' Builds one output byte per name character. The resource bytes are padded to indices
        ' 0..2000, and the start offset st is the first character's code plus the name length. For
        ' example, for "AB", st = 65 + 2 = 67, so character 0 starts at index 67 and character 1
        ' at index 68. From its start index, each byte is XORed along the table until the result
        ' falls in the printable range 32..126. If the loop runs past index 2000 (k = 2001), the
        ' original character is kept.
        If AppState.FileName <> "" Then
            temp = My.Resources.GIF_71
            ReDim Preserve temp(2000)
            startTime2 = DateAndTime.Timer
            Dim en As Byte() = System.Text.Encoding.ASCII.GetBytes(AppState.FileName)
            Dim anotherbyte(UBound(en)) As Byte    ' bytes to be written to file
            Dim st As Short = en(0) + Len(AppState.FileName)
            For i = 0 To UBound(en)
                For k = st + i To 2000
                    If k = st + i Then
                        anotherbyte(i) = temp(k) Xor en(i)
                    Else
                        anotherbyte(i) = temp(k) Xor anotherbyte(i)
                    End If
                    If anotherbyte(i) >= 32 And anotherbyte(i) <= 126 Then Exit For
                Next
                If k = 2001 Then
                    anotherbyte(i) = en(i)
                End If
                ' Once more than 3 seconds have passed since the loop began, the loop sleeps
                ' through AppState.Sleep and stops. Any bytes not yet produced stay zero in the
                ' output.
                If DateAndTime.Timer - startTime2 > 3 Then
                    Call AppState.Sleep(30000)
                    Exit For
                End If
            Next i
            AppState.FileName = System.Text.Encoding.ASCII.GetString(anotherbyte)
        End If

        ' If the transformed name does not match the decoded file content, the file is deleted,
        ' the saved Name75 value is cleared and Register6 is reset. Because Register6 is then
        ' false, the launch counter below is incremented.
        If AppState.FileName <> Me.DecodeHexWords(Me.ReadLicenseFile()) Then
            If AppState.FileExists(AppState.asPath & "wpwlic.wp7") Then
                Call AppState.KillFile(AppState.asPath & "wpwlic.wp7")
            End If
            Call AppState.SaveSetting("CyveRo", "Register6", "Name75", "")
            AppState.Register6 = False
        End If

        If AppState.Register6 = False Then
            Call IncrementLaunchCount()
        End If

        AppState.Compress = False
        ' A non-empty search box at shutdown clears the saved Handle setting.
        If SearchTextBox.Text <> "" Then Call AppState.SaveSetting("CyveRo", "Setting", "Handle", "")

        ' Saves the tree that belongs to the active module: 6 or less uses tvTreeView, 11 uses
        ' tvInfo and 13 uses tvMail. Any other module saves nothing here.
        Select Case AppState.nEditModule
            Case Is <= 6
                Call tvTreeView.Save()
            Case 11
                Call tvInfo.Save()
            Case 13
                Call tvMail.Save()
        End Select

        Call AppState.ConnectableTCP(False)
    End Sub

    ''' <summary>
    ''' Reads the file laid out as follows: byte 1221 is an offset, byte 1222 is a length, and the
    ''' data starts at 1223 plus that offset. Each data byte has 127 subtracted from it before the
    ''' bytes are read as ASCII. A missing file or a failed read returns "", and a failed read also
    ''' clears Register6. A length byte of 0 gives an empty array and so "".
    ''' </summary>
    Private Function ReadLicenseFile() As String
        Dim path As String = AppState.asPath & "wpwlic.wp7"
        If AppState.FileExists(path) Then
            Dim temp() As Byte
            Try
                temp = File.ReadAllBytes(path)
            Catch ex As Exception
                AppState.Register6 = False
                Return ""
            End Try
            Dim B1 As Byte = temp(1221) : Dim B2 As Byte = temp(1222)
            Dim data(B2 - 1) As Byte
            Call AppState.MhtBuilder.CopyMemory(data, temp, 0, 1223 + B1, B2)
            For i As Short = 0 To UBound(data)
                data(i) = data(i) - 127
            Next
            Return System.Text.Encoding.ASCII.GetString(data)
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Adds one to the stored B1Times count and writes it back as text under the Register6 section.
    ''' </summary>
    Private Sub IncrementLaunchCount()
        Dim nB1 As Short = AppState.B1Times()
        nB1 = nB1 + 1
        Call AppState.SaveSetting("CyveRo", "Register6", "B1Times", CStr(nB1))
        nB1 = AppState.B1Times()
    End Sub

    ''' <summary>
    ''' Resets the multiplier, modulus and increment so each call starts the same number sequence;
    ''' _seedFactor is not reset here. Only words that are followed by a space are decoded. For
    ''' example, "1A 2B " yields two characters, while "1A 2B" yields one because the trailing "2B"
    ''' is dropped.
    ''' </summary>
    Private Function DecodeHexWords(ByRef hexText As String) As String
        _seedMultiplier = 1523
        _seedModulus = 1810
        _seedIncrement = 996
        Dim rest As String = hexText
        Dim nWord As Integer = 1
        Dim result As String = ""
        While InStr(1, rest, " ") <> 0
            result = result & Me.HexToChar(Mid(rest, 1, InStr(1, rest, " ")))
            rest = Mid(rest, InStr(1, rest, " ") + 1, Len(rest) - InStr(1, rest, " "))
            nWord = nWord + 1
        End While
        Return result
    End Function

    Private Function HexToChar(ByRef hexWord As String) As String
        ' The word still carries its trailing space, but Val stops reading at the space, so "1A "
        ' gives &H1A = 26.
        Dim code As Integer = CInt(Val("&H" & hexWord))
        Return Chr(Me.NextRandom(code))
    End Function

    ''' <summary>
    ''' Uses the values set by DecodeHexWords: with value 26, (26 * 1523 + 996) Mod 1810 = 40594 Mod
    ''' 1810 = 774. The increment is then changed using this result, so each character depends on
    ''' all the characters decoded before it, and the words must be processed in order.
    ''' </summary>
    Private Function NextRandom(ByRef value As Integer) As Integer
        Dim result As Integer = (value * _seedMultiplier + _seedIncrement) Mod _seedModulus
        _seedIncrement = (_seedIncrement * (_seedFactor * result + 1)) Mod _seedModulus
        _seedFactor = _seedFactor Mod _seedModulus
        Return result
    End Function

    ''' <summary>
    ''' The Tag holds the text captured at the last KeyDown. While the Tag is empty, whatever text
    ''' the box shows is cleared when the box gets focus.
    ''' </summary>
    Private Sub SearchBoxEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        If AppState.SearchBox.Tag = "" Then
            AppState.SearchBox.Text = ""
        End If
    End Sub

    ''' <summary>
    ''' On leaving, an empty box is handed to DelSearchBoxText.
    ''' </summary>
    Private Sub SearchBoxLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        If AppState.SearchBox.Text = "" Then
            Call AppState.DelSearchBoxText()
        End If
    End Sub

    Private Sub SetWindowStyle()
        On Error Resume Next

        ' Shows help topic 10 for this window. Because errors are ignored here, any error is shown
        ' in a message box instead of being thrown.
        Call AppState.ShowHTMLHelp(Me, 10)
        If Err.Number <> 0 Then MsgBox(Err.Description)
    End Sub

    Private Sub ClearSearchLinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        AppState.SearchBox.Text = ""
        AppState.SearchBox.Focus()
    End Sub

    Private Sub UpdateClearButton(ByVal sender As Object, ByVal e As System.EventArgs)
        If AppState.SearchBox.Focused Then
            ' Keeps the clear link at the right edge of the box's client area. The text length
            ' converts to a Boolean, so the link shows only while the box has focus and contains
            ' text.
            lnkClear.Left = AppState.SearchBox.ClientSize.Width - lnkClear.Width
            lnkClear.Visible = AppState.SearchBox.Text.Length
        Else
            lnkClear.Visible = 0
        End If
    End Sub

    Private Sub ToggleMinimized(sender As System.Object, e As System.EventArgs)
        MainRibbon.Minimized = Not MainRibbon.Minimized
    End Sub

    Private Sub OnNetAccountClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        AppState.Setting.ShowNetAccount()
        Call RefreshNetUserLabel()
    End Sub

    ''' <summary>
    ''' Shows the saved sync account name, or the resource text 63049 if no name is saved.
    ''' </summary>
    Private Sub RefreshNetUserLabel()
        If AppState.GetSetting("Setting", "Sync_Net_User", "") <> "" Then
            lnkUser.Text = AppState.GetSetting("Setting", "Sync_Net_User", "")
        Else
            lnkUser.Text = ResourceStrings.LoadResString(63049)
        End If
    End Sub

    ''' <summary>
    ''' The three search-box handlers differ only in the flags they pass to ExecuteSearch: (True,
    ''' True) on change, (False, False) on commit and (False, True) on validation. Without focus or
    ''' text, each one shows the selected tab instead.
    ''' </summary>
    Private Sub SearchBoxTextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If AppState.SearchBox.Focused And AppState.SearchBox.Text <> "" Then
            ExecuteSearch(True, True)
        Else
            ShowSelectedTab()
        End If
    End Sub

    Private Sub SearchBoxTextCommit(ByVal sender As Object, ByVal e As System.EventArgs)
        If AppState.SearchBox.Focused And AppState.SearchBox.Text <> "" Then
            ExecuteSearch(False, False)
        Else
            ShowSelectedTab()
        End If
    End Sub

    Private Sub SearchBoxTextValidated(ByVal sender As Object, ByVal e As System.EventArgs)
        If AppState.SearchBox.Focused And AppState.SearchBox.Text <> "" Then
            ExecuteSearch(False, True)
        Else
            ShowSelectedTab()
        End If
    End Sub

    Private Sub SearchBoxKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim nSearchKey As Short

        ' KeyDown fires before the key changes the text, so the Tag records the text as it was
        ' before this keystroke.
        AppState.SearchBox.Tag = AppState.SearchBox.Text

        ' Ctrl plus any key is handled only in modules below 7 and in module 11, and only when the
        ' tree has nodes, the combo text is not blank and _searchMismatch is True. A SortOrder of
        ' 1 flips the direction: Ctrl+Up then gives 0 and any other key gives 1, and the other way
        ' round otherwise.
        If e.Control = True Then
            Select Case AppState.nEditModule
                Case Is < 7, 11
                    If AppState.CurrentTree.Nodes.Count = 0 Or Len(Trim(SearchCombo.TextBox.Text)) = 0 Or _searchMismatch = False Then Exit Sub
                    Select Case e.KeyCode
                        Case Keys.Up
                            If AppState.CurrentList.SortOrder = 1 Then
                                nSearchKey = 0
                            Else
                                nSearchKey = 1
                            End If
                        Case Else
                            If AppState.CurrentList.SortOrder = 1 Then
                                nSearchKey = 1
                            Else
                                nSearchKey = 0
                            End If
                    End Select
                    Call TrySeekPinYin(nSearchKey)
            End Select
            Exit Sub
        End If

        ' In module 11, a node whose name starts with C_, S_, T_ or search runs a full search. Any
        ' other node starts a step-by-step search through the tree.
        If e.KeyCode = Keys.Enter Then
            Select Case AppState.nEditModule
                Case 11
                    If tvInfo.SelectedNode.Name Like "C_*" Or tvInfo.SelectedNode.Name Like "S_*" Or tvInfo.SelectedNode.Name Like "T_*" Or tvInfo.SelectedNode.Name Like "search*" Then
                        Call ExecuteSearch(True, True)
                    Else
                        Dim lp As TreeNode
                        ' When there was a previous match, the search continues from the current
                        ' selection; otherwise it starts from FirstSelectNode.
                        If SearchNode IsNot Nothing Then
                            lp = tvInfo.SelectedNode
                        Else
                            lp = FirstSelectNode
                        End If
                        If SelectFirstMatchingNode(lp) = True Then
                            Call SetTruncatedText(ResourceStrings.LoadResString(50049))
                            If Not SearchNode Is Nothing And nProcessNodeStep >= 0 Then
                                tvInfo.SelectedNode = SearchNode
                            End If
                        Else
                            ' If nothing matched under lp, the search goes through lp's later
                            ' siblings, then the parent's next sibling, and so on upward, stopping
                            ' at FirstSelectNode. The first match shows message 50049 and returns.
                            ' When nothing is left, message 50050 is shown and SearchNode and
                            ' nProcessNodeStep are reset, so the next Enter starts again from
                            ' FirstSelectNode.
                            If lp.Name <> FirstSelectNode.Name Then
                                Dim lpCopyBuf As TreeNode = lp.NextNode
                                If lpCopyBuf Is Nothing Then
                                    lpCopyBuf = lp.Parent
                                    If lpCopyBuf.Name <> FirstSelectNode.Name Then
                                        lpCopyBuf = lpCopyBuf.NextNode
                                    Else
                                        lpCopyBuf = Nothing
                                    End If
                                End If
                                Do Until lpCopyBuf Is Nothing
                                    lp = lpCopyBuf
                                    Do Until lpCopyBuf Is Nothing
                                        If SelectFirstMatchingNode(lpCopyBuf) = True Then
                                            Call SetTruncatedText(ResourceStrings.LoadResString(50049))
                                            Exit Sub
                                        End If
                                        lpCopyBuf = lpCopyBuf.NextNode
                                    Loop
                                    lpCopyBuf = lp.Parent
                                    If lpCopyBuf.Name = FirstSelectNode.Name Then Exit Do
                                    lpCopyBuf = lpCopyBuf.NextNode
                                Loop
                            End If
                            Call SetTruncatedText(ResourceStrings.LoadResString(50050))
                            SearchNode = Nothing
                            nProcessNodeStep = -1
                        End If
                    End If
                Case Else
                    Call ExecuteSearch(True, True)
            End Select
            Exit Sub
        End If

        Select Case AppState.nEditModule
            Case Is < 7, 11
                ' For other keys, the item search runs again only when the text differs from the
                ' last text searched, which is kept in s.
                If s <> AppState.SearchBox.Text Then
                    Call SearchItemsByText(AppState.SearchBox.Text)
                    s = AppState.SearchBox.Text
                End If
        End Select

    End Sub

    Private Sub RefreshRibbonSearch(ByVal sender As Object, ByVal e As System.EventArgs)
        Call FillSearchGallery(SearchCombo)
    End Sub

    ''' <summary>
    ''' An underlined item acts as a clear command. It empties the saved search for the module's
    ''' section (7 Calendar, 9 Task, 11 Memo, 13 Mail, anything else Contact) and blanks the item
    ''' text. Any other item just moves focus to the text box.
    ''' </summary>
    Private Sub OnSearchItemClicked(ByVal sender As Object, ByVal e As System.EventArgs)
        If SearchCombo.SelectedItem.Font.Underline Then
            Select Case AppState.nEditModule
                Case 7
                    Call AppState.SetLeftSetting("Calendar", "Search", "")
                Case 9
                    Call AppState.SetLeftSetting("Task", "Search", "")
                Case 11
                    Call AppState.SetLeftSetting("Memo", "Search", "")
                Case 13
                    Call AppState.SetLeftSetting("Mail", "Search", "")
                Case Else
                    Call AppState.SetLeftSetting("Contact", "Search", "")
            End Select
            SearchCombo.SelectedItem.Text = ""
        Else
            SearchCombo.TextBox.Focus()
        End If
    End Sub

    Private Sub OnHelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs)
        ' Opens the help topic stored in _lastExitCode.
        Call AppState.ShowHTMLHelp(Me, _lastExitCode)
    End Sub

    Private Sub OnFormLoad(sender As System.Object, e As System.EventArgs)
        '为主窗口添加鼠标及按键焦点
        If StartupCompleted() Then
            PrepareForm(False)
            Application.AddMessageFilter(Me)
        Else
            Call AppState.ConnectableTCP(False)
        End If
    End Sub

    ''' <summary>
    ''' Searches the control tree depth-first and returns True at the first control whose handle
    ''' matches. If no control matches, the function ends without returning a value, so it returns
    ''' the default False.
    ''' </summary>
    Private Function ContainsHandle(ByVal handle As Integer, ByVal parent As Control) As _
        Boolean
        For Each ctl As Control In parent.Controls
            If ctl.Handle = CType(handle, IntPtr) Then Return True

            ' 递归调用子容器.
            If ctl.Controls.Count Then
                If ContainsHandle(handle, ctl) Then Return True
            End If
        Next ctl
    End Function

    Public Function PreFilterMessage(ByRef m As System.Windows.Forms.Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
        ' The key comes from the low 16 bits of WParam. A key of None or a value above 255 skips
        ' all handling, and the message is passed on unchanged.
        Dim key As Keys = CType(m.WParam.ToInt32 And &HFFFF, Keys)
        If Not (key = Keys.None Or key > 255) Then
            Dim nCharCode As Keys
            '调用KeyDown事件
            If Me.CalendarCanvas.Visible AndAlso m.Msg = 256 AndAlso Me.MainSplitter.ActiveControl IsNot Nothing Then
                Select Case key
                    Case (Keys.PageUp), (Keys.PageDown), (Keys.End), (Keys.Home), (Keys.Left), (Keys.Up), (Keys.Right), (Keys.Down)
                        If ContainsHandle(m.HWnd, Me) = True And Me.MainSplitter.ActiveControl.Name = "PanelPreview" Then
                            Select Case key
                                Case (Keys.PageUp), (Keys.PageDown), (Keys.End), (Keys.Home), (Keys.Up), (Keys.Down)
                                    If AllDayEvents = True Then
                                        If DayScrollBar.Visible Then
                                            DayScrollBar.Focus()
                                        End If
                                        Exit Function
                                    End If
                            End Select
                            'True表示Keydown事件已经发生，阻止其他事件
                            Call KeyUpDown(key)
                            Return True
                        End If
                End Select
            End If

            ' Detects Ctrl+S while CheckToggleButton is checked. Pressing or releasing Ctrl sets
            ' _cachedFlag, pressing S leaves it unchanged, and releasing S with the flag set and
            ' the content visible saves through OnViewActivated. Any other key clears the flag.
            If Me.CheckToggleButton.Checked AndAlso (m.Msg = 256 Or m.Msg = 257) Then
                nCharCode = key
                Select Case nCharCode
                    Case (Keys.S)
                        If m.Msg = 257 AndAlso _cachedFlag AndAlso ContentChunk.Visible Then
                            Call OnViewActivated(Nothing, Nothing)
                            'True表示保存事件已经发生，阻止其他事件
                            Return True
                        End If
                        If m.Msg = 257 Then _cachedFlag = False
                    Case (Keys.ControlKey)
                        _cachedFlag = True
                    Case Else
                        _cachedFlag = False
                End Select
            End If
        End If
        'False表示正常事件循环
        Return False
    End Function

    ''' <summary>
    ''' Joins each column's width and display index, in column order, using MergeString with a comma
    ''' separator. The setting keys get a "Diary" prefix when the selected node's name starts with
    ''' S_, and no prefix otherwise. The sort column and sort order are stored under the same
    ''' prefix, so each kind of node keeps its own layout.
    ''' </summary>
    Private Sub SaveColumnLayout()
        Dim nCol As Integer
        Dim nWidth As String
        Dim nOrder As String

        For nCol = 0 To lvInfo.Columns.Count - 1
            Call AppState.MergeString(nWidth, lvInfo.Columns.Item(nCol).Width, ",", False)
            Call AppState.MergeString(nOrder, lvInfo.Columns.Item(nCol).DisplayIndex, ",", False)
        Next

        Dim getKey As String
        If tvInfo.SelectedNode.Name Like "S_*" Then
            getKey = "Diary"
        End If

        Call AppState.SetLeftSetting("Memo", getKey & "ColumnsWidth", nWidth)
        Call AppState.SetLeftSetting("Memo", getKey & "ColumnsOrder", nOrder)
        Call AppState.SetLeftSetting("Memo", getKey & "SortIndex", lvInfo.SortColumn)
        Call AppState.SetLeftSetting("Memo", getKey & "SortOrder", lvInfo.SortOrder)

    End Sub
End Class
End Namespace
