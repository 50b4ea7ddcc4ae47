' Handles the commands that copy or link the selected items into the folder held by
' _currentNode.Tag, the tray icon and its menu, the modal folder, Outlook and cloud sync dialogs,
' the localizing of ribbon popup captions, and the header layout. AppState.CurrentView selects the
' behaviour of several handlers. The three sync commands share one SyncWorker: each dialog runs
' modally first, and the worker starts only if the user confirmed and no run is already busy. The
' progress handlers at the end forward engine events to that worker or to the form's thread.
Imports WinPIM16

Namespace WinPIM
Partial Friend Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm

    ''' <summary>
    ''' InvokeWorkerCallback runs this delegate on the form's thread with the title and the lines.
    ''' </summary>
    Private _workerCallback As ProgressCallback
    ''' <summary>
    ''' LaunchOrReport sets this to the config id whose log file could not be found.
    ''' </summary>
    Private _lastExitCode As Integer

    ''' <summary>
    ''' Shared by the folder, Outlook and cloud sync commands, which pass the strings "folder",
    ''' "outlook" or "cloud" as the argument. The IsBusy checks matter because RunWorkerAsync throws
    ''' while a run is active.
    ''' </summary>
    Private WithEvents SyncWorker As System.ComponentModel.BackgroundWorker

    ''' <summary>
    ''' Copies the selection into the current folder. In view 7 it copies one calendar entry.
    ''' Otherwise it links items when the list view has focus, or duplicates whole rows when lvInfo
    ''' has focus.
    ''' </summary>
    Private Sub ImportSelected(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CopyToFolderMenuItem.Click
        If AppState.IsProgressRunning() Then Exit Sub

        If AppState.CurrentView = 7 Then
            ' An event counts as all-day only if AllDayEvents is set and the time is midnight;
            ' 10:00 and 10:30 do not qualify.
            AppState.CalendarView.Copy(_copySourceId, _copyDate, AllDayEvents And _copyDate.TimeOfDay.TotalMinutes = 0)
            Exit Sub
        End If

        ' A comma-separated list of ids, as the IN clause below expects.
        Dim val As String = AppState.GetSelectedItems(AppState.ActiveListView, "")

        If lvListView.Focused Then
            AppState.TabManager.GroupAssignment(val, _currentNode.Tag)
        End If

        If lvInfo.Focused Then

            ' Quotes each id, so "3,8" becomes ('3','8'). Rows come back separated by Chr(0) and
            ' columns by Chr(1).
            Dim sData As String = CType(AppState.MainDatabase, DBDirect).Query("select * from main where ROWID in ('" & Replace(val, ",", "','") & "')")

            Dim vLines As String() = Split(sData, Chr(0))
            Dim vColumns As String()
            Dim i As Integer
            Dim j As Integer
            Dim rc As DBNote.Item

            ' All saves run in one "import" transaction, which the Commit after the loop closes.
            AppState.MainDatabase.BeginTransaction("import")

            For i = 0 To UBound(vLines)
                vColumns = Split(vLines(i), Chr(1))

                rc = New DBNote.Item
                rc.SetField(DBNote.NoteFields.update_id, _currentNode.Tag)

                ' Starts at 1 because column 0 is the source ROWID, which is used only to fetch
                ' the body. Columns 10 and 19 are not copied, so the new item keeps its own values
                ' for them.
                For j = 1 To UBound(vColumns)

                    Select Case j
                        Case 9 'already set to the target folder
                        Case 10
                        Case 19
                        Case Else
                            rc.SetField(j, vColumns(j))
                    End Select

                    ' This runs after each column is set, so both fields end up as AppTitle even
                    ' if copied columns had written them earlier.
                    If AppState.GetSetting("Setting", "Private", 0) <> 0 Then
                        rc.SetField(DBNote.NoteFields.personal_flag, AppState.AppTitle)
                        rc.SetField(DBNote.NoteFields.private_user, AppState.AppTitle)
                    End If
                Next

                rc.Save(AppState.MainDatabase.GetBody(vColumns(0)), False)
            Next

            AppState.MainDatabase.Commit("import")

        End If

    End Sub

    Private Sub OnAssignFolderClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles AssignFolderMenuItem.Click
        UpdateFolderMap(_currentNode.Tag)
    End Sub

    ''' <summary>
    ''' Adds new_groupid to the MapList of each selected row, using one CASE update. The list is
    ''' stored wrapped in commas, so "" becomes ",5," and ",3," becomes ",3,5,". View 11 uses the
    ''' main database and other views use the task database.
    ''' </summary>
    Private Sub UpdateFolderMap(ByVal new_groupid As Integer)
        If AppState.IsProgressRunning() Then Exit Sub

        Dim sql As String
        Dim val As String
        Dim db As Object
        If AppState.CurrentView = 11 Then
            db = AppState.MainDatabase
        Else
            db = AppState.TaskDatabase
        End If

        db.BeginTransaction("import")

        val = AppState.GetSelectedItems(AppState.ActiveListView, "")

        sql = "update main set Maplist = case ROWID "

        ' Each row yields ROWID, MapList and Parent, separated by Chr(1).
        For Each v As String In Split(db.Query("select ROWID,MapList,Parent from main where rowid in (" & val & ")"), Chr(0))
            Dim vs As String() = Split(v, Chr(1))
            Dim map As String = vs(1)

            ' Searching for ",5," cannot match 15 or 50. Rows already in the group, or whose
            ' Parent is the group, get no WHEN clause.
            If InStr(map, "," & new_groupid & ",") = 0 And vs(2) <> new_groupid Then
                If map = "" Then
                    map = ","
                End If
                map = map & new_groupid & ","
                sql = sql & " when '" & vs(0) & "' then '" & map & "'"
            End If
        Next

        ' The ELSE branch leaves unchanged rows as they were.
        sql = sql & " else Maplist end where rowid in (" & val & ")"

        ' Runs the update only if at least one WHEN was added. The commit still runs to close the
        ' transaction.
        If InStr(sql, " when '") > 0 Then db.Execute(sql)
        db.Commit("import")
    End Sub

    Private Sub OnTrayOpenClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrayExitMenuItem.Click
        ShowMainWindow(sender, e)
    End Sub

    ''' <summary>
    ''' Numeric text means the captions still hold resource ids, so they are loaded here and later
    ''' openings skip the load.
    ''' </summary>
    Private Sub OnTrayMenuOpening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TrayContextMenu.Opening
        If IsNumeric(TrayExitMenuItem.Text) Then
            AppState.MhtBuilder.ResourceLoadMenuStrings(TrayContextMenu)
        End If
    End Sub

    Private Sub OnResizeRefresh(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrayIcon.BalloonTipClicked
        If Me.WindowState <> FormWindowState.Minimized Then
            AppState.RefreshDisplay()
        End If
    End Sub

    ''' <summary>
    ''' While minimized, the tray icon stays visible as the way back to the window.
    ''' </summary>
    Private Sub OnResizeHideTrayIcon(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TrayIcon.BalloonTipClosed
        If Me.WindowState <> FormWindowState.Minimized Then
            TrayIcon.Visible = False
        End If
    End Sub

    ''' <summary>
    ''' Only the left button restores the window, which leaves the right button for the context
    ''' menu.
    ''' </summary>
    Private Sub OnTrayIconMouseUp(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles TrayIcon.MouseClick
        If e.Button = MouseButtons.Left Then
            OnTrayOpenClick(TrayExitMenuItem, Nothing)
        End If
    End Sub

    Private Sub OnFolderSyncClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FolderSyncMenuItem.Activate
        If AppState.IsProgressRunning() Then Exit Sub

        Dim mnuSync As New FolderSyncForm

        mnuSync.ShowDialog()

        If mnuSync.SyncConfirmed AndAlso Not SyncWorker.IsBusy Then
            SyncWorker.RunWorkerAsync("folder")
        End If

        ' Disposed after SyncConfirmed has been read; a form shown with ShowDialog is not disposed
        ' when it closes.
        mnuSync.Dispose()
    End Sub

    ''' <summary>
    ''' If the file exists under AppPath, Shell runs it. Otherwise configId is kept and message
    ''' 30416 is shown, formatted with the file name and the path.
    ''' </summary>
    Private Sub LaunchOrReport(ByVal logfile As String, ByVal configId As Integer)
        If AppState.FileExists(AppState.AppPath & logfile) Then
            Shell(AppState.AppPath & logfile, AppWinStyle.NormalFocus)
        Else
            _lastExitCode = configId
            MsgBox(ResourceStrings.FormatResString(30416, logfile, AppState.AppPath, ""), MsgBoxStyle.Exclamation Or MsgBoxStyle.MsgBoxHelp)
        End If
    End Sub

    ''' <summary>
    ''' Same flow as the folder sync, except it uses OutlookSyncForm directly rather than a new
    ''' instance.
    ''' </summary>
    Private Sub OnOutlookSyncClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OutlookSyncMenuItem.Activate
        If AppState.IsProgressRunning() Then Exit Sub

        OutlookSyncForm.ShowDialog()

        If OutlookSyncForm.SyncConfirmed AndAlso Not SyncWorker.IsBusy Then
            SyncWorker.RunWorkerAsync("outlook")
        End If

        OutlookSyncForm.Dispose()
    End Sub

    Private Sub OnRefreshClick2(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshMenuItem.Activate
        RefreshAll()
    End Sub

    Private Sub OnPopupBeforeOpen(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles ActionsPopup.BeforePopup
        RebuildRibbonPopup(sender)
    End Sub

    'Load the localized captions of a ribbon popup
    Private Sub RebuildRibbonPopup(ByVal ribbon As Object)
        ' Only the first entry's first sub-item is tested. If it is numeric, every heading's text
        ' is treated as a resource id and every other item is handed to ResourceLoadRibbonStrings.
        If IsNumeric(ribbon.Items(0).Items(0).Text) Then
            For ix As Integer = 0 To ribbon.Items.count - 1
                Select Case TypeName(ribbon.Items(ix))
                    Case "PopupHeading"
                        ribbon.Items(ix).text = ResourceStrings.LoadResString(ribbon.Items(ix).text)

                    Case Else
                        AppState.MhtBuilder.ResourceLoadRibbonStrings(ribbon.Items(ix))
                End Select
            Next
        End If
    End Sub

    ''' <summary>
    ''' Example for view 9: Home, Delete, Rename and Add are hidden, Tasks, Notes and About are
    ''' shown, and Export is hidden while Copy stays visible.
    ''' </summary>
    Private Sub UpdateRibbonVisibility(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles NewItemPopup.BeforePopup
        RebuildRibbonPopup(sender)

        HomeMenuItem.Visible = (AppState.CurrentView < 7)
        DeleteMenuItem.Visible = (AppState.CurrentView < 7)
        RenameMenuItem.Visible = (AppState.CurrentView < 7)

        AddMenuItem.Visible = (AppState.CurrentView < 7)

        TasksMenuItem2.Visible = (AppState.CurrentView = 9)
        NotesMenuItem.Visible = (AppState.CurrentView = 9)

        AboutMenuItem2.Visible = (AppState.CurrentView >= 7)

        CopyMenuItem2.Visible = (AppState.CurrentView <> 7)
        ExportMenuItem2.Visible = (AppState.CurrentView <> 9)
        RibbonMenuItem04.Visible = (AppState.CurrentView <> 11)
        ImportMenuItem3.Visible = (AppState.CurrentView <> 13)
    End Sub

    Private Sub UpdateLayoutMenuChecks(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles LayoutPopup.BeforePopup
        RebuildRibbonPopup(sender)

        ' The two items mirror the splitter's orientation, so exactly one of them is checked.
        SettingsMenuItem2.Checked = ContentSplit.Orientation = Orientation.Vertical
        HelpMenuItem4.Checked = ContentSplit.Orientation = Orientation.Horizontal

        ' Defaults to 1, so the item is checked when no setting exists. It is shown only in view
        ' 13.
        LinkedItemsMenuItem.Checked = CBool(AppState.GetSetting("Mail", "ShowLinkedItems", 1))
        LinkedItemsMenuItem.Visible = (AppState.CurrentView = 13)
    End Sub

    ''' <summary>
    ''' With no Handles clause, this runs only if it is added as a handler at run time.
    ''' </summary>
    Private Sub OnFilePopupOpening(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs)
        RebuildRibbonPopup(sender)
    End Sub

    Private Sub OnEditPopupOpening(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs)
        RebuildRibbonPopup(sender)
    End Sub

    Private Sub OnViewPopupOpening(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs)
        RebuildRibbonPopup(sender)
    End Sub

    Private Sub OnToolsPopupOpening(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs)
        RebuildRibbonPopup(sender)
    End Sub

    Private Sub OnMapPopupOpening(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs)
        RebuildRibbonPopup(sender)
    End Sub

    Private Sub OnSortPopupOpening(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles SortPopup.BeforePopup
        RebuildRibbonPopup(sender)
    End Sub

    Private Sub OnFolderPopupOpening(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs)
        RebuildRibbonPopup(sender)
    End Sub

    Private Sub OnAccountPopupOpening(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs)
        RebuildRibbonPopup(sender)
    End Sub

    Private Sub OnHelpPopupOpening(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles HelpPopup.BeforePopup
        RebuildRibbonPopup(sender)
    End Sub

    Private Sub OnSyncPopupOpening(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs)
        RebuildRibbonPopup(sender)
    End Sub

    'Center the calendar control
    Private Sub CenterCalendar(ByVal sender As Object, ByVal e As System.EventArgs) Handles CalendarPanel.Resize
        ' "/" gives a Double, which is rounded when stored in Left. A panel 300 wide and a
        ' calendar 181 wide give 59.5, stored as 60. A panel narrower than the calendar gives 0,
        ' which keeps its left edge visible.
        Calendar.Left = Math.Max(0, (CalendarPanel.Width - Calendar.Width) / 2)
    End Sub

    Private Sub LayoutHeaderControls(ByVal sender As Object, ByVal e As System.EventArgs) Handles HeaderPanel.Resize
        ' Skipped until a profile is active and while layout is suspended.
        If AppState.ActiveProfile = "" Or _layoutSuspended Then Exit Sub

        lblToday.Left = HeaderPanel.Width - lblToday.Width - 4
        lblToday.Top = 4

        BackButton.Left = 4
        BackButton.Top = 6

        ' The buttons and the status label run left to right with 4-pixel gaps; a 24-wide back
        ' button puts Forward at 32.
        ForwardButton.Left = BackButton.Left + BackButton.Width + 4
        ForwardButton.Top = 6

        StatusLabel2.Left = ForwardButton.Left + ForwardButton.Width + 4
        StatusLabel2.Top = 6
    End Sub

    Private Sub OnCloudSyncClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloudSyncMenuItem.Activate
        If AppState.IsProgressRunning() Then Exit Sub

        Dim scLogin As New CloudDialog

        scLogin.ShowDialog()

        ' Confirmed is read before Dispose, as in the other sync commands.
        If scLogin.Confirmed AndAlso Not SyncWorker.IsBusy Then
            SyncWorker.RunWorkerAsync("cloud")
        End If

        scLogin.Dispose()
    End Sub

    'Update the progress bar
    Private Sub ReportWorkerProgress(ByVal title As String, ByVal progress As Integer) Handles _
      SyncEngine.Progress
        ' Values of zero or below are dropped, so the worker never reports them from this source.
        If progress > 0 Then
            SyncWorker.ReportProgress(progress, title)
        End If
    End Sub

    Private Sub ReportProgressMessage(ByVal title As String, ByVal progress As Integer) Handles _
     ProgressReporter.Progress
        ' Unlike the SyncEngine handler, this forwards every value, zero included.
        SyncWorker.ReportProgress(progress, title)
    End Sub

    Private Sub InvokeWorkerCallback(ByVal title As Short, ByVal text As Short, ByVal lines() As String) Handles MessageNotifier.Progress
        ' Invoke blocks until the delegate finishes on the form's thread. Only title and lines are
        ' passed; text is not.
        Invoke(_workerCallback, title, lines)
    End Sub
End Class
End Namespace
