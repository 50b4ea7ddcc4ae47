' Handlers for this part of frmMain's ribbon and menu items, most of which forward to other
' frmMain methods or open a dialog or a new-item window. The options command reapplies list,
' calendar and info-tree settings after frmOption closes with bool_0 set. method_355 moves the
' calendar to a date, used by the Today button and the date picker chunk. TimerMail_Tick marks the
' focused mail as read. For IMAP it also writes string_0, string_1, short_1 and int_1 before
' starting a thread that reads them, so these fields must be set before Start. Drops on lvPlan
' turn selected tasks or time rows into calendar entries.
Imports System.Drawing.Printing
Imports Divelements.SandRibbon
Imports System.Threading
Imports Microsoft.VisualBasic.Compatibility
Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmMain
    Inherits RibbonForm
    Implements IMessageFilter


    Private Sub MenuItem_3_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_3.Activate

        Dim newNode As TreeNode
        ' Field captions are refreshed through dbcontact_0 before the dialog opens, and only while
        ' bool_0 is False.
        If bool_0 = False Then
            dbcontact_0.GetFieldCaption()
        End If
        frmOption.ShowDialog()
        ' The dialog's bool_0 is copied before Dispose, and every reapply step below depends on
        ' it.
        Dim open As Boolean = frmOption.bool_0
        frmOption.Dispose()

        If open = True Then

            '1. ListView
            Call LoadWorkHours()

            lvListView.GridLines = CBool(smethod_86("ListView", "GridLines", CStr(0)))

            lvTask.GridLines = CBool(smethod_86("Task", "GridLines", CStr(1)))
            lvInfo.GridLines = CBool(smethod_86("Memo", "GridLines", CStr(0)))

            ' An empty string removes the list's tooltip. A single space keeps one registered, so
            ' the ToolTips setting switches tooltips off or on.
            If CBool(smethod_86("ListView", "ToolTips", CStr(True))) = False Then
                cTT.SetToolTip(lvListView, "")
            Else
                cTT.SetToolTip(lvListView, " ")
            End If

            ' bool_12 is True for any nonzero Calendar/Tips value, so 1 or 5 both turn it on.
            bool_12 = CShort(smethod_86("Calendar", "Tips", CStr(1))) <> 0

            Call ApplyCalendarSettings()

            If CBool(smethod_86("Task", "ToolTips", CStr(1))) = False Then
                cTT.SetToolTip(lvTask, "")
            Else
                cTT.SetToolTip(lvTask, " ")
            End If

            If CBool(smethod_86("Memo", "ToolTips", CStr(1))) = False Then
                cTT.SetToolTip(lvInfo, "")
            Else
                cTT.SetToolTip(lvInfo, " ")
            End If

            '2. Info
            If bool_3 = True Then
                ' VB's And evaluates both operands, so GetInfo runs even when ShowInfo is off. The
                ' node is wanted only when ShowInfo is on and the WinPIMInfo name is not empty.
                If CBool(smethod_86("Memo", "ShowInfo", CStr(0))) And dbnote_0.GetInfo("WinPIMInfo", "Name", "") <> "" Then

                    ' Find with searchAllChildren True checks the whole tree, so the "Info" node
                    ' is added at most once.
                    If tvInfo.Nodes.Find("Info", True).Length = 0 Then
                        newNode = tvInfo.Nodes.Add("Info", dbnote_0.GetInfo("WinPIMInfo", "Name", ""), "Z_BOOKS", "Z_BOOKS")
                        ' The empty child gives the new node something to expand before Expand is
                        ' called.
                        newNode.Nodes.Add("")
                        newNode.Expand()
                    End If

                Else
                    ' RemoveByKey runs only if an "Info" node exists, so turning the option off
                    ' twice does nothing.
                    If tvInfo.Nodes.Find("Info", True).Length > 0 Then
                        tvInfo.Nodes.RemoveByKey("Info")
                    End If
                End If


                ' The diary calendar layout is redone only when Class5.CurrentView is 11. The tree
                ' fills the panel only while the calendar is hidden.
                If Class5.CurrentView = 11 Then
                    PanelCalendar.Visible = CBool(smethod_86("Memo", "ShowDiaryCalendar", CStr(0)))
                    If CBool(smethod_86("Memo", "ShowDiaryCalendar", CStr(0))) Then
                        tvInfo.Dock = DockStyle.None
                    Else
                        tvInfo.Dock = DockStyle.Fill
                    End If
                    ResizeMainControl()
                End If


                ' A ShowTag value of 0 removes the "T_" node. Any other value adds it, and
                ' method_205(False) runs only when the node is newly added.
                If CShort(smethod_86("Memo", "ShowTag", CStr(1))) = 0 Then
                    If tvInfo.Nodes.Find("T_", True).Length > 0 Then
                        tvInfo.Nodes.RemoveByKey("T_")
                    End If
                Else
                    If tvInfo.Nodes.Find("T_", True).Length = 0 Then
                        tvInfo.Nodes.Add("T_", "", "Tag", "Tag")
                        method_205(False)
                    End If
                End If

            End If

            ' method_203 runs after every accepted options dialog, whether or not bool_3 is set.
            Call method_203()

        End If

    End Sub

    ''' <summary>
    ''' Maps Class5.WeekStartDay (1 = Sunday, 2 = Monday, ...) onto the WinForms Day enum, where Monday
    ''' is 0. For example, 2 gives Monday (0) and 7 gives Saturday (5).
    ''' </summary>
    Private Sub ApplyCalendarSettings()
        If Class5.WeekStartDay = 1 Then
            dpNav.FirstDayOfWeek = Day.Sunday
        Else
            dpNav.FirstDayOfWeek = Class5.WeekStartDay - 2
        End If

        ' Week numbers follow the Calendar/ShowWeekNumbers setting each time the options are
        ' applied.
        dpNav.ShowWeekNumbers = CBool(smethod_86("Calendar", "ShowWeekNumbers", CStr(1)))

        SendMessageA_1(dpNav.Handle.ToInt32, 4126, -1, 0)
        ' PanelCalendar_Resize is called directly with Nothing arguments, and only while the panel
        ' is visible.
        If PanelCalendar.Visible = True Then
            Call PanelCalendar_Resize(Nothing, Nothing)
        End If

    End Sub

    Private Sub MenuItem_39_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_39.Activate

        Call method_352()

    End Sub


    ''' <summary>
    ''' Sets Class5.short_118 from the current Class5.CurrentView: 7 gives 4, 9 gives 9, 11 gives 12
    ''' and 13 gives 13. Any other value resets it to 0.
    ''' </summary>
    Private Sub MapViewState()
        Select Case Class5.CurrentView
            Case 7
                Class5.short_118 = 4
            Case 9
                Class5.short_118 = 9
            Case 11
                Class5.short_118 = 12
            Case 13
                Class5.short_118 = 13
            Case Else
                Class5.short_118 = 0
        End Select
    End Sub

    Private Sub Button_44_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_44.Activate

        frmRule.ShowDialog()
        frmRule.Dispose()

    End Sub


    Private Sub MenuItem_40_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_40.Activate

        ' The wizard opens only when smethod_56(False, 3) returns True. short_2 and short_1 are
        ' set before ShowDialog so the wizard can read them.
        If smethod_56(False, 3) = True Then
            frmWizard.short_2 = 7
            frmWizard.short_1 = 0
            frmWizard.ShowDialog()
        End If

    End Sub

    Private Sub MenuItem_41_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_41.Activate

        If smethod_56(False, 0) = True Then
            ' Class5.bool_5 is cleared first so that a value left from an earlier run cannot
            ' trigger method_354. Only a True written during this dialog does.
            Class5.bool_5 = False
            frmWizard.short_1 = 8
            frmWizard.short_2 = 0
            frmWizard.ShowDialog()
            If Class5.bool_5 = True Then
                Call method_354("")
            End If
        End If

    End Sub

    Private Sub MenuItem_43_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_43.Activate

        Call method_354("")

    End Sub

    Private Sub MenuItem_42_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_42.Activate

        frmUser.ShowDialog()
        frmUser.Dispose()

    End Sub

    Private Sub Button_18_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_18.Activate

        '1. Calendar
        Call method_355(Today)

    End Sub

    ''' <summary>
    ''' Moves the calendar to a date. When Class5.CurrentView is not 7 (and bool_10 is off), both
    ''' the stored date and the selection go to the passed date.
    ''' </summary>
    Private Sub method_355(ByVal dateTime_6 As Date)
        ' With bool_10 on, only the picker selection moves and dateTime_0 keeps its value.
        If bool_10 = True Then
            dpNav.SelectionStart = dateTime_6

        Else
            If Class5.CurrentView <> 7 Then
                dateTime_0 = dateTime_6
                dpNav.SelectionStart = dateTime_6
            Else
                ' In view 7, a date outside the visible range is stored and the view is redrawn
                ' through method_238. Its third argument is always True here, since this branch is
                ' reached only in view 7.
                If IsDateVisible(dateTime_6) = False Then
                    dateTime_0 = dateTime_6
                    Call method_238(graphics_0, True, Class5.CurrentView = 7, False, False)
                Else
                    ' A date already visible in view 7 goes to method_262 when bool_13 is off.
                    ' Otherwise method_249 draws on graphics_2 and the picker selection follows.
                    If bool_13 = False Then
                        method_262(dateTime_6, 0)
                    Else
                        Call method_249(graphics_2, dateTime_6, True)
                        dpNav.SelectionStart = dateTime_6
                    End If
                End If
            End If
        End If
    End Sub

    Private Sub RibbonChunk_6_ShowFurtherOptions(ByVal sender As Object, ByVal e As System.EventArgs) Handles RibbonChunk_6.ShowFurtherOptions

        Dim dateDay As Date = dbappointment_0.SelectDate(Nothing, "")
        ' A Date compared with Nothing matches its default value, so an empty result from
        ' SelectDate ends the handler without moving the calendar.
        If dateDay = Nothing Then Exit Sub
        Call method_355(dateDay)

    End Sub

    Private Sub MenuItem_56_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_56.Activate

        mCreateSameCompany_Click(sender, e)

    End Sub

    Private Sub MenuItem_8_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_8.Activate

        mCreateAppointment_Click(sender, e)

    End Sub

    Private Sub MenuItem_9_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_9.Activate

        mCreateTask_Click(sender, e)

    End Sub

    Private Sub MenuItem_4_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_4.Activate

        ' The new appointment opens on today's date with midnight for both time arguments and
        ' empty text fields.
        dbappointment_0.NewWindow(Today, "", #12:00:00 AM#, #12:00:00 AM#, "", "", "", False)

    End Sub

    Private Sub MenuItem_5_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_5.Activate

        dbtask_0.NewWindow("", "", "", 0, "", #12:00:00 PM#, False)

    End Sub

    Private Sub MenuItem_6_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_6.Activate

        Call method_135(#12:00:00 AM#)

    End Sub

    Private Sub MenuItem_7_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_7.Activate

        dbmail_0.NewWindow("", 0, False)

    End Sub


    Private Sub MenuItem_67_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_67.Activate

        ' The parent id comes from taskModule.GetParentTaskId(-1) and is passed as the fourth
        ' NewWindow argument.
        Call dbtask_0.NewWindow("", "", "", taskModule.GetParentTaskId(-1), "", #12:00:00 PM#, False)

    End Sub

    Private Sub MenuItem_68_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_68.Activate
        ' The handler exits early when IsReadOnlyMode returns True. Otherwise the focused task's
        ' Tag, converted with CInt, becomes the fourth NewWindow argument.
        If IsReadOnlyMode() Then Exit Sub
        If Not lvTask.FocusedItem Is Nothing Then
            dbtask_0.NewWindow("", "", "", CInt(lvTask.FocusedItem.Tag), "", #12:00:00 PM#, False)
        End If

    End Sub

    Private Sub MenuItem_0_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_0.Activate

        Dim i As Integer
        Dim attach As String
        Dim attachTemp As String

        ' Each selected mail is saved into the folder returned by smethod_67, and the returned
        ' paths are joined with vbNullChar.
        Dim dir_temp As String = smethod_67()
        For i = 0 To lvMail.Items.Count - 1
            If lvMail.Items(i).Selected = True Then
                attachTemp = mailModule.SaveMessage(CInt(lvMail.Items(i).Tag), dir_temp, "")
                ' An unassigned String compares equal to "" in VB, so the first path gets no
                ' leading separator. For paths A and B the result is A, Chr(0), B.
                If attach <> "" Then
                    attach = attach & vbNullChar
                End If
                attach = attach & attachTemp
            End If
        Next
        ' With no selected mail, or only empty saved paths, no compose window opens.
        If attach = "" Then Exit Sub

        ' The joined paths are passed after an "attach=" prefix as NewWindow's first argument.
        Call dbmail_0.NewWindow("attach=" & attach, 0, False)

    End Sub

    Private Sub Button_24_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_24.Activate

        Call MarkTasksComplete()

    End Sub

    Private Sub MarkTasksComplete()
        Dim i As Integer

        ' Items.Count is read again on every pass, so rows added by ShowChildren during the loop
        ' are also visited. Each row whose state is Collapsed gets ShowChildren with its Tag id.
        While i <> lvTask.Items.Count
            If taskModule.GetItemState(i, 0) = TaskListController.ExpandState.Collapsed Then
                Call taskModule.ShowChildren(CInt(lvTask.Items(i).Tag), True)
            End If
            i = i + 1
        End While
    End Sub

    Private Sub Button_19_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_19.Activate

        Call MoveFocusedTaskDown()

    End Sub

    Private Sub Button_20_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_20.Activate

        Call MoveFocusedTaskUp()

    End Sub


    Private Sub Button_43_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button_43.Activate

        Call MoveSelectedMails()

    End Sub

    Private Sub MenuItem_63_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_63.Activate

        frmSpam.ShowDialog()
        frmSpam.Dispose()

    End Sub

    Private Sub OnPickDateItemClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        RibbonChunk_6_ShowFurtherOptions(sender, e)
    End Sub


    Private Sub MenuItem_10_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_10.Activate

        mTemplateNew_Click(sender, e)

    End Sub

    Private Sub MenuItem_11_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_11.Activate

        mTemplateEdit_Click(sender, e)

    End Sub

    Private Sub popup_20_BeforePopup(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs)
        ' The menu and its two items are built only while popup_20 is empty, so later openings
        ' reuse them without adding duplicate handlers.
        If popup_20.Items.Count = 0 Then
            Me.menuItem_94 = New Divelements.SandRibbon.MenuItem()
            Me.menuItem_94.Text = ResourceStrings.GetString(10490)
            AddHandler menuItem_94.Activate, AddressOf Me.menuItem_94_Activate
            Me.menuItem_95 = New Divelements.SandRibbon.MenuItem()
            Me.menuItem_95.Text = ResourceStrings.GetString(10491)
            AddHandler menuItem_95.Activate, AddressOf Me.menuItem_95_Activate
            menu_0 = New Divelements.SandRibbon.Menu()
            menu_0.Items.Add(menuItem_94)
            menu_0.Items.Add(menuItem_95)
            popup_20.Items.Add(menu_0)
        End If
    End Sub

    Private Sub Popup_5_BeforePopup(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_5.BeforePopup

        ' ResourceLoadRibbonStrings runs on the popup's first item only while MenuItem_22's text
        ' is numeric.
        If IsNumeric(MenuItem_22.Text) Then
            common_0.ResourceLoadRibbonStrings(sender.Items(0))
        End If


        Call smethod_80(MenuItem_23)
        ' The seven dial items are passed string 10429 and the two fax items string 10430, each
        ' with False.
        Call ContactInfoEnable(MenuItem_13, 10429, False)
        Call ContactInfoEnable(MenuItem_14, 10429, False)
        Call ContactInfoEnable(MenuItem_15, 10429, False)
        Call ContactInfoEnable(MenuItem_16, 10429, False)
        Call ContactInfoEnable(MenuItem_17, 10429, False)
        Call ContactInfoEnable(MenuItem_18, 10429, False)
        Call ContactInfoEnable(MenuItem_19, 10429, False)
        Call ContactInfoEnable(MenuItem_20, 10430, False)
        Call ContactInfoEnable(MenuItem_21, 10430, False)

        MenuItem_28.Visible = Class5.bool_11 Or Class5.bool_12
        ' Each address item's caption is built from format string 10488 with a resource name. The
        ' item is shown only when IsEmptyAddress returns False for its field number.
        MenuItem_53.Text = ResourceStrings.FormatString(10488, ResourceStrings.GetString(30069), "", "")
        MenuItem_53.Visible = Not dbcontact_0.IsEmptyAddress(11, False)
        MenuItem_54.Text = ResourceStrings.FormatString(10488, ResourceStrings.GetString(30068), "", "")
        MenuItem_54.Visible = Not dbcontact_0.IsEmptyAddress(23, False)
        MenuItem_55.Text = ResourceStrings.FormatString(10488, ResourceStrings.GetString(30103), "", "")
        MenuItem_55.Visible = Not dbcontact_0.IsEmptyAddress(55, False)
        ' The web items show only when their contact field (ExtendField3 or URL1) is not empty.
        MenuItem_26.Visible = dbcontact_0.GetField(DBContact.ContactFields.ExtendField3) <> ""
        MenuItem_27.Visible = dbcontact_0.GetField(DBContact.ContactFields.URL1) <> ""
        ' This assignment replaces the earlier one. The IM item needs Class5.bool_11 or bool_12,
        ' and a non-empty IMGroup field.
        MenuItem_28.Visible = (Class5.bool_11 Or Class5.bool_12) And dbcontact_0.GetField(DBContact.ContactFields.IMGroup) <> ""
    End Sub

    Private Sub Popup_4_BeforePopup(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_4.BeforePopup

        ' RebuildRibbonPopup runs before smethod_78 sets up MenuItem_12.
        Call RebuildRibbonPopup(sender)
        Call smethod_78(MenuItem_12)

    End Sub

    Private Sub MenuItem_58_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_58.Activate

        mSMSSelect_Click(sender, e)

    End Sub

    Private Sub MenuItem_57_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_57.Activate

        mGSMMsg_Click(sender, e)

    End Sub


    Private Sub MenuItem_21_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_21.Activate

        mFaxH_Click(sender, e)

    End Sub

    Private Sub MenuItem_20_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_20.Activate

        mFaxS_Click(sender, e)

    End Sub

    Private Sub MenuItem_19_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_19.Activate

        mDialBP_Click(sender, e)

    End Sub
    Private Sub MenuItem_18_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_18.Activate

        Call mDialMP2_Click(sender, e)

    End Sub

    Private Sub MenuItem_17_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_17.Activate

        Call mDialMP_Click(sender, e)

    End Sub

    Private Sub MenuItem_16_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_16.Activate

        Call mDialHP2_Click(sender, e)

    End Sub

    Private Sub MenuItem_15_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_15.Activate

        Call mDialHP_Click(sender, e)

    End Sub

    Private Sub MenuItem_14_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_14.Activate

        Call mDialSP2_Click(sender, e)

    End Sub

    Private Sub MenuItem_13_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_13.Activate

        Call mDialSP_Click(sender, e)

    End Sub

    Private Sub MenuItem_22_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_22.Activate

        mMailEmpty_Click(sender, e)

    End Sub

    Private Sub MenuItem_24_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_24.Activate

        Call mMailSelect_Click(sender, e)

    End Sub

    Private Sub MenuItem_25_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_25.Activate

        mCopyMail_Click(sender, e)

    End Sub

    Private Sub MenuItem_26_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_26.Activate

        Call mWWWS_Click(sender, e)

    End Sub
    Private Sub MenuItem_27_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_27.Activate

        Call mWWWPersonal_Click(sender, e)

    End Sub

    Private Sub MenuItem_28_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_28.Activate

        mSendIM_Click(sender, e)

    End Sub

    Private Sub MenuItem_29_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_29.Activate

        mMailModuleNew_Click(sender, e)

    End Sub

    Private Sub TimerMail_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TimerMail.Tick

        ' Any runtime error, such as a missing FocusedItem or SelectedNode, jumps to L0 and is
        ' cleared, so a failed tick does nothing.
        On Error GoTo L0

        ' The timer is disabled first, so each start produces at most one tick.
        TimerMail.Enabled = False

        ' The mail is marked read only if the focused row and the bound panel still show the
        ' timer's mail. For TimerMail.Tag 42, the row's Tag must be 42 and the panel tag "Mail_42"
        ' or "$Mail_42". And evaluates both sides.
        If lvMail.FocusedItem.Tag = TimerMail.Tag And (dbmail_0.BindPanel.Tag = "Mail_" & TimerMail.Tag Or dbmail_0.BindPanel.Tag = "$Mail_" & TimerMail.Tag) Then

            ' For Tag 42 the statement is "update main set unread=0 where ROWID=42". CLng makes
            ' the id numeric in the SQL text.
            dbmail_0.Execute("update main set unread=0 where ROWID=" & CLng(TimerMail.Tag), True)

            lvMail.FocusedItem.Font = VB6.FontChangeBold(lvMail.FocusedItem.Font, False)

            ' method_271 gets the selected mail folder node's name and -1 after the row loses its
            ' bold font.
            Call method_271(tvMail.SelectedNode.Name, -1)

            If dbmail_0.IsIMAP() = True Then
                ' These fields carry the folder, account number, library name and int_1 to
                ' RunImapFlagUpdate. They are assigned before Start, and a later write before the
                ' thread reads them would change what it sends.
                string_0 = mailModule.GetFolderName()
                short_1 = mailModule.GetAccountNumber(Nothing)
                string_1 = CStr(dbmail_0.GetField(DBMail.EMailFields.LibraryName))
                int_1 = 0 'False
                Dim mythr As New Threading.Thread(AddressOf RunImapFlagUpdate)
                mythr.Start()
            End If
        End If

L0:
        Err.Clear()

    End Sub

    ''' <summary>
    ''' Runs on its own thread with a new ImapMailSync and sets the Rebex IMAP Seen flag, using the
    ''' values stored by TimerMail_Tick.
    ''' </summary>
    Private Sub RunImapFlagUpdate()
        Dim x As New ImapMailSync
        x.SetMessageFlags(string_0, string_1, int_1, Rebex.Net.ImapMessageFlags.Seen, short_1)
    End Sub

    Private Sub RunImapMove()
        ' Reads the shared string_1, string_0 and short_1, so they must be assigned before the
        ' thread that runs this starts.
        Dim x As New ImapMailSync
        x.MoveMessages(string_1, string_0, short_1)
    End Sub

    Private Sub RunImapCopy()
        ' Besides the fields used for a move, this also reads string_2, which must be set before
        ' the thread starts.
        Dim x As New ImapMailSync
        x.CopyMessages(string_1, string_0, string_2, short_1)
    End Sub

    Private Sub Popup_1_BeforePopup(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_1.BeforePopup
        Dim menuX As Divelements.SandRibbon.Menu
        Dim i As Integer
        Dim menu_temp As Divelements.SandRibbon.MenuItem

        RebuildRibbonPopup(sender)

        menuX = Popup_1.Items(0)
        ' Counting down from the end removes every item from index 2 upward, so the first two
        ' entries stay and the account list is rebuilt on each opening.
        For i = menuX.Items.Count - 1 To 2 Step -1
            menuX.Items.RemoveAt(i)
        Next i


        i = 0
        ' Accounts are read as MailAccount1, MailAccount2 and so on until one has an empty Mail
        ' value. Accounts with a non-empty Deleted value are skipped. With accounts 1–3 where 2 is
        ' deleted and 4 has no Mail, items appear for 1 and 3.
        Do
            i = i + 1
            If smethod_86("MailAccount" & i, "Mail", "") = "" Then
                Exit Do
            End If

            If smethod_86("MailAccount" & i, "Deleted", "") = "" Then
                menu_temp = New Divelements.SandRibbon.MenuItem
                menu_temp.Text = smethod_86("MailAccount" & i, "From", "")
                ' The Tag keeps the account's Mail value for Ribbon_OnMButtonClick.
                menu_temp.Tag = smethod_86("MailAccount" & i, "Mail", "")
                menu_temp.GroupName = "Account"

                ' Each added item shares the "Account" group and one handler, which tells accounts
                ' apart by Tag.
                AddHandler menu_temp.Activate, AddressOf Ribbon_OnMButtonClick
                menuX.Items.Add(menu_temp)
            End If
        Loop

    End Sub

    Private Sub Ribbon_OnMButtonClick(ByVal sender As Object, ByVal e As EventArgs)
        ' The clicked item's Tag is passed as the first argument with True, True, False.
        ' MenuItem_30 instead passes "*" with False, True, False.
        method_276(CStr(sender.Tag), True, True, False)
    End Sub

    Private Sub MenuItem_30_Activate(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem_30.Activate
        method_276("*", False, True, False)
    End Sub

    Private Sub lvPlan_DragDrop(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles lvPlan.DragDrop
        Dim i As Integer
        Dim strIndex As String
        Dim num As Integer

        ' When Class5.CurrentView is 9, tasks dropped on the plan become appointments on dateTime_0.
        If Class5.CurrentView = 9 Then
            method_363(lvTask, dateTime_0)
        Else
            ' When lvTime has focus, the ids of selected rows named like "Time_*" are parsed and
            ' joined with commas, for example "3,8". The list goes to method_217 with a noon time.
            If lvTime.Focused = True Then
                For i = 0 To lvTime.Items.Count - 1
                    If lvTime.Items(i).Selected = True Then
                        If lvTime.Items(i).Name Like "Time_*" Then
                            ParseItemId(lvTime.Items(i).Name, num)
                            AppendDelimited(strIndex, CStr(num), ",", False)
                        End If
                    End If
                Next
                method_217(strIndex, #12:00:00 PM#)
            Else
                ' Without lvTime focus, the single id in int_2 is used.
                method_217(CStr(int_2), #12:00:00 PM#)
            End If
        End If
    End Sub


    Private Sub method_363(ByVal listView_0 As ListView, ByVal dateTime_6 As Date)
        Dim i As Integer
        Dim strLV As String
        Dim strInfo As String
        Dim temp As String()
        strLV = GetSelectedIds(listView_0)
        ' Quotes in the id list are doubled and commas become "','". An id list of "3,8" gives
        ' ROWID in ('3','8').
        strInfo = dbtask_0.Query("select Body,Contacts,Categories,Subject from main where ROWID in ('" & Replace(Replace(strLV, "'", "''"), ",", "','") & "')")
        ' Rows come back separated by vbNullChar and fields by Chr(1), in select order: Body,
        ' Contacts, Categories, Subject.
        temp = Split(strInfo, vbNullChar)
        For i = 0 To UBound(temp)
            Dim item As String() = Split(temp(i), Chr(1))
            ' Contacts (item 1) goes second and Body (item 0) sixth. Both time arguments are
            ' midnight, with 0 in fifth place, and every entry uses the passed date.
            calendarModule.NewWindow(dateTime_6, item(1), #12:00:00 AM#, #12:00:00 AM#, 0, item(0), item(2), item(3))
        Next
    End Sub

End Class
End Namespace
