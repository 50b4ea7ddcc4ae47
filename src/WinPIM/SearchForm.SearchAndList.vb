' Handles searching and the result list on the search form: it checks the find text against the
' chosen logic and type, sums numbers found in list entries, lists calendar exception dates, and
' opens or removes list items. Option Compare Text makes the default = and InStr comparisons here
' case-insensitive, which affects how statistic tags are matched. Form load assigns the five
' WithEvents data sources whose DBChange events drive the QueueTabUpdate handlers. Each handler
' moves onto the UI thread and passes its own tab number to UpdateTabIfSelected. Form close sets
' those sources to Nothing, which detaches the handlers, and clears the open flag that load set.
Option Compare Text

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Friend Class SearchForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores 1 or 0 under Setting/RecycleBin and switches the main window's button image between
    ''' full and empty, based only on whether lvReport holds any items.
    ''' </summary>
    Private Sub UpdateRecycleBinIcon()
        AppState.WriteStringToProfileString("WinPIM", "Setting", "RecycleBin", IIf(lvReport.Items.Count <> 0, 1, 0))

        My.Forms.MainForm.RecycleBinButton.Image = IIf(lvReport.Items.Count <> 0, My.Resources.RecycleBinFull, My.Resources.RecycleBinEmpty)
    End Sub

    ''' <summary>
    ''' Adds one list item for each valid date in a calendar record's comma-separated ExceptList.
    ''' Fields come back in query order: 0 ROWID, 1 Body, 2 ExceptList, 3 Subject. Record 42 with
    ''' two entries gives keys E0C_42 and E1C_42. Keys that already exist are skipped, so calling
    ''' this again adds no duplicates. An entry that is not a date is skipped but still uses up its
    ''' index.
    ''' </summary>
    Private Sub LoadCalendarEntries()
        Dim dateIndex As Integer
        Dim recordIndex As Integer
        Dim ExceptRecords As Object
        Dim recordFields As Object
        Dim ItemDate As Object
        Dim queryResult As String

        ' Records come back separated by Chr(0) and fields by Chr(1). Both splits use binary
        ' comparison so that these control characters are matched exactly.
        queryResult = AppState.CalendarDb.Query("select ROWID,Body,ExceptList,Subject from Main where ExceptList<>''")

        ' Splitting an empty result would give one empty record, and reading recordFields(2) from
        ' it would index past its fields.
        If queryResult = "" Then Exit Sub

        ExceptRecords = Split(queryResult, Chr(0), , CompareMethod.Binary)
        For recordIndex = 0 To UBound(ExceptRecords)
            recordFields = Split(ExceptRecords(recordIndex), Chr(1), , CompareMethod.Binary)
            ItemDate = Split(recordFields(2), ",")
            For dateIndex = 0 To UBound(ItemDate)
                If Not lvReport.ContainsItem("E" & dateIndex & "C_" & recordFields(0)) Then
                    If IsDate(ItemDate(dateIndex)) Then
                        Dim Item = New ListViewItem(AppState.BuildItemCaption(recordFields(3), recordFields(1)) & " (" & CDate(ItemDate(dateIndex)) & ")", "CALENDAR")
                        Item.Name = "E" & dateIndex & "C_" & recordFields(0)
                        Item.SubItems.Add(ResourceStrings.LoadCaption(30114))
                        Item.SubItems.Add("")
                        Item.SubItems.Add("")
                        ' The tag 30114 is the same caption number that OpenItem checks on tab 7
                        ' to open the entry as an appointment. SubItems(1).Tag keeps the raw date
                        ' text.
                        Item.Tag = CStr(30114)
                        Item.SubItems(1).Tag = ItemDate(dateIndex)
                        lvReport.AddItem(Item)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Validation runs only when the logic item's ItemData is between 1 and 7. For any other logic
    ''' the function returns True and leaves SearchValue and SearchValue2 unchanged.
    ''' </summary>
    Private Function CanRunSearch() As Boolean
        If VB6.GetItemData(cboLogic, cboLogic.SelectedIndex) > 0 And VB6.GetItemData(cboLogic, cboLogic.SelectedIndex) < 8 Then
            ' Position 6 of the logic list takes a range written as "a//b". For example,
            ' "2020//2021" gives SearchValue "2020" and SearchValue2 "2021", and both values must
            ' pass validation.
            If cboLogic.SelectedIndex = 6 Then
                Dim separatorPos = InStr(txtFind.Text, "//")
                If separatorPos <> 0 Then
                    SearchValue = Strings.Left(txtFind.Text, separatorPos - 1)
                    SearchValue2 = Mid(txtFind.Text, separatorPos + 2)

                    If Not IsValidSearchValue(SearchValue) OrElse Not IsValidSearchValue(SearchValue2) Then GoTo Error_rutine
                Else
                    Call ShowInvalidInput()
                    GoTo Error_rutine
                End If
            Else
                SearchValue2 = ""
                SearchValue = txtFind.Text
                If Not IsValidSearchValue(SearchValue) Then GoTo Error_rutine
            End If
        End If

        CanRunSearch = True
        Exit Function

Error_rutine:
        CanRunSearch = False
        Exit Function

    End Function

    ''' <summary>
    ''' Checks the value against the date type selected in cboType. Tab 4 with field ItemData 10
    ''' skips all checks, and so does any type index above 3.
    ''' </summary>
    Private Function IsValidSearchValue(ByVal value As Object) As Boolean
        If TabStrip.SelectedIndex + 1 = 4 And VB6.GetItemData(cboFields, cboFields.SelectedIndex) = 10 Then
            GoTo abc
        End If

        Select Case cboType.SelectedIndex
            Case 0
                ' Year type: "2020" becomes "2020-1-1" before the date test.
                If Not IsDate(value & "-1-1") Then
                    Call ShowInvalidInput()
                    IsValidSearchValue = False
                    Exit Function
                End If
            Case 1
                ' Month type: "5" becomes "2000-5-1", so only the month part has to be valid.
                If Not IsDate("2000-" & value & "-1") Then
                    Call ShowInvalidInput()
                    IsValidSearchValue = False
                    Exit Function
                End If
            Case 2, 3
                If Not IsDate(value) Then
                    Call ShowInvalidInput()
                    IsValidSearchValue = False
                    Exit Function
                End If
        End Select

abc:
        IsValidSearchValue = True
    End Function


    ''' <summary>
    ''' Selects all of the find text and gives it focus, so after the message the user can type over
    ''' the bad value directly.
    ''' </summary>
    Private Sub ShowInvalidInput()
        With txtFind
            .SelectionStart = 0
            .SelectionLength = Len(.Text)
            .Focus()
        End With
        _helpRequestCount = 200
        MsgBox(ResourceStrings.LoadCaption(21708), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information)
    End Sub

    ''' <summary>
    ''' CurListName holds the current folder name only while the find runs. It is cleared afterwards
    ''' so that later plain finds are not limited to that folder.
    ''' </summary>
    Private Sub OnFindClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFindSubset.Click
        CurListName = AppState.GetFolderName(lvReport)
        OnFindClicked(cmdFind, New System.EventArgs())
        CurListName = ""
    End Sub

    ''' <summary>
    ''' When the form is not maximized, its height grows or shrinks by the frame height plus 120
    ''' twips, so the other controls keep their size. When maximized, OnFormResize does the layout
    ''' instead. The arrows on the button point the way the next click will go.
    ''' </summary>
    Private Sub OnStatisticToggleClick(ByVal sender As System.Object, ByVal e As System.EventArgs)
        fraStatistic.Visible = Not fraStatistic.Visible

        If Me.WindowState = FormWindowState.Maximized Then
            Call OnFormResize(Me, New System.EventArgs())
        Else
            If Not fraStatistic.Visible Then
                Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) - VB6.PixelsToTwipsY(fraStatistic.Height) - 120)
            Else
                Me.Height = VB6.TwipsToPixelsY(VB6.PixelsToTwipsY(Me.Height) + VB6.PixelsToTwipsY(fraStatistic.Height) + 120)
            End If
        End If

        If fraStatistic.Visible Then
            cmdStatistic.Text = "<< " & ResourceStrings.LoadCaption(21922)
        Else
            cmdStatistic.Text = ResourceStrings.LoadCaption(21922) & " >>"
        End If
    End Sub

    ''' <summary>
    ''' Totals the numbers marked by a tag such as "$*" in the list column chosen by cboStatField's
    ''' ItemData. The tag must contain "*" and must not be only "*" or blank. The text before the
    ''' first "*" is the prefix and the text after it is the suffix. With a prefix, every prefix
    ''' match is scanned forward, up to the suffix when there is one. With no prefix, every suffix
    ''' match is scanned backward. Zero values are never counted.
    ''' </summary>
    Private Sub CalculateStatistic(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSum.Click
        Dim CharIndex As Integer
        Dim ic As Integer
        Dim ic2 As Integer
        Dim Records As Integer
        Dim Total As Single
        Dim FactorValue As Single

        If InStr(txtStatTag.Text, "*") = 0 Or Trim(txtStatTag.Text) = "*" Or Trim(txtStatTag.Text) = "" Then
            _helpRequestCount = 440
            MsgBox(ResourceStrings.LoadCaption(21928), MsgBoxStyle.Critical Or MsgBoxStyle.Question Or MsgBoxStyle.MsgBoxHelp)
        Else
            Dim Position As Integer
            Dim Suffix As String
            Dim Prefix As String
            Dim Sign As Boolean
            Dim SuffixPosition As Integer
            Dim Factor As String
            Dim FieldValue As String

            Position = InStr(txtStatTag.Text, "*")
            Prefix = Strings.Left(txtStatTag.Text, Position - 1)
            Suffix = Mid(txtStatTag.Text, Position + 1)

            For ic = 0 To lvReport.Items.Count - 1
                FieldValue = lvReport.Items(ic).SubItems(VB6.GetItemData(cboStatField, cboStatField.SelectedIndex)).Text
                Sign = False
                Position = 0
                ' Each row starts at NextMatch_ so that FactorValue is reset and the prefix or
                ' suffix scan is chosen before the first search.
                GoTo NextMatch_

Loop_:
                ' Searching from Position + 1 moves past the last match, so each row ends at Done_
                ' once no more matches are found.
                Position = InStr(Position + 1, FieldValue, Prefix)
                If Position = 0 Then GoTo Done_

                If Suffix = "" Then
                    ' Widens the text after the prefix one character at a time, keeping the last
                    ' value that parsed, and stops at the first text that is not numeric. For
                    ' "cost $12 and $3" this reads "1" and then "12" and stops at "12 a", giving
                    ' 12; the next match gives 3.
                    For CharIndex = Position + Len(Prefix) To Len(FieldValue)
                        Factor = Mid(FieldValue, Position + Len(Prefix), CharIndex - (Position + Len(Prefix) - 1))
                        If Not (IsNumeric(Factor) Or Factor.Trim() = "") Then
                            Exit For
                        Else
                            FactorValue = Val(Factor)
                        End If
                    Next CharIndex
                    If FactorValue <> 0 Then
                        Total = Total + FactorValue
                        Records = Records + 1
                        Sign = True
                    End If
                Else
                    ' The suffix is searched for only after the prefix. A prefix with no suffix
                    ' after it adds nothing, and neither does text between them that is not
                    ' numeric, because FactorValue stays 0.
                    SuffixPosition = InStr(Position + Len(Prefix), FieldValue, Suffix)
                    If SuffixPosition <> 0 Then
                        Factor = Mid(FieldValue, Position + Len(Prefix), SuffixPosition - Position - Len(Prefix))
                        If IsNumeric(Factor) Or Factor.Trim() = "" Then
                            FactorValue = Val(Factor)
                        End If
                        If FactorValue <> 0 Then
                            Total = Total + FactorValue
                            Records = Records + 1
                            Sign = True
                        End If
                    End If
                End If

                GoTo NextMatch_

Loop_2:
                Position = InStr(Position + 1, FieldValue, Suffix)
                If Position = 0 Then GoTo Done_

                ' Widens backward from the suffix. With tag "*kg" and field "5 kg", the text " "
                ' parses as 0 and then "5 " as 5, so 5 is added.
                For CharIndex = Position - 1 To 1 Step -1
                    Factor = Mid(FieldValue, CharIndex, Position - CharIndex)
                    If IsNumeric(Factor) Or Factor.Trim() = "" Then
                        FactorValue = Val(Factor)
                    Else
                        Exit For
                    End If
                Next CharIndex

                If FactorValue <> 0 Then
                    Total = Total + FactorValue
                    Records = Records + 1
                    Sign = True
                End If

NextMatch_:
                FactorValue = 0

                If Prefix <> "" Then
                    GoTo Loop_
                Else
                    GoTo Loop_2
                End If

Done_:
                ' ic2 counts rows that had at least one nonzero number. Records counts every
                ' number that was added.
                If Sign Then ic2 = ic2 + 1

            Next ic
            ' The tag is shown with its "*" replaced by the total. For example, "$*" over 12 and 3
            ' shows "$15", together with 1 row and 2 values.
            txtResult.Text = ResourceStrings.FormatCaption(21927, ic2, Records, Replace(txtStatTag.Text, "*", Total))
        End If
    End Sub

    ''' <summary>
    ''' DBChange may be raised off the UI thread, so Invoke runs the update on the form's thread
    ''' before it returns. The array follows the callback's parameter order (tab, changeType, key).
    ''' changeFlags is not used.
    ''' </summary>
    Private Sub QueueTabUpdate4(ByVal changeType As Short, ByVal key As String, ByVal changeFlags As Short) Handles MailSource.DBChange
        If Me.InvokeRequired Then
            Dim callback As New StyleActionCallback(AddressOf UpdateTabIfSelected)
            Me.Invoke(callback, New Object() {CShort(4), changeType, key})
        Else
            UpdateTabIfSelected(4, changeType, key)
        End If
    End Sub

    Private Sub QueueTabUpdate1(ByVal changeType As Short, ByVal key As String, ByVal changeFlags As Short) Handles AppointmentSource.DBChange
        If Me.InvokeRequired Then
            Dim callback As New StyleActionCallback(AddressOf UpdateTabIfSelected)
            Me.Invoke(callback, New Object() {CShort(1), changeType, key})
        Else
            UpdateTabIfSelected(1, changeType, key)
        End If
    End Sub

    Private Sub QueueTabUpdate0(ByVal changeType As Short, ByVal key As String, ByVal changeFlags As Short) Handles ContactSource.DBChange
        If Me.InvokeRequired Then
            Dim callback As New StyleActionCallback(AddressOf UpdateTabIfSelected)
            Me.Invoke(callback, New Object() {CShort(0), changeType, key})
        Else
            UpdateTabIfSelected(0, changeType, key)
        End If
    End Sub

    ''' <summary>
    ''' Tab numbers are zero-based, the same as TabStrip.SelectedIndex: 0 contacts, 1 appointments,
    ''' 2 tasks, 3 notes, 4 mail. Only changeType 2 is handled, and it removes the items with that
    ''' key only when the source's tab is showing. On Error Resume Next ignores any error during the
    ''' removal.
    ''' </summary>
    Private Sub UpdateTabIfSelected(ByVal tabNumber As Short, ByVal changeType As Short, ByVal key As String)
        On Error Resume Next

        Select Case changeType
            Case 2
                If TabStrip.SelectedIndex = tabNumber Then
                    lvReport.RemoveItemsByKeys(key)
                End If
        End Select
    End Sub

    Private Sub QueueTabUpdate3(ByVal changeType As Short, ByVal key As String, ByVal changeFlags As Short) Handles NoteSource.DBChange
        If Me.InvokeRequired Then
            Dim callback As New StyleActionCallback(AddressOf UpdateTabIfSelected)
            Me.Invoke(callback, New Object() {CShort(3), changeType, key})
        Else
            UpdateTabIfSelected(3, changeType, key)
        End If
    End Sub

    Private Sub QueueTabUpdate2(ByVal changeType As Short, ByVal key As String, ByVal changeFlags As Short) Handles TaskSource.DBChange
        If Me.InvokeRequired Then
            Dim callback As New StyleActionCallback(AddressOf UpdateTabIfSelected)
            Me.Invoke(callback, New Object() {CShort(2), changeType, key})
        Else
            UpdateTabIfSelected(2, changeType, key)
        End If
    End Sub

    Private Sub OnSearchReady(ByVal sender As System.Object, ByVal e As System.EventArgs)
        AppState.ReportMode = True
    End Sub

    ''' <summary>
    ''' The search controls are set up before OnTabChanged so the tab change can fill them.
    ''' Assigning the WithEvents sources later connects their DBChange handlers only once the list
    ''' is ready.
    ''' </summary>
    Private Sub OnFormLoad(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If AppState.StartedFromTray Then
            My.Forms.MainForm.ShowMainWindow()
        End If
        AppState.MhtBuilder.ResourceLoadFormStrings(Me)
        PanelSearch.BackColor = StatTab.BackColor
        lvReport.SmallImageList = My.Forms.MainForm.ImageList1
        AppState.Contacts.GetFieldCaption()
        If Not AppState.StartedFromTray Then
            TabStrip.SelectedIndex = 0
        End If
        ControlBinder.InitSearchControls(txtGroup, cmdGroup, cboFields, cboType, cboLogic, txtFind, cboValue)
        OnTabChanged(TabStrip, e)
        ResetSearch()
        cmdStatistic.Text = ResourceStrings.LoadCaption(21922) & " >>"
        _accountAddresses = LCase(AppState.Mails.GetAllAccountsAddress(True, False, ""))
        ContactSource = AppState.Contacts
        AppointmentSource = AppState.CalendarDb
        TaskSource = AppState.Tasks
        NoteSource = AppState.Notes
        MailSource = AppState.Mails
        OnFormResize(sender, Nothing)
        ' TipsTime is stored in seconds and defaults to 10, so the default delay is 10000 ms.
        ToolTipControl.AutoPopDelay = CInt(CDbl(AppState.ReadProfileString("Setting", "TipsTime", 10)) * 1000)
        ToolTipControl.SetToolTip(lvReport, " ")
        ToolTipControl.Tag = ""
        AppState.SearchFormOpen = True
    End Sub

    Private Sub ResetSearch()
        Me.Text = ResourceStrings.LoadCaption(2000) & " - " & AppState.AppTitle & " - " & ResourceStrings.LoadCaption(10458)
        AppState.Contacts.GetFieldCaption()
        txtFind.Text = ""
        UpdateStatusText()
    End Sub

    ''' <summary>
    ''' Returns an image key. An empty name means a company, and gender 0, 1 or 2 picks a person
    ''' label. Any other gender returns Nothing.
    ''' </summary>
    Private Function GetTypeLabel(ByVal personName As String, ByVal gender As Short) As String
        If personName = "" Then
            GetTypeLabel = "COMPANY"
        Else
            Select Case gender
                Case 0
                    GetTypeLabel = "Contact"
                Case 1
                    GetTypeLabel = "WOMAN"
                Case 2
                    GetTypeLabel = "MAN"
            End Select
        End If
    End Function

    Private Sub FitControlWidth(ByVal ctl As Control)
        With ctl
            ' Stretches the control up to 25 pixels short of cmdFind's left edge.
            .Width = cmdFind.Left - .Left - 25
        End With
    End Sub

    ''' <summary>
    ''' Setting the WithEvents sources to Nothing removes the DBChange handlers, so a closed form no
    ''' longer gets change events.
    ''' </summary>
    Private Sub OnFormClosed(ByVal sender As System.Object, ByVal e As FormClosedEventArgs)
        AppState.SearchFormOpen = False
        ContactSource = Nothing
        AppointmentSource = Nothing
        TaskSource = Nothing
        NoteSource = Nothing
        MailSource = Nothing
        AppState.UpdateMainWindow(False)
    End Sub

    Private Sub OnListKeyDown(ByVal sender As System.Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Delete Then
            DeleteSelectedItems()
        End If
    End Sub

    Private Sub OnListMouseActivate(ByVal sender As System.Object, ByVal e As MouseEventArgs)
        ' GetItemAt returns Nothing when the click is not on an item, and OpenItem then does
        ' nothing.
        OpenItem(lvReport.GetItemAt(e.X, e.Y))
    End Sub

    ''' <summary>
    ''' On tabs 1 to 5, Tag holds the record id. Tab 7 mixes record kinds, so there the id comes
    ''' from item.Name and Tag holds the caption number of the kind, such as 30114 for calendar
    ''' entries. Folder items and tab 6 open nothing.
    ''' </summary>
    Private Sub OpenItem(ByVal item As ListViewItem)
        Dim recordId As Long

        If item Is Nothing Then Exit Sub
        If item.ImageKey = "Folder" Then Exit Sub

        Select Case TabStrip.SelectedIndex + 1
            Case 1
                AppState.Contacts.Show(CInt(item.Tag), False, "", _highlightText)
            Case 2
                AppState.AppointmentIndex.ShowAppointment(CInt(item.Tag), 0, Date.MinValue, False)
            Case 3
                AppState.Tasks.Show(CInt(item.Tag), False)
            Case 4
                AppState.Notes.Show(CInt(item.Tag), False, "", _highlightText)
            Case 5
                AppState.Mails.Show(CInt(item.Tag), False, _highlightText)
            Case 7
                AppState.GetRecordIdFromKey(item.Name, recordId)
                Select Case item.Tag
                    Case 30110S
                        AppState.Contacts.Show(CInt(recordId), False, "", "")
                    Case 30114S
                        AppState.AppointmentIndex.ShowAppointment(CInt(recordId), 0, Date.MinValue, False)
                    Case 30115S
                        AppState.Tasks.Show(CInt(recordId), False)
                    Case 30117S
                        AppState.Notes.Show(CInt(recordId), False, "", "")
                    Case 10414S
                        AppState.Mails.Show(CInt(recordId), False, "")
                End Select
        End Select
    End Sub

    Private Sub RememberMousePosition(ByVal sender As System.Object, ByVal e As MouseEventArgs)
        _popupX = e.X
        _popupY = e.Y
    End Sub

    ''' <summary>
    ''' MouseButtons.Left is &amp;H100000 and Right is &amp;H200000, so the division gives 1 for the
    ''' left button and 2 for the right. Only a right click on an item opens the menu, but the
    ''' status text is updated after every mouse-up.
    ''' </summary>
    Private Sub ShowItemContextMenu(ByVal sender As System.Object, ByVal e As MouseEventArgs)
        Dim mouseButton As Short = e.Button \ &H100000
        Dim x As Single = e.X
        Dim y As Single = e.Y
        Dim item As ListViewItem = lvReport.GetItemAt(x, y)

        If mouseButton = 2 Then
            If Not item Is Nothing Then
                If TabStrip.SelectedIndex + 1 = 1 Then
                    ' On the contacts tab, the clicked contact is set as the current pointer
                    ' before the menu opens, so menu commands act on that contact.
                    _contact.SetPointer(CStr(item.Tag))
                End If
                GridContextMenu.Show(CType(sender, Control), e.X, e.Y)
            End If
        End If
        UpdateStatusText()
    End Sub
End Class
End Namespace
