' Builds printable contact pages and a flattened task tree for the print form. On each PrintPage
' event, method_5 rebuilds all the contact text in rtxtTmp. The text comes from the main list or
' the finder report, in one of three layouts, and method_6 writes each contact's heading.
' method_11 is then given e, pageNo and the Static offset z, and z, pageNo and int_17 carry page
' and copy progress between events. method_10 appends a task's sub-tasks depth first to struct5_0,
' widening each ancestor's date span and the form-wide bounds.
Namespace WinPIM
Partial Friend Class frmPrint
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Message code that method_5 sends to rtxtTmp's window, with both parameters zero, after each
    ''' page is laid out.
    ''' </summary>
    Private Const int_1 As Int32 = 1081
#Region "定义变量"
    Private cPinYin_0 As WinPIM15.cPinYin
    Private bool_0 As Boolean
    ''' <summary>
    ''' Flattened task tree filled by method_10: each entry's short_1 is the index of its parent
    ''' entry, index 0 ends the parent chain, and bool_0 marks entries that gained children.
    ''' </summary>
    Private struct5_0() As Struct5
    ''' <summary>
    ''' Latest end date that method_10 has seen across all loaded sub-tasks.
    ''' </summary>
    Private dateTime_1 As DateTime
    Private string_0 As String
    ' The index letter printed last: one heading per letter (method_6).
    Private strIndex As String
#End Region

#Region "打印联系人"
    ''' <summary>
    ''' Runs once per page: the text is rebuilt from scratch on every call, and only the Static z
    ''' records where the next page starts.
    ''' </summary>
    Private Sub method_5(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef pageNo As Int16)
        Dim list As ListView
        If ReportMode Then
            list = frmFinder.lvReport
        Else
            list = frmMain.lvListView
        End If
        ' Static so that the character offset reached by method_11 survives between PrintPage
        ' events; it is reset to 0 when a copy finishes.
        Static z As Int32
        Dim rtbText As RichTextBox
        Dim arrContact() As String
        Dim arrField As String
        Dim vardata
        Dim contactId As Int32, rowId As Int32, j As Int16, i As Int32
        Dim strText As String
        Dim vardata3 As String
        Dim colFieldsTmp As Collection

        ' optList prints the list's own columns, optPhone prints a fixed phone-book set, and
        ' otherwise every contact field is printed in the order held in vardata.
        If optList.Checked = False Then
            If optPhone.Checked = False Then
                ' In the full layout vardata(k) is the field id printed at slot k and
                ' FieldOrder(k) is k. Ids are packed around gaps: slots 38..39 take ids 39..40,
                ' 40..45 take 43..48 and 46..63 take 55..72, so slot 46 prints field 55.
                ReDim vardata(65)
                ReDim Class5.FieldOrder(65)
                For i = 0 To 37
                    vardata(i) = i
                    Class5.FieldOrder(i) = i
                Next
                For i = 39 To 40
                    vardata(i - 1) = i
                    Class5.FieldOrder(i - 1) = i - 1
                Next
                For i = 43 To 48
                    vardata(i - 3) = i
                    Class5.FieldOrder(i - 3) = i - 3
                Next
                For i = 55 To 72
                    vardata(i - 9) = i
                    Class5.FieldOrder(i - 9) = i - 9
                Next
                vardata(65) = WinPIM15.DBContact.ContactFields.gl_datetimeSetRemindTime
                Class5.FieldOrder(65) = 65
            Else
                ' Phone layout: slots 1..8 are queried and printed in this order; slot 0 is not
                ' part of the query and never prints.
                ReDim vardata(8)
                ReDim Class5.FieldOrder(8)
                vardata(0) = short_23
                vardata(1) = 28S
                vardata(2) = 29S
                vardata(3) = 30S
                vardata(4) = 16S
                vardata(5) = 17S
                vardata(6) = 18S
                vardata(7) = 5S
                vardata(8) = 4S
                For i = 0 To 8
                    Class5.FieldOrder(i) = i
                Next

                ' ROWID becomes column 0 of each result row, so column j of a row lines up with
                ' vardata(j) for j from 1 to 8.
                arrField = "ROWID"
                For i = 1 To 8
                    Call AppendDelimited(arrField, dbcontact_0.FieldName(vardata(i)), ",", 0)
                Next

                Dim stridList As String
                For i = 0 To list.Items.Count - 1
                    ' With optSelection checked only selected rows are used; otherwise every row
                    ' is.
                    If Not (optSelection.Checked And Not list.Items.Item(i).Selected) Then
                        Call Class5.ParseItemId(list.Items.Item(i).Name, rowId)
                        Call AppendDelimited(stridList, rowId, ",", 0)
                    End If
                Next
                ' Quotes each id for the IN clause: ids 3 and 7 give 3,7, then 3','7, and the
                ' query reads ROWID in ('3','7').
                stridList = Replace(stridList, ",", "','")

                Dim sqlstr As String
                sqlstr = dbcontact_0.Query("select " & arrField & " from main where ROWID in ('" & stridList & "')")

                Dim arrSql() As String, arrSql0() As String

                ' Rows come back separated by Chr(0) and fields by Chr(1); each row array is
                ' stored under "C_" plus its ROWID so the print loop can fetch it by the item's
                ' id.
                arrSql = Split(sqlstr, Chr(0))
                colFieldsTmp = New Collection
                For i = 0 To UBound(arrSql)
                    arrSql0 = Split(arrSql(i), Chr(1))
                    colFieldsTmp.Add(arrSql0, "C_" & arrSql0(0))
                Next
            End If
        Else
            Call smethod_96(list)
            Call smethod_118(vardata)
        End If
        ' Buffer, alignment, font and strIndex are reset so every page call regenerates the same
        ' text and index headings start over.
        Me.rtxtTmp.Rtf = ""
        strIndex = ""
        Me.rtxtTmp.SelectionAlignment = HorizontalAlignment.Left
        Me.rtxtTmp.Font = Me.font_0
        ReDim arrContact(list.Columns.Count - 1)
        rtbText = Me.rtxtTmp
        For i = 0 To list.Items.Count - 1
            If Not (optSelection.Checked And Not list.Items.Item(i).Selected) Then
                strText = ""
                If optList.Checked = False Then
                    If optPhone.Checked Then
                        Call method_6(list.Items.Item(i).Text)
                        Call Class5.ParseItemId(list.Items.Item(i).Name, rowId)
                        arrContact = colFieldsTmp.Item("C_" & rowId)
                        For j = 1 To UBound(vardata)
                            vardata3 = arrContact(j)
                            If vardata3 <> "" Or chkEmpty.CheckState Then
                                strText = strText & dbcontact_0.FieldDefineName(vardata(Class5.FieldOrder(j))) & ": " & vardata3 & vbCrLf
                            End If
                        Next
                    Else
                        Call Class5.ParseItemId(list.Items.Item(i).Name, contactId)
                        dbcontact_0.SetPointer(contactId)
                        ' Group entries get neither a heading nor fields.
                        If dbcontact_0.IsGroup = 0 Then
                            Call method_6(list.Items.Item(i).Text)
                            For j = 1 To UBound(vardata) + 1
                                ' The remind-time slot does not print as a field. It adds
                                ' contactModule.GetContactDates() text between blank lines, and only when
                                ' that text is not empty.
                                If vardata(Class5.FieldOrder(j - 1)) <> WinPIM15.DBContact.ContactFields.gl_datetimeSetRemindTime Then
                                    ' A FieldOrder of 0 skips slot 0 and any slot left unassigned;
                                    ' empty values print only when chkEmpty is checked.
                                    If (Class5.FieldOrder(j - 1) <> 0) And (dbcontact_0.FieldString(vardata(Class5.FieldOrder(j - 1)), "") <> "" Or chkEmpty.CheckState) Then
                                        strText = strText & dbcontact_0.FieldDefineName(vardata(Class5.FieldOrder(j - 1))) & ": " & dbcontact_0.FieldString(vardata(Class5.FieldOrder(j - 1)), "") & vbCrLf
                                    End If
                                Else
                                    vardata3 = contactModule.GetContactDates()

                                    If vardata3 <> "" Then
                                        strText = strText + vbCrLf + vardata3 + vbCrLf
                                    End If
                                End If
                            Next
                        End If
                    End If
                Else
                    ' Sub-item text is placed by each column's DisplayIndex, so arrContact follows
                    ' the on-screen column order, not the creation order.
                    For j = 0 To list.Columns.Count - 1
                        arrContact(list.Columns.Item(j).DisplayIndex) = list.Items.Item(i).SubItems.Item(j).Text
                    Next
                    Call method_6(list.Items.Item(i).Text)
                    For j = 0 To list.Columns.Count - 1
                        ' Only columns with a non-zero FieldOrder whose field id is not 73 are
                        ' printed.
                        If Class5.FieldOrder(j) > 0 And vardata(Class5.FieldOrder(j)) <> CType(73, WinPIM15.DBContact.ContactFields) Then
                            vardata3 = arrContact(j)
                            If vardata3 <> "" Or chkEmpty.CheckState Then
                                strText = strText & dbcontact_0.FieldDefineName(vardata(Class5.FieldOrder(j))) & ": " & vardata3 & vbCrLf
                            End If
                        End If
                    Next
                End If
                ' A blank line separates consecutive contacts.
                strText = strText + vbCrLf
                rtbText.SelectedText = strText
            End If
        Next
        rtbText = Nothing
        Call method_11(e, -1, pageNo, z)
        ' A positive offset short of the text length means the page ended mid-text. Otherwise the
        ' copy is done: int_17 counts copies, so with txtCopies at 2 the first finish sets it to 2
        ' and asks for more pages, and the second resets it to 1 and ends the job. pageNo restarts
        ' at 1 for each copy.
        If z < rtxtTmp.TextLength And z > 0 Then
            e.HasMorePages = True
            pageNo += 1
        Else
            z = 0
            e.HasMorePages = CBool(txtCopies.Value <> int_17)
            If e.HasMorePages = True Then
                int_17 = int_17 + 1
            Else
                int_17 = 1
            End If
            pageNo = 1
        End If
        Call SendMessageA_1(CInt(rtxtTmp.Handle), int_1, 0, 0)
    End Sub
#End Region
#Region "联系人数据"
    ''' <summary>
    ''' Writes a contact heading: an optional centred index-letter block, then the name in bold on
    ''' light grey. font_0 is made bold and then plain again, so the field lines that follow are not
    ''' bold.
    ''' </summary>
    Private Sub method_6(ByVal strName As String)
        With Me.rtxtTmp
            If Me.chkIndex.CheckState <> System.Windows.Forms.CheckState.Unchecked Then
                Dim str As String = Me.m_PinYin.GetPY(Strings.Left(strName, 1), False)
                ' A heading appears whenever the letter differs from the previous contact's, so in
                ' an unsorted list a letter can be headed again; a name whose first character
                ' gives no pinyin gets no heading.
                If (Not str = "") And (Not str = strIndex) Then
                    strIndex = str
                    .SelectionAlignment = HorizontalAlignment.Center
                    .SelectionColor = System.Drawing.Color.White
                    .SelectionBackColor = System.Drawing.Color.Black
                    Me.font_0 = Microsoft.VisualBasic.Compatibility.VB6.FontChangeBold(Me.font_0, True)
                    .SelectionFont = Me.font_0
                    .SelectedText = " " & strIndex & " "
                    ' Colours are restored before the blank lines so later text does not print
                    ' white on black.
                    .SelectionBackColor = System.Drawing.Color.White
                    .SelectionColor = System.Drawing.Color.Black
                    Me.font_0 = Microsoft.VisualBasic.Compatibility.VB6.FontChangeBold(Me.font_0, False)
                    .SelectionFont = Me.font_0
                    .SelectionAlignment = HorizontalAlignment.Left
                    .SelectedText = vbCrLf & vbCrLf
                End If
            End If
            Me.font_0 = Microsoft.VisualBasic.Compatibility.VB6.FontChangeBold(Me.font_0, True)
            .SelectionFont = Me.font_0
            .SelectionColor = System.Drawing.Color.Black
            .SelectionBackColor = System.Drawing.Color.LightGray
            .SelectedText = strName
            .SelectionBackColor = System.Drawing.Color.White
            .SelectedText = vbCrLf
            Me.font_0 = Microsoft.VisualBasic.Compatibility.VB6.FontChangeBold(Me.font_0, False)
            .SelectionFont = Me.font_0
        End With
    End Sub
