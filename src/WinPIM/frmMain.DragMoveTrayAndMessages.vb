' Handles the main form's work of moving, copying and linking the selected list items between
' groups, plus the tray icon, ribbon popup text, sync dialogs and messages passed in through
' txtMsg. Selected rows in gclass0_0 become a comma-separated id string, which goes to the store
' that CurrentView picks: dbnote_0 for 11, dbmail_0 for 13, dbappointment_0 for 7 in the copy
' handler, and dbcontact_0 otherwise. treeNode_0 supplies the target group through its Tag, and
' BackgroundWorker_1 is shared by the three sync menu items, each passing a string that names its
' sync. Popups and the tray menu hold numeric resource ids until first opened, then
' RebuildRibbonPopup or ResourceLoadMenuStrings swaps in real strings.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Threading
Imports System.Text.RegularExpressions

Imports System.Management
Imports System.Web.HttpUtility

Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports WinPIM15
Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

#Region " Move "
    ''' <summary>
    ''' Moves the selected list items to targetGroup. Items whose ImageKey starts with GHOST go by
    ''' name to a separate handler; all others go by numeric id to the store picked by CurrentView.
    ''' </summary>
    Private Sub method_383(ByVal targetGroup As Integer)
        Dim k As Integer

        Dim ghostNames As String
        Dim ids As String
        Dim itemId As Integer

        With gclass0_0
            ' BeginUpdate and EndUpdate bracket the removals so the list redraws once rather than
            ' once per removed item.
            .BeginUpdate()
            ' The loop runs from the last index to the first because RemoveAt shifts every later
            ' item down by one, and a forward loop would skip the item right after each removed
            ' one.
            For k = .Items.Count - 1 To 0 Step -1
                If .Items.Item(k).Selected = True Then
                    WinPIM.Class5.ParseItemId(.Items.Item(k).Name, itemId)

                    ' Ghost items are tracked by their list item Name, and all other items by the
                    ' parsed numeric id, so the two lists go to different handlers below.
                    If Not .Items.Item(k).ImageKey Like "GHOST*" Then
                        AppendDelimited(ids, CStr(itemId), ",", False)
                    Else
                        AppendDelimited(ghostNames, .Items.Item(k).Name, ",", False)
                    End If

                    .Items.RemoveAt(k)
                End If
            Next k
            .EndUpdate()
        End With

        ' CurrentView chooses the store: 11 uses dbnote_0 and noteModule, 13 uses the mail
        ' objects, and any other value uses dbcontact_0 and contactModule.
        If CurrentView = 11 Then
            ' An empty id list skips the store move, but ghost items are still mapped, and the sub
            ' ends early only when there are no ghost items either.
            If ids = "" Then
            Else
                dbnote_0.Move(ids, targetGroup)
            End If
            If ghostNames = "" Then
                Exit Sub
            End If
            noteModule.SetMapListEntry(ghostNames, targetGroup)

        ElseIf CurrentView = 13 Then
            ' Only a selected mail tree node whose name starts with folder_ takes the IMAP copy
            ' path; any other node does a local dbmail_0.Move.
            If tvMail.SelectedNode.Name Like "folder_*" Then
                short_1 = mailModule.GetAccountNumber(Nothing)
                ' The folder name starts after the 7-character prefix, the account number's digits
                ' and one more character; for example, with name "folder_3_Inbox" and short_1 = 3
                ' the start is 9 + 1 = 10, giving "Inbox".
                string_0 = Mid$(tvMail.SelectedNode.Name, 9 + short_1.ToString.Length)

                Dim uids As String

                ' Replace turns an id list such as "4,7" into "4','7", so the IN list reads
                ' ('4','7') and the query returns the server UIDs of those rows.
                uids = dbmail_0.Query("select UID from main where ROWID in ('" & Replace(ids, ",", "','") & "')")

                ' string_1 and string_2 are set before the thread starts, because RunImapCopy runs
                ' on that thread.
                string_1 = uids
                string_2 = smethod_98(treeNode_0.Name)

                With New Thread(AddressOf RunImapCopy)
                    .Start()
                End With

                ' The local rows are deleted right after RunImapCopy is started, without waiting
                ' for it to finish.
                dbmail_0.Execute("delete from [Main] where ROWID in ('" & Replace(ids, ",", "','") & "')", False)
            Else
                dbmail_0.Move(ids, targetGroup)
            End If
            ' The mail list is searched again on both paths, so the moved rows leave the view.
            SearchMail()

        Else
            If ids = "" Then
            Else
                dbcontact_0.Move(ids, targetGroup)
                ' BackSeachToComm runs only when at least one real contact was moved, while
                ' ShowSelectedItems below always runs.
                BackSeachToComm()
            End If
            If ghostNames = "" Then
            Else
                contactModule.SetMapListEntry(ghostNames, targetGroup)
            End If
            contactModule.ShowSelectedItems()
        End If
    End Sub
