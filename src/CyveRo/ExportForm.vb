' Exports notes from whichever list view is active and builds a static framed HTML calendar site.
' A single-file export gathers every chosen note into one MHT stream. A batch export writes one
' MHT file per note and records each note's metadata in an XML index; AddInfoNode builds that
' index with NormalizeTagName and GetOrCreateElement as a two-level tree under Note_Info. The
' calendar export writes the frameset, header and footer pages beside the chosen file, then month
' pages through WriteMonthPage, and ends with the contacts page. Both exports share pbProgressBar
' and reset its Maximum before each loop.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace CyveRo
Partial Friend Class ExportForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' When checked, all chosen notes go into one MHT file at txtFileName's path; otherwise that
    ''' path is treated as a folder for the batch export.
    ''' </summary>
    Public WithEvents chkOne As System.Windows.Forms.CheckBox
    Public WithEvents txtFileName As System.Windows.Forms.TextBox
    Public WithEvents pbProgressBar As System.Windows.Forms.ProgressBar
    ''' <summary>
    ''' With optSelect only the highlighted list rows are exported; with optAll every row is
    ''' exported regardless of selection.
    ''' </summary>
    Public WithEvents optSelect As System.Windows.Forms.RadioButton
    Public WithEvents optAll As System.Windows.Forms.RadioButton
    ''' <summary>
    ''' These pickers bound the calendar site's date range, and both ends are inclusive.
    ''' </summary>
    Friend WithEvents StartDatePicker As CyveRo16.DatePicker
    Friend WithEvents EndDatePicker As CyveRo16.DatePicker

    Private Sub ExportSelectedNotes()
        Dim i As Integer
        Dim ArrRow() As String
        Dim strPath As String
        Dim st As String
        Dim FileName As String
        Dim ArrFile() As String
        Dim RecNO As Integer
        Dim strSQL As String

        Dim lv As ListView
        ' Report mode exports from the report window's list, and otherwise from the main window's
        ' list.
        If AppState.ReportMode Then lv = My.Forms.ReportViews.lvReport Else lv = My.Forms.MainForm.lvInfo
        strPath = txtFileName.Text
        With lv
            If chkOne.Checked Then
                Dim sb As New System.Text.StringBuilder
                Dim sbBin As New System.Text.StringBuilder
                Dim strID As String = "----=_NextPart_" & AppState.MhtBuilder.NewUID
                ' The bar is scaled to all rows, not to the chosen ones, so it still advances over
                ' rows that are skipped.
                pbProgressBar.Maximum = .Items.Count
                For i = 0 To .Items.Count - 1
                    pbProgressBar.Value = i + 1
                    If (optSelect.Checked And .Items(i).Selected) Or optAll.Checked Then
                        Dim str As String = ""
                        AppState.GetValueFromLV(.Items(i).Name, RecNO)
                        Dim item As New CyveRo16.DBNote.Item(CStr(RecNO))
                        str = item.GetTitle
                        ' The text parts build up in sb and the binary parts in sbBin; every note
                        ' shares the same boundary strID so they form one multipart document.
                        AppState.MhtBuilder.CombineMHTFile2(System.Text.Encoding.Default.GetBytes(AppState.DBExt.GetBody(RecNO)), sb, sbBin, strID, False, str)
                    End If
                Next
                ' Text parts come before binary parts, and the closing "--boundary--" delimiter
                ' ends the multipart body.
                System.IO.File.WriteAllText(strPath, sb.ToString & sbBin.ToString & "--" & strID & "--")
            Else
                Dim RecList As String
                AppState.CreateBatchFolder(strPath)
                For i = 0 To .Items.Count - 1
                    If (optSelect.Checked And .Items(i).Selected) Or optAll.Checked Then
                        AppState.GetValueFromLV(.Items(i).Name, RecNO)
                        ' RecList becomes a comma-separated list of quoted row ids, and it is
                        ' dropped straight into the SQL IN clause below.
                        AppState.SetValue(RecList, "'" & RecNO & "'", ",", False)
                    End If
                Next

                strSQL = DirectCast(AppState.DBExt, CyveRo16.DBDirect).Query("select ROWID,Date,Subject,MODIFYTIME,Tag,Attachments from main where rowid in (" & RecList & ")")
                ' An empty result ends the export before any note file or MiscInfo.xml is written.
                If strSQL = "" Then Exit Sub
                ' Rows are separated by vbNullChar and fields within a row by Chr(1), in the
                ' column order of the select.
                ArrFile = Split(strSQL, vbNullChar)
                pbProgressBar.Maximum = ArrFile.Length
                Dim xmlDocument As New System.Xml.XmlDocument
                For i = 0 To ArrFile.Length - 1
                    ArrRow = Split(ArrFile(i), Chr(1))

                    'ArrRow(0)=RecNO, ArrRow(1)=Date, ArrRow(2)=Subject, ArrRow(3)=MODIFYTIME, ArrRow(4)=Tag, ArrRow(5)=Attachments

                    'Save as MHT, named by date information
                    Dim subject As String
                    Dim dt As Date

                    subject = ".mht"
                    dt = AppState.ParseDate(ArrRow(1))
                    ' A date that fails to parse comes back as the default Date. Such a note is
                    ' named by its subject, or failing that by its position, so the third row (i =
                    ' 2) with no subject becomes "2.mht".
                    If dt = CDate(Nothing) Then
                        If ArrRow(2) <> "" Then
                            st = ArrRow(2) + subject
                        Else
                            st = CStr(i) + subject
                        End If
                    Else
                        st = AppState.ReplaceDateSeparator(dt.ToShortDateString, "-") + subject
                    End If

                    ' The name is made unique within the folder, so several notes from the same
                    ' day or with the same subject do not overwrite each other; the result is the
                    ' full path written below.
                    st = AppState.GetUniqueFileName(strPath, st)

                    System.IO.File.WriteAllText(st, AppState.DBExt.GetBody(CInt(ArrRow(0))))

                    'Save Title/DateInfo
                    FileName = AppState.GetFileName(st)
                    Me.AddInfoNode("Title", FileName, ArrRow(2), xmlDocument)
                    Me.AddInfoNode("Modify", FileName, ArrRow(3), xmlDocument)
                    If ArrRow(4) <> "" Then
                        Me.AddInfoNode("Tag", FileName, ArrRow(4), xmlDocument)
                    End If
                    ' The Date node is written only for notes whose date parsed.
                    If dt <> CDate(Nothing) Then
                        Me.AddInfoNode("Date", FileName, CStr(dt), xmlDocument)
                    End If
                    If ArrRow(5) <> "" Then
                        Me.AddInfoNode("Attachments", FileName, ArrRow(5), xmlDocument)
                    End If

                    pbProgressBar.Value = i + 1
                Next
                ' strPath is joined directly to the file name, so it must already end in a path
                ' separator.
                xmlDocument.Save(strPath & "MiscInfo.xml")
            End If
        End With
    End Sub

    ''' <summary>
    ''' Produces Note_Info/field/file = value. Any exception is swallowed, so a field that fails is
    ''' silently left out of the index.
    ''' </summary>
    Private Sub AddInfoNode(ByVal FieldName As String, ByVal FileName As String, ByVal FieldValue As String, ByVal xmlDocument As System.Xml.XmlDocument)
        Try
            Dim xDoc As System.Xml.XmlElement
            ' The first call creates the root element, and later calls reuse it by name.
            If xmlDocument.FirstChild Is Nothing Then
                xDoc = xmlDocument.CreateElement("Note_Info")
                xmlDocument.AppendChild(xDoc)
            Else
                xDoc = xmlDocument.Item("Note_Info")
            End If

            ' FileName is passed ByRef and is replaced by its element-safe form; for example
            ' "1.mht" becomes "_1.mht".
            Me.NormalizeTagName(FileName)

            FieldName = FieldName.ToLower
            Me.GetOrCreateElement(xmlDocument, "/Note_Info/" & FieldName, xDoc, FieldName)
            ' xDoc now points at the field element, so the file element is created under it. A
            ' repeated file name reuses the existing element, and its text is overwritten.
            Me.GetOrCreateElement(xmlDocument, "/Note_Info/" & FieldName & "/" & FileName, xDoc, FileName)
            xDoc.InnerText = FieldValue
        Catch
        End Try
    End Sub

    Private Sub NormalizeTagName(ByRef tagName As String)
        tagName = tagName.Trim.ToLower
        If tagName.IndexOf("@") > -1 Then
            tagName = tagName.Replace("@", "_")
        End If
        If tagName.IndexOf(" ") > -1 Then
            tagName = tagName.Replace(" ", "_")
        End If
        ' XML names cannot start with a digit, hence the underscore. The name must be non-empty
        ' after trimming, or Substring throws.
        If IsNumeric(tagName.Substring(0, 1)) Then
            tagName = "_" & tagName
        End If
        ' Any character that is still illegal is escaped, so the result is always a valid local
        ' name.
        tagName = System.Xml.XmlConvert.EncodeLocalName(tagName)

    End Sub

    Private Sub GetOrCreateElement(ByVal xmlDocument As System.Xml.XmlDocument, ByVal pathHook As String, ByRef xDoc As System.Xml.XmlElement, ByVal newElement As String)
        Dim xEle As System.Xml.XmlElement
        ' The lookup uses an absolute XPath over the whole document, while a new element is
        ' appended under xDoc; the two agree only when xDoc is the parent named in pathHook.
        xEle = CType(xmlDocument.SelectSingleNode(pathHook), System.Xml.XmlElement)

        If xEle Is Nothing Then
            xEle = xmlDocument.CreateElement(newElement)
            xDoc.AppendChild(xEle)
        End If
        ' xDoc moves down to the found or created element, so consecutive calls descend one level
        ' each.
        xDoc = xEle
    End Sub

    Private Function ValidateDateText(ByVal obj As Object) As Boolean
        ValidateDateText = True
        ' obj is late-bound and must expose Text and Focus. On invalid text, focus returns to the
        ' control so the user can correct it.
        If Not IsDate(obj.Text) Then
            obj.Focus()
            MsgBox(ResourceStrings.GetString(21208), MsgBoxStyle.Exclamation)
            ValidateDateText = False
        End If
    End Function

    Private Sub AppendLine(ByVal sb As System.Text.StringBuilder, ByVal text As String)
        sb.Append(text & vbCrLf)
    End Sub


    Private Sub BuildCalendarSite()
        Dim i As Short
        Dim FromDate, ToDate As Date
        Dim dtDate As Date

        Dim sb As New System.Text.StringBuilder
        Dim NoData As Boolean

        FromDate = StartDatePicker.DateValue
        ToDate = EndDatePicker.DateValue

        'Create outer frameset html
        Call WriteHtmlHeader(sb, ResourceStrings.GetString(30111), True)

        AppendLine(sb, "<frameset rows='28,*,20' frameborder=0px framespacing=0px border=0px>")
        AppendLine(sb, "  <frame name=header src='header.htm' marginwidth=0px marginheight=0px>")
        AppendLine(sb, "  <frameset cols='212,*' frameborder=0px framespacing=0px border=0px>")
        AppendLine(sb, "   <frameset rows='195,*'>")
        ' The calendar and details frames open on the start month's pages, named m and d followed
        ' by yyyymm.
        AppendLine(sb, "      <frame name=calendar src='m" & VB6.Format(FromDate, "yyyymm") & ".htm' marginwidth=1 marginheight=1 scrolling='no' noresize>")
        AppendLine(sb, "      <frame name=contact src='contacts.htm' marginwidth=1 marginheight=1>")
        AppendLine(sb, "   </frameset>")
        AppendLine(sb, "   <frame name=details src='d" & VB6.Format(FromDate, "yyyymm") & ".htm' marginwidth=0px marginheight=0px>")

        AppendLine(sb, "   <noframes>")
        AppendLine(sb, "   The browser need to support Frame to view this page.")
        AppendLine(sb, "   </noframes>")
        AppendLine(sb, "  </frameset>")
        AppendLine(sb, "  <frame name=footer src='footer.htm' marginwidth=0px marginheight=0px>")
        AppendLine(sb, "</frameset>")

        AppendLine(sb, "</html>")

        System.IO.File.WriteAllText(txtFileName.Text, sb.ToString)

        sb = New System.Text.StringBuilder
        Call WriteHtmlHeader(sb, "", True)

        AppendLine(sb, "<body bgcolor='#0063A5'>")
        AppendLine(sb, "<p align='center'><b><font size='5' color='#FFFFFF'>" & AppState.AppTitle & " - " & ResourceStrings.GetString(30111) & "</font></b></p>")
        AppendLine(sb, "</body>")
        AppendLine(sb, "</html>")

        ' The header and footer are written into the same folder as the frameset file, because the
        ' frame src attributes are relative.
        System.IO.File.WriteAllText(AppState.AddNetSlash(System.IO.Path.GetDirectoryName(txtFileName.Text)) & "header.htm", sb.ToString)

        sb = New System.Text.StringBuilder
        Call WriteHtmlHeader(sb, "", False)

        AppendLine(sb, "<body bgcolor='#0063A5'>")
        AppendLine(sb, "<table border=0 cellspacing=0 bordercolor=#111111 width=100% cellpadding=0>")
        AppendLine(sb, "  <tr>")
        AppendLine(sb, "    <td width='50%'><font color='#FFFFFF'><i>" & ResourceStrings.GetString(30037) & ": " & Now & "</i></font></td>")
        AppendLine(sb, "    <td width='50%'><p align='right'><i><a target='_blank' href='http://www.product-home.example'><font color='#FFFFFF'>" & ResourceStrings.GetString(2000) & "</font></a></i></td>")
        AppendLine(sb, "  </tr>")
        AppendLine(sb, "</table>")
        AppendLine(sb, "</body>")
        AppendLine(sb, "</html>")

        System.IO.File.WriteAllText(AppState.AddNetSlash(System.IO.Path.GetDirectoryName(txtFileName.Text)) & "footer.htm", sb.ToString)

        ' The range is inclusive, so a start and end date 30 days apart give 31 days. A negative
        ' count clamps the bar to zero and the loop does not run.
        Dim DayCount As Short = CShort(ToDate.ToOADate - FromDate.ToOADate + 1)
        pbProgressBar.Maximum = Math.Max(DayCount, 0)

        Dim strRecList As String = " "
        Dim IsNotLastMonth As Boolean
        For i = 1 To DayCount
            Dim dt As Date = FromDate.AddDays(i - 1)
            ' dtDate starts at the default Date, so the first day always opens a month; after
            ' that, a page is written only when the month or year changes.
            If (Year(dtDate) <> Year(dt)) Or (Month(dtDate) <> Month(dt)) Then
                ' This is False only for the first month written and True for every later month.
                NoData = (dtDate <> CDate(Nothing))
                ' This is False only for the month that contains the end date.
                IsNotLastMonth = ((Year(ToDate) <> Year(dt)) Or (Month(ToDate) <> Month(dt)))
                dtDate = dt
                Call WriteMonthPage(dtDate, NoData, IsNotLastMonth, strRecList)
            End If
            pbProgressBar.Value = i
        Next
        ' strRecList starts as a single space. If WriteMonthPage leaves it unchanged, Trim turns
        ' it into an empty string.
        WriteContactsPage(Trim(strRecList))
    End Sub

End Class
End Namespace
