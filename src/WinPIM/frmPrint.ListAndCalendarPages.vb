' Renders two kinds of print pages: method_3 lays out a ListView as a table with proportional
' column widths, and method_4 draws month, week or day calendar pages by switching frmMain's view
' flags and calling its paint routines. Both take the page number by reference and set
' HasMorePages, so each call draws one page and the caller keeps calling until no more pages are
' reported. Fields persist between calls: x holds the list row to resume from, and int_17 counts
' copies against txtCopies, returning to 1 after the last copy.
Namespace WinPIM
    Partial Class frmPrint
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Print font; method_3 swaps it for bold and strikeout variants as rows change, so after a
        ''' list page it holds whatever style the last drawn row needed.
        ''' </summary>
        Dim font_0 As Font

        Dim dateTime_0 As Date
        ''' <summary>
        ''' In method_3 a small vertical offset added to each text and image position; in method_4
        ''' the number of calendar rows per page.
        ''' </summary>
        Public int_3 As Integer
        ''' <summary>
        ''' Calendar cells per row in method_4; a page holds short_0 * int_3 cells.
        ''' </summary>
        Public short_0 As Short
        ''' <summary>
        ''' 1-based index of the calendar cell being painted, counted across all pages.
        ''' </summary>
        Public short_1 As Short
        ''' <summary>
        ''' Top y of the table; row n sits at int_4 + n * int_9.
        ''' </summary>
        Public int_4 As Integer
        Dim int_5 As Integer
        ''' <summary>
        ''' Left x of the table and the first column boundary.
        ''' </summary>
        Public int_6 As Integer
        ''' <summary>
        ''' Distance above the bottom limit at which the page label is drawn.
        ''' </summary>
        Dim int_8 As Integer
        ''' <summary>
        ''' Height of every table row.
        ''' </summary>
        Dim int_9 As Integer
        ''' <summary>
        ''' Calendar page count for the current range.
        ''' </summary>
        Public short_2 As Short
        ''' <summary>
        ''' int_11 - int_5 is the lowest y a table row may reach.
        ''' </summary>
        Dim int_11 As Integer
        ''' <summary>
        ''' Table width; on-screen column widths are scaled to fit it.
        ''' </summary>
        Public int_13 As Integer
        ''' <summary>
        ''' Column boundary x positions, indexed 1 to count+1 in display order.
        ''' </summary>
        Dim int_15 As Integer()
        ''' <summary>
        ''' Row counter on the current page.
        ''' </summary>
        Dim short_4 As Short
        ''' <summary>
        ''' Copy counter compared with txtCopies; 1 means the first copy.
        ''' </summary>
        Dim int_17 As Integer
        ''' <summary>
        ''' Index of the first list item for the next page; set back to 0 after a copy's last page
        ''' so the next copy starts over.
        ''' </summary>
        Dim x As Integer

        ''' <summary>
        ''' Draws one page of the active ListView as a table: header with grid or underline,
        ''' optional page label, then rows from x until the page is full.
        ''' </summary>
        Private Sub method_3(ByRef printArgs As Drawing.Printing.PrintPageEventArgs, ByRef pageNumber As Short)
            Dim ppRectangle As New Rectangle
            Dim ppSize As Rectangle
            Dim ppWidth As Integer
            Dim ppGraphics As Graphics
            Dim ppItem As ListView = Nothing
            ppGraphics = printArgs.Graphics
            Dim ppText As String
            Dim ppBrush As SolidBrush
            Dim ppColumnCount As Short

            On Error Resume Next

            ' The finder report is used in report mode, else the task list when view 9 is current,
            ' else the main list view.
            If Class5.ReportMode Then
                ppItem = My.Forms.frmFinder.lvReport
            Else
                Select Case Class5.CurrentView
                    Case 9
                        ppItem = My.Forms.frmMain.lvTask
                    Case Else
                        ppItem = My.Forms.frmMain.lvListView
                End Select
            End If

            Dim sizf As SizeF
            Dim n As Integer
            Dim ppTotal As Integer
            Dim i As Integer
            Dim j As Integer

            ppColumnCount = ppItem.Columns.Count

            Dim ppCollection As New Collection

            ' Maps "D" & DisplayIndex to column index so columns print in the order the user sees
            ' them, not the order they were added.
            For i = 0 To ppItem.Columns.Count - 1
                ppCollection.Add(i, "D" & ppItem.Columns(i).DisplayIndex)
            Next
            With ppItem
                ' Index 0 stays unused; count+1 boundaries frame count columns.
                ReDim int_15(ppColumnCount + 1)
                int_15(1) = int_6
                For i = 1 To ppColumnCount
                    ppTotal = ppTotal + ppItem.Columns(i - 1).Width
                Next
                For j = 1 To ppColumnCount
                    ppWidth = ppWidth + ppItem.Columns.Item(ppCollection.Item("D" & (j - 1))).Width
                    ' Each boundary is the cumulative on-screen width scaled to int_13; widths
                    ' 100, 50, 50 with int_6 = 50 and int_13 = 400 give boundaries 50, 250, 350,
                    ' 450.
                    int_15(j + 1) = int_6 + ppWidth / ppTotal * int_13
                Next
            End With

            ' Print header for table |-----------------------|
            '                        |Header1 |Header2 |Header3|
            '                        |-----------------------|

            Dim ppState As Int16 = 0
            Dim ppNext As Int16 = 0

            ppState = ppState + 1

            Dim ppDraw As Boolean = True
            If ppDraw Then
                ' Check if were doing grid or just underlined titles.                        
                If chkGrid.CheckState <> CheckState.Unchecked Then
                    ' Lets print rows of dashes 1st.
                    short_4 = 0

                    ' Horizontal grid lines go down a row at a time until one more row would pass
                    ' int_11 - int_5, so the grid fills the page whatever number of items remain.
                    Do
                        ppGraphics.DrawLine(Pens.Gray, int_6, int_4 + short_4 * int_9, int_6 + int_13, int_4 + short_4 * int_9)
                        short_4 = short_4 + 1
                        If int_4 + (short_4 + 1) * int_9 > int_11 - int_5 Then Exit Do
                    Loop

                    ' On this page, we've printed the end of the table already.
                    ' Now, print the column lines        
                    short_4 = short_4 + 1
                    ' Vertical lines start at boundary 2 because the outer edges come from the
                    ' rectangle below; their height leaves out one row when the page label is on.
                    For j = 2 To ppColumnCount
                        ppGraphics.DrawLine(Pens.Gray, int_15(j), int_4, int_15(j), int_4 + (short_4 - 1 - IIf(chkPage.CheckState, 1, 0)) * int_9)
                    Next

                    ' Print the line under the header and the table border.
                    ppGraphics.DrawLine(Pens.Black, int_6, int_4 + int_9, int_6 + int_13, int_4 + int_9)
                    ppGraphics.DrawRectangle(Pens.Black, int_6, int_4, int_13, (short_4 - 1 - IIf(chkPage.CheckState, 1, 0)) * int_9)
                Else
                    ' Cannot use the grid colors because their too dark so print 1.5 space
                    ' underline to the header titles.
                    ppGraphics.DrawLine(Pens.Black, int_6, int_4 + CInt(1.5 * int_9), int_6 + int_13, int_4 + CInt(1.5 * int_9))
                End If
                ' Print a page label on this page.
                If chkPage.CheckState Then
                    ' The label is centered across the table: half of int_13 minus half the
                    ' measured text width, shifted by int_6.
                    sizf = printArgs.Graphics.MeasureString(ResourceStrings.FormatString(20817, CStr(pageNumber), "", ""), font_0)
                    n = sizf.Width
                    ppGraphics.DrawString(ResourceStrings.FormatString(20817, CStr(pageNumber), "", ""), font_0, Brushes.Black, int_13 / 2 - n / 2 + int_6, int_11 - int_5 - int_8)
                End If
                ' Column headers (bold)
                font_0 = Compatibility.VB6.Support.FontChangeBold(font_0, True)
                For j = 1 To ppColumnCount
                    If ppItem.Columns.Item(ppCollection.Item("D" & (j - 1))).Text.Trim = "" Then
                        ' A header with blank text marks an icon column, drawn from the main
                        ' ImageList by the column's ImageKey.
                        ppGraphics.DrawImage(My.Forms.frmMain.ImageList1.Images.Item(ppItem.Columns(ppCollection.Item("D" & (j - 1))).ImageKey), int_15(j) + IIf(chkGrid.CheckState, 2, 0) + 3, int_4 + int_3 + 2)
                    Else
                        ' The 2-unit inset applies only with a grid, keeping text off the vertical
                        ' lines.
                        ppSize = New Rectangle(int_15(j) + IIf(chkGrid.CheckState, 2, 0), int_4 + int_3, int_15(j + 1) - int_15(j), int_9)
                        ppGraphics.DrawString(ppItem.Columns.Item(ppCollection.Item("D" & (j - 1))).Text, font_0, Brushes.Black, ppSize)
                    End If
                Next
            End If

            ' Row 0 is the header; without a grid the underline sits at 1.5 rows, so data starts
            ' at row 2.
            If chkGrid.CheckState Then
                short_4 = 1
            Else
                short_4 = 2
            End If

            font_0 = Compatibility.VB6.Support.FontChangeBold(font_0, False)

            ' Starting at x lets a continued page pick up after the last row of the previous page.
            For i = x To ppItem.Items.Count - 1
                ' With optSelection checked, unselected items are skipped and use no row.
                If optSelection.Checked = True And ppItem.Items.Item(i).Selected = False Then
                Else
                    If ppDraw Then
                        Dim ppOldFont As Font = font_0
                        ' The font follows each item's bold and strikeout; a replaced Font object
                        ' is disposed once a different one is made.
                        font_0 = Compatibility.VB6.Support.FontChangeBold(font_0, ppItem.Items(i).Font.Bold)
                        If Not ppOldFont Is font_0 Then ppOldFont.Dispose()
                        ppOldFont = font_0
                        font_0 = Compatibility.VB6.Support.FontChangeStrikeout(font_0, ppItem.Items(i).Font.Strikeout)
                        If Not ppOldFont Is font_0 Then ppOldFont.Dispose()
                        ppBrush = New SolidBrush(ppItem.Items.Item(i).ForeColor)

                        For j = 0 To ppColumnCount - 1

                            ppText = CType(ppItem, ListView).Items(i).SubItems(ppCollection.Item("D" & j)).text
                            If CType(ppItem, ListView).Columns.Item(ppCollection.Item("D" & j)).Text.Trim = "" Then
                                ' In icon columns the cell text without its first character is the
                                ' image key.
                                ppGraphics.DrawImage(My.Forms.frmMain.ImageList1.Images.Item(Mid(ppText, 2)), int_15(j + 1) + IIf(chkGrid.CheckState, 2, 0), short_4 * int_9 + int_4 + int_3 + 2)
                                Continue For
                            End If
                            ppRectangle.X = int_15(j + 1) + IIf(chkGrid.CheckState, 2, 0)
                            ppRectangle.Y = short_4 * int_9 + int_4 + int_3
                            If j = ppColumnCount Then
                                ppRectangle.Width = int_13 - int_15(j + 1)
                            Else
                                ppRectangle.Width = int_15(j + 2) - int_15(j + 1)
                            End If

                            ' The jumps set Height first, then fall into the indent and draw step.
                            GoTo L1

