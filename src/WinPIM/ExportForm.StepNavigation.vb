' A multi-page import/export wizard whose path is chosen by the public Operation and FileType
' codes, with _pageIndex recording the current step. Next advances _pageIndex and picks the panel
' to show, Back steps it down again, and ShowPage makes exactly one of the eight fraPage panels
' visible. The final step is recognised only by cmdNext's caption matching resource 21329; at that
' point Next runs an import routine when FileType is zero or less, or an export routine otherwise.
' The Browse button fills txtFileName (and _selectedFiles for multi-select opens), and FieldCombo
' assigns fields to the CSV column rows of MappingList. Operation 8 and FileType 7 bypass the
' paging entirely and hand off to LoadPanel.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility

Namespace WinPIM
Partial Friend Class ExportForm
    Inherits System.Windows.Forms.Form
#Region "Form Stuff"

    ''' <summary>
    ''' Current wizard step: 0 is the action panel, Next increments it, and Back decrements it
    ''' before choosing which panel to show.
    ''' </summary>
    Private _pageIndex As Short
    ''' <summary>
    ''' Set only after a multi-select open dialog and holds every chosen path, while txtFileName
    ''' shows just the dialog's FileName.
    ''' </summary>
    Private _selectedFiles() As String
    ''' <summary>
    ''' Nonzero means importing in OnBrowseClick, chooses the import routine at the final step, and
    ''' the value 8 short-circuits OnNextClick.
    ''' </summary>
    Public Operation As Short
    ''' <summary>
    ''' Values of zero or less send the final step down the import branch; positive values choose
    ''' the export routine and the browse filter when Operation is 0.
    ''' </summary>
    Public FileType As Short

    Public WithEvents chkOne As System.Windows.Forms.CheckBox
    Public WithEvents txtFileName As System.Windows.Forms.TextBox
    Public WithEvents lblFileName As System.Windows.Forms.Label
    Public WithEvents _fraPage_0 As System.Windows.Forms.Panel
    Public WithEvents chkFiles As System.Windows.Forms.CheckBox
    Public WithEvents txtFolder As System.Windows.Forms.TextBox
    Public WithEvents cmdView As System.Windows.Forms.Button

    ''' <summary>
    ''' Rebuilds FieldCombo from captions paired with numeric item data: nineteen entries when
    ''' cboImport's index is not 0, fifteen when it is. The item-data codes differ between the two
    ''' sets, for example caption 21342 carries 4 in the first set and 5 in the second. Because
    ''' OnFieldListItemChanged stores list positions in row Tags, a refresh follows so the rows
    ''' match the new list.
    ''' </summary>
    Private Sub OnImportSourceChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        FieldCombo.Items.Clear()


        If cboImport.SelectedIndex <> 0 Then
            With FieldCombo
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21921), 3))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21905), 1))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21906), 2))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21917), 11))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(22002), 9))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem("%", 10))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21342), 4))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21203), 7))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21255), 13))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21950), 22))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21001), 15))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21350), 16))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21351), 17))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21352), 18))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21353), 19))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(30207), 12))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem("ID", 30))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(30110), 8))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem("ParentID", 21))
            End With
        Else
            With FieldCombo
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21903), 1))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21904), 2))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21921), 3))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21259), 4))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21342), 5))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21203), 8))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21255), 12))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21950), 18))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21001), 13))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21350), 14))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21351), 15))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(21352), 16))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem("ID", 26))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(30110), 9))
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceText.GetString(30035), 10))
            End With
        End If

        RefreshMappingList()
    End Sub

    ''' <summary>
    ''' Acts only while a ComboBox has focus, so changes made to FieldCombo while focus is elsewhere
    ''' do not touch the mappings. The selected row stores the combo's position in Tag, becomes
    ''' checked and shows the caption.
    ''' </summary>
    Private Sub OnFieldListItemChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If TypeOf Me.ActiveControl Is System.Windows.Forms.ComboBox Then
            If MappingList.SelectedItems.Count > 0 Then
                MappingList.SelectedItems(0).Tag = FieldCombo.SelectedIndex
                MappingList.SelectedItems(0).Checked = True
                MappingList.SelectedItems(0).SubItems(1).Text = FieldCombo.SelectedItem.ToString()


                Dim i As Short
                ' Unchecks every other row whose Tag holds the same position. For example, if row
                ' A holds position 2 and is checked, and the user maps row C to position 2, row A
                ' is unchecked but keeps its Tag and text.
                For i = 0 To MappingList.Items.Count - 1
                    If (i <> MappingList.SelectedItems(0).Index) And (MappingList.Items.Item((i)).Tag = FieldCombo.SelectedIndex) Then
                        MappingList.Items.Item((i)).Checked = False
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' The meaning of the path changes with chkOne, since checking it makes NeedsFileName False and
    ''' Browse then opens a file dialog instead of a folder picker. The old text is cleared so a
    ''' folder path is not left where a file is now expected.
    ''' </summary>
    Private Sub OnSingleFileChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        If chkOne.CheckState <> System.Windows.Forms.CheckState.Unchecked Then
            lblFileName.Text = ResourceText.GetString(30148)
        Else
            lblFileName.Text = ResourceText.GetString(21322)
        End If
        txtFileName.Text = ""
    End Sub

    Private Sub OnBackClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdBack.Click
        _pageIndex = _pageIndex - 1
        ' Restoring this caption takes the wizard out of final-step mode, because OnNextClick
        ' detects the last step only by comparing cmdNext's text with resource 21329.
        cmdNext.Text = ResourceText.GetString(21320)
        Select Case (_pageIndex)
            Case 0
                PanelAction.Visible = True
                _fraPage_0.Visible = False
                cmdBack.Enabled = False
                cmdNext.Enabled = True
            Case 1
                ShowPage(0)
                ' In the FileType 7 and Operation 8 flows, page 0 is the first page, so Back stays
                ' disabled there.
                If FileType = 7 Or Operation = 8 Then
                    cmdBack.Enabled = False
                End If
            Case 2
                ShowPage(1)
        End Select
    End Sub

    ''' <summary>
    ''' Hides panels 0 through 7 before showing nPage, so exactly one panel is visible afterwards.
    ''' Timer1 runs only on page 3, the column-mapping page that OnNextClick shows.
    ''' </summary>
    Public Sub ShowPage(ByVal nPage As Short)
        Dim i As Short
        For i = 0 To 7
            fraPage.Item((i)).Visible = False
        Next i

        fraPage.Item((nPage)).Visible = True
        Timer1.Enabled = (nPage = 3)

    End Sub
    ''' <summary>
    ''' Returns True for FileType 1, 4, 5, 6, 9 and 10 unless chkOne is ticked. OnBrowseClick treats
    ''' True as a request for a folder picker, and OnNextClick runs its overwrite and folder checks
    ''' only when the result is False. For example, FileType 4 with chkOne ticked gives False, so a
    ''' file dialog opens.
    ''' </summary>
    Private Function NeedsFileName() As Boolean
        Dim nVal As Boolean
        Select Case (FileType)
            Case 1, 4, 5, 6, 9, 10
                nVal = True
            Case Else
                nVal = False
        End Select
        ' With Option Strict Off the CheckState converts to Boolean, so both Checked and
        ' Indeterminate count as ticked, matching the Unchecked test in OnSingleFileChanged.
        If chkOne.CheckState Then nVal = False

        NeedsFileName = nVal
    End Function

    Private Sub OnBrowseClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim mFile As String
        Dim sFilter As String
        Dim sFile As String
        ' Any runtime error jumps to the empty label at the end, leaving the handler without a
        ' message.
        On Error GoTo cmdFileError

        '*****Check if information is needed to be inputted in the txtFileName text box
        If Not NeedsFileName() Then
            'Set the filter and get the files to display
            Select Case IIf(Operation <> 0, Operation, FileType)
                ' The filter is keyed by Operation when importing and by FileType otherwise. Case
                ' 4 can be reached either way, and the FileType test chooses between the literal
                ' mht filter and resource 21357. Unlisted values leave sFilter unset.
                Case 1 : sFilter = ResourceText.GetString(21323)
                Case 2 : sFilter = ResourceText.GetString(21324)
                Case 3 : sFilter = ResourceText.GetString(21325)
                Case 4
                    If FileType > 0 Then
                        sFilter = "*.mht|*.mht"
                    Else
                        sFilter = ResourceText.GetString(21357)
                    End If
                Case 5 : sFilter = ResourceText.GetString(21327)
                Case 6 : sFilter = ResourceText.GetString(21328)
                Case 9 : sFilter = ResourceText.GetString(21348)
                Case 10 : sFilter = ResourceText.GetString(21358)
            End Select

            ' Created on both branches because the Multiselect test after the dialogs reads it.
            ' Multiselect is only set for Operations 1, 4, 5, 6, 9 and 10, so a save (Operation 0)
            ' never writes _selectedFiles.
            Dim dlgFile As New OpenFileDialog
            If Operation = 1 Or Operation = 5 Or Operation = 4 Or Operation = 6 _
                Or Operation = 9 Or Operation = 10 Then
                dlgFile.Multiselect = True
            End If

            ' The dialog result is not read; a cancelled dialog is detected by an empty FileName,
            ' which leaves the handler with txtFileName unchanged.
            If Operation <> 0 Then  'importing
                dlgFile.Filter = sFilter
                dlgFile.ShowDialog()
                mFile = dlgFile.FileName
                If mFile = "" Then Exit Sub
            Else
                Dim dlgSave As SaveFileDialog
                dlgSave = New SaveFileDialog
                dlgSave.Filter = sFilter
                dlgSave.ShowDialog()
                mFile = dlgSave.FileName
                If mFile = "" Then Exit Sub
            End If
            txtFileName.Text = Replace(mFile, Chr(0), " ")

            If dlgFile.Multiselect Then
                _selectedFiles = dlgFile.FileNames
            End If
        Else
            'get name of folder to export, this is a directory box and not an open file box
            Dim fldrName As New FolderBrowserDialog
            ' Cancelling leaves SelectedPath empty, so txtFileName keeps its earlier value.
            fldrName.ShowDialog()
            sFile = fldrName.SelectedPath
            If sFile = "" Then
                'do nothing - they clicked cancel
            Else
                txtFileName.Text = sFile
            End If
        End If

        ' Next is only ever enabled here, never disabled, so clearing the text later does not lock
        ' it again.
        If txtFileName.Text = "" Then
            'do nothing
        Else
            cmdNext.Enabled = True
        End If
        cmdNext.Focus()

        Exit Sub

cmdFileError:

    End Sub

    Private Sub OnCancelClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Toggles each row's check independently, so checked rows become unchecked and unchecked rows
    ''' become checked.
    ''' </summary>
    Private Sub OnInvertSelectionClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim iLoop As Short
        ' The loop starts at 0, so every item is toggled.
        For iLoop = 0 To ContactListView.Items.Count - 1
            ContactListView.Items.Item((iLoop)).Checked = Not ContactListView.Items.Item((iLoop)).Checked
        Next iLoop
    End Sub
    ''' <summary>
    ''' Runs in three phases in order: the Operation 8 and FileType 7 shortcuts, then the final-step
    ''' run detected by caption, and finally validation and advancing _pageIndex. Any text-box,
    ''' dialog or MsgBox branch that exits leaves the current page unchanged.
    ''' </summary>
    Private Sub OnNextClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdNext.Click
        Dim i As Short
        Dim iValue As ListViewItem
        Dim tNode As TreeNode

        '###########
        If Operation = 8 Then

            ' The folder must be non-blank and accepted by AppState.CheckPath before anything else
            ' runs.
            If Trim(txtFolder.Text) = "" Or Not AppState.CheckPath(txtFolder.Text) Then
                MsgBox(ResourceText.GetString(41031), MsgBoxStyle.Information)
                txtFolder.Focus()
                Exit Sub
            End If
            'Check for existing db data
            Dim usrList As String
            Dim s As String
            s = txtFolder.Text
            AppState.CorrectPathName(s)
            ' Not binds tighter than And, so this reads as no contacts.wpx and a contacts.wpf
            ' present. Yes starts convert7.exe from AppPath if that file exists and closes the
            ' form, while any other answer just returns.
            If Not AppState.FileExist(s & "contacts.wpx") And AppState.FileExist(s & "contacts.wpf") Then
                Select Case MsgBox(ResourceText.GetString(21356), MsgBoxStyle.YesNo)
                    Case MsgBoxResult.Yes
                        'starts conversion
                        If AppState.FileExist(AppState.AppPath & "convert7.exe") Then
                            Shell(AppState.AppPath & "convert7.exe", AppWinStyle.NormalFocus)
                        End If
                        Me.Close()
                        Exit Sub
                    Case Else
                        'do nothing, cancel
                        Exit Sub
                End Select
            Else
                ' DefaultButton2 makes Cancel the default. On OK, the user list is read before
                ' Logout, then after AppState.Sleep the panel loads with that list and cancelEvent
                ' is set.
                Select Case MsgBox(ResourceText.GetString(21344), MsgBoxStyle.OkCancel + MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton2)
                    Case MsgBoxResult.Ok
                        'ok
                        usrList = AppState.Users.GetUsersList()
                        AppState.Users.Logout()
                        AppState.Sleep(1500)
                        LoadPanel(False, usrList)
                        AppState.cancelEvent = True
                    Case Else
                        'cancel
                        Exit Sub
                End Select
            End If
            ' The Operation 8 flow never reaches the normal paging below.
            Exit Sub
        End If

        If FileType = 7 Then
            If Trim(txtFolder.Text) = "" Or Not AppState.CheckPath(txtFolder.Text) Then
                MsgBox(ResourceText.GetString(41031), MsgBoxStyle.Information)
                txtFolder.Focus()
                Exit Sub
            Else
                ' Saves the folder and the chkFiles state (its enum value) as settings, then loads
                ' the panel, also without paging.
                AppState.SaveSetting("Setting", "BackupToFolder", txtFolder.Text)
                AppState.SaveSetting("Setting", "BackupFiles", chkFiles.CheckState)
                LoadPanel(True, AppState.Users.GetUsersList())
                Exit Sub
            End If

        End If
        '############


        If (txtFileName.Text = "") And _pageIndex > 0 Then GoTo CANCEL_SELECTION

        ' Reaching this point with an empty txtFileName after step 0 has already jumped to
        ' CANCEL_SELECTION. Operation 2 first checks that the required mappings are ticked, and
        ' each ImportSource has its own check and message.
        If cmdNext.Text = ResourceText.GetString(21329) Then

            If Operation = 2 Then
                Select Case ImportSource
                    Case 7

                        If cboImport.SelectedIndex = 0 Then
                            If Not HasCheckedTypeOneAndThreeOrFive() Then
                                MsgBox(ResourceText.GetString(21343), MsgBoxStyle.Exclamation) : Exit Sub
                            End If
                        Else
                            If Not HasCheckedTypeThreeOrFour() Then MsgBox(ResourceText.GetString(21354), MsgBoxStyle.Exclamation) : Exit Sub
                        End If
                    Case 9
                        If Not HasCheckedTypeThreeOrFour() Then MsgBox(ResourceText.GetString(21354), MsgBoxStyle.Exclamation) : Exit Sub
                    Case 11
                        If Not HasCheckedTypeTwo() Then MsgBox(ResourceText.GetString(21354), MsgBoxStyle.Exclamation) : Exit Sub
                    Case Else
                        If Not HasCheckedSpecialType() Then MsgBox(ResourceText.GetString(21333), MsgBoxStyle.Exclamation) : Exit Sub
                End Select
            End If
            ' The calendar-site export validates both date pickers before any work starts.
            If FileType = 3 And ImportSource = 7 Then

                If Not ValidateDateText(StartDatePicker) Then Exit Sub
                If Not ValidateDateText(EndDatePicker) Then Exit Sub
            End If
            ' Both buttons are disabled before the routine runs and are not re-enabled afterwards,
            ' so the wizard cannot be re-run or stepped back.
            cmdBack.Enabled = False
            cmdNext.Enabled = False

            ' Import dispatch by Operation. Any other Operation runs nothing but still reaches
            ' page 5 and the success image.
            If FileType <= 0 Then
                Select Case Operation
                    Case 1 : ImportCSV_WPC()
                    Case 2 : RunImport()
                    Case 4 : ImportMail()
                    Case 5, 6 : ImportIcsFiles()
                    Case 9, 10 : ImportHTML()
                End Select
                ShowPage(5)
            Else
                ' Export path. Page 5 is shown first and the progress bar is scaled to one tick
                ' per ten records plus one: 250 rows give 26, and an empty or unread list gives 1.
                ' numRecs stays 0 outside report mode when ImportSource exceeds 1.
                ShowPage(5)
                pbProgressBar.Value = 1
                Dim numRecs As Integer
                If (AppState.ReportMode) Then
                    numRecs = My.MyApplication.FormInstances.ReportViews.lvReport.Items.Count
                Else
                    If (ImportSource <= 1) Then
                        numRecs = My.MyApplication.FormInstances.MainForm.lvListView.Items.Count
                    End If
                End If
                If (numRecs <= 0) Then
                    pbProgressBar.Maximum = 1
                Else
                    pbProgressBar.Maximum = numRecs \ 10 + 1
                End If
                ' FileType 3 builds the calendar site only for ImportSource 7. FileType 4 in
                ' report mode exports notes only when the report tab index is not 1.
                Select Case FileType
                    Case 1 : ExportSelectedContacts()
                    Case 2 : ExportData()
                    Case 3
                        If ImportSource <> 7 Then
                            ExportHtmlReport()
                        Else
                            BuildCalendarSite()
                        End If
                    Case 4
                        If Not AppState.ReportMode Then
                            ExportSelectedNotes()
                        ElseIf My.MyApplication.FormInstances.ReportViews.TabStrip.SelectedIndex <> 1 Then
                            ExportSelectedNotes()
                        End If
                    Case 5, 6 : ExportSelectedToIcs()
                    Case 9, 10 : ExportItems()
                End Select
                cmdView.Enabled = True
            End If

            ' Set unconditionally once the chosen routine returns.
            imgImage.Image = imgSuccess.Image
            cmdCancel.Text = ResourceText.GetString(20002)

            Exit Sub
        End If

        ' Step 0 is handed to ShowSelectedStep and _pageIndex is not incremented here.
        If _pageIndex = 0 Then Call ShowSelectedStep() : Exit Sub
        ' At step 1, for a single-file target with nonzero FileType, an existing file needs
        ' overwrite consent (No stops the step), and AppState.FolderExists must accept the path or
        ' the step stops with a message.
        If Not NeedsFileName() And (FileType <> 0) And (_pageIndex = 1) Then

            If AppState.FileExist(txtFileName.Text) Then
                Select Case (MsgBox(ResourceText.FormatString(21330, txtFileName.Text, "", ""), MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo))
                    Case MsgBoxResult.No : Exit Sub
                End Select
            End If

            If Not AppState.FolderExists(txtFileName.Text) Then
                MsgBox(ResourceText.GetString(21336), MsgBoxStyle.Exclamation) : Exit Sub
            End If
        End If


        ' Advance the step. Case 2 covers non-CSV flows; Operation 2 falls through to the column
        ' mapping.
        _pageIndex = _pageIndex + 1
        cmdBack.Enabled = True
        Select Case _pageIndex
            Case 2
                If Operation <> 2 Then
                    ' The calendar-site export skips page 1 and goes straight to the date range on
                    ' page 7, already in final-step mode.
                    If FileType = 3 And ImportSource = 7 Then
                        ShowPage(7)
                        StartDatePicker.DateValue = AppState.MhtBuilder.DateInSameMonth(My.MyApplication.FormInstances.MainForm.SelectedDate, 1)
                        EndDatePicker.DateValue = AppState.MhtBuilder.DateInSameMonth(My.MyApplication.FormInstances.MainForm.SelectedDate, -1)
                        cmdNext.Text = ResourceText.GetString(21329)
                        Exit Sub
                    End If
                    ShowPage(1)
                    ' _useTabSelection is assigned only when this condition holds; otherwise it
                    ' keeps its earlier value.
                    If (AppState.gStyle And (FileType = 2 Or FileType = 5)) Or (ImportSource = 9 And FileType = 2) Then
                        If Not AppState.gStyle Then
                            _useTabSelection = True
                        Else
                            ' Under Option Strict Off the comparison becomes -1 or 0 and is OR-ed
                            ' bitwise with the index, so any nonzero tab index gives True and only
                            ' index 0 gives False. For example, 4 Or -1 is -1 (True).
                            _useTabSelection = (My.MyApplication.FormInstances.ReportViews.TabStrip.SelectedIndex Or (My.MyApplication.FormInstances.ReportViews.TabStrip.SelectedIndex = 4))
                        End If
                    End If
                    ' These cases make page 1 the last page; the others need one more Next to
                    ' reach step 3.
                    If ((FileType = 1) Or _useTabSelection) Or (FileType = 9) Or (FileType = 10) Or (FileType = 4) Then
                        cmdNext.Text = ResourceText.GetString(21329)
                    End If
                    Exit Sub
                End If

                'Begin mapping
                If Not ReadCsvHeaders() Then
                    ' A False result from ReadCsvHeaders closes the whole form after the message.
                    MsgBox(ResourceText.GetString(21331), MsgBoxStyle.Exclamation, ResourceText.GetString(21332))
                    Me.Close()
                    Exit Sub
                End If

                MappingList.Columns.Item(1).AutoResize(System.Windows.Forms.ColumnHeaderAutoResizeStyle.ColumnContent)
                MappingList.Items.Clear()
                ' One row per CSV column name, each with an empty second cell that
                ' OnFieldListItemChanged later fills with the field caption.
                For i = 0 To _columnNames.Length - 1
                    iValue = MappingList.Items.Add(_columnNames(i))
                    iValue.SubItems.Add("")
                Next i
                Call AppState.ResizeColumns(MappingList)

                ' Needs at least one column row, since the combo is sized from row 0's second
                ' cell.
                FieldCombo.Width = MappingList.Items.Item(0).SubItems.Item(1).Bounds.Width

                ' Aligns the combo's right edge near the row's right edge. For example, list Left
                ' 10, row Left 0, row width 300 and combo width 150 give 10 + 0 + 300 - 150 + 2 =
                ' 162.
                FieldCombo.Left = MappingList.Left + MappingList.Items.Item(0).Bounds.Left + MappingList.Items.Item(0).Bounds.Width - FieldCombo.Width + 2

                RefreshMappingList()
                ShowPage(3)
                cmdNext.Text = ResourceText.GetString(21329)
            ' FileType 2 continues to page 2. Other types go to page 4 with a title taken from the
            ' selected tree node, or resource 30110 in report mode, and a border of 1.
            Case 3
                cmdNext.Text = ResourceText.GetString(21329)

                If FileType = 2 Then
                    ShowPage(2)
                Else
                    If Not AppState.ReportMode Then
                        tNode = My.MyApplication.FormInstances.MainForm.tvTreeView.SelectedNode
                        txtTitle.Text = tNode.Text
                        txtBookName.Text = tNode.Text
                    Else
                        txtTitle.Text = ResourceText.GetString(30110)
                        txtBookName.Text = ResourceText.GetString(30110)
                    End If
                    txtBorder.Text = "1"
                    ShowPage(4)
                End If

        End Select
        Exit Sub

