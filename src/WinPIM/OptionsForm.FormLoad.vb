' Fills the options dialog when the form loads, reading each control's starting state from stored
' settings, registry values and localized resource strings. A single Load handler runs top to
' bottom, roughly one settings area at a time, and calls helpers on the same form
' (ApplyCalendarNodeStyles, ApplyTaskNodeStyles, LoadAccounts, LoadBackupFolder, FillHourCombo)
' once the controls they work on are filled. Three parallel 28-entry form arrays, _fileNames,
' _fontNames and _fontSizes, are filled first and then turned into the rows of lvField, so their
' indices must stay in step. Layout fixes such as control heights and panel positions depend on
' which optional features are present and must run before the frame that contains them is sized.
Namespace WinPIM
Partial Friend Class OptionsForm
    Inherits Form

#Region "Form Events"
    ''' <summary>
    ''' Hidden and resized controls depend on language, device, fax and administrator checks, so the
    ''' resulting layout can differ between machines. Boolean and numeric settings come back as
    ''' strings and are converted implicitly when assigned to CheckState, SelectedIndex or Integer
    ''' variables.
    ''' </summary>
    Private Sub LoadOptionsForm(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' this procedure is involked when the form is initialized
        ' all preparations are done here
        ' Variable members
        Dim Loop_Renamed As Short
        Dim intStart As Integer
        Dim intEnd As Integer
        Dim strName As String
        Dim vUserList As Object
        Dim vModemList As Object

        ' Localize this form.
        Call AppState.MhtBuilder.ResourceLoadFormStrings(Me)

        ' Alignment with textbox
        For Loop_Renamed = 1 To 3
            ' The button arrays are indexed from 1, matching their text and combo partners, so the
            ' loop bounds must follow the control-array indices.
            cmdFont(Loop_Renamed).Height = txtFontSize(Loop_Renamed).Height
        Next
        For Loop_Renamed = 1 To 2
            cmdFile(Loop_Renamed).Height = cboFile(Loop_Renamed).Height
        Next
        cmdFax.Height = cboFax.Height
        cmdFolder.Height = txtBackup.Height
        ' The lunar frame stays visible only for the two language codes tested here.
        If (AppState.gsLanguage <> "chs") And (AppState.gsLanguage <> "cht") Then
            fraLunar.Visible = False
        End If
        ' From here to the end of the procedure, a runtime error skips the failing statement and
        ' execution continues with the next one.
        On Error Resume Next
        For Loop_Renamed = 1 To 20
            ' Entries 0 to 19 are the twenty numbered custom fields. Each display name is built
            ' from the numbered format string, and each key is "CUSTOMFIELD_" plus the number, for
            ' example index 4 gets "CUSTOMFIELD_5".
            _fileNames(Loop_Renamed - 1) = ResourceStrings.FormatString(30070, CStr(Loop_Renamed), "", "")
            _fontNames(Loop_Renamed - 1) = "CUSTOMFIELD_" & CStr(Loop_Renamed)
        Next
        ' The values stored in _fontSizes are passed to FieldDefs.FieldDefineName and kept as each
        ' row's Tag. Indices 0 to 6 are set one by one.
        _fontSizes(0) = 46
        _fontSizes(1) = 33
        _fontSizes(2) = 9
        _fontSizes(3) = 20
        _fontSizes(4) = 47
        _fontSizes(5) = 48
        _fontSizes(6) = 49
        ' Fills indices 7 to 19 with consecutive values. Loop value 8 writes index 7 = 60, and
        ' loop value 20 writes index 19 = 60 + 12 = 72.
        For Loop_Renamed = 8 To 20
            _fontSizes(Loop_Renamed - 1) = 60 + Loop_Renamed - 8
        Next Loop_Renamed
        ' Indices 20 to 27 are fixed named fields, each with a resource label, a key name and a
        ' value, in the order the list rows will appear.
        _fileNames(20) = ResourceStrings.LoadString(30004)
        _fontNames(20) = "PAGER"
        _fontSizes(20) = 4
        _fileNames(21) = ResourceStrings.LoadString(30001)
        _fontNames(21) = "HOBBY"
        _fontSizes(21) = 1
        _fileNames(22) = ResourceStrings.LoadString(30002)
        _fontNames(22) = "GOODAT"
        _fontSizes(22) = 2
        _fileNames(23) = ResourceStrings.LoadString(30003)
        _fontNames(23) = "NICKNAME"
        _fontSizes(23) = 3
        _fileNames(24) = ResourceStrings.LoadString(30027)
        _fontNames(24) = "DEPARTMENT"
        _fontSizes(24) = 31
        _fileNames(25) = ResourceStrings.LoadString(30028)
        _fontNames(25) = "OFFICE"
        _fontSizes(25) = 32
        _fileNames(26) = ResourceStrings.LoadString(30030)
        _fontNames(26) = "JOB"
        _fontSizes(26) = 34
        _fileNames(27) = ResourceStrings.LoadString(30094)
        _fontNames(27) = "ICQ"
        _fontSizes(27) = 6

        Dim oField As ListViewItem
        'creates a bitmap with height equals to one row height of the listview
        'Add the bitmap as the item image to force lvField increase row high
        Dim Imagebitmap1 As New Bitmap(1, FieldCombo.PreferredHeight - 1)
        ImageList3.Images.Add((Imagebitmap1))
        ImageList3.ImageSize = New System.Drawing.Size(1, (FieldCombo.PreferredHeight) - 1)
        ' Builds one row per array entry: text from _fileNames, Name from _fontNames, first
        ' subitem from FieldDefineName, and the _fontSizes value as a string in Tag. Row order
        ' therefore matches array index 0 to 27.
        For Loop_Renamed = 0 To 27
            oField = lvField.Items.Add(_fileNames(Loop_Renamed))
            With oField
                .Name = _fontNames(Loop_Renamed)
                .SubItems.Add(AppState.FieldDefs.FieldDefineName(_fontSizes(Loop_Renamed)))
                .Tag = CStr(_fontSizes(Loop_Renamed))
                .ImageIndex = 0
            End With
        Next
        ' Only the 20 custom-field rows get a type column. The stored Type_n value "0", "1" or "2"
        ' picks the label, and the raw value is also kept in that subitem's Tag so the choice can
        ' be read back.
        For Loop_Renamed = 1 To 20
            Select Case AppState.GetUserSetting("Fields", "Type_" & CStr(Loop_Renamed), CStr(0))
                Case CStr(0) 'Text
                    lvField.Items(Loop_Renamed - 1).SubItems.Add(ResourceStrings.LoadString(22670))
                Case CStr(1) 'Profile
                    lvField.Items(Loop_Renamed - 1).SubItems.Add(ResourceStrings.LoadString(22671))
                Case CStr(2) 'Modem
                    lvField.Items(Loop_Renamed - 1).SubItems.Add(ResourceStrings.LoadString(22672))
            End Select
            lvField.Items(Loop_Renamed - 1).SubItems(2).Tag = AppState.GetUserSetting("Fields", "Type_" & CStr(Loop_Renamed), CStr(0))
        Next Loop_Renamed

        'Make listview full row select for its listview type
        Call AppState.lvFullRowSelect(lvField)

        ' Items go into FieldCombo in the same order as the type values 0, 1 and 2, so a stored
        ' type works directly as a list index.
        With FieldCombo
            .Items.Add(ResourceStrings.LoadString(22670))
            .Items.Add(ResourceStrings.LoadString(22671))
            .Items.Add(ResourceStrings.LoadString(22672))
        End With
        With cboName
            .Items.Add(ResourceStrings.LoadString(22603))
            .Items.Add(ResourceStrings.LoadString(22604))
            .Items.Add(ResourceStrings.LoadString(22605))
            ' The stored string converts to an index, so "1" selects the second name format. The
            ' three items must already be added at this point.
            .SelectedIndex = AppState.GetSettString("Setting", "NameAs", CStr(0))
        End With
        ' The stored string is converted to Boolean for IIf. The ToolTips default is CStr(True),
        ' so a missing value ticks the box.
        chkGridLines.CheckState = IIf(AppState.GetSettString("ListView", "GridLines", CStr(0)), 1, 0)
        chkTips.CheckState = IIf(AppState.GetSettString("ListView", "ToolTips", CStr(True)), 1, 0)

        'Set Tree Image
        tvType.ImageList = My.Forms.MainForm.ImageList1

        'Add Nodes
        tvType.Nodes.Add("T_0", ResourceStrings.LoadString(21675), "EMPTY", "EMPTY")
        ' Nodes are keyed "T_" plus a number and are added in the display order T_0, T_16, T_1,
        ' T_2, then T_3 to T_11. Several of them carry a PT_n setting in Tag.
        tvType.Nodes.Add("T_16", ResourceStrings.LoadString(21620), "EMPTY", "EMPTY")
        With tvType.Nodes.Add("T_1", ResourceStrings.LoadString(21252))
            .Tag = AppState.GetUserSetting("Calendar", "PT_1", "")
        End With
        With tvType.Nodes.Add("T_2", ResourceStrings.LoadString(21253))
            .Tag = AppState.GetUserSetting("Calendar", "PT_2", "")
        End With
        For Loop_Renamed = 3 To 11
            ' Custom types 3 to 11 use a stored NT_n name if one exists. Otherwise the default is
            ' a resource label plus n - 2, which is computed before the concatenation, so node T_3
            ' defaults to "... 1" and T_11 to "... 9".
            tvType.Nodes.Add("T_" & Loop_Renamed, AppState.GetUserSetting("Calendar", "NT_" & Loop_Renamed, ResourceStrings.LoadString(21254) & " " & Loop_Renamed - 2), "EMPTY", "EMPTY").Tag = AppState.GetUserSetting("Calendar", "PT_" & Loop_Renamed, "")
        Next Loop_Renamed
        ' Adds 13 empty entries in total: one before the loop and twelve inside it.
        cboStyle.Items.Add("")
        For Loop_Renamed = 1 To 12
            cboStyle.Items.Add("")
        Next Loop_Renamed
        txtStyle.Height = cboStyle.Height

        ' Each other user, excluding the entry equal to AppTitle, gets a "U_" keyed node whose Tag
        ' comes from the PU_ setting for that user.
        vUserList = AppState.GetUserList(True, False)
        For Loop_Renamed = 0 To UBound(vUserList)
            If vUserList(Loop_Renamed) <> AppState.AppTitle Then
                tvType.Nodes.Add("U_" & vUserList(Loop_Renamed), ResourceStrings.FormatString(21694, vUserList(Loop_Renamed), "", ""), "EMPTY", "EMPTY").Tag = AppState.GetSettString("Calendar", "PU_" & vUserList(Loop_Renamed), "")
            End If
        Next Loop_Renamed
        ' Styling runs only after every calendar node, including user nodes, exists. Selecting
        ' node 0 afterwards starts the tree on T_0.
        Call ApplyCalendarNodeStyles()
        tvType.SelectedNode = tvType.Nodes(0)
        ' When editing is not allowed, both frame captions get the resource 60020 text appended
        ' and the four calendar and task colour pickers are disabled.
        If _canEdit = False Then
            fraCalendar.Text = fraCalendar.Text & ResourceStrings.LoadString(60020)
            ' The task frame gets the same read-only suffix on its own caption.
            fraTask.Text = fraTask.Text & ResourceStrings.LoadString(60020)
            colorCalendarFore.Enabled = False
            colorCalendarBack.Enabled = False
            colorTaskFore.Enabled = False
            colorTaskBack.Enabled = False
        End If
        chkCalTips.CheckState = CShort(AppState.GetSettString("Calendar", "Tips", CStr(1)))

        With cboLunar
            .Items.Add(ResourceStrings.LoadString(21663))
            .Items.Add(ResourceStrings.LoadString(21664))
            .Items.Add(ResourceStrings.LoadString(21665))
            .SelectedIndex = AppState.giLunar
        End With
        ' WeekdayName uses 1-based days, while CheckWorkDay receives the zero-based position of
        ' the same day, so day 1 is checked against bit position 0.
        For Loop_Renamed = 1 To 7
            cboFirstDay.Items.Add(WeekdayName(Loop_Renamed))
            lvWeek.Items.Add(WeekdayName(Loop_Renamed))
            lvWeek.Items.Item(lvWeek.Items.Count - 1).Checked = AppState.CheckWorkDay(AppState.giWorkDay, Loop_Renamed - 1)
        Next
        lvWeek.Columns(0).Width = lvWeek.Width - 5
        ' giFirstDay is 1-based and the combo is zero-based, so giFirstDay = 2 selects index 1,
        ' the second weekday name.
        cboFirstDay.SelectedIndex = AppState.giFirstDay - 1
        ' Defaults are "9" and "17". The strings convert to Integer before FillHourCombo fills the
        ' combo and takes the value as its starting hour.
        intStart = AppState.GetSettString("Calendar", "StartHour", "9")
        Call FillHourCombo(cboStart, intStart)
        intEnd = AppState.GetSettString("Calendar", "EndHour", "17")
        Call FillHourCombo(cboEnd, intEnd)
        WorkTimeCheck.CheckState = AppState.GetSettString("Calendar", "ShowWorkTime", "0")
        cboScale.Items.Add("15")
        cboScale.Items.Add("30")
        cboScale.Items.Add("60")
        ' Setting Text rather than SelectedIndex lets a stored scale that is not 15, 30 or 60
        ' still be shown.
        cboScale.Text = AppState.GetSettString("Calendar", "TimeScale", CStr(30))
        With PreviewCombo
            .Items.Add(ResourceStrings.LoadString(21688))
            .Items.Add(ResourceStrings.LoadString(21689))
            .Items.Add(ResourceStrings.LoadString(22660))
            .Items.Add(ResourceStrings.LoadString(21690))
            .SelectedIndex = AppState.GetSettString("Memo", "Preview", CStr(2))
        End With

        ' The task tree repeats the calendar pattern with keys T_1, T_2 and T_3 to T_11 plus user
        ' nodes, but its nodes get no Tag and no image keys. The user list is read again for it.
        tvTask.Nodes.Add("T_" & CStr(1), ResourceStrings.LoadString(33020))
        tvTask.Nodes.Add("T_" & CStr(2), ResourceStrings.LoadString(33018))
        For Loop_Renamed = 3 To 11
            tvTask.Nodes.Add("T_" & Loop_Renamed, AppState.GetUserSetting("Task", "NT_" & Loop_Renamed, ResourceStrings.LoadString(21254) & " " & Loop_Renamed - 2))
        Next
        vUserList = AppState.GetUserList(True, False)
        For Loop_Renamed = 0 To UBound(vUserList)
            If vUserList(Loop_Renamed) <> AppState.AppTitle Then
                tvTask.Nodes.Add("U_" & vUserList(Loop_Renamed), ResourceStrings.FormatString(21694, vUserList(Loop_Renamed), "", ""))
            End If
        Next Loop_Renamed
        Call ApplyTaskNodeStyles()
        tvTask.SelectedNode = tvTask.Nodes.Item(0)
        chkWeenNumber.CheckState = CShort(AppState.GetSettString("Calendar", "ShowWeekNumbers", CStr(1)))
        chkEndTime.CheckState = CShort(AppState.GetSettString("Calendar", "ReminderEndTime", CStr(0)))
        chkTaskGrid.CheckState = CShort(AppState.GetSettString("Task", "GridLines", CStr(1)))
        chkTaskBack.CheckState = CShort(AppState.GetSettString("Task", "BackColor", CStr(1)))
        chkTaskTips.CheckState = CShort(AppState.GetSettString("Task", "ToolTips", CStr(1)))

        txtFontName(1).Text = AppState.GetSettString("Memo", "FontName", Me.Font.Name)
        txtFontSize(1).Text = AppState.GetSettString("Memo", "FontSize", CStr(10))
        ' Colours are stored as OLE colour integers and turned back into Color values through
        ' ColorTranslator.FromOle.
        colorNoteBack.SelectedColor = System.Drawing.ColorTranslator.FromOle(AppState.GetSettString("Memo", "BackColor", CStr(16777215)))
        colorNoteFore.SelectedColor = System.Drawing.ColorTranslator.FromOle(AppState.GetSettString("Memo", "ForeColor", CStr(-2147483640)))
        chkNoteTips.CheckState = CShort(AppState.GetSettString("Memo", "ToolTips", CStr(1)))
        chkNoteGrid.CheckState = CShort(AppState.GetSettString("Memo", "GridLines", CStr(0)))
        chkInfo.CheckState = CShort(AppState.GetSettString("Memo", "ShowInfo", CStr(0)))
        chkEditNote.CheckState = CShort(AppState.GetSettString("Memo", "CanEdit", CStr(1)))
        chkNoteAttach.CheckState = CShort(AppState.GetSettString("Memo", "SaveAttach", CStr(1)))
        chkHideDiary.CheckState = CShort(AppState.GetSettString("Memo", "HideDiary", CStr(0)))

        ' LoadAccounts runs before the mail settings below are read.
        Call LoadAccounts()
        txtFontName(3).Text = AppState.GetSettString("Mail", "FontName", Me.Font.Name)
        txtFontSize(3).Text = AppState.GetSettString("Mail", "FontSize", CStr(10))
        chkCheckStartup.CheckState = CShort(AppState.GetSettString("Mail", "CheckStartup", CStr(0)))
        chkRead.CheckState = CShort(AppState.GetSettString("Mail", "MarkRead", CStr(1)))
        txtRead.Text = AppState.GetSettString("Mail", "MarkReadTime", CStr(5))
        chkBlock.CheckState = CShort(AppState.GetSettString("Mail", "BlockImages", CStr(1)))
        chkCheckMail.CheckState = CShort(AppState.GetSettString("Mail", "CheckMail", CStr(0)))
        txtInternal.Text = AppState.GetSettString("Mail", "CheckMailInernal", CStr(30))
        With cboReceipt
            .Items.Add(ResourceStrings.LoadString(22633))
            .Items.Add(ResourceStrings.LoadString(22634))
            .Items.Add(ResourceStrings.LoadString(22635))
            .SelectedIndex = AppState.GetSettString("Mail", "MailReceipt", CStr(1))
        End With
        chkNotice.CheckState = IIf(AppState.GetSettString("Setting", "Notice", True), 1, 0)
        chkAppReminder.CheckState = CShort(AppState.GetSettString("Notice", "AppointmentReminder", CStr(1)))
        chkTaskReminder.CheckState = CShort(AppState.GetSettString("Notice", "TaskReminder", CStr(1)))
        txtAppLead.Text = AppState.GetSettString("Notice", "Appointment", "15")
        txtTaskLead.Text = AppState.GetSettString("Notice", "Task", "1")
        txtBirLead.Text = AppState.GetSettString("Notice", "Birthday", "3")
        ' NoticeMode is used directly as an index into the optRun option-button array, with a
        ' default of 1.
        optRun(AppState.GetSettString("Notice", "NoticeMode", CStr(1))).Checked = True

        If AppState.gsLanguage = "chs" Or AppState.gsLanguage = "cht" Then
            SendMsgLink.Visible = True
        End If

        ' The modem list and call options are filled only when a device or calling is available.
        ' The combo selects the entry equal to the stored CallDevice registry value, and no entry
        ' is selected if none matches.
        If AppState.bDevice Or AppState.bCanCall Then
            vModemList = AppState.objDevice.GetModemList()
            For Loop_Renamed = 0 To UBound(vModemList)
                FolderCombo.Items.Add(vModemList(Loop_Renamed))

                If vModemList(Loop_Renamed) = AppState.GetRegValue("WinPIM", "Program", "CallDevice", "") Then
                    FolderCombo.SelectedIndex = FolderCombo.Items.Count - 1
                End If
            Next
            ProgramCheck.Checked = AppState.GetSettString("Program", "SaveCall", CStr(1))
            txtOutLine.Text = AppState.GetSettString("Program", "DialerOutLine", "")
        Else
            lblModem.Visible = False
            FolderCombo.Visible = False
            ProgramCheck.Visible = False
            lblOutLine.Visible = False
            txtOutLine.Visible = False

            ' Moving the panel up to where the hidden combo was closes the gap left by the hidden
            ' controls.
            ProgramPanel.Top = FolderCombo.Top
        End If

        cboFile(2).Items.Add(ResourceStrings.LoadString(21656))
        ' The e-mail combo's text is set before its two items are added. The browser combo gets
        ' one fixed item and then its stored text.
        cboFile(1).Text = AppState.GetSettString("Program", "EMail", ResourceStrings.LoadString(2000))
        cboFile(1).Items.Add(ResourceStrings.LoadString(2000))
        cboFile(1).Items.Add(ResourceStrings.LoadString(21656))
        cboFile(2).Text = AppState.GetSettString("Program", "Browser", ResourceStrings.LoadString(21656))
        If AppState.bFax Or AppState.bCanCall Then
            ' A fax entry is listed only when the named COM object can be created. The stored
            ' FaxProgram name is then matched against the list.
            If AppState.IsObjectCreated("FaxComEx.FaxDocument") Then
                cboFax.Items.Add(ResourceStrings.LoadString(22614))
            End If
            If AppState.IsObjectCreated("WinFax.SDKSend") Then
                cboFax.Items.Add("Symantec WinFax")
            End If
            For Loop_Renamed = 0 To cboFax.Items.Count - 1
                If cboFax.Items.Item(Loop_Renamed) = AppState.GetSettString("Program", "FaxProgram", "") Then
                    cboFax.SelectedIndex = Loop_Renamed
                End If
            Next
            ' With exactly one fax option, that option is selected even if no stored name matched.
            If cboFax.Items.Count = 1 Then
                cboFax.SelectedIndex = 0
            End If
        Else
            cboFax.Visible = False
            lblFax.Visible = False
            cmdFax.Visible = False

            ' Without fax support, the panel is shortened to end 5 pixels below the second file
            ' combo.
            ProgramPanel.Height = _cboFile_2.Top + _cboFile_2.Height + 5
        End If

        ' The frame height follows the panel, so it must be set after both the position and height
        ' changes above.
        FrameProgram.Height = ProgramPanel.Top + ProgramPanel.Height + 5

        Dim bdefaultMail As Boolean
        Dim sCurrProgID As String
        '---Receive for Mail program default setting---'
        bdefaultMail = True

        ' The UserChoice ProgId is compared case-insensitively. InStr returns the match position,
        ' and any non-zero position converts to True.
        If AppState.RegGetValue(&H80000001, "Software\Microsoft\Windows\Shell\Associations\UrlAssociations\mailto\UserChoice", "Progid", sCurrProgID) Then
            bdefaultMail = InStr(LCase(sCurrProgID), "winpim")
        End If
        ' Once the first check passes, the default value under SOFTWARE\Clients\Mail must also
        ' contain "winpim".
        If bdefaultMail And AppState.RegGetValue(&H80000002, "SOFTWARE\Clients\Mail", "", sCurrProgID) Then
            bdefaultMail = InStr(LCase(sCurrProgID), "winpim")
        End If
        With AccountList
            .Columns(0).AutoResize(System.Windows.Forms.ColumnHeaderAutoResizeStyle.HeaderSize)
            ' Rows are added in the order .VCF, .ICS, .EML, because each one is then checked by
            ' position 0, 1 or 2 when its extension's registry default equals the matching WinPIM
            ' ProgID.
            .Items.Add(".VCF (" & ResourceStrings.LoadString(30110) & ")")

            If AppState.RegGetValue(&H80000000, ".VCF", "", strName) Then
                If strName = "WinPIM.File.vcf" Then .Items(0).Checked = True
            End If
            .Items.Add(".ICS (" & ResourceStrings.LoadString(30111) & ")")

            If AppState.RegGetValue(&H80000000, ".ICS", "", strName) Then
                If strName = "WinPIM.File.ics" Then .Items(1).Checked = True
            End If
            .Items.Add(".EML (" & ResourceStrings.LoadString(10414) & ")")

            If AppState.RegGetValue(&H80000000, ".EML", "", strName) Then
                If strName = "WinPIM.File.eml" Then .Items(2).Checked = True
            End If
        End With
        chkDefaultMail.CheckState = IIf(bdefaultMail, 1, 0)
        chkDefaultUser.Text = ResourceStrings.FormatString(22639, AppState.AppTitle, "", "")
        '----Receive for User default setting checked
        If chkDefaultMail.CheckState Then
            If LCase(AppState.GetRegValue("WinPIM", "Setting", "MailFolder", "")) = LCase(AppState.gsAppPath) Then
                If LCase(AppState.GetRegValue("WinPIM", "Setting", "MailUser", "")) = LCase(AppState.AppTitle) Then
                    chkDefaultUser.CheckState = System.Windows.Forms.CheckState.Checked
                End If
            End If
        End If

        ' Without administrator rights, the association list and the default-mail box are locked,
        ' and the files frame caption gets resource 22658 appended in parentheses.
        If IsRunningAsAdmin() Then
            picUAC.Visible = False
        Else
            AccountList.Enabled = False
            chkDefaultMail.Enabled = False
            FraFiles.Text = FraFiles.Text & " (" & ResourceStrings.LoadString(22658) & ")"
        End If

        'Locale
        AppState.IniInfos.LoadInfo(AppState.IniInfos.GetInfo("WinPIMInfo", "Code", ""), cboCountry)
        ' LoadInfo fills the country list first, then one extra resource item is appended. The
        ' stored country, or a default derived from the system country code, is set as text.
        cboCountry.Items.Add(ResourceStrings.LoadString(21693))
        cboCountry.Text = AppState.GetSettString("Setting", "Country", AppState.DefaultCountry(AppState.SysInfo.CountryCode))
        Sound_Check.CheckState = IIf(AppState.GetSettString("Setting", "Sound", True), 1, 0)
        chkBackUp.CheckState = IIf(AppState.GetSettString("Setting", "BackUp", True), 1, 0)
        chkBackupMail.CheckState = IIf(AppState.GetSettString("Setting", "BackUpNoMail", 0), 1, 0)
        Call LoadBackupFolder()
        chkTray.CheckState = CShort(AppState.GetSettString("Setting", "ToTray", CStr(0)))
        chkPrivate.CheckState = CShort(AppState.GetSettString("Setting", "Private", CStr(0)))
        txtFontName(2).Text = AppState.GetSettString("Setting", "FontName", Me.Font.Name)
        txtFontSize(2).Text = AppState.GetSettString("Setting", "FontSize", ResourceStrings.LoadString(1001))
        With cboViewMode
            .Items.Add(ResourceStrings.LoadString(30110))
            .Items.Add(ResourceStrings.LoadString(30229))
            .Items.Add(ResourceStrings.LoadString(30111))
            .Items.Add(ResourceStrings.LoadString(30113))
            .Items.Add(ResourceStrings.LoadString(30117))
            .Items.Add(ResourceStrings.LoadString(10414))
            .SelectedIndex = AppState.giViewMode
        End With
        With QuotaCombo
            .Items.Add(ResourceStrings.LoadString(50043))
            .Items.Add(ResourceStrings.LoadString(50044))
            .Items.Add(ResourceStrings.LoadString(50045))
            .SelectedIndex = CShort(AppState.GetSettString("Setting", "Documents", CStr(0)))
        End With
        txtTips.Text = AppState.GetSettString("Setting", "TipsTime", CStr(10))
        chkProtect.CheckState = CShort(AppState.GetSettString("Setting", "Protect", CStr(False)))
        ' This option is read through GetRegValue from the "WinPIM" registry area, not through
        ' GetSettString like its neighbours.
        chkInstance.CheckState = CShort(AppState.GetRegValue("WinPIM", "Setting", "MultiIntances", CStr(1)))
        chkClose.CheckState = CShort(AppState.GetSettString("Setting", "Close2Min", CStr(0)))
        chkZodiac.CheckState = CShort(AppState.GetSettString("Setting", "Zodiac", CStr(0)))
        With ProgramCombo
            .Items.Add(ResourceStrings.LoadString(22648))
            .Items.Add(ResourceStrings.LoadString(22646))
            .Items.Add(ResourceStrings.LoadString(22647))
            .SelectedIndex = CShort(AppState.GetSettString("Setting", "AutoScale", CStr(2)))
        End With

        ' The six colour pickers are given the same height as a standard combo so the rows line
        ' up.
        colorNoteBack.Height = ProgramCombo.Height
        colorNoteFore.Height = ProgramCombo.Height
        colorTaskBack.Height = ProgramCombo.Height
        colorTaskFore.Height = ProgramCombo.Height
        colorCalendarBack.Height = ProgramCombo.Height
        colorCalendarFore.Height = ProgramCombo.Height

        ' Only the stored values 7, 9, 11 and 13 switch the tab strip, to tabs 1 to 4. Any other
        ' value leaves the tab strip on its current tab.
        Select Case AppState.SelectTab
            Case 7
                tsTabStrip.SelectedIndex = 1
            Case 9
                tsTabStrip.SelectedIndex = 2
            Case 11
                tsTabStrip.SelectedIndex = 3
            Case 13
                tsTabStrip.SelectedIndex = 4
        End Select
    End Sub

#End Region

End Class
End Namespace
