' Backs the main ribbon window with its search box handlers, a start-up check, a registration-file
' reader, a hex-token decoder and a message filter for calendar keys and a Ctrl+S shortcut. Most
' state is shared through Class5 statics: textBox_0 is the search text, its Tag holds the text as
' of the last key release, and CurrentView picks the search path. Decrypt must run before
' Decrypt1, because it seeds the integer fields that Decrypt1 reads and changes. Load registers
' the message filter only after method_46 succeeds, so PreFilterMessage sees no messages before
' then.
Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter


    Friend WithEvents MenuItem_91 As Divelements.SandRibbon.MenuItem
    Friend WithEvents Popup_19 As Divelements.SandRibbon.Popup
    Friend WithEvents MenuItem_92 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MenuItem_93 As Divelements.SandRibbon.MenuItem
    Private WithEvents DBAppointment_0 As DBAppointment
    Private WithEvents DBContact_0 As DBContact
    Private WithEvents DBTask_0 As DBTask
    Private WithEvents DBNote_0 As DBNote
    Private WithEvents DBMail_0 As DBMail

    ''' <summary>
    ''' Root boundary for the tree search on Enter: the walk stops climbing when a parent's Name
    ''' equals this node's Name, and the walk starts here when treeNode_2 is Nothing.
    ''' </summary>
    Private treeNode_3 As TreeNode
    ''' <summary>
    ''' int_18 to int_21 hold Decrypt1's state: int_18 is the modulus, int_20 the multiplier, and
    ''' int_19 the offset that each call changes.
    ''' </summary>
    Private int_18 As Integer
    Private int_19 As Integer
    Private int_20 As Integer
    Private int_21 As Integer
    Private int_22 As Integer
    Private comboBox_0 As Divelements.SandRibbon.ComboBox
    Private WithEvents BackgroundWorker_1 As New System.ComponentModel.BackgroundWorker With {.WorkerReportsProgress = True, .WorkerSupportsCancellation = True}
    ''' <summary>
    ''' Last text passed to TranslateIDFind, so typing only triggers it when the text has changed.
    ''' </summary>
    Private h As String
    ''' <summary>
    ''' Set on a Ctrl key message and cleared by other keys, so Ctrl+S can be spotted across
    ''' separate messages.
    ''' </summary>
    Private i As Boolean

    Private Sub frmMain_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        Class5.ReportMode = False
        If frmPrint.bool_1 Then frmPrint.Focus()
    End Sub

    ''' <summary>
    ''' Returns "" when the file is missing or cannot be read; a failed read also clears
    ''' Class5.bool_19. Otherwise byte 1221 gives a start and byte 1222 a length, and each copied
    ''' byte is lowered by 127 and read as ASCII.
    ''' </summary>
    Private Function GetRegisterKey() As String
        Dim sFN As String
        Dim BB_c() As Byte
        Dim lenA As Short
        sFN = Class5.string_29 & "wpwlic.wp7"
        Dim sA As String
        If Class5.FileExists(sFN) Then
            Dim aF() As Byte
            Try
                aF = System.IO.File.ReadAllBytes(sFN)
            Catch
                Class5.bool_19 = False
                sA = ""
                Return sA
            End Try
            Dim dataStart As Byte
            dataStart = aF(1221)
            Dim dataLen As Byte
            dataLen = aF(1222)
            ' With a length byte of 0, this makes an empty array, the loop does not run and the
            ' result is "".
            ReDim BB_c(dataLen - 1)
            ' The source offset is 1223 plus the start byte; for example, a start of 5 and a
            ' length of 3 points at positions 1228 to 1230.
            Class5.common_0.CopyMemory(BB_c, aF, 0, 1223 + dataStart, dataLen)
            For lenA = 0 To CShort(UBound(BB_c))
                BB_c(lenA) = CByte(BB_c(lenA) - 127)
            Next lenA

            sA = System.Text.Encoding.ASCII.GetString(BB_c)
        Else
            sA = ""
        End If
        Return sA
    End Function

    ''' <summary>
    ''' Reads the count through smethod_18, adds one and writes it back under WinPIM, Register6,
    ''' B1Times through smethod_2.
    ''' </summary>
    Private Sub IncrementRunCount()
        Dim iRuns As Short = Class5.smethod_18()
        iRuns = iRuns + 1
        Class5.smethod_2("WinPIM", "Register6", "B1Times", CStr(iRuns))
        iRuns = Class5.smethod_18()
    End Sub


    ''' <summary>
    ''' Seeds the integer fields, then decodes each space-terminated token in order. The text is
    ''' taken ByRef but is not changed, because the work runs on a copy.
    ''' </summary>
    Private Function Decrypt(ByRef m As String) As String
        int_20 = 1523
        int_18 = 1810
        int_19 = 996
        Dim text1 As String
        text1 = m
        Dim num As Integer = 1
        Dim text2 As String = ""
        Do While InStr(1, text1, " ") <> 0
            ' The token passed on still ends with its space, which Val ignores when it parses the
            ' hex digits.
            text2 = text2 + Decrypt2(Mid(text1, 1, InStr(1, text1, " ")))
            ' Keeps only the text after the first space for the next round.
            text1 = Mid(text1, (InStr(1, text1, " ") + 1), (Len(text1) - InStr(1, text1, " ")))
            num = (num + 1)
        Loop
        Return text2
    End Function

    Private Function Decrypt2(ByRef m As String) As String
        ' Reads the token as hex, so "41 " becomes 65, and converts the number Decrypt1 returns
        ' into a character.
        Decrypt2 = Chr(Decrypt1(Val(("&H" + m))))
    End Function

    Private Function Decrypt1(ByRef j As Integer) As Integer
        Dim num As Integer
        ' Example: for j = 1 after seeding, (1 * 1523 + 996) Mod 1810 = 2519 Mod 1810 = 709.
        num = ((((j * int_20) + int_19) Mod int_18))
        ' The offset changes after each token, so a character's output depends on its position.
        ' While int_21 is zero, int_19 stays 996.
        int_19 = ((int_19 * ((int_21 * num) + 1)) Mod int_18)
        int_21 = (int_21 Mod int_18)
        Return num
    End Function

    ''' <summary>
    ''' Clears the box only when no text has been typed since the tag was emptied.
    ''' </summary>
    Private Sub SearchText_ClearIfUntagged(ByVal sender As Object, ByVal e As System.EventArgs)
        If Class5.textBox_0.Tag = "" Then
            Class5.textBox_0.Text = ""
        End If
    End Sub

    Private Sub SearchText_CheckEmpty(ByVal sender As Object, ByVal e As System.EventArgs)
        If Class5.textBox_0.Text = "" Then
            Class5.smethod_99()
        End If
    End Sub

    Private Sub BTNCloseCalr1_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RibMain.Minimized = Not RibMain.Minimized
    End Sub

    ''' <summary>
    ''' These three menu handlers differ only in the flags they pass to DoSearch. When the box is
    ''' not focused or is empty, each one opens the finder.
    ''' </summary>
    Private Sub mnuFSS_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Class5.textBox_0.Focused And Class5.textBox_0.Text <> "" Then
            DoSearch(True, True)
        Else
            ShowFinder()
        End If
    End Sub

    Private Sub menuItem_94_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Class5.textBox_0.Focused And Class5.textBox_0.Text <> "" Then
            DoSearch(False, False)
        Else
            ShowFinder()
        End If
    End Sub

    Private Sub menuItem_95_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If Class5.textBox_0.Focused And Class5.textBox_0.Text <> "" Then
            DoSearch(False, True)
        Else
            ShowFinder()
        End If
    End Sub

    Private Sub comboBox_0_TextBoxKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        Dim m20 As TreeNode
        Dim nodeGCS As TreeNode
        Dim iResult As Short

        ' Records the text at each key release; SearchText_ClearIfUntagged relies on this tag.
        Class5.textBox_0.Tag = Class5.textBox_0.Text
        If e.Control Then
            With e
                Select Case Class5.CurrentView
                    ' Ctrl+Up/Down in views below 7 and view 11 call SeekPYOver. With an ascending
                    ' sort, Up gives 0 and Down gives 1; any other sort direction swaps them.
                    Case Is < 7, 11
                        ' Does nothing when the tree is empty, the text is blank or bool_5 is
                        ' False.
                        If Class5.treeView_0.Nodes.Count = 0 Or Len(Trim(comboBox_0.TextBox.Text)) = 0 Or Not bool_5 Then Exit Sub
                        If .KeyCode = Keys.Up Then   'up
                            If Class5.gclass0_0.SortDirection <> SortOrder.Ascending Then
                                iResult = 1
                            Else
                                iResult = 0
                            End If
                        Else    'down
                            If Class5.gclass0_0.SortDirection <> SortOrder.Ascending Then
                                iResult = 0
                            Else
                                iResult = 1
                            End If
                        End If
                        SeekPYOver(iResult)
                End Select
            End With
        ElseIf e.KeyCode = Keys.Enter Then
            Select Case Class5.CurrentView
                Case 11
                    ' In view 11, Enter searches the tree itself unless the selected node's name
                    ' starts with C_, S_ or T_ or is "search"; those nodes go to DoSearch.
                    If Not (tvInfo.SelectedNode.Name Like "C_*" Or tvInfo.SelectedNode.Name Like "S_*" Or tvInfo.SelectedNode.Name Like "T_*" Or tvInfo.SelectedNode.Name = "search") Then
                        If Not treeNode_2 Is Nothing Then
                            nodeGCS = tvInfo.SelectedNode
                        Else
                            nodeGCS = treeNode_3
                        End If
                        ' When the start node has no match, the search tries its following
                        ' siblings, then the siblings that follow each parent, climbing until it
                        ' reaches the root boundary.
                        If Not FindNextInTreeNode(nodeGCS) Then
                            If nodeGCS.Name <> treeNode_3.Name Then
                                m20 = nodeGCS.NextNode
                                ' For the last sibling, the search moves up to its parent's next
                                ' sibling, or ends at once when that parent is the root.
                                If m20 Is Nothing Then
                                    m20 = nodeGCS.Parent
                                    If m20.Name = treeNode_3.Name Then
                                        m20 = Nothing
                                    Else
                                        m20 = m20.NextNode
                                    End If
                                End If
                                Do While Not (m20 Is Nothing)
                                    nodeGCS = m20
                                    Do While Not (m20 Is Nothing)
                                        If FindNextInTreeNode(m20) Then Exit Do
                                        m20 = m20.NextNode
                                    Loop
                                    If Not (m20 Is Nothing) Then
                                        Call SetStatusText(ResourceStrings.GetString(50049))
                                        Exit Sub
                                    End If
                                    m20 = nodeGCS.Parent
                                    If m20.Name = treeNode_3.Name Then
                                        Exit Do
                                    End If
                                    m20 = m20.NextNode
                                Loop
                            End If
                            ' No further match, so the position is reset and the next Enter starts
                            ' over from the root boundary.
                            Call SetStatusText(ResourceStrings.GetString(50050))
                            treeNode_2 = Nothing
                            short_6 = -1
                            Exit Sub
                        Else
                            Call SetStatusText(ResourceStrings.GetString(50049))
                            ' Reselects the matched node only when short_6 holds a valid position,
                            ' that is, 0 or more.
                            If Not treeNode_2 Is Nothing And short_6 >= 0 Then
                                tvInfo.SelectedNode = treeNode_2
                            End If
                        End If
                    Else
                        DoSearch(True, True)
                    End If
                Case Else
                    DoSearch(True, True)
            End Select
        Else
            Select Case Class5.CurrentView
                Case Is < 7, 11
                    ' Views below 7 and view 11 send the text on only when it differs from the
                    ' text sent last time.
                    If Not (h = Class5.textBox_0.Text) Then
                        Class5.gclass0_0.TranslateIDFind(Class5.textBox_0.Text)
                        h = Class5.textBox_0.Text
                    End If
            End Select
        End If
    End Sub

    Private Sub comboBox_0_BeforeDropDown(ByVal sender As Object, ByVal e As System.EventArgs)
        LoadSearchHistory(comboBox_0)
    End Sub

    Private Sub comboBox_0_SelectedItemChanged(ByVal sender As System.Object, ByVal e As EventArgs)
        Dim categoryName As String
        Dim groupName As String

        ' An underlined item calls smethod_87 with the current view's category and "Search": view
        ' 7 is Calendar, 9 Task, 11 Memo, 13 Mail and any other view Contact. The item's text is
        ' then blanked. Any other item returns focus to the text box.
        If comboBox_0.SelectedItem.Font.Underline Then
            Select Case Class5.CurrentView
                Case 7
                    categoryName = "Calendar"
                Case 9
                    categoryName = "Task"
                Case 11
                    categoryName = "Memo"
                Case 13
                    categoryName = "Mail"
                Case Else
                    categoryName = "Contact"
            End Select
            groupName = "Search"
            Class5.smethod_87(categoryName, groupName, "")
            comboBox_0.SelectedItem.Text = ""
        Else
            comboBox_0.TextBox.Focus()
        End If
    End Sub

    Private Sub frmMain_HelpRequested(ByVal sender As Object, ByVal e As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Class5.smethod_15(Me, int_22)
    End Sub


    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Mono raises Load again when the window shows after its handle was made anew (ShowInTaskbar
        ' in and out of the tray); the start runs once.
        If Class5.bool_15 Then Exit Sub
        ' A successful method_46 leads to method_9(False) and adds this form as a message filter;
        ' a failed check calls smethod_21(False) instead.
        If method_46() Then
            method_9(False)
            Application.AddMessageFilter(CType(Me, IMessageFilter))
        Else
            Class5.smethod_21(False)
        End If
    End Sub

    ''' <summary>
    ''' Searches the control tree depth first for the given window handle and falls through to False
    ''' when nothing matches. Reading Handle creates any handle that does not exist yet.
    ''' </summary>
    Private Function IsSubChild(ByVal int_25 As Integer, ByVal control_0 As Control) As Boolean
        For Each control As Control In control_0.Controls
            If control.Handle = New IntPtr(int_25) Then
                Return True
            ElseIf control.Controls.Count <> 0 Then
                If IsSubChild(int_25, control) Then
                    Return True
                End If
            End If
        Next
    End Function

    Public Function PreFilterMessage(ByRef m As Message) As Boolean Implements System.Windows.Forms.IMessageFilter.PreFilterMessage
        ' The key code is the low 16 bits of WParam. Messages with no key or a code above 255 skip
        ' all handling.
        Dim keyData As Keys = CType((m.WParam.ToInt32 And 65535), Keys)
        If Not (keyData = Keys.None Or CInt(keyData) > 255) Then
            ' Calendar navigation acts only on the key-down message 256; the key-down is consumed so
            ' the focused control (the calendar's scroll bar) does not move as well.
            If ((picCal.Visible) And (m.Msg = 256)) AndAlso (Not Me.PanelClient.ActiveControl Is Nothing) Then
                Select Case keyData
                    Case Keys.PageUp, Keys.PageDown, Keys.End, Keys.Home, Keys.Left, Keys.Up, Keys.Right, Keys.Down
                        ' Acts only when the message targets a window inside this form and
                        ' PanelPreview is the active control.
                        If ((Me.IsSubChild(m.HWnd.ToInt32, Me) = True) And (Me.PanelClient.ActiveControl.Name = "PanelPreview")) Then
                            Select Case keyData
                                Case Keys.PageUp, Keys.PageDown, Keys.End, Keys.Home, Keys.Up, Keys.Down
                                    ' With bool_13 set, vertical keys go to vsCalendar and are
                                    ' passed on. Left and Right always go to
                                    ' PreviewCalendarRemind, and the message is consumed.
                                    If bool_13 Then
                                        If vsCalendar.Visible Then vsCalendar.Focus()
                                        Return False
                                    End If
                            End Select
                            Me.PreviewCalendarRemind(keyData)
                            Return True
                        End If
                        Exit Select
                End Select
            End If
            ' Only key-down 256 and key-up 257 count; the character message 258 that Ctrl+S makes
            ' would clear the flag.
            If Me.Button_47.Checked And (m.Msg = 256 Or m.Msg = 257) Then
                Select Case keyData
                    Case Keys.S
                        ' Example: Ctrl down sets i, S down (256) leaves it set, and S up (257)
                        ' fires Button_5_Activate and consumes the message, provided RibbonChunk_4
                        ' is visible.
                        If ((m.Msg = 257) AndAlso i) AndAlso Me.RibbonChunk_4.Visible Then
                            Button_5_Activate(Nothing, Nothing)
                            Return True
                        End If
                        ' An S key-up that does not fire clears the flag, so a later S alone does
                        ' nothing.
                        If m.Msg <> 256 Then i = False
                    Case Keys.ControlKey
                        i = True
                    Case Else
                        i = False
                End Select
            End If
        End If
        ' Messages not handled above pass on to their usual destination.
        Return False
    End Function


End Class
End Namespace