' Reached only when txtFileName is empty after step 0, so Next does nothing.
CANCEL_SELECTION:
    End Sub

    ''' <summary>
    ''' Exports mail items from the report list or from the main mail list, one progress tick per
    ''' row. Each row's Name is turned into an ID by GetIdFromKey; FileType 9 saves HTML and other
    ''' types use SaveMessage, all into the normalised folder. With no rows the loop never runs.
    ''' </summary>
    Private Sub ExportItems()
        Dim lvSource As ListView
        If AppState.ReportMode Then
            lvSource = My.MyApplication.FormInstances.ReportViews.lvReport
        Else
            lvSource = My.MyApplication.FormInstances.MainForm.lvMail
        End If

        Dim i As Integer
        Dim iID As Integer
        With lvSource
            Dim sFolder As String = txtFileName.Text
            AppState.CorrectPathName(sFolder)
            Dim nCount As Integer = .Items.Count
            pbProgressBar.Maximum = nCount
            For i = 0 To nCount - 1
                pbProgressBar.Value = i + 1
                ' optAll exports every row; otherwise only selected rows are exported while
                ' optSelect is checked.
                If (optSelect.Checked And .Items(i).Selected) Or optAll.Checked Then
                    AppState.GetIdFromKey(.Items(i).Name, iID)
                    If FileType <> 9 Then
                        AppState.MailStore.SaveMessage(iID, sFolder, "")
                    Else
                        AppState.MailStore.SaveMessageAsHtml(iID, sFolder, "")
                    End If
                End If
            Next
        End With
    End Sub

#End Region

End Class
End Namespace
