Option Strict Off
Option Explicit On
Imports WinPIM15
Namespace WinPIM
Friend Class frmProp
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Row id of the record being edited; 0 makes OK close without writing anything.
    ''' </summary>
    Public Mark As Integer '信息序号
    ''' <summary>
    ''' Set by every list move and by the company checkbox; OK rebuilds the column settings only
    ''' when it is True.
    ''' </summary>
    Dim BZChanged As Boolean
    ''' <summary>
    ''' Set only when OK rebuilds the column settings; nothing in this form reads it.
    ''' </summary>
    Public changed As Boolean
    ''' <summary>
    ''' The three access strings are filled by Load, passed to SetAccess by cmdAccess, and shown by
    ''' ShowAccess; OK saves read and modify access but never sAccess.
    ''' </summary>
    Private sReadAccess As String
    Private sModifyAccess As String
    Private sAccess As String


    Private Sub addCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles addCommand.Click
        ' addCommand is a control array, and 添加字段 reads the index as 0 for moving the checked
        ' items and 1 for moving every item.
        Dim Index As Short = addCommand.GetIndex(sender)
        ' Any move marks the column list as changed, so OK rewrites the column order and the ini
        ' value.
        BZChanged = True
        Call 添加字段(souList, desList, Index)
    End Sub


    Private Sub chkCompany_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkCompany.CheckStateChanged
        BZChanged = True
    End Sub

    Private Sub cmdAccess_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAccess.Click
        ' txtAccess is refreshed from sReadAccess and sModifyAccess once SetAccess returns.
        Class5.common_0.SetAccess(sAccess, sReadAccess, sModifyAccess)
        Call ShowAccess()
    End Sub


    Private Sub cmdApply_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdApply.Click
        ' Mark is passed as a folder id here, not as the row id that OK uses.
        Call ApplyCompany(Mark)
    End Sub

    Private Sub ApplyCompany(ByVal sPointer As Integer)
        Dim sPhoto As String
        Dim sCompany As String
        Dim SelSql As String

        ' The photo chosen in this dialog.
        sPhoto = txtPicture.Tag & ""
        ' IIf treats any non-zero CheckState as true, so Checked and Indeterminate both give 22
        ' and Unchecked gives 0; the value is stored as text in CustomField5.
        sCompany = IIf(chkCompany.CheckState, 22S, 0)

        Call GetContactRange(Class5.dbcontact_0, sPointer, SelSql)
        ' Single quotes in the path are doubled so the SQL literal stays whole, e.g. O'Neil.jpg
        ' becomes 'O''Neil.jpg'; sCompany is only 22 or 0, so it needs no escaping.
        Class5.dbcontact_0.Execute("update [main] set Photo='" & Replace(sPhoto, "'", "''") & "',CustomField5='" & sCompany & "' where ROWID in (" & SelSql & ")", True)
        ' The message is shown once Execute returns, and its result is not checked.
        MsgBox(ResourceStrings.GetString(21414), MsgBoxStyle.Information)
    End Sub

    ''' <summary>The contacts of a folder and of the folders under it, as a select of their
    ''' ROWIDs.</summary>
    Private Sub GetContactRange(ByVal db As DBContact, ByVal folderId As Integer, ByRef SelSql As String)
        ' ids is passed to GetCategoryIds and then placed inside an IN list, so it must come back
        ' as comma-separated folder ids; Type<>9 leaves rows of type 9 out of the range.
        Dim ids As String = ""
        Class5.GetCategoryIds(db, folderId, ids)
        SelSql = "select ROWID from main where Type<>9 and Parent in (" & ids & ")"
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim i As Short
        Dim sTemp As String
        If Mark = 0 Then
            Me.Close()
            Exit Sub
        End If
        ' Module 11 means a note. Load uses the same test, so both sides must branch alike.
        If Class5.CurrentView <> 11 Then
            With Class5.dbcontact_0
                .SetPointer(CStr(Mark))
                .SetField(DBContact.ContactFields.contacts_Comments, txtBZ.Text)
                .SetField(DBContact.ContactFields.contacts_ReadAccess, sReadAccess)
                .SetField(DBContact.ContactFields.contacts_ModifyAccess, sModifyAccess)
                .SetField(DBContact.ContactFields.contacts_Photo, txtPicture.Tag)
                .SetField(DBContact.ContactFields.contacts_ColorCategory, cboColor.SelectedIndex)
                ' Uses the same 22/0 mapping as ApplyCompany, and Load treats a stored value of 22
                ' as checked.
                .SetField(DBContact.ContactFields.contacts_Company, IIf(chkCompany.CheckState, 22S, 0))
                ' GetFieldOrder saves only the first four lvOrder items.
                .SetField(DBContact.ContactFields.contacts_FieldsOrder, GetFieldOrder())
                .Update(False, Mark)
            End With
            If BZChanged Then
                changed = True
                Dim lvTemp As System.Windows.Forms.ListView
                lvTemp = desList
                With lvTemp
                    If .Items.Count <> 0 Then
                        For i = 0 To .Items.Count - 1
                            ' Removes the first desList item whose Tag matches the company state
                            ' (0 when unchecked, 22 when checked). Exit For stops after one
                            ' removal, so a second match stays and RemoveAt never shifts an
                            ' unvisited index. Example: checked with tags 3,22,7 leaves 3,7, so
                            ' ColumnOrder is {3,7} and the string is "3,7".
                            If ((.Items(i).Tag = 0 And chkCompany.CheckState = System.Windows.Forms.CheckState.Unchecked) _
                                Or (.Items(i).Tag = 22S And chkCompany.CheckState = System.Windows.Forms.CheckState.Checked)) Then
                                .Items.RemoveAt(i)
                                Exit For
                            End If
                        Next i
                    End If
                    If .Items.Count = 0 Then
                        Class5.ColumnOrder = Nothing
                    Else
                        ' ColumnOrder follows desList order. An empty list leaves it Nothing,
                        ' which the load path tests.
                        ReDim Class5.ColumnOrder(0 To .Items.Count - 1)
                        For i = 0 To .Items.Count - 1
                            ' sTemp starts as Nothing, which concatenates as empty; each tag gains
                            ' a trailing comma that the step below strips.
                            sTemp = sTemp & .Items(i).Tag & ","
                            Class5.ColumnOrder(i) = .Items(i).Tag
                        Next i
                    End If
                End With
                ' An empty desList leaves sTemp empty, and it is passed on unchanged.
                If sTemp = "" Then
                Else
                    sTemp = Strings.Left(sTemp, Len(sTemp) - 1)
                End If
                Class5.smethod_87("ListView", "ListView", sTemp)
            End If
        Else
            ' Notes keep the comment text in BodyText and the picture path in Attachments; the
            ' column lists and field order are not touched here.
            Class5.dbnote_0.SetPointer(CStr(Mark))
            Class5.dbnote_0.SetField(DBNote.NoteFields.Notes_BodyText, txtBZ.Text)
            Class5.dbnote_0.SetField(DBNote.NoteFields.Notes_Attachments, txtPicture.Tag)
            Class5.dbnote_0.SetField(DBNote.NoteFields.Notes_Color, cboColor.SelectedIndex)
            Class5.dbnote_0.SetField(DBNote.NoteFields.Notes_ReadAccess, sReadAccess)
            Class5.dbnote_0.SetField(DBNote.NoteFields.Notes_ModifyAccess, sModifyAccess)
            Class5.dbnote_0.Update(Mark, "")
        End If

        Me.Close()
    End Sub

    Private Sub 添加字段(ByRef lvSource As System.Windows.Forms.ListView, ByRef lvDest As System.Windows.Forms.ListView, ByVal nIndex As Short)
        Dim i As Short
        With lvSource
            Select Case nIndex
                Case 0
                    ' Walks backward so RemoveAt never shifts an item not yet visited. As a
                    ' result, checked items reach lvDest in reverse: checked A,B,C in the source
                    ' arrive as C,B,A.
                    For i = .Items.Count - 1 To 0 Step -1
                        If .Items(CInt(i)).Checked Then
                            lvDest.Items.Add(.Items(CInt(i)).Text)
                            ' Only Text and Tag are carried over, so the new item starts
                            ' unchecked; the Tag holds the field number that the saved column
                            ' order is built from.
                            lvDest.Items(lvDest.Items.Count - 1).Tag = .Items(CInt(i)).Tag
                            .Items.RemoveAt(CInt(i))
                        End If
                    Next
                ' Copies every item in its source order, then clears the source; an index other
                ' than 0 or 1 moves nothing.
                Case 1
                    For i = 0 To .Items.Count - 1
                        lvDest.Items.Add(.Items(i).Text)
                        lvDest.Items(lvDest.Items.Count - 1).Tag = .Items(i).Tag
                    Next i
                    .Items.Clear()
            End Select
        End With
    End Sub

    Private Sub 添加到源列表(ByVal sName As String, ByVal nField As Short)
        With souList
            .Items.Add(sName)
            ' Tag holds the field number, and the ColumnOrder matching in Load compares against
            ' it.
            .Items(.Items.Count - 1).Tag = nField
        End With
    End Sub

    ''' <summary>
    ''' The full path goes to Tag and the tooltip, with only the file name in Text; both save paths
    ''' read Tag, and an empty string clears the picture.
    ''' </summary>
    Private Sub SetPicture(ByVal sFile As String)
        With txtPicture
            .Tag = sFile
            ToolTip1.SetToolTip(txtPicture, sFile)
            .Text = Class5.GetFileName(sFile)
        End With
    End Sub

    Private Sub desList_ItemCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckEventArgs) Handles desList.ItemCheck
        ' ItemCheck fires before the state changes, so CheckedIndices still holds the old set.
        ' When an item is being unchecked, a count above 1 means another checked item remains. The
        ' remove-all button only depends on whether the list has items.
        If desList.Items.Count > 0 Then
            removeCommand(1).Enabled = True
            If e.NewValue <> System.Windows.Forms.CheckState.Checked Then
                If desList.CheckedIndices.Count > 1 Then
                    removeCommand(0).Enabled = True
                Else
                    removeCommand(0).Enabled = False
                End If
            Else
                removeCommand(0).Enabled = True
            End If
        Else
            removeCommand(1).Enabled = False
            removeCommand(0).Enabled = False
        End If
    End Sub

    Private Sub frmProp_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        '加载窗体
        Me.Icon = Nothing
        Class5.common_0.ResourceLoadFormStrings(Me)
        cmdAccess.Height = txtAccess.Height
        cmdPicture.Height = txtPicture.Height

        With cboColor '颜色类型
            ' Index 0 is a blank entry, and the SelectedIndex (0 to 3) is what gets stored as the
            ' color.
            .Items.Add("")
            .Items.Add(ResourceStrings.GetString(10925))
            .Items.Add(ResourceStrings.GetString(10926))
            .Items.Add(ResourceStrings.GetString(10927))
        End With

        If Class5.CurrentView <> 11 Then
            Dim i As Short
            Dim j As Short

            souList.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
            desList.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
            lvOrder.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)

            With Class5.dbcontact_0
                .SetPointer(CStr(Mark))
                txtBZ.Text = .GetField(DBContact.ContactFields.contacts_Comments)

                SetPicture(.GetField(DBContact.ContactFields.contacts_Photo))

                cboColor.SelectedIndex = Val(.GetField(DBContact.ContactFields.contacts_ColorCategory))
                ' For pointer 1 the access button is disabled and the three access strings stay
                ' unset.
                If .GetPointer = 1 Then ' 缺省系统信息无访问
                    cmdAccess.Enabled = False
                Else
                    sAccess = .GetField(DBContact.ContactFields.contacts_Access)
                    sReadAccess = .GetField(DBContact.ContactFields.contacts_ReadAccess)
                    sModifyAccess = .GetField(DBContact.ContactFields.contacts_ModifyAccess)
                    Call ShowAccess()
                End If
            End With
            ' Passing Nothing makes LoadFieldOrder read the stored order from the current record,
            ' so it must run after SetPointer.
            Call LoadFieldOrder(Nothing)
            Dim sSort As String
            Dim sArray() As String
            ' The sorted field numbers come back comma-separated, and each one becomes a souList
            ' item tagged with its number.
            sSort = Class5.dbcontact_0.GetSortedFields(False, False, True, False)
            sArray = Split(sSort, ",")
            For i = 0 To UBound(sArray)
                Call 添加到源列表(Class5.dbcontact_0.FieldDefineName(CShort(sArray(i))), CShort(sArray(i)))
            Next
            ' Each field in ColumnOrder is checked in souList, and the move with index 0 then
            ' carries the checked items to desList in reverse souList order.
            If Class5.ColumnOrder IsNot Nothing Then
                For i = 0 To UBound(Class5.ColumnOrder)
                    For j = 0 To souList.Items.Count - 1
                        If souList.Items(j).Tag = Class5.ColumnOrder(i) Then
                            souList.Items(j).Checked = True
                            Exit For
                        End If
                    Next j
                Next i
            End If
            Call 添加字段(souList, desList, 0)
            chkCompany.CheckState = IIf(Val(Class5.dbcontact_0.GetField(DBContact.ContactFields.contacts_Company)) = 22, 1, 0)

            Call Class5.FitColumns(souList)
            Call Class5.FitColumns(desList)
            Call Class5.FitColumns(lvOrder)
        Else
            ' Page 2 is removed before page 1 so that index 1 still names the intended page.
            tsTabStrip.TabPages.RemoveAt(2)
            tsTabStrip.TabPages.RemoveAt(1)
            Dim sTemp As String
            Dim arTemp() As String
            ' The query returns the selected columns joined by Chr(1), so the array follows the
            ' select list: body, attachments, Left as the color, Creator as sAccess, then read and
            ' modify access.
            sTemp = Class5.dbnote_0.Query("select BodyText,Attachments,Left,Creator,ReadAccess,ModifyAccess from main where rowid=" & CStr(Mark))
            arTemp = Split(sTemp, Chr(1))
            txtBZ.Text = arTemp(0)
            SetPicture(arTemp(1))
            cboColor.SelectedIndex = Val(arTemp(2))
            sAccess = arTemp(3)
            sReadAccess = arTemp(4)
            sModifyAccess = arTemp(5)
            Call ShowAccess()
        End If
    End Sub

    Private Sub ShowAccess()
        ' Shows the read and modify strings joined by "; ".
        txtAccess.Text = sReadAccess & "; " & sModifyAccess
    End Sub

    ''' <summary>
    ''' Builds lvOrder from a comma list of field numbers, then appends any of the nine defaults not
    ''' already present. Because every default appears either way, lvOrder ends with at least nine
    ''' items.
    ''' </summary>
    Private Sub LoadFieldOrder(Optional ByVal sAllOrder As Object = Nothing)
        Dim i As Short
        Dim itmX As ListViewItem
        Dim nDefault(8) As Short
        Dim j As Short
        nDefault(0) = 28 '生日
        nDefault(1) = 16 '称号
        nDefault(2) = 30 '后缀
        nDefault(3) = 5 '英文名
        nDefault(4) = 4 '带头衔的全名
        nDefault(5) = 18 '公司名称
        nDefault(6) = 29 '中间名
        nDefault(7) = 17 '别名
        nDefault(8) = 43 '其他电话号码
        If IsNothing(sAllOrder) Then
            sAllOrder = Class5.dbcontact_0.GetField(DBContact.ContactFields.contacts_FieldsOrder)
            ' With no stored order, the first four defaults are used: "28,16,30,5".
            If sAllOrder = "" Then
                For j = 0 To 3
                    If sAllOrder <> "" Then '追加“，”分割
                        sAllOrder = sAllOrder & ","
                    End If
                    sAllOrder = sAllOrder & nDefault(j)
                Next j
            End If
        End If
        Dim txt() As String
        txt = Split(CStr(sAllOrder), ",")
        ' Wrapping the list in commas makes InStr match whole numbers only. Example: for "15,18"
        ' the search for ",5," fails and 5 is appended, while ",18," is found and skipped.
        sAllOrder = "," & sAllOrder & ","


        lvOrder.Items.Clear()
        For i = 0 To UBound(txt)
            itmX = lvOrder.Items.Add(Class5.dbcontact_0.FieldDefineName(CShort(Val(txt(i)))))
            itmX.Tag = txt(i)
        Next i
        For j = 0 To 8
            ' Example with the default "28,16,30,5": 4, 18, 29, 17 and 43 are appended, giving
            ' nine items.
            If InStr(CStr(sAllOrder), "," & CStr(nDefault(j)) & ",") = 0 Then
                itmX = lvOrder.Items.Add(Class5.dbcontact_0.FieldDefineName(nDefault(j)))
                itmX.Tag = CStr(nDefault(j))
            End If
        Next j
    End Sub


    Private Function GetFieldOrder() As String
        Dim i As Short
        Dim sTemp As String
        ' Indices 0 to 3 exist because LoadFieldOrder always leaves at least nine items, and this
        ' runs only on the contact path, where LoadFieldOrder ran in Load.
        For i = 0 To 3
            Call Class5.AppendDelimited(sTemp, CStr(lvOrder.Items(i).Tag), ",", False)
        Next
        GetFieldOrder = sTemp
    End Function

    Private Sub removeCommand_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles removeCommand.Click
        ' Same index meaning as addCommand, moving from desList back to souList.
        Dim Index As Short = removeCommand.GetIndex(sender)
        BZChanged = True
        Call 添加字段(desList, souList, Index)
    End Sub


    Private Sub txtPicture_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtPicture.KeyUp

        Dim KeyCode As Short = e.KeyCode
        Dim Shift As Short = e.KeyData \ &H10000
        ' Delete clears the picture path, tooltip and text together through SetPicture.
        If KeyCode = System.Windows.Forms.Keys.Delete Then
            SetPicture("")
        End If
    End Sub


    Private Sub cmdUp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdUp.Click
        Call SwapItems(True)
    End Sub

    Private Sub cmdDown_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDown.Click
        Call SwapItems(False)
    End Sub


    Private Sub SwapItems(ByVal bo_up As Boolean)
        Dim iSel As Short
        Dim itmX As ListViewItem
        ' With no selection, or with the first item moving up or the last moving down, nothing
        ' changes.
        If lvOrder.SelectedItems.Count = 0 Then Exit Sub
        itmX = New ListViewItem
        itmX = lvOrder.SelectedItems(0)
        iSel = CShort(lvOrder.SelectedItems(0).Index)
        If iSel = 0 And bo_up = True Then Exit Sub
        If iSel = lvOrder.Items.Count - 1 And bo_up = False Then Exit Sub
        ' The same item object is removed and reinserted one place over, e.g. index 2 moving up is
        ' reinserted at 1. It is then reselected and focused so repeated clicks keep moving it.
        lvOrder.Items.RemoveAt((CInt(iSel)))
        If bo_up Then
            iSel = iSel - 1
        Else
            iSel = iSel + 1
        End If
        lvOrder.Items.Insert((CInt(iSel)), itmX)
        lvOrder.Items(CInt(iSel)).Selected = True
        lvOrder.Focus()

    End Sub

    Private Sub mnuBrowser_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBrowser.Click
        Dim cd As System.Windows.Forms.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Dim sPath As String
        cd.Filter = ResourceStrings.GetString(30203)
        cd.ShowDialog()
        sPath = cd.FileName
        ' Cancelling leaves FileName empty, so the current picture stays as it was.
        If sPath = "" Then Exit Sub
        SetPicture(sPath)
    End Sub

    Private Sub mnuDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDelete.Click
        SetPicture("")
    End Sub

    Private Sub cmdPicture_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdPicture.MouseUp
        ' The menu opens at the mouse-up point, measured relative to cmdPicture.
        mnuPicture.Show(cmdPicture, e.Location)
    End Sub

    Private Sub mnuPicture_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles mnuPicture.Opening
        ' Resource menu strings are loaded only while mnuBrowser's caption is numeric; any other
        ' caption skips the load.
        If IsNumeric(mnuBrowser.Text) Then
            Class5.common_0.ResourceLoadMenuStrings(mnuPicture)
        End If
    End Sub
End Class
End Namespace