#End Region
#Region "取星期的简称"
    ''' <summary>
    ''' Returns a one-character weekday taken from the abbreviated name, with Sunday as the first
    ''' day, so Mon gives M. When the name contains ChrW(&amp;H661F) the last character is kept
    ''' instead of the first, and an empty name returns empty.
    ''' </summary>
    Private Function method_9(ByVal dtDate As DateTime) As String
        Dim strdateTime As String
        strdateTime = WeekdayName(Weekday(dtDate, FirstDayOfWeek.Sunday), True, FirstDayOfWeek.Sunday)
        If Len(strdateTime) > 0 Then
            If InStr(strdateTime, ChrW(&H661F)) = 0 Then
                strdateTime = Strings.Left(strdateTime, 1)
            Else
                strdateTime = Strings.Right(strdateTime, 1)
            End If
        End If
        method_9 = strdateTime
    End Function
#End Region
#Region "添加子记录"
    ''' <summary>
    ''' Appends every non-deleted child of parentId, each followed at once by its own descendants.
    ''' struct5_0 must already be allocated and must end with the parent, because the parent index
    ''' is taken as UBound on entry.
    ''' </summary>
    Private Sub method_10(ByVal parentId As Int32)
        Dim longCount As Int16
        ' Captured once, so siblings appended after a recursive call still point at the same
        ' parent.
        longCount = UBound(Me.struct5_0)
        Dim sqldata As String
        sqldata = dbtask_0.Query("select Start,End,Complete,Subject,Body,ROWID from main where Parent=" & parentId & " and length(DeletedTime)=0")
        If sqldata = "" Then
            Exit Sub
        End If
        Dim i As Int16, parentIndex As Int16, arrData, arrRow

        arrData = Split(sqldata, Chr(0))
        For i = 0 To UBound(arrData)
            arrRow = Split(arrData(i), Chr(1))
            ReDim Preserve struct5_0(UBound(struct5_0) + 1)
            With Me.struct5_0(UBound(struct5_0))
                ' Column 1 is End and column 0 is Start; a start equal to the default DateTime,
                ' compared here with Nothing, never moves a start bound.
                .dateTime_1 = ParseDate(arrRow(1))
                If dateTime_1 < .dateTime_1 Then dateTime_1 = .dateTime_1
                .dateTime_0 = ParseDate(arrRow(0))
                If dateTime_0 > .dateTime_0 And CDate(.dateTime_0) <> Nothing Then dateTime_0 = .dateTime_0
                ' string_0 combines Subject and Body through smethod_64, and short_0 takes the
                ' Complete column.
                .string_0 = smethod_64(arrRow(3), arrRow(4))
                .short_0 = arrRow(2)
                .short_1 = longCount

                ' Walks up the parent chain so every ancestor covers the child's span: a child
                ' under entry 3 whose short_1 is 1 updates 3, then 1, and stops when short_1
                ' reaches 0, so entry 0 is never widened.
                parentIndex = longCount
                Do While parentIndex <> 0
                    If CDate(Me.struct5_0(parentIndex).dateTime_1) < .dateTime_1 Then
                        Me.struct5_0(parentIndex).dateTime_1 = .dateTime_1
                    End If
                    If CDate(Me.struct5_0(parentIndex).dateTime_0) > .dateTime_0 And CDate(.dateTime_0) <> Nothing Then
                        Me.struct5_0(parentIndex).dateTime_0 = .dateTime_0
                    End If
                    parentIndex = Me.struct5_0(parentIndex).short_1
                Loop
                ' Marks the parent as having children.
                Me.struct5_0(longCount).bool_0 = True
            End With
            ' Recursing on this row's ROWID loads its children directly after it.
            method_10(arrRow(5))
        Next
    End Sub
#End Region
#Region "计算宽度"
    ''' <summary>
    ''' Converts millimetres to pixels at 3.78 per mm, about 96 dpi: 10 mm gives 37.8, which rounds
    ''' to 38.
    ''' </summary>
    Private Function method_12(ByVal mm As Int32) As Int32
        Return Convert.ToInt32(mm * 3.78)
    End Function
#End Region
End Class
End Namespace
