' This code filters the mail list from option nodes in tvFilter, builds HTML "no item" pages for
' empty lists, and routes date-picker selections to the active view. SearchMail turns the filter
' options and the account addresses into a condition string and hands it to Class5.mailModule. For
' folder nodes it also starts a background header load. ShowNoItem loads a language-specific
' preview page through ConvertLanguageSwitchPath and rewrites each row that SeparateHtml returns;
' the news row is filled from an XML setting. DateSelected and dpNav_DateChanged branch on
' Class5.CurrentView, and method_185 reads the shared fields dateTime_0, dateTime_1 and
' bool_8/9/10/13 to choose a painter.
Imports System.Text
Imports System.IO
Imports System.Threading
Imports System.Xml
Imports Divelements.SandRibbon
Imports WinPIM15
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Friend Class frmMain
    Inherits RibbonForm

    ''' <summary>
    ''' When True, SearchMail selects the first result and refreshes the mail buttons for it.
    ''' </summary>
    Private bool_4 As Boolean
    ''' <summary>
    ''' Holds the most recent header-load thread; each folder search replaces it with a new thread.
    ''' </summary>
    Private thread_0 As Thread
    ''' <summary>
    ''' Date last handed to the painters; method_185 derives the start of the displayed week from
    ''' it.
    ''' </summary>
    Public dateTime_0 As Date
    ''' <summary>
    ''' method_185 compares its year and month with the target date to decide whether a full month
    ''' repaint is needed.
    ''' </summary>
    Private dateTime_1 As Date
    ''' <summary>
    ''' When True, and bool_9 is False, method_185 uses the week-range test.
    ''' </summary>
    Public bool_8 As Boolean
    ''' <summary>
    ''' Selects the method_239/method_262 branch of method_185; PaintDateQuietly sets it True only
    ''' for the length of one call.
    ''' </summary>
    Public bool_9 As Boolean
    ''' <summary>
    ''' When True, method_185 and the view-7 branch of DateSelected return without painting.
    ''' </summary>
    Public bool_10 As Boolean
    ''' <summary>
    ''' Chooses Class5.WeekStartDay over Monday as the week start, and chooses method_249/method_239
    ''' over method_293/method_262.
    ''' </summary>
    Public bool_13 As Boolean
    Private graphics_0 As System.Drawing.Graphics
    Private graphics_2 As System.Drawing.Graphics
    Private short_4 As Short

    ''' <summary>
    ''' Hashes the UTF-16 bytes of the text and returns the value as hex text; Hex drops leading
    ''' zeros, so the result length can vary.
    ''' </summary>
    Private Function GetCRC32(ByVal text As String) As String

        Dim aCRC32 As CRC = New CRC
        Dim bytes As Byte() = Encoding.Unicode.GetBytes(text)

        aCRC32.CalculateBytes(bytes)
        Return Hex(aCRC32.Value)

    End Function

    ''' <summary>
    ''' 調整搜尋項目時，連同所屬的群組一起修改圖示
    ''' </summary>
    Private Sub UpdateSearchGroupImage(groupNode As TreeNode)

        Dim flagNodeRead As Boolean
        Dim flagNodeIsRead As Boolean
        ' A child with Tag "OPTION" makes this a group of options, which is left untouched;
        ' otherwise any child still at CHECK_0 is noted.
        For Each aTreeNode As TreeNode In groupNode.Nodes
            If aTreeNode.ImageKey = "CHECK_0" Then
                flagNodeIsRead = True
            End If

            ' 此群組不是選項
            If aTreeNode.Tag = "OPTION" Then flagNodeRead = True
        Next

        ' 如果此群組不是選項，必定是全勾選或全不勾選

        If flagNodeRead = False Then
            ' For example, three children with one at CHECK_0 give the group CHECK_2; with none at
            ' CHECK_0 it gets CHECK_1.
            groupNode.ImageKey = IIf(flagNodeIsRead, "CHECK_2", "CHECK_1")
            groupNode.SelectedImageKey = groupNode.ImageKey
        End If

    End Sub

    Private Sub SearchMail()

        ' Find(...)(0) throws if a node is missing, so these three option nodes must exist in
        ' tvFilter; an option is on when its image is OPTION_1.
        Dim flagNotRead As Boolean = tvFilter.Nodes.Find("MailNotRead", True)(0).ImageKey = "OPTION_1"
        Dim flagNotReply As Boolean = tvFilter.Nodes.Find("MailNotReply", True)(0).ImageKey = "OPTION_1"
        Dim flagAttach As Boolean = tvFilter.Nodes.Find("MailHasAttach", True)(0).ImageKey = "OPTION_1"
        ' Each clause starts with " and ", so the string is always appended to another condition
        ' rather than used alone.
        Dim aString As String = ""
        If flagNotRead Then aString = aString + " and UnRead=1"
        If flagNotReply Then aString = aString + " and Status=0"
        If flagAttach Then aString = aString + " and Attachments<>''"

        Dim aValue As String
        ' Folder nodes filter on the current account only; any other node takes the addresses from
        ' the filter tree, lowercased.
        If tvMail.SelectedNode.Name Like "folder_*" Then
            aValue = Class5.dbmail_0.MailAccountID(Class5.mailModule.GetAccountNumber(Nothing), "")
        Else
            Dim aNode As TreeNode = tvMail.SelectedNode
            aValue = LCase(Class5.dbmail_0.GetAllAccountsAddress(tvFilter, True, False, aNode.Name))
        End If
        ' Builds a quoted SQL list, skipping empty entries and doubling single quotes, so
        ' "a@x,,b'y" becomes 'a@x','b''y'.
        Dim CheckedMail As Object = Split(aValue, ",")
        Dim aErrorString As String = ""
        For ii As Short = 0 To UBound(CheckedMail)
            If Not CheckedMail(ii) = "" Then
                If aErrorString = "" Then
                Else
                    aErrorString = aErrorString & ","
                End If
                aErrorString = aErrorString & "'" & Replace(CStr(CheckedMail(ii)), "'", "''") & "'"
            End If
        Next

        ' With no accounts left, the list and status are not touched.
        If aErrorString = "" Then
            Exit Sub
        End If

        aString = aString & " and Account in (" & aErrorString & ")"
        ' The base filter is stored before the Parent clause is added, so it covers every folder
        ' of these accounts.
        Class5.mailModule.SetBaseFilter(aString)
        aString = aString & " and Parent=" & tvMail.SelectedNode.Tag
        Class5.mailModule.ShowData(aString)

        If lvMail.Items.Count = 0 Then
            ShowNoItem("nomail.htm")
        Else
            If bool_4 Then
                Class5.SelectListItem(lvMail, 0)
                UpdateMailButtons(CInt(lvMail.Items(0).Tag), False)
            End If
        End If

        ' Header loading runs on a worker thread only for folder nodes; the array carries the
        ' folder name, the account number and the numeric node tag.
        Dim sendValue(2) As String
        If tvMail.SelectedNode.Name Like "folder_*" Then
            sendValue(0) = Class5.mailModule.GetFolderName()
            sendValue(1) = Class5.mailModule.GetAccountNumber(Nothing)
            sendValue(2) = Val(tvMail.SelectedNode.Tag)
            thread_0 = New Thread(AddressOf StartHeaderLoad)
            thread_0.Start(sendValue)
        End If
        SetStatusText(ResourceStrings.FormatString(30131, lvMail.Items.Count, lvMail.GetNativeMessageResult(), ""))

    End Sub

    Private Function ConvertLanguageSwitchPath(ByVal filePath As String) As String
        Dim aString1 As String

        aString1 = Class5.common_0.GetFileContent(filePath, False)

        ' Fills the page placeholders with the form font; the size is converted from points to
        ' pixels, e.g. 9 pt at 96 DPI gives 9*96/72 = 12.
        aString1 = Replace(aString1, "<FONTNAME>", Font.Name)
        Dim aGraphics As System.Drawing.Graphics = CreateGraphics()
        Dim aPixelsPerInch As Integer = aGraphics.DpiX
        aGraphics.Dispose()
        Dim FontSize As Integer = CShort(Class5.smethod_86("Setting", "FontSize", ResourceStrings.GetString(1001))) * aPixelsPerInch / 72
        aString1 = Replace(aString1, "<FONTSIZE>", FontSize)
        Dim iPos As Integer = 1
        Dim aMidCharacter As String
        Dim aString3 As String
        Dim aFilePath As String = Application.StartupPath & "\Language\" & Class5.LanguageCode & "\Preview\"
        Do
            ' Each src= is followed by a quote character that also closes the value; names with no
            ' slash or backslash get the preview folder prepended.
            iPos = InStr(iPos, aString1, "src=", CompareMethod.Text)
            If iPos = 0 Then Exit Do
            aMidCharacter = Mid(aString1, iPos + 4, 1)
            Dim aString2 As Integer = InStr(iPos + 5, aString1, aMidCharacter, CompareMethod.Binary)
            aString3 = Mid(aString1, iPos + 5, aString2 - iPos - 5)
            If InStr(aString3, "\") = 0 And InStr(aString3, "/") = 0 Then
                ' Replace changes every occurrence of the name, not only this attribute; the new
                ' value holds a backslash, so it is not prefixed again.
                aString1 = Replace(aString1, aString3, aFilePath & aString3)
            End If
            ' Skips past "src=" and the opening quote so the search moves on to the next
            ' attribute.
            iPos = iPos + 5
        Loop

        Return aString1

    End Function

    Private Sub ShowNoItem(ByVal pageName As String)

        ' Runs before the cache check.
        Me.RemoveMouseHover_BindWidow()

        ' The Tag remembers the page last shown, so the same page is not rebuilt. RemoveMouseHover_BindWidow above
        ' still runs every time.
        If Class5.dbmail_0.BindPanel.Tag = pageName Then
            Exit Sub
        End If

        Class5.dbmail_0.BindPanel.Tag = pageName

        ' Leaving view 11 exits the bind view first; in view 13 pending mail-note changes are
        ' checked before the panel is replaced.
        Select Case Class5.CurrentView
            Case 11
                ExitBindView()
            Case 13
                Class5.dbmail_0.CheckChange_MailNote()
        End Select

        Dim aString1 As String = ConvertLanguageSwitchPath(Application.StartupPath & "\Language\" & Class5.LanguageCode & "\Preview\" & pageName)

        Dim iPos As Integer = 1
        Dim aString2 As String
        Dim aString3 As String
        Dim aString6 As String
        Dim SettxtWarm As String
        ' Walks each <tr> row whose id starts with row_. Rows with an unknown id become "", which
        ' removes them, and iPos stays put so the search resumes at the same place.
        Do
            aString2 = SeparateHtml(aString1, iPos, aString3)
            If aString2 = "" Or aString3 = "" Then
                Exit Do
            End If
            aString6 = ""
            Select Case aString3
                Case "WinPIMNews"
                    Dim aString7 As String
                    ' The news setting falls back to a resource string; <version> becomes e.g.
                    ' "v15.03" for major 15, minor 3, because "##00" pads the minor to two digits.
                    aString7 = Class5.smethod_86("Setting", "news", ResourceStrings.GetString(50072))
                    aString7 = Replace(aString7, "<version>", "v" & Str(My.Application.Info.Version.Major).Trim & "." & VB6.Format(My.Application.Info.Version.Minor, "##00"))
                    Dim xmlDoc As New XmlDocument
                    ' With no resolver, external resources referenced by the news XML are not
                    ' loaded.
                    xmlDoc.XmlResolver = Nothing
                    Try
                        Dim byteArray() As Byte = Encoding.Unicode.GetBytes(aString7)
                        xmlDoc.Load(New IO.MemoryStream(byteArray))
                        Dim LanguageString As String
                        ' Only chs and cht have their own blocks; every other language reads the
                        ' "eng" blocks.
                        Select Case Class5.LanguageCode
                            Case "chs", "cht"
                                LanguageString = Class5.LanguageCode
                            Case Else
                                LanguageString = "eng"
                        End Select

                        Dim nl As XmlNodeList = xmlDoc.GetElementsByTagName("Document")
                        Dim w As XmlNode
                        For Each w In nl
                            ' Blocks of another language are skipped, and blocks with no winver
                            ' attribute are always appended.
                            If w.Attributes("lang").Value <> LanguageString Then
                            ElseIf w.Attributes("winver") Is Nothing Then
                                SettxtWarm += w.InnerXml
                            Else
                                Dim aString As String = w.Attributes("winver").Value
                                ' Compared as numbers against the running Windows major.minor, for
                                ' example 6.1 >= 6.1. Only blocks that pass are appended.
                                Dim aVerParts() As String = Split(aString & ".0", ".")
                                If Val(aVerParts(0)) > Environment.OSVersion.Version.Major Or (Val(aVerParts(0)) = Environment.OSVersion.Version.Major And Val(aVerParts(1)) >= Environment.OSVersion.Version.Minor) Then
                                    SettxtWarm += w.InnerXml
                                End If
                            End If
                        Next
                    Catch
                        ' If the setting is not valid XML, its raw text is shown instead.
                        SettxtWarm = aString7
                    End Try
                    aString6 = Replace(aString2, "<field_value>", SettxtWarm)
            End Select
            aString1 = Replace(aString1, aString2, aString6)
            If aString6 = "" Then
            Else
                ' Advances past the inserted text so the same row is not matched again.
                iPos = iPos + aString6.Length
            End If
        Loop
        ' After the page is shown, Button_33 and Button_37 are disabled, since no item is
        ' selected.
        Class5.dbmail_0.ShowNoItem(aString1)
        Button_33.Enabled = False
        Button_37.Enabled = False

    End Sub

    ''' <summary>
    ''' Finds the next id="row_ from startPos and backs up to its "&lt;tr ", then returns the whole
    ''' row through "&lt;/tr&gt;" and moves startPos to the row start. The offset 12 assumes the id
    ''' directly follows "&lt;tr ", so &lt;tr id="row_News"&gt;…&lt;/tr&gt; yields rowID News. With
    ''' no match, the result is empty and rowID is unchanged.
    ''' </summary>
    Private Function SeparateHtml(ByVal html As String, ByRef startPos As Integer, ByRef rowID As String) As String
        Dim iData As Integer = InStr(startPos, html, "id=""row_")
        Dim iTrFirst As Integer
        If iData Then
            iTrFirst = InStrRev(html, "<tr ", iData)
        End If
        If iTrFirst Then
            Dim iTrEnd As Integer = InStr(iTrFirst, html, "</tr>")
            If iTrEnd Then
                startPos = iTrFirst
                Dim iSubData As Integer = InStr(startPos + 12, html, """")
                rowID = Mid(html, startPos + 12, iSubData - startPos - 12)
                SeparateHtml = Mid(html, iTrFirst, iTrEnd - iTrFirst + 5)
            End If
        End If
    End Function

    Private Sub Button_5_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_5.Activate
        ' Views below 7 save through mSaveChange_Click and view 11 through SaveBindChanges; views
        ' 7 to 10 do nothing.
        If Class5.CurrentView < 7 Then
            mSaveChange_Click(sender, e)
        ElseIf Class5.CurrentView = 11 Then
            SaveBindChanges(sender, e)
        End If
    End Sub

    ''' <summary>
    ''' Cancel mirrors the mapping of Button_5_Activate.
    ''' </summary>
    Private Sub Button_6_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_6.Activate
        Select Case Class5.CurrentView
            Case Is < 7
                mCancelChange_Click(sender, e)
            Case 11
                CancelBindChanges(sender, e)
        End Select
    End Sub

    Private Sub dpNav_DateChanged(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles dpNav.DateChanged
        ' A Nothing sender skips double-click detection in DateSelected, so keyboard and
        ' programmatic changes never create items.
        DateSelected(Nothing, e)
        lblToday.Text = BuildDayTooltip(dpNav.SelectionStart)
    End Sub

    Private Sub NewPlanItem()
        ' In the bind view the new item is a note; in every other view it is a calendar entry on
        ' the selected date.
        If Class5.CurrentView = 11 Then
            Class5.dbnote_0.NewWindow(0, dpNav.SelectionStart, "", "", False)
        Else
            Class5.calendarModule.NewWindow(dpNav.SelectionStart, "", Date.MinValue, Date.MinValue, 0, "", "", "")
        End If
    End Sub

    Private Sub DateSelected(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DateRangeEventArgs) Handles dpNav.DateSelected
        ' Static values persist between calls and remember the last clicked date and when it was
        ' clicked.
        Static datePlanDoubleClick As Date
        Static compare_Date As Date

        ' Changes made while the picker lacks focus are ignored.
        If dpNav.Focused = False Then Exit Sub

        If Not sender Is Nothing Then

            ' A second click on the same date within the system double-click time opens a new
            ' item. For example, with 500 ms, two clicks 300 ms apart call NewPlanItem.
            If Not (datePlanDoubleClick.Equals(e.Start) And compare_Date.AddMilliseconds(GetDoubleClickTime()) >= Now) Then
                datePlanDoubleClick = e.Start
                compare_Date = Now
            Else
                NewPlanItem()
            End If

        End If

        Select Case Class5.CurrentView
            Case 7
                If bool_10 Then
                    Exit Sub
                End If

                method_185(e.Start)
                UpdateDateNumbers()
            Case 9
                method_172()
                method_183(e.Start)
            Case 11
                ' Month nodes are keyed "S_" plus a four-digit year and a two-digit month; with no
                ' node for this month, nothing is selected.
                If tvInfo.Nodes.Find("S_" & VB6.Format(dpNav.SelectionStart, "YYYYMM"), True).Length = 0 Then
                    Exit Sub
                End If
                Dim aTreeNode As TreeNode = tvInfo.Nodes.Find("S_" & VB6.Format(dpNav.SelectionStart, "YYYYMM"), True)(0)
                ' 按下 nodedateselect 時，有可能是 searchtext 主動帶入事件
                If Not tvInfo.SelectedNode.Name = aTreeNode.Name Then
                    tvInfo.SelectedNode = aTreeNode
                End If

                Dim ii As Int32
                For ii = 0 To lvInfo.Items.Count - 1
                    ' Item tags hold a date after the first "_"; the first item whose date equals
                    ' the selection is selected and shown.
                    Dim aString2 As String() = Split(lvInfo.Items.Item(ii).Tag, "_")
                    If IsDate(aString2(1)) Then
                        If CDate(aString2(1)) = dpNav.SelectionStart Then
                            Class5.SelectListItem(lvInfo, ii)
                            ShowSelectedInfo(lvInfo.Items.Item(ii), False)
                            Exit For
                        End If
                    End If
                Next

        End Select

    End Sub

    Private Sub UpdateDateNumbers()

        Dim lvi As System.Windows.Forms.ListViewItem()
        Dim ItemNumber As Integer

        ' lvTask is the source; if it is empty, tasks for the selected date are loaded and the
        ' list is tagged "NoDoneTasks".
        Dim aListView As SortableListView = lvTask

        lvPlan.Items.Clear()
        If aListView.Items.Count = 0 Then
            Class5.taskModule.LoadTasks(dpNav.SelectionStart, False, True)
            aListView.Tag = "NoDoneTasks"
        Else

        End If

        ' Any failing step is skipped, so the loop continues with the next item.
        On Error Resume Next
        Dim ii As Short
        For ii = 0 To aListView.Items.Count - 1
            ' Items for which taskModule(ii) is True are not copied.
            If Not Class5.taskModule(ii) Then

                ' The copy keeps the name used for later lookups, the colours, the bold state and
                ' the second-column tag.
                Dim aItem As New System.Windows.Forms.ListViewItem(aListView.Items(ii).Text, aListView.Items(ii).ImageKey)
                ' 先row name 之後要用它搜尋
                aItem.Name = aListView.Items(ii).Name

                ' 設定字型顏色與格式
                aItem.ForeColor = aListView.Items(ii).ForeColor
                aItem.Font = VB6.FontChangeBold(lvPlan.Font, aListView.Items(ii).Font.Bold)
                aItem.SubItems.Add("")

                ' 當行設定完畢

                aItem.SubItems(1).ForeColor = aListView.Items(ii).SubItems(1).ForeColor
                aItem.SubItems(1).Tag = aListView.Items(ii).SubItems(1).Tag
                ' The array grows by one element per copied item before AddRange adds them all at
                ' once.
                ReDim Preserve lvi(ItemNumber)
                lvi(ItemNumber) = aItem
                ItemNumber += 1
            End If
        Next

        lvPlan.Items.AddRange(lvi)

        aListView = Nothing

    End Sub

    Public Sub method_184(ByVal boldedDates() As Date)
        ' After the bolded dates are set, a window message is sent to the picker handle.
        dpNav.BoldedDates = boldedDates
        Call Class5.SendMessageA_1(CInt(dpNav.Handle), &H101E, -1, 0)
    End Sub

    Public Sub method_185(ByVal toDate As Date)

        If bool_10 Then
            Exit Sub
        End If

        If bool_9 = False Then
            If bool_8 Then
                ' Week start from dateTime_0. For example, a Wednesday with Monday start gives
                ' Weekday 3, so it moves back 2 days to Monday; dates up to Sunday count as inside
                ' the week.
                Dim aDate As Date = dateTime_0.AddDays(0 - Weekday(dateTime_0, IIf(bool_13, Class5.WeekStartDay, FirstDayOfWeek.Monday)) + 1)
                If toDate >= aDate And toDate <= aDate.AddDays(6) Then
                    If bool_13 = False Then
                        method_293(toDate)
                    Else
                        dateTime_0 = toDate
                        method_249(graphics_2, toDate, True)
                    End If
                Else
                    PaintMonthView(graphics_0, toDate, True, True)
                End If
            Else
                ' A date in another month than dateTime_1 needs a full month repaint; within the
                ' month only the day is redrawn.
                If Year(dateTime_1) <> Year(toDate) Or Month(dateTime_1) <> Month(toDate) Then
                    PaintMonthView(graphics_0, toDate, True, True)
                Else
                    If bool_13 = True Then
                        dateTime_0 = toDate
                        method_249(graphics_2, toDate, True)
                    Else
                        method_262(toDate, 0)
                    End If
                End If

            End If

        Else
            If bool_13 = True Then
                dateTime_0 = toDate
                method_239(graphics_0, True, toDate)
            Else
                method_262(toDate, 0)
            End If
        End If

    End Sub

    Public Sub PaintMonthView(ByRef graphics As System.Drawing.Graphics, ByRef toDate As System.DateTime, Optional ByRef drawFirst As Boolean = True, Optional ByRef drawSecond As Boolean = True)
        ' dateTime_0 is set first because method_238 paints from it.
        dateTime_0 = toDate
        method_238(graphics, drawFirst, drawSecond, False, False)
    End Sub

    Public Sub PaintDateQuietly(ByRef graphics As System.Drawing.Graphics, ByVal toDate As System.DateTime)
        ' bool_9 is forced True during method_239 and then restored.
        Dim aBoolean As Boolean = bool_9
        bool_9 = True
        method_239(graphics, False, toDate)
        bool_9 = aBoolean
    End Sub

    Private Sub NoteNewItem(ByVal idList As String)
        lvInfo.BeginUpdate()
        Dim ArrID() As String = Split(idList, ",")
        Dim ii As Integer
        ' An id missing from lvInfo has its "C_" tree node removed if present; an id found there
        ' has its list item removed.
        For ii = 0 To UBound(ArrID)

            If lvInfo.Items.ContainsKey("C_" & ArrID(ii)) = False Then

                If tvInfo.Nodes.Find("C_" & ArrID(ii), True).Length Then
                    tvInfo.Nodes.Find("C_" & ArrID(ii), True)(0).Remove()
                End If
            Else
                lvInfo.Items.RemoveByKey("C_" & ArrID(ii))
            End If
        Next
        lvInfo.EndUpdate()
        If lvInfo.Items.Count = 0 Then
            ShowNoItem("nonote.htm")
        Else
            ' If nothing is focused, focus falls to the first item, which is then selected and
            ' shown.
            If lvInfo.FocusedItem Is Nothing Then
                lvInfo.Items(0).Focused = True
            End If

            lvInfo.FocusedItem.Selected = True
            ShowSelectedInfo(lvInfo.FocusedItem, False)
        End If

    End Sub

    Private Sub ENote_DBChange(ByVal itemType As Short, ByVal itemKey As String, ByVal changeType As Short) Handles DBNote_0.DBChange
        ' Calls from another thread are marshalled to the UI thread with the arguments in
        ' parameter order; UI-thread calls go straight to method_188.
        If Me.InvokeRequired Then
            Dim aDelegate As New Long6Delegate(AddressOf method_188)
            Dim args(2) As Object
            args(0) = itemType
            args(1) = itemKey
            args(2) = changeType
            Me.Invoke(aDelegate, args)
        Else
            method_188(itemType, itemKey, changeType)
        End If
    End Sub

End Class
End Namespace
