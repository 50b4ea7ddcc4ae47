' Builds the search-condition controls of a finder form and turns them into query text. Picking a
' field in cboFields makes FillSearchLogic refill cboLogic with an operator set and fills cboValue
' with preset choices. Changing cboLogic then decides whether cboValue or the free-text txtFind
' and the cboType part selector are shown. method_13 turns cboType, cboLogic and txtFind into a
' Format$ comparison, and DoMailGroupQuery turns a mail group into a quoted ROWID list. Every
' branch is chosen by TabStrip.SelectedIndex + 1, and Option Compare Text makes the string matches
' in Select Case ignore case.
Option Compare Text

Imports Microsoft.VisualBasic.Compatibility
Imports WinPIM15.Constants

Namespace WinPIM
Partial Friend Class frmFinder
  Inherits System.Windows.Forms.Form

#Region "對程式含WithEvents的物件參照"
  '亦即在宣告時即有WithEvents在前者
  Private WithEvents dbcontact_0 As WinPIM15.DBContact
  Private WithEvents dbtask_0 As WinPIM15.DBTask
  Private WithEvents dbnote_0 As WinPIM15.DBNote
  Private WithEvents dbmail_0 As WinPIM15.DBMail
#End Region

  ''' <summary>
  ''' Late-bound object whose Categories property Sub_Category reads to build the category choices.
  ''' </summary>
  Private object_0 As Object

  Private Sub method_0()

    ' Maps the active tab to the code frmPrint reads from Class5.short_118: tab 1 gives 0, tab 2
    ' (SelectedIndex 1) gives 8, tab 3 gives 9, tab 4 gives 12 and tab 5 gives 13.
    Select Case TabStrip.SelectedIndex + 1
      Case 1
        Class5.short_118 = 0
      Case 2, 3
        Class5.short_118 = TabStrip.SelectedIndex + 7
      Case 4
        Class5.short_118 = 12
      Case 5
        Class5.short_118 = 13
    End Select

    My.Forms.frmPrint.ShowDialog()
    ' After Dispose, the next My.Forms.frmPrint access creates a new instance, so each print
    ' dialog starts fresh.
    My.Forms.frmPrint.Dispose()
	End Sub

	Private Sub mnuLocate_Click()
		If Class5.smethod_56(False, 0) Then
			Me.Show()
		End If
	End Sub

	Private Sub method_3(ByVal DoList As Object, ByVal FieldID As Integer)
		Dim Mval As System.Type = DoList.GetType
		Dim vFieldID As Short = DoList.Tag

		' Works on any control type through reflection. The field id comes from the control's Tag,
		' and the control is hidden when that contact field is empty.
		Mval.InvokeMember("Visible", Reflection.BindingFlags.SetProperty, Nothing, DoList, New Object() {Not (dbcontact_0.GetField(CType(vFieldID, WinPIM15.DBContact.ContactFields)) = "")})

		' Phone and email lines stay hidden unless their own flag (bool_8 or bool_9) or the shared
		' bool_12 is set, even when the field has a value.
		If FieldID = CONTACT_PHONE And (Not (bool_8 Or bool_12)) Then
			Mval.InvokeMember("Visible", Reflection.BindingFlags.SetProperty, Nothing, DoList, New Object() {False})
		End If
		If FieldID = CONTACT_EMAIL And (Not (bool_9 Or bool_12)) Then
			Mval.InvokeMember("Visible", Reflection.BindingFlags.SetProperty, Nothing, DoList, New Object() {False})
		End If
		' The text is the formatted field label, ": " and the field value.
		Mval.InvokeMember("Text", Reflection.BindingFlags.SetProperty, Nothing, DoList, New Object() {ResourceStrings.FormatString(FieldID, dbcontact_0.FieldDefineName(vFieldID)) & ": " & dbcontact_0.GetField(CType(vFieldID, WinPIM15.DBContact.ContactFields))})
	End Sub

	Private Sub mnuCopy_Click(ByVal CategoryName As String)
		Dim imported_ID As String

    imported_ID = Class5.GetSelectedIds(lvReport)
    method_43(Class5.dbcontact_0, CategoryName, imported_ID)
	End Sub

  Private Sub cboFields_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboFields.SelectedIndexChanged
    Dim tmpString, tmpField As String
    Dim TmpLong As Short

    FillSearchLogic(0)

    With cboValue
      Select Case TabStrip.SelectedIndex + 1
        Case 1 '塞入聯絡人欄位下值
          Select Case Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cboFields, cboFields.SelectedIndex)
            Case 51, 80, 81
              FillSearchLogic(1)
            Case 40, 53, 73, Is >= 200
              FillSearchLogic(2)
          End Select
          .Items.Clear()

          Select Case Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cboFields, cboFields.SelectedIndex)
            Case 40 '稱謂
              .Items.Add("")
              .Items.Add(ResourceStrings.GetString(30318))
              .Items.Add(ResourceStrings.GetString(30319))
            Case 202 '離開/到職日期的月份
              tmpString = ResourceStrings.GetString(42008)
              ' Each of the first 12 characters of the resource string becomes one entry; Mid
              ' returns "" for any position past the end of the string.
              For TmpLong = 1 To 12
                .Items.Add(Mid(tmpString, TmpLong, 1))
              Next
            Case 201
              .Items.Add(ResourceStrings.GetString(21729))
              .Items.Add(ResourceStrings.GetString(21730))
              .Items.Add(ResourceStrings.GetString(21731))
              .Items.Add(ResourceStrings.GetString(21732))
              .Items.Add(ResourceStrings.GetString(21733))
              .Items.Add(ResourceStrings.GetString(21734))
              .Items.Add(ResourceStrings.GetString(21735))
              .Items.Add(ResourceStrings.GetString(21736))
              .Items.Add(ResourceStrings.GetString(21737))
              .Items.Add(ResourceStrings.GetString(21738))
              .Items.Add(ResourceStrings.GetString(21727))
              .Items.Add(ResourceStrings.GetString(21728))
            Case 53, 73
              .Items.Add(ResourceStrings.GetString(21710))
              .Items.Add(ResourceStrings.GetString(21711))
          End Select
          If .Items.Count Then .SelectedIndex = 0

        Case 2 '塞入備忘記錄欄位下值
          Select Case Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cboFields, cboFields.SelectedIndex)
            Case 12
              FillSearchLogic(2)
              .Items.Clear()
              .Items.Add(ResourceStrings.GetString(40041))
              .Items.Add(ResourceStrings.GetString(21252))
              .Items.Add(ResourceStrings.GetString(21253))
              ' Adds nine entries, one for each key "NT_3" to "NT_11". The third argument numbers
              ' them from 1, so TmpLong 3 passes the label and " 1".
              For TmpLong = 3 To 11
                .Items.Add(Class5.smethod_86("Calendar", "NT_" & CStr(TmpLong), ResourceStrings.GetString(21254) & " " & CStr(TmpLong - 2)))
              Next

            Case 1, 2, 20, 21
              FillSearchLogic(1)
          End Select

        Case 3 '塞入電子郵件欄位下值
          Select Case Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cboFields, cboFields.SelectedIndex)
            Case 1, 2, 10, 12, 24, 25
              FillSearchLogic(1)
            ' Any mail field id above 100 also uses the equals/other operator pair.
            Case 9, 11, Is > 100
              FillSearchLogic(2)
          End Select
          .Items.Clear()

          Select Case Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cboFields, cboFields.SelectedIndex)
            Case 9 '寄送日期
              .Items.Add(ResourceStrings.GetString(22003))
              .Items.Add(ResourceStrings.GetString(22005))
              .Items.Add(ResourceStrings.GetString(22004))
              .Items.Add(ResourceStrings.GetString(22008))
              .Items.Add(ResourceStrings.GetString(22009))
            Case 11 '寄送時間
              .Items.Add(ResourceStrings.GetString(21235))
              .Items.Add(ResourceStrings.GetString(21236))
              .Items.Add(ResourceStrings.GetString(21237))
          End Select
      Case 4
        Select Case Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cboFields, cboFields.SelectedIndex)
          Case 13, 14, 20
            FillSearchLogic(1)
        End Select
        .Items.Clear()
      Case 5
        Select Case Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cboFields, cboFields.SelectedIndex)
          Case 10, 22, 23
            FillSearchLogic(1)
        End Select
        .Items.Clear()
    End Select

    'tmpField 取得欄位名稱為要用來判斷之變數
    tmpField = cboFields.Text
    ' Matches the shown field label against localized resource text, not item data, so these rules
    ' apply on every tab and override the operator set chosen above.
    Select Case tmpField
      Case ResourceStrings.GetString(21950)
        FillSearchLogic(2)
        Call Sub_Category(object_0)
      Case ResourceStrings.GetString(30074), ResourceStrings.GetString(30077),
           ResourceStrings.GetString(33406), ResourceStrings.GetString(33405)
        FillSearchLogic(2)
        ' The second argument is True only for the fields labelled by resources 33406 and 33405.
        Call Sub_TaskCheck(cboFields.Text = ResourceStrings.GetString(33406) Or cboFields.Text = ResourceStrings.GetString(33405))
    End Select

    If .Items.Count Then .SelectedIndex = 0
  End With
End Sub

  Private Sub Sub_TaskCheck(ByVal tmpBool As Boolean)
    Dim TmpVar As Object
    Dim NewCount As Short

    TmpVar = Class5.GetUserList(True, tmpBool)
    With cboValue
      .Items.Clear()
      ' UBound is 0 for a one-element list, so a single user gets no blank entry; any other count
      ' puts a blank choice first.
      If UBound(TmpVar) Then .Items.Add("")
      For NewCount = 0 To UBound(TmpVar)
        .Items.Add(TmpVar(NewCount))
      Next
    End With
  End Sub

  Private Sub Sub_Category(ByVal DoObj As Object)
    Dim m_see As String
    Dim tmpString() As String
    Dim i As Short

    m_see = DoObj.Categories
    ' Splits on commas, trims each part and drops blank parts, so " Work, ,Home" becomes
    ' "Work,Home".
    tmpString = Split(CStr(m_see), ",")
    m_see = ""
    For i = 0 To UBound(tmpString)
      If Trim(tmpString(i)) <> "" Then
        If m_see <> "" Then m_see = m_see & ","
        m_see = m_see & Trim(tmpString(i))
      End If
    Next i

    With cboValue
      .Items.Clear()
      tmpString = Split(CStr(m_see), ",")
      ' The list is sorted before the ALL entry is inserted, which keeps ALL at index 0.
      Array.Sort(tmpString)

      For i = 0 To UBound(tmpString)
        .Items.Add(tmpString(i))
      Next

      .Items.Insert(0, ResourceStrings.GetString(30703)) 'ALL
    End With
  End Sub

  Private Sub FillSearchLogic(ByVal m_max As Short)
    With cboLogic
      .Items.Clear()
      ' Mode 0 is free text, mode 1 is numeric and mode 2 is equals/other. Every entry except the
      ' plain-text extras of mode 0 gets an item data code from 0 to 9, and
      ' cboLogic_SelectedIndexChanged reads these codes.
      Select Case m_max
        Case 0 '字串
          .Items.Add(ResourceStrings.GetString(21932))
          VB6.SetItemData(cboLogic, .Items.Count - 1, 0)
          ' The first field in cboFields gets only the single default text operator.
          If cboFields.SelectedIndex > 0 Then
            .Items.Add(ResourceStrings.GetString(21930)) '開始
            .Items.Add(ResourceStrings.GetString(21931)) '結束
            .Items.Add("=")
            .Items.Add(">")
            .Items.Add(">=")
            .Items.Add("<")
            .Items.Add("<=")
            .Items.Add(ResourceStrings.GetString(21933))
          End If
        Case 1 '數值
          .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem("=", 1))
          .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(">", 2))
          .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(">=", 3))
          .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem("<", 4))
          .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem("<=", 5))
          .Items.Add(ResourceStrings.GetString(21933))
          VB6.SetItemData(cboLogic, .Items.Count - 1, 6)

          .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceStrings.GetString(21726), 7))
        Case 2
          .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem("=", 8))
          .Items.Add(ResourceStrings.GetString(21933))
          VB6.SetItemData(cboLogic, .Items.Count - 1, 9)
      End Select
      ' Clear resets the index to -1, so this selection raises cboLogic_SelectedIndexChanged and
      ' updates which input controls are visible.
      .SelectedIndex = 0
    End With
  End Sub

  Private Sub cboLogic_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboLogic.SelectedIndexChanged
    With Me
      ' Codes 8 and 9 (mode 2) show the preset list, and the free-text box is shown in its place
      ' otherwise.
      cboValue.Visible = VB6.GetItemData(cboLogic, cboLogic.SelectedIndex) = 8 Or VB6.GetItemData(cboLogic, cboLogic.SelectedIndex) = 9

      txtFind.Visible = Not cboValue.Visible

      ' Code 0, the default text operator, needs no date-part selector.
      cboType.Visible = Not (VB6.GetItemData(cboLogic, cboLogic.SelectedIndex) = 0) And Not cboValue.Visible

      Select Case TabStrip.SelectedIndex + 1
        Case 2
          Select Case Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cboFields, cboFields.SelectedIndex)
            Case 1, 2, 20, 21
              cboType.Visible = True
            Case Else
              cboType.Visible = False
          End Select
          ' A hidden cboType is forced to 3 so method_13 still compares the full yyyymmdd
          ' date.
          If Not cboType.Visible Then cboType.SelectedIndex = 3
        ' Mail fields 1, 2, 12, 24 and 25 show the date-part selector. Other fields hide it and
        ' reset it as on tab 2.
        Case 3
          Select Case Microsoft.VisualBasic.Compatibility.VB6.GetItemData(cboFields, cboFields.SelectedIndex)
            Case 1, 2, 12, 24, 25
              cboType.Visible = True
            Case Else
              cboType.Visible = False
          End Select
          If Not cboType.Visible Then cboType.SelectedIndex = 3
      End Select
    End With
  End Sub

	Private Sub Sub_MakeMenu(ByVal String_S As String, ByRef SerialNum As Short)
		With cboFields
      ' The serial number becomes the item data that the field-id Select Cases and method_13 read
      ' back.
      .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(String_S, SerialNum))
		End With
	End Sub

  Public Sub setFindValue()
    cmdFind_Click(cmdFind, New EventArgs)
  End Sub

	''' <summary>
	''' Builds one comparison such as "Format$(F,'mm')&gt;'03'", with F the name object_1.FieldName
	''' returns for the selected field id.
	''' </summary>
	Private Function method_13(ByRef object_1 As Object) As String
		Dim tmpCategory1 As String
		Dim tmpCategory2 As String

		Select Case cboType.SelectedIndex
			Case 0
				tmpCategory1 = "Format$(" & object_1.FieldName(VB6.GetItemData(cboFields, cboFields.SelectedIndex)) & ",'yyyy')"
			Case 1
				tmpCategory1 = "Format$(" & object_1.FieldName(VB6.GetItemData(cboFields, cboFields.SelectedIndex)) & ",'mm')"
			Case 2
				tmpCategory1 = "Format$(" & object_1.FieldName(VB6.GetItemData(cboFields, cboFields.SelectedIndex)) & ",'mmdd')"
			Case 3
				tmpCategory1 = "Format$(" & object_1.FieldName(VB6.GetItemData(cboFields, cboFields.SelectedIndex)) & ",'yyyymmdd')"
		End Select

		' Uses the list position, not the item data, so it relies on the mode 1 order. Positions 0
		' to 4 are the symbols themselves, position 5 (code 6) becomes "<>" and position 6 (code
		' 7) becomes between.
		Select Case cboLogic.SelectedIndex
			Case 0, 1, 2, 3, 4
				tmpCategory2 = cboLogic.Text
			Case 5
				tmpCategory2 = "<>"
			Case 6
        tmpCategory2 = " between "
    End Select

    ' For between, txtFind holds both bounds split by "//". "3//7" with the month part gives
    ' "...between '03' and '07'", and text without "//" has no second element to read.
    Dim tmpField = Split(txtFind.Text, "//")

    Select Case cboType.SelectedIndex
      Case 0
        ' Doubling single quotes keeps the typed text inside one quoted literal.
        tmpCategory1 = tmpCategory1 & tmpCategory2 & "'" & Replace(tmpField(0), "'", "''") & "'"
      Case 1
        tmpCategory1 = tmpCategory1 & tmpCategory2 & "'" & VB6.Format(Val(tmpField(0)), "00") & "'"
      Case 2
        ' CDate raises an exception when the text is not a date.
        tmpCategory1 = tmpCategory1 & tmpCategory2 & "'" & VB6.Format(CDate(tmpField(0)), "mmdd") & "'"
      Case 3
        tmpCategory1 = tmpCategory1 & tmpCategory2 & "'" & VB6.Format(CDate(tmpField(0)), "yyyymmdd") & "'"
    End Select

		If tmpCategory2 = " between " Then
			Select Case cboType.SelectedIndex
				Case 0
          tmpCategory1 = tmpCategory1 & " and '" & Replace(tmpField(1), "'", "''") & "'"
				Case 1
          tmpCategory1 = tmpCategory1 & " and '" & VB6.Format(Val(tmpField(1)), "00") & "'"
				Case 2
          tmpCategory1 = tmpCategory1 & " and '" & VB6.Format(CDate(tmpField(1)), "mmdd") & "'"
				Case 3
          tmpCategory1 = tmpCategory1 & " and '" & VB6.Format(CDate(tmpField(1)), "yyyymmdd") & "'"
			End Select
		End If

		method_13 = tmpCategory1
	End Function

	Private Function DoMailGroupQuery() As String
		Dim tmpQuery As String
    Dim tmpBuff As String
    Dim tmpObj As Object
    Dim recID As String

		' Unchecked means direct children only, and the Tag value is used even when it is 0.
		' Checked with a positive Tag covers every level below the group. Checked with Tag 0 or
		' less returns "", which means no group filter.
		If chkGroup.CheckState = System.Windows.Forms.CheckState.Unchecked Then
			tmpQuery = "Parent=" & txtGroup.Tag
		ElseIf txtGroup.Tag > 0 Then
      ' 找出其下所有階層
      tmpObj = Class5.dbmail_0
      Class5.GetCategoryIds(tmpObj, CInt(txtGroup.Tag), recID)
      Class5.dbmail_0 = tmpObj
      tmpQuery = "Parent in (" & recID & ")"
		Else '全部
			Return ""
		End If

		tmpBuff = Class5.dbmail_0.Query("select ROWID from main where " & tmpQuery)

		' Query returns the ROWIDs separated by null characters, so "5", null, "9" becomes
		' "'5','9'", ready for an IN list.
		DoMailGroupQuery = "'" & Replace(tmpBuff, vbNullChar, "','") & "'"
	End Function

	''' <summary>
	''' Maps an index from 0 to 11 to MMDD start and end strings that match the 'mmdd' format used
	''' in method_13. Any other index leaves both ByRef arguments unchanged.
	''' </summary>
	Private Sub method_19(ByVal TmpNum As Short, ByRef TmpSDate As String, ByRef TmpEDate As String)
		'公曆日12/23
		'農曆月28/30
		Select Case TmpNum
			Case 0 '牡羊 0321-0420
				TmpSDate = "0321"
				TmpEDate = "0420"
			Case 1 '金牛 0421-0521
				TmpSDate = "0421"
				TmpEDate = "0521"
			Case 2 '雙子 0522-0621
				TmpSDate = "0522"
				TmpEDate = "0621"
			Case 3 '巨蟹 0622-0722
				TmpSDate = "0622"
				TmpEDate = "0722"
			Case 4 '獅子 0723-0823
				TmpSDate = "0723"
				TmpEDate = "0823"
			Case 5 '處女 0824-0923
				TmpSDate = "0824"
				TmpEDate = "0923"
			Case 6 '天秤 0924-1023
				TmpSDate = "0924"
				TmpEDate = "1023"
			Case 7 '天蠍 1024-1122
				TmpSDate = "1024"
				TmpEDate = "1122"
			Case 8 '射手 1123-1221
				TmpSDate = "1123"
				TmpEDate = "1221"
			' The only pair whose start sorts after its end, because its range crosses the year
			' boundary.
			Case 9 '摩羯 1222-0120
				TmpSDate = "1222"
				TmpEDate = "0120"
			Case 10 '寶瓶 0121-0219
				TmpSDate = "0121"
				TmpEDate = "0219"
			Case 11 '雙魚 0220-0320
				TmpSDate = "0220"
				TmpEDate = "0320"
		End Select
	End Sub
End Class
End Namespace
