' Saves every page of the options dialog to settings and the Windows registry, and keeps the
' calendar and task style trees in step with their editors. OK_Click writes the pages in turn.
' When the association list is enabled it also registers file types and the mail client through
' AssociateExt, SetFileType and ClearExternMailOpenCommand, which walk down registry paths with
' NextKey so each intermediate handle is closed as the next opens. Tree nodes named T_ followed by
' a number use that number to decide which properties are saved and which editors unlock. The
' Leave handlers copy edited text back into the selected node, so OK_Click reads the nodes rather
' than the editors.
Imports Microsoft.Win32
Imports VB = Microsoft.VisualBasic

Imports WinPIM15
Imports System.Runtime.InteropServices
Imports Rebex.Mail.Imap
Imports Divelements.SandRibbon
Imports Rebex.Mail
Imports Rebex.Mail.Pop3
Imports Rebex.Security.Certificates
Imports System.ComponentModel
Imports Rebex.Net
Namespace WinPIM
Partial Friend Class frmOption
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Saves every page of the dialog in one pass, then sets bool_0 and closes. None of the values are
    ''' validated beyond the time swap and the 32 cap on tips.
    ''' </summary>
    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        ' sValue and iLength hold the number parsed from a T_ node name, e.g. "T_5" gives "5" and
        ' then 5.
        Dim sValue As String
        Dim i As Short
        Dim iLength As Integer
        Dim node As TreeNode

        'common settings
        SaveSetting("ListView", "GridLines", chkGridLines.CheckState <> 0)
        savesetting("ListView", "ToolTips", chkTips.CheckState <> 0)
        For i = 0 To lvField.Items.Count - 1
            Class5.smethod_87("Fields", CStr(lvField.Items(i).Name), lvField.Items(i).SubItems(1).Text)
        Next i
        For i = 1 To 20
            ' Reads the third column of rows 0 to 19, so lvField needs at least 20 rows; fewer
            ' rows make Items(i - 1) raise.
            Class5.smethod_87("Fields", "Type_" & i, lvField.Items(i - 1).SubItems(2).Tag)
        Next
        ' Called only after both field loops have run.
        Class5.dbcontact_0.GetFieldCaption()

        'calendar
        Class5.short_5 = cboLunar.SelectedIndex
        SaveSetting("Calendar", "Lunar", Class5.short_5)
        SaveSetting("Calendar", "Tips", chkCalTips.CheckState)
        ' Stored one above the combo index, so the first entry becomes 1.
        Class5.WeekStartDay = cboFirstDay.SelectedIndex + 1
        SaveSetting("Calendar", "FirstDay", Class5.WeekStartDay)
        ' Each of the first seven lvWeek items is passed with its index to SetBit when checked or
        ' to ClearBit when not. g_Workday is saved once, after all seven are applied.
        For i = 0 To 6
            If lvWeek.Items.Item(i).Checked Then
                Class5.SetBit(g_Workday, i)
            Else
                Class5.ClearBit(g_Workday, i)
            End If
        Next
        SaveSetting("Calendar", "WorkDay", g_Workday)
        ' Saves the earlier time as the start whichever combo holds it: start 17:00 with end 09:00
        ' stores the end combo's index as StartHour and the start combo's as EndHour. Equal times
        ' also take the swapped branch.
        If TimeValue(cboEnd.Text) > TimeValue(cboStart.Text) Then
            SaveSetting("Calendar", "StartHour", cboStart.SelectedIndex)
            SaveSetting("Calendar", "EndHour", cboEnd.SelectedIndex)
        Else
            SaveSetting("Calendar", "StartHour", cboEnd.SelectedIndex)
            SaveSetting("Calendar", "EndHour", cboStart.SelectedIndex)
        End If
        SaveSetting("Calendar", "ShowWorkTime", chkWorkTime.CheckState)
        SaveSetting("Calendar", "TimeScale", cboScale.Text)
        For Each node In tvType.Nodes
            If node.Name Like "T_*" Then
                ' T_ node colours go to smethod_87 as the text of their OLE colour integer, while
                ' other nodes pass the integer itself to SaveSetting.
                Class5.smethod_87("Calendar", node.Name, ColorTranslator.ToOle(node.BackColor).ToString)
                Class5.smethod_87("Calendar", "F" & node.Name, ColorTranslator.ToOle(node.ForeColor).ToString)
                sValue = Mid(node.Name, 3)
                iLength = CInt(Val(sValue))
                ' Numbers 1 to 15 also keep style image and prefix, but only 3 to 15 keep the
                ' caption, matching the nodes whose name tvType_AfterSelect makes editable. T_0,
                ' T_16 and names with no number fall outside both ranges.
                If iLength > 0 And iLength < 16 Then
                    ' The image key is "Style" plus a number, so Mid from character 6 gives
                    ' "Style7" to 7; "EMPTY" yields "" and Val gives 0.
                    Class5.smethod_87("Calendar", "I" & node.Name, CStr(Val(Mid(node.ImageKey, 6))))
                    Class5.smethod_87("Calendar", "P" & node.Name, node.Tag)
                End If
                If iLength > 2 And iLength < 16 Then
                    Class5.smethod_87("Calendar", "N" & node.Name, node.Text)
                End If
            Else
                SaveSetting("Calendar", node.Name, ColorTranslator.ToOle(node.BackColor))
                SaveSetting("Calendar", "F" & node.Name, ColorTranslator.ToOle(node.ForeColor))
                SaveSetting("Calendar", "P" & node.Name, node.Tag)
            End If
        Next

        SaveSetting("Memo", "Preview", cboPreview.SelectedIndex)
        SaveSetting("Calendar", "ShowWeekNumbers", chkWeenNumber.CheckState)
        SaveSetting("Calendar", "ReminderEndTime", chkEndTime.CheckState)

        'task
        SaveSetting("Task", "GridLines", chkTaskGrid.CheckState)
        SaveSetting("Task", "BackColor", chkTaskBack.CheckState)
        SaveSetting("Task", "ToolTips", chkTaskTips.CheckState)
        For Each node In tvTask.Nodes
            If node.Name Like "T_*" Then
                ' Every T_ task node also saves its caption, with no range check on the number as
                ' the calendar tree has.
                Class5.smethod_87("Task", node.Name, ColorTranslator.ToOle(node.BackColor).ToString)
                Class5.smethod_87("Task", "F" & node.Name, ColorTranslator.ToOle(node.ForeColor).ToString)
                Class5.smethod_87("Task", "N" & node.Name, node.Text)
            Else
                SaveSetting("Task", node.Name, ColorTranslator.ToOle(node.BackColor))
                SaveSetting("Task", "F" & node.Name, ColorTranslator.ToOle(node.ForeColor))
            End If
        Next

        'notes
        SaveSetting("Memo", "BackColor", ColorTranslator.ToOle(colorNoteBack.SelectedColor))
        SaveSetting("Memo", "FontName", txtFontName.Item(1).Text)
        SaveSetting("Memo", "FontSize", txtFontSize.Item(1).Text)
        SaveSetting("Memo", "ForeColor", ColorTranslator.ToOle(colorNoteFore.SelectedColor))
        SaveSetting("Memo", "ToolTips", chkNoteTips.CheckState)
        SaveSetting("Memo", "GridLines", chkNoteGrid.CheckState)
        SaveSetting("Memo", "ShowInfo", chkInfo.CheckState)
        SaveSetting("Memo", "ShowTag", chkShowTag.CheckState)
        SaveSetting("Memo", "CanEdit", chkEditNote.CheckState)
        SaveSetting("Memo", "SaveAttach", chkNoteAttach.CheckState)
        SaveSetting("Memo", "HideDiary", chkHideDiary.CheckState)
        SaveSetting("Memo", "ShowDiaryCalendar", chkDiaryCal.CheckState)

        'email
        SaveSetting("Mail", "FontName", txtFontName.Item(3).Text)
        SaveSetting("Mail", "FontSize", txtFontSize.Item(3).Text)
        SaveSetting("Mail", "MailReceipt", cboReceipt.SelectedIndex)
        SaveSetting("Mail", "CheckStartup", chkCheckStartup.CheckState)
        SaveSetting("Mail", "MarkRead", chkRead.CheckState)
        SaveSetting("Mail", "MarkReadTime", txtRead.Text)
        SaveSetting("Mail", "BlockImages", chkBlock.CheckState)
        SaveSetting("Mail", "CheckMail", chkCheckMail.CheckState)
        SaveSetting("Mail", "CheckMailInernal", txtInternal.Text)

        'reminder
        savesetting("Notice", "Appointment", txtAppLead.Text)
        savesetting("Notice", "Task", txtTaskLead.Text)
        savesetting("Notice", "Birthday", txtBirLead.Text)
        ' Stores 0, 1 or 2 for the first checked option; if none is checked, Switch returns
        ' Nothing.
        savesetting("Notice", "NoticeMode", VB.Switch(optRun(0).Checked, 0, optRun(1).Checked, 1, optRun(2).Checked, 2))
        SaveSetting("Notice", "AppointmentReminder", chkAppReminder.CheckState)
        SaveSetting("Notice", "TaskReminder", chkTaskReminder.CheckState)

        'programm
        SaveSetting("WinPIM", "Program", "CallDevice", cboModem.Text)
        SaveSetting("Program", "SaveCall", IIf(chkCall.Checked, 1, 0))
        SaveSetting("Program", "DialerOutLine", txtOutLine.Text)
        SaveSetting("Program", "EMail", cboFile.Item(1).Text)
        ' When the combo shows the text of resource string 21656, an empty value is stored
        ' instead.
        SaveSetting("Program", "Browser", IIf(cboFile.Item(2).Text = ResourceStrings.GetString(21656), "", cboFile.Item(2).Text))
        SaveSetting("Program", "FaxProgram", cboFax.Text)
        ' All registry writes below depend on the association list being enabled; otherwise only
        ' settings are saved.
        If lstAssocations.Enabled Then
            AssociateExt(".wpx", "WinPIM", ResourceStrings.GetString(30505), "datafile.ico")
            AssociateExt(".WP7", "WinPIM2", "WinPIM License", "licence.ico")

            Dim localmachine As Microsoft.Win32.RegistryKey = Registry.LocalMachine
            ' OpenSubKey returns Nothing when the key is absent, so the registration is skipped
            ' rather than the key created.
            Dim newkey As Microsoft.Win32.RegistryKey = localmachine.OpenSubKey("SOFTWARE\RegisteredApplications", True)
            If newkey IsNot Nothing Then
                SaveRegKey(newkey, "WinPIM", "Software\Clients\Mail\WinPIM\Capabilities")
                newkey.Close()
            End If

            ' Calendar and Contacts get only the client key and its open command; Mail also gets
            ' capabilities, protocol keys and the SendTo shortcut.
            SetFileType("Calendar", False)

            SetFileType("Contacts", False)
            SetFileType("Mail", True)


            ' CheckState converts to True for any non-zero state, Indeterminate included.
            If chkDefaultMail.CheckState Then
                ' Builds the Url.Mailto class first, so the UserChoice Progid written below names
                ' a class that already exists.
                ClearExternMailOpenCommand()
                SetRegistryKeyAndValue(HKEY_LOCAL_MACHINE,
                    "SOFTWARE\Clients\Mail",
                    "",
                    "WinPIM")
                SetRegistryKeyAndValue(HKEY_CLASSES_ROOT,
                    "mailto\DefaultIcon",
                    "",
                    Class5.string_29 & "WinPIM.exe")
                SetRegistryKeyAndValue(HKEY_CLASSES_ROOT,
                    "mailto\shell\open\command",
                    "",
                    Chr(34) & Class5.string_29 & "WinPIM.exe" & Chr(34) & " %1")
                SetRegistryKeyAndValue(HKEY_CURRENT_USER,
                    "Software\Microsoft\Windows\Shell\Associations\UrlAssociations\mailto\UserChoice",
                    "Progid",
                    "WinPIM.Url.Mailto")


                SetRegistryKeyAndValue(HKEY_CURRENT_USER,
                    "Software\Clients\Mail",
                    "",
                    "WinPIM")

            End If
            ' Items 0, 1 and 2 map to .VCF, .ICS and .EML; unchecked items leave existing
            ' associations as they are.
            If lstAssocations.Items.Item(0).Checked Then AssociateExt(".VCF", "WinPIM.File.vcf", "vCard File", "contact.ICO")
            If lstAssocations.Items.Item(1).Checked Then AssociateExt(".ICS", "WinPIM.File.ics", "iCalendar File", "calendar.ICO")
            If lstAssocations.Items.Item(2).Checked Then AssociateExt(".EML", "WinPIM.File.eml", "Internet E-Mail Message", "mail.ICO")

        End If
        ' CheckState values are combined bitwise: Checked (1) And Checked (1) is 1, True;
        ' Indeterminate (2) And Checked (1) is 0, False, as is anything with Unchecked (0).
        If chkDefaultUser.CheckState And chkDefaultMail.CheckState Then
            SaveSetting("WinPIM", "Setting", "MailFolder", Class5.DataFolder)
            SaveSetting("WinPIM", "Setting", "MailUser", Class5.string_4)
        Else
            ' Clears the stored folder and user only when both match this data folder and user,
            ' compared case-insensitively, so a registration made from another folder is left
            ' alone.
            If LCase(GetSetting("WinPIM", "Setting", "MailFolder", "")) = LCase(Class5.DataFolder) Then
                If LCase(GetSetting("WinPIM", "Setting", "MailUser", "")) = LCase(Class5.string_4) Then
                    SaveSetting("WinPIM", "Setting", "MailFolder", "")
                    SaveSetting("WinPIM", "Setting", "MailUser", "")
                End If
            End If
        End If


        'common setting
        Dim g_DefaultView As Integer = cboViewMode.SelectedIndex
        ' Val("40") is 40, so the box is rewritten to "32"; non-numeric text gives 0 and is saved
        ' unchanged.
        If Val(txtTips.Text) > 32 Then
            txtTips.Text = CStr(32)
        End If
        SaveSetting("Setting", "TipsTime", txtTips.Text)
        SaveSetting("Setting", "Sound", Sound_Check.CheckState)
        SaveSetting("Setting", "BackUp", chkBackUp.CheckState)
        SaveSetting("Setting", "BackUpNoMail", chkBackupMail.CheckState)
        SaveSetting("Setting", "DefaultView", g_DefaultView)
        SaveSetting("Setting", "Notice", chkNotice.CheckState)
        SaveSetting("Setting", "Protect", chkProtect.CheckState)
        SaveSetting("Setting", "Country", cboCountry.Text)
        SaveSetting("Setting", "NameAs", cboName.SelectedIndex)
        SaveSetting("Setting", "ToTray", chkTray.CheckState)
        SaveSetting("Setting", "Private", chkPrivate.CheckState)
        SaveSetting("Setting", "FontName", txtFontName.Item(2).Text)
        SaveSetting("Setting", "FontSize", txtFontSize.Item(2).Text)
        SaveSetting("Setting", "Close2Min", chkClose.CheckState)
        SaveSetting("Setting", "Zodiac", chkZodiac.CheckState)
        SaveSetting("WinPIM", "Setting", "MultiIntances", CStr(chkInstance.CheckState))

        SaveSetting("Setting", "Documents", cboAttach.SelectedIndex)
        SaveSetting("Setting", "AutoScale", cboAutoScale.SelectedIndex)

        ' Runs only after every value above has been saved.
        Class5.common_0.UpdateSettings()
        ' Set before Close, so it is already True when the form closes.
        bool_0 = True
        Me.Close()
    End Sub


    ''' <summary>
    ''' Makes ext open with the program: ext names progId, which carries the description, the icon
    ''' (a file in the program folder) and the open command.
    ''' </summary>
    Private Sub AssociateExt(ByVal ext As String, ByVal progId As String, ByVal description As String, ByVal iconFile As String)
        SetRegistryKeyAndValue(HKEY_CLASSES_ROOT, ext, "", progId)
        SetRegistryKeyAndValue(HKEY_CLASSES_ROOT, progId, "", description)
        SetRegistryKeyAndValue(HKEY_CLASSES_ROOT, progId & "\DefaultIcon", "", Class5.string_29 & iconFile)
        ' %1 is quoted so a file path with spaces reaches the program as one argument.
        SetRegistryKeyAndValue(HKEY_CLASSES_ROOT, progId & "\shell\open\command", "", Chr(34) & Class5.string_29 & "WinPIM.exe" & Chr(34) & " " & Chr(34) & "%1" & Chr(34))
    End Sub

    ''' <summary>
    ''' Registers the program under HKLM Software\Clients\&lt;stype&gt; with a description and a
    ''' shell open command; for a mail client it adds capabilities, install info, a mailto protocol
    ''' and a SendTo shortcut. Any exception is swallowed by the empty Catch, so later steps are
    ''' skipped silently and the Finally closes whatever handles remain open.
    ''' </summary>
    Private Sub SetFileType(ByVal stype As String, Optional ByVal mailClient As Boolean = False)
        Dim newkey As Microsoft.Win32.RegistryKey = Nothing
        Dim subKey As Microsoft.Win32.RegistryKey = Nothing
        Dim subKey2 As RegistryKey = Nothing
        Try

            Dim localmachine As Microsoft.Win32.RegistryKey = Registry.LocalMachine
            ' Opens the key writable, creating it when missing.
            newkey = localmachine.OpenSubKey("Software\Clients\" & stype & "\WinPIM", True)
            If newkey Is Nothing Then
                newkey = localmachine.CreateSubKey("Software\Clients\" & stype & "\WinPIM")
            End If
            newkey.SetValue("", ResourceStrings.GetString(2000))
            subKey = newkey.CreateSubKey("shell")
            ' Each NextKey call creates the child and closes the key it replaces, so only the
            ' newest handle stays open. Passing subKey as both arguments works because the child
            ' is created before the old handle is closed.
            subKey = NextKey(subKey, subKey, "open")
            subKey = NextKey(subKey, subKey, "command")

            subKey.SetValue("", Chr(34) & Class5.string_29 & "WinPIM.exe" & Chr(34) & " %1")
            If mailClient Then
                ' Closes the command key and starts again from the client key, giving
                ' Capabilities\StartMenu\UrlAssociations down the chain.
                subKey = NextKey(subKey, newkey, "Capabilities")

                subKey = NextKey(subKey, subKey, "StartMenu")
                subKey = NextKey(subKey, subKey, "UrlAssociations")

                ' These values are addressed by full path through SetRegistryKeyAndValue, not
                ' through the handle held in subKey.
                SetRegistryKeyAndValue(HKEY_LOCAL_MACHINE,
                        "SOFTWARE\Clients\Mail\WinPIM\Capabilities",
                        "ApplicationDescription",
                        "WinPIM, all-in-one Personal Information Manager")
                SetRegistryKeyAndValue(HKEY_LOCAL_MACHINE,
                       "SOFTWARE\Clients\Mail\WinPIM\Capabilities\StartMenu",
                       "Mail",
                       "WinPIM")
                SetRegistryKeyAndValue(HKEY_LOCAL_MACHINE,
                       "SOFTWARE\Clients\Mail\WinPIM\Capabilities\UrlAssociations",
                       "mailto",
                       "WinPIM.Url.Mailto")


                subKey = NextKey(subKey, newkey, "InstallInfo")

                SetRegistryKeyAndValue(HKEY_LOCAL_MACHINE,
                        "SOFTWARE\Clients\Mail\WinPIM\InstallInfo",
                        "HideIconsCommand",
                        Chr(34) & Class5.string_29 & "WinPIM.exe" & Chr(34) & " /spadhideicons")
                SetRegistryKeyAndValue(HKEY_LOCAL_MACHINE,
                       "SOFTWARE\Clients\Mail\WinPIM\InstallInfo",
                       "IconsVisible",
                       1)
                SetRegistryKeyAndValue(HKEY_LOCAL_MACHINE,
                       "SOFTWARE\Clients\Mail\WinPIM\InstallInfo",
                       "ReinstallCommand",
                       Chr(34) & Class5.string_29 & "WinPIM.exe" & Chr(34) & " /spadreinstall")
                SetRegistryKeyAndValue(HKEY_LOCAL_MACHINE,
                       "SOFTWARE\Clients\Mail\WinPIM\InstallInfo",
                       "ShowIconsCommand",
                       Chr(34) & Class5.string_29 & "WinPIM.exe" & Chr(34) & " /spadshowicons")
                subKey = NextKey(subKey, newkey, "Protocols")
                ' The mailto key is kept in subKey2 because both DefaultIcon and shell hang from
                ' it; it is closed separately in the Finally.
                subKey2 = subKey.CreateSubKey("mailto")
                subKey = NextKey(subKey, subKey2, "DefaultIcon")
                SaveRegKey(subKey, "", Class5.string_29 & "WinPIM.exe ")

                subKey = NextKey(subKey, subKey2, "shell")
                subKey = NextKey(subKey, subKey, "open")
                subKey = NextKey(subKey, subKey, "command")
                SaveRegKey(subKey, "", Chr(34) & Class5.string_29 & "WinPIM.exe" & Chr(34) & " %1")

                CreateShortcut(Class5.string_29 & "WinPIM.exe", "WinPIM", "", 0, 0)
            End If
        Catch
        Finally
            ' NextKey has already closed every earlier handle, so only the last of each chain is
            ' left to close here.
            If subKey2 IsNot Nothing Then subKey2.Close()
            If subKey IsNot Nothing Then subKey.Close()
            If newkey IsNot Nothing Then newkey.Close()
        End Try

    End Sub
    ''' <summary>
    ''' Creates a .lnk named ShortCutName in the user's SendTo folder through the late-bound
    ''' WScript.Shell COM object.
    ''' </summary>
    Private Sub CreateShortcut(ByVal TargetProg As String, _
                        ByVal ShortCutName As String, _
                        Optional ByVal CustomWorkingDirectory As String = "", _
                        Optional ByVal WindowStyle As Short = 0, _
                        Optional ByVal IconIndex As Short = 0)

        ' Create a new object.
        Dim objShell As Object
        objShell = CreateObject("WScript.Shell")
        Dim objShortcut As Object
        objShortcut = objShell.CreateShortcut( _
            objShell.SpecialFolders("Sendto") & _
            "\" & ShortCutName & ".lnk")

        ' Set the properties of the object. 
        objShortcut.TargetPath = TargetProg
        objShortcut.WorkingDirectory = CustomWorkingDirectory
        objShortcut.WindowStyle = WindowStyle
        ' The shell appends the files sent to the shortcut after these arguments, so they arrive
        ' following "mailto:?attach=".
        objShortcut.Arguments = "mailto:?attach="
        ' Icon location has the form path,index, e.g. "...WinPIM.exe,0" for the default arguments.
        objShortcut.IconLocation = TargetProg & "," & IconIndex

        ' Save the object. 
        objShortcut.save()
    End Sub
    ''' <summary>
    ''' Creates or overwrites the HKCR Url.Mailto class with an icon and an open command that passes
    ''' the mailto URL as %1. Failures are swallowed, and the Finally closes the handles.
    ''' </summary>
    Private Sub ClearExternMailOpenCommand()
        Dim newkey As Microsoft.Win32.RegistryKey = Nothing
        Dim subKey As Microsoft.Win32.RegistryKey = Nothing
        Try
            Dim HKCR As Microsoft.Win32.RegistryKey = Registry.ClassesRoot
            newkey = HKCR.CreateSubKey("WinPIM.Url.Mailto")
            subKey = newkey.CreateSubKey("DefaultIcon")
            SaveRegKey(subKey, "", Class5.string_29 & "WinPIM.exe,0")
            subKey = NextKey(subKey, newkey, "shell")
            subKey = NextKey(subKey, subKey, "open")
            subKey = NextKey(subKey, subKey, "command")
            SaveRegKey(subKey, "", Chr(34) & Class5.string_29 & "WinPIM.exe" & Chr(34) & " %1")
        Catch
        Finally
            If subKey IsNot Nothing Then subKey.Close()
            If newkey IsNot Nothing Then newkey.Close()
        End Try
    End Sub

    ''' <summary>
    ''' Creates name under parent and returns it, always closing oldKey, even when CreateSubKey
    ''' throws and the exception propagates. Callers must not use oldKey after the call.
    ''' </summary>
    Private Shared Function NextKey(ByVal oldKey As RegistryKey, ByVal parent As RegistryKey, ByVal name As String) As RegistryKey
        Try
            Return parent.CreateSubKey(name)
        Finally
            oldKey.Close()
        End Try
    End Function

    Private Sub txtPre_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtPre.Leave
        ' Stored trimmed in the node's Tag, which OK_Click saves as the P value; a node must be
        ' selected.
        tvType.SelectedNode.Tag = Trim(txtPre.Text)
    End Sub
    Private Sub txtStyle_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtStyle.Leave
        ' Blank input is rejected by restoring the node's caption, so a node never gets an empty
        ' name.
        If Trim(txtStyle.Text) <> "" Then
            tvType.SelectedNode.Text = txtStyle.Text
        Else
            txtStyle.Text = tvType.SelectedNode.Text
        End If
    End Sub
    Private Sub txtTaskTag_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtTaskTag.Leave
        ' Same rule as txtStyle_Leave for the task tree; the caption is saved for every T_ task
        ' node.
        If Trim(txtTaskTag.Text) <> "" Then
            tvTask.SelectedNode.Text = txtTaskTag.Text
        Else
            txtTaskTag.Text = tvTask.SelectedNode.Text
        End If
    End Sub
    ''' <summary>
    ''' Item 0 gets only background and focus; item n draws image "WEATHER" plus n at the item's
    ''' top-left corner.
    ''' </summary>
    Private Sub cboWeather_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        e.DrawBackground()
        e.DrawFocusRectangle()
        If e.Index > 0 Then
            e.Graphics.DrawImage(frmMain.ImageList1.Images("WEATHER" & e.Index), e.Bounds.Left, e.Bounds.Top)
        End If
    End Sub
    ''' <summary>
    ''' Same scheme as the weather combo, using images named "FACE" plus the index.
    ''' </summary>
    Private Sub cboFace_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs)
        e.DrawBackground()
        e.DrawFocusRectangle()
        If e.Index > 0 Then
            e.Graphics.DrawImage(frmMain.ImageList1.Images("FACE" & e.Index), e.Bounds.Left, e.Bounds.Top)
        End If
    End Sub
    ''' <summary>
    ''' Fills the editors from the selected node and decides what may be edited. Style and name are
    ''' editable only for T_ nodes while the data may be changed (smethod_56).
    ''' </summary>
    Private Sub tvType_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvType.AfterSelect
        Dim node As TreeNode
        Dim iTag As Integer
        Dim redo As Boolean

        node = tvType.SelectedNode
        txtStyle.Text = node.Text
        If node.SelectedImageKey <> "EMPTY" Then
            ' Reverses the parsing in OK_Click: "Style7" selects item 7, and "EMPTY" selects item
            ' 0.
            cboStyle.SelectedIndex = Val(Mid(node.SelectedImageKey, 6))
        Else
            cboStyle.SelectedIndex = 0
        End If
        colorCalendarBack.SelectedColor = node.BackColor
        If tvType.SelectedNode.Name Like "T_*" Then
            iTag = CInt(Val(Mid(tvType.SelectedNode.Name, 3)))
            ' T_ nodes take their default background from GetLabelColor with the number after the
            ' prefix; other nodes use the tree's own background.
            colorCalendarBack.DefaultColor = Class5.calendarModule.GetLabelColor(iTag, True)
        Else
            colorCalendarBack.DefaultColor = tvType.BackColor
        End If
        colorCalendarFore.SelectedColor = node.ForeColor
        colorCalendarFore.DefaultColor = tvType.ForeColor
        txtPre.Text = node.Tag
        lblPre.Enabled = True
        txtPre.ReadOnly = False
        If node.Name Like "T_*" Then
            If Class5.smethod_56(True, 0) Then
                ' T_1 and T_2 allow a style but keep a fixed name. T_0 and T_16 lock style, name
                ' and prefix. Every other number, e.g. T_5, unlocks both style and name.
                Select Case CInt(Val(Mid(node.Name, 3)))
                    Case 1, 2
                        cboStyle.Enabled = True
                        redo = False
                    Case 0, 16
                        cboStyle.Enabled = False
                        redo = False
                        txtPre.ReadOnly = True
                        lblPre.Enabled = False
                    Case Else
                        cboStyle.Enabled = True
                        redo = True
                End Select
            Else
                cboStyle.Enabled = False
                redo = False
            End If
        Else
            ' Nodes outside the T_ scheme always show style 0 and keep style and name locked.
            cboStyle.SelectedIndex = 0
            cboStyle.Enabled = False
            redo = False
        End If
        txtStyle.ReadOnly = Not redo
    End Sub

    Private Sub tvType_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvType.KeyUp
        ' Refreshes the editors on every key release; passing Nothing works because AfterSelect
        ' reads SelectedNode and never e.
        tvType_AfterSelect(sender, Nothing)
    End Sub

    Private Sub tvTask_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvTask.AfterSelect
        Dim node As TreeNode
        Dim iTag As Integer
        Dim redo As Boolean
        node = tvTask.SelectedNode
        txtTaskTag.Text = node.Text
        colorTaskBack.SelectedColor = node.BackColor
        colorTaskFore.SelectedColor = node.ForeColor
        ' T_ task nodes take their default text colour from GetItemColor with the parsed number;
        ' other nodes use the tree's text colour. The background default is not set here.
        If Not (tvTask.SelectedNode.Name Like "T_*") Then
            colorTaskFore.DefaultColor = tvTask.ForeColor
        Else
            iTag = CInt(Val(Mid(tvTask.SelectedNode.Name, 3)))
            colorTaskFore.DefaultColor = Class5.taskModule.GetItemColor(CShort(iTag), 0, 1, Class5.string_4)
        End If
        If node.Name Like "T_*" Then
            If Class5.smethod_56(True, 0) Then
                ' Position, not the number in the name, decides: the first two nodes keep fixed
                ' names, and the third onward may be renamed.
                If node.Index > 1 Then
                    redo = True
                Else
                    redo = False
                End If
            Else
                redo = False
            End If
        Else
            redo = False
        End If
        txtTaskTag.ReadOnly = Not redo
    End Sub
    Private Sub tvTask_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tvTask.KeyUp
        ' Same refresh-on-key scheme as the calendar tree.
        tvTask_AfterSelect(sender, Nothing)
    End Sub
    Private Sub cboStyle_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawItemEventArgs) Handles cboStyle.DrawItem
        e.DrawBackground()
        e.DrawFocusRectangle()
        ' Index 0 draws no image, matching the "EMPTY" key that tvType_AfterSelect maps to item 0;
        ' item n shows "Style" plus n.
        If e.Index > 0 Then
            e.Graphics.DrawImage(frmMain.ImageList1.Images("Style" & e.Index), e.Bounds.Left, e.Bounds.Top)
        End If
    End Sub
End Class
End Namespace
