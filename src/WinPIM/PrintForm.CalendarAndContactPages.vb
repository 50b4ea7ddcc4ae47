' Renders printed pages for the calendar and for the contact list; each page method runs once per
' page, with the page counter iCount passed ByRef. Each call draws the page that iCount selects,
' sets e.HasMorePages and then either advances iCount or resets it to 1. When the last page is
' reached, _pageNumber2 is compared with CopiesInput.Value to decide whether to start the whole
' run again for another copy. The calendar method briefly changes MainForm's view flags and
' restores them after painting. The contact method rebuilds all the text in rtxtTmp on every call,
' with headings from PrintEntryHeading, and prints only the slice that starts at _printOffset.
Imports Microsoft.VisualBasic.Compatibility.VB6.Support

Namespace WinPIM
Partial Friend Class PrintForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sent with zero parameters to rtxtTmp's window at the end of every contact page.
    ''' </summary>
    Private Const RedrawMessage As Integer = 1081
    Private _pinYinConverter As WinPIM16.cPinYin
    ''' <summary>
    ''' Calendar views per row; multiplied by CellPadding it gives the number of month or week slots
    ''' on each page.
    ''' </summary>
    Public ColumnsPerRow As Short
    ''' <summary>
    ''' 1-based position of the month or week being drawn, counted across all pages.
    ''' </summary>
    Public SlotIndex As Short
    Public PageCount As Short
    ''' <summary>
    ''' Character position in rtxtTmp where the next contact page starts; 0 means the start, and it
    ''' is reset to 0 once the text is used up.
    ''' </summary>
    Private _printOffset As Integer
    ''' <summary>
    ''' Last index heading written by PrintEntryHeading, so a heading is emitted only when the value
    ''' changes between adjacent entries.
    ''' </summary>
    Private m_IndexOld As String

