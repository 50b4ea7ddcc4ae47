Option Compare Text
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Friend Class frmFinder
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Sets up the page: its data file (object_0), the fields that can be searched, the result
    ''' columns (which the statistics field lists) and the buttons of the page. Pages 1 to 5 are
    ''' contacts, calendar, tasks, notes and mail; page 6 lists the recycle bin, page 7 finds the
    ''' text in every kind of item. The search panel moves to the page selected.
    ''' </summary>
    Private Sub TabStrip_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TabStrip.SelectedIndexChanged
        Dim page As Integer = TabStrip.SelectedIndex + 1
        Dim i As Integer
        TabStrip.SelectedTab.Controls.Add(PanelSearch)
        object_0 = KindDB(PageKind(page))
        lvReport.Items.Clear()
        lvReport.Columns.Clear()
        cboFields.Items.Clear()
        txtGroup.Text = ""
        txtGroup.Tag = 0
        Sub_MakeMenu(ResourceStrings.GetString(21912), PreDefineTag)
        Select Case page
            Case 1
                txtGroup.Text = ResourceStrings.GetString(30214)
                For Each field As String In Split(Class5.dbcontact_0.GetSortedFields(False, True, False, False), ",")
                    ' The zodiac sign (201) is offered only with the Zodiac setting on.
                    If field = CStr(201) Then
                        If CBool(Class5.smethod_86("Setting", "Zodiac", CStr(0))) Then Sub_MakeMenu(ResourceStrings.GetString(21914), 201)
                    ElseIf Class5.dbcontact_0.FieldDefineName(CInt(field)) <> "" Then
                        Sub_MakeMenu(Class5.dbcontact_0.FieldDefineName(CInt(field)), CShort(field))
                    End If
                Next
                ' The columns the contact rows bring: the name, then the contact list's columns.
                If Class5.ColumnOrder Is Nothing Then Class5.contactModule.LoadColumnTypes()
                lvReport.Columns.Add("Name", ResourceStrings.GetString(21602), 200)
                For i = 0 To UBound(Class5.ColumnOrder)
                    lvReport.Columns.Add("", Class5.dbcontact_0.FieldDefineName(CInt(Class5.ColumnOrder(i))), 100)
                Next
            Case 2
                Sub_MakeMenu(ResourceStrings.GetString(21921), 3)
                Sub_MakeMenu(ResourceStrings.GetString(21259), 4)
                Sub_MakeMenu(ResourceStrings.GetString(30114), 5)
                Sub_MakeMenu(ResourceStrings.GetString(21903), 1)
                Sub_MakeMenu(ResourceStrings.GetString(21904), 2)
                Sub_MakeMenu(ResourceStrings.GetString(21255), 12)
                Sub_MakeMenu(ResourceStrings.GetString(30110), 9)
                Sub_MakeMenu(ResourceStrings.GetString(21913), 6)
                Sub_MakeMenu(ResourceStrings.GetString(21243), 7)
                Sub_MakeMenu(ResourceStrings.GetString(21950), 18)
                Sub_MakeMenu(ResourceStrings.GetString(21929), 21)
                Sub_MakeMenu(ResourceStrings.GetString(30037), 20)
                Sub_MakeMenu(ResourceStrings.GetString(30074), 22)
                Sub_MakeMenu(ResourceStrings.GetString(30077), 23)
                Sub_MakeMenu(ResourceStrings.GetString(33405), 24)
                Sub_MakeMenu(ResourceStrings.GetString(33406), 25)
            Case 3
                Sub_MakeMenu(ResourceStrings.GetString(21921), 3)
                Sub_MakeMenu(ResourceStrings.GetString(30115), 4)
                Sub_MakeMenu(ResourceStrings.GetString(21917), 11)
                Sub_MakeMenu(ResourceStrings.GetString(21905), 1)
                Sub_MakeMenu(ResourceStrings.GetString(21906), 2)
                Sub_MakeMenu(ResourceStrings.GetString(30207), 12)
                Sub_MakeMenu(ResourceStrings.GetString(30110), 8)
                Sub_MakeMenu(ResourceStrings.GetString(21913), 5)
                Sub_MakeMenu(ResourceStrings.GetString(22002), 9)
                Sub_MakeMenu("%", 10)
                Sub_MakeMenu(ResourceStrings.GetString(21243), 6)
                Sub_MakeMenu(ResourceStrings.GetString(21950), 22)
                Sub_MakeMenu(ResourceStrings.GetString(21929), 25)
                Sub_MakeMenu(Class5.dbcontact_0.FieldDefineName(80), 24)
                Sub_MakeMenu(ResourceStrings.GetString(30074), 26)
                Sub_MakeMenu(ResourceStrings.GetString(30077), 27)
                Sub_MakeMenu(ResourceStrings.GetString(33405), 28)
                Sub_MakeMenu(ResourceStrings.GetString(33406), 29)
            Case 4
                txtGroup.Text = ResourceStrings.GetString(30089)
                Sub_MakeMenu(ResourceStrings.GetString(21921), 1)
                Sub_MakeMenu(ResourceStrings.GetString(30117), 2)
                Sub_MakeMenu(ResourceStrings.GetString(21243), 3)
                Sub_MakeMenu(ResourceStrings.GetString(33028), 21)
                Sub_MakeMenu(ResourceStrings.GetString(33033), 20)
                Sub_MakeMenu(ResourceStrings.GetString(30110), 22)
                Sub_MakeMenu(ResourceStrings.GetString(21929), 14)
                Sub_MakeMenu(Class5.dbcontact_0.FieldDefineName(80), 13)
                Sub_MakeMenu(ResourceStrings.GetString(30074), 15)
                Sub_MakeMenu(ResourceStrings.GetString(30077), 16)
                Sub_MakeMenu(ResourceStrings.GetString(33405), 17)
                Sub_MakeMenu(ResourceStrings.GetString(33406), 18)
            Case 5
                txtGroup.Text = ResourceStrings.GetString(33101)
                Sub_MakeMenu(ResourceStrings.GetString(33007), 1)
                Sub_MakeMenu(ResourceStrings.GetString(22205), 2)
                Sub_MakeMenu(ResourceStrings.GetString(21921), 5)
                Sub_MakeMenu(ResourceStrings.GetString(10414), 7)
                Sub_MakeMenu(ResourceStrings.GetString(21243), 8)
                Sub_MakeMenu(ResourceStrings.GetString(33010), 10)
                Sub_MakeMenu(ResourceStrings.GetString(21929), 23)
                Sub_MakeMenu(ResourceStrings.GetString(21950), 20)
                Sub_MakeMenu(ResourceStrings.GetString(33025), 6)
                Sub_MakeMenu(ResourceStrings.GetString(30074), 24)
                Sub_MakeMenu(ResourceStrings.GetString(30077), 25)
                Sub_MakeMenu(ResourceStrings.GetString(33405), 26)
                Sub_MakeMenu(ResourceStrings.GetString(33406), 27)
        End Select
        ' The rows of the other pages: the caption, then the date (pages 2 to 5, mail with its
        ' sender before it) or the kind of item (pages 6 and 7).
        If page > 1 Then
            lvReport.Columns.Add("", ResourceStrings.GetString(21921), 250)
            If page = 5 Then lvReport.Columns.Add("", ResourceStrings.GetString(22205), 150)
            lvReport.Columns.Add("", IIf(page < 6, ResourceStrings.GetString(21929), TabStrip.SelectedTab.Text), 120)
        End If
        cboStatField.Items.Clear()
        For i = 0 To lvReport.Columns.Count - 1
            cboStatField.Items.Add(New VB6.ListBoxItem(lvReport.Columns(i).Text, i))
        Next
        If cboStatField.Items.Count Then cboStatField.SelectedIndex = 0
        cboFields.SelectedIndex = 0

        ' Folders are chosen for contacts, notes and mail; restoring and emptying belong to the
        ' recycle bin.
        txtGroup.Enabled = page = 1 Or page = 4 Or page = 5
        cmdGroup.Enabled = txtGroup.Enabled
        chkGroup.Enabled = txtGroup.Enabled
        mSep.Visible = page = 6
        mRecycle.Visible = page = 6
        mEmpty.Visible = page = 6
        cmdFindSubset.Enabled = False
        cmdSum.Enabled = False
        method_52()
    End Sub

    ''' <summary>The caption id of the items a page lists (contacts for the mixed pages).</summary>
    Private Function PageKind(ByVal page As Integer) As Integer
        Select Case page
            Case 2 : Return 30114
            Case 3 : Return 30115
            Case 4 : Return 30117
            Case 5 : Return 10414
            Case Else : Return 30110
        End Select
    End Function

    ''' <summary>The data file of a kind of item (caption ids 30110, 30114, 30115, 30117, 10414).</summary>
    Private Function KindDB(ByVal kind As Integer) As Object
        Select Case kind
            Case 30114 : Return Class5.dbappointment_0
            Case 30115 : Return Class5.dbtask_0
            Case 30117 : Return Class5.dbnote_0
            Case 10414 : Return Class5.dbmail_0
            Case Else : Return Class5.dbcontact_0
        End Select
    End Function

    ''' <summary>
    ''' A data file changed (source 0 contacts, 2 calendar, 3 tasks, 4 notes, 5 mail): items
    ''' deleted (change 2) leave the result list while the page of that source is shown.
    ''' </summary>
    Private Sub method_31(ByVal iStyle As Short, ByVal iAction As Short, ByVal sList As String)
        On Error Resume Next
        If iAction <> 2 Or TabStrip.SelectedIndex + 1 <> Math.Max(CInt(iStyle), 1) Then Exit Sub
        Dim id As Integer
        sList = "," & sList & ","
        For i As Integer = lvReport.Items.Count - 1 To 0 Step -1
            Class5.ParseItemId(lvReport.Items(i).Name, id)
            If InStr(sList, "," & id & ",") > 0 Then lvReport.Items.RemoveAt(i)
        Next
        method_52()
    End Sub

    Private Sub method_16()
        AddRows(30114, FindCondition(Class5.dbappointment_0, 30114), False)
    End Sub

    Private Sub method_17()
        AddRows(30115, FindCondition(Class5.dbtask_0, 30115), False)
    End Sub

    Private Sub method_18()
        AddRows(30117, FindCondition(Class5.dbnote_0, 30117), False)
    End Sub

    Private Sub method_14()
        AddRows(10414, FindCondition(Class5.dbmail_0, 10414), False)
    End Sub

    ''' <summary>
    ''' Lists the items of a kind on the mixed pages: with deleted the items of the recycle bin
    ''' (page 6), else the items that hold the search text in any field (page 7).
    ''' </summary>
    Private Sub method_21(ByVal kind As Integer, ByVal deleted As Boolean)
        If deleted Then
            AddRows(kind, "length(DeletedTime)<>0", True)
        Else
            AddRows(kind, "length(DeletedTime)=0 and Type<>9 and " & Class5.common_0.InAllFields(kind, txtFind.Text, ""), True)
        End If
    End Sub

    ''' <summary>
    ''' The condition of the search of pages 2 to 5, as the contact page builds it: all fields,
    ''' a date or number comparison, a chosen value, or text in the field; then the folder and
    ''' the rows of a subset search.
    ''' </summary>
    Private Function FindCondition(ByVal db As Object, ByVal kind As Integer) As String
        Dim field As Integer = VB6.GetItemData(cboFields, cboFields.SelectedIndex)
        Dim logic As Integer = VB6.GetItemData(cboLogic, cboLogic.SelectedIndex)
        Dim strOperator As String = IIf(logic = 9, "<>", "=")
        Dim strCondition As String = IIf(logic = 9, "=0", ">0")
        Dim strQuery As String
        If field = PreDefineTag Then
            strQuery = Class5.common_0.InAllFields(kind, txtFind.Text, "")
        ElseIf logic > 0 And logic < 8 Then
            strQuery = method_13(db)
        ElseIf cboValue.Visible Then
            Select Case cboFields.Text
                Case ResourceStrings.GetString(21950)
                    strQuery = method_20(db, strOperator, strCondition)
                Case ResourceStrings.GetString(30074), ResourceStrings.GetString(30077)
                    strQuery = db.FieldName(field) & strOperator & "'" & Class5.user_0.UserID(cboValue.Text) & "'"
                Case ResourceStrings.GetString(33405), ResourceStrings.GetString(33406)
                    strQuery = "instr(" & db.FieldName(field) & ",'," & Class5.user_0.UserID(cboValue.Text) & ",')" & strCondition
                Case Else
                    strQuery = db.FieldName(field) & strOperator & CStr(cboValue.SelectedIndex)
            End Select
        Else
            strQuery = Class5.common_0.InAllFields(kind, txtFind.Text, db.FieldName(field))
        End If
        strQuery = "length(DeletedTime)=0 and Type<>9 and (" & strQuery & ")"
        If Val(txtGroup.Tag) > 0 And txtGroup.Enabled Then
            Dim folders As String = CStr(txtGroup.Tag)
            If chkGroup.Checked Then Class5.GetCategoryIds(db, CInt(txtGroup.Tag), folders)
            strQuery = strQuery & " and Parent in (" & folders & ")"
        End If
        If string_3 <> "" Then strQuery = strQuery & " and ROWID in ('" & Replace(string_3, ",", "','") & "')"
        Return strQuery
    End Function

    ''' <summary>
    ''' Adds the items of a kind that meet the condition: the caption (a contact's name, else the
    ''' subject or the first line of a note), then the modification date (a mail its sender and
    ''' the date received), or on the mixed pages the kind. Rows are named "C_" and the ROWID; Tag is the ROWID, or the kind when mixed.
    ''' </summary>
    Private Sub AddRows(ByVal kind As Integer, ByVal where As String, ByVal mixed As Boolean)
        Dim db As Object = KindDB(kind)
        Dim columns As String
        Select Case kind
            Case 30110 : columns = "FullName,CompanyName,Gender,Type"
            Case 30117 : columns = "Subject,BodyText,MODIFYTIME,Type"
            Case 10414 : columns = "Subject,MailFrom,Received,Type"
            Case Else : columns = "Subject,'',MODIFYTIME,Type"
        End Select
        Dim rows As String = db.Query("select ROWID," & columns & " from main where " & where)
        If rows = "" Then Exit Sub
        For Each row As String In Split(rows, vbNullChar)
            Dim f() As String = Split(row, Chr(1))
            ' In append mode a row listed already is not added again.
            If Not mixed And lvReport.Items.ContainsKey("C_" & f(0)) Then Continue For
            Dim item As ListViewItem = lvReport.Items.Add("C_" & f(0), "", "")
            Select Case kind
                Case 30110
                    item.Text = Class5.contactModule.ComposeDisplayName(f(1), f(2))
                    item.ImageKey = method_33(f(1), CShort(Val(f(3))))
                Case 30114 : item.ImageKey = "CALENDAR"
                Case 30115 : item.ImageKey = "TASK"
                Case 30117 : item.ImageKey = "ANote"
                Case 10414 : item.ImageKey = "MAIL"
            End Select
            If kind <> 30110 Then item.Text = IIf(Trim(f(1)) <> "" Or kind = 10414, Trim(f(1)), Class5.TextCutter(f(2)))
            If f(4) = "9" Then item.ImageKey = "Folder"
            If mixed Then
                item.SubItems.Add(ResourceStrings.GetString(kind))
                item.Tag = CStr(kind)
            Else
                If kind = 10414 Then item.SubItems.Add(f(2))
                item.SubItems.Add(WinPIM15.Common.FriendlyDate(Class5.ParseDate(f(3)))).Tag = f(3)
                item.Tag = f(0)
            End If
        Next
    End Sub

    ''' <summary>Takes the selected items out of the recycle bin.</summary>
    Private Sub method_5()
        Dim contactIds, appointmentIds, taskIds, noteIds, mailIds As String
        If lvReport.SelectedItems.Count = 0 Then Exit Sub
        method_44(contactIds, appointmentIds, taskIds, noteIds, mailIds, False)
        If contactIds <> "" Then Class5.dbcontact_0.Execute("update main set DeletedTime='' where ROWID in (" & contactIds & ")", True)
        If appointmentIds <> "" Then Class5.dbappointment_0.Execute("update main set DeletedTime='' where ROWID in (" & appointmentIds & ")", True)
        If taskIds <> "" Then Class5.dbtask_0.Execute("update main set DeletedTime='' where ROWID in (" & taskIds & ")", True)
        If noteIds <> "" Then Class5.dbnote_0.Execute("update main set DeletedTime='' where ROWID in (" & noteIds & ")", True)
        If mailIds <> "" Then Class5.dbmail_0.Execute("update main set DeletedTime='' where ROWID in (" & mailIds & ")", True)
        method_45()
        method_23()
        method_52()
        ' The main window lists the items and folders brought back.
        My.Forms.frmMain.method_203()
    End Sub

    ''' <summary>Empties the recycle bin: every row listed is deleted for good, after the same
    ''' confirmation as deleting a selection.</summary>
    Private Sub method_6()
        method_51()
        method_41()
        method_23()
    End Sub

    ''' <summary>A printer is installed, so the print dialog can print.</summary>
    Private Function PrintDialog() As Boolean
        Return System.Drawing.Printing.PrinterSettings.InstalledPrinters.Count > 0
    End Function
End Class
End Namespace