L2:
                            ' Display position 1 is indented 20 units per level held in
                            ' SubItems(1).Tag; Tag 2 moves the text 40 right and narrows it by 40.
                            If j = 1 Then
                                ppRectangle.X = ppRectangle.X + CType(ppItem, ListView).Items(i).SubItems(1).Tag * 20
                                ppRectangle.Width = ppRectangle.Width - CType(ppItem, ListView).Items(i).SubItems(1).Tag * 20
                            End If
                            printArgs.Graphics.DrawString(ppText, font_0, ppBrush, ppRectangle)
                            Continue For

L1:
                            ppRectangle.Height = int_9
                            GoTo L2

                        Next
                        ppBrush.Dispose()
                    End If

                    short_4 = short_4 + 1
                    ' Checks that one more row, plus a row for the page label when enabled, still
                    ' fits; if not, the page ends and i + 1 is kept in x for the next call.
                    If int_4 + (short_4 + 1 + IIf(chkPage.CheckState, 1, 0)) * int_9 > int_11 - int_5 Then
                        printArgs.HasMorePages = True
                        pageNumber = pageNumber + 1
                        ppNext = i + 1
                        x = ppNext
                        Exit Sub
                    End If
                End If
            Next

            ' With all rows printed, another page is requested only for another copy, which
            ' restarts from the first item.
            printArgs.HasMorePages = int_17 <> txtCopies.Value
            If printArgs.HasMorePages Then
                int_17 = int_17 + 1
            Else
                int_17 = 1
            End If

            ' Page numbering restarts for each copy.
            pageNumber = 1

            x = Nothing
            ppItem = Nothing

        End Sub

        ''' <summary>
        ''' Draws one calendar page for the style chosen in lstStyle by driving frmMain's painting
        ''' with its view flags and date temporarily replaced.
        ''' </summary>
        Private Sub method_4(ByRef printArgs As Drawing.Printing.PrintPageEventArgs, ByRef pageNumber As Short)
            Dim pageCount As Short
            Dim i As Short
            Dim j As Short
            Dim oldWeekView As Boolean
            Dim oldDayView As Boolean
            Dim oldCustomWeek As Boolean
            Dim savedDate As Date
            Dim objectItem As DateTime
            Dim menyDual As DateTime
            Dim k As Short
            Dim itemCount As Short

            ' frmMain state saved here is restored at the end, so the on-screen calendar keeps its
            ' view and date after printing.
            My.Forms.frmMain.font_0 = font_0
            oldWeekView = My.Forms.frmMain.bool_8
            oldDayView = My.Forms.frmMain.bool_9
            oldCustomWeek = My.Forms.frmMain.bool_13
            ' bool_13 is on for styles 1 and 3; in style 1 it makes weeks start on
            ' Class5.WeekStartDay, while style 2 aligns to Monday.
            My.Forms.frmMain.bool_13 = lstStyle.SelectedIndex = 1 Or lstStyle.SelectedIndex = 3
            savedDate = My.Forms.frmMain.dateTime_0
            menyDual = cboEnd.DateValue

            Select Case lstStyle.SelectedIndex
                Case 0
                    My.Forms.frmMain.bool_9 = False
                    My.Forms.frmMain.bool_8 = False

                    ' Counts months inclusively: starting one month early and stepping up, January
                    ' to March yields 3.
                    objectItem = DateAdd(DateInterval.Month, -1, cboStart.DateValue)
                    Do
                        objectItem = DateAdd(DateInterval.Month, 1, objectItem)
                        itemCount = itemCount + 1
                    Loop Until (Year(objectItem) = Year(menyDual)) And (Month(objectItem) = Month(menyDual))
                    ' Ceiling division of items by cells per page; 7 months at 2 by 3 cells give 2
                    ' pages.
                    If (itemCount / (short_0 * int_3)) <> (itemCount \ (short_0 * int_3)) Then
                        short_2 = itemCount \ (short_0 * int_3) + 1
                    Else
                        short_2 = itemCount \ (short_0 * int_3)
                    End If

                    objectItem = DateAdd(DateInterval.Month, -1, cboStart.DateValue)

                    pageCount = short_2

                    For i = 1 To pageCount
                        If i = pageNumber Then
                            For j = 1 To int_3
                                For k = 1 To short_0
                                    ' With short_0 = 2 and int_3 = 3, page 2, row 1, column 1
                                    ' gives 6 + 0 + 1 = 7, the seventh month counting the start
                                    ' month as 1.
                                    short_1 = (i - 1) * short_0 * int_3 + (j - 1) * short_0 + k

                                    ' Cells past the last item stay blank on the final page.
                                    If CInt(short_1) <= itemCount Then
                                        My.Forms.frmMain.PaintMonthView(printArgs.Graphics, DateAdd(DateInterval.Month, CDbl(short_1), objectItem), False, (chkPage.CheckState <> CheckState.Unchecked))
                                    End If
                                Next
                            Next
                            Exit For
                        End If
                    Next

                Case 1, 2
                    My.Forms.frmMain.bool_9 = False
                    My.Forms.frmMain.bool_8 = True

                    objectItem = DateAdd(DateInterval.WeekOfYear, -1, cboStart.DateValue)
                    ' Aligns to the first day of the week, using Class5.WeekStartDay as week start when
                    ' bool_13 is set and Monday otherwise.
                    objectItem = objectItem.AddDays(-Weekday(objectItem, CInt(IIf(My.Forms.frmMain.bool_13, Class5.WeekStartDay, FirstDayOfWeek.Monday))) + 1)

                    ' Counts weeks while the following week still starts on or before the end
                    ' date.
                    Do
                        objectItem = DateAdd(DateInterval.WeekOfYear, 1, objectItem)
                        itemCount = itemCount + 1
                    Loop Until DateAdd(DateInterval.WeekOfYear, 1, objectItem) > menyDual
                    If (itemCount / (short_0 * int_3)) <> (itemCount \ (short_0 * int_3)) Then
                        short_2 = itemCount \ (short_0 * int_3) + 1
                    Else
                        short_2 = itemCount \ (short_0 * int_3)
                    End If

                    objectItem = DateAdd(DateInterval.WeekOfYear, -1, cboStart.DateValue)
                    objectItem = objectItem.AddDays(-Weekday(objectItem, CInt(IIf(My.Forms.frmMain.bool_13, Class5.WeekStartDay, FirstDayOfWeek.Monday))) + 1)

                    pageCount = short_2

                    For i = 1 To pageCount
                        If i = pageNumber Then
                            For j = 1 To int_3
                                For k = 1 To short_0
                                    short_1 = (i - 1) * short_0 * int_3 + (j - 1) * short_0 + k

                                    If CInt(short_1) <= itemCount Then
                                        ' Week painting reads its date from frmMain.dateTime_0, so
                                        ' it is set for each cell before method_292.
                                        My.Forms.frmMain.dateTime_0 = DateAdd(DateInterval.WeekOfYear, CDbl(short_1), objectItem)
                                        My.Forms.frmMain.method_292(printArgs.Graphics, False, (chkPage.CheckState <> CheckState.Unchecked))
                                    End If
                                Next
                            Next
                            Exit For
                        End If
                    Next

                Case 3
                    My.Forms.frmMain.bool_9 = True
                    My.Forms.frmMain.bool_8 = False

                    objectItem = cboStart.DateValue
                    ' One page per day, inclusive: the 10th to the 12th gives 3 pages.
                    pageCount = menyDual.ToOADate - objectItem.ToOADate + 1

                    For i = 1 To pageCount
                        If i = pageNumber Then
                            My.Forms.frmMain.PaintDateQuietly(printArgs.Graphics, objectItem.AddDays(i - 1))
                            Exit For
                        End If
                    Next

            End Select

            ' Exit For leaves i equal to the printed page, so i equal to pageCount marks the last
            ' page.
            If i <> pageCount Then
                printArgs.HasMorePages = True
                pageNumber = pageNumber + 1
            Else
                ' After the last page, copies are counted as in method_3.
                printArgs.HasMorePages = txtCopies.Value <> int_17
                If printArgs.HasMorePages Then
                    int_17 = int_17 + 1
                Else
                    int_17 = 1
                End If
                pageNumber = 1
            End If

            Cursor.Current = Cursors.Default

            My.Forms.frmMain.bool_9 = oldDayView
            My.Forms.frmMain.bool_8 = oldWeekView
            My.Forms.frmMain.bool_13 = oldCustomWeek
            My.Forms.frmMain.dateTime_0 = savedDate

        End Sub

    End Class
End Namespace
