' Drives a multi-step import and export wizard: short_0 counts the current step, cmdNext and
' cmdBack move it, and ShowfraPage shows one of eight frame pages for that step. short_1 and
' short_2 choose between the import and export branches. That choice decides whether cmdBrowse
' picks a file or a folder, which checks run before finishing, and which gather or export routine
' runs on the final click. ExportContact and ExportBook walk the rows of the report list or a
' main-form list and write one file per chosen record. ExportBook also builds a MiscInfo.xml index
' through WriteXmlMessage, CheckFileName and GetXMLELX. short_1 = 8 and short_2 = 7 skip the page
' steps, check a folder and go through PasswordSelect.
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports System.Text

Namespace WinPIM
Partial Friend Class frmWizard
	Inherits System.Windows.Forms.Form

#Region "Windows 窗体设计器生成的代码 "

	''' <summary>
	''' Shown at step 0; cmdBack makes it visible again when the step drops back to 0.
	''' </summary>
	Public WithEvents PanelAction As System.Windows.Forms.Panel
	''' <summary>
	''' ShowfraPage enables it only while page 3 is the visible page.
	''' </summary>
	Public WithEvents Timer1 As System.Windows.Forms.Timer
#End Region

	''' <summary>
	''' Stays 0 on the action panel; cmdNext raises it only after its checks pass, and cmdBack
	''' lowers it.
	''' </summary>
	Private short_0 As Short '目前步数
	Private string_1() As String '导入文件字段列表
	''' <summary>
	''' Set only by cmdBrowse when the open dialog allows multiple selection; otherwise it keeps its
	''' earlier value.
	''' </summary>
	Private string_2 As String() '多个导入文件路径
	''' <summary>
	''' A nonzero value picks the import branches, with 8 taking the folder route in cmdNext; 0
	''' makes cmdBrowse show a save dialog.
	''' </summary>
	Public short_1 As Short
	''' <summary>
	''' Values above 0 run the export branch of the final step, and 7 sends cmdNext to the
	''' backup-folder path; FolderExportOrNot also reads it.
	''' </summary>
	Public short_2 As Short
	''' <summary>
	''' Chooses the check routine when short_1 = 2 and the date-range page when short_2 = 3. It also
	''' decides whether the main list count sizes the progress bar.
	''' </summary>
	Private int_0 As Integer
	''' <summary>
	''' Assigned only at step 2 under the condition there, so otherwise it keeps its earlier value.
	''' </summary>
	Private bool_0 As Boolean '导入笔记时,是否在笔记文件名后添加时间字符

	''' <summary>
	''' Refills cboYS with target fields for the chosen import kind, then calls mapFields. Each
	''' ListBoxItem carries a numeric code beside its label, and the same label can carry a
	''' different code in the two lists; for example, the nickname item is 7 in one list and 8 in
	''' the other.
	''' </summary>
	Private Sub cboImport_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboImport.SelectedIndexChanged
		cboYS.Items.Clear()

		' SelectedIndex is read as a Boolean: index 0 takes the Else list, and any other value,
		' including -1 with nothing selected, takes this list.
		If cboImport.SelectedIndex Then
            With cboYS
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21921), 3))
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21905), 1))
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21906), 2))

                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21917), 11)) '网站URL
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(22002), 9)) '电话
                .Items.Add(New ListBoxItem("%", 10)) '手机

                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21342), 4)) '电子邮箱
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21203), 7)) '昵称
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21950), 22)) '分类

                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21001), 15))
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21350), 16))
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21351), 17))
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21352), 18))
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21353), 19))

                .Items.Add(New ListBoxItem(ResourceStrings.GetString(30207), 12)) '照片数据
                .Items.Add(New ListBoxItem("ID", 30))
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(30110), 8))
                .Items.Add(New ListBoxItem("ParentID", 21))
            End With

		Else
            With cboYS
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21903), 1))
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21904), 2))
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21921), 3))

                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21259), 4))
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21342), 5))
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21203), 8)) '昵称
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21950), 18)) '分类

                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21001), 13))
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21350), 14))
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21351), 15))
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(21352), 16))

                .Items.Add(New ListBoxItem("ID", 26))
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(30110), 9))
                .Items.Add(New ListBoxItem(ResourceStrings.GetString(30035), 10))
            End With

		End If

		mapFields()
	End Sub

	''' <summary>
	''' Records the target for the selected source row. The ActiveControl test lets the change take
	''' effect only while a combo box has focus.
	''' </summary>
	Private Sub cboYS_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboYS.SelectedIndexChanged
		Dim i As Short
		With lsSourceField
			If TypeOf Me.ActiveControl Is System.Windows.Forms.ComboBox Then
				If .SelectedItems.Count Then
                    ' Tag stores the item's position in cboYS, not its numeric code, so a tag only
                    ' has meaning for the list that is currently loaded.
                    .SelectedItems(0).Tag = cboYS.SelectedIndex
                    .SelectedItems(0).Checked = True
					.SelectedItems(0).SubItems(1).Text = cboYS.SelectedItem.ToString
					' Keeps each target on at most one row: the first other row holding the same
					' position is unchecked and blanked, and the loop stops there.
					For i = 0 To .Items.Count - 1
						If i <> .SelectedItems(0).Index And .Items(i).Tag = cboYS.SelectedIndex Then
							.Items(i).Checked = False
							.Items(i).SubItems(1).Text = ""
							Exit For
						End If
					Next

				End If

            End If
		End With

	End Sub

	''' <summary>
	''' Toggling this box flips FolderExportOrNot between folder and file mode, so the label changes
	''' and the old path is cleared.
	''' </summary>
	Private Sub chkOne_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkOne.CheckStateChanged
        If chkOne.CheckState Then
            lblFileName.Text = ResourceStrings.GetString(30148)
        Else
            lblFileName.Text = ResourceStrings.GetString(21322)
        End If
        txtFileName.Text = ""

	End Sub

	''' <summary>
	''' Only steps 0 to 2 change the visible page here, and Next's caption is reset on every step
	''' back, whichever page was left.
	''' </summary>
	Private Sub cmdBack_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBack.Click
		short_0 = short_0 - 1 '目前步数
		cmdNext.Text = ResourceStrings.GetString(21320)

		Select Case short_0
			Case 0
				PanelAction.Visible = True
				_fraPage_0.Visible = False
				cmdBack.Enabled = False
				cmdNext.Enabled = True
			Case 1
                ' False converts to 0, so page 0 is shown. For short_2 = 7 or short_1 = 8, Back is
                ' disabled here, so the action panel cannot be reached from step 1.
                ShowfraPage(False)
                If short_2 = 7 Or short_1 = 8 Then
                    cmdBack.Enabled = False
                End If
			Case 2
				ShowfraPage(1)
		End Select


	End Sub

	''' <summary>
	''' Hides pages 0 to 7 and then shows the one requested, so only one page is visible at a time.
	''' </summary>
	Sub ShowfraPage(ByVal short_3 As Short)
		Dim i As Short
		For i = 0 To 7
			fraPage.Item(i).Visible = False
		Next i
        fraPage(short_3).Visible = True
        Timer1.Enabled = short_3 = 3

	End Sub

	''' <summary>
	''' True means a folder is chosen instead of a file. For example, short_2 = 5 with chkOne
	''' unchecked gives True, chkOne checked gives False, and short_2 = 2 gives False because no
	''' Case sets the result.
	''' </summary>
	Private Function FolderExportOrNot() As Boolean
		Select Case short_2
			Case 1, 4 To 6, 9, 10
                FolderExportOrNot = True
        End Select
        If chkOne.CheckState > 0 Then
            FolderExportOrNot = False
        End If

	End Function

	Private Sub cmdBrowse_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBrowse.Click
		Dim Temp As System.Windows.Forms.OpenFileDialog, TempStr1 As String
		Dim TempStr As String

		' Any error jumps to the empty label at the end, which leaves the sub with no message and
		' skips enabling Next.
		On Error GoTo cmdBrowse_ClickError

		' In folder mode the chosen path is written and the sub returns before the Next-enabling
		' block. Cancelling gives an empty path and leaves the text box unchanged.
		If FolderExportOrNot Then
            Dim fbd As New System.Windows.Forms.FolderBrowserDialog

            fbd.ShowDialog()

            TempStr1 = fbd.SelectedPath

            If TempStr1 = "" Then Exit Sub

            txtFileName.Text = TempStr1
            Exit Sub
        End If

        Dim iValue As Short

        ' The filter follows short_1 for imports, or short_2 when short_1 is 0. Values with no
        ' Case, such as 7 or 8, leave the filter empty.
        If short_1 = 0 Then
            iValue = short_2
        Else
            iValue = short_1
        End If

        Select Case iValue
            Case 1
                TempStr1 = ResourceStrings.GetString(21323)
            Case 2
                TempStr1 = ResourceStrings.GetString(21324)
            Case 3
                TempStr1 = ResourceStrings.GetString(21325)
            Case 4
                TempStr1 = ResourceStrings.GetString(21357)
            Case 5
                TempStr1 = ResourceStrings.GetString(21327)
            Case 6
                TempStr1 = ResourceStrings.GetString(21328)
            Case 9
                TempStr1 = ResourceStrings.GetString(21348)
            Case 10
                TempStr1 = ResourceStrings.GetString(21358)

        End Select

        Temp = New System.Windows.Forms.OpenFileDialog

        ' Multiple selection is allowed only for these import kinds. Only then are all picked
        ' paths kept in string_2, while txtFileName shows the first one.
        If short_1 = 1 Or short_1 = 5 Or short_1 = 4 Or short_1 = 6 Or short_1 = 9 Or short_1 = 10 Then
            Temp.Multiselect = True
        End If

        ' short_1 = 0 uses a save dialog, so the path may name a file that does not exist yet.
        If short_1 = 0 Then
            Dim OpenFile As New System.Windows.Forms.SaveFileDialog
            OpenFile.Filter = TempStr1
            OpenFile.ShowDialog()
            TempStr = OpenFile.FileName


            If Not TempStr = "" Then
                txtFileName.Text = Replace(TempStr, Chr(0), " ")

            End If

		Else


            Temp.Filter = TempStr1
            Temp.ShowDialog()

            TempStr = Temp.FileName

            If Not TempStr = "" Then

                txtFileName.Text = Replace(TempStr, Chr(0), " ")
                If Temp.Multiselect Then string_2 = Temp.FileNames

            End If
        End If

cmdBrowse_ClickExit:
        ' Next is enabled once a path is present; an empty box leaves Next as it was.
        If Not txtFileName.Text = "" Then
            cmdNext.Enabled = True
        End If
        cmdNext.Focus()
        Exit Sub

cmdBrowse_ClickError:
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdInvert_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdInvert.Click
        Dim i As Short
        ' Every row is toggled, starting from the first.
        For i = 0 To lsField.Items.Count - 1
            lsField.Items(i).Checked = Not lsField.Items(i).Checked
        Next

    End Sub

    ''' <summary>
    ''' Takes one of three routes. short_1 = 8 checks a folder and acts on it at once, and short_2 =
    ''' 7 stores backup settings at the bottom. Every other case either steps through the pages or,
    ''' when Next shows caption 21329, runs the import or export.
    ''' </summary>
    Private Sub cmdNext_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click
        Dim TotalCount As Integer
        If short_1 = 8 Then
            If (Trim(txtFolder.Text) = "" Or (Not FolderExists(txtFolder.Text))) Then
                MsgBox(ResourceStrings.GetString(41031), MsgBoxStyle.Information)
                txtFolder.Focus()
                Exit Sub
            End If
            Dim sPath As String
            sPath = txtFolder.Text
            Class5.smethod_4(sPath)
            ' True unless contacts.wpx is missing and contacts.wpf exists. Both present, or
            ' neither, takes this branch; only contacts.wpf leads to the offer to run
            ' convert7.exe.
            If Not (Not Class5.FileExists(sPath & "contacts.wpx") And Class5.FileExists(sPath & "contacts.wpf")) Then
                If MsgBox(ResourceStrings.GetString(21344), MsgBoxStyle.OkCancel Or MsgBoxStyle.Exclamation Or MsgBoxStyle.Question Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Ok Then
                    ' The user list is read before Logout, then passed to PasswordSelect after a
                    ' 1.5-second pause.
                    Dim MyUsersList As String = user_0.GetUsersList
                    user_0.Logout()
                    Sleep(1500)
                    PasswordSelect(False, MyUsersList)
                    bool_5 = True
                End If
            Else


                If (MsgBox(ResourceStrings.GetString(21356), MsgBoxStyle.YesNo) = MsgBoxResult.Yes) Then
                    If Class5.FileExists(string_29 & "convert7.exe") Then
                        Call Shell(string_29 & "convert7.exe", AppWinStyle.NormalFocus)
                    End If
                    Me.Close()
                End If

            End If
            Exit Sub

        End If


        If short_2 <> 7 Then

            ' A blank path after step 0 makes Next do nothing, with no message.
            If txtFileName.Text = "" And short_0 > 0 Then Exit Sub

            ' Each route sets caption 21329 on its last page, so comparing the caption tells the
            ' final click apart from a page step.
            If cmdNext.Text = ResourceStrings.GetString(21329) Then
                Select Case short_1
                    Case 2

                        ' For short_1 = 2 the check depends on int_0. Value 7 uses method_26 when
                        ' cboImport is at index 0 and method_24 otherwise, 9 uses method_24, 11
                        ' uses method_25, and any other value uses method_27. A False result shows
                        ' a message and stops.
                        Select Case int_0
                            Case 7
                                If cboImport.SelectedIndex = 0 Then
                                    If Not method_26() Then
                                        Call MsgBox(ResourceStrings.GetString(21343), MsgBoxStyle.Exclamation)
                                        Exit Sub
                                    End If
                                Else
                                    If Not method_24() Then
                                        Call MsgBox(ResourceStrings.GetString(21354), MsgBoxStyle.Exclamation)
                                        Exit Sub
                                    End If

                                End If
                            Case 9
                                If Not method_24() Then
                                    Call MsgBox(ResourceStrings.GetString(21354), MsgBoxStyle.Exclamation)
                                    Exit Sub
                                End If
                            Case 11
                                If Not method_25() Then
                                    Call MsgBox(ResourceStrings.GetString(21354), MsgBoxStyle.Exclamation)
                                    Exit Sub
                                End If
                            Case Else
                                If Not method_27() Then
                                    Call MsgBox(ResourceStrings.GetString(21333), MsgBoxStyle.Exclamation)
                                    Exit Sub
                                End If

                        End Select
                 End Select

                ' Only this combination fills the date range on page 7, so only then are both
                ' dates checked; ChDate moves focus to a bad box.
                If short_2 = 3 And int_0 = 7 Then
                    If Not ChDate(cboStart) Then
                        Exit Sub
                    End If
                    If Not ChDate(cboEnd) Then
                        Exit Sub
                    End If
                End If
                ' Both buttons stay disabled after the run, so the wizard can only be closed.
                cmdBack.Enabled = False
                cmdNext.Enabled = False

                ' short_2 at or below 0 means an import chosen by short_1; positive values run an
                ' export.
                If short_2 <= 0 Then
                    Select Case short_1 '分析
                        Case 1
                            GatherCSVInfo()
                        Case 2
                            doImport()
                        Case 4
                            GatherMultiNote()
                         Case 5, 6
                            _ImportICS()
                        Case 9, 10
                            GatherContact()
                    End Select

                    ShowfraPage(5)

                Else
                    ShowfraPage(5)
                    pbProgressBar.Value = 1
                    If ReportMode Then
                        TotalCount = frmFinder.lvReport.Items.Count
                    Else
                        If int_0 <= 1 Then
                            TotalCount = frmMain.lvListView.Items.Count
                        End If
                    End If

                    ' The bar counts tenths of the rows: 250 rows give a maximum of 26 (250 \ 10 +
                    ' 1). No rows, which includes int_0 > 1 outside report mode, gives 1.
                    ' ExportContact later resets the maximum to its own row count.
                    If TotalCount <= 0 Then
                        pbProgressBar.Maximum = 1
                    Else
                        pbProgressBar.Maximum = TotalCount \ 10 + 1
                    End If


                    Select Case short_2 '导入|导出

                        Case 1 '导出->Excel
                            Export_vCard_Multiple()
                        Case 2 '导出->Winpim
                            GetValueCSV()
                        Case 3
                            If int_0 = 7 Then
                                method_21()
                            Else
                                _ProduceGeneric()
                            End If
                        Case 4
                            ' In report mode, the book export is skipped while the Finder tab at
                            ' index 1 is selected.
                            If Not ReportMode Then ExportBook()
                            If ReportMode Then
                                If frmFinder.TabStrip.SelectedIndex <> 1 Then ExportBook()
                            End If
                        Case 5, 6
                            _ProduceICS()
                        Case 9, 10
                            ExportContact()

                    End Select
                    ' Only the export path enables cmdView.
                    cmdView.Enabled = True
                End If
                imgImage.Image = imgSuccess.Image
                Me.cmdCancel.Text = ResourceStrings.GetString(20002) '结束

            ElseIf short_0 <> 0 Then
				'检查文件位置是否正确
				If Not FolderExportOrNot() And Not short_2 = 0 And short_0 = 1 Then
					' When leaving step 1 of an export in file mode, the path is checked: an
					' existing file asks before overwriting, and smethod_6 must accept the name.
					If Class5.FileExists(txtFileName.Text) Then
						If MsgBox(ResourceStrings.FormatString(21330, txtFileName.Text, "", ""), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo) = MsgBoxResult.No Then Exit Sub
                    End If
                    If Class5.smethod_6(txtFileName.Text) = False Then
                        Call MsgBox(ResourceStrings.GetString(21336), MsgBoxStyle.Exclamation) '文件名中含有非法字符
                        Exit Sub
                    End If
                End If

                ' The step rises only after the checks pass, so a refused path keeps the wizard on
                ' step 1.
                short_0 = short_0 + 1 '目前步数
                cmdBack.Enabled = True
                Select Case short_0
                    Case 2
                        If short_1 <> 2 Then
                            If Not (short_2 = 3 And int_0 = 7) Then
                                ShowfraPage(1)

                                ' And binds tighter than Or, so the test reads (bool_16 And
                                ' (short_2 = 2 Or short_2 = 5)) Or (int_0 = 9 And short_2 = 2).
                                If bool_16 And (short_2 = 2 Or short_2 = 5) Or (int_0 = 9 And short_2 = 2) Then
                                    ' With bool_16 False, this point is reached only through int_0
                                    ' = 9 and short_2 = 2, and bool_0 becomes True.
                                    If Not bool_16 Then
                                        bool_0 = True
                                    Else
                                        ' The tab index is Or-ed bitwise with the comparison's -1
                                        ' or 0, so bool_0 is False only for index 0. For example,
                                        ' index 4 gives 4 Or -1 = -1, which is True.
                                        bool_0 = frmFinder.TabStrip.SelectedIndex Or (frmFinder.TabStrip.SelectedIndex = 4)
                                    End If
                                End If

                                ' When these hold, step 2 is the last page and Next shows caption
                                ' 21329; otherwise step 3 follows.
                                If short_2 = 1 Or bool_0 Or short_2 = 9 Or short_2 = 10 Or short_2 = 4 Then
                                    cmdNext.Text = ResourceStrings.GetString(21329)
                                End If
                            Else
                                ' The date range is filled from frmMain.dateTime_0 through
                                ' DateInSameMonth, with offsets 1 and -1.
                                ShowfraPage(7)
                                cboStart.DateValue = common_0.DateInSameMonth(frmMain.dateTime_0, 1)
                                cboEnd.DateValue = common_0.DateInSameMonth(frmMain.dateTime_0, -1)
                                cmdNext.Text = ResourceStrings.GetString(21329)
                            End If
                        Else
                            ' Builds the import mapping page. Each name in string_1 becomes a row
                            ' with an empty second column for the mapped target, and cboYS is then
                            ' sized from that column of the first row.
                            If loadFields() Then
                                lsSourceField.Columns.Item(1).AutoResize(System.Windows.Forms.ColumnHeaderAutoResizeStyle.ColumnContent)
                                lsSourceField.Items.Clear()
                                Dim i As Short
                                Dim Tempej As ListViewItem
                                For i = 0 To string_1.Length - 1
                                    Tempej = lsSourceField.Items.Add(string_1(i))
                                    Tempej.SubItems.Add("")
                                Next
                                Call Class5.FitColumns(lsSourceField)
                                With cboYS
                                    .Width = lsSourceField.Items(0).SubItems(1).Bounds.Width
                                    ' Lines the right edge of cboYS up with the right edge of the
                                    ' first row, plus 2 pixels, so it sits over the second column.
                                    .Left = lsSourceField.Left + lsSourceField.Items(0).Bounds.Left + _
                                        lsSourceField.Items(0).Bounds.Width - cboYS.Width + 2
                                End With
                                mapFields()
                                ShowfraPage(3)
                                cmdNext.Text = ResourceStrings.GetString(21329)
                            Else
                                ' If loadFields fails, the message is shown and the wizard closes.
                                Call MsgBox(ResourceStrings.GetString(21331), MsgBoxStyle.Exclamation, ResourceStrings.GetString(21332))
                                Me.Close()
                            End If
                        End If
                    Case 3
                        cmdNext.Text = ResourceStrings.GetString(21329)
                        Dim nodes As System.Windows.Forms.TreeNode
                        ' short_2 = 2 goes to page 2. Other exports get page 4, with title and
                        ' book name taken from the selected tree node (or resource text 30110 in
                        ' report mode) and a border of "1".
                        If short_2 <> 2 Then
                            If Not ReportMode Then
                                nodes = frmMain.tvTreeView.SelectedNode
                                txtTitle.Text = nodes.Text
                                txtBookName.Text = nodes.Text
                                nodes = Nothing
                            Else
                                txtTitle.Text = ResourceStrings.GetString(30110)
                                txtBookName.Text = ResourceStrings.GetString(30110)
                            End If
                            txtBorder.Text = "1"
                            ShowfraPage(4)
                        Else
                            ShowfraPage(2)
                        End If

                End Select

            Else
                ' At step 0, View_ImportExportActionSel handles the choice made on the action
                ' panel.
                View_ImportExportActionSel()
            End If


            Exit Sub
        End If
        ' Reached only when short_2 = 7. The folder must exist; then the folder path and the file
        ' option are stored under "Setting", and PasswordSelect runs with True.
        If (Trim(txtFolder.Text) = "" Or (Not FolderExists(txtFolder.Text))) Then
            MsgBox(ResourceStrings.GetString(41031), MsgBoxStyle.Information)
            txtFolder.Focus()
            Exit Sub
        End If

        SaveSetting("Setting", "BackupToFolder", txtFolder.Text)
        SaveSetting("Setting", "BackupFiles", chkFiles.CheckState)
        PasswordSelect(True, user_0.GetUsersList)
    End Sub

    ''' <summary>
    ''' Saves mail records from the Finder report list in report mode, else from frmMain.lvMail, to
    ''' the path in txtFileName. A row is saved when optAll is checked, or when optSelect is checked
    ''' and the row is selected. short_2 = 9 saves as HTML.
    ''' </summary>
    Private Sub ExportContact()
        Dim DataView As System.Windows.Forms.ListView
        If ReportMode Then
            DataView = frmFinder.lvReport
        Else
            DataView = frmMain.lvMail
        End If
        Dim i, sTempID As Integer
        Dim sDost As String
        With DataView
            sDost = txtFileName.Text
            Class5.smethod_4(sDost)
            pbProgressBar.Maximum = .Items.Count
            For i = 0 To .Items.Count - 1
                ' Progress advances for every row, including rows the selection test skips.
                pbProgressBar.Value = i + 1

                If (optSelect.Checked = True And .Items(i).Selected = True) Or optAll.Checked = True Then
                    ' The record id is parsed from the row's Name into sTempID.
                    Class5.ParseItemId(.Items(i).Name, sTempID)
                    If short_2 <> 9 Then
                        Class5.mailModule.SaveMessage(sTempID, sDost, "")
                    Else
                        Class5.mailModule.SaveMessageAsHtml(sTempID, sDost, "")
                    End If

                End If

            Next i
        End With


    End Sub
    ''' <summary>
    ''' Works in two passes: it collects the chosen ids into one query, then writes an .mht file per
    ''' record with the body from GetBody. Title, modify time, tag and date are recorded in
    ''' MiscInfo.xml, keyed by file name.
    ''' </summary>
    Private Sub ExportBook()
        Dim DataView As System.Windows.Forms.ListView
        If ReportMode Then
            DataView = frmFinder.lvReport
        Else
            DataView = frmMain.lvInfo
        End If
        Dim sDost As String
        sDost = txtFileName.Text
        Class5.smethod_4(sDost)
        With DataView
            Dim xnTempNode As System.Xml.XmlDocument
            Dim TempStringArr As String()
            Dim DocTitle As String
            Dim i, sTempID As Integer
            Dim TempDate As Date
            Dim ExportFile, strTempStr As String
            Dim TempStr As String

            For i = 0 To .Items.Count - 1
                If (optSelect.Checked = True And .Items(i).Selected = True) Or optAll.Checked = True Then
                    Class5.ParseItemId(.Items(i).Name, sTempID)
                    ' Each id is quoted and joined with commas; for example, rows with ids 4 and 9
                    ' give '4','9' for the IN list.
                    Class5.AppendDelimited(TempStr, "'" & sTempID & "'", ",", False)
                End If
            Next i
            ' The result is split below on Chr(0) into records and on Chr(1) into fields, which
            ' are read by their place in this select list: 0 ROWID, 1 Date, 2 Subject, 3
            ' MODIFYTIME, 4 Tag.
            TempStr = dbnote_0.Query("select ROWID,Date,Subject,MODIFYTIME,Tag from main where rowid in (" & TempStr & ")")
            ' An empty result returns before any file or MiscInfo.xml is written.
            If TempStr = "" Then Exit Sub
            TempStringArr = Split(TempStr, Chr(0))
            pbProgressBar.Maximum = TempStringArr.Length
            xnTempNode = New System.Xml.XmlDocument

            Dim TempStringArr2 As String()
            For i = 0 To TempStringArr.Length - 1
                TempStringArr2 = Split(TempStringArr(i), Chr(1))
                DocTitle = ".mht"
                TempDate = Class5.ParseDate(TempStringArr2(1))
                ' A date equal to the zero Date value means no usable date. The subject then names
                ' the file, or the record's position if the subject is empty; for example,
                ' "Plan.mht", or "2.mht" for the third record.
                If TempDate = #0:00:00# Then
                    If TempStringArr2(2) <> "" Then
                        ExportFile = TempStringArr2(2) & DocTitle
                    Else
                        ExportFile = i & DocTitle
                    End If

                Else
                    ' Dated records are named from the short date with "-" separators. Records
                    ' that share a date get the same name, and the later WriteAllText replaces the
                    ' earlier file.
                    ExportFile = DateToString(TempDate.ToShortDateString(), "-") & DocTitle
                End If

                ExportFile = FileNameCombine(sDost, ExportFile)


                System.IO.File.WriteAllText(ExportFile, dbnote_0.GetBody(CInt(TempStringArr2(0))))

                ' The bare file name becomes the key under each category in MiscInfo.xml, after
                ' CheckFileName cleans it.
                strTempStr = Class5.GetFileName(ExportFile)

                WriteXmlMessage("Title", strTempStr, TempStringArr2(2), xnTempNode)
                WriteXmlMessage("Modify", strTempStr, TempStringArr2(3), xnTempNode)
                If TempStringArr2(4) <> "" Then WriteXmlMessage("Tag", strTempStr, TempStringArr2(4), xnTempNode)
                ' Passing the Date to a String parameter converts it in the current culture's
                ' format.
                If Not TempDate = #0:00:00# Then WriteXmlMessage("Date", strTempStr, TempDate, xnTempNode)
                pbProgressBar.Value = i + 1


            Next i
            ' The file name is appended directly to sDost, the same path that was given to
            ' smethod_4 earlier.
            xnTempNode.Save(sDost & "MiscInfo.xml")
        End With


    End Sub
    ''' <summary>
    ''' Writes string_5 at /Note_Info/&lt;lowercased string_3&gt;/&lt;cleaned string_4&gt;, creating
    ''' missing levels. Writing the same key twice keeps the last value. Any exception drops that
    ''' entry without a message.
    ''' </summary>
    Private Sub WriteXmlMessage(ByVal string_3 As String, ByVal string_4 As String, _
                      ByVal string_5 As String, ByVal xmlDocument_0 As System.Xml.XmlDocument)
        Try

            Dim xeTempElement As System.Xml.XmlElement
            ' An empty document gets a Note_Info root; otherwise the existing root is fetched by
            ' name.
            If xmlDocument_0.FirstChild Is Nothing Then
                xeTempElement = xmlDocument_0.CreateElement("Note_Info")
                xmlDocument_0.AppendChild(xeTempElement)
            Else
                xeTempElement = xmlDocument_0("Note_Info")
            End If
            Call CheckFileName(string_4)
            string_3 = string_3.ToLower
            ' GetXMLELX swaps xeTempElement for the category element, so the next call creates the
            ' key under that category rather than under the root.
            Call GetXMLELX(xmlDocument_0, "/Note_Info/" & string_3, xeTempElement, string_3)

            Call GetXMLELX(xmlDocument_0, "/Note_Info/" & string_3 & "/" & string_4, _
                       xeTempElement, string_4)

            xeTempElement.InnerText = string_5

        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Lowercases and trims, turns @ and spaces into _, and prefixes _ before a leading digit, so
    ''' "3 Notes" becomes "_3_notes"; any other character an XML name may not hold is then encoded.
    ''' An empty string throws at Substring.
    ''' </summary>
    Private Sub CheckFileName(ByRef string_3 As String)
        string_3 = string_3.Trim.ToLower
        If string_3.IndexOf("@") > -1 Then string_3 = string_3.Replace("@", "_")
        If string_3.IndexOf(" ") > -1 Then string_3 = string_3.Replace(" ", "_")
        If IsNumeric(string_3.Substring(0, 1)) Then
            string_3 = "_" & string_3
        End If
        string_3 = System.Xml.XmlConvert.EncodeLocalName(string_3)

    End Sub

    ''' <summary>
    ''' Finds the node at the absolute XPath string_3, and creates element string_4 under
    ''' xmlElement_0 when it is missing. Either way xmlElement_0 is replaced by that node, so
    ''' chained calls go down one level each. A created node lands at the path only when
    ''' xmlElement_0 is the parent the path names; WriteXmlMessage keeps this by calling for the
    ''' category first, then for the key.
    ''' </summary>
    Private Sub GetXMLELX(ByVal xmlDocument_0 As System.Xml.XmlDocument, ByVal string_3 As String, _
               ByRef xmlElement_0 As System.Xml.XmlElement, ByVal string_4 As String)
        Dim xnTempNode As System.Xml.XmlElement
        xnTempNode = xmlDocument_0.SelectSingleNode(string_3)

        If xnTempNode Is Nothing Then
            xnTempNode = xmlDocument_0.CreateElement(string_4)
            xmlElement_0.AppendChild(xnTempNode)
        End If

        xmlElement_0 = xnTempNode

    End Sub

	''' <summary>
	''' Late-bound: object_0 needs Text and Focus members. On an invalid date, focus moves to the
	''' control before the message, and the result is False.
	''' </summary>
	Private Function ChDate(ByVal object_0 As Object) As Boolean
		ChDate = True
		If Not IsDate(object_0.Text) Then
			Call object_0.Focus()
			Call MsgBox(ResourceStrings.GetString(21208), MsgBoxStyle.Exclamation)
			ChDate = False
		End If

	End Function

	''' <summary>
	''' Appends string_3 followed by CR LF.
	''' </summary>
	Private Sub AburtNote(ByVal stringBuilder_0 As StringBuilder, ByVal string_3 As String)
        stringBuilder_0.Append(string_3 & vbCrLf)
	End Sub


End Class
End Namespace
