' Holds the main window's startup, settings and folder-tree code: choosing the first view from the
' command line or saved settings, saving list view layout, enabling mail buttons, fitting the
' title caption, and passing the command line to an already running instance through window text.
' The largest routine, RebuildFolderTree, brings the folder tree under node C_0 in line with
' folder rows (Type 9) from the data store. It reuses existing nodes by key, moves nodes whose
' parent changed, creates missing ancestors through FindOrCreateFolderNode, and removes nodes that
' no longer have a row. Node keys are "C_" plus the row id everywhere, so the tree, the lookup
' collections and the query rows share one key space.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Friend Class MainForm
	Inherits Divelements.SandRibbon.RibbonForm

	''' <summary>
	''' Late-bound holder whose element 1 is saved as the "ListView"/"ListView" setting by
	''' SaveListViewLayout.
	''' </summary>
	Private _columnLayoutStore As Object

	''' <summary>
	''' Folder tree rebuilt by RebuildFolderTree; its batch-update calls wrap the whole rebuild.
	''' </summary>
	Public WithEvents tvTreeView As CountedTreeView

	''' <summary>
	''' Caption area whose text SetTruncatedText fits to the width left in its parent item.
	''' </summary>
	Friend WithEvents TitleLabel As Divelements.SandRibbon.Label
	Friend WithEvents EditButton As Divelements.SandRibbon.Button

	''' <summary>
	''' Sets gDataFileIndex and returns the view mode number that belongs to it; a file name not
	''' listed below leaves gDataFileIndex unchanged.
	''' </summary>
	Private Function ResolveViewMode() As Short

        ' A command line ending in .wpx plus a closing quote means a quoted data file path was
        ' passed.
        If Command() Like "*.wpx""" Then
            ' Mid from 2 to Len-2 strips the surrounding quotes before the file name is compared
            ' in lower case.
            Select Case LCase(GetFileName(Mid(Command(), 2, Len(Command()) - 2)))
                Case "contacts.wpx"
                    gDataFileIndex = 0
                Case "sms.wpx"
                    gDataFileIndex = 0
                Case "calendar.wpx"
                    gDataFileIndex = 2
                Case "tasks.wpx"
                    gDataFileIndex = 3
                Case "note2_index.wpx"
                    gDataFileIndex = 4
                Case "note2_body.wpx"
                    gDataFileIndex = 4
                Case "mail_index.wpx", "mail_body.wpx"
                    gDataFileIndex = 5
            End Select
        Else
            ' Without a data file argument, the saved default view decides, falling back to 0.
            gDataFileIndex = GetSetting("Setting", "DefaultView", 0)
        End If

        ' Map the data file index to a view mode: 0 uses the saved list mode (default 1), 1 and 2
        ' give 7, 3 gives 9, 4 gives 11 and 5 gives 13.
        Select Case gDataFileIndex
            Case 0

                ResolveViewMode = GetSetting("ListView", "ViewMode", CStr(1))

            Case 1

                ResolveViewMode = 7
                ' Index 1 also resets the calendar settings so that only the today view is on.
                SaveSetting("Calendar", "TodayView", True)
                SaveSetting("Calendar", "DayView", False)
                SaveSetting("Calendar", "WeekView", False)

            Case 2

                ResolveViewMode = 7

            Case 3

                ResolveViewMode = 9
            Case 4

                ResolveViewMode = 11
            Case 5

                ResolveViewMode = 13
        End Select
	End Function

	''' <summary>
	''' Writes view mode, sort settings, column widths and column order to settings; it does nothing
	''' when the list has no columns.
	''' </summary>
	Public Sub SaveListViewLayout()


		Dim iCol As Short

		Dim strColOrder As String


		If lvListView.Columns.Count = 0 Then Exit Sub

		'save view mode: large/small icons or list view

		SaveSetting("ListView", "ViewMode", lvListView.View)

		' Element 1 of the layout store is saved unchanged under the ListView key.
		SaveSetting("ListView", "ListView", _columnLayoutStore(1))

		SaveSetting("ListView", "SortOrder", gListSorter.SortOrder)

		'save column widths

		For iCol = 0 To lvListView.Columns.Count - 1

			' The "Recent" column is left out of both widths and order, so it is never restored
			' from settings.
			If lvListView.Columns(iCol).Name <> "Recent" Then
				' Widths are stored in twips under Header1, Header2 and so on, numbered by column
				' position.
				SaveSetting("ListView", "Header" & CStr(iCol + 1), VB6.PixelsToTwipsX(lvListView.Columns(iCol).Width))

			End If

		Next iCol

		' Must run before the order loop, which reads aiListCol by column index.
		ReadColumnOrder(lvListView)

		'save column order

		For iCol = 0 To lvListView.Columns.Count - 1
			If lvListView.Columns(iCol).Name <> "Recent" Then
				' Builds a comma list, e.g. "2,0,1,", whose trailing comma is cut off below.
				strColOrder = strColOrder & aiListCol(iCol) & ","
			End If
		Next


		strColOrder = Strings.Left(strColOrder, Len(strColOrder) - 1)

		SaveSetting("ListView", "ColOrder", strColOrder)

		'save sort index

		SaveSetting("ListView", "SortIndex", lvListView.SortColumn)

	End Sub

	'enable, disable buttons

	Public Sub UpdateMailButtons(ByVal iCount As Integer, Optional ByVal bClicked As Boolean = False)


		' With the toggle checked, the bind window follows the current selection count.
		If CheckToggleButton.Checked = True Then
			ShowMailInBindWindow(iCount, True)
		End If

		DeleteButton.Enabled = (iCount And didMailVerified)

		Dim SM As Boolean

		' SM is True only when the selected mail folder's name contains neither "outbox" nor
		' "drafts"; this needs a selected node.
		SM = InStr(tvMail.SelectedNode.Name, "outbox") = 0 And InStr(tvMail.SelectedNode.Name, "drafts") = 0

		' Reply, reply-all and forward need SM, at least one item and verified mail; New stays
		' enabled in every case.
		FirstButton.Enabled = SM And iCount > 0 And didMailVerified

		ReplyAllButton.Enabled = SM And iCount > 0 And didMailVerified
		ForwardButton2.Enabled = SM And iCount > 0 And didMailVerified

		FirstMenuItem.Enabled = SM And iCount > 0 And didMailVerified

		NewButton2.Enabled = True

	End Sub

	''' <summary>
	''' Shortens strCaption until it fits between the label's left edge and its parent's right edge;
	''' when that width is zero or less, the label is not changed.
	''' </summary>
	Public Sub SetTruncatedText(ByVal strCaption As String)

		Dim ImageWidth As Integer, fntList As Font
		Dim oGrh As Graphics

		' Doubled ampersands show as a literal "&" instead of marking an access key.
		strCaption = Replace(strCaption, "&", "&&")

		oGrh = CreateGraphics()

		fntList = Font

		' Get the width available for the caption
		ImageWidth = TitleLabel.ParentItem.Bounds.Width - TitleLabel.Bounds.Left

		If ImageWidth > 0 Then
			If oGrh.MeasureString(strCaption, fntList).Width > ImageWidth Then

				' Halves the text while even the half is too wide, stopping below 3 characters, to
				' cut the number of single-character steps.
				Do While oGrh.MeasureString(Strings.Left(strCaption, CInt(strCaption.Length / 2)), fntList).Width > ImageWidth
					strCaption = Strings.Left(strCaption, CInt(strCaption.Length / 2))
					If strCaption.Length < 3 Then Exit Do
				Loop

				' Then drops one character at a time until the text is narrower than the space or
				' one character is left.
				Do
					If strCaption.Length > 1 Then strCaption = Mid(strCaption, 1, strCaption.Length - 1)
				Loop While oGrh.MeasureString(strCaption, fntList).Width >= ImageWidth AndAlso strCaption.Length > 1

				TitleLabel.Text = strCaption

			Else
				TitleLabel.Text = strCaption

			End If
		End If

		oGrh.Dispose()

	End Sub

	''' <summary>
	''' Adds the hex value of each character and returns two hex digits of sum/2+7. For "2A":
	''' 2+10=12, 12/2+7=13, giving "D", padded to "0D".
	''' </summary>
	Private Function ComputeChecksumHex(ByVal strId As String) As String
		Dim dTotal As Integer
		Dim i As Integer
		Dim strHigh As String


		For i = 1 To Len(strId)
			' Val of "&H" with a non-hex character gives 0, so such characters add nothing.
			dTotal = dTotal + Val("&H" & Mid(strId, i, 1))
		Next i

		strHigh = Hex(dTotal / 2 + 7)

		' Longer results keep only the last two digits, e.g. "101" becomes "01".
		If Len(strHigh) > 2 Then
			strHigh = Strings.Right(strHigh, 2)
		End If

		If Len(strHigh) < 2 Then
			strHigh = "0" & strHigh
		End If

		ComputeChecksumHex = strHigh
	End Function

	''' <summary>
	''' Copies sName from the work folder into the mail folder only when it is missing there and
	''' present in the work folder; it never overwrites.
	''' </summary>
	Private Sub CopyMissingFile(ByVal sName As String)
		If Not FileExists(strMailPath & sName) Then
			If FileExists(sMailWorkDir & sName) Then
				My.Computer.FileSystem.CopyFile(sMailWorkDir & sName, strMailPath & sName)
			End If
		End If
	End Sub

	''' <summary>
	''' Returns True only when a running instance's window is found, belongs to the same mail folder
	''' and user, and accepts the command text.
	''' </summary>
	Private Function SendCommandToExistingInstance() As Boolean

		Dim lHwnd As Integer
		Dim Buff As String
		Dim Size As Integer

		lHwnd = GetMapiMsgHwnd(0)
		If lHwnd <= 0 Then Exit Function

        ' Buffer is sized to the text length; Size+1 leaves room for the terminator.
        Size = SendMessageByLong(lHwnd, WM_GETTEXTLENGTH, 0, 0)
        Buff = New String(vbNullChar, Size)
		If SendMessageByString(lHwnd, WM_GETTEXT, Size + 1, Buff) Then
			Buff = ConvertFromUTF8(Buff)

			Dim Contents() As String
			Contents = Split(LCase(Buff), vbTab)
			' The window text is "folder<Tab>user"; both are compared case-insensitively with the
			' registry values.
			If Contents(0) = LCase(GetRegistryItem("WinPIM", "Setting", "MailFolder", "")) And Contents(1) = LCase(GetRegistryItem("WinPIM", "Setting", "MailUser", "")) Then
				Dim strCmd As String
				' A mailto: argument becomes "new<Tab>6<Tab>argument", which hands the whole
				' command line over.
				If LCase(Command()) Like "mailto:*" Then
					strCmd = "new" & vbTab & CStr(6) & vbTab & Command()
				Else
					' Otherwise the argument is sent as "file<Tab>path" with its first and last
					' characters (the quotes) removed; Math.Max keeps the length from going
					' negative.
					strCmd = "file" & vbTab & LCase(Mid(Command(), 2, Math.Max(Len(Command()) - 2, 0)))
				End If
				If SendMessageByString(lHwnd, WM_SETTEXT, 0, strCmd.ToString) Then
					SendCommandToExistingInstance = True
				End If
			End If
		End If

	End Function

	''' <summary>
	''' Sends Buff as the text of the window found for lNTime; returns False when no window is found
	''' or the send fails.
	''' </summary>
	Public Function SendTextToWindow(ByRef Buff As String, ByVal lNTime As Integer) As Boolean

		Dim lHwnd As Integer

		lHwnd = GetMapiMsgHwnd(lNTime)
		If lHwnd <= 0 Then Exit Function

		If SendMessageByString(lHwnd, WM_SETTEXT, 0, Buff.ToString) Then
			SendTextToWindow = True
		End If

	End Function

	''' <summary>
	''' Any non-empty Tag on the splitter suppresses layout and saving.
	''' </summary>
	Private Sub OnSplitterMoved2(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.SplitterEventArgs)
		' Layout is saved only when lKProduct is 7.
		If MainSplitter.Tag = "" Then
			LayoutPanels()

			If lKProduct = 7 Then
				SaveLayoutForView()
			End If
		End If
	End Sub

	''' <summary>
	''' Rebuilds the folder tree by reconciling existing nodes with folder rows; each row is ROWID,
	''' FullName, Parent and CustomField4 separated by Chr(1), and rows are separated by Chr(0).
	''' </summary>
	Public Sub RebuildFolderTree()

        ' Starts with every node under C_0; entries matched to a row are removed, so what remains
        ' at the end is deleted.
        Dim addChildNodes As New Microsoft.VisualBasic.Collection
        Dim v As Integer
        Dim itmX As TreeNode
        ' Key-to-node map of nodes already placed, including C_0 itself; newly created nodes are
        ' added as well.
        Dim removeChildNodes As New Microsoft.VisualBasic.Collection

        'First, load all node found in treview to collection
        MhtBuilder.GetAllNodes(tvTreeView.Nodes("C_0").Nodes, addChildNodes)

        'Second, load all node found in treview to collection

        removeChildNodes.Add(tvTreeView.Nodes("C_0"), "C_0")
        MhtBuilder.GetAllNodes(tvTreeView.Nodes("C_0").Nodes, removeChildNodes)

        Dim strQuery As String


        Dim subItemFind As String, itemCountFind As String

        ' Type 9 rows that are not deleted are the folders; ordering by name sets the order in
        ' which sibling nodes are added.
        strQuery = "select ROWID,FullName,Parent,CustomField4 from [main] where length(DeletedTime)=0 and Type=9 order by FullName"

        tvTreeView.StartBatchUpdate()

        ' From here on, a failing statement is skipped and the next one runs.
        On Error Resume Next

        'When synchronozation is on. Upate a tag for query result.
        If gSynchronized Then
            ' In synchronized mode both queries are tagged with DB_NOTES, joined with vbCr and run
            ' together, returning folders and counts.
            strQuery = CStr(DB_NOTES) & vbTab & strQuery
            strQuery = strQuery & vbCr & CStr(DB_NOTES) & vbTab & "select parent,count(parent) from main where length(DeletedTime)=0 and type=0 group by parent"
            Dim arrValues As String() = MhtBuilder.QueryJoin(strQuery)
            subItemFind = arrValues(0)
            itemCountFind = arrValues(1)
        End If


        Dim addNodes As New Microsoft.VisualBasic.Collection()
        Dim countSubItems As New Microsoft.VisualBasic.Collection()

        ' Per-folder item counts (Type 0 rows grouped by parent) are loaded only when gNewVersion
        ' is False, keyed by parent id.
        If gNewVersion = False Then
            If gSynchronized Then
            Else
                itemCountFind = moDir.Query("select parent,count(parent) from main where length(DeletedTime)=0 and type=0 group by parent")
            End If
            itemCountFind = Trim(itemCountFind)
            Dim tempStringh() As String, tempStringt() As String

            tempStringh = Split(itemCountFind, Chr(0), , vbBinaryCompare)
            For Each temStringI As String In tempStringh
                tempStringt = Split(temStringI, Chr(1), , vbBinaryCompare)
                countSubItems.Add(tempStringt(1), tempStringt(0))
            Next
        End If

        If gSynchronized Then

        Else
            subItemFind = moDir.Query(strQuery)

        End If
        Dim tempString() As String, tempStringReal() As String

        subItemFind = Trim(subItemFind)
        moDir.RefreshGroupsInfo(subItemFind)
        ' No folder rows skips straight to cleanup, which removes every old node except C_1 and
        ' Recent.
        If subItemFind = "" Then
            GoTo lbl_Naked
        End If

        tempString = Split(subItemFind, Chr(0), , vbBinaryCompare)
        Dim idx As Integer
        Dim totalInNote As Integer
        ' First pass keys each raw row by "C_"+ROWID so FindOrCreateFolderNode can build a parent
        ' that appears later in the list.
        For idx = 0 To tempString.Length - 1
            tempStringReal = Split(tempString(idx), Chr(1), , vbBinaryCompare)
            addNodes.Add(tempString(idx), "C_" & tempStringReal(0))
        Next
        For idx = 0 To UBound(tempString)
            tempStringReal = Split(tempString(idx), Chr(1), , vbBinaryCompare)
            ' Parent 1 is mapped to 0, so children of folder 1 sit directly under C_0; with
            ' gNewVersion every folder goes under C_0.
            If tempStringReal(2) = 1 Then tempStringReal(2) = 0

            'Really not suggested , but for short term solution is OK.
            If gNewVersion Then
                tempStringReal(2) = 0
            End If

            Dim strKey As String = "C_" + tempStringReal(0)
            Dim bCreate As Boolean
            Dim oldNode As TreeNode = Nothing
            ' An existing node with this key is reused unless its parent changed.
            If removeChildNodes.Contains(strKey) Then
                itmX = removeChildNodes(strKey)

                ' A blank name shows resource string 50094 for row 1 and "(no name)" for others.
                If Trim(tempStringReal(1)) = "" Then
                    If tempStringReal(0) = 1 Then
                        tempStringReal(1) = ResourceStrings.GetString(50094)
                    Else
                        tempStringReal(1) = "(no name)"
                    End If
                End If

                Dim strTmp As String = "C_" + tempStringReal(2)

                ' A changed parent detaches the old node; a new node is built below and takes over
                ' its children.
                If itmX.Parent.Name <> strTmp Then
                    itmX.Remove()
                    removeChildNodes.Remove(strKey)
                    oldNode = itmX
                    bCreate = True
                Else
                    If itmX.Text <> tempStringReal(1) Then itmX.Text = tempStringReal(1)
                    If tempStringReal(3) <> "" Then
                        itmX.ForeColor = System.Drawing.ColorTranslator.FromOle(gColors.GetLngRGB(Val(tempStringReal(3))))
                    End If
                    ' Matched nodes are taken out of the deletion list, which is looked up by node
                    ' name.
                    If addChildNodes.Contains(itmX.Name) Then
                        addChildNodes.Remove(itmX.Name)
                    End If
                    bCreate = False
                    If Not gNewVersion Then
                        ' Counts are shown per folder and also summed for the C_0 total.
                        If countSubItems.Contains(tempStringReal(0)) Then
                            gfDataFileInfoManager.UpdateNodeCount(itmX, countSubItems(tempStringReal(0)))
                            totalInNote = totalInNote + countSubItems(tempStringReal(0))
                        End If
                    End If
                End If
            Else
                bCreate = True
            End If
            If bCreate Then
                ' Returns Nothing when the parent row is unknown, and then the folder is skipped.
                Dim parentNode As TreeNode = FindOrCreateFolderNode(tvTreeView, "C_" + tempStringReal(2), addNodes, removeChildNodes)
                If Not parentNode Is Nothing Then
                    If tempStringReal(1) = "" Then
                        tempStringReal(1) = "(no name)"
                    End If


                    Dim objItem As TreeNode = parentNode.Nodes.Add(strKey, tempStringReal(1), "FOLDER", "FOLDER")
                    If Not oldNode Is Nothing Then
                        ' Moves every child of the replaced node under its replacement so the
                        ' subtree survives the move.
                        Do While oldNode.Nodes.Count > 0
                            Dim childNode As TreeNode = oldNode.Nodes(0)
                            childNode.Remove()
                            objItem.Nodes.Add(childNode)
                        Loop
                    End If
                    If tempStringReal(3) <> "" Then
                        objItem.ForeColor = System.Drawing.ColorTranslator.FromOle(gColors.GetLngRGB(Val(tempStringReal(3))))
                    End If
                    objItem.Tag = tempStringReal(0)

                    If Not gNewVersion Then
                        If countSubItems.Contains(tempStringReal(0)) Then
                            gfDataFileInfoManager.UpdateNodeCount(objItem, countSubItems(tempStringReal(0)))
                            totalInNote = totalInNote + countSubItems(tempStringReal(0))
                        End If
                    End If
                    ' Registers the new node so later rows whose parent is this folder find it.
                    removeChildNodes.Add(objItem, strKey)
                End If
            End If
        Next idx
lbl_Naked:
        ' Walks backwards because removed nodes shift the later positions.
        For v = addChildNodes.Count To 1 Step -1
            ' Node C_1 is never removed; its row 1 is restored as a live folder, or inserted when
            ' it is missing.
            If addChildNodes(v).name = "C_1" Then
                If moDir.Query("select rowid from main where rowid=1") = "" Then
                    moDir.Execute("Insert Into Main (ROWID,Type) Values (1,9)", True)
                Else
                    moDir.Execute("update main set DeletedTime='',Type=9 where ROWID=1", True)
                End If
            ElseIf addChildNodes(v).Name <> "Recent" Then
                ' Any leftover node other than Recent no longer has a folder row and is removed.
                addChildNodes(v).Remove()
            End If
        Next

        If Not gNewVersion Then
            itmX = tvTreeView.Nodes("C_0")
            itmX.Text = ResourceStrings.GetString(30214)
            ' The root gets the summed count only when it is non-zero.
            If totalInNote Then
                gfDataFileInfoManager.UpdateNodeCount(itmX, totalInNote)
            End If
        End If

        RebuildSearchNodes()

        ' Needs a C_1 node somewhere in the tree.
        tvTreeView.Nodes.Find("C_1", True)(0).Expand()

        tvTreeView.EndBatchUpdate()

    End Sub


	''' <summary>
	''' Returns the node for key currentValue, recursively creating it and its missing ancestors
	''' from their stored rows; returns Nothing when a key is neither placed nor found among the
	''' rows.
	''' </summary>
	Private Function FindOrCreateFolderNode(ByVal tv As TreeView, ByVal currentValue As String, ByVal fullListChildToAdd As Microsoft.VisualBasic.Collection, ByVal fullListChildToRemove As Microsoft.VisualBasic.Collection) As TreeNode
		If fullListChildToRemove.Contains(currentValue) Then
			Return fullListChildToRemove(currentValue)
		Else
			If fullListChildToAdd.Contains(currentValue) Then
				Dim tempString() As String = Split(fullListChildToAdd(currentValue), Chr(1), , vbBinaryCompare)
				' Same parent 1 to 0 mapping as in RebuildFolderTree, so both routines agree on
				' placement.
				If tempString(2) = 1 Then tempString(2) = 0
				Dim parentRoot As TreeNode = FindOrCreateFolderNode(tv, "C_" + tempString(2), fullListChildToAdd, fullListChildToRemove)
				If Not parentRoot Is Nothing Then
					Dim objectToAdd As TreeNode = parentRoot.Nodes.Add(currentValue, tempString(1), "FOLDER", "FOLDER")
					objectToAdd.Tag = tempString(0)
					' Registering the node stops the same folder from being created twice.
					fullListChildToRemove.Add(objectToAdd, currentValue)
					Return objectToAdd
				End If
			End If
			Return Nothing
		End If
	End Function

    ''' <summary>
    ''' Opens the item in the bind window when the toggle is checked and the item is not a folder.
    ''' </summary>
    Private Sub ApplyFolderCheck(ByRef lvItem As ListViewItem)
        If lvItem Is Nothing Then Exit Sub

        Dim pk As Integer
        GetKeyNodeLng(lvItem.Name, pk)
        If CheckToggleButton.Checked And Not lvItem.ImageKey = "FOLDER" Then
            ShowItemInBindWindow(pk, DetailViewButton)
        End If
    End Sub

    ''' <summary>
    ''' True when the first and last underscores are at different positions, so the name has two or
    ''' more; no underscore gives 0 and 0, so False.
    ''' </summary>
    Private Function HasMultipleUnderscores(ByVal item As ListViewItem) As Boolean
        Return Not Not InStr(item.Name, "_", vbBinaryCompare) <> InStrRev(item.Name, "_", , vbBinaryCompare)
    End Function

    ''' <summary>
    ''' Re-enables the edit buttons, then saves a non-empty trimmed label.
    ''' </summary>
    Private Sub OnNodeLabelEdit(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.NodeLabelEditEventArgs)
        EditButton.Enabled = True
        NewFolderButton.Enabled = True
        ' A cancelled edit passes Nothing, which Trim turns into an empty string, so nothing is
        ' saved.
        Dim newLabel As String = Trim(eventArgs.Label)

        If Len(newLabel) Then

            Dim Node As TreeNode = eventArgs.Node

            Dim pk As Integer

            ' Folder nodes store the name in their row; search nodes are checked by
            ' ValidateSearchLabel instead.
            If Not eventArgs.Node.Name Like "search*" Then
                GetKeyNodeLng(Node.Name, pk)
                ' Single quotes are doubled so the name stays inside the SQL string literal.
                moDir.Execute("update main set FullName='" & Replace(newLabel, "'", "''") & "' where ROWID=" & pk, True)
            Else
                ValidateSearchLabel(eventArgs)
            End If
            UpdateTitle()
        End If
    End Sub


End Class
End Namespace
