' Handles main-window menu and ribbon events: it toggles and loads menu items, applies stored mail
' rules, adds the senders of selected mails to a stored list, and lists the contacts linked to a
' task, appointment or note as menu entries. BackgroundWorker_0 checks the machine for optional
' components at startup and counts the ones that are missing. Its completion handler runs on the
' UI thread, shows a notice button and decides which ribbon buttons are visible.
' BackgroundWorker_1 takes a keyword string and starts one sync. Its progress codes become the
' status label text and tooltip, and its completion hides the label and refreshes the view. The
' contact menus are rebuilt on every opening by doContactList, and doContactClick handles their
' clicks by the prefix of each item's Name.
Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter

#Region "主程序"
    Private bool_12 As Boolean

#End Region

#Region "菜单栏相关"
    ''' <summary>
    ''' The new checked state is passed to smethod_87 under the Setting/RecycleConfirm keys, and
    ''' Popup_13 reads the same keys back through smethod_86 each time it opens, so the tick mark
    ''' follows the stored value.
    ''' </summary>
    Private Sub MenuItem_62_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_62.Activate
        MenuItem_62.Checked = Not MenuItem_62.Checked
        WinPIM.Class5.smethod_87("Setting", "RecycleConfirm", MenuItem_62.Checked)
    End Sub
    Private Sub Popup_13_BeforePopup(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_13.BeforePopup
        ' The ribbon strings are loaded only while the caption is still numeric, as in Popup_18,
        ' where a numeric caption is looked up as a string ID. Once the captions are loaded, later
        ' openings skip the load.
        If IsNumeric(MenuItem_62.Text) Then
            WinPIM.Class5.common_0.ResourceLoadRibbonStrings(Popup_13)
        End If
        MenuItem_62.Checked = WinPIM.Class5.smethod_86("Setting", "RecycleConfirm", 1)
    End Sub
    Private Sub MenuItem_66_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_66.Activate
        WinPIM.Class5.dbcontact_0.NewWindow(False, "", "", False, 1, "", "", False)
    End Sub

    Private Sub MenuItem_69_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_69.Activate
        Button_42_Activate(sender, e)
    End Sub

    Private Sub MenuItem_70_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_70.Activate
        bSpecialMode = True
        ' bSpecialMode is True only for the length of this synchronous call, so Button_42_Activate
        ' can tell this entry from MenuItem_69, which calls it with the flag False.
        Button_42_Activate(sender, e)
        bSpecialMode = False
    End Sub

    Private Sub Popup_16_BeforePopup(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_16.BeforePopup
        If IsNumeric(MenuItem_72.Text) Then
            WinPIM.Class5.common_0.ResourceLoadRibbonStrings(sender.Items(0))
        End If
    End Sub
    Private Sub Popup_17_BeforePopup(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_17.BeforePopup
        Dim sMenuName As String = Nothing
        Dim aItem As Divelements.SandRibbon.MenuItem
        Dim aMenu As Divelements.SandRibbon.Menu
        Dim aRuleString() As String
        Dim i As Short
        Dim sRule As String
        ' The rule submenu is rebuilt from scratch on every opening, so rules added or removed in
        ' settings show up without any other refresh.
        aMenu = CType(Popup_17.Items(0), Divelements.SandRibbon.Menu)
        aMenu.Items.Clear()

        '列出所有规则
        i = 1
        ' Rules are read as Rule1, Rule2 and so on until the first empty value, so a gap in the
        ' numbering hides every rule after it.
        Do
            sRule = WinPIM.Class5.smethod_86("Mail", "Rule" & i, "")
            If sRule = "" Then Exit Do
            aRuleString = Split(sRule, vbTab)
            ' A rule needs at least three tab-separated fields to be listed. Shorter rules are
            ' skipped, but i still advances, so each item's Tag stays equal to its stored rule
            ' number.
            If UBound(aRuleString) > 1 Then
                aItem = New Divelements.SandRibbon.MenuItem
                aItem.Text = aRuleString(0)
                aItem.Tag = i
                AddHandler aItem.Activate, AddressOf ApplyRule
                aMenu.Items.Add(aItem)
                WinPIM.Class5.AppendDelimited(sMenuName, i, ",", False)
            End If
            i += 1
        Loop

        ' A nonzero count counts as True. The extra item goes first and carries the comma-joined
        ' list of shown rule numbers as its Tag, so ApplyRule receives either one number or that
        ' list.
        If aMenu.Items.Count Then
            aItem = New Divelements.SandRibbon.MenuItem
            aItem.Text = ResourceStrings.GetString(50152)
            aItem.Tag = sMenuName
            aItem.GroupName = "All"
            AddHandler aItem.Activate, AddressOf ApplyRule
            aMenu.Items.Insert(0, aItem)
        End If
    End Sub
    Private Sub ApplyRule(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim Result As MsgBoxResult
        ' The prompt names the selected mail folder, with StripCount applied to its text, and the
        ' rule runs on that folder's Tag only after the user clicks OK.
        Result = MsgBox(ResourceStrings.FormatString(50153, StripCount(tvMail.SelectedNode.Text), "", ""), MsgBoxStyle.OkCancel)
        If Result = MsgBoxResult.Ok Then
            oMailRules.doRuleProcess(tvMail.SelectedNode.Tag, sender.tag)
        End If
    End Sub
    ''' <summary>
    ''' 再次发送
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub mMailSendAgain_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mMailSendAgain.Click
        If lvMail.FocusedItem Is Nothing Then Exit Sub
        WinPIM.Class5.dbmail_0.Show(lvMail.FocusedItem.Tag, True, "")
    End Sub
    Private Sub MenuItem_73_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_73.Activate
        SetMailList(1)
    End Sub
    ''' <summary>
    ''' iField selects which stored list receives the senders: MenuItem_73 passes 1 and MenuItem_74
    ''' passes 2. Both lists live in record 4 of InfoDB.
    ''' </summary>
    Private Sub SetMailList(ByVal iField As Integer)
        Dim i As Integer
        Dim sSelected As String = Nothing
        Dim bChanged As Boolean = False
        For i = 0 To lvMail.Items.Count - 1
            If lvMail.Items(i).Selected Then
                WinPIM.Class5.AppendDelimited(sSelected, lvMail.Items(i).Tag, ",", False)
            End If
        Next
        If sSelected = "" Then Exit Sub
        WinPIM.Class5.common_0.InfoDB.SetPointer(4)
        ' The stored list is kept wrapped in commas, as ",a,b,". Trimming gives "a,b", and the
        ' wrapping is put back when the list is saved.
        Dim MailList As String = CStr(WinPIM.Class5.common_0.InfoDB.GetField(iField)).Trim(","c)
        '去掉已选择的邮件已在list中的
        sSelected = Replace(Replace(sSelected, "'", "''"), ",", "','")
        Dim MailSender As String = WinPIM.Class5.dbmail_0.Query("select MailFrom from main where ROWID in ('" & sSelected & "')")
        '遍历已选择邮件的邮件地址
        Dim aSenders() As String = Split(MailSender, vbNullChar)
        For i = 0 To aSenders.Length - 1
            Dim UserString As String = WinPIM.Class5.dbmail_0.GetSenderInfo(aSenders(i), 1, ";")
            ' A sender is added only when it is not already a whole entry of the stored list.
            If InStr("," & MailList & ",", "," & UserString & ",") = 0 Then
                WinPIM.Class5.AppendDelimited(MailList, UserString, ",", False)
                bChanged = True
            End If
        Next
        ' The record is written only when at least one new sender was added, so choosing mails
        ' whose senders are all listed already changes nothing.
        If bChanged Then
            WinPIM.Class5.common_0.InfoDB.SetField(iField, "," & MailList & ",")
            WinPIM.Class5.common_0.InfoDB.EditRecord(False, 0, "", Nothing)
        End If
    End Sub

    Private Sub MenuItem_74_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_74.Activate
        SetMailList(2)
    End Sub

#End Region

#Region "新闻快报"

    Private Sub Hyperlink_0_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Hyperlink_0.Activate
        ' The news link opens only while bMagicBoolean is False. Otherwise the click does nothing.
        If Not bMagicBoolean Then
            WinPIM.Class5.smethod_17(sNewsUrl, 0)
        End If
    End Sub
#End Region

#Region "数据消息2"
    Private Sub dbmail_onPrint(ByVal iValue As Integer) Handles DBMail_0.OnPrint
        method_439(13, iValue)
    End Sub

    Private Sub dbMail_StatusChanged(ByVal sValue As String) Handles DBMail_0.StatusTextChanged
        '用于邮件列表显示发送、接收等信息
        If sValue = "" Then
            SetStatusText(ResourceStrings.FormatString(30131, CStr(lvMail.Items.Count), CStr(lvMail.GetNativeMessageResult()), ""))
        Else
            SetStatusText(sValue)
        End If
    End Sub
#End Region

#Region "后台检查apps"

    Private Sub BackgroundWorker_0_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker_0.DoWork
        Dim sValue As String = Nothing
        ' With On Error Resume Next, a failing check does not stop the worker. Execution moves on
        ' to the next statement, so the remaining checks still run.
        On Error Resume Next
        ' HideFunctions defaults to 1, so CBool gives True and bool_12 is False. Only a stored 0
        ' makes bool_12 True, and DisableDIAL then shows both buttons whatever was detected.
        WinPIM.Class5.bool_12 = Not CBool(WinPIM.Class5.smethod_86("Setting", "HideFunctions", 1))
        iMissingComponents = 0
        ' An empty value means the check has never run, so the COM object is created once and the
        ' result is cached as YES or NO. Later starts read the cache, and a cached NO is counted
        ' as missing without checking again.
        Select Case GetSetting("CyveRo", "Setting", "OutlookInstalled", "")
            Case ""
                If CanCreateObject("Outlook.Application") Then
                    SaveSetting("CyveRo", "Setting", "OutlookInstalled", "YES")
                    bOutlookInstalled = True
                Else
                    SaveSetting("CyveRo", "Setting", "OutlookInstalled", "NO")
                    iMissingComponents += 1
                End If
            Case "YES"
                bOutlookInstalled = True
            Case "NO"
                iMissingComponents += 1
        End Select
        Select Case GetSetting("CyveRo", "Setting", "WordInstalled", "")
            Case ""
                If CanCreateObject("Word.Application") Then
                    SaveSetting("CyveRo", "Setting", "WordInstalled", "YES")
                    bWordInstalled = True
                Else
                    SaveSetting("CyveRo", "Setting", "WordInstalled", "NO")
                    iMissingComponents += 1
                End If
            Case "YES"
                bWordInstalled = True
            Case "NO"
                iMissingComponents += 1
        End Select
        ' Unlike the two cached checks above, the dial, fax and serial-port results are checked
        ' again on every start and only written out.
        If WinPIM15.cModem.GetModemList Is Nothing Then
            SaveSetting("CyveRo", "Setting", "CanDial", 0)
            iMissingComponents += 1
        Else
            SaveSetting("CyveRo", "Setting", "CanDial", 1)
            WinPIM.Class5.bool_8 = True
        End If
        If CanCreateObject("FaxComEx.FaxDocument") OrElse CanCreateObject("WinFax.SDKSend") Then
            SaveSetting("CyveRo", "Setting", "CanFax", 1)
            WinPIM.Class5.bool_9 = True
        Else
            SaveSetting("CyveRo", "Setting", "CanFax", 0)
            iMissingComponents += 1
        End If
        If CanSMS() Then
            SaveSetting("CyveRo", "Setting", "CanSMS", 1)
            WinPIM.Class5.bool_10 = True
        Else
            SaveSetting("CyveRo", "Setting", "CanSMS", 0)
            iMissingComponents += 1
        End If
        ' The check counts as passed only when the registry read succeeds and its default value is
        ' not empty. A failed read and an empty value are both counted as missing.
        If WinPIM.Class5.RegQueryString(&H80000001, "Software\Classes\Tencent\shell\open\command", "", sValue) Then
            If sValue = "" Then
                iMissingComponents += 1
            Else
                WinPIM.Class5.bool_11 = True
            End If
        Else
            iMissingComponents += 1
        End If
        ' A first start adds 50 on top of the missing-component count. For example, a first start
        ' with two missing components gives 52, so the notice button always appears on a first
        ' start.
        If bFirstStart Then
            iMissingComponents += 50
        End If
    End Sub

    Private Function CanSMS() As Boolean
        ' Returns True when at least one serial port exists (a modem sits on one).
        Return My.Computer.Ports.SerialPortNames.Count > 0
    End Function

    Private Sub BackgroundWorker_0_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker_0.RunWorkerCompleted
        ' Any nonzero count counts as True, so Button_26 appears with the count in its caption.
        ' With a count of 0, the button keeps whatever visibility it already had.
        If iMissingComponents Then
            Button_26.Text = ResourceStrings.FormatString(33701, CStr(iMissingComponents), "", "")
            Button_26.Visible = True
        End If
        DisableDIAL()
    End Sub
    ''' <summary>
    ''' This runs after the worker finishes so that it sees the flags set in DoWork. Each button
    ''' shows when its component was found or when bool_12 is True.
    ''' </summary>
    Private Sub DisableDIAL()
        Button_22.Visible = bWordInstalled Or WinPIM.Class5.bool_12
        Button_36.Visible = WinPIM.Class5.bool_10 Or WinPIM.Class5.bool_12
    End Sub
#End Region

#Region "RIBBON"
    Private Sub mCreateNote_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mCreateNote.Click
        CreateDbinfo(3)
    End Sub

    Private Sub MenuItem_78_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_78.Activate
        CreateDbinfo(3)
    End Sub

    Private Sub Button_26_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_26.Activate
        ' After Dispose, the next use of the default instance creates a new form, so each click
        ' shows the dialog fresh.
        frmNotEnable.ShowDialog()
        frmNotEnable.Dispose()
    End Sub

    Private Sub Button_48_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_48.Activate
        Sync_Net_CheckClick()
    End Sub
    Private Sub Sync_Net_CheckClick()
        Dim webUser As String = WinPIM.Class5.smethod_86("Setting", "Sync_Net_User", "")
        ' Without a saved user name, the site opens without a query. Otherwise, the name is
        ' URL-encoded into a name parameter so that spaces and symbols pass through intact.
        If webUser = "" Then
            WinPIM.Class5.smethod_17("www.organizer.example", 0)
        Else
            WinPIM.Class5.smethod_17("www.organizer.example?name=" & System.Web.HttpUtility.UrlEncode(webUser), 0)
        End If
    End Sub

    Private Sub Button_49_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_49.Activate
        ' RunWorkerAsync throws when the worker is already running, so a click during a sync is
        ' ignored rather than queued.
        If Not Me.BackgroundWorker_1.IsBusy Then
            Me.BackgroundWorker_1.RunWorkerAsync("web")
        End If
    End Sub


    Private Sub MenuItem_79_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_79.Activate
        CSyncNet_0.ShowOptions()
    End Sub

    Private Sub Popup_18_BeforePopup(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_18.BeforePopup
        ' The caption holds a numeric string ID until the first opening replaces it with the
        ' resolved text. After that, IsNumeric fails and the lookup is skipped.
        If IsNumeric(MenuItem_79.Text) Then
            MenuItem_79.Text = ResourceStrings.GetString(CInt(MenuItem_79.Text))
        End If

    End Sub

    ''' <summary>
    ''' The argument is a keyword string. "web" and "cloud" are exclusive and are tested first.
    ''' "outlook" and "folder" may both run in one call: the folder sync then starts at the end of
    ''' the Outlook sync (Class14_0_ProgressChanged). Only the matched keyword is removed, and any
    ''' other text is passed on unchanged.
    ''' </summary>
    Private Sub BackgroundWorker_1_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker_1.DoWork
        ' This returns without setting Cancel, so RunWorkerCompleted still hides the label and
        ' refreshes as if a sync had finished.
        If bFirstStart Then Exit Sub
        ' Cancellation is checked only once, before any sync starts. A cancelled run leaves
        ' Label_2 as it was, because RunWorkerCompleted exits early.
        If BackgroundWorker_1.CancellationPending Then
            e.Cancel = True
            Exit Sub
        End If
        ' For example, "outlookfolder" matches outlook and calls RunSync(1, "folder"). Replace
        ' removes every occurrence of the keyword, not only the first.
        Dim sTaskCmd As String = CStr(e.Argument)
        If InStr(sTaskCmd, "web") Then
            CSyncNet_0.Start(Replace(sTaskCmd, "web", ""))
        ElseIf InStr(sTaskCmd, "cloud") Then
            GClass2_0.StartSync(Replace(sTaskCmd, "cloud", ""))
        Else
            If InStr(sTaskCmd, "outlook") Then
                Class14_0.RunSync(1, Replace(sTaskCmd, "outlook", ""))
            ElseIf InStr(sTaskCmd, "folder") Then
                CFolderSync_0.StartSync(Replace(sTaskCmd, "folder", ""))
            End If
        End If
    End Sub

    Private Sub BackgroundWorker_1_ProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles BackgroundWorker_1.ProgressChanged
        Dim sDisplayText As String = Nothing
        ' The tens digit picks the prefix: 1 to 3 use string 30091, 11 to 13 are fixed service
        ' names, 21 to 24 use the Outlook prefix, and 31 to 35 use string 20724. The units digit
        ' picks a shared suffix string. Any other code leaves the text empty, but the label is
        ' still updated.
        Select Case e.ProgressPercentage
            Case 1
                sDisplayText = ResourceStrings.GetString(30091) & " " & ResourceStrings.GetString(30110)
            Case 2
                sDisplayText = ResourceStrings.GetString(30091) & " " & ResourceStrings.GetString(30111)
            Case 3
                sDisplayText = ResourceStrings.GetString(30091) & " " & ResourceStrings.GetString(30115)
            Case 11
                sDisplayText = "Yahoo"
            Case 12
                sDisplayText = "iCloud"
            Case 13
                sDisplayText = "Google"
            Case 21
                sDisplayText = "Outlook " & ResourceStrings.GetString(30110)
            Case 22
                sDisplayText = "Outlook " & ResourceStrings.GetString(30111)
            Case 23
                sDisplayText = "Outlook " & ResourceStrings.GetString(30115)
            Case 24
                sDisplayText = "Outlook " & ResourceStrings.GetString(30117)
            Case 31
                sDisplayText = ResourceStrings.GetString(20724) & " " & ResourceStrings.GetString(30110)
            Case 32
                sDisplayText = ResourceStrings.GetString(20724) & " " & ResourceStrings.GetString(30111)
            Case 33
                sDisplayText = ResourceStrings.GetString(20724) & " " & ResourceStrings.GetString(30115)
            Case 34
                sDisplayText = ResourceStrings.GetString(20724) & " " & ResourceStrings.GetString(30117)
            Case 35
                sDisplayText = ResourceStrings.GetString(20724) & " " & ResourceStrings.GetString(10414)


        End Select
        Label_2.Text = ResourceStrings.FormatString(45003, sDisplayText, "", "")
        ' The worker's UserState, converted with CStr, becomes the tooltip body, so each report
        ' can carry detail text beside the short label.
        Label_2.ToolTip = New Divelements.SandRibbon.SuperToolTip(ResourceStrings.GetString(22650), CStr(e.UserState), My.Resources.Sync16, False)
        If Not Me.Label_2.Visible Then Me.Label_2.Visible = True

    End Sub

    Private Sub BackgroundWorker_1_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorker_1.RunWorkerCompleted
        ' A cancelled run leaves the label and the view untouched.
        If e.Cancelled Then Exit Sub
        Label_2.Visible = False
        ' The label is hidden in every view, but the refresh through method_203 is skipped while
        ' view 13 is current.
        If WinPIM.Class5.CurrentView = 13 Then Exit Sub
        method_203()
    End Sub

#End Region

    Private Sub mNoteSend_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mNoteSend.Click
        ForwardNote(sender, e)
    End Sub

    Private Sub mnuTaskContacts_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTaskContacts.DropDownOpening
        Dim iContectUID As Integer
        ' In view 9, the focused task supplies the UID. With no focused task, the menu is rebuilt
        ' from an empty list. From any other view, the UID stored in int_12 is used.
        If WinPIM.Class5.CurrentView = 9 Then
            If lvTask.FocusedItem Is Nothing Then
                doContactList(mnuTaskContacts, "")
                Exit Sub
            End If
            iContectUID = lvTask.FocusedItem.Tag
        Else
            iContectUID = int_12
        End If
        WinPIM.Class5.dbtask_0.GetBuffer(iContectUID)
        ' Field 8 of the task buffer holds the comma-separated UIDs of the linked contacts that
        ' doContactList expects.
        Dim sValues As String = WinPIM.Class5.dbtask_0.GetBufferField(8)
        doContactList(mnuTaskContacts, sValues)
    End Sub
    Private Sub doContactClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The handler branches on the Name prefixes set in doContactList. For open items the Tag
        ' is a ROWID, for mailto items it is an address string, and for the third kind it is the
        ' value of the contact's sixth column.
        If sender.Name Like "open*" Then
            WinPIM.Class5.dbcontact_0.Show(sender.tag, False, "", "")
        End If
        If sender.Name Like "mailto*" Then
            WinPIM.Class5.smethod_17(sender.tag, 1)
        End If
        If sender.name Like "qq*" Then
            WinPIM.Class5.smethod_17("tencent://message/?uin=" & sender.tag, 0)
        End If
    End Sub
    ''' <summary>
    ''' 将作为参数传入的联系人列表显示在指定的菜单中，参数sUidList是联系人的UID列表
    ''' </summary>
    ''' <param name="mnuParent"></param>
    ''' <param name="sUidList">以逗号分隔的联系人列表</param>
    ''' <remarks>
    ''' 只保留第一项
    ''' </remarks>
    Private Sub doContactList(ByVal mnuParent As ToolStripMenuItem, ByVal sUidList As String)
        Dim iIndex As Integer
        ' The loop deletes from the end down to index 1, so indexes stay valid during removal and
        ' item 0, the send-all entry, survives every rebuild.
        For iIndex = mnuParent.DropDownItems.Count - 1 To 1 Step -1
            mnuParent.DropDownItems.RemoveAt(iIndex)
        Next

        Dim sContactsName() As String
        Dim sContactName As String
        Dim aMailItem As ToolStripItem
        Dim iSerial As Integer
        Dim aString As String
        Dim sAllEmail As String = Nothing

        Dim bHasEmail As Boolean = False
        Dim sEmail As String

        ' Rows come back separated by null characters, with fields split by Chr(1) in the column
        ' order of this query. The UID list is quoted the same way as in SetMailList.
        aString = WinPIM.Class5.dbcontact_0.Query("select ROWID,FullName,CompanyName,EMailAddress,Email2Address,QQ from [main] where UID in ('" & Replace(Replace(sUidList, "'", "''"), ",", "','") & "')")
        ' With no matching contacts, item 0 is hidden and its Tag cleared.
        If aString = "" Then
            mnuParent.DropDownItems.Item(0).Visible = False
            mnuParent.DropDownItems.Item(0).Tag = ""
            Exit Sub
        End If

        Dim sContacts() As String = Split(aString, vbNullChar)
        For iSerial = 0 To UBound(sContacts)
            sContactsName = Split(sContacts(iSerial), Chr(1))
            sContactName = WinPIM.Class5.contactModule.ComposeDisplayName(sContactsName(1), sContactsName(2))
            aMailItem = mnuParent.DropDownItems.Add(ResourceStrings.FormatString(30430, sContactName, "", ""))
            ' The item names carry a prefix plus the ROWID, which is what doContactClick branches
            ' on. The open item's Tag is the ROWID that dbcontact_0.Show receives.
            aMailItem.Name = "open" & sContactsName(0)
            aMailItem.Tag = sContactsName(0)
            AddHandler aMailItem.Click, AddressOf doContactClick
            ' The empty Then branches here and below act as "if not empty". A mail item is added
            ' only when the contact has at least one of its two addresses.
            If sContactsName(3) = "" And sContactsName(4) = "" Then
            Else
                aMailItem = mnuParent.DropDownItems.Add(ResourceStrings.FormatString(30431, sContactName, "", ""))
                aMailItem.Name = "mailto" & sContactsName(0)
                sEmail = ""
                AddHandler aMailItem.Click, AddressOf doContactClick
                If sContactsName(3) = "" Then
                Else
                    ' For example, a contact named Ann with both addresses set gets the Tag "Ann
                    ' <a@x>,Ann <b@x>".
                    sEmail = sContactName & " <" & sContactsName(3) & ">"
                End If
                If sContactsName(4) = "" Then
                Else
                    If sEmail = "" Then
                    Else
                        sEmail = sEmail & ","
                    End If
                    sEmail = sEmail & sContactName & " <" & sContactsName(4) & ">"
                End If
                aMailItem.Tag = sEmail
                ' bHasEmail turns True only when a later contact's addresses are appended to a
                ' non-empty sAllEmail. So the send-all entry shows only when two or more listed
                ' contacts have email.
                If sAllEmail = "" Then
                Else
                    sAllEmail = sAllEmail & ","
                    bHasEmail = True
                End If
                sAllEmail = sAllEmail & sEmail

            End If
            If sContactsName(5) = "" Then
            Else
                aMailItem = mnuParent.DropDownItems.Add(ResourceStrings.FormatString(30432, sContactName, "", ""))
                aMailItem.Name = "qq" & sContactsName(0)
                aMailItem.Tag = sContactsName(5)
                AddHandler aMailItem.Click, AddressOf doContactClick
            End If

        Next
        ' Item 0's Tag holds every collected address, and the SendAll handlers pass it to
        ' smethod_17 with the same second argument that mailto items use.
        mnuParent.DropDownItems.Item(0).Visible = bHasEmail
        mnuParent.DropDownItems.Item(0).Tag = sAllEmail
    End Sub

    Private Sub mnuTaskContactsSendAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTaskContactsSendAll.Click
        WinPIM.Class5.smethod_17(sender.tag, 1)
    End Sub

    Private Sub mnuTimeContacts_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTimeContacts.DropDownOpening
        ' An appointment keeps its linked contact UIDs in buffer field 9, read for the record
        ' whose ID is held in int_9.
        WinPIM.Class5.dbappointment_0.GetBuffer(int_9)
        doContactList(mnuTimeContacts, WinPIM.Class5.dbappointment_0.GetBufferField(9))
    End Sub

    Private Sub mnuTimeContactsSendAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuTimeContactsSendAll.Click
        WinPIM.Class5.smethod_17(sender.tag, 1)
    End Sub

    Private Sub mNoteContactsSendAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mNoteContactsSendAll.Click
        WinPIM.Class5.smethod_17(sender.tag, 1)
    End Sub

    Private Sub mNoteContacts_DropDownOpening(ByVal sender As Object, ByVal e As System.EventArgs) Handles mNoteContacts.DropDownOpening
        Dim iDBID As Integer
        ' In view 11, the note ID is parsed from the focused list item's Name. From any other
        ' view, the ID held in int_15 is used instead.
        If WinPIM.Class5.CurrentView = 11 Then
            WinPIM.Class5.ParseItemId(lvInfo.FocusedItem.Name, iDBID)
        Else
            iDBID = int_15

        End If
        ' SetPointer takes the ID as a string here, and field 22 of that note supplies the
        ' comma-separated contact UIDs.
        WinPIM.Class5.dbnote_0.SetPointer(CStr(iDBID))
        doContactList(mNoteContacts, WinPIM.Class5.dbnote_0.GetField(22))
    End Sub
End Class
End Namespace
