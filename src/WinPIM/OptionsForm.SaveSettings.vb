' Loads and saves the options dialog's settings through profile helpers and the registry.
' FillHourCombo, LoadBackupFolder and the two Apply…NodeStyles routines read stored values into
' the controls. SaveSettingsClick writes everything back when OK is clicked, then closes the form.
' Calendar and task nodes share one key scheme: the node Name is the key, "F"+Name holds the fore
' colour, and for "T_n" nodes extra "I", "P" and "N" keys hold the icon, tag and caption. The
' loader and saver must keep these prefixes and number ranges in step.
Imports Microsoft.Win32

Namespace WinPIM
Partial Friend Class OptionsForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the combo with the 24 hours of one day as short time strings and selects the entry
    ''' whose hour equals Hr. If Hr is outside 0–23, no item gets selected here.
    ''' </summary>
    Private Sub FillHourCombo(ByVal Cbo As ComboBox, ByVal Hr As Integer)
        Dim NowDate As Date
        Dim Timer As Integer
        ' CDate(Nothing) yields the default Date, which is midnight, so the first entry is hour 0.
        ' With Hr = 9, the tenth entry is added when Hour(NowDate) = 9 and becomes SelectedIndex
        ' 9.
        NowDate = CDate(Nothing)
        With Cbo
            For Timer = 0 To 23
                .Items.Add(NowDate.ToShortTimeString)
                If Hour(NowDate) = Hr Then
                    .SelectedIndex = Cbo.Items.Count - 1
                End If

                NowDate = DateAdd(DateInterval.Hour, 1, NowDate)
            Next Timer
        End With
    End Sub
	
    Private Sub LoadBackupFolder()
        ' The default is the profile folder plus "backup". Comparing against that same string
        ' tells whether the user ever changed it.
        Dim UsrPath As String = GetProfile("Setting", "BackupFolder", General_Renamed & "backup")
        ' An unchanged default is shown in short form with no tooltip. A custom path is shown in
        ' full and also set as the tooltip.
        If UsrPath = General_Renamed & "backup" Then
            txtBackup.Text = "\backup"
        Else
            txtBackup.Text = UsrPath
            toolTip.SetToolTip(Me.txtBackup, UsrPath)
        End If
    End Sub
	
    ''' <summary>
    ''' Colours and icons the calendar type tree from stored values. "T_n" nodes fall back to the
    ''' appointment menu colour for n, while other nodes fall back to the fixed grey &amp;HDDDDDD.
    ''' </summary>
    Private Sub ApplyCalendarNodeStyles()
        Dim ItemKey As String
        Dim T As Integer
        Dim M As System.Int16
        Dim NodeItem As TreeNode
	
        For Each NodeItem In Me.tvType.Nodes
            ItemKey = NodeItem.Name
            If ItemKey Like "T_*" Then 'Type
                ' Mid from position 3 drops the "T_" prefix, so "T_5" gives 5. A non-numeric
                ' suffix makes Val return 0.
                T = CInt(Val(Mid(ItemKey, 3)))
                NodeItem.BackColor = ColorTranslator.FromOle(CInt(ReadProfile("Calendar", ItemKey, CStr(ColorTranslator.ToOle(AppointmentIndex.GetMenuColor(T, False))))))
                NodeItem.ForeColor = ColorTranslator.FromOle(CInt(ReadProfile("Calendar", "F" & NodeItem.Name, CStr(&H80000012))))
                ' Only types 1 and 2 default to an icon of their own number. Every other type
                ' defaults to 0, which means no icon unless one was saved.
                If T > 0 And T < 3 Then
                    M = CShort(T)
                Else
                    M = 0
                End If
                ' The stored "I" value picks the icon. For example, "T_2" with nothing stored
                ' gives 2 and so "Style2", while "T_7" with nothing stored gives 0 and so "EMPTY".
                T = CInt(Val(ReadProfile("Calendar", "I" & ItemKey, CStr(M))))
                If T = 0 Then
                    NodeItem.ImageKey = "EMPTY"
                    NodeItem.SelectedImageKey = "EMPTY"
                Else
                    NodeItem.ImageKey = "Style" & T
                    NodeItem.SelectedImageKey = "Style" & T
                End If
            Else
                NodeItem.BackColor = ColorTranslator.FromOle(CInt(GetProfile("Calendar", ItemKey, CStr(&HDDDDDD))))
                NodeItem.ForeColor = ColorTranslator.FromOle(CInt(GetProfile("Calendar", "F" & NodeItem.Name, CStr(&H80000012))))
                NodeItem.ImageKey = "EMPTY"
                NodeItem.SelectedImageKey = "EMPTY"
            End If
        Next NodeItem
    End Sub

    ''' <summary>
    ''' Non-"T_" task nodes read their colours from the Task section. "T_n" nodes take colours
    ''' computed by TaskColorClass for type n instead of stored values.
    ''' </summary>
    Private Sub ApplyTaskNodeStyles()
        Dim ItemKey As String
        Dim T As Integer
        For Each NodeItem As TreeNode In Me.tvTask.Nodes
            ItemKey = NodeItem.Name
            If Not (ItemKey Like "T_*") Then
                NodeItem.BackColor = ColorTranslator.FromOle(CInt(GetProfile("Task", ItemKey, CStr(&HDDDDDD))))
                NodeItem.ForeColor = ColorTranslator.FromOle(CInt(GetProfile("Task", "F" & NodeItem.Name, CStr(&H80000012))))
            Else
                T = CInt(Val(Mid(ItemKey, 3)))
                NodeItem.BackColor = TaskColorClass.BackColor(CShort(T), 0, 1, AppTitle)
                NodeItem.ForeColor = TaskColorClass.ForeColor(CShort(T), 0, 1, AppTitle)
            End If
        Next NodeItem
    End Sub
	
    ''' <summary>
    ''' Removes every square bracket, so "[Home]" becomes "Home".
    ''' </summary>
    Private Function StripBrackets(ByVal UsrName As String) As String
        UsrName = Replace(UsrName, "[", "")
        UsrName = Replace(UsrName, "]", "")
        StripBrackets = UsrName
    End Function
	
    ''' <summary>
    ''' Double-clicking an account runs the same handler as the edit button, passing cmdOpen as the
    ''' sender.
    ''' </summary>
    Private Sub OpenButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvAccount.DoubleClick
        OnEditAccountClick(cmdOpen, New System.EventArgs())
    End Sub
		
    ''' <summary>
    ''' Double-clicking a field row runs the edit-field handler, passing cmdChange as the sender.
    ''' </summary>
    Private Sub ChangeButtonClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lvField.DoubleClick
        OnEditFieldClick(cmdChange, New System.EventArgs())
    End Sub
	
    Private Sub SaveSettingsClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OK.Click
        ' CBool of a CheckState is True for both Checked and Indeterminate.
        Call SaveProfile("ListView", "GridLines", CBool(chkGridLines.CheckState))

        Call SaveProfile("ListView", "ToolTips", CBool(chkTips.CheckState))
        Dim A As Short
        For A = 0 To lvField.Items.Count - 1
            ' Each field row's caption is stored under the row's Name.
            Call WriteProfile("Fields", lvField.Items.Item(A).Name, lvField.Items.Item(A).SubItems.Item(1).Text)
        Next A
        ' Types are stored as Type_1..Type_20 from rows 0..19, so lvField must hold at least 20
        ' rows.
        For A = 1 To 20
            Call WriteProfile("Fields", "Type_" & A, CStr(lvField.Items(A - 1).SubItems(2).Tag))
        Next A
        ' Called only after both loops have written the Fields section.
        FieldCaptions.GetFieldCaption()
    	
        'Calendar Setting
        lunarSetting = CShort(cboLunar.SelectedIndex)
        Call SaveProfile("Calendar", "Lunar", lunarSetting)
        Call SaveProfile("Calendar", "Tips", chkCalTips.CheckState)
        ' The stored first day is one-based: SelectedIndex 0 is saved as 1.
        FirstDaySetting = CShort(cboFirstDay.SelectedIndex + 1)
        Call SaveProfile("Calendar", "FirstDay", FirstDaySetting)
        ' Bit A of WorkDayTem mirrors whether week row A is checked, so lvWeek needs seven rows.
        For A = 0 To 6
            If lvWeek.Items(A).Checked Then
                SetFlag(WorkDayTem, A)
            Else
                ClearFlag(WorkDayTem, A)
            End If
        Next
        Call SaveProfile("Calendar", "WorkDay", WorkDayTem)
        ' Start and end are swapped on save when the end is not later. For example, start 17:00
        ' and end 09:00 store StartHour as the 09:00 index and EndHour as the 17:00 index.
        If WorkStartTime(cboEnd.Text) > WorkStartTime(cboStart.Text) Then
            Call SaveProfile("Calendar", "StartHour", cboStart.SelectedIndex)
            Call SaveProfile("Calendar", "EndHour", cboEnd.SelectedIndex)
        Else
            Call SaveProfile("Calendar", "StartHour", cboEnd.SelectedIndex)
            Call SaveProfile("Calendar", "EndHour", cboStart.SelectedIndex)
        End If
        Call SaveProfile("Calendar", "ShowWorkTime", WorkTimeCheck.CheckState)
        Call SaveProfile("Calendar", "TimeScale", cboScale.Text)

        Dim hh As Integer
        Dim NodeItem As TreeNode
        For Each NodeItem In tvType.Nodes
            ' Non-type nodes keep their back colour, fore colour and tag under the Name, "F" and
            ' "P" keys. ApplyCalendarNodeStyles reads these back.
            If Not (NodeItem.Name Like "T_*") Then
                Call SaveProfile("Calendar", NodeItem.Name, ColorTranslator.ToOle(NodeItem.BackColor))
                Call SaveProfile("Calendar", "F" & NodeItem.Name, ColorTranslator.ToOle(NodeItem.ForeColor))
                Call SaveProfile("Calendar", "P" & NodeItem.Name, NodeItem.Tag)
            Else
                Call WriteProfile("Calendar", NodeItem.Name, ColorTranslator.ToOle(NodeItem.BackColor).ToString())
                Call WriteProfile("Calendar", "F" & NodeItem.Name, ColorTranslator.ToOle(NodeItem.ForeColor).ToString())
                ' "T_12" gives hh = 12.
                hh = CInt(Val(Mid(NodeItem.Name, 3)))
                ' The icon and tag are saved only for types 1–15. Mid from 6 strips "Style", so
                ' "Style3" saves 3 and "EMPTY" saves 0, which the loader maps back to "EMPTY".
                If hh > 0 And hh < 16 Then
                    Call WriteProfile("Calendar", "I" & NodeItem.Name, CStr(Val(Mid(NodeItem.ImageKey, 6))))
                    Call WriteProfile("Calendar", "P" & NodeItem.Name, CStr(NodeItem.Tag))
                End If
                ' Captions are saved only for types 3–15, so types 1 and 2 never get an "N" entry.
                If hh > 2 And hh < 16 Then
                    Call WriteProfile("Calendar", "N" & NodeItem.Name, NodeItem.Text)
                End If
            End If
        Next

        Call SaveProfile("Memo", "Preview", PreviewCombo.SelectedIndex)
        Call SaveProfile("Calendar", "ShowWeekNumbers", chkWeenNumber.CheckState)
        Call SaveProfile("Calendar", "ReminderEndTime", chkEndTime.CheckState)
        Call SaveProfile("Task", "GridLines", chkTaskGrid.CheckState)
        Call SaveProfile("Task", "BackColor", chkTaskBack.CheckState)
        Call SaveProfile("Task", "ToolTips", chkTaskTips.CheckState)
        For Each NodeItem In tvTask.Nodes
            If Not (NodeItem.Name Like "T_*") Then
                Call SaveProfile("Task", NodeItem.Name, ColorTranslator.ToOle(NodeItem.BackColor))
                Call SaveProfile("Task", "F" & NodeItem.Name, ColorTranslator.ToOle(NodeItem.ForeColor))
            Else
                Call WriteProfile("Task", NodeItem.Name, ColorTranslator.ToOle(NodeItem.BackColor).ToString())
                Call WriteProfile("Task", "F" & NodeItem.Name, ColorTranslator.ToOle(NodeItem.ForeColor).ToString())
                ' Every "T_" task node stores its caption, with no range limit.
                Call WriteProfile("Task", "N" & NodeItem.Name, NodeItem.Text)
            End If
        Next
        'Notes
        Call SaveProfile("Memo", "BackColor", ColorTranslator.ToOle(colorNoteBack.SelectedColor))
        Call SaveProfile("Memo", "FontName", txtFontName(1).Text)
        Call SaveProfile("Memo", "FontSize", txtFontSize(1).Text)
        Call SaveProfile("Memo", "ForeColor", ColorTranslator.ToOle(colorNoteFore.SelectedColor))
        Call SaveProfile("Memo", "ToolTips", chkNoteTips.CheckState)
        Call SaveProfile("Memo", "GridLines", chkNoteGrid.CheckState)
        Call SaveProfile("Memo", "ShowInfo", chkInfo.CheckState)
        Call SaveProfile("Memo", "CanEdit", chkEditNote.CheckState)
        Call SaveProfile("Memo", "SaveAttach", chkNoteAttach.CheckState)
        Call SaveProfile("Memo", "HideDiary", chkHideDiary.CheckState)
        'Mail
        Call SaveProfile("Mail", "FontName", txtFontName(3).Text)
        Call SaveProfile("Mail", "FontSize", txtFontSize(3).Text)
        Call SaveProfile("Mail", "MailReceipt", cboReceipt.SelectedIndex)
        Call SaveProfile("Mail", "CheckStartup", chkCheckStartup.CheckState)
        Call SaveProfile("Mail", "MarkRead", chkRead.CheckState)
        Call SaveProfile("Mail", "MarkReadTime", txtRead.Text)
        Call SaveProfile("Mail", "BlockImages", chkBlock.CheckState)
        Call SaveProfile("Mail", "CheckMail", chkCheckMail.CheckState)
        Call SaveProfile("Mail", "CheckMailInernal", txtInternal.Text)
        Call SaveProfile("Notice", "Appointment", txtAppLead.Text)
        Call SaveProfile("Notice", "Task", txtTaskLead.Text)
        Call SaveProfile("Notice", "Birthday", txtBirLead.Text)
        ' Switch returns the value paired with the first checked option button.
        Call SaveProfile("Notice", "NoticeMode", Switch(optRun(0).Checked, 0, optRun(1).Checked, 1, optRun(2).Checked, 2))
        Call SaveProfile("Notice", "AppointmentReminder", chkAppReminder.CheckState)
        Call SaveProfile("Notice", "TaskReminder", chkTaskReminder.CheckState)
        ' The call device goes through SaveSettingValue under "WinPIM" rather than through
        ' SaveProfile.
        Call SaveSettingValue("WinPIM", "Program", "CallDevice", FolderCombo.Text)
        Call SaveProfile("Program", "SaveCall", IIf(ProgramCheck.Checked, 1, 0))
        Call SaveProfile("Program", "DialerOutLine", txtOutLine.Text)
        Call SaveProfile("Program", "EMail", cboFile(1).Text)
        ' The "(none)" choice is stored as an empty string.
        Call SaveProfile("Program", "Browser", IIf(cboFile(2).Text = "(none)", "", cboFile(2).Text))
        Call SaveProfile("Program", "FaxProgram", cboFax.Text)

        ' The file associations and the mail-client registry entries are written only while
        ' AccountList is enabled.
        If AccountList.Enabled = True Then
            Call WriteFileAssociation(".wpx", "WinPIM", "Import and export", "datafile.ico")
            Call WriteFileAssociation(".WP7", "WinPIM2", "WinPIM License", "licence.ico")
            Dim Mail7_Key As RegistryKey = Registry.LocalMachine
            ' The key is opened for writing. When OpenSubKey returns Nothing, the registration is
            ' skipped.
            Dim Mail8_Key As RegistryKey = Mail7_Key.OpenSubKey("SOFTWARE\RegisteredApplications", True)
            If Not Mail8_Key Is Nothing Then
                Call RegEditWrite(Mail8_Key, "WinPIM", "Software\Clients\Mail\WinPIM\Capabilities")
                Mail8_Key.Close()
            End If
            RegisterMailClient("Calendar", False)
            RegisterMailClient("Contacts", False)
            RegisterMailClient("Mail", True)
            ' The mailto handler and the default-mail keys under HKLM, HKCR and HKCU are written
            ' only when default mail is checked.
            If chkDefaultMail.CheckState Then
                RegisterMailtoHandler()
                Call RegEditPro(HKEY_LOCAL_MACHINE, "SOFTWARE\Clients\Mail", "", "WinPIM")
                Call RegEditPro(HKEY_CLASSES_ROOT, "mailto\DefaultIcon", "", AppPath & "WinPIM.exe")
                Call RegEditPro(HKEY_CLASSES_ROOT, "mailto\shell\open\command", "", """" & AppPath & "WinPIM.exe"" %1")
                Call RegEditPro(HKEY_CURRENT_USER, "Software\Microsoft\Windows\Shell\Associations\UrlAssociations\mailto\UserChoice", "Progid", "WinPIM.Url.Mailto")
                Call RegEditPro(HKEY_CURRENT_USER, "Software\Clients\Mail", "", "WinPIM")
            End If
            ' AccountList rows 0, 1 and 2 map to .VCF, .ICS and .EML in that order.
            If AccountList.Items(0).Checked Then WriteFileAssociation(".VCF", "WinPIM.File.vcf", "vCard File", "contact.ICO")
            If AccountList.Items(1).Checked Then WriteFileAssociation(".ICS", "WinPIM.File.ics", "iCalendar File", "calendar.ICO")
            If AccountList.Items(2).Checked Then WriteFileAssociation(".EML", "WinPIM.File.eml", "Internet E-Mail Message", "mail.ICO")
        End If
		
        ' When both boxes are checked, this profile's folder and title become the shared
        ' MailFolder and MailUser values.
        If chkDefaultUser.CheckState And chkDefaultMail.CheckState Then
            Call SaveSettingValue("WinPIM", "Setting", "MailFolder", General_Renamed)
            Call SaveSettingValue("WinPIM", "Setting", "MailUser", AppTitle)
        Else
            ' Otherwise the shared values are cleared only if they currently name this profile,
            ' compared case-insensitively. Another profile's registration is left untouched.
            If LCase(GetSettingValue("WinPIM", "Setting", "MailFolder", "")) = LCase(General_Renamed) AndAlso _
                LCase(GetSettingValue("WinPIM", "Setting", "MailUser", "")) = LCase(AppTitle) Then
                Call SaveSettingValue("WinPIM", "Setting", "MailFolder", "")
                Call SaveSettingValue("WinPIM", "Setting", "MailUser", "")
            End If
        End If
		
        FullView_Renamed = CShort(cboViewMode.SelectedIndex)
        ' The tip time is capped at 32 in the text box itself before saving. Non-numeric text
        ' gives Val 0 and passes through unchanged.
        If Val(txtTips.Text) > 32 Then txtTips.Text = CStr(32)
        Call SaveProfile("Setting", "TipsTime", txtTips.Text)
        Call SaveProfile("Setting", "Sound", Sound_Check.CheckState)
        Call SaveProfile("Setting", "BackUp", chkBackUp.CheckState)
        Call SaveProfile("Setting", "BackUpNoMail", chkBackupMail.CheckState)
        Call SaveProfile("Setting", "DefaultView", FullView_Renamed)
        Call SaveProfile("Setting", "Notice", chkNotice.CheckState)
        Call SaveProfile("Setting", "Protect", chkProtect.CheckState)
        Call SaveProfile("Setting", "Country", cboCountry.Text)
        Call SaveProfile("Setting", "NameAs", cboName.SelectedIndex)
        Call SaveProfile("Setting", "ToTray", chkTray.CheckState)
        Call SaveProfile("Setting", "Private", chkPrivate.CheckState)
        Call SaveProfile("Setting", "FontName", txtFontName(2).Text)
        Call SaveProfile("Setting", "FontSize", txtFontSize(2).Text)
        Call SaveProfile("Setting", "Close2Min", chkClose.CheckState)
        Call SaveProfile("Setting", "Zodiac", chkZodiac.CheckState)
        Call SaveSettingValue("WinPIM", "Setting", "MultiIntances", CStr(chkInstance.CheckState))

        Call SaveProfile("Setting", "Documents", QuotaCombo.SelectedIndex)
        Call SaveProfile("Setting", "AutoScale", ProgramCombo.SelectedIndex)
        ' Runs after all values above have been written.
        MhtBuilder.UpdateSettings()
        ' ExitStatus is set before Close, so it is already True when the form's closing code runs.
        ExitStatus = True
        Me.Close()
    End Sub
End Class
End Namespace
