' Handles keyword search and list interaction in the main form. ExecuteSearch reads the keyword
' box and builds a per-module where clause from AppState.FunType. It fills that module's list,
' marks AppState.ActiveList with the search background and records the keyword through
' UpdateSearchHistory, which FillSearchGallery later reads back into the ribbon combo. Type-ahead
' runs from SearchItemsByText through SearchByPinYin or TrySeekPinYin to SelectItemByKey, which
' focuses the match in the current module's list. The "C_", "S_", "T_" and "search" prefixes of
' tree node names decide what double-click, edit and new-item commands do.
Namespace WinPIM
Partial Friend Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm

    ''' <summary>
    ''' Dereferenced without a Nothing check by TrySeekPinYin and SearchByPinYin, so it must be
    ''' assigned before either runs.
    ''' </summary>
    Private _pinYinConverter As WinPIM16.cPinYin
    ''' <summary>
    ''' True when the selected item's text does not begin with the typed key (case-insensitive), or
    ''' when the selection came from a single-character pinyin match; False after a direct prefix
    ''' match.
    ''' </summary>
    Private _searchMismatch As Boolean

    Public WithEvents lvMail As SortableListView

    ''' <summary>
    ''' Closes any bind window and clears the bind panel's Tag before loading notes, so the bookmark
    ''' bar is rebuilt for the new result set; shows nonote.htm when nothing loaded.
    ''' </summary>
    Private Sub LoadItemsByQuery(ByVal Text As String, Optional ByRef iPage As Integer = 0, Optional ByVal bClearOrder As Boolean = True)
        ConfirmBindWindowClose()
        If AppState.Mail.BindPanel IsNot Nothing Then
            AppState.Mail.BindPanel.Tag = "" '刷新书签栏
        End If
        ' Clears the order on request, and also whenever lvInfo has no columns yet, so a first
        ' load into a column-less list always starts from a cleared order.
        If bClearOrder Or lvInfo.Columns.Count = 0 Then
            AppState.NoteList.CleanOrder()
        End If
        AppState.NoteList.LoadItems(Text, iPage)

        If lvInfo.Items.Count = 0 Then Me.ShowPreviewPage("nonote.htm")

    End Sub

    ''' <summary>
    ''' Re-sorts by lvInfo.SortColumn rather than e.Column.
    ''' </summary>
    Private Sub SortInfoByColumn(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs)
        AppState.SortByColumn(lvInfo, lvInfo.SortColumn)
    End Sub

    Private Sub OnItemDrag2(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemDragEventArgs)
        StartListDrag(sender)
    End Sub

    ''' <summary>
    ''' Delete and Ctrl+X act only when the focused list item's name matches "C_*". Ctrl+V depends
    ''' instead on the tree's selected node, so pasting works even with no item focused.
    ''' </summary>
    Private Sub OnInfoKeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If Me.lvInfo.FocusedItem IsNot Nothing Then
            If Me.lvInfo.FocusedItem.Name Like "C_*" Then
                If e.KeyCode = Keys.Delete Then
                    OnInfoActivated(sender, e)
                End If
                If e.KeyCode = Keys.X And e.Control Then
                    CutInfoItems(sender, e)
                End If
            End If
        End If
        If Me.tvInfo.SelectedNode.Name Like "C_*" Then
            If e.KeyCode = Keys.V And e.Control Then
                PasteClipboard(sender, e)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the details pane on key release, so arrow-key moves through the list update the
    ''' preview.
    ''' </summary>
    Private Sub OnInfoKeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs)
        If Me.lvInfo.FocusedItem IsNot Nothing Then
            ShowItemDetails(Me.lvInfo.FocusedItem, False)
        End If
    End Sub

    ''' <summary>
    ''' Handles left double-clicks only. On an item under an ordinary node, it expands the node and
    ''' moves the tree selection to the child whose name equals the item's name. Under C_, search,
    ''' S_ or T_ nodes it opens the item in DBMemo instead. On empty space under a C_ or search node
    ''' it creates a new item.
    ''' </summary>
    Private Sub OnInfoDoubleClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If e.Clicks = 2 And e.Button = Windows.Forms.MouseButtons.Left Then
            Dim MyItem As System.Windows.Forms.ListViewItem = lvInfo.GetItemAt(e.X, e.Y)
            Dim aPram() As String
            Dim sPath As String
            If MyItem IsNot Nothing Then
                If Not (tvInfo.SelectedNode.Name Like "C_*" Or tvInfo.SelectedNode.Name Like "search*" Or tvInfo.SelectedNode.Name Like "S_*" Or tvInfo.SelectedNode.Name Like "T_*") Then
                    tvInfo.SelectedNode.Expand()
                    If tvInfo.SelectedNode.Nodes.ContainsKey(Me.lvInfo.FocusedItem.Name) Then
                        tvInfo.SelectedNode = tvInfo.Nodes.Find(Me.lvInfo.FocusedItem.Name, True)(0)
                    End If
                Else
                    If tvInfo.SelectedNode.Parent IsNot Nothing And tvInfo.SelectedNode.Name Like "C_*" Then
                        ' Gives the folder path relative to the C_0 root. For example, a stripped
                        ' full path "Notes\Work" and a stripped root text "Notes" (length 5) give
                        ' Substring(6) = "Work".
                        sPath = StripGroupSuffix(tvInfo.SelectedNode.FullPath).Substring(StripGroupSuffix(tvInfo.Nodes("C_0").Text).Length + 1)
                    End If
                    ' Only the part of the Tag before the first "_" is passed as the id; a Tag of
                    ' "42_3" yields "42". The search key is passed only when the tree is on the
                    ' "search" node.
                    aPram = Split(MyItem.Tag, "_")
                    AppState.DBMemo.Show(aPram(0), False, sPath, IIf(Me.tvInfo.SelectedNode.Name = "search", AppState.SearchKey, ""))
                End If
            Else
                If Me.tvInfo.SelectedNode.Name Like "C_*" Or Me.tvInfo.SelectedNode.Name = "search" Then
                    OnNewTodayClick(Nothing, Nothing)
                End If
            End If
        End If
    End Sub

    Private Sub OnInfoMouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' Keeps the press position in the form-wide _lastMouseX and _lastMouseY fields for other
        ' handlers.
        _lastMouseX = e.X
        _lastMouseY = e.Y
    End Sub

    ''' <summary>
    ''' dt keeps the default DateTime value for every node except S_ nodes, which get today's date.
    ''' </summary>
    Private Sub OnNewTodayClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles x3b762409aed7162d.Activate
        Dim dt As DateTime
        If Me.tvInfo.SelectedNode.Name Like "S_*" Then
            dt = DateTime.Now.Date '"S_*"暂时全部为定位到今天
        End If
        OpenNewWindow(dt)
    End Sub

    ''' <summary>
    ''' Works out the tag type and folder path for a new item. With no tree selection, the path is
    ''' resource text 30117. Outside a nested C_ node it is the stripped text of C_0's child C_1.
    ''' Inside a nested C_ node it is the path relative to C_0, computed the same way as in
    ''' OnInfoDoubleClick.
    ''' </summary>
    Private Sub OpenNewWindow(ByVal dtDate As DateTime, Optional ByVal iType As Integer = 0) '目前只有 dtDate 为"S_*"才能指定到某一天，其他的都在其他文件夹新标签页
        Dim iTagType As Integer = 1, spath As String
        If tvInfo.SelectedNode Is Nothing Then
            spath = ResourceStrings.GetText(30117) '30117=所有文件夹
        Else
            If Me.tvInfo.SelectedNode.Name Like "C_*" Then
                iTagType = Me.tvInfo.SelectedNode.Tag
            End If
            If Not (tvInfo.SelectedNode.Parent IsNot Nothing And Me.tvInfo.SelectedNode.Name Like "C_*") Then
                spath = StripGroupSuffix(tvInfo.Nodes("C_0").Nodes("C_1").Text)
            Else
                spath = StripGroupSuffix(tvInfo.SelectedNode.FullPath).Substring(StripGroupSuffix(tvInfo.Nodes("C_0").Text).Length + 1)
            End If
        End If
        ' A C_ node whose Tag converts to 0 falls back to type 1, the same value non-C_ nodes get.
        If iTagType = 0 Then iTagType = 1
        AppState.DBMemo.NewWindow(iTagType, dtDate, spath, "", False, "", "", iType)
    End Sub

    ''' <summary>
    ''' One ribbon command does a different action in each module, chosen by FunType.
    ''' </summary>
    Private Sub OnNewActionClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles xad328ed2c4eabaf9.Activate
        Select Case AppState.FunType
            Case 13
                OnSyncClick(sender, e)
            Case 11
                OnInfoActivated(sender, e)
            Case 9
                OnMailItemEvent(sender, e)
            Case Else
                NewItemClick(sender, e)
        End Select
    End Sub

    ''' <summary>
    ''' Rebuilds the combo from the comma-separated "Search" setting of the current module's
    ''' section, one gallery button per entry in stored order (newest first). An underlined button
    ''' is always appended last. When the setting is empty, the combo is left cleared with no extra
    ''' button.
    ''' </summary>
    Private Sub FillSearchGallery(ByVal sender As Divelements.SandRibbon.ComboBox) '刷新搜索历史
        Dim asKey() As String
        Dim ki As Integer
        Dim aItems() As Divelements.SandRibbon.GalleryButton
        Dim iBox As Divelements.SandRibbon.GalleryButton
        Dim sModel As String

        ' This FunType-to-section mapping must stay identical to the one in UpdateSearchHistory,
        ' so both read and write the same setting.
        Select Case AppState.FunType
            Case 7
                sModel = "Calendar"
            Case 9
                sModel = "Task"
            Case 11
                sModel = "Memo"
            Case 13
                sModel = "Mail"
            Case Else
                sModel = "Contact"
        End Select
        sender.Items.Clear()
        Dim ksy As String = AppState.ReadSetting(sModel, "Search", "")
        If ksy = "" Then Exit Sub
        asKey = Split(ksy, ",")
        ReDim aItems(UBound(asKey))
        For ki = 0 To UBound(asKey)
            iBox = New Divelements.SandRibbon.GalleryButton '设置工具条快捷菜单
            iBox.Text = asKey(ki)
            iBox.MinimumSize = New Size(115, 13)
            iBox.Padding = New Divelements.SandRibbon.WidgetEdges(2, 2, 2, 2)
            aItems(ki) = iBox
        Next

        sender.Items.AddRange(aItems)
        iBox = New Divelements.SandRibbon.GalleryButton '设置工具条快捷菜单
        iBox.Text = ResourceStrings.GetText(50071) '~清除历史记录
        iBox.Font = New Font(iBox.Font, FontStyle.Underline)
        iBox.MinimumSize = New Size(115, 13)
        iBox.Padding = New Divelements.SandRibbon.WidgetEdges(2, 2, 2, 2)
        sender.Items.Add(iBox)
    End Sub

    ''' <summary>
    ''' Stores the history with the newest keyword first and duplicates dropped case-insensitively.
    ''' For example, stored "b,a" with keyword "A" becomes ",A,"; "b" is appended to give ",A,b,";
    ''' "a" is skipped as a duplicate; the result is "A,b". The code sets no length limit.
    ''' </summary>
    Private Sub UpdateSearchHistory(ByVal KeyWord As String)
        Dim sKeys As String, sModel As String
        Select Case AppState.FunType
            Case 7
                sModel = "Calendar"
            Case 9
                sModel = "Task"
            Case 11
                sModel = "Memo"
            Case 13
                sModel = "Mail"
            Case Else
                sModel = "Contact"
        End Select
        sKeys = AppState.ReadSetting(sModel, "Search", "")
        If sKeys = "" Then
            sKeys = "," & KeyWord & ","
        Else
            Dim aKeys() As String
            aKeys = Split(sKeys, ",")
            sKeys = "," & KeyWord & ","
            Dim i As Integer
            For i = 0 To UBound(aKeys)
                ' Wrapping each entry in commas makes the test match whole entries, so "ab" is not
                ' treated as a duplicate of "a"; empty entries are dropped.
                If InStr(sKeys, "," & aKeys(i) & ",", CompareMethod.Text) = 0 And aKeys(i) <> "" Then
                    sKeys = sKeys & aKeys(i) & ","
                End If
            Next i
        End If
        ' Removes the leading and trailing commas added above.
        sKeys = Mid(sKeys, 2, sKeys.Length - 2)
        AppState.SaveSetting(sModel, "Search", sKeys)
    End Sub

    ''' <summary>
    ''' Returns False without changing the selection when the converter finds no key; otherwise
    ''' selects the matched item and returns True.
    ''' </summary>
    Private Function TrySeekPinYin(ByVal iKey As Short) As Boolean
        '按拼音搜索，ikey 为英文字母的ASCII码，如 "A"=65

        Dim sKey As String = _pinYinConverter.SeekPYOver(Trim(AppState.KeywordBox.Text), iKey, AppState.FunType <> 11, AppState.ActiveList)

        If sKey = "" Then Return False

        Me.SelectItemByKey(sKey)

        Return True

    End Function

    ''' <summary>
    ''' With On Error Resume Next, any exception is ignored and execution goes on at the next
    ''' statement. FindItemWithText searches subitems as well, from index 0, using prefix matching.
    ''' With an empty key and an untagged tree node, the item keyed by the node's first child name
    ''' is chosen. With no match, pinyin lookup is tried only when the UI language is "chs".
    ''' </summary>
    Private Sub SearchItemsByText(ByVal sKey As String)
        On Error Resume Next
        '第一个项目与输入的汉字不一样
        If AppState.ActiveList.Items.Count = 0 Then Exit Sub
        Dim foundItem As System.Windows.Forms.ListViewItem = AppState.ActiveList.FindItemWithText(sKey, True, 0, True) '重新遍历一次字母
        If Len(sKey) = 0 Then
            If (AppState.CurrentTree.SelectedNode.Tag = "") Then
                foundItem = AppState.ActiveList.Items(AppState.CurrentTree.SelectedNode.FirstNode.Name)
            End If
        End If
        If foundItem Is Nothing Then
            If AppState.Language = "chs" Then
                SearchByPinYin(sKey)
            End If
            Exit Sub
        End If
        ' For example, item "Apple" and key "ap" give "ap" = "ap", so False. A match found only in
        ' a subitem usually leaves the item's own text differing, so True.
        Me._searchMismatch = foundItem.Text.ToLower.Substring(0, sKey.Length) <> sKey.ToLower
        SelectItemByKey(foundItem.Name)
    End Sub

    ''' <summary>
    ''' Skips I, U and V, the letters with which no pinyin syllable begins.
    ''' </summary>
    Private Sub SearchByPinYin(ByVal Key As String)
        '搜索单个汉字的拼音，但只是搜汉字的第一个字，
        If "IUV".IndexOf(Key) >= 0 Then Exit Sub
        Dim sKey As String = _pinYinConverter.SeekListviewByPY(Key, AppState.FunType <> 11, AppState.ActiveList)
        If sKey <> "" Then
            SelectItemByKey(sKey)
            Me._searchMismatch = True '搜索单字
        End If
    End Sub

    ''' <summary>
    ''' Focuses the item with the given key: in lvInfo for FunType 11, plus a details refresh; in
    ''' lvListView for FunType below 6, plus a folder check. Other FunType values, including 6,
    ''' leave the selection unchanged.
    ''' </summary>
    Private Sub SelectItemByKey(ByVal sKey As String)
        Select Case AppState.FunType
            Case 11
                With lvInfo
                    AppState.SetListView(lvInfo, sKey)
                    ShowItemDetails(.FocusedItem, False)
                End With
            Case Is < 6
                AppState.SetListView(lvListView, sKey)
                ApplyFolderCheck(lvListView.FocusedItem)
        End Select
    End Sub

    ''' <summary>
    ''' With nothing focused and the toggle checked, it calls BindWindowsChangeView(-1) and hides
    ''' both panes; otherwise it reapplies the folder check to the focused item.
    ''' </summary>
    Private Sub RefreshSelection()
        Dim focusedItem As System.Windows.Forms.ListViewItem = AppState.GetFocusedItem(lvListView)
        If focusedItem Is Nothing Then
            If CheckToggleButton.Checked Then
                AppState.BindWindow.BindWindowsChangeView(-1)
                LeftChunk.Visible = False
                ContentChunk.Visible = False
            End If
        Else
            ApplyFolderCheck(focusedItem)
        End If
    End Sub

    ''' <summary>
    ''' Grey fore colour marks placeholder text, which is not used as a keyword; focus moves to the
    ''' box instead. bSaveView True runs a fresh search from page 1 or across all folders. False
    ''' restricts the search to the current page: the shared page ids come from PaginationShare when
    ''' bFocusInput is True, otherwise the node's own Tag is quoted.
    ''' </summary>
    Private Sub ExecuteSearch(Optional ByVal bSaveView As Boolean = True, Optional ByVal bFocusInput As Boolean = True)
        Dim aSearch As String
        If AppState.KeywordBox.ForeColor <> Color.Gray Then
            aSearch = AppState.KeywordBox.Text
        Else
            AppState.KeywordBox.Focus()
        End If
        If aSearch = "" Then Exit Sub
        AppState.SearchKey = aSearch
        Dim sWhere As String, aRowID As String, aParent As String, iPage As Integer
        Dim sTemp As String
        Select Case AppState.FunType
            ' The page number comes from the selected node's Tag when it is numeric, else 1, and
            ' is read before the tree switches to the "search" node.
            Case Is <= 6
                Call ResetListView()
                sWhere = AppState.MhtBuilder.InAllFields(30110, AppState.SearchKey, "")
                If IsNumeric(tvTreeView.SelectedNode.Tag) Then
                    iPage = tvTreeView.SelectedNode.Tag
                Else
                    iPage = 1
                End If
                Me.tvTreeView.SelectedNode = Me.tvTreeView.Nodes("search")
                If bSaveView Then
                    AppState.ListFlow.DrawList_Team(lvListView, sWhere, 1, True)
                Else
                    AppState.ListFlow.DrawList_Team(lvListView, sWhere, iPage, bFocusInput)
                End If
                Call RefreshSelection()
            Case 7
                ' For example, a panel 800 wide gives column 0 a width of 200 and column 1 a width
                ' of 600 * 2 / 3 = 400.
                Me.ContentSplit.Panel1Collapsed = True '不再显示左边的树形表
                Me.CalendarCanvas.Visible = False '不再显示左边的日期控件
                With lvTime
                    .SetBounds(0, 0, Me.ContentSplit.Panel2.Width, Me.ContentSplit.Panel2.Height)
                    .Columns(0).Width = 200
                    .Columns(1).Width = (.Width - .Columns(0).Width) * 2 / 3
                End With
                AppState.InitListView((lvTime))
                lvTime.Dock = DockStyle.Fill
                lvTime.Visible = True
                lvTime.BringToFront()
                AppState.AppointmentIndex.FillList(AppState.MhtBuilder.InAllFields(30114, AppState.SearchKey, ""))

            Case 9
                sWhere = AppState.MhtBuilder.InAllFields(30115, AppState.SearchKey, "")
                ' The filter is narrowed to the parent ids from QueryPath only when it returns
                ' some.
                AppState.QueryPath(0, sTemp, False, Nothing)
                If sTemp = "" Then
                Else
                    sWhere = sWhere & " and Parent in (" & sTemp & ")"
                End If
                AppState.TaskList.FillList(sWhere)
            Case 11
                If IsNumeric(tvInfo.SelectedNode.Tag) Then
                    iPage = tvInfo.SelectedNode.Tag
                Else
                    iPage = 1
                End If
                Me.tvInfo.SelectedNode = Me.tvInfo.Nodes("search")
                Me.lvInfo.ClearItems()
                If bSaveView Then
                    Call LoadItemsByQuery(AppState.MhtBuilder.InAllFields(30117, AppState.SearchKey, "")) '当搜索时，默认搜索所有
                Else
                    If bFocusInput Then
                        AppState.PaginationShare(AppState.DBMemo, iPage, sTemp)
                    Else
                        ' The page Tag becomes a single quoted Parent value; a Tag of 5 gives
                        ' "Parent in ('5')".
                        sTemp = "'" & iPage & "'" '当按字母键时，用原来的标签
                    End If
                    Call LoadItemsByQuery(AppState.MhtBuilder.InAllFields(30117, AppState.SearchKey, "") & " and Parent in (" & sTemp & ")")
                End If
                If Me.lvInfo.Items.Count <> 0 Then
                    Me.lvInfo.Items.Item(0).Selected = True
                    ShowItemDetails(Me.lvInfo.Items.Item(0), False)
                Else
                    ShowPreviewPage("nonote.htm")
                End If
            Case 13
                Dim aAccount() As String
                Dim sAccount As String
                Dim ki As Integer
                If IsNumeric(tvMail.SelectedNode.Tag) Then
                    iPage = tvMail.SelectedNode.Tag '有分页
                Else
                    iPage = 1 '没有分页
                End If
                Me.tvMail.SelectedNode = Me.tvMail.Nodes("search")
                ' Builds a quoted, lower-cased account list, doubling single quotes and skipping
                ' empty entries. For example, "p,,q'r" becomes "'p','q''r'". With no accounts, the
                ' method exits before the list, the background or the history are updated.
                sAccount = LCase(AppState.Mail.GetAllAccountsAddress(True, False, "")) '所有收件地址
                aAccount = Split(sAccount, ",")
                sAccount = ""
                For ki = 0 To UBound(aAccount)
                    If aAccount(ki) = "" Then Continue For
                    If sAccount = "" Then
                    Else
                        sAccount = sAccount & ","
                    End If
                    sAccount = sAccount & "'" & Replace(aAccount(ki), "'", "''") & "'"
                Next ki
                If sAccount = "" Then Exit Sub
                sWhere = sWhere & " and Account in (" & sAccount & ")"
                If bSaveView Then
                    ' ROWIDs come back separated by vbNullChar and are turned into an IN list
                    ' further on; "3" NUL "7" becomes ('3','7').
                    aRowID = AppState.Mail.QueryBody("select ROWID from main where BodyText like '%" & Replace(AppState.SearchKey, "'", "''") & "%'") '搜索邮件的fts里面的所有文本
                Else
                    If bFocusInput Then
                        AppState.PaginationShare(AppState.Mail, iPage, sTemp)
                    Else
                        sTemp = "'" & iPage & "'"
                    End If
                    aParent = AppState.Mail.Query("select ROWID from main where Parent in (" & sTemp & ")")
                    aRowID = AppState.Mail.QueryBody("select ROWID from main where ROWID in ('" & Replace(aParent, vbNullChar, "','") & "') and BodyText like '%" & Replace(AppState.SearchKey, "'", "''") & "%'")
                    sWhere = sWhere & " and Parent in (" & sTemp & ")"
                End If
                ' Lists mails whose body text matched or whose fields match keyword 10414 within
                ' the selected accounts.
                AppState.MailList.FillList(sWhere & " and (ROWID in ('" & Replace(aRowID, vbNullChar, "','") & "') or (" & AppState.MhtBuilder.InAllFields(10414, AppState.SearchKey, "") & "))")
                If Me.lvMail.Items.Count = 0 Then
                    ShowPreviewPage("nomail.htm")
                Else
                    ' Selects the first mail so the mail buttons reflect a real item.
                    AppState.SetListView((lvMail), 0)
                    UpdateMailButtons(Me.lvMail.Items.Item(0).Tag, False)
                End If

        End Select
        ' &HFFFFFF as an OLE colour is white; together with the search image it marks the active
        ' list as showing search results.
        AppState.ActiveList.BackColor = System.Drawing.ColorTranslator.FromOle(&HFFFFFF)
        AppState.ActiveList.BackgroundImage = My.Resources.Resources.search
        UpdateSearchHistory(AppState.SearchKey) '更新搜索历史记录

        If (AppState.ActiveList IsNot Nothing) Then
            ' Fills format 30131 with the result count and the value from GetNativeMessageResult.
            SetTruncatedText(ResourceStrings.FormatText(30131, CStr(AppState.ActiveList.Items.Count), CStr(AppState.ActiveList.GetNativeMessageResult()), ""))
        End If

    End Sub

    ''' <summary>
    ''' With the tree focused on a C_ folder other than C_0 and C_1, it opens that folder by id
    ''' under its stripped name plus suffix 20403. Otherwise, when the list's GetNativeMessageResult
    ''' is non-zero, it opens the selected folders and copies the selected items. A focused tree on
    ''' C_0 or C_1 does nothing. Each path that acts plays sound 2.
    ''' </summary>
    Private Sub OnEditCommand(ByVal sender As Object, ByVal e As System.EventArgs)
        ConfirmBindWindowClose()
        Dim sFolderIds As String, sFolderName As String, sItemIds As String, sSuffix As String
        Dim iFolderId As Integer
        If tvInfo.Focused Then
            If tvInfo.SelectedNode.Name Like "C_*" And tvInfo.SelectedNode.Name <> "C_0" And tvInfo.SelectedNode.Name <> "C_1" Then
                sSuffix = " " & ResourceStrings.GetText(20403)
                AppState.GetFolderId(tvInfo.SelectedNode.Name, iFolderId)
                AppState.NoteList.CanOpenFolder(CStr(iFolderId), -1, StripGroupSuffix(tvInfo.SelectedNode.Text) & sSuffix)
                AppState.MhtBuilder.PlaySound(CType(2, WinPIM16.Common.YQSound), 1)
                Exit Sub
            End If
        ElseIf lvInfo.GetNativeMessageResult() <> 0 Then
            AppState.GetSelectedIds(lvInfo, sFolderIds, sItemIds, sFolderName)
            If sFolderIds <> "" Then
                AppState.NoteList.CanOpenFolder(sFolderIds, -1, sFolderName)
            End If
            If sItemIds <> "" Then
                AppState.NoteList.CopyItems(sItemIds)
            End If
            AppState.MhtBuilder.PlaySound(CType(2, WinPIM16.Common.YQSound), 1)
        End If
    End Sub

End Class
End Namespace