#Region "Print Calendar"


    ''' <summary>
    ''' Draws calendar page number iCount in the layout chosen by lstStyle (index 0 for months, 1 or
    ''' 2 for weeks, 3 for single days). The page count is recomputed on every call from StartDate
    ''' and EndDate.
    ''' </summary>
    Private Sub PrintCalendarPage(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef iCount As Short)
        Dim dt1 As Date
        Dim dtEnd As Date
        Dim i1 As Short
        Dim i2 As Short
        Dim iNum As Short
        Dim x As Short
        Dim y As Short
        Dim IDayWeek As Boolean
        Dim dtDayPrev As Boolean
        Dim AllDayEvent As Boolean

        My.Forms.MainForm.DayFont = _printFont
        IDayWeek = My.Forms.MainForm.IsWeekView
        dtDayPrev = My.Forms.MainForm.DayMode

        AllDayEvent = My.Forms.MainForm.AllDayEvents
        ' Turns all-day events on for styles 1 and 3; in the week branch this flag also picks the
        ' week start (AppState.WeekStart for style 1, Monday for style 2).
        My.Forms.MainForm.AllDayEvents = lstStyle.SelectedIndex = 1 Or lstStyle.SelectedIndex = 3

        dtEnd = Me.EndDate.DateValue
        Select Case Me.lstStyle.SelectedIndex
            Case 0
                'One Month
                My.Forms.MainForm.DayMode = False
                My.Forms.MainForm.IsWeekView = False

                ' Starts one month before StartDate, so the first step lands on the start month;
                ' e.g. Jan 15 to Mar 3 steps Dec→Jan→Feb→Mar, giving iNum = 3.
                dt1 = DateAdd(Microsoft.VisualBasic.DateInterval.Month, -1, Me.StartDate.DateValue)
                Do
                    dt1 = DateAdd(Microsoft.VisualBasic.DateInterval.Month, 1, dt1)
                    iNum += 1
                Loop Until Year(dt1) = Year(dtEnd) And Month(dt1) = Month(dtEnd)

                ' Ceiling division; e.g. iNum = 5 with 2 columns and CellPadding 2 gives 5/4 =
                ' 1.25 ≠ 1, so PageCount = 2.
                If iNum / (ColumnsPerRow * CellPadding) <> iNum \ (ColumnsPerRow * CellPadding) Then
                    PageCount = iNum \ (ColumnsPerRow * CellPadding) + 1
                Else
                    PageCount = iNum \ (ColumnsPerRow * CellPadding)
                End If
                ' Reset so that adding SlotIndex months yields the start month for slot 1.
                dt1 = DateAdd(Microsoft.VisualBasic.DateInterval.Month, -1, Me.StartDate.DateValue)

                i1 = PageCount
                ' Only the page equal to iCount is drawn; Exit For leaves i2 = iCount, which the
                ' last-page test after Select Case relies on.
                For i2 = 1 To i1
                    If i2 = iCount Then
                        For x = 1 To CellPadding
                            For y = 1 To ColumnsPerRow
                                ' Row-major slot number; e.g. page 2, row 1, column 2 with 2
                                ' columns and CellPadding 2 gives 4 + 0 + 2 = 6.
                                SlotIndex = (i2 - 1) * ColumnsPerRow * CellPadding + (x - 1) * ColumnsPerRow + y
                                ' Slots past the last month are left blank on the final page.
                                If SlotIndex <= iNum Then
                                    My.Forms.MainForm.PaintMonthView(e.Graphics, DateAdd(Microsoft.VisualBasic.DateInterval.Month, SlotIndex, dt1), False, (Me.chkPage.CheckState))
                                End If
                            Next
                        Next
                        Exit For
                    End If
                Next
                '2 week/1 week
            Case 1, 2


                'Preview Next Each Week
                My.Forms.MainForm.DayMode = False
                My.Forms.MainForm.IsWeekView = True

                dt1 = DateAdd(Microsoft.VisualBasic.DateInterval.WeekOfYear, -1, Me.StartDate.DateValue)
                ' Moves back to the first day of the week: Weekday returns 1 for the week start,
                ' so a Wednesday with a Monday start (Weekday 3) moves back 2 days.
                dt1 = dt1.AddDays(-Weekday(dt1, IIf(My.Forms.MainForm.AllDayEvents, AppState.WeekStart, FirstDayOfWeek.Monday)) + 1)
                ' Counts the week starts from the aligned start up to dtEnd; e.g. Monday the 1st
                ' to Sunday the 14th gives the 1st and the 8th, so iNum = 2, because the 15th is
                ' past the end.
                Do
                    dt1 = DateAdd(Microsoft.VisualBasic.DateInterval.WeekOfYear, 1, dt1)
                    iNum += 1
                Loop Until DateAdd(Microsoft.VisualBasic.DateInterval.WeekOfYear, 1, dt1) > dtEnd

                If iNum / (ColumnsPerRow * CellPadding) <> iNum \ (ColumnsPerRow * CellPadding) Then
                    PageCount = iNum \ (ColumnsPerRow * CellPadding) + 1
                Else
                    PageCount = iNum \ (ColumnsPerRow * CellPadding)
                End If
                dt1 = DateAdd(Microsoft.VisualBasic.DateInterval.WeekOfYear, -1, Me.StartDate.DateValue)
                dt1 = dt1.AddDays(-Weekday(dt1, IIf(My.Forms.MainForm.AllDayEvents, AppState.WeekStart, FirstDayOfWeek.Monday)) + 1)

                i1 = PageCount
                For i2 = 1 To i1
                    If i2 = iCount Then
                        For x = 1 To CellPadding
                            For y = 1 To ColumnsPerRow
                                SlotIndex = (i2 - 1) * ColumnsPerRow * CellPadding + (x - 1) * ColumnsPerRow + y
                                If SlotIndex <= iNum Then
                                    ' PaintWeekView takes no date, so the week to paint is passed
                                    ' in through SelectedDate.
                                    My.Forms.MainForm.SelectedDate = DateAdd(Microsoft.VisualBasic.DateInterval.WeekOfYear, SlotIndex, dt1)
                                    My.Forms.MainForm.PaintWeekView(e.Graphics, False, (Me.chkPage.CheckState))
                                End If
                            Next
                        Next
                        Exit For
                    End If
                Next

            Case 3
                '1 days
                My.Forms.MainForm.DayMode = True
                My.Forms.MainForm.IsWeekView = False

                dt1 = Me.StartDate.DateValue
                ' Inclusive day count, one page per day; e.g. the 1st to the 3rd gives 3 pages.
                i1 = dtEnd.ToOADate - dt1.ToOADate + 1

                For i2 = 1 To i1
                    If i2 = iCount Then
                        My.Forms.MainForm.PaintDateQuietly(e.Graphics, dt1.AddDays(i2 - 1))
                        Exit For
                    End If
                Next
        End Select

        ' True only when the page just drawn was the last one; a finished copy either ends the job
        ' or starts the next copy at page 1.
        If i2 = i1 Then
            e.HasMorePages = (_pageNumber2 <> Me.CopiesInput.Value)
            If e.HasMorePages = False Then
                _pageNumber2 = 1
            Else
                _pageNumber2 += 1
            End If
            iCount = 1
        Else
            e.HasMorePages = True
            iCount += 1
        End If
        ' Puts back the view flags saved at entry so that MainForm's on-screen view is unchanged
        ' by printing.
        System.Windows.Forms.Cursor.Current = Cursors.Default
        My.Forms.MainForm.DayMode = dtDayPrev
        My.Forms.MainForm.IsWeekView = IDayWeek
        My.Forms.MainForm.AllDayEvents = AllDayEvent

    End Sub
#End Region

#Region "Print ListInfo"
    ''' <summary>
    ''' Builds text for every listed contact, or only the selected ones, into rtxtTmp, then prints
    ''' the page starting at _printOffset. There are three layouts: all fields, phone fields
    ''' (fetched in one query) or the list's visible columns.
    ''' </summary>
    Private Sub PrintContactPage(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef iCount As Short)
        Dim lvView As ListView
        If AppState.ReportMode Then
            lvView = My.Forms.ReportViews.lvReport
        Else
            lvView = My.Forms.MainForm.lvListView
        End If
        Dim i1 As Integer
        Dim s1(), s2 As String
        Dim i2 As Short
        Dim itemObj As WinPIM16.DBContact.Item
        Dim str As String
        Dim idd As Integer
        Dim ss1 As String
        Dim s3() As String
        Dim sAllEmail() As String

        Dim s4 As Collection
        Dim s8 As String


        If Not optList.Checked Then
            If Not optPhone.Checked Then
                ' s1 maps 66 print positions to field numbers: 0–37 stay as they are, 39–40 shift
                ' to 38–39, 43–48 to 40–45, 55–72 to 46–63, and position 65 holds field 54, which
                ' is printed as the extra-fields block.
                ReDim s1(65)
                ReDim AppState.FieldOrder(65)


                For i1 = 0 To 37
                    s1(i1) = i1
                    AppState.FieldOrder(i1) = i1
                Next
                For i1 = 39 To 40
                    s1(i1 - 1) = i1
                    AppState.FieldOrder(i1 - 1) = i1 - 1
                Next
                For i1 = 43 To 48
                    s1(i1 - 3) = i1
                    AppState.FieldOrder(i1 - 3) = i1 - 3
                Next

                For i1 = 55 To 72
                    s1(i1 - 9) = i1
                    AppState.FieldOrder(i1 - 9) = i1 - 9
                Next

                s1(65) = 54
                AppState.FieldOrder(65) = 65
            Else
                'phone select
                ReDim s1(8)
                ReDim AppState.FieldOrder(8)

                ' Position 0 is the name field and positions 1–8 are fixed field numbers; the
                ' query columns below follow the same order.
                s1(0) = AppState.NameField
                s1(1) = 28
                s1(2) = 29
                s1(3) = 30
                s1(4) = 16
                s1(5) = 17
                s1(6) = 18
                s1(7) = 5
                s1(8) = 4


                For i1 = 0 To 8
                    AppState.FieldOrder(i1) = i1
                Next

                ' ROWID goes first, so in each result row column 0 is the id and columns 1–8 line
                ' up with s1(1) to s1(8).
                s2 = "ROWID"
                For i1 = 1 To 8
                    AppState.AppendDelimited(s2, AppState.ContactDb.FieldName(s1(i1)), ",", False)
                Next
                For i1 = 0 To lvView.Items.Count - 1
                    'If item selected
                    If optSelection.Checked And lvView.Items.Item(i1).Selected = False Then
                        Continue For
                    End If

                    AppState.ParseItemId(lvView.Items(i1).Name, idd)
                    AppState.AppendDelimited(str, idd, ",", False)
                Next
                ' Turns "1,2" into "1','2", which the query wraps as in ('1','2').
                str = Replace(str, ",", "','")
                ' The result is split into rows on Chr(0); each row is then split into columns on
                ' Chr(1).
                s3 = Split(AppState.ContactDb.Query("select " & s2 & " from main where ROWID in ('" & str & "')"), Chr(0))
                'phone Contact
                s4 = New Collection
                For i1 = 0 To UBound(s3)
                    sAllEmail = Split(s3(i1), Chr(1))
                    ' Rows are keyed by "C_" plus ROWID so that each list item can look up its own
                    ' row by id later.
                    s4.Add(sAllEmail, "C_" & sAllEmail(0))
                Next
            End If
        Else
            'list info
            AppState.PrepareListColumns(lvView)
            AppState.GetListFields(s1)
        End If
        ' Clearing m_IndexOld along with the text makes the index headings reappear when the text
        ' is rebuilt on every page call.
        rtxtTmp.Rtf = ""
        m_IndexOld = ""
        rtxtTmp.SelectionAlignment = HorizontalAlignment.Left
        rtxtTmp.Font = _printFont
        'Add all data
        ReDim s3(lvView.Columns.Count - 1)
        With rtxtTmp
            Dim s11 As String

            ' One item object is reused and repositioned with SetPointer for each contact.
            itemObj = New WinPIM16.DBContact.Item
            For i1 = 0 To lvView.Items.Count - 1
                'If item selected
                If optSelection.Checked And lvView.Items.Item(i1).Selected = False Then
                    GoTo nextItem
                End If

                str = ""
                If optList.Checked = False Then
                    'phone contact
                    If optPhone.Checked Then


                        PrintEntryHeading(lvView.Items(i1).Text)
                        AppState.ParseItemId(lvView.Items(i1).Name, idd)

                        s3 = CType(s4("C_" & idd), String())
                        ' Starts at 1 to skip the ROWID column; the labels come from the same s1
                        ' positions that built the query.
                        For i2 = 1 To UBound(s1)
                            s8 = s3(i2)
                            ' When chkEmpty is checked, fields with empty values are still
                            ' printed.
                            If (s8 <> "" Or chkEmpty.CheckState) Then
                                str &= AppState.ContactDb.FieldDefineName(s1(AppState.FieldOrder(i2))) & ": " & s8 & vbCrLf
                            End If
                        Next
                    Else
                        AppState.ParseItemId(lvView.Items(i1).Name, idd)
                        itemObj.SetPointer(idd)
                        ' Group entries get no heading and no fields, only the trailing blank
                        ' line.
                        If itemObj.IsGroup = False Then
                            PrintEntryHeading(lvView.Items(i1).Text)
                            For i2 = 1 To UBound(s1) + 1
                                ' Field 54 is replaced by the ExtraFields block surrounded by
                                ' blank lines, and is skipped when that block is empty; position 0
                                ' is never printed as a field line.
                                If s1(AppState.FieldOrder(i2 - 1)) <> 54 Then
                                    If AppState.FieldOrder(i2 - 1) <> 0 And (itemObj.FieldString(s1(AppState.FieldOrder(i2 - 1)), "") <> "" Or chkEmpty.CheckState) Then
                                        str = str & AppState.ContactDb.FieldDefineName(s1(AppState.FieldOrder(i2 - 1))) & ": " & itemObj.FieldString(s1(AppState.FieldOrder(i2 - 1)), "")
                                        str = str & vbCrLf
                                    End If
                                Else
                                    ss1 = AppState.ExtraFields.FormatItem(itemObj)
                                    If ss1 = "" Then
                                        GoTo lnextfield
                                    End If
                                    str &= vbCrLf & ss1 & vbCrLf
                                End If
lnextfield:
                                'Next line press enter
                            Next
                        End If
                    End If
                Else
                    ' Stores values by DisplayIndex so that s3 follows the on-screen column order;
                    ' e.g. a column dragged to the front goes into s3(0).
                    For i2 = 0 To lvView.Columns.Count - 1
                        s3(lvView.Columns.Item(i2).DisplayIndex) = lvView.Items.Item(i1).SubItems(i2).Text
                    Next
                    'Title
                    PrintEntryHeading(lvView.Items(i1).Text)

                    For i2 = 0 To lvView.Columns.Count - 1
                        ' Uses the AppState.FieldOrder left by the list preparation above;
                        ' position 0 and field 73 are not printed.
                        If AppState.FieldOrder(i2) > 0 And s1(AppState.FieldOrder(i2)) <> 73 Then
                            'If String Not empty
                            s11 = s3(i2)
                            If (s11 <> "" Or chkEmpty.CheckState) Then
                                str = str & AppState.ContactDb.FieldDefineName(s1(AppState.FieldOrder(i2))) & ": " & s11
                                str = str & vbCrLf
                            End If
                        End If
                    Next
                End If
                'Add each line
                str &= vbCrLf
                .SelectedText = str
nextItem:
            Next
        End With
        ' Prints from _printOffset and moves it forward through rtxtTmp.
        PrintStringByPage(e, -1, iCount, _printOffset)
        ' An offset at the end of the text, or not positive, means this copy is finished, so the
        ' offset is reset for the next copy.
        If _printOffset >= rtxtTmp.TextLength Or _printOffset <= 0 Then
            _printOffset = 0
            e.HasMorePages = (_pageNumber2 <> Me.CopiesInput.Value)
            If e.HasMorePages = False Then
                _pageNumber2 = 1
            Else
                _pageNumber2 += 1
            End If
            iCount = 1
        Else
            e.HasMorePages = True
            iCount += 1
        End If
        AppState.SendMessageByLong(CInt(rtxtTmp.Handle), RedrawMessage, 0, 0)
    End Sub

    ''' <summary>
    ''' Appends a contact's name as a bold line on light gray. When chkIndex is checked, it first
    ''' adds a centered index heading in white on black whenever _pinYinConverter.GetPY of the
    ''' name's first character differs from the previous heading. _printFont is made bold and
    ''' switched back each time, so it ends up not bold.
    ''' </summary>
    Private Sub PrintEntryHeading(ByVal strName As String)
        Dim rtxt As RichTextBox
        rtxt = rtxtTmp
        Dim s1 As String

        If chkIndex.CheckState Then
            s1 = _pinYinConverter.GetPY(Microsoft.VisualBasic.Left(strName, 1), False)
            ' Empty results give no heading; e.g. for names yielding A, A, B, headings appear
            ' before the first A and before B only.
            If s1 <> "" And s1 <> m_IndexOld Then
                m_IndexOld = s1
                With rtxt
                    .SelectionAlignment = HorizontalAlignment.Center
                    .SelectionColor = Color.White
                    .SelectionBackColor = Color.Black
                    _printFont = FontChangeBold(_printFont, True)
                    .SelectionFont = _printFont
                    .SelectedText = " " & m_IndexOld & " "
                    ' Colors are reset before the blank lines so the following text is not
                    ' inverted.
                    .SelectionBackColor = Color.White
                    .SelectionColor = Color.Black
                    _printFont = FontChangeBold(_printFont, False)
                    .SelectionFont = _printFont
                    .SelectionAlignment = HorizontalAlignment.Left
                    .SelectedText = vbCrLf & vbCrLf
                End With
            End If
        End If
        With rtxt
            _printFont = FontChangeBold(_printFont, True)
            .SelectionFont = _printFont
            .SelectionColor = Color.Black
            .SelectionBackColor = Color.LightGray
            .SelectedText = strName
            .SelectionBackColor = Color.White
            .SelectedText = vbCrLf
            _printFont = FontChangeBold(_printFont, False)
            .SelectionFont = _printFont
        End With
    End Sub
#End Region

    ''' <summary>
    ''' Gives a one-character weekday label: normally the first character of the abbreviated name,
    ''' but the last character when the name contains 日. An empty name is returned as is.
    ''' </summary>
    Private Function GetShortWeekdayName(ByVal dt1 As Date) As String
        Dim s1 As String

        s1 = WeekdayName(Weekday(dt1, FirstDayOfWeek.Sunday), True, FirstDayOfWeek.Sunday)
        If Len(s1) > 0 Then
            If InStr(s1, "日") = 0 Then
                s1 = Microsoft.VisualBasic.Left(s1, 1)
            Else
                s1 = Microsoft.VisualBasic.Right(s1, 1)
            End If
        End If
        Return s1
    End Function
End Class
End Namespace
