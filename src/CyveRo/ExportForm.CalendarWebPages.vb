' Writes a static HTML calendar export and holds helpers for the export form. WriteMonthPage
' writes a month grid page and a matching detail page for one month. Each day that has
' appointments links to an anchor in the detail page, and contact names there link into
' contacts.htm. The row ids of those contacts are collected in a space-separated string passed by
' reference, and WriteContactsPage later turns that string into contacts.htm, so the month pages
' must be written first. The remaining functions check which MappingList rows are checked, read
' note values from XML, load text through the WebBrowser, and strip RTF to plain text through the
' RichTextBox.
Imports System.IO
Imports System.Net
Imports System.Text
Imports System.Xml
Imports Microsoft.VisualBasic.Compatibility.VB6

Namespace CyveRo
Partial Friend Class ExportForm
    Inherits System.Windows.Forms.Form

    Public WithEvents FieldCombo As System.Windows.Forms.ComboBox
    Public WithEvents rtxtExport As System.Windows.Forms.RichTextBox
    Public WithEvents WebBrowser1 As System.Windows.Forms.WebBrowser
    Friend WithEvents MappingList As System.Windows.Forms.ListView

    ''' <summary>
    ''' Writes two files in the export folder: m{yyyymm}.htm holds the day grid and d{yyyymm}.htm
    ''' lists the appointments. Each contact row id it links to is appended to RecList, followed by
    ''' a space, only when " id " isn't already found in RecList.
    ''' </summary>
    Private Sub WriteMonthPage(ByVal d As Date, ByVal HasPrev As Boolean, ByVal HasNext As Boolean, ByRef RecList As String)
        Dim strSQL, strDtTmp, strFile, strHtml, strFilter As String
        Dim arrTmp, oTmp, arrApp As Object
        Dim i, J, ii, StartDay As Short
        Dim xNo As Integer

        Dim ArrDayStr() As String
        Dim sPrev, sNext, s1 As String

        ' Grid slot i + StartDay holds day number i + 1, and zero marks an empty cell. StartDay is
        ' 1 to 7, so the last slot used is at most 31 + 7 - 1 = 37, which fits this array (0 to
        ' 37).
        Dim DayArr(37) As Short

        Dim DateTmpD As Date
        Dim DaysOnCal As Short
        Dim CurrentDay As String
        Dim r As Boolean

        '폴더 체크
        '화면 첫화면
        strFile = AppState.CheckFolder(Path.GetDirectoryName(Me.txtFileName.Text)) & "m" & Support.Format(d, "yyyymm") & ".htm"
        '상세일정화면
        strHtml = "d" & Support.Format(d, "yyyymm") & ".htm"

        Dim sb As New StringBuilder()
        WriteHtmlHeader(sb, "", False)

        AppendLine(sb, "<body bgcolor='#B0C4DE'>")

        AppendLine(sb, "<script language='JavaScript' for='window' event='onLoad()'>")
        ' On load, the page points a frame named "details" in the enclosing window at this month's
        ' detail page, so both panes show the same month.
        AppendLine(sb, "top.details.location.href = '" & strHtml & "'")
        AppendLine(sb, "</script>")

        AppendLine(sb, "<table border=0 cellspacing=0 bordercolor=#111111 width=210 height=168 cellpadding=0>")

        '1.해당달력을 상단에 표시
        If HasPrev Then
            'Last month
            sPrev = "<a href='m" & Support.Format(DateAdd(DateInterval.Month, -1, d), "yyyymm") & ".htm'>&lt;&lt;</a>&nbsp; "
        End If

        If HasNext Then
            'Next month
            sNext = "&nbsp; <a href='m" & Support.Format(DateAdd(DateInterval.Month, 1, d), "yyyymm") & ".htm'>&gt;&gt;</a>"
        End If

        ' The arrow links to the previous and next month pages are added only when the caller says
        ' those pages exist, so no link points to a file that wasn't written.
        AppendLine(sb, "  <caption>" & IIf(HasPrev, sPrev, "") & d.ToString("y") & IIf(HasNext, sNext, "") & "</caption>")

        '2.해당달력의 요일배치
        AppendLine(sb, "  <tr align=center bgcolor=#ffffff>")

        Dim Red As Short = 15
        Using g As System.Drawing.Graphics = Me.CreateGraphics()
            For i = 1 To 7
                AppendLine(sb, "     <td width=30 height=22><b>" & AppState.DayStr(i, True, g, Me.Font, Red) & "</b></td>")
            Next i
        End Using
        AppendLine(sb, "  </tr>")

        '특정월 마지막 날짜 구하기
        DaysOnCal = AppState.MhtBuilder.DaysInMonth(d, 0, 0)
        ' Indexed by day number from 1 to DaysOnCal, and slot 0 is unused.
        ReDim ArrDayStr(DaysOnCal)

        '원하는 달력의 첫번째 날짜
        DateTmpD = AppState.MhtBuilder.DateInSameMonth(d, 1)

        '첫번째 날짜의 요일
        StartDay = Weekday(DateTmpD, AppState.FirstWeekDay)

        AppState.AppointmentIndex.CreateDirIfNotExist(strFile)

        'Create an array of all the days and all items for each day
        For i = 0 To DaysOnCal - 1
            ' For example, if the first weekday value is 3, then day 1 goes in DayArr(3) and day 2
            ' in DayArr(4).
            DayArr(i + StartDay) = i + 1
            ' Each entry is a comma-separated list of appointment ids for that day, and an empty
            ' string means the day has no appointments.
            ArrDayStr(i + 1) = AppState.AppointmentIndex.GetAppointmentIds(DateTmpD.AddDays(i), strFilter, Date.MinValue)
        Next

        '5.달력내용부분
        For i = 0 To 5 '주간
            AppendLine(sb, "  <tr align=center>")
            For J = 1 To 7
                ' The grid has 6 x 7 = 42 cells, but DayArr stops at 37, so higher cells are
                ' blank. For example, week i = 5 and column J = 3 gives 38.
                If i * 7 + J >= 38 Then
                    CurrentDay = ""
                ElseIf DayArr(i * 7 + J) = 0 Then
                    CurrentDay = ""
                Else
                    CurrentDay = CStr(DayArr(i * 7 + J))
                End If
                If CurrentDay = "" Then
                    r = False
                Else
                    ' Only days with appointments become links, because the detail page writes an
                    ' anchor only for those days.
                    r = ArrDayStr(CInt(Val(CurrentDay))) <> ""
                End If
                ' The link's "#day" fragment matches the anchor name written from Day(...) in the
                ' detail page below.
                AppendLine(sb, "    <td width=30 height=22>" & IIf(r, "<b><a target='details' href=""" & strHtml & "#" & CurrentDay & """>", "") & CurrentDay & IIf(r, "</a></b>", "") & "</td>")
            Next J

            AppendLine(sb, "  </tr>")
        Next
        AppendLine(sb, "  <tr align=center>")

        ' Write the region at the bottom of the screen that has quick links
        AppendLine(sb, "    <td width=210 height=22 colspan='7' bgcolor='#FFFFFF'><b>" & ResourceStrings.GetString(30110) & "</b></td>")
        AppendLine(sb, "  </tr>")

        AppendLine(sb, "</table>")

        AppendLine(sb, "</body>")
        AppendLine(sb, "</html>")
        File.WriteAllText(strFile, sb.ToString())

        '상세일정화면
        strHtml = AppState.CheckFolder(Path.GetDirectoryName(Me.txtFileName.Text)) & strHtml

        sb = New StringBuilder()
        WriteHtmlHeader(sb, "", False)

        AppendLine(sb, "<body>")

        AppendLine(sb, "<table border=0 cellspacing=2 bordercolor=#111111 width=100% cellpadding=0>")

        For J = 0 To DaysOnCal - 1
            strDtTmp = ArrDayStr(J + 1)
            ' Days with no appointments get no header and no anchor.
            If strDtTmp = "" Then
                GoTo Continue_J
            End If

            AppendLine(sb, "  <tr>")
            AppendLine(sb, "  <td width='100%' colspan='2' bgcolor='#EEEEFF'><a name='" & Day(DateTmpD.AddDays(J)) & "'></a><b>" & "----- " & Support.Format(DateTmpD.AddDays(J), "long date") & " -----" & "</b></td>")
            AppendLine(sb, "  </tr>")

            arrTmp = Split(strDtTmp, ",")
            For i = 0 To UBound(arrTmp)
                s1 = ""
                ' Loads the appointment into the DB buffer, and every GetBufferField call below
                ' reads from it, so this call must come first.
                AppState.AppointmentDB.GetBuffer(arrTmp(i))

                AppendLine(sb, "  <tr>")
                '시간
                AppendLine(sb, "  <td valign='top' width='20%'>" & AppState.AppointmentDB.DisplayTime(AppState.AppointmentDB.GetBufferField(CyveRo16.DBAppointment.AppointmentFields.aStartTime), AppState.AppointmentDB.GetBufferField(CyveRo16.DBAppointment.AppointmentFields.aEndTime), "", False) & "</td>")
                '제목
                AppendLine(sb, "  <td width='80%'>" & IIf(AppState.AppointmentDB.GetBufferField(CyveRo16.DBAppointment.AppointmentFields.aSubject) <> "", "<B>" & WebUtility.HtmlEncode(CStr(AppState.AppointmentDB.GetBufferField(CyveRo16.DBAppointment.AppointmentFields.aSubject))) & "</B><br>", "") & Replace(WebUtility.HtmlEncode(CStr(AppState.AppointmentDB.GetBufferField(CyveRo16.DBAppointment.AppointmentFields.aNotes))), vbCrLf, "<br>"))

                ' The contacts field is a comma list of UIDs, turned into an SQL IN list by
                ' doubling quotes and then replacing each comma with ','. For example, "a,b"
                ' becomes ('a','b').
                If AppState.AppointmentDB.GetBufferField(CyveRo16.DBAppointment.AppointmentFields.aContacts) <> "" Then
                    'UID
                    strSQL = "ROWID,FullName"
                    strDtTmp = AppState.ContactDB.Query("select " & strSQL & " from [main] where UID in ('" & Replace(Replace(AppState.AppointmentDB.GetBufferField(CyveRo16.DBAppointment.AppointmentFields.aContacts), "'", "''"), ",", "','") & "')")
                    ' Result rows are separated by Chr(0) and fields by Chr(1), and a row is
                    ' skipped unless it has exactly two fields (ROWID, FullName).
                    arrApp = Split(strDtTmp, Chr(0))
                    For ii = 0 To UBound(arrApp)
                        oTmp = Split(arrApp(ii), Chr(1))
                        If UBound(oTmp) <> 1 Then GoTo CONTINUE_II

                        'ROWID
                        xNo = oTmp(0)
                        If InStr(RecList, " " & xNo & " ") = 0 Then
                            RecList = RecList & xNo & " "
                        End If

                        If s1 <> "" Then s1 = s1 & ", "

                        'ROWID
                        'FULLNAME
                        s1 = s1 & "<a target='contact' href='contacts.htm#" & xNo & "'>" & WebUtility.HtmlEncode(CStr(oTmp(1))) & "</a>"
CONTINUE_II:
                    Next
                End If

                If s1 <> "" Then
                    AppendLine(sb, "<br>" & ResourceStrings.GetString(30110) & ": " & s1)
                End If

                AppendLine(sb, "</td>")
                AppendLine(sb, "  </tr>")
            Next i

            AppendLine(sb, "  <tr></tr>")
Continue_J:
        Next J
        AppendLine(sb, "</table>")

        AppendLine(sb, "</body>")
        AppendLine(sb, "</html>")
        File.WriteAllText(strHtml, sb.ToString())

    End Sub

    ''' <summary>
    ''' Builds contacts.htm with one anchored block per space-separated entry in RecList. Each block
    ''' shows the full name and the contact tips, with line breaks turned into &lt;br&gt;. An empty
    ''' RecList gives a page with an empty table.
    ''' </summary>
    Private Sub WriteContactsPage(ByVal RecList As String)
        Dim arrTmp As Object
        Dim strHtml As String

        arrTmp = Split(RecList, " ")

        '파일생성
        strHtml = AppState.CheckFolder(Path.GetDirectoryName(Me.txtFileName.Text)) & "contacts.htm"

        Dim sb As New StringBuilder()

        WriteHtmlHeader(sb, "", False)

        AppendLine(sb, "<body bgcolor='#B0C4DE'>")

        AppendLine(sb, "<table border=0 cellspacing=0 bordercolor=#111111 width=210 cellpadding=0>")

        If RecList <> "" Then
            Dim I2 As Short

            Dim objCnt As New CyveRo16.DBContact.Item

            For I2 = 0 To UBound(arrTmp) Step 1
                ' Moves the contact item to the row id held in the entry, so GetField and Tips
                ' below read that contact.
                objCnt.SetPointer(Val(arrTmp(I2)))

                AppendLine(sb, "  <tr width='100%' bgcolor='#DDDDFF'><a name='" & arrTmp(I2) & "'></a><b>" & WebUtility.HtmlEncode(CStr(objCnt.GetField(CyveRo16.DBContact.ContactFields.cFullName))) & "</b></tr>")

                AppendLine(sb, "  <tr width='100%'>" & Replace(AppState.ContactDB.Tips(objCnt, False, False, False, ""), vbCrLf, "<br>") & "</tr>")
            Next I2

        End If

        AppendLine(sb, "</table>")

        AppendLine(sb, "</body>")
        AppendLine(sb, "</html>")

        File.WriteAllText(strHtml, sb.ToString())

    End Sub

    ''' <summary>
    ''' Returns True as soon as a checked mapping row whose Tag isn't -1 maps, through the
    ''' FieldCombo item data at that Tag index, to type 3 or 4. Otherwise it returns the default
    ''' False.
    ''' </summary>
    Private Function HasCheckedTypeThreeOrFour() As Boolean
        Dim i As Short

        With Me.MappingList

            For i = 0 To .Items.Count - 1
                If .Items(i).Checked And .Items(i).Tag <> -1 Then
                    Select Case Support.GetItemData(Me.FieldCombo, .Items(i).Tag)
                        Case 3, 4
                            Return True
                    End Select
                End If
            Next i

        End With
    End Function

    ''' <summary>
    ''' Same scan as above, but it looks for type 2.
    ''' </summary>
    Private Function HasCheckedTypeTwo() As Boolean
        Dim i As Short

        With Me.MappingList

            For i = 0 To .Items.Count - 1
                If .Items(i).Checked And .Items(i).Tag <> -1 Then
                    Select Case Support.GetItemData(Me.FieldCombo, .Items(i).Tag)
                        Case 2
                            Return True
                    End Select
                End If
            Next i

        End With
    End Function

    ''' <summary>
    ''' rr and rc can be set by different rows. The result is True only when at least one checked
    ''' row has type 1 and at least one has type 3 or 5.
    ''' </summary>
    Private Function HasCheckedTypeOneAndThreeOrFive() As Boolean
        Dim i As Short
        Dim rr, rc As Boolean

        With Me.MappingList

            For i = 0 To .Items.Count - 1
                If .Items(i).Checked And .Items(i).Tag <> -1 Then
                    Select Case Support.GetItemData(Me.FieldCombo, .Items(i).Tag)
                        Case 1 : rr = True
                        Case 3, 5 : rc = True
                    End Select
                End If
            Next i

        End With

        Return rr And rc
    End Function

    ''' <summary>
    ''' Same scan, matching AppState.SpecialProgramType, 88 or 87. When none matches, it returns the
    ''' default False.
    ''' </summary>
    Private Function HasCheckedSpecialType() As Boolean
        Dim i As Short

        With Me.MappingList

            For i = 0 To .Items.Count - 1
                If .Items(i).Checked And .Items(i).Tag <> -1 Then
                    Select Case Support.GetItemData(Me.FieldCombo, .Items(i).Tag)
                        Case AppState.SpecialProgramType, 88, 87
                            Return True
                    End Select
                End If
            Next i

        End With

    End Function

    ''' <summary>
    ''' Without an XmlDocument, the work goes to AppState.SimpleXmlConvert2Html. Otherwise it reads
    ''' the node at /Note_Info/{lowercased FieldName}/{FieldValue}. DefaultValue is returned when no
    ''' node matches or when the lookup throws, for example on a bad XPath.
    ''' </summary>
    Private Function ReadNoteInfo(ByVal FieldName As String, ByVal FieldValue As String, ByVal DefaultValue As String, ByVal m_XmlDoc As XmlDocument, ByVal m_nodeID As String) As String
        Dim element As XmlElement

        If m_XmlDoc Is Nothing Then
            Return AppState.SimpleXmlConvert2Html(FieldName, FieldValue, DefaultValue, 1000, m_nodeID)
        End If

        NormalizeTagName(FieldValue)
        Try
            element = m_XmlDoc.SelectSingleNode("/Note_Info/" & FieldName.ToLower() & "/" & FieldValue)
            If Not element Is Nothing Then
                Return element.InnerText
            Else
                Return DefaultValue
            End If
        Catch
            Return DefaultValue
        End Try
    End Function

    ''' <summary>
    ''' Loads content into WebBrowser1 and returns its body text, with the page title in tTitle. An
    ''' .eml path is copied into a temp .mht, another path is loaded as it is, and with no path doc
    ''' is written to a temp .mht. On Error Resume Next means failures don't raise.
    ''' </summary>
    Private Function NavigateAndGetText(ByVal doc As String, ByRef tTitle As String, Optional ByVal FullFileName As String = "") As String
        On Error Resume Next
        Dim tmpFile As String
        Dim tTmp As Single

        If FullFileName <> "" Then
            If FullFileName.ToLower() Like "*.eml" Then
                Randomize()
                tmpFile = AppState.AppDataFolder() & "~wphtm" & Hex(Rnd(0) * 100000000) & ".mht"
                CopyPartFile(FullFileName, tmpFile)
                ' Clearing the name marks the temp copy for deletion at the end, while a caller's
                ' own non-.eml file is left in place.
                FullFileName = ""
            Else
                tmpFile = FullFileName
            End If

        Else
            Randomize()
            tmpFile = AppState.AppDataFolder() & "~wphtm" & Hex(Rnd(0) * 100000000) & ".mht"
            If AppState.FileExists(tmpFile) Then
                AppState.DeleteFile(tmpFile)
            End If

            '1.임시파일 원문 적기
            Dim fn As Short
            fn = FreeFile()
            FileOpen(fn, tmpFile, OpenMode.Binary)
            FilePut(fn, doc)
            FileClose(fn)

        End If

        '1.메일내용 화면에서 읽기
        WebBrowser1.Navigate(AppState.FilePathToUrl(tmpFile))

        ' Pumps the message loop while the browser is busy, for at most about 5 seconds, so the
        ' document can finish loading before its text is read.
        tTmp = DateAndTime.Timer
        Do
            System.Windows.Forms.Application.DoEvents()
        Loop While WebBrowser1.IsBusy AndAlso DateAndTime.Timer - tTmp <= 5

        NavigateAndGetText = WebBrowser1.Document.Body.InnerText

        tTitle = WebBrowser1.Document.Title

        If FullFileName <> "" Then
            Exit Function
        End If

        AppState.DeleteFile(tmpFile)

    End Function

    ''' <summary>
    ''' Gets plain text by loading the RTF into rtxtExport and reading its Text. The text is cut at
    ''' the first null character, so "ab" &amp; vbNullChar &amp; "c" gives "ab".
    ''' </summary>
    Private Function RtfToPlainText(ByVal RtfText As String) As String

        Dim strBuf As String
        Dim i As Integer

        rtxtExport.Rtf = RtfText
        strBuf = rtxtExport.Text

        i = InStr(1, strBuf, vbNullChar)
        If i Then strBuf = Strings.Left(strBuf, i - 1)

        Return strBuf
    End Function

End Class

End Namespace
