' Handles the main form's ribbon and menu events for mail rules, sender lists, update checks and
' sync, plus the contact submenus of tasks, appointments and notes. The rule popup is rebuilt from
' numbered settings, and the chosen rule is applied to the selected mail folder. Sync runs on
' SyncWorker: OnSyncDoWork reads the request string to pick the engine. OnSyncProgressChanged maps
' numeric progress codes to status text. OnSyncRunCompleted uses the flags that OnSyncDoWork reset
' to decide whether the current view refreshes. The task, appointment and note menus all go
' through PopulateContactMenu, which keeps the first dropdown item as an "all addresses" entry.
Imports System.Windows.Forms
Imports Divelements.SandRibbon
Imports System.Threading
Imports System.Web
Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices
Imports System.Data.SQLite
Imports WinPIM16.cSyncNet16
Imports WinPIM16.cCommonDialog
Imports WinPIM16.cRichTextBox
Imports WinPIM16
Imports Rebex.Mail
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json

Namespace WinPIM
Partial Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter

#Region "変数定義"

    ''' <summary>
    ''' Reset to False at the start of each sync request that gets past the shutdown and
    ''' cancellation checks in OnSyncDoWork.
    ''' </summary>
    Private _webSyncSkipped As Boolean
    ''' <summary>
    ''' When True as the update check finishes, OnSyncCompleted shows a warning box.
    ''' </summary>
    Private _syncFailed As Boolean

#End Region

    ''' <summary>
    ''' Reads settings Mail/Rule1, Rule2, … until the first empty value, so a missing number ends
    ''' the scan. An entry needs at least three tab-separated fields (UBound &gt; 1) to become an
    ''' item, and its Tag is the rule number. Example: Rule1 "A&lt;tab&gt;x&lt;tab&gt;y" is added,
    ''' Rule2 "B&lt;tab&gt;x" is skipped but the count still advances, and an empty Rule3 stops the
    ''' scan, leaving AllProfileNo as "1".
    ''' </summary>
    Private Sub BuildRuleMenu(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles ArchivePopup.BeforePopup
        Dim xWidgets As Divelements.SandRibbon.Menu = ArchivePopup.Items(0)
        ' Runs on every popup, so clearing first keeps items and their handlers from being added
        ' twice.
        xWidgets.Items.Clear()

        Dim xno As Short
        Dim xWidgetsName As String
        Dim AllProfileNo As String
        xno = 1
        Do While True
            xWidgetsName = AppState.ReadSetting("Mail", "Rule" & xno, "")
            If xWidgetsName = "" Then Exit Do
            Dim Widgets() As String = Split(xWidgetsName, vbTab)
            If UBound(Widgets) > 1 Then
                Dim renameItem As New Divelements.SandRibbon.MenuItem
                renameItem.Text = Widgets(0)
                renameItem.Tag = xno
                AddHandler renameItem.Activate, AddressOf OnRuleActivated
                xWidgets.Items.Add(renameItem)
                AppState.AppendToList(AllProfileNo, xno, ",", False)
            End If
            xno = xno + 1
        Loop
        ' With no usable rules, the "All" entry is not added either.
        If xWidgets.Items.Count = 0 Then Exit Sub

        Dim allItems As New Divelements.SandRibbon.MenuItem
        allItems.Text = ResourceStrings.GetText(50152)
        allItems.Tag = AllProfileNo
        allItems.GroupName = "All"
        AddHandler allItems.Activate, AddressOf OnRuleActivated
        xWidgets.Items.Insert(0, allItems)

    End Sub

    ''' <summary>
    ''' The sender's Tag is either one rule number or, for the "All" item, the comma list of all
    ''' rule numbers. Both go to ApplyToFolder unchanged, after the user confirms a message naming
    ''' the selected folder with its group suffix stripped.
    ''' </summary>
    Private Sub OnRuleActivated(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim folderId As Integer
        Dim ProfileName As String
        If MsgBox(ResourceStrings.FormatText(50153, StripGroupSuffix(tvMail.SelectedNode.Text), "", ""), MsgBoxStyle.OkCancel) = vbOK Then
            folderId = tvMail.SelectedNode.Tag
            ProfileName = sender.tag
            AppState.MailRules.ApplyToFolder(folderId, ProfileName)
        End If
    End Sub

    ''' <summary>
    ''' Opens the focused message by the row id held in its Tag, and does nothing when no row has
    ''' focus.
    ''' </summary>
    Private Sub OnMailDoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles OpenMailMenuItem.Click
        If lvMail.FocusedItem Is Nothing Then Exit Sub
        AppState.MailDb.Show(lvMail.FocusedItem.Tag, True, "")
    End Sub

    ''' <summary>
    ''' The two add-sender handlers differ only in the option field index: 1 here and 2 in
    ''' OnAddSenderTwoClick.
    ''' </summary>
    Private Sub OnAddSenderOneClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSenderOneMenuItem.Activate
        AddSelectedSenders(1)
    End Sub

    '優先度候補を選択
    Private Sub AddSelectedSenders(ByVal fieldIndex As Integer)
        ' Gathers the Tags of the selected list rows and queries their MailFrom values. Each value
        ' is turned into a sender string with GetSenderInfo. New senders are added to the comma
        ' list in field fieldIndex of option record 4.
        Dim xListItemNo As Integer
        Dim oldAddress As String
        Dim xColumnsNo As Integer
        Dim Address() As String
        Dim xNewsender As String
        Dim isUpdated As Boolean

        Dim aa As String = ""
        For xListItemNo = 0 To lvMail.Items.Count - 1
            If lvMail.Items(xListItemNo).Selected Then
                AppState.AppendToList(aa, lvMail.Items(xListItemNo).Tag, ",", False)
            End If
        Next
        If aa = "" Then Exit Sub

        ' The pointer must be on record 4 before GetField, so that the read and the later SetField
        ' and EditRecord act on the same record.
        AppState.OptionDb.SetPointer(4)
        ' The stored value is wrapped in commas, and trimming here lets the membership test below
        ' add its own delimiters.
        oldAddress = CStr(AppState.OptionDb.GetField(fieldIndex)).Trim(","c)

        ' Doubles single quotes, then turns "12,15" into "12','15", so the quotes in the SQL
        ' produce in ('12','15').
        aa = Replace(Replace(aa, "'", "''"), ",", "','")
        Dim xReturn As String
        xReturn = AppState.MailDb.Query("select MailFrom from main where ROWID in ('" & aa & "')")
        ' The query returns one value per row, separated by Chr(0).
        Address = Split(xReturn, Chr(0))
        For xColumnsNo = 0 To Address.Length - 1
            xNewsender = AppState.MailDb.GetSenderInfo(Address(xColumnsNo), 1, ";")
            ' Entries are compared whole, so a sender already in the list is skipped. Because
            ' oldAddress grows inside the loop, repeats within one selection are added only once.
            If InStr("," & oldAddress & ",", "," & xNewsender & ",") Then
            Else
                AppState.AppendToList(oldAddress, xNewsender, ",", False)
                isUpdated = True
            End If
        Next

        ' The record is written only when at least one sender was added.
        If isUpdated Then
            ' Stores the list wrapped again, so "a,b" is saved as ",a,b,".
            AppState.OptionDb.SetField(fieldIndex, "," & oldAddress & ",")
            AppState.OptionDb.EditRecord(False, 0, "", Nothing)
        End If
    End Sub

    Private Sub OnAddSenderTwoClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AddSenderTwoMenuItem.Activate
        AddSelectedSenders(2)
    End Sub

    Private Sub OnOpenWebClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OpenWebMenuItem.Activate
        ' Only unregistered copies open the purchase link; for registered copies the item does
        ' nothing.
        If AppState.IsRegistered = False Then
            AppState.OpenLink(AppState.PurchaseUrl, 0)
        End If
    End Sub

    ''' <summary>
    ''' The viewer's print event opens the WorkHours form in edit mode 13 for the given record.
    ''' </summary>
    Private Sub OpenEditFormForId(ByVal recordId As Integer) Handles ViewerControl.OnPrint
        ShowEditForm(13, recordId)
    End Sub

    Private Sub ShowEditForm(ByVal mode As Short, ByVal recordId As Integer)
        ' With On Error Resume Next, a failure in any step moves on to the next one, so Dispose
        ' still runs if ShowDialog fails. Disposing the My.Forms default instance means the next
        ' access builds a fresh form.
        On Error Resume Next
        AppState.EditMode = mode
        My.Forms.WorkHours.RecordId = recordId
        My.Forms.WorkHours.ShowDialog()
        My.Forms.WorkHours.Dispose()
    End Sub

    Private Sub ReportSyncStatus(ByVal statusText As String) Handles ViewerControl.StatusTextChanged
        ' An empty status text falls back to a formatted summary of the current list's item count
        ' and GetNativeMessageResult.
        If statusText = "" Then
            SetTruncatedText(ResourceStrings.FormatText(30131, AppState.CurrentList.Items.Count, AppState.CurrentList.GetNativeMessageResult(), ""))
        Else
            SetTruncatedText(statusText)
        End If
    End Sub

    ''' <summary>
    ''' Asks WMI for Win32_POTSModem instances and returns True if there are any. Otherwise it
    ''' returns True if at least one serial port name exists, and False only when both are absent.
    ''' </summary>
    Private Function HasModem() As Boolean
        Dim wmiService As Object
        Dim modems As Object
        wmiService = GetObject("winmgmts:{impersonationLevel=impersonate}")
        modems = wmiService.InstancesOf("Win32_POTSModem")
        If modems.Count = 0 Then
            If My.Computer.Ports.SerialPortNames.Count > 0 Then
                Return True
            End If
        Else
            Return True
        End If
        modems = Nothing
        Return False
    End Function

    Private Sub OnSyncCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles UpdateCheckWorker.RunWorkerCompleted
        ' A non-zero UpdateCount converts to True, and the button shows the count.
        If AppState.UpdateCount Then
            RefreshButton.Text = ResourceStrings.FormatText(33701, AppState.UpdateCount, "", "")
            RefreshButton.Visible = True
        End If

        UpdateButtonVisibility()

        If _syncFailed Then
            MsgBox(AppState.MhtBuilder.ResourceGetString(60024), MsgBoxStyle.Exclamation)
        End If
    End Sub

    Private Sub UpdateButtonVisibility()
        ' The cloud button appears if either Outlook or cloud sync is enabled. The Chinese button
        ' appears only for the "chs" and "cht" language codes.
        CloudButton.Visible = AppState.OutlookEnabled Or AppState.CloudEnabled
        ChineseButton.Visible = (AppState.LanguageCode = "chs") Or (AppState.LanguageCode = "cht")
    End Sub

    ''' <summary>
    ''' The button and the refresh menu item both call OpenSelectedItems with the same argument, 3.
    ''' </summary>
    Private Sub OnSyncTriggerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SyncTriggerButton.Click
        OpenSelectedItems(3)
    End Sub

    Private Sub OnSyncRefreshClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SyncRefreshMenuItem.Activate
        OpenSelectedItems(3)
    End Sub

    Private Sub OnOptionsClick2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButton.Activate
        ' The update dialog is modal and disposed on close, so each click gets a new instance.
        My.Forms.UpdateDialog.ShowDialog()
        My.Forms.UpdateDialog.Dispose()
    End Sub

    Private Sub OnWebsiteClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles WebsiteMenuItem.Activate
        OpenWebsite()
    End Sub

    Private Sub OpenWebsite()

        Dim userName As String
        ' A stored sync user name is URL-encoded into the name parameter so that spaces and
        ' symbols survive. Without a name, the plain site opens.
        userName = AppState.ReadSetting("Setting", "Sync_Net_User", "")
        If userName = "" Then
            AppState.OpenLink("www.organizer-site.example", 0)
        Else
            AppState.OpenLink("www.organizer-site.example?name=" & HttpUtility.UrlEncode(userName), 0)
        End If
    End Sub

    Private Sub OnStartWorkerClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles StartWorkerMenuItem.Activate
        ' RunWorkerAsync throws InvalidOperationException while the worker is running, so a click
        ' during a sync is ignored. The "web" argument routes the run to NetSync.
        If SyncWorker.IsBusy = False Then
            SyncWorker.RunWorkerAsync("web")
        End If
    End Sub

    Private Sub OnNetSyncOptionsClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LabelMenuItem.Activate
        NetSync.ShowOptions()
    End Sub

    Private Sub LocalizeMenuText(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles SyncPopup.BeforePopup
        ' The item text holds a resource number until the first popup. After translation it is no
        ' longer numeric, so the lookup happens once.
        If IsNumeric(LabelMenuItem.Text) Then
            LabelMenuItem.Text = ResourceStrings.GetText(LabelMenuItem.Text)
        End If
    End Sub

#Region "BackgroundWorker"
    '*****************************************
    '*****************************************
    '           SYNC MAIN THREAD
    '*****************************************
    '*****************************************

    Private _folderSyncNeeded As Boolean
    Private _taskSyncNeeded As Boolean

    ''' <summary>
    ''' Runs on the worker thread. The flags are cleared before the shutdown and cancellation
    ''' checks, so even an aborted run starts clean. A request containing "web" goes only to
    ''' NetSync. Otherwise "cloud" goes only to CloudSync. Failing both, "outlook" and "folder" can
    ''' both run, Outlook first, each receiving the string with only its own keyword removed. For
    ''' example, "outlookfolder" calls RunSync(1, "folder") and then
    ''' FolderSync.StartSync("outlook").
    ''' </summary>
    Private Sub OnSyncDoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles SyncWorker.DoWork
        ' Stays True for the whole run until OnSyncRunCompleted clears it.
        _deferCalls = True
        _callDeferred = False
        _folderSyncNeeded = False
        _taskSyncNeeded = False
        _hasPendingUpdate = False

        If AppState.ShuttingDown Then Exit Sub

        If SyncWorker.CancellationPending = True Then
            ' Setting e.Cancel makes the completed handler see Cancelled and skip the refreshes.
            e.Cancel = True
            Exit Sub
        End If

        _webSyncSkipped = False
        Dim xRequest As String = e.Argument
        If InStr(xRequest, "web") = 0 Then
            If InStr(xRequest, "cloud") Then
                CloudSync.StartSync(Replace(xRequest, "cloud", ""))
            Else
                If InStr(xRequest, "outlook") Then
                    OutlookSync.RunSync(1, Replace(xRequest, "outlook", ""))
                End If
                If InStr(xRequest, "folder") Then
                    FolderSync.StartSync(Replace(xRequest, "folder", ""))
                End If
            End If
        Else
            NetSync.Start(Replace(xRequest, "web", ""))
        End If

    End Sub

    Private Sub OnSyncProgressChanged(ByVal sender As Object, ByVal e As System.ComponentModel.ProgressChangedEventArgs) Handles SyncWorker.ProgressChanged
        ' Progress -1 is not a stage: it shows a notice carrying the UserState message, and the
        ' status label is left unchanged.
        If e.ProgressPercentage = -1 Then
            AppState.ShowNotice(ResourceStrings.GetText(32311), e.UserState)
            Exit Sub
        End If

        Dim xAction As String
        ' Codes 1-3 are general stages, 11-13 are named services, 21-24 are Outlook stages and
        ' 31-35 use resource 20724 as a prefix. Any other code leaves xAction unassigned.
        Select Case e.ProgressPercentage
            Case 1
                xAction = ResourceStrings.GetText(30091) & " " & ResourceStrings.GetText(30110)
            Case 2
                xAction = ResourceStrings.GetText(30091) & " " & ResourceStrings.GetText(30111)
            Case 3
                xAction = ResourceStrings.GetText(30091) & " " & ResourceStrings.GetText(30115)
            Case 11
                xAction = "Yahoo"
            Case 12
                xAction = "iCloud"
            Case 13
                xAction = "Google"
            Case 21
                xAction = "Outlook " & ResourceStrings.GetText(30110)
            Case 22
                xAction = "Outlook " & ResourceStrings.GetText(30111)
            Case 23
                xAction = "Outlook " & ResourceStrings.GetText(30115)
            Case 24
                xAction = "Outlook " & ResourceStrings.GetText(30117)

            Case 31
                xAction = ResourceStrings.GetText(20724) & " " & ResourceStrings.GetText(30110)
            Case 32
                xAction = ResourceStrings.GetText(20724) & " " & ResourceStrings.GetText(30111)
            Case 33
                xAction = ResourceStrings.GetText(20724) & " " & ResourceStrings.GetText(30115)
            Case 34
                xAction = ResourceStrings.GetText(20724) & " " & ResourceStrings.GetText(30117)
            Case 35
                xAction = ResourceStrings.GetText(20724) & " " & ResourceStrings.GetText(10414)
        End Select

        SyncStatusLabel.Text = ResourceStrings.FormatText(45003, xAction, "", "")
        ' The tooltip carries the detail text passed in UserState.
        SyncStatusLabel.ToolTip = New SuperToolTip(ResourceStrings.GetText(22650), e.UserState, My.Resources.Sync16, False)
        If SyncStatusLabel.Visible = False Then SyncStatusLabel.Visible = True
    End Sub

    Private Sub OnSyncRunCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles SyncWorker.RunWorkerCompleted
        ' Cleared even for a cancelled run. A cancelled run, however, leaves the status label
        ' visible and skips every refresh.
        _deferCalls = False
        If e.Cancelled = False Then
            SyncStatusLabel.Visible = False
        Else
            Exit Sub
        End If
        ' Each flag refreshes only when its own view is shown: views below 7, 7, 9 and 11. These
        ' conditions cannot overlap, so one completion refreshes at most once.
        If _callDeferred And AppState.CurrentView < 7 Then
            RefreshCurrentView()
        End If
        If _folderSyncNeeded And AppState.CurrentView = 7 Then
            RefreshCurrentView()
        End If
        If _taskSyncNeeded And AppState.CurrentView = 9 Then
            RefreshCurrentView()
        End If
        If _hasPendingUpdate And AppState.CurrentView = 11 Then
            RefreshCurrentView()
        End If
    End Sub
#End Region

#Region "Task"
    Private Sub OnForwardClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ForwardMenuItem.Click
        ForwardNote(sender, e)
    End Sub

    Private Sub OnTaskMenuClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles TaskMenuItem.DropDownOpening
        Dim tid As Integer
        ' In view 9 the focused task row supplies the id; other views use the cached id. With no
        ' focused task, the menu is rebuilt from an empty UID list.
        If AppState.CurrentView = 9 Then
            If lvTask.FocusedItem Is Nothing Then
                PopulateContactMenu(TaskMenuItem, "")
                Exit Sub
            End If
            tid = lvTask.FocusedItem.Tag
        Else
            tid = _cachedThirdId
        End If
        AppState.TaskDb.LoadRecord(tid)
        PopulateContactMenu(TaskMenuItem, AppState.TaskDb.GetValue(DBTask.TaskFields.ContactUID))
    End Sub

    Private Sub OnContactMenuClick(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Dispatches on the Name prefixes set in PopulateContactMenu. Tag holds the contact ROWID
        ' for "open", the address list for "mailto" and the stored QQ value for "qq".
        If sender.Name Like "open*" Then
            AppState.ContactDb.Show(sender.tag, False, "", "")
        End If
        If sender.Name Like "mailto*" Then
            AppState.OpenLink(sender.tag, 1)
        End If
        If sender.name Like "qq*" Then
            AppState.OpenLink("tencent://message/?uin=" & sender.tag, 0)
        End If
    End Sub

    Private Sub PopulateContactMenu(ByVal menuItem As System.Windows.Forms.ToolStripMenuItem, ByVal contactUids As String)
        ' Everything after item 0 is removed on each opening, so item 0 stays as the
        ' combined-address entry.
        While menuItem.DropDownItems.Count > 1
            menuItem.DropDownItems.RemoveAt(menuItem.DropDownItems.Count - 1)
        End While

        Dim hasMultiple As Boolean = False
        Dim displayName As String
        Dim rowIndex As Integer
        Dim cArrayColumn() As String
        Dim allAddresses As String

        Dim cMenuName As String
        Dim iLinks As String
        Dim xAddress As String()

        ' Rows are separated by Chr(0) and columns by Chr(1), in the order ROWID, FullName,
        ' CompanyName, EMailAddress, Email2Address, QQ.
        iLinks = AppState.ContactDb.Query("select ROWID,FullName,CompanyName,EMailAddress,Email2Address,QQ from [main] where UID in ('" & Replace(Replace(contactUids, "'", "''"), ",", "','") & "')")
        ' With no matching contacts, item 0 is hidden and its Tag cleared.
        If iLinks = "" Then
            menuItem.DropDownItems(0).Visible = False
            menuItem.DropDownItems(0).Tag = ""
            Exit Sub
        End If
        xAddress = Split(iLinks, Chr(0))
        For rowIndex = 0 To UBound(xAddress)
            cArrayColumn = Split(xAddress(rowIndex), Chr(1))
            ' The display name is built from FullName and CompanyName by FormatName.
            displayName = AppState.NameFormatter.FormatName(cArrayColumn(1), cArrayColumn(2))
            Dim newSubItem2 As ToolStripItem = menuItem.DropDownItems.Add(ResourceStrings.FormatText(30430, displayName, "", ""))
            newSubItem2.Name = "open" & cArrayColumn(0)
            newSubItem2.Tag = cArrayColumn(0)
            AddHandler newSubItem2.Click, AddressOf OnContactMenuClick

            If cArrayColumn(3) <> "" Or cArrayColumn(4) <> "" Then
                newSubItem2 = menuItem.DropDownItems.Add(ResourceStrings.FormatText(30431, displayName, "", ""))
                newSubItem2.Name = "mailto" & cArrayColumn(0)
                cMenuName = ""
                AddHandler newSubItem2.Click, AddressOf OnContactMenuClick
                ' A contact with both addresses gets a Tag such as "Ann <a@x>,Ann <b@x>".
                If cArrayColumn(3) <> "" Then cMenuName = (displayName & " <" & cArrayColumn(3) & ">")
                If cArrayColumn(4) <> "" Then
                    If cMenuName = "" Then Else cMenuName = cMenuName & ","
                    cMenuName = cMenuName & displayName & " <" & cArrayColumn(4) & ">"
                End If
                newSubItem2.Tag = cMenuName
                ' The single-line Else covers both statements after it, so hasMultiple becomes
                ' True only when a second contact with addresses is appended. For example,
                ' contacts A (one address) and B (two) give "A <a>,B <b1>,B <b2>" and show item 0.
                ' One contact with two addresses leaves item 0 hidden.
                If allAddresses = "" Then Else allAddresses = allAddresses & "," : hasMultiple = True
                allAddresses = allAddresses & cMenuName
            End If

            If cArrayColumn(5) <> "" Then
                newSubItem2 = menuItem.DropDownItems.Add(ResourceStrings.FormatText(30432, displayName, "", ""))
                newSubItem2.Name = "qq" & cArrayColumn(0)
                newSubItem2.Tag = cArrayColumn(5)
                AddHandler newSubItem2.Click, AddressOf OnContactMenuClick
            End If
        Next
        menuItem.DropDownItems(0).Visible = hasMultiple
        menuItem.DropDownItems(0).Tag = allAddresses
    End Sub

    Private Sub OnTagLinkClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TaskLinkMenuItem.Click
        ' Opens the item's Tag with mode 1, the same mode used for the mailto entries.
        AppState.OpenLink(sender.tag, 1)
    End Sub

#End Region

#Region "Schedule"
    Private Sub RefreshAppointmentMenu(ByVal sender As Object, ByVal e As System.EventArgs) Handles AppointmentMenuItem.DropDownOpening
        ' Loads the selected appointment into the buffer first, so the ContactUID read below comes
        ' from that appointment.
        AppState.AppointmentDb.GetBuffer(_selectedAppointmentId)
        PopulateContactMenu(AppointmentMenuItem, AppState.AppointmentDb.GetBufferField(DBAppointment.AppointmentFields.ContactUID))
    End Sub

    Private Sub OnTagLinkAltClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AppointmentLinkMenuItem.Click
        AppState.OpenLink(sender.tag, 1)
    End Sub
#End Region

#Region "Note"
    Private Sub OnTagUrlClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoteLinkMenuItem.Click
        AppState.OpenLink(sender.tag, 1)
    End Sub

    Private Sub RefreshNoteMenu(ByVal sender As Object, ByVal e As System.EventArgs) Handles NoteMenuItem.DropDownOpening
        Dim nid As Integer
        ' View 11 parses the note id from the focused lvInfo item's Name through ParseItemId;
        ' other views use the stored id.
        If AppState.CurrentView = 11 Then
            AppState.ParseItemId(lvInfo.FocusedItem.Name, nid)
        Else
            nid = _modeElevenId
        End If
        AppState.NoteDb.LoadRecord(nid)
        PopulateContactMenu(NoteMenuItem, AppState.NoteDb.GetValue(DBNote.NoteFields.ContactUID))
    End Sub
#End Region

End Class
End Namespace
