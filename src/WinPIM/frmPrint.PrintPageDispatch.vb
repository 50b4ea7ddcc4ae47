Imports System.Drawing.Printing
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Friend Class frmPrint
    Inherits System.Windows.Forms.Form

    ' Hard margins of the printer (method_21); a printer draws from them, a preview from the
    ' corner of the paper.
    Private float_1 As Single
    Private float_2 As Single
    ' The dialog is open (set at the end of Load).
    Public bool_1 As Boolean
    ' Height of the printable area, beside int_13 its width.
    Public int_14 As Integer
    ' A single note or mail to print (its ROWID); 0 prints the rows of the list.
    Public int_18 As Integer

    ''' <summary>The items of the chosen format: the names of its nodes except Format.</summary>
    Private Function method_20() As String
        On Error Resume Next
        Dim strItems As String
        Dim xmlFormat As System.Xml.XmlNode = mXmlRoot.ChildNodes.Item(VB6.GetItemData(cboFormat, cboFormat.SelectedIndex))
        If xmlFormat IsNot Nothing Then
            For Each xmlItem As System.Xml.XmlNode In xmlFormat.ChildNodes
                If xmlItem.Name <> "Format" Then Class5.AppendDelimited(strItems, xmlItem.Name, ",", False)
            Next
        End If
        Return strItems
    End Function

    ''' <summary>True, after a message, when the chosen printer cannot print.</summary>
    Private Function IsPrintBlocked() As Boolean
        If PrintDocument_0.PrinterSettings.IsValid Then Return False
        MsgBox(ResourceStrings.GetString(30137), MsgBoxStyle.Exclamation)
        Return True
    End Function

    ''' <summary>
    ''' Prints one page: sets the table metrics from the page margins, then draws the page of the
    ''' layout in Class5.short_118.
    ''' </summary>
    Private Sub method_7(ByVal e As PrintPageEventArgs, ByRef pageNo As Short, ByVal onScreen As Boolean)
        If font_0 Is Nothing Or pageNo = 1 Then method_28()
        Dim rcArea As Rectangle = e.MarginBounds
        int_11 = e.PageBounds.Height
        If Not bool_0 Then
            rcArea.Offset(-CInt(float_1), -CInt(float_2))
            int_11 = int_11 - CInt(float_2)
        End If
        int_6 = rcArea.Left
        int_4 = rcArea.Top
        int_13 = rcArea.Width
        int_14 = rcArea.Height
        int_5 = int_11 - rcArea.Bottom
        int_8 = CInt(font_0.GetHeight(e.Graphics))
        int_3 = 2
        int_9 = int_8 + 2 * int_3
        float_0 = 1
        Select Case Class5.short_118
            Case 4, 5, 6
                short_0 = Math.Max(1, CInt(Val(txtCol.Text)))
                int_3 = Math.Max(1, CInt(Val(txtRow.Text)))
                method_4(e, pageNo)
            Case 8, 9
                method_14(e, pageNo, 0, chkGrid.CheckState <> CheckState.Unchecked)
            Case 10
                ' The appointments of the day on the left, its tasks in the right third.
                method_14(e, pageNo, 1, chkGrid.CheckState <> CheckState.Unchecked)
                Class5.short_118 = 9
                method_14(e, pageNo, 2, chkGrid.CheckState <> CheckState.Unchecked)
                Class5.short_118 = 10
            Case 11
                method_13(e, pageNo)
            Case 1
                method_3(e, pageNo)
            Case 0, 2
                method_5(e, pageNo)
        End Select
    End Sub

    ''' <summary>
    ''' Prints the text of rtxtTmp from character z (up to charTo, -1 for all) into the page
    ''' margins, and moves z past what fits on the page.
    ''' </summary>
    Private Sub method_11(ByVal e As PrintPageEventArgs, ByVal charTo As Integer, ByRef pageNo As Short, ByRef z As Integer)
        Dim strText As String = rtxtTmp.Text
        If charTo >= 0 And charTo < strText.Length Then strText = strText.Substring(0, charTo)
        If z >= strText.Length Then Exit Sub
        strText = strText.Substring(z)
        Dim rcArea As New RectangleF(int_6, int_4, int_13, int_11 - int_5 - int_4)
        Dim iChars, iLines As Integer
        e.Graphics.MeasureString(strText, font_0, rcArea.Size, StringFormat.GenericTypographic, iChars, iLines)
        e.Graphics.DrawString(strText.Substring(0, iChars), font_0, Brushes.Black, rcArea, StringFormat.GenericTypographic)
        z = z + iChars
    End Sub

    ''' <summary>
    ''' Prints the tasks of the list, each followed by its sub-tasks, as a chart: the subject on the
    ''' left, a bar from start to due date over the whole span of the tasks on the right.
    ''' </summary>
    Private Sub method_13(ByVal e As PrintPageEventArgs, ByRef pageNo As Short)
        Dim lv As ListView
        Dim i, iId As Integer
        If pageNo = 1 Then
            If Class5.ReportMode Then lv = frmFinder.lvReport Else lv = frmMain.lvTask
            ReDim struct5_0(0)
            dateTime_0 = Date.MaxValue
            dateTime_1 = Nothing
            For i = 0 To lv.Items.Count - 1
                ' Sub-tasks shown in the list come with their task, through method_10.
                If (optSelection.Checked And Not lv.Items(i).Selected) Or Not lv.Items(i).Name Like "Task_*" Then Continue For
                If Not Class5.ReportMode And Val(lv.Items(i).SubItems(1).Tag) <> 0 Then Continue For
                Class5.ParseItemId(lv.Items(i).Name, iId)
                Class5.dbtask_0.SetPointer(iId)
                ReDim Preserve struct5_0(UBound(struct5_0) + 1)
                With struct5_0(UBound(struct5_0))
                    .dateTime_0 = Class5.dbtask_0.GetField(WinPIM15.DBTask.TaskFields.StartDate)
                    .dateTime_1 = Class5.dbtask_0.GetField(WinPIM15.DBTask.TaskFields.DueDate)
                    .string_0 = Class5.smethod_64(Class5.dbtask_0.GetField(WinPIM15.DBTask.TaskFields.Subject), Class5.dbtask_0.GetField(WinPIM15.DBTask.TaskFields.Body))
                    .short_0 = Val(Class5.dbtask_0.GetField(WinPIM15.DBTask.TaskFields.Complete))
                    If dateTime_1 < .dateTime_1 Then dateTime_1 = .dateTime_1
                    If dateTime_0 > .dateTime_0 And .dateTime_0 <> Nothing Then dateTime_0 = .dateTime_0
                End With
                method_10(iId)
            Next
            If dateTime_0 = Date.MaxValue Then dateTime_0 = Today
            If dateTime_1 < dateTime_0 Then dateTime_1 = dateTime_0
        End If
        Dim iDays As Integer = CInt(DateDiff(DateInterval.Day, dateTime_0.Date, dateTime_1.Date)) + 1
        Dim iNameWidth As Integer = int_13 \ 3
        Dim iChart As Integer = int_13 - iNameWidth
        Dim iRows As Integer = Math.Max(1, int_14 \ int_9 - 2)
        ' Title and the span of the chart.
        e.Graphics.DrawString(ResourceStrings.GetString(30115) & "  " & Class5.smethod_66(dateTime_0.Date) & " - " & Class5.smethod_66(dateTime_1.Date), font_0, Brushes.Black, int_6, int_4)
        e.Graphics.DrawLine(Pens.Black, int_6, int_4 + int_9 * 2 - 2, int_6 + int_13, int_4 + int_9 * 2 - 2)
        short_2 = CShort((UBound(struct5_0) + iRows - 1) \ iRows)
        For i = (pageNo - 1) * iRows + 1 To Math.Min(UBound(struct5_0), pageNo * iRows)
            Dim y As Integer = int_4 + int_9 * (2 + (i - 1) Mod iRows)
            Dim iLevel As Integer = 0
            Dim k As Integer = struct5_0(i).short_1
            Do While k <> 0
                iLevel = iLevel + 1
                k = struct5_0(k).short_1
            Loop
            Dim rcText As New RectangleF(int_6 + iLevel * int_8, y + int_3, iNameWidth - iLevel * int_8, int_8)
            e.Graphics.DrawString(Class5.TextCutter(struct5_0(i).string_0), font_0, Brushes.Black, rcText)
            If struct5_0(i).dateTime_0 <> Nothing Or struct5_0(i).dateTime_1 <> Nothing Then
                Dim dtFrom As Date = IIf(struct5_0(i).dateTime_0 = Nothing, struct5_0(i).dateTime_1, struct5_0(i).dateTime_0)
                Dim dtTo As Date = IIf(struct5_0(i).dateTime_1 < dtFrom, dtFrom, struct5_0(i).dateTime_1)
                Dim x1 As Integer = int_6 + iNameWidth + CInt(iChart * DateDiff(DateInterval.Day, dateTime_0.Date, dtFrom.Date) / iDays)
                Dim x2 As Integer = int_6 + iNameWidth + CInt(iChart * (DateDiff(DateInterval.Day, dateTime_0.Date, dtTo.Date) + 1) / iDays)
                If struct5_0(i).bool_0 Then
                    ' A task with sub-tasks spans them as a black bar.
                    e.Graphics.FillRectangle(Brushes.Black, x1, y + int_9 \ 3, x2 - x1, int_9 \ 3)
                Else
                    e.Graphics.FillRectangle(Brushes.Gray, x1, y + int_3, CInt((x2 - x1) * Math.Min(100, struct5_0(i).short_0) / 100), int_8)
                    e.Graphics.DrawRectangle(Pens.Black, x1, y + int_3, x2 - x1, int_8)
                End If
            End If
            If chkGrid.CheckState <> CheckState.Unchecked Then e.Graphics.DrawLine(Pens.Gray, int_6, y + int_9, int_6 + int_13, y + int_9)
        Next
        If chkPage.CheckState <> CheckState.Unchecked Then e.Graphics.DrawString("(" & pageNo & "/" & short_2 & ")", font_0, Brushes.Black, int_6, int_11 - int_5 - int_8)
        ' More pages, then the next copy, as the other layouts count them.
        e.HasMorePages = pageNo < short_2
        If e.HasMorePages Then
            pageNo = pageNo + 1
        Else
            e.HasMorePages = int_17 <> txtCopies.Value
            If e.HasMorePages Then int_17 = int_17 + 1 Else int_17 = 1
            pageNo = 1
        End If
    End Sub

    ''' <summary>
    ''' Prints notes or mails (the one in int_18, else the chosen rows of the list) through the
    ''' browser: the list as a table, or each item's own text. method_17 prints (bPrint) or
    ''' previews each page once it is loaded.
    ''' </summary>
    Private Sub method_16(Optional ByVal bPrint As Boolean = False)
        bool_0 = Not bPrint
        Dim lv As SortableListView = method_2()
        Dim strIds As String
        Dim i, j As Integer
        If int_18 <> 0 Then
            strIds = CStr(int_18)
        ElseIf optSelection.Checked Then
            strIds = Class5.GetSelectedIds(lv)
        Else
            strIds = Class5.smethod_51(lv)
        End If
        If strIds = "" Then Exit Sub
        Dim strFiles As New Collection
        If optList.Checked And int_18 = 0 Then
            Dim sb As New System.Text.StringBuilder("<html><body><table border=1 cellspacing=0><tr>")
            For j = 0 To lv.Columns.Count - 1
                sb.Append("<th>" & Net.WebUtility.HtmlEncode(lv.Columns(j).Text) & "</th>")
            Next
            sb.Append("</tr>")
            For i = 0 To lv.Items.Count - 1
                If optSelection.Checked And Not lv.Items(i).Selected Then Continue For
                sb.Append("<tr>")
                For j = 0 To lv.Columns.Count - 1
                    sb.Append("<td>" & Net.WebUtility.HtmlEncode(lv.Items(i).SubItems(j).Text) & "</td>")
                Next
                sb.Append("</tr>")
            Next
            strFiles.Add(Class5.smethod_67() & "print.htm")
            IO.File.WriteAllText(strFiles(1), sb.ToString & "</table></body></html>")
        Else
            For Each strId As String In Split(strIds, ",")
                strFiles.Add(Class5.smethod_67() & "print" & strId & ".mht")
                If Class5.short_118 = 12 Then
                    IO.File.WriteAllText(strFiles(strFiles.Count), Class5.dbnote_0.GetBody(CInt(strId)))
                Else
                    IO.File.WriteAllBytes(strFiles(strFiles.Count), Class5.dbmail_0.GetBody(CInt(strId)))
                End If
            Next
        End If
        For Each strFile As String In strFiles
            Dim wb As New WebBrowser
            AddHandler wb.DocumentCompleted, AddressOf method_17
            wb.Navigate(Class5.ToLocalFileUrl(strFile))
        Next
    End Sub

    Private Sub frmPrint_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' The letter format and its sender are kept for the next print; the browser footer the
        ' note and mail print cleared is put back.
        If cboFormat.SelectedIndex >= 0 Then Class5.smethod_87("Letter", "Format", cboFormat.SelectedIndex)
        If txtFrom.Tag IsNot Nothing Then Class5.smethod_87("Letter", "From", txtFrom.Tag)
        method_18()
        bool_1 = False
    End Sub

End Class
End Namespace
