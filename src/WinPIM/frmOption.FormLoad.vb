' Fills the options dialog from the stored settings when it loads. It localizes the captions
' first, then builds the contact field list from three parallel arrays (caption, key, field
' number), fills the calendar and task colour trees with type nodes and one node for each other
' user, and reads the calendar, note, mail, reminder, program and locale settings into their
' controls. It also shows the file associations and default mail client from the registry, and it
' hides or disables parts that the current languages, flags or rights rule out. Last, it opens the
' tab that belongs to the module being viewed.
Option Strict Off
Option Explicit On

Namespace WinPIM
Partial Friend Class frmOption
    Inherits System.Windows.Forms.Form

    ' Set by OK once every page is saved; the caller then applies the new settings.
    Public bool_0 As Boolean

    ''' <summary>
    ''' Order matters: the captions are localized first, so later steps that append a suffix to a
    ''' frame's Text (Frame3, Frame6, FraFiles) add it to the translated caption. If the order were
    ''' reversed, the localization would overwrite the suffix.
    ''' </summary>
    Private Sub frmOption_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' this procedure is involked when the form is initialized
        ' all preparations are done here
        ' Variable members
        Dim Loop_Renamed As Short
        Dim intStart As Integer
        Dim intEnd As Integer
        Dim strName As String
        ' Both lists are Object so the arrays returned by GetUserList and GetModemList can be
        ' indexed and bounded late-bound under Option Strict Off.
        Dim vUserList As Object
        Dim vModemList As Object

        ' Localize this form.
        Call Class5.common_0.ResourceLoadFormStrings(Me)

        ' Alignment with textbox
        For Loop_Renamed = 1 To 3
            ' The control arrays start at index 1. Each browse button is made as tall as the box
            ' beside it.
            cmdFont(Loop_Renamed).Height = txtFontSize(Loop_Renamed).Height
        Next
        For Loop_Renamed = 1 To 2
            cmdFile(Loop_Renamed).Height = cboFile(Loop_Renamed).Height
        Next
        cmdFax.Height = cboFax.Height
        cmdFolder.Height = txtBackup.Height
        ' The lunar calendar frame stays visible only under the Chinese language folders, chs and
        ' cht.
        If (Class5.LanguageCode <> "chs") And (Class5.LanguageCode <> "cht") Then
            fraLunar.Visible = False
        End If
        ' From here on, a statement that raises an error is skipped and loading goes on with the
        ' next one, so one bad stored value does not stop the rest of the form from filling.
        On Error Resume Next
        ' Slots 0 to 19 are the twenty custom fields. For example, Loop_Renamed 1 fills slot 0
        ' with the caption of string 30070 formatted with "1" and the key "CUSTOMFIELD_1".
        For Loop_Renamed = 1 To 20
            Array_Name_Menu(Loop_Renamed - 1) = ResourceStrings.FormatString(30070, CStr(Loop_Renamed), "", "")
            Array_Name_Panel(Loop_Renamed - 1) = "CUSTOMFIELD_" & CStr(Loop_Renamed)
        Next
        ' Array_Level holds the contact field number of each slot. It is passed to FieldDefineName
        ' and kept as the row's Tag. Slots 0 to 6 are set one by one.
        Array_Level(0) = 46
        Array_Level(1) = 33
        Array_Level(2) = 9
        Array_Level(3) = 20
        Array_Level(4) = 47
        Array_Level(5) = 48
        Array_Level(6) = 49
        ' Slots 7 to 19 get consecutive numbers: Loop_Renamed 8 gives slot 7 = 60 + 8 - 8 = 60,
        ' and Loop_Renamed 20 gives slot 19 = 72.
        For Loop_Renamed = 8 To 20
            Array_Level(Loop_Renamed - 1) = 60 + Loop_Renamed - 8
        Next Loop_Renamed
        ' Slots 20 to 27 are built-in contact fields, each with its own caption string, key and
        ' field number. This makes 28 rows, which the 0 to 27 loop below relies on.
        Array_Name_Menu(20) = ResourceStrings.GetString(30004)
        Array_Name_Panel(20) = "PAGER"
        Array_Level(20) = 4
        Array_Name_Menu(21) = ResourceStrings.GetString(30001)
        Array_Name_Panel(21) = "HOBBY"
        Array_Level(21) = 1
        Array_Name_Menu(22) = ResourceStrings.GetString(30002)
        Array_Name_Panel(22) = "GOODAT"
        Array_Level(22) = 2
        Array_Name_Menu(23) = ResourceStrings.GetString(30003)
        Array_Name_Panel(23) = "NICKNAME"
        Array_Level(23) = 3
        Array_Name_Menu(24) = ResourceStrings.GetString(30027)
        Array_Name_Panel(24) = "DEPARTMENT"
        Array_Level(24) = 31
        Array_Name_Menu(25) = ResourceStrings.GetString(30028)
        Array_Name_Panel(25) = "OFFICE"
        Array_Level(25) = 32
        Array_Name_Menu(26) = ResourceStrings.GetString(30030)
        Array_Name_Panel(26) = "JOB"
        Array_Level(26) = 34
        Array_Name_Menu(27) = ResourceStrings.GetString(30094)
        Array_Name_Panel(27) = "ICQ"
        Array_Level(27) = 6

        Dim oField As ListViewItem
        'creates a bitmap with height equals to one row height of the listview
        'Add the bitmap as the item image to force lvField increase row high
        Dim Imagebitmap1 As New Bitmap(1, cboSelection.PreferredHeight - 1)
        ImageList3.Images.Add((Imagebitmap1))
        ImageList3.ImageSize = New System.Drawing.Size(1, (cboSelection.PreferredHeight) - 1)
        ' Each row keeps the caption as text, the key as Name, the field's defined name as the
        ' first subitem and the field number as a string in Tag. ImageIndex 0 points at the
        ' one-pixel bitmap that sets the row height.
        For Loop_Renamed = 0 To 27
            oField = lvField.Items.Add(Array_Name_Menu(Loop_Renamed))
            With oField
                .Name = Array_Name_Panel(Loop_Renamed)
                .SubItems.Add(Class5.dbcontact_0.FieldDefineName(Array_Level(Loop_Renamed)))
                .Tag = CStr(Array_Level(Loop_Renamed))
                .ImageIndex = 0
            End With
        Next
        ' Only the first twenty rows, the custom fields, get a type column. Fields\Type_n chooses
        ' the caption: 0 gives 22670, 1 gives 22671 and 2 gives 22672. The raw stored value is
        ' kept in that subitem's Tag.
        For Loop_Renamed = 1 To 20
            Select Case Class5.smethod_86("Fields", "Type_" & CStr(Loop_Renamed), CStr(0))
                Case CStr(0) 'Text
                    lvField.Items(Loop_Renamed - 1).SubItems.Add(ResourceStrings.GetString(22670))
                Case CStr(1) 'Profile
                    lvField.Items(Loop_Renamed - 1).SubItems.Add(ResourceStrings.GetString(22671))
                Case CStr(2) 'Modem
                    lvField.Items(Loop_Renamed - 1).SubItems.Add(ResourceStrings.GetString(22672))
            End Select
            lvField.Items(Loop_Renamed - 1).SubItems(2).Tag = Class5.smethod_86("Fields", "Type_" & CStr(Loop_Renamed), CStr(0))
        Next Loop_Renamed

        'Make listview full row select for its listview type
        Call Class5.FitColumns(lvField)

        ' The three type captions are added in the same order as the type values 0, 1 and 2, so a
        ' selected index lines up with a stored type.
        With cboSelection
            .Items.Add(ResourceStrings.GetString(22670))
            .Items.Add(ResourceStrings.GetString(22671))
            .Items.Add(ResourceStrings.GetString(22672))
        End With
        With cboName
            .Items.Add(ResourceStrings.GetString(22603))
            .Items.Add(ResourceStrings.GetString(22604))
            .Items.Add(ResourceStrings.GetString(22605))
            .SelectedIndex = Class5.smethod_86("Setting", "NameAs", CStr(0))
        End With
        ' The stored text is converted to Boolean by IIf under Option Strict Off: "0" yields
        ' unchecked, and the default "True" for tooltips yields checked.
        chkGridLines.CheckState = IIf(Class5.smethod_86("ListView", "GridLines", CStr(0)), 1, 0)
        chkTips.CheckState = IIf(Class5.smethod_86("ListView", "ToolTips", CStr(True)), 1, 0)

        'Set Tree Image
        tvType.ImageList = frmMain.ImageList1

        'Add Nodes
        tvType.Nodes.Add("T_0", ResourceStrings.GetString(21675), "EMPTY", "EMPTY")
        tvType.Nodes.Add("T_16", ResourceStrings.GetString(21620), "EMPTY", "EMPTY")
        With tvType.Nodes.Add("T_1", ResourceStrings.GetString(21252))
            .Tag = Class5.smethod_86("Calendar", "PT_1", "")
        End With
        With tvType.Nodes.Add("T_2", ResourceStrings.GetString(21253))
            .Tag = Class5.smethod_86("Calendar", "PT_2", "")
        End With
        For Loop_Renamed = 3 To 11
            ' A type with no stored name NT_n is called string 21254 plus n - 2. For example, T_3
            ' gets "... 1" and T_11 gets "... 9".
            tvType.Nodes.Add("T_" & Loop_Renamed, Class5.smethod_86("Calendar", "NT_" & Loop_Renamed, ResourceStrings.GetString(21254) & " " & Loop_Renamed - 2), "EMPTY", "EMPTY").Tag = Class5.smethod_86("Calendar", "PT_" & Loop_Renamed, "")
        Next Loop_Renamed
        ' cboStyle gets thirteen blank entries, one empty item plus twelve from the loop.
        cboStyle.Items.Add("")
        For Loop_Renamed = 1 To 12
            cboStyle.Items.Add("")
        Next Loop_Renamed
        txtStyle.Height = cboStyle.Height

        vUserList = Class5.GetUserList(True, False)
        ' The current user (Class5.string_4) is skipped. The other users get "U_" keys whose Tag holds
        ' their PU_ setting.
        For Loop_Renamed = 0 To UBound(vUserList)
            If vUserList(Loop_Renamed) <> Class5.string_4 Then
                tvType.Nodes.Add("U_" & vUserList(Loop_Renamed), ResourceStrings.FormatString(21694, vUserList(Loop_Renamed), "", ""), "EMPTY", "EMPTY").Tag = Class5.smethod_86("Calendar", "PU_" & vUserList(Loop_Renamed), "")
            End If
        Next Loop_Renamed
        ' The colours are shown only after every node exists, and then the first node is selected.
        Call ShowTypeColors()
        tvType.SelectedNode = tvType.Nodes(0)
        ' When smethod_56(True, 0) returns False, the four calendar and task colour pickers are
        ' disabled.
        If Class5.smethod_56(True, 0) = False Then
            Frame3.Text = Frame3.Text & ResourceStrings.GetString(60020)
            ' The task frame gets the same read-only suffix on its own caption.
            Frame6.Text = Frame6.Text & ResourceStrings.GetString(60020)
            colorCalendarFore.Enabled = False
            colorCalendarBack.Enabled = False
            colorTaskFore.Enabled = False
            colorTaskBack.Enabled = False
        End If
        ' The stored setting is converted with CShort and used directly as the check state, with 1
        ' as the default.
        chkCalTips.CheckState = CShort(Class5.smethod_86("Calendar", "Tips", CStr(1)))

        With cboLunar
            .Items.Add(ResourceStrings.GetString(21663))
            .Items.Add(ResourceStrings.GetString(21664))
            .Items.Add(ResourceStrings.GetString(21665))
            ' The lunar choice comes from Class5.short_5 and not from a stored setting.
            .SelectedIndex = Class5.short_5
        End With
        ' Item n of lvWeek is checked against day index n - 1 in g_Workday. WeekStartDay is 1-based,
        ' hence the - 1 below.
        For Loop_Renamed = 1 To 7
            cboFirstDay.Items.Add(WeekdayName(Loop_Renamed))
            lvWeek.Items.Add(WeekdayName(Loop_Renamed))
            lvWeek.Items.Item(lvWeek.Items.Count - 1).Checked = Class5.smethod_40(Class5.g_Workday, Loop_Renamed - 1)
        Next
        ' The single column takes the list's width less 5, so the day names fill the row.
        lvWeek.Columns(0).Width = lvWeek.Width - 5
        cboFirstDay.SelectedIndex = Class5.WeekStartDay - 1
        ' FillHours gets the stored start and end hours, 9 and 17 by default.
        intStart = Class5.smethod_86("Calendar", "StartHour", "9")
        Call FillHours(cboStart, intStart)
        intEnd = Class5.smethod_86("Calendar", "EndHour", "17")
        Call FillHours(cboEnd, intEnd)
        chkWorkTime.CheckState = Class5.smethod_86("Calendar", "ShowWorkTime", "0")
        ' The scale list offers 15, 30 and 60 minutes. Text is set directly, so a stored value
        ' that is not among them still shows.
        cboScale.Items.Add("15")
        cboScale.Items.Add("30")
        cboScale.Items.Add("60")
        cboScale.Text = Class5.smethod_86("Calendar", "TimeScale", CStr(30))
        With cboPreview
            .Items.Add(ResourceStrings.GetString(21688))
            .Items.Add(ResourceStrings.GetString(21689))
            .Items.Add(ResourceStrings.GetString(22660))
            .Items.Add(ResourceStrings.GetString(21690))
            .SelectedIndex = Class5.smethod_86("Memo", "Preview", CStr(2))
        End With

        ' The task tree uses the same T_ keys and default type names as the calendar tree, but
        ' reads them from the Task section and sets no Tag on its nodes.
        tvTask.Nodes.Add("T_" & CStr(1), ResourceStrings.GetString(33020))
        tvTask.Nodes.Add("T_" & CStr(2), ResourceStrings.GetString(33018))
        For Loop_Renamed = 3 To 11
            tvTask.Nodes.Add("T_" & Loop_Renamed, Class5.smethod_86("Task", "NT_" & Loop_Renamed, ResourceStrings.GetString(21254) & " " & Loop_Renamed - 2))
        Next
        ' The user list is fetched again, and the current user is skipped in the same way as for
        ' the calendar tree.
        vUserList = Class5.GetUserList(True, False)
        For Loop_Renamed = 0 To UBound(vUserList)
            If vUserList(Loop_Renamed) <> Class5.string_4 Then
                tvTask.Nodes.Add("U_" & vUserList(Loop_Renamed), ResourceStrings.FormatString(21694, vUserList(Loop_Renamed), "", ""))
            End If
        Next Loop_Renamed
        Call ShowTaskColors()
        tvTask.SelectedNode = tvTask.Nodes.Item(0)
        chkWeenNumber.CheckState = CShort(Class5.smethod_86("Calendar", "ShowWeekNumbers", CStr(1)))
        chkEndTime.CheckState = CShort(Class5.smethod_86("Calendar", "ReminderEndTime", CStr(0)))
        chkTaskGrid.CheckState = CShort(Class5.smethod_86("Task", "GridLines", CStr(1)))
        chkTaskBack.CheckState = CShort(Class5.smethod_86("Task", "BackColor", CStr(1)))
        chkTaskTips.CheckState = CShort(Class5.smethod_86("Task", "ToolTips", CStr(1)))

        txtFontName(1).Text = Class5.smethod_86("Memo", "FontName", Me.Font.Name)
        txtFontSize(1).Text = Class5.smethod_86("Memo", "FontSize", CStr(10))
        ' Colours are stored in OLE form and read back through FromOle. The default note
        ' background 16777215 (&HFFFFFF) is white.
        colorNoteBack.SelectedColor = System.Drawing.ColorTranslator.FromOle(Class5.smethod_86("Memo", "BackColor", CStr(16777215)))
        colorNoteFore.SelectedColor = System.Drawing.ColorTranslator.FromOle(Class5.smethod_86("Memo", "ForeColor", CStr(-2147483640)))
        chkNoteTips.CheckState = CShort(Class5.smethod_86("Memo", "ToolTips", CStr(1)))
        chkNoteGrid.CheckState = CShort(Class5.smethod_86("Memo", "GridLines", CStr(0)))
        chkInfo.CheckState = CShort(Class5.smethod_86("Memo", "ShowInfo", CStr(0)))
        chkEditNote.CheckState = CShort(Class5.smethod_86("Memo", "CanEdit", CStr(1)))
        chkNoteAttach.CheckState = CShort(Class5.smethod_86("Memo", "SaveAttach", CStr(1)))
        chkHideDiary.CheckState = CShort(Class5.smethod_86("Memo", "HideDiary", CStr(0)))
        chkShowTag.CheckState = CShort(Class5.smethod_86("Memo", "ShowTag", CStr(1)))
        chkDiaryCal.CheckState = CShort(Class5.smethod_86("Memo", "ShowDiaryCalendar", CStr(0)))

        Call AccountShow()
        txtFontName(3).Text = Class5.smethod_86("Mail", "FontName", Me.Font.Name)
        txtFontSize(3).Text = Class5.smethod_86("Mail", "FontSize", CStr(10))
        chkCheckStartup.CheckState = CShort(Class5.smethod_86("Mail", "CheckStartup", CStr(0)))
        chkRead.CheckState = CShort(Class5.smethod_86("Mail", "MarkRead", CStr(1)))
        txtRead.Text = Class5.smethod_86("Mail", "MarkReadTime", CStr(5))
        chkBlock.CheckState = CShort(Class5.smethod_86("Mail", "BlockImages", CStr(1)))
        chkCheckMail.CheckState = CShort(Class5.smethod_86("Mail", "CheckMail", CStr(0)))
        txtInternal.Text = Class5.smethod_86("Mail", "CheckMailInernal", CStr(30))
        With cboReceipt
            .Items.Add(ResourceStrings.GetString(22633))
            .Items.Add(ResourceStrings.GetString(22634))
            .Items.Add(ResourceStrings.GetString(22635))
            .SelectedIndex = Class5.smethod_86("Mail", "MailReceipt", CStr(1))
        End With
        chkNotice.CheckState = IIf(Class5.smethod_86("Setting", "Notice", True), 1, 0)
        chkAppReminder.CheckState = CShort(Class5.smethod_86("Notice", "AppointmentReminder", CStr(1)))
        chkTaskReminder.CheckState = CShort(Class5.smethod_86("Notice", "TaskReminder", CStr(1)))
        txtAppLead.Text = Class5.smethod_86("Notice", "Appointment", "15")
        txtTaskLead.Text = Class5.smethod_86("Notice", "Task", "1")
        txtBirLead.Text = Class5.smethod_86("Notice", "Birthday", "3")
        ' NoticeMode is used as the index of the option button to check, with 1 as the default.
        optRun(Class5.smethod_86("Notice", "NoticeMode", CStr(1))).Checked = True

        If Class5.LanguageCode = "chs" Or Class5.LanguageCode = "cht" Then
            lnkSendMsg.Visible = True
        End If

        ' The dialer settings appear only when Class5.bool_8 or Class5.bool_12 is set. Each modem
        ' is listed, and the one equal to the app-wide Program\CallDevice is selected. If several
        ' match, the last one wins.
        If Class5.bool_8 Or Class5.bool_12 Then
            vModemList = WinPIM15.cModem.GetModemList()
            For Loop_Renamed = 0 To UBound(vModemList)
                cboModem.Items.Add(vModemList(Loop_Renamed))

                If vModemList(Loop_Renamed) = Class5.smethod_1("WinPIM", "Program", "CallDevice", "") Then
                    cboModem.SelectedIndex = cboModem.Items.Count - 1
                End If
            Next
            chkCall.Checked = Class5.smethod_86("Program", "SaveCall", CStr(1))
            txtOutLine.Text = Class5.smethod_86("Program", "DialerOutLine", "")
        Else
            lblModem.Visible = False
            cboModem.Visible = False
            chkCall.Visible = False
            lblOutLine.Visible = False
            txtOutLine.Visible = False

            ' With the dialer controls hidden, the program panel moves up to where the modem box
            ' was, so no gap is left.
            PanelProgram.Top = cboModem.Top
        End If

        cboFile(2).Items.Add(ResourceStrings.GetString(21656))
        ' Text is assigned from the stored program before the entries are added, so a stored
        ' program path shows even when it is not one of the list's entries.
        cboFile(1).Text = Class5.smethod_86("Program", "EMail", ResourceStrings.GetString(2000))
        cboFile(1).Items.Add(ResourceStrings.GetString(2000))
        cboFile(1).Items.Add(ResourceStrings.GetString(21656))
        cboFile(2).Text = Class5.smethod_86("Program", "Browser", ResourceStrings.GetString(21656))
        ' Fax entries are added only for COM classes that can be created. The stored FaxProgram is
        ' selected if it is present, and a list with exactly one entry selects it regardless.
        If Class5.bool_9 Or Class5.bool_12 Then
            If Class5.CanCreateObject("FaxComEx.FaxDocument") Then
                cboFax.Items.Add(ResourceStrings.GetString(22614))
            End If
            If Class5.CanCreateObject("WinFax.SDKSend") Then
                cboFax.Items.Add("Symantec WinFax")
            End If
            For Loop_Renamed = 0 To cboFax.Items.Count - 1
                If cboFax.Items.Item(Loop_Renamed) = Class5.smethod_86("Program", "FaxProgram", "") Then
                    cboFax.SelectedIndex = Loop_Renamed
                End If
            Next
            If cboFax.Items.Count = 1 Then
                cboFax.SelectedIndex = 0
            End If
        Else
            cboFax.Visible = False
            lblFax.Visible = False
            cmdFax.Visible = False

            ' Without fax, the panel ends 5 pixels below the browser box, and the frame height
            ' that follows shrinks with it.
            PanelProgram.Height = _cboFile_2.Top + _cboFile_2.Height + 5
        End If

        ' The frame height follows the panel in both branches, so this must run after either one.
        FrameProgram.Height = PanelProgram.Top + PanelProgram.Height + 5

        Dim bdefaultMail As Boolean
        Dim sCurrProgID As String
        '---Receive for Mail program default setting---'
        bdefaultMail = True

        If Class5.RegQueryString(&H80000001, "Software\Microsoft\Windows\Shell\Associations\UrlAssociations\mailto\UserChoice", "Progid", sCurrProgID) Then
            bdefaultMail = InStr(LCase(sCurrProgID), "winpim")
        End If
        If bdefaultMail And Class5.RegQueryString(&H80000002, "SOFTWARE\Clients\Mail", "", sCurrProgID) Then
            bdefaultMail = InStr(LCase(sCurrProgID), "winpim")
        End If
        ' Rows 0, 1 and 2 are .VCF, .ICS and .EML in that order. Each is checked when the
        ' HKEY_CLASSES_ROOT default value of its extension is exactly the matching WinPIM.File
        ' name.
        With lstAssocations
            .Columns(0).AutoResize(System.Windows.Forms.ColumnHeaderAutoResizeStyle.HeaderSize)
            .Items.Add(".VCF (" & ResourceStrings.GetString(30110) & ")")

            If Class5.RegQueryString(&H80000000, ".VCF", "", strName) Then
                If strName = "WinPIM.File.vcf" Then .Items(0).Checked = True
            End If
            .Items.Add(".ICS (" & ResourceStrings.GetString(30111) & ")")

            If Class5.RegQueryString(&H80000000, ".ICS", "", strName) Then
                If strName = "WinPIM.File.ics" Then .Items(1).Checked = True
            End If
            .Items.Add(".EML (" & ResourceStrings.GetString(10414) & ")")

            If Class5.RegQueryString(&H80000000, ".EML", "", strName) Then
                If strName = "WinPIM.File.eml" Then .Items(2).Checked = True
            End If
        End With
        chkDefaultMail.CheckState = IIf(bdefaultMail, 1, 0)
        ' The default-user box is checked only when WinPIM is the mail default and the stored
        ' MailFolder and MailUser equal the current data folder and user, compared without regard
        ' to case.
        chkDefaultUser.Text = ResourceStrings.FormatString(22639, Class5.string_4, "", "")
        '----Receive for User default setting checked
        If chkDefaultMail.CheckState Then
            If LCase(Class5.smethod_1("WinPIM", "Setting", "MailFolder", "")) = LCase(Class5.DataFolder) Then
                If LCase(Class5.smethod_1("WinPIM", "Setting", "MailUser", "")) = LCase(Class5.string_4) Then
                    chkDefaultUser.CheckState = System.Windows.Forms.CheckState.Checked
                End If
            End If
        End If

        ' Without administrator rights, the association list and the mail-default box cannot be
        ' changed, and the frame caption gets the suffix of string 22658. With the rights, picUAC
        ' is hidden.
        If IsAdmin() Then
            picUAC.Visible = False
        Else
            lstAssocations.Enabled = False
            chkDefaultMail.Enabled = False
            FraFiles.Text = FraFiles.Text & " (" & ResourceStrings.GetString(22658) & ")"
        End If

        'Locale
        Class5.dbnote_0.LoadInfo(Class5.dbnote_0.GetInfo("WinPIMInfo", "Code", ""), cboCountry)
        cboCountry.Items.Add(ResourceStrings.GetString(21693))
        cboCountry.Text = Class5.smethod_86("Setting", "Country", Globalization.RegionInfo.CurrentRegion.DisplayName)
        Sound_Check.CheckState = IIf(Class5.smethod_86("Setting", "Sound", True), 1, 0)
        chkBackUp.CheckState = IIf(Class5.smethod_86("Setting", "BackUp", True), 1, 0)
        ' The default here is 0, so the no-mail backup option is unchecked unless it was stored.
        chkBackupMail.CheckState = IIf(Class5.smethod_86("Setting", "BackUpNoMail", 0), 1, 0)
        Call showBackup()
        chkTray.CheckState = CShort(Class5.smethod_86("Setting", "ToTray", CStr(0)))
        chkPrivate.CheckState = CShort(Class5.smethod_86("Setting", "Private", CStr(0)))
        txtFontName(2).Text = Class5.smethod_86("Setting", "FontName", Me.Font.Name)
        txtFontSize(2).Text = Class5.smethod_86("Setting", "FontSize", ResourceStrings.GetString(1001))
        With cboViewMode
            .Items.Add(ResourceStrings.GetString(30110))
            .Items.Add(ResourceStrings.GetString(30229))
            .Items.Add(ResourceStrings.GetString(30111))
            .Items.Add(ResourceStrings.GetString(30113))
            .Items.Add(ResourceStrings.GetString(30117))
            .Items.Add(ResourceStrings.GetString(10414))
            ' Setting\DefaultView has to be in the range 0 to 5 to match the six entries above.
            .SelectedIndex = CShort(Class5.smethod_86("Setting", "DefaultView", CStr(0)))
        End With
        With cboAttach
            .Items.Add(ResourceStrings.GetString(50043))
            .Items.Add(ResourceStrings.GetString(50044))
            .Items.Add(ResourceStrings.GetString(50045))
            .SelectedIndex = CShort(Class5.smethod_86("Setting", "Documents", CStr(0)))
        End With
        txtTips.Text = Class5.smethod_86("Setting", "TipsTime", CStr(10))
        chkProtect.CheckState = CShort(Class5.smethod_86("Setting", "Protect", CStr(False)))
        ' This value comes from the app-wide settings (smethod_1), not from the per-user settings.
        chkInstance.CheckState = CShort(Class5.smethod_1("WinPIM", "Setting", "MultiIntances", CStr(1)))
        chkClose.CheckState = CShort(Class5.smethod_86("Setting", "Close2Min", CStr(0)))
        chkZodiac.CheckState = CShort(Class5.smethod_86("Setting", "Zodiac", CStr(0)))
        With cboAutoScale
            .Items.Add(ResourceStrings.GetString(22648))
            .Items.Add(ResourceStrings.GetString(22646))
            .Items.Add(ResourceStrings.GetString(22647))
            ' The auto-scale choice defaults to index 2, the third entry.
            .SelectedIndex = CShort(Class5.smethod_86("Setting", "AutoScale", CStr(2)))
        End With

        ' The six colour pickers are made as tall as a combo box so that they line up with the
        ' rows beside them.
        colorNoteBack.Height = cboAutoScale.Height
        colorNoteFore.Height = cboAutoScale.Height
        colorTaskBack.Height = cboAutoScale.Height
        colorTaskFore.Height = cboAutoScale.Height
        colorCalendarBack.Height = cboAutoScale.Height
        colorCalendarFore.Height = cboAutoScale.Height

        ' The tab for the module being viewed opens first: view 7 opens tab 1, 9 opens tab 2, 11
        ' opens tab 3 and 13 opens tab 4. Any other view leaves the tab strip on the tab selected
        ' in the designer.
        Select Case Class5.CurrentView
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
End Class
End Namespace
