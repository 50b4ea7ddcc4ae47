' Builds a framed HTML calendar site for the date range in cboStart and cboEnd, with every page
' written into the folder of txtFileName.Text. method_21 writes the frameset page, header.htm and
' footer.htm, then walks the range day by day and calls method_22 whenever the month changes.
' method_22 writes that month's calendar page and its details page. While doing so it appends
' attendee contact IDs to a space-delimited string passed by reference, which method_21 finally
' hands to method_23 to write contacts.htm. The remaining functions test checked lsSourceField
' items against cboYS item data, read a setting from an XML document or a fallback, and reduce RTF
' to plain text.
Imports Microsoft.VisualBasic.Compatibility

Namespace WinPIM
Partial Friend Class frmWizard
    Inherits System.Windows.Forms.Form

    Private Sub method_21()
        Dim dtStart, dtEnd As Date

        dtStart = cboStart.DateValue
        dtEnd = cboEnd.DateValue

        Dim sb As New System.Text.StringBuilder

        _ProduceHTML(sb, ResourceStrings.GetString(30111), True)

        ' The outer frameset has a 28-pixel header row, a flexible middle row and a 20-pixel
        ' footer row.
        method_20(sb, "<frameset rows='28,*,20' frameborder=0px framespacing=0px border=0px>")
        method_20(sb, "  <frame name=header src='header.htm' marginwidth=0px marginheight=0px>")

        method_20(sb, "  <frameset cols='212,*' frameborder=0px framespacing=0px border=0px>")

        method_20(sb, "   <frameset rows='195,*'>")
        ' The calendar and details frames first load the start month's pages, named "m" or "d"
        ' plus the four-digit year and two-digit month. These names match what method_22 writes,
        ' so a start in month 3 opens the pages ending in "03.htm".
        method_20(sb, "      <frame name=calendar src='m" & VB6.Format(dtStart, "yyyymm") & ".htm' marginwidth=1 marginheight=1 scrolling='no' noresize>")
        method_20(sb, "      <frame name=contact src='contacts.htm' marginwidth=1 marginheight=1>")
        method_20(sb, "   </frameset>")
        method_20(sb, "   <frame name=details src='d" & VB6.Format(dtStart, "yyyymm") & ".htm' marginwidth=0px marginheight=0px>")
        method_20(sb, "   <noframes>")
        method_20(sb, "   The browser need to support Frame to view this page.")
        method_20(sb, "   </noframes>")

        method_20(sb, "  </frameset>")

        method_20(sb, "  <frame name=footer src='footer.htm' marginwidth=0px marginheight=0px>")

        method_20(sb, "</frameset>")

        method_20(sb, "</html>")

        '输出 htm 文件。
        System.IO.File.WriteAllText(txtFileName.Text, sb.ToString())

        '输出 header.htm 文件。
        sb = New System.Text.StringBuilder

        ' The header repeats resource 30111, which is also the frameset page's title.
        _ProduceHTML(sb, "", True)

        method_20(sb, "<body bgcolor='#0063A5'>")

        method_20(sb, "<p align='center'><b><font size='5' color='#FFFFFF'>" & Class5.string_4 & " - " & ResourceStrings.GetString(30111) & "</font></b></p>")
        method_20(sb, "</body>")
        method_20(sb, "</html>")

        ' The header and footer go beside the main file; the folder is joined to the name through
        ' Class5.AddNetSlash.
        System.IO.File.WriteAllText(Class5.AddNetSlash(IO.Path.GetDirectoryName(txtFileName.Text)) & "header.htm", sb.ToString())

        '输出 footer.htm 文件。
        sb = New System.Text.StringBuilder

        _ProduceHTML(sb, "", False)

        method_20(sb, "<body bgcolor='#0063A5'>")
        method_20(sb, "<table border=0 cellspacing=0 bordercolor=#111111 width=100% cellpadding=0>")
        method_20(sb, "  <tr>")
        ' The footer is stamped with the generation time from Now.
        method_20(sb, "    <td width='50%'><font color='#FFFFFF'><i>" & ResourceStrings.GetString(30037) & ": " & Now & "</i></font></td>")

        method_20(sb, "    <td width='50%'><p align='right'><i><a target='_blank' href='http://www.organizer-home.example'><font color='#FFFFFF'>" & ResourceStrings.GetString(2000) & "</font></a></i></td>")

        method_20(sb, "  </tr>")
        method_20(sb, "</table>")
        method_20(sb, "</body>")
        method_20(sb, "</html>")

        System.IO.File.WriteAllText(Class5.AddNetSlash(IO.Path.GetDirectoryName(txtFileName.Text)) & "footer.htm", sb.ToString())

        ' Gives an inclusive day count, so equal start and end dates give 1. If the end is before
        ' the start, the count is zero or negative and the loop below never runs; Math.Max keeps
        ' the progress bar maximum from going negative.
        Dim iToDay As Short = dtEnd.ToOADate - dtStart.ToOADate + 1

        pbProgressBar.Maximum = Math.Max(iToDay, 0)

        Dim i As Short
        ' Starts as one space so that every stored ID is surrounded by spaces, which lets
        ' method_22 find duplicates by searching for " id ", even for the first ID.
        Dim strContacts As String = " "
        ' Holds the month last written; it starts as the default Date, which marks that no month
        ' has been written yet.
        Dim strLastDate As Date

        Dim dt As Date

        For i = 1 To iToDay
            dt = dtStart.AddDays(i - 1)

            ' A month page is generated on the first day seen of each new year-and-month pair, so
            ' each month in the range is written once.
            If Year(strLastDate) <> Year(dt) Or Month(strLastDate) <> Month(dt) Then
                ' Only the first month written has no previous-month link.
                Dim bHasPrev As Boolean = Not strLastDate = Nothing
                ' A next-month link is offered unless this month is dtEnd's month, so links never
                ' point past the generated pages.
                Dim bHasNext As Boolean = Not Year(dtEnd) = Year(dt) Or Not Month(dtEnd) = Month(dt)
                strLastDate = dt
                method_22(strLastDate, bHasPrev, bHasNext, strContacts)
            End If

            pbProgressBar.Value = i
        Next i

        ' Trim drops the leading space and the trailing space, leaving either space-separated IDs
        ' or an empty string.
        method_23(Trim(strContacts))
    End Sub

    ''' <summary>
    ''' Writes the month's mini calendar page and its details page. strPath is a full path, while
    ''' strDate starts as a bare file name so it can serve as a relative link until it is made
    ''' absolute.
    ''' </summary>
    Private Sub method_22(ByVal dtMonth As Date, ByVal bHasPrev As Boolean, ByVal bHasNext As Boolean, ByRef strContacts As String)
        Dim FilePath As String = Class5.AddNetSlash(IO.Path.GetDirectoryName(txtFileName.Text))
        Dim strPath As String = FilePath & "m" & VB6.Format(dtMonth, "yyyymm") & ".htm"
        Dim strDate As String = "d" & VB6.Format(dtMonth, "yyyymm") & ".htm"

        Dim sb As New System.Text.StringBuilder


        _ProduceHTML(sb, "", False)

        method_20(sb, "<body bgcolor='#B0C4DE'>")

        ' On load, the details frame is pointed at this month's details page, keeping the two
        ' frames in step when the previous and next links are followed.
        method_20(sb, "<script language='JavaScript' for='window' event='onLoad()'>")
        method_20(sb, "top.details.location.href = '" & strDate & "'")
        method_20(sb, "</script>")

        method_20(sb, "<table border=0 cellspacing=0 bordercolor=#111111 width=210 height=168 cellpadding=0>")

        Dim strPrev, strNext As String

        If bHasPrev Then strPrev = "<a href='m" & VB6.Format(DateAdd(DateInterval.Month, -1, dtMonth), "yyyymm") & ".htm'>&lt;&lt;</a>&nbsp; "
        If bHasNext Then strNext = "&nbsp; <a href='m" & VB6.Format(DateAdd(DateInterval.Month, 1, dtMonth), "yyyymm") & ".htm'>&gt;&gt;</a>"
        ' The caption is the month in the current culture's year-month pattern, with arrows on
        ' either side when those months exist.
        method_20(sb, "  <caption>" & IIf(bHasPrev, strPrev, "") & dtMonth.ToString("y") & IIf(bHasNext, strNext, "") & "</caption>")

        method_20(sb, "  <tr align=center bgcolor=#ffffff>")

        Dim i As Short
        Dim j As Short
        Dim k As Short
        Dim iRowHeight As Short = 15
        ' The Graphics object is created only to pass to Class5.DayStr for the seven weekday
        ' heading cells, and it is disposed right after them.
        Using g As System.Drawing.Graphics = Me.CreateGraphics()
            For i = 1 To 6 + 1
                method_20(sb, "     <td width=30 height=22><b>" & Class5.DayStr(i, True, g, Me.Font, iRowHeight) & "</b></td>")
            Next i
        End Using
        method_20(sb, "  </tr>")

        ' Day d of the month goes to slot d - 1 + iStart, where iStart (1 to 7) is the weekday of
        ' the 1st counted from Class5.WeekStartDay. The cell at row i, column k reads slot i * 7 + k.
        ' So if the 1st is the third weekday, it lands in row 0, column 3. The largest slot used
        ' is 30 + 7 = 37, which fits this array.
        Dim astr(37) As Short
        Dim strContent As String
        ' astrContent is sized iDays + 1 so that index d holds day d; index 0 is never used.
        Dim iDays As Short = Class5.common_0.DaysInMonth(dtMonth, 0, 0)
        Dim astrContent(iDays) As String
        Dim dtFirstDay As Date = Class5.common_0.DateInSameMonth(dtMonth, 1)
        ' iStart, from 1 to 7, is where the 1st falls in the week counted from
        ' Class5.WeekStartDay.
        Dim iStart As Short = Weekday(dtFirstDay, Class5.WeekStartDay)
        Dim strData As String
        Class5.calendarModule.CreateDirIfNotExist(strPath)
        For i = 0 To iDays - 1
            ' GetDayList returns the day's comma-separated appointment IDs, or an empty string
            ' when the day has none.
            astr(i + iStart) = i + 1
            astrContent(i + 1) = Class5.calendarModule.GetDayList(dtFirstDay.AddDays(i), strData, #12:00:00 AM#)
        Next i

        For i = 0 To 5
            method_20(sb, "  <tr align=center>")
            For k = 1 To 7

                ' The grid has 6 × 7 slots, and the highest is 5 × 7 + 7 = 42, beyond the array's
                ' upper bound of 37. Slots from 38 on are therefore left blank; for example, row
                ' 5, column 3 is slot 38.
                If (i * 7) + k < 38 Then
                    ' A zero slot holds no day and renders as an empty cell.
                    If astr((i * 7) + k) Then
                        strContent = CStr(astr((i * 7) + k))
                    Else
                        strContent = ""
                    End If
                Else
                    strContent = ""
                End If

                Dim bool As Boolean

                If strContent = "" Then
                    bool = False
                Else
                    ' A day is linked only when it has appointments; Val turns the cell text back
                    ' into the day index.
                    bool = Not astrContent(Val(strContent)) = ""
                End If

                ' The link opens the details page in the details frame at the anchor named after
                ' the day number.
                method_20(sb, "    <td width=30 height=22>" & _
                          IIf(bool, "<b><a target='details' href=""" & strDate & "#" & strContent & """>", "") & _
                          strContent & _
                          IIf(bool, "</a></b>", "") & _
                          "</td>")

            Next k

            method_20(sb, "  </tr>")
        Next i

        method_20(sb, "  <tr align=center>")
        ' Resource 30110 is also the label put before attendee names in the details page.
        method_20(sb, "    <td width=210 height=22 colspan='7' bgcolor='#FFFFFF'><b>" & ResourceStrings.GetString(30110) & "</b></td>")

        method_20(sb, "  </tr>")

        method_20(sb, "</table>")

        method_20(sb, "</body>")
        method_20(sb, "</html>")

        System.IO.File.WriteAllText(strPath, sb.ToString())

        '工作日历明细。
        strDate = Class5.AddNetSlash(IO.Path.GetDirectoryName(txtFileName.Text)) & strDate

        sb = New System.Text.StringBuilder

        _ProduceHTML(sb, "", False)
        method_20(sb, "<body>")
        method_20(sb, "<table border=0 cellspacing=2 bordercolor=#111111 width=100% cellpadding=0>")

        For i = 0 To iDays - 1

            strContent = astrContent(i + 1)
            ' Days without appointments get no section, so anchors exist only for the days the
            ' calendar links.
            If strContent = "" Then GoTo jContinue:

            method_20(sb, "  <tr>")
            ' The anchor name is the bare day number, which the calendar cells link to.
            method_20(sb, "  <td width='100%' colspan='2' bgcolor='#EEEEFF'><a name='" & DateAndTime.Day(dtFirstDay.AddDays(i)) & "'></a><b>----- " & VB6.Format(dtFirstDay.AddDays(i), "long date") & " -----</b></td>")
            method_20(sb, "  </tr>")

            Dim objX As Object = Split(astrContent(i + 1), ",")

            For j = 0 To UBound(objX)
                Dim strFullName As String = ""
                ' Loads each appointment into the buffer before its fields are read through
                ' GetBufferField.
                Class5.dbappointment_0.GetBuffer(CInt(objX(j)))
                method_20(sb, "  <tr>")
                method_20(sb, "  <td valign='top' width='20%'>" & Class5.dbappointment_0.DisplayTime(CDate(Class5.dbappointment_0.GetBufferField(WinPIM15.DBAppointment.AppointmentFields.Start_Time)), CDate(Class5.dbappointment_0.GetBufferField(WinPIM15.DBAppointment.AppointmentFields.End_Time)), "", False) & "</td>")

                method_20(sb, "  <td width='80%'>" & _
                          IIf(Class5.dbappointment_0.GetBufferField(WinPIM15.DBAppointment.AppointmentFields.Subject) <> "", "<B>" & Class5.dbappointment_0.GetBufferField(WinPIM15.DBAppointment.AppointmentFields.Subject) & "</B><br>", "") & _
                                            Replace(CStr(Class5.dbappointment_0.GetBufferField(WinPIM15.DBAppointment.AppointmentFields.Location)), vbCrLf, "<br>"))

                If Class5.dbappointment_0.GetBufferField(WinPIM15.DBAppointment.AppointmentFields.Attendees) <> "" Then
                    Dim strField As String = "ROWID,FullName"
                    ' The Attendees field is a comma-separated list of UIDs. Single quotes are
                    ' doubled, then each comma becomes "','", so "a,b" yields the list ('a','b').
                    Dim strResult As String = Class5.dbcontact_0.Query("select " & strField & " from [main] where UID in ('" & Replace(Replace(CStr(Class5.dbappointment_0.GetBufferField(WinPIM15.DBAppointment.AppointmentFields.Attendees)), "'", "''"), ",", "','") & "')")
                    ' Rows are separated by null characters and fields by Chr(1). Any row without
                    ' exactly two fields, such as one from an empty result, is skipped.
                    Dim objY As Object = Split(strResult, vbNullChar)
                    Dim x As Short
                    Dim objRecord As Object
                    Dim ContactID As Integer
                    For x = 0 To UBound(objY)
                        objRecord = Split(objY(x), Chr(1))
                        If UBound(objRecord) <> 1 Then GoTo xContinue
                        ContactID = CInt(objRecord(0))
                        ' The ID is added only if " id " is not already present, and each append
                        ' ends with a space to keep that search working.
                        If InStr(strContacts, " " & ContactID & " ") = 0 Then strContacts = strContacts & ContactID & " "
                        If strFullName <> "" Then strFullName = strFullName & ", "
                        ' Attendee links open contacts.htm in the contact frame at the anchor
                        ' named by the contact's row ID.
                        strFullName = strFullName & "<a target='contact' href='contacts.htm#" & ContactID & "'>" & objRecord(1) & "</a>"

xContinue:
                    Next x
                End If

                If strFullName <> "" Then method_20(sb, "<br>" & ResourceStrings.GetString(30110) & ": " & strFullName)

                method_20(sb, "</td>")

                method_20(sb, "  </tr>")
            Next j

            method_20(sb, "  <tr></tr>")

jContinue:

        Next i

        method_20(sb, "</table>")
        method_20(sb, "</body>")
        method_20(sb, "</html>")

        System.IO.File.WriteAllText(strDate, sb.ToString())
    End Sub


    ''' <summary>
    ''' Writes contacts.htm with one anchored entry per ID. An empty string produces only an empty
    ''' table, because splitting "" would still yield one empty element.
    ''' </summary>
    Private Sub method_23(ByVal strContacts As String)
        Dim objY As Object
        objY = Split(strContacts, " ")

        '工作日历联系人。
        Dim strPath As String = Class5.AddNetSlash(IO.Path.GetDirectoryName(txtFileName.Text)) & "contacts.htm"

        Dim sb As New System.Text.StringBuilder

        _ProduceHTML(sb, "", False)
        method_20(sb, "<body bgcolor='#B0C4DE'>")
        method_20(sb, "<table border=0 cellspacing=0 bordercolor=#111111 width=210 cellpadding=0>")
        If strContacts <> "" Then
            Dim i As Short
            Dim ContactID As Integer
            For i = 0 To UBound(objY)
                ' SetPointer moves to the contact record before GetField reads its full name,
                ' while Tips takes the ID directly.
                Class5.dbcontact_0.SetPointer(CStr(Val(objY(i))))
                ContactID = CInt(Val(objY(i)))
                ' The anchor name is the raw ID text, which matches the links written by
                ' method_22.
                method_20(sb, "  <tr width='100%' bgcolor='#DDDDFF'><a name='" & objY(i) & "'></a><b>" & Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.FullName) & "</b></tr>")
                method_20(sb, "  <tr width='100%'>" & _
                                Replace( _
                                    Class5.dbcontact_0.Tips(ContactID, False, True, False, False, ""), _
                                    vbCrLf, "<br>") & _
                                "</tr>")
            Next i
        End If
        method_20(sb, "</table>")
        method_20(sb, "</body>")
        method_20(sb, "</html>")

        IO.File.WriteAllText(strPath, sb.ToString)

    End Sub

    ''' <summary>
    ''' Treats each checked item's Tag as an index into cboYS and returns True on the first one
    ''' whose item data is 4. Items tagged -1 are skipped, and if nothing matches, the function
    ''' falls through to the default False.
    ''' </summary>
    Private Function method_24() As Boolean
        With lsSourceField

            Dim i As Short
            Dim j As Integer
            For i = 0 To .Items.Count - 1
                If .Items(i).Checked And Not .Items(i).Tag = -1 Then
                    j = VB6.GetItemData(cboYS, .Items(i).Tag)
                    If j = 4 Then Return True
                End If
            Next i
        End With
    End Function

    ''' <summary>
    ''' Uses the same scan as method_24 but looks for item data 2.
    ''' </summary>
    Private Function method_25() As Boolean
        With lsSourceField
            Dim i As Short
            For i = 0 To .Items.Count - 1
                If .Items(i).Checked And Not .Items(i).Tag = -1 Then
                    Select Case VB6.GetItemData(cboYS, .Items(i).Tag)
                        Case 2
                            Return True
                    End Select
                End If
            Next i
        End With
    End Function

    ''' <summary>
    ''' Needs both item data 1 and item data 5 among the checked mapped items, in any order, so the
    ''' whole list is scanned rather than returning early.
    ''' </summary>
    Private Function method_26() As Boolean
        Dim bresult1, bResult2 As Boolean
        With lsSourceField

            Dim i As Short
            For i = 0 To .Items.Count - 1
                If .Items(i).Checked And Not .Items(i).Tag = -1 Then
                    Select Case VB6.GetItemData(cboYS, .Items(i).Tag)
                        Case 1
                            bresult1 = True
                        Case 5
                            bResult2 = True
                    End Select
                End If
            Next i
        End With

        Return bresult1 And bResult2
    End Function

    ''' <summary>
    ''' Returns True when any checked mapped item has item data equal to Class5.short_23, 88 or 87.
    ''' </summary>
    Private Function method_27() As Boolean
        With lsSourceField
            Dim i As Short
            For i = 0 To .Items.Count - 1
                If .Items(i).Checked And Not .Items(i).Tag = -1 Then
                    Select Case VB6.GetItemData(cboYS, .Items(i).Tag)
                        Case Class5.short_23
                            Return True
                        Case 88
                            Return True
                        Case 87
                            Return True
                    End Select
                End If
            Next i
        End With
    End Function

    ''' <summary>
    ''' Without an XML document, the lookup is delegated to Class5.smethod_3 with the file name.
    ''' Otherwise it reads /Note_Info/section/key, with the section lowercased after the key has
    ''' passed through CheckFileName. A missing node, or any exception raised by the lookup, gives
    ''' strDefault.
    ''' </summary>
    Private Function method_29(ByVal strSection As String, ByVal strKey As String, ByVal strDefault As String, ByVal xmlDoc As System.Xml.XmlDocument, ByVal strFileName As String) As String
        Dim xmlElement As System.Xml.XmlElement
        If xmlDoc Is Nothing Then
            Return Class5.smethod_3(strSection, strKey, strDefault, 1000, strFileName)
        End If

        CheckFileName(strKey)

        Try
            xmlElement = xmlDoc.SelectSingleNode("/Note_Info/" & strSection.ToLower & "/" & strKey)

            '取消对空内容的判断，空内容有时候也是有意义的。
            If xmlElement Is Nothing = False Then
                ' An element that exists but has empty text returns "" rather than the default.
                Return xmlElement.InnerText
            Else
                Return strDefault
            End If
        Catch ex As System.Exception
            Return strDefault
        End Try
    End Function

    ''' <summary>
    ''' Loads the RTF into rtxtExport, replacing its content, and keeps the plain text up to the
    ''' first null character. For example, "ab", a null, then "c" gives i = 3 and returns "ab";
    ''' InStr returns 0 when there is no null, so the whole text is kept.
    ''' </summary>
    Private Function method_32(ByVal strRtf As String) As String
        rtxtExport.Rtf = strRtf
        Dim s As String = rtxtExport.Text
        Dim i As Integer = InStr(1, s, vbNullChar)
        If i Then s = Strings.Left(s, i - 1)
        Return s
    End Function
End Class
End Namespace
