' Handles the mail list, the preview pane and the calendar side panel of the main form.
' RefreshMailList builds a filter condition from the registry filter setting and the selected
' folder's accounts, then hands it to MailAcct. An empty list falls back to ShowPreviewPage, which
' loads a template through LoadPreviewHtml and rewrites its "row_" table rows found by
' FindNextRow. The calendar handlers route each date selection by xStartPage, and a second click
' on the same date within the system double-click time opens a new appointment window.
' MailCN.BindPanel.Tag, xStartPage and the last-click fields are shared state read across these
' methods.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports CyveRo16
Namespace CyveRo
Partial Friend Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter
    Private Sub TvMailMouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
        If eventArgs.Button = Windows.Forms.MouseButtons.Right Then
            FolderContextMenu.Show(tvMail, eventArgs.X, eventArgs.Y)
        End If
    End Sub
    ''' <summary>
    ''' Saves the list's column layout into the CC field and its sort state into the BCC field of
    ''' the main row. The layout is the comma list of numbers that DBNum1 gives for the column
    ''' names, a tab, then the comma list of widths in twips. For example, columns giving 3 and 5
    ''' with widths 100 and 80 pixels at 96 DPI (15 twips per pixel) give "3,5" &amp; vbTab &amp;
    ''' "1500,1200".
    ''' </summary>
    Public Sub SaveMailCcBcc(ByVal xMailID As Integer)
        If xMailID > 0 And lvMail.Columns.Count > 0 Then
            Dim xCols(), s1, s2 As String
            For i As Short = 0 To lvMail.Columns.Count - 1
                Dim x As Integer
                DBNum1(lvMail.Columns(i).Name, x)
                AddByDiv(s1, CStr(x), ",", False)
                AddByDiv(s2, CStr(CInt(VB6.PixelsToTwipsX(lvMail.Columns(i).Width))), ",", False)
            Next i
            ' The query returns the two fields joined by Chr(1). Fewer than two parts means no
            ' such row, so nothing is written.
            xCols = Split(MailCN.Query("select CC,BCC from main where rowid=" & xMailID), Chr(1))
            If xCols.Length < 2 Then Exit Sub
            ' The update runs only when either stored value differs, so an unchanged layout causes
            ' no write.
            If xCols(0) <> s1 & vbTab & s2 Or xCols(1) <> CStr(lvMail.SortColumn) & vbTab & CStr(lvMail.SortDirection) Then
                MailCN.Execute("update main set CC='" & s1 & vbTab & s2 & "',BCC='" & CStr(lvMail.SortColumn) & vbTab & CStr(lvMail.SortDirection) & "' where rowid=" & xMailID, True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' Walks the registry keys MailAccount1, MailAccount2 and so on, stopping at the first key with
    ''' an empty Mail value. It skips keys marked Deleted or whose Type differs, and collects the
    ''' From values. The result is wrapped in commas, so a whole entry can be matched by searching
    ''' for ",value,". With no match the result is ",,".
    ''' </summary>
    Private Function GetAccountIdsByType(ByVal xType As Integer) As String
        Dim i As Integer
        Dim S As String
        i = 1
        Do
            If MyReg("MailAccount" & CStr(i), "Mail", "") = "" Then Exit Do
            If MyReg("MailAccount" & CStr(i), "Deleted", "") <> "" Then
            ElseIf MyReg("MailAccount" & CStr(i), "Type", 0) <> xType Then
            Else
                AddByDiv(S, MyReg("MailAccount" & CStr(i), "From", ""), ",", False)
            End If
            i = i + 1
        Loop
        Return "," & S & ","
    End Function
    ''' <summary>
    ''' Runs the string's UTF-16 bytes through CRC and returns its Value as hexadecimal by default,
    ''' or as decimal text when xAsLong is True.
    ''' </summary>
    Private Function ComputeCrc(ByVal xValue As String, Optional ByVal xAsLong As Boolean = False) As String
        Dim LCRC As New CRC
        With LCRC
            Dim b() As Byte = System.Text.Encoding.Unicode.GetBytes(xValue) '使用Unicode编码替代VB6.0原来使用的Ansi编码
            .CalculateBytes(b)
            If Not xAsLong Then
                Return Hex(.Value)
            Else
                Return CStr(.Value)
            End If
        End With
    End Function
    ''' <summary>
    ''' Sets a parent node's icon from its direct children only. If any child is tagged "OPTION",
    ''' the parent is left unchanged. Otherwise the parent gets "CHECK_2" when at least one child
    ''' shows "CHECK_0", else "CHECK_1". For example, children "CHECK_1" and "CHECK_0" give
    ''' "CHECK_2".
    ''' </summary>
    Private Sub UpdateCheckState(ByVal xNode As TreeNode)
        Dim i As TreeNode
        Dim xChecked, xOptional As Boolean
        i = xNode.FirstNode
        Do While Not i Is Nothing
            If i.ImageKey <> "CHECK_0" Then
            Else
                xChecked = True
            End If
            If i.Tag = "OPTION" Then xOptional = True
            i = i.NextNode
        Loop
        If Not xOptional Then
            xNode.ImageKey = CStr(IIf(xChecked, "CHECK_2", "CHECK_1"))
            xNode.SelectedImageKey = xNode.ImageKey
        End If
    End Sub
    ''' <summary>
    ''' The prefix is the account's From address plus a space when an account filter is set,
    ''' followed by the label for filter 2, 3 or 4.
    ''' </summary>
    Private Sub ShowAccountLink(ByVal xMailFilter As Integer, ByVal xAccountType As Integer)
        Dim xTmp As String
        If xAccountType <> 0 Then xTmp = MyReg("MailAccount" & CStr(xAccountType), "From", "") & " "
        Select Case xMailFilter
            Case 2
                xTmp += GetMyString(30915)
            Case 3
                xTmp += GetMyString(30916)
            Case 4
                xTmp += GetMyString(30918)
        End Select
        Dim xMailFilterContent() As String
        ' The resource splits on ";" into a template holding "|1", a link start offset and a link
        ' length. The start is shifted by the prefix length: offset 10 with a six-character prefix
        ' puts the link at 16.
        xMailFilterContent = Split(GetMyString(63066), ";")
        WebsiteLinkLabel.Text = xMailFilterContent(0).Replace("|1", xTmp)
        WebsiteLinkLabel.LinkArea = New LinkArea(CDbl(xMailFilterContent(1)) + xTmp.Length, xMailFilterContent(2))
        WebsiteLinkLabel.Visible = True
        ' The list is undocked and placed 25 pixels down so the label stays visible above it.
        lvMail.Dock = DockStyle.None
        lvMail.SetBounds(0, 25, ContentSplit.Panel1.ClientRectangle.Width, ContentSplit.Panel1.ClientRectangle.Height - 25)
    End Sub
    Private Sub RefreshMailList()
        ' Filter 2 adds UnRead=1, filter 3 adds Status=0 and filter 4 requires a non-empty
        ' Attachments field. Any other value adds no clause.
        Dim xFilter As Short = MyReg("Mail", "MailFilter", 1)
        Dim ReadCheck As Boolean = xFilter = 2
        Dim HasRead As Boolean = xFilter = 3
        Dim HasAttachment As Boolean = xFilter = 4
        Dim xCondition As String
        If ReadCheck Then xCondition += " and UnRead=1"
        If HasRead Then xCondition += " and Status=0"
        If HasAttachment Then xCondition += " and Attachments<>''"
        Dim xAccountType As Integer, xAcct As String
        Dim i As Short
        Dim xGroupFilter As String
        With tvMail
            ' Nodes whose names do not start with "folder_" use the POP3 accounts, or a single
            ' account when POP3AccountFilter is set. "folder_" nodes use the IMAP account.
            If Not tvMail.SelectedNode.Name Like "folder_*" Then
                xAccountType = CInt(Val(MyReg("Mail", "POP3AccountFilter", 0)))
                If xAccountType <> 0 Then
                    xAcct = MailCN.MailAccountID(xAccountType, "")
                Else
                    xAcct = MailAcct.GetPopAccount()
                End If
            Else
                xAcct = MailCN.MailAccountID(MailAcct.GetImapAccount(Nothing), "")
            End If
            ' Quotes each non-empty id and joins them, so "1,,2" becomes "'1','2'".
            Dim TmpArr As Object = Split(xAcct, ",")
            For i = 0 To UBound(TmpArr)
                If TmpArr(i) <> "" Then
                    If xGroupFilter <> "" Then
                        xGroupFilter += ","
                    End If
                    xGroupFilter = xGroupFilter & "'" & TmpArr(i) & "'"
                End If
            Next i
            ' With no accounts the method returns before the list is touched, so the previous
            ' contents stay shown.
            If xGroupFilter = "" Then Exit Sub
            xCondition += " and Account in (" & xGroupFilter & ")"
            If xFilter > 1 Or xAccountType > 0 Then
                ShowAccountLink(xFilter, xAccountType)
            Else
                WebsiteLinkLabel.Visible = False
                lvMail.Dock = DockStyle.Fill
            End If
            ' MailFilterString receives the condition without the folder clause. MailSortString
            ' then receives it with "Parent=" and the selected node's Tag appended.
            MailAcct.MailFilterString(xCondition)
            xCondition = xCondition & " and Parent=" & .SelectedNode.Tag
            MailAcct.MailSortString(xCondition)
            ' An empty list shows the no-mail page. Otherwise the first item is selected and its
            ' buttons updated, but only once _appointmentsLoaded is set.
            If lvMail.Items.Count = 0 Then
                ShowPreviewPage("nomail.htm")
            ElseIf _appointmentsLoaded Then
                textDBListView_ItemSelected(lvMail, 0)
                UpdateMailButtons(CInt(lvMail.Items(0).Tag), False)
            End If
            ' For IMAP folders a background thread receives the header text, the IMAP account and
            ' the numeric folder tag as a three-element array.
            If .SelectedNode.Name Like "folder_*" Then
                Dim ccc(2) As String
                ccc(0) = MailAcct.FillMailHeader()
                ccc(1) = CStr(CInt(MailAcct.GetImapAccount(Nothing)))
                ccc(2) = CStr(Val(.SelectedNode.Tag))
                ImapCallProcess = New Threading.Thread(AddressOf ForwardCommandLineArgs)
                ImapCallProcess.Start(ccc)
            End If
            SetTruncatedText(GetMyString(30131, CStr(lvMail.Items.Count), CStr(lvMail.GetNativeMessageResult()), ""))
        End With
    End Sub
    Private Function LoadPreviewHtml(ByVal xPage As String) As String
        Dim xMailPage As String = MhtBuilder.GetFileContent(xPage, False)
        xMailPage = Replace(xMailPage, "<FONTNAME>", Me.Font.Name)
        Dim dpix As Integer
        Using xGraphics As Graphics = Me.CreateGraphics
            dpix = CInt(xGraphics.DpiX)
        End Using
        ' The font size setting is in points and is converted to pixels at the screen DPI. For
        ' example, 9 points at 96 DPI gives 9 * 96 / 72 = 12.
        Dim sw As Integer = CShort(MyReg("Setting", "FontSize", GetMyString(1001))) * dpix / 72
        xMailPage = Replace(xMailPage, "<FONTSIZE>", CStr(sw))
        Dim ii As Integer = 1
        Dim zimgpath As String = Application.StartupPath & "\Language\" & sLanguage & "\Preview\"
        ' Each src= value is delimited by the character right after "src=". A bare file name, one
        ' without "\" or "/", is prefixed with the language Preview folder. Replace rewrites every
        ' occurrence, so a repeated name gains a backslash and is not prefixed again. Stepping
        ' five characters moves the search past the current match.
        Do
            ii = InStr(ii, xMailPage, "src=", CompareMethod.Text)
            If ii = 0 Then Exit Do
            Dim ddd As String = Mid(xMailPage, ii + 4, 1)
            Dim adc As Integer = InStr(ii + 5, xMailPage, ddd)
            Dim ShowImageName As String = Mid(xMailPage, ii + 5, adc - ii - 5)
            If InStr(ShowImageName, "\") = 0 And InStr(ShowImageName, "/") = 0 Then
                xMailPage = Replace(xMailPage, ShowImageName, zimgpath & ShowImageName)
            End If
            ii = ii + 5
        Loop
        Return xMailPage
    End Function
    Private Sub ShowPreviewPage(ByVal xFileName As String)
        Dim xOldFieldName, xNewFieldName, xFieldValue, xNewRow As String
        ShowMailPanel()
        ' BindPanel.Tag holds the file last shown, so showing the same page again only calls
        ' ShowMailPanel.
        If MailCN.BindPanel.Tag = xFileName Then Exit Sub
        MailCN.BindPanel.Tag = xFileName
        ' Pages 11 and 13 get a chance to handle pending bind-window or note changes before the
        ' pane is replaced.
        Select Case xStartPage
            Case 11
                ConfirmBindWindowClose()
            Case 13
                MailCN.CheckChange_MailNote()
        End Select
        Dim xPage As String = LoadPreviewHtml(Application.StartupPath & "\Language\" & sLanguage & "\Preview\" & xFileName)
        Dim ifp As Integer = 1
        Do
            ' Each row whose id starts with "row_" is processed in turn. Only the "CyveRoNews" row
            ' is filled; every other row is removed.
            xOldFieldName = FindNextRow(xPage, ifp, xNewFieldName)
            If xOldFieldName = "" Or xNewFieldName = "" Then Exit Do
            Select Case xNewFieldName
                Case "CyveRoNews"
                    Dim xNews As String = MyReg("Setting", "news", GetMyString(50072))
                    ' Str adds a leading space, hence Trim, and "##00" pads the minor number to
                    ' two digits, so version 2.5 gives "v2.05".
                    xNews = Replace(xNews, "<version>", "v" & Str(My.Application.Info.Version.Major).Trim & "." & VB6.Format(My.Application.Info.Version.Minor, "##00"))
                    Dim xReturnXml As New Xml.XmlDocument
                    xReturnXml.XmlResolver = Nothing
                    Try
                        Dim b() As Byte = System.Text.Encoding.Unicode.GetBytes(xNews) '使用Unicode编码替代VB6.0原来使用的Ansi编码
                        xReturnXml.Load(New IO.MemoryStream(b))
                        Dim xXmlLang As String
                        ' Documents are matched by their lang attribute: "chs" or "cht" for those
                        ' languages, otherwise "eng".
                        Select Case sLanguage
                            Case "chs", "cht"
                                xXmlLang = sLanguage
                            Case Else
                                xXmlLang = "eng"
                        End Select
                        For Each xNode As Xml.XmlNode In xReturnXml.GetElementsByTagName("Document")
                            If xNode.Attributes("lang").Value <> xXmlLang Then Continue For
                            If Not xNode.Attributes("winver") Is Nothing Then
                                Dim xVer As String = xNode.Attributes("winver").Value
                                ' The winver value and the OS major and minor are compared as
                                ' numbers; a Document is included only when its winver is not
                                ' below the running version.
                                Dim xVerParts() As String = Split(xVer & ".0", ".")
                                If Val(xVerParts(0)) > System.Environment.OSVersion.Version.Major Or (Val(xVerParts(0)) = System.Environment.OSVersion.Version.Major And Val(xVerParts(1)) >= System.Environment.OSVersion.Version.Minor) Then
                                    xFieldValue &= xNode.InnerXml
                                End If
                            Else
                                xFieldValue &= xNode.InnerXml
                            End If
                        Next
                    Catch
                        ' Any parse failure, or a Document without a lang attribute, discards what
                        ' was gathered so far and inserts the raw news text instead.
                        xFieldValue = xNews
                    End Try
                    xNewRow = Replace(xOldFieldName, "<field_value>", xFieldValue)
                Case Else
                    xNewRow = ""
            End Select
            xPage = Replace(xPage, xOldFieldName, xNewRow)
            ' FindNextRow has moved ifp to the row start. Adding the new row's length resumes the
            ' search after it. A removed row leaves ifp where the following content now begins.
            If xNewRow <> "" Then
                ifp += xNewRow.Length
            End If
        Loop
        MailCN.ShowNoItem(xPage)
        NewButton2.Enabled = False
        EditNoteButton.Enabled = False
    End Sub
    ''' <summary>
    ''' Finds the next id="row_ from xStart, backs up to the nearest "&lt;tr " before it, and
    ''' returns the whole row including the five-character "&lt;/tr&gt;". The field name starts
    ''' twelve characters into the row, which assumes the exact form &lt;tr id="row_NAME"&gt;, so
    ''' that row yields "NAME". With no match the result is an empty string and xStart is unchanged.
    ''' </summary>
    Private Function FindNextRow(ByVal xContent As String, ByRef xStart As Integer, ByRef xnewField As String) As String
        Dim xStart2, xStart3 As Integer
        xStart2 = InStr(xStart, xContent, "id=" & Chr(34) & "row_")
        If xStart2 <> 0 Then
            xStart3 = InStrRev(xContent, "<tr ", xStart2)
        End If
        Dim xEnd As Integer
        If xStart3 <> 0 Then
            xEnd = InStr(xStart3, xContent, "</tr>")
            If xEnd = 0 Then Exit Function
        Else
            Exit Function
        End If
        xStart = xStart3
        Dim ii As Integer
        ii = InStr(xStart + 12, xContent, Chr(34))
        xnewField = Mid(xContent, xStart + 12, ii - xStart - 12)
        FindNextRow = Mid(xContent, xStart3, xEnd - xStart3 + 5)
    End Function
    ''' <summary>
    ''' Save applies to pages below 7 and to page 11. Other pages ignore it.
    ''' </summary>
    Private Sub OnViewActivated(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles SaveButton.Activate
        If xStartPage < 7 Then
            SaveChangesClick(eventSender, eventArgs)
            Exit Sub
        End If
        If xStartPage <> 11 Then Exit Sub
        SaveBindChanges(eventSender, eventArgs)
    End Sub
    ''' <summary>
    ''' Cancel ends bind editing on page 11 and hides the preview on pages below 7.
    ''' </summary>
    Private Sub OnModeChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles CancelEditButton.Activate
        Select Case xStartPage
            Case 11
                OnBindCancel(eventSender, eventArgs)
            Case Is < 7
                HidePreviewClick(eventSender, eventArgs)
        End Select
    End Sub
    Private Sub OnCalendarDateChanged(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.DateRangeEventArgs) Handles Calendar.DateChanged
        ' Passing Nothing as the sender skips the double-click check, which only applies to real
        ' clicks.
        OnCalendarDateSelected(Nothing, eventArgs)
        lblToday.Text = BuildDayTooltip(Calendar.SelectionStart)
    End Sub
    Private Sub NewAppointmentWindow()
        If xStartPage = 11 Then
            appCalendarForm.NewWindow(0, Calendar.SelectionStart)
        Else
            cal.NewWindow(Calendar.SelectionStart)
        End If
    End Sub
    Private Sub OnCalendarDateSelected(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.DateRangeEventArgs) Handles Calendar.DateSelected
        ' Handles only selections made while the calendar has focus.
        If Not Calendar.Focused Then Exit Sub
        If Not eventSender Is Nothing Then
            ' A second selection of the same start date within the system double-click time
            ' (milliseconds) opens a new appointment. Any other selection records the date and
            ' time for the next comparison.
            If _lastRefreshTime.Equals(eventArgs.Start) And _lastClickTime.AddMilliseconds(GetDoubleClickTime()) >= Now Then
                NewAppointmentWindow()
            Else
                _lastRefreshTime = eventArgs.Start
                _lastClickTime = Now
            End If
        End If
        Select Case xStartPage
            Case 7
                If Not IsLocked Then
                    ShowDate3(eventArgs.Start)
                Else
                    Exit Sub
                End If
            Case 9
                lvPlan.Columns(0).Text = GetMyString(30114) & " (" & Calendar.SelectionStart.Date & ")"
                LoadPlanForDate(eventArgs.Start)
            Case 11
                Dim xNodes() As TreeNode
                ' Page 11 selects the tree node named "S_" followed by the selection's year and
                ' month as YYYYMM. It then selects the first list item whose Tag, split on "_",
                ' has a second part equal to the selected date.
                xNodes = tvInfo.Nodes.Find("S_" & VB6.Format(Calendar.SelectionStart, "YYYYMM"), True)
                If xNodes.Length = 0 Then Exit Sub
                Dim x0 As TreeNode = xNodes(0)
                If tvInfo.SelectedNode.Name <> x0.Name Then
                    tvInfo.SelectedNode = x0
                End If
                For i As Integer = 0 To lvInfo.Items.Count - 1
                    Dim xOutput() As String = Split(lvInfo.Items(i).Tag, "_")
                    If IsDate(xOutput(1)) Then
                        If CDate(xOutput(1)) = Calendar.SelectionStart Then
                            textDBListView_ItemSelected(lvInfo, i)
                            ShowItemDetails(lvInfo.Items(i), False)
                            Exit For
                        End If
                    End If
                Next
            Case Else
                Exit Sub
        End Select
    End Sub
    ''' <summary>
    ''' Reads the current ContactCN record. xContactname is used as the numeric id in the item name,
    ''' for example "Contact_5". DayFont is reset to the canvas font on each call, so bold and
    ''' strikeout do not carry over between contacts.
    ''' </summary>
    Private Sub AddContactToPlan(ByVal xContactname As Integer)
        DayFont = CalendarCanvas.Font
        Dim xName As String
        xName = MakeName(CStr(ContactCN.ContactField(DBContact.ContactFields.Contact_Firstname)), CStr(ContactCN.ContactField(DBContact.ContactFields.Contact_Lastname)))
        Dim xFlag As Integer
        xFlag = CInt(ContactCN.ContactField(DBContact.ContactFields.Contact_Flags))
        Dim BirthString As Date
        ' The birthday is shifted by the number of days GetDayOffset returns for the flags.
        BirthString = DateAdd(DateInterval.Day, MailAcct.GetDayOffset(xFlag), CDate(ContactCN.ContactField(DBContact.ContactFields.Contact_BirthDay)))
        If BirthString <> Nothing Then
            xName = xName & " (" & BirthString.ToShortDateString & ")"
            ' The name is shown bold when the date has passed and flag bit 2 is clear. When bit 2
            ' is set, the item is struck out and grayed instead.
            If BirthString < Today And ((xFlag And 2) = 0) Then
                DayFont = VB6.FontChangeBold(DayFont, True)
            End If
        End If
        If (xFlag And 2) > 0 Then DayFont = VB6.FontChangeStrikeout(DayFont, True)
        With lvPlan.Items.Add(xName)
            .Name = "Contact_" & CStr(xContactname)
            .ImageKey = "Contact"
            .Font = DayFont
            If (xFlag And 2) > 0 Then .ForeColor = Color.Gray
        End With
    End Sub
End Class
End Namespace