#End Region


#Region " Drag Handlers "

    Private Sub mnuDragCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDragCopy.Click
        ' CurrentView 7 copies the appointment held in int_2 to the drop time in dateTime_2; every
        ' other view copies the selected list rows.
        If CurrentView = 7 Then
            ' The third argument is True only when bool_13 is set and the drop time is midnight
            ' (the all-day box), as for a move.
            dbappointment_0.Copy(int_2, dateTime_2, bool_13 And (dateTime_2.TimeOfDay.TotalMinutes = 0))
        Else

            Dim i As Integer
            Dim fld As Integer

            Dim ids As String
            Dim fields() As String
            Dim rows() As String

            ids = GetSelectedIds(gclass0_0)

            ' The two focus checks are independent: lvListView focus imports the ids as contacts,
            ' and lvInfo focus copies them as notes, both into the group in treeNode_0.Tag.
            If lvListView.Focused Then
                contactModule.ImportContacts(ids, CInt(treeNode_0.Tag))
            End If

            If lvInfo.Focused Then
                Dim noteData As String
                noteData = dbnote_0.Query("select * from main where ROWID in ('" & Replace(ids, ",", "','") & "')")
                ' Query results come back with rows split by Chr(0) and fields split by Chr(1);
                ' method_384 reads the same format.
                rows = Split(noteData, Chr(0))
                ' All the new notes are inserted inside one "import" transaction, which is
                ' committed only after the last row.
                dbnote_0.BeginTransaction("import")
                For i = 0 To UBound(rows)
                    fields = Split(rows(i), Chr(1))

                    ' The group is set before NewNote on each row so that every copy lands in the
                    ' target group.
                    dbnote_0.Group = CInt(treeNode_0.Tag)
                    dbnote_0.NewNote()

                    ' Field 0 is the source ROWID, so copying starts at 1, and that ROWID is used
                    ' after the loop to fetch the body.
                    For fld = 1 To UBound(fields)

                        ' Fields 9, 10 and 19 are not copied, so the new note keeps the values
                        ' NewNote gave it for those fields.
                        Select Case fld
                            Case 9      'Identifier
                                Continue For
                            Case 10     'Created
                                Continue For
                            Case 19
                                Continue For
                        End Select

                        dbnote_0.SetField(fld, fields(fld))

                        ' Because this check sits inside the field loop, MapList and Parent are
                        ' set to string_4 again after each copied field, so when the setting is
                        ' nonzero those two fields end up as string_4.
                        If smethod_86("Setting", "Private", 0) <> 0 Then
                            dbnote_0.SetField(DBNote.NoteFields.DBNOTE_MAP_LIST, string_4)
                            dbnote_0.SetField(DBNote.NoteFields.DBNOTE_PARENT, string_4)
                        End If

                    Next

                    ' Finally add on new note details
                    dbnote_0.AddNote(dbnote_0.GetBody(CInt(fields(0))), False)
                Next
                dbnote_0.Commit("import")
            End If
        End If

    End Sub

    Private Sub mnuDragMap_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mnuDragMap.Click
        method_384(CInt(treeNode_0.Tag))
    End Sub

    ''' <summary>
    ''' Links the selected contacts, or notes when CurrentView is 11, to groupId through MapList
    ''' without moving them. All rows change in one UPDATE ... CASE ROWID statement.
    ''' </summary>
    Private Sub method_384(ByVal groupId As Integer)

        ' In read-only mode the sub returns before a transaction is opened, so no Commit is left
        ' pending.
        If IsReadOnlyMode() Then

            Exit Sub
        End If

        ' obj is late-bound, so the same BeginTransaction, Query, Execute and Commit calls work on
        ' either the contacts store or the notes store.
        Dim obj As Object


        If CurrentView <> 11 Then
            obj = dbcontact_0
        Else
            obj = dbnote_0
        End If

        obj.BeginTransaction("import")

        Dim result As String

        Dim op As String

        Dim i As Integer
        Dim fields() As String
        Dim mapList As String
        Dim ids As String
        Dim rows() As String

        ids = GetSelectedIds(gclass0_0)

        ' One UPDATE statement is built with a CASE on ROWID, so every changed row is written in a
        ' single Execute.
        op = "update main set Maplist = case ROWID "

        result = obj.Query("select ROWID,MapList,Parent from main where rowid in (" & ids & ")")

        rows = Split(result, Chr(0))
        For i = 0 To rows.Length - 1

            fields = Split(rows(i), Chr(1))

            mapList = fields(1)

            ' MapList is a comma-wrapped list such as ",3,8,", so searching for ",id," matches
            ' whole ids only; a row is skipped if it already lists groupId or if groupId is
            ' already its Parent.
            If InStr(mapList, "," & groupId & ",") = 0 And fields(2) <> groupId Then

                ' An empty MapList becomes "," first, so adding 8 gives ",8,", while ",3," with 8
                ' added gives ",3,8,".
                If mapList = "" Then mapList = ","

                mapList = mapList & groupId & ","

                op = op + " when '" & fields(0) & "' then '" & mapList & "'"

            End If
        Next i

        ' The ELSE branch leaves Maplist unchanged for selected rows that got no WHEN clause.
        op = op & " else Maplist end where rowid in (" & ids & ")"

        ' The statement runs only if at least one WHEN clause was added, since a CASE with no WHEN
        ' is not valid SQL.
        If InStr(op, " when '") > 0 Then obj.Execute(op)

        ' Commit always runs, closing the transaction even when nothing was updated.
        obj.Commit("import")

    End Sub

    Private Sub mTrayOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTrayOpen.Click
        frmMain_Resize(sender, e)
    End Sub

    Private Sub mTrayExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mTrayExit.Click
        ' Any error raised while the application shuts down is ignored.
        On Error Resume Next
        Application.Exit()
    End Sub

    Private Sub TrayMenu_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TrayMenu.Opening
        ' A numeric caption means the tray menu still holds resource ids, so the strings are
        ' loaded once; after that the text is no longer numeric and this step is skipped.
        If IsNumeric(mTrayOpen.Text) Then
            common_0.ResourceLoadMenuStrings(TrayMenu)
        End If
    End Sub

    Private Sub method_385(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon_0.BalloonTipClicked
        ' Both balloon handlers act only while the form is not minimized.
        If Not WindowState = FormWindowState.Minimized Then
            Class5.smethod_122()
        End If
    End Sub

    Private Sub method_386(ByVal sender As Object, ByVal e As System.EventArgs) Handles NotifyIcon_0.BalloonTipClosed
        If Not WindowState = FormWindowState.Minimized Then
            NotifyIcon_0.Visible = False
        End If
    End Sub

    Private Sub method_387(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles NotifyIcon_0.MouseClick
        ' A left click on the tray icon does the same thing as the tray Open command.
        If e.Button = Windows.Forms.MouseButtons.Left Then
            mTrayOpen_Click(mTrayOpen, Nothing)
        End If
    End Sub

#End Region


    Private Sub MenuItem_50_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItem_50.Activate
        If IsReadOnlyMode() Then
            Exit Sub
        End If

        With New frmFolderSync

            .ShowDialog()
            If .bolOK Then
                ' A sync starts only if the shared worker is idle; the argument "folder",
                ' "outlook" or "cloud" tells the worker which sync to run.
                If Not BackgroundWorker_1.IsBusy Then
                    BackgroundWorker_1.RunWorkerAsync("folder")
                End If
            End If

            ' A form shown with ShowDialog is not disposed when it closes, so it is disposed here
            ' after bolOK has been read.
            .Dispose()
        End With
    End Sub

    ''' <summary>
    ''' Runs the file from the string_29 folder if it exists; otherwise it stores helpId in int_22
    ''' before showing an error box that has a Help button, as the "end" message case also does.
    ''' </summary>
    Private Sub LaunchOrReport(ByVal fileName As String, ByVal helpId As Integer)
        If FileExists(string_29 & fileName) Then
            Shell(string_29 & fileName, AppWinStyle.NormalFocus)
        Else
            int_22 = helpId
            MsgBox(ResourceStrings.FormatString(30416, fileName, string_29, ""), vbCritical + MsgBoxStyle.Question + MsgBoxStyle.MsgBoxHelp)
        End If
    End Sub

    Private Sub MenuItem_51_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItem_51.Activate
        If IsReadOnlyMode() Then
            Exit Sub
        End If

        My.Forms.frmOutlookSync.ShowDialog()
        If My.Forms.frmOutlookSync.bOK Then
            If Not BackgroundWorker_1.IsBusy Then
                BackgroundWorker_1.RunWorkerAsync("outlook")
            End If
        End If
        ' Disposing the My.Forms default instance makes the next access to My.Forms.frmOutlookSync
        ' create a new form.
        My.Forms.frmOutlookSync.Dispose()

    End Sub

    Private Sub MenuItem_31_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItem_31.Activate
        method_203()
    End Sub

    Private Sub Popup_2_BeforePopup(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_2.BeforePopup
        RebuildRibbonPopup(sender)
    End Sub

    Private Sub RebuildRibbonPopup(ByVal popup As Object)
        Dim i As Integer
        With popup

            ' Only the first child of the first item is tested; a numeric caption there means the
            ' popup has not been localized yet.
            If IsNumeric(.Items(0).Items(0).Text) Then
                For i = 0 To popup.Items.count - 1

                    ' A PopupHeading's own text is the resource id and is replaced directly, while
                    ' every other item is passed to ResourceLoadRibbonStrings.
                    If TypeName(popup.Items(i)) = "PopupHeading" Then
                        With popup.Items(i)
                            .text = ResourceStrings.GetString(CInt(popup.Items(i).text))
                        End With
                    Else
                        common_0.ResourceLoadRibbonStrings(popup.Items(i))
                    End If
                Next
            End If
        End With
    End Sub

    Private Sub Popup_3_BeforePopup(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_3.BeforePopup
        RebuildRibbonPopup(sender)

        ' Visibility follows CurrentView; for example, at 9 the items 68, 67 and 66 are shown, the
        ' four items tied to views below 7 are hidden, and MenuItem_5 is the only one of 4 to 7
        ' that is hidden.
        MenuItem_56.Visible = CurrentView < 7
        MenuItem_8.Visible = CurrentView < 7
        MenuItem_9.Visible = CurrentView < 7
        MenuItem_78.Visible = CurrentView < 7

        MenuItem_68.Visible = CurrentView = 9
        MenuItem_67.Visible = CurrentView = 9
        MenuItem_66.Visible = CurrentView >= 7

        MenuItem_4.Visible = CurrentView <> 7
        MenuItem_5.Visible = CurrentView <> 9
        MenuItem_6.Visible = CurrentView <> 11
        MenuItem_7.Visible = CurrentView <> 13
    End Sub

    Private Sub Popup_15_BeforePopup(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_15.BeforePopup
        RebuildRibbonPopup(sender)

        MenuItem_64.Checked = PanelPreview.Orientation = Orientation.Vertical
        MenuItem_65.Checked = PanelPreview.Orientation = Orientation.Horizontal

        ' The setting is read with default "1" and converted to Boolean for Checked, so the
        ' linked-items option starts checked when the setting is absent.
        MenuItem_90.Checked = smethod_86("Mail", "ShowLinkedItems", "1")
        MenuItem_90.Visible = CurrentView = 13
    End Sub

    Private Sub OnFilePopupOpening(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs)
        RebuildRibbonPopup(sender)
    End Sub

    Private Sub OnEditPopupOpening(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs)
        RebuildRibbonPopup(sender)
    End Sub


#Region "Hidden"
    Private Sub OnViewPopupOpening(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs)
        RebuildRibbonPopup(sender)
    End Sub

    Private Sub OnToolsPopupOpening(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs)
        RebuildRibbonPopup(sender)
    End Sub

    Private Sub OnMapPopupOpening(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs)
        RebuildRibbonPopup(sender)
    End Sub

    Private Sub Popup_14_BeforePopup(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_14.BeforePopup
        RebuildRibbonPopup(sender)
    End Sub

    Private Sub OnFolderPopupOpening(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs)
        RebuildRibbonPopup(sender)
    End Sub

    Private Sub OnSyncPopupOpening(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs)
        RebuildRibbonPopup(sender)
    End Sub

#End Region

    Private Sub Popup_0_BeforePopup(ByVal sender As Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_0.BeforePopup
        RebuildRibbonPopup(sender)
    End Sub

    Private Sub OnAccountPopupOpening(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs)
        RebuildRibbonPopup(sender)
    End Sub

    Private Sub PanelCalendar_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelCalendar.Resize
        ' Centers dpNav, and Math.Max keeps it at 0 when the panel is narrower; for example, a
        ' 300-wide panel and a 180-wide navigator give Left = 60.
        dpNav.Left = Math.Max(0, (PanelCalendar.Width - dpNav.Width) / 2)
    End Sub

    Private Sub PanelCalendarInfo_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles PanelCalendarInfo.Resize
        ' Layout is skipped while LanguageCode is empty or bool_6 is set.
        If LanguageCode = "" Or bool_6 Then
            Exit Sub
        End If
        ' lblToday sits 4 pixels from the right edge, while bMonthPre, bMonthNext and lblMonth are
        ' chained from the left with 4-pixel gaps.
        lblToday.Left = PanelCalendarInfo.Width - lblToday.Width - 4
        lblToday.Top = 4
        bMonthPre.Left = 4
        bMonthPre.Top = 6
        bMonthNext.Left = bMonthPre.Left + bMonthPre.Width + 4
        bMonthNext.Top = 6
        lblMonth.Left = bMonthNext.Left + bMonthNext.Width + 4
        lblMonth.Top = 6
    End Sub

    Private Sub MenuItem_52_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItem_52.Activate
        If IsReadOnlyMode() Then
            Exit Sub
        End If

        With New frmCloudSync
            .ShowDialog()

            If .bStart Then
                If Not BackgroundWorker_1.IsBusy Then
                    BackgroundWorker_1.RunWorkerAsync("cloud")
                End If
            End If

            .Dispose()
        End With
    End Sub

    Private Sub ReportWorkerProgress(ByVal message As String, ByVal percent As Integer) Handles GClass2_0.SyncProgress
        ' Only positive percentages are passed on, with the message sent as the progress user
        ' state.
        If percent > 0 Then
            BackgroundWorker_1.ReportProgress(percent, message)
        End If
    End Sub

    Private Sub InvokeWorkerCallback(ByVal signal As Short, ByVal source As Short, ByVal values As String()) Handles Class10_0.Progress
        ' Invoke runs delegate0_0 on the form's thread with the signal and values, and the source
        ' argument is not passed on.
        Invoke(delegate0_0, signal, values)
    End Sub

    Private Sub txtMsg_TextChanged(ByVal sender As Object, ByVal e As EventArgs) Handles txtMsg.TextChanged
        Dim flds() As String
        ' Incoming messages are tab-separated: a command word, then one or two arguments depending
        ' on the command.
        flds = Split(txtMsg.Text, Chr(9))
        ' Writing our own id back raises this event again. That second call lands in the Class5.DataFolder
        ' case and does nothing, which stops the handler from recursing.
        txtMsg.Text = Class5.DataFolder & Chr(9) & Class5.string_4 & Chr(9) & bool_2
        Select Case flds(0)
            Case Class5.DataFolder
                'do nothing - my message

            Case "active"
                ' While bool_17 is set, a successful DBLogin is needed first, and the flag is
                ' cleared only after that login succeeds.
                If bool_17 Then
                    If Not DBLogin() Then
                        Exit Sub
                    End If
                    bool_17 = False
                End If
                ' The window is restored to the state saved in short_0 before it is shown.
                WindowState = short_0
                Show()

            Case "open"
                ' flds(1) is a kind code: 1 contact, 2 the calendarModule item, 3 task. flds(2) must be
                ' a numeric id or CInt throws.
                Select Case flds(1)
                    Case 1
                        dbcontact_0.Show(CInt(flds(2)), True, "", "")
                    Case 2
                        calendarModule.ShowAppointment(CInt(flds(2)), 0, New Date, True)
                    Case 3
                        dbtask_0.Show(CInt(flds(2)), True)
                End Select

            Case "new"
                Select Case flds(1)
                    Case 1
                        dbcontact_0.NewWindow(False, "", "", False, 1, "", "", False)
                    ' The new-calendar and new-task cases both set CurrentView to 9 and dateTime_0
                    ' to today before opening their windows.
                    Case 2

                        CurrentView = 9
                        dateTime_0 = Today()
                        calendarModule.NewWindow(Today().Date, "", New Date, New Date, 0, "", "", "")
                    Case 3
                        CurrentView = 9
                        dateTime_0 = Today()
                        dbtask_0.NewWindow("", "", "", 0, "", #12:00:00 PM#, False)
                    Case 4
                        method_135(New DateTime)

                    Case 6
                        ' Code 6 opens a mail window addressed from flds(2) when a third field is
                        ' present, and a blank one otherwise.
                        If UBound(flds) > 1 Then
                            dbmail_0.NewWindow(flds(2), 0, False)
                        Else
                            dbmail_0.NewWindow("", 0, False)
                        End If
                End Select

            Case "search"
                ' Unlike "active", a successful login here does not clear bool_17.
                If bool_17 Then
                    If Not DBLogin() Then
                        Exit Sub
                    End If
                End If
                My.Forms.frmFinder.Show()
                My.Forms.frmFinder.txtFind.Focus()
                My.Forms.frmFinder.Activate()

            Case "file"
                ' The file path is matched against each extension in turn, so a path that matches
                ' none of them is ignored.
                If flds(1) Like "*.vcf" Then
                    dbcontact_0.NewWindow(flds(1))
                End If
                If flds(1) Like "*.ics" Then
                    calendarModule.OpenNewWindow(flds(1))
                End If
                If flds(1) Like "*.eml" Then
                    dbmail_0.ShowFile(flds(1))
                End If

            Case "free"
                ' The result of IsReadOnlyMode is discarded; the call is made only for what it
                ' does itself.
                IsReadOnlyMode()

            Case "end"
                ' bool_20 is set and help id 260 is stored in int_22 before the error box with a
                ' Help button is shown.
                bool_20 = True
                int_22 = 260
                MsgBox(ResourceStrings.GetString(30405), vbCritical + MsgBoxStyle.Question + MsgBoxStyle.MsgBoxHelp)

        End Select

    End Sub

    Private Sub MenuItem_32_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItem_32.Activate
        Class5.smethod_15(Me, 10)
    End Sub

    Private Sub MenuItem_33_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItem_33.Activate
        smethod_17("http://www.vendor.example", 2)
    End Sub

    Private Sub MenuItem_34_Activate(ByVal sender As Object, ByVal e As EventArgs) Handles MenuItem_34.Activate
        Sync_Net_CheckClick()
    End Sub

End Class
End Namespace
