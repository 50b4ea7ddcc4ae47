' Drives the main form's contact context menu and the actions it launches. When the menu opens,
' each item is shown, hidden, enabled or captioned from the fields of the record held by
' Class5.dbcontact_0 and from the Class5 feature flags. Clicks then read those same fields to
' dial, fax, mail, browse, send an SMS or build linked records. SMS recipients travel as one
' comma-separated string of "Name<number>" entries, which sendtoSMSmessager hands to dbsms or to
' an external program. Class5.CurrentView picks the branch in several methods, and StripCount
' removes " (n)" counts from tree captions before they are shown or passed on.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Namespace WinPIM
Partial Friend Class frmMain
	Inherits Divelements.SandRibbon.RibbonForm
	Implements IMessageFilter
	
	''' <summary>
	''' Opens an appointment (iType 1), task (2) or note (3) window linked to the chosen contacts;
	''' any other iType, or an empty selection, does nothing.
	''' </summary>
	Private Sub CreateDbinfo(ByVal iType As Short)
		
		Dim sList As String
		Dim sUIDs As String
		Dim i As Short
		Dim nRowID As Integer
		
		' View 7 has a single row id in int_14; other views collect every selected list item whose
		' Tag is empty.
		If Class5.CurrentView = 7 Then
			sList = CStr(int_14)
		Else
			For i = 0 To Class5.gclass0_0.Items.Count - 1
				If Class5.gclass0_0.Items(i).Tag = "" And Class5.gclass0_0.Items(i).Selected Then
					Call Class5.ParseItemId(Class5.gclass0_0.Items(i).Name, nRowID)
					Call Class5.AppendDelimited(sList, CStr(nRowID), ",", False)
				End If
			Next
		End If
		
		If sList <> "" Then
			' A row list of "3,7" becomes "IN ('3','7')". The null-separated UIDs are then
			' rejoined with commas for the new window.
			sUIDs = Class5.dbcontact_0.Query("select UID from main where ROWID in ('" & Replace(sList, ",", "','") & "')")
			sUIDs = Replace(sUIDs, vbNullChar, ",")
			Select Case iType
				Case 1
					Class5.dbappointment_0.NewWindow(Today, sUIDs, Date.MinValue, Date.MinValue, "", "", "", False)
				Case 2
					Class5.dbtask_0.NewWindow(sUIDs, "", "", 0, "", #12:00:00 PM#, False)
				Case 3
					Class5.dbnote_0.NewWindow(1, Nothing, sUIDs, "", False)
			End Select
		End If
		
	End Sub
	
	Private Sub mCreateTask_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mCreateTask.Click ' -- Create DbInfo 3.3
		CreateDbinfo(2)
	End Sub
	
	Private Sub ContactItemMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContactItemMenu.Opening
		
		Dim bAccess As Boolean
		
		' Menu captions are loaded from resources only while mContactOpen's caption is numeric.
		If IsNumeric(mContactOpen.Text) Then
			Call Class5.common_0.ResourceLoadMenuStrings(CType(ContactItemMenu, Object))
		End If
		
		' -- contact merge
		Call ModuleMenuEnable(mTemplateMerge)
		
		' bAccess is passed through all seven dial items and ends True if any of their fields is
		' non-empty. The separator also needs bool_8 or bool_12, the same test ContactInfoEnable
		' applies to each dial item.
		Call ContactInfoEnable(mDialSP, 10429, bAccess) ' -- bizphone
		Call ContactInfoEnable(mDialSP2, 10429, bAccess) ' -- bizphone
		Call ContactInfoEnable(mDialHP, 10429, bAccess) ' -- homephone
		Call ContactInfoEnable(mDialHP2, 10429, bAccess) ' -- homephone
		Call ContactInfoEnable(mDialMP, 10429, bAccess) ' -- mobile phone
		Call ContactInfoEnable(mDialMP2, 10429, bAccess) ' -- mobile phone
		Call ContactInfoEnable(mDialBP, 10429, bAccess)
		mDialSep.Visible = bAccess And (Class5.bool_8 Or Class5.bool_12)
		' Reset so the fax separator reflects only the two fax fields.
		bAccess = False
		Call ContactInfoEnable(mFaxS, 10430, bAccess)
		Call ContactInfoEnable(mFaxH, 10430, bAccess)
		mFaxSep.Visible = bAccess And (Class5.bool_9 Or Class5.bool_12)
		
		mMailMerge.Visible = Class5.bWordInstalled Or Class5.bool_12
		mSMSSep.Visible = Class5.bool_10 Or Class5.bool_12
		mSMSSelect.Visible = Class5.bool_10 Or Class5.bool_12
		
		' bAccess is reset and passed by reference to IsEmptyAddress for each address. Whatever it
		' holds afterwards decides the map separator.
		bAccess = False
		mMapHome.Text = ResourceStrings.FormatString(10488, ResourceStrings.GetString(30069), "", "")
		mMapHome.Visible = Not Class5.dbcontact_0.IsEmptyAddress(11, bAccess)
		mMapCompany.Text = ResourceStrings.FormatString(10488, ResourceStrings.GetString(30068), "", "")
		mMapCompany.Visible = Not Class5.dbcontact_0.IsEmptyAddress(23, bAccess)
		mMapOther.Text = ResourceStrings.FormatString(10488, ResourceStrings.GetString(30103), "", "")
		mMapOther.Visible = Not Class5.dbcontact_0.IsEmptyAddress(55, bAccess)
		mMapSep.Visible = bAccess
		
		' Integer lengths are Or-ed with Booleans (True is -1). A business phone of "123" with an
		' empty mobile and both flags off gives 3 Or 0 Or 0 = 3, which is nonzero and so visible.
		mGSMMsg.Visible = (Len(Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_BizPhone)) Or Len(Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_MobilePhone)) Or (Class5.bool_10 Or Class5.bool_12))
		
		mMailEmpty.Enabled = Len(Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_EMail1Address))
		mMailModule.Enabled = Len(Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_EMail1Address))
		mWWWPersonal.Visible = Len(Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_WebPage))
		mWWWS.Visible = Len(Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_CompWebPage))
		mWebSep.Visible = Len(Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_WebPage)) Or Len(Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_CompWebPage))
		' And works here because True is -1, all bits set. An IM address of length 5 with either
		' flag on gives 5 And -1 = 5, which is visible. With both flags off the result is 0, which
		' hides the item.
		mSendIM.Visible = Len(Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_IMAddress)) And (Class5.bool_11 Or Class5.bool_12)
		
		If Len(Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_EMail1Address)) Then Call ModuleMenuLoad(mMailModule)
		' Cut, copy, move and shortcut apply only to views numbered below 7.
		mContactCut.Visible = (Class5.CurrentView < 7)
		mContactCopy.Visible = (Class5.CurrentView < 7)
		mContactMove.Visible = (Class5.CurrentView < 7)
		mContactShortcut.Visible = (Class5.CurrentView < 7)
		mContactClipSep.Visible = (Class5.CurrentView < 7)
		
	End Sub
	
	''' <summary>
	''' AMenu's Tag holds the contact field index shown by the item. The dial click handlers read
	''' the same Tag to get the number.
	''' </summary>
	Private Sub ContactInfoEnable(ByVal AMenu As System.Object, ByVal nMLSkey As Integer, Optional ByRef bAccess As Boolean = False)
		
		Dim iField As Short
		Dim LateBindStrings As Object
		
		LateBindStrings = AMenu
		
		iField = LateBindStrings.Tag
		' bAccess is only ever raised to True here, so across successive calls it records whether
		' any field seen so far was non-empty, regardless of the flag checks below.
		If bAccess = False Then bAccess = Not (Class5.dbcontact_0.GetField(iField) = "")
		LateBindStrings.Visible = Not (Class5.dbcontact_0.GetField(iField) = "")
		' Key 10429 items need bool_8 or bool_12, and key 10430 items need bool_9 or bool_12.
		' Otherwise they stay hidden even when the field has a value.
		If nMLSkey = 10429 And Not (Class5.bool_8 Or Class5.bool_12) Then LateBindStrings.Visible = False
		If nMLSkey = 10430 And Not (Class5.bool_9 Or Class5.bool_12) Then LateBindStrings.Visible = False
		' The caption joins the formatted field name with the field's value, for example "<label>:
		' 555 1234".
		LateBindStrings.Text = ResourceStrings.FormatString(nMLSkey, Class5.dbcontact_0.FieldDefineName(iField), "", "") & ": " & Class5.dbcontact_0.GetField(iField)
		
		LateBindStrings = Nothing
		
	End Sub
	
	' -- direct dialing
	Private Sub mDialSP_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mDialSP.Click
		' -- business phone direct dialing
		WinPIM15.cModem.DialPhone(Class5.dbcontact_0.GetField(sender.Tag), Class5.dbcontact_0.GetPointer)
	End Sub
	''' <summary>
	''' Each dial handler reads the number from the field index stored in its item's Tag and passes
	''' the current record pointer along.
	''' </summary>
	Private Sub mDialSP2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mDialSP2.Click
		' -- business phone2 direct dialing
		WinPIM15.cModem.DialPhone(Class5.dbcontact_0.GetField(sender.Tag), Class5.dbcontact_0.GetPointer)
	End Sub
	
	Private Sub mDialHP_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mDialHP.Click
		' -- home phone direct dialing
		WinPIM15.cModem.DialPhone(Class5.dbcontact_0.GetField(sender.Tag), Class5.dbcontact_0.GetPointer)
	End Sub
	Private Sub mDialHP2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mDialHP2.Click
		' -- home phone direct dialing
		WinPIM15.cModem.DialPhone(Class5.dbcontact_0.GetField(sender.Tag), Class5.dbcontact_0.GetPointer)
	End Sub
	
	Private Sub mDialMP_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mDialMP.Click
		' -- mobile phone direct dialing
		WinPIM15.cModem.DialPhone(Class5.dbcontact_0.GetField(sender.Tag), Class5.dbcontact_0.GetPointer)
	End Sub
	Private Sub mDialMP2_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mDialMP2.Click
		' -- mobile phone direct dialing
		WinPIM15.cModem.DialPhone(Class5.dbcontact_0.GetField(sender.Tag), Class5.dbcontact_0.GetPointer)
	End Sub
	
	''' <summary>
	''' mDialBP is captioned and flagged under key 10429 like the other dial items in
	''' ContactItemMenu_Opening.
	''' </summary>
	Private Sub mDialBP_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mDialBP.Click
		' -- business fax direct dialing
		WinPIM15.cModem.DialPhone(Class5.dbcontact_0.GetField(sender.Tag), Class5.dbcontact_0.GetPointer)
	End Sub
	
	''' <summary>
	''' Both fax items read the number through the field index in their Tag.
	''' </summary>
	Private Sub mFaxS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mFaxS.Click
		Call StartFax(Class5.dbcontact_0.GetField(sender.Tag))
	End Sub
	
	Private Sub mFaxH_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mFaxH.Click
		Call StartFax(Class5.dbcontact_0.GetField(sender.Tag))
	End Sub
	
	Private Sub mGSMMsg_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mGSMMsg.Click
		SMSsendContact()
	End Sub
	
	Private Sub mSMSSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mSMSSelect.Click ' -- BatchSMS() 3.3
		BatchSMS()
	End Sub
	
	''' <summary>
	''' With both phones set, the result is "Ann&lt;111&gt;,Ann&lt;222&gt;". With neither set,
	''' sNumbers stays empty and is passed on as such.
	''' </summary>
	Public Sub SMSsendContact() ' -- # moved to frmmain from frmfinder v. 3.3
		
		Dim sTo As String
		Dim sNumbers As String
		sTo = Class5.contactModule.ComposeDisplayName(Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_FullName), Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_Company))
		
		If Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_BizPhone) <> "" Then sNumbers = sTo & "<" & Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_BizPhone) & ">"
		If Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_MobilePhone) <> "" Then
			If sNumbers <> "" Then sNumbers = sNumbers & ","
			sNumbers = sNumbers & sTo & "<" & Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_MobilePhone) & ">"
		End If
		
		' -- added for option to include both numbers vs. single number from contact record
		Call sendtoSMSmessager(sNumbers)
		
	End Sub
	
	Private Sub sendtoSMSmessager(ByVal sNumbers As String)
		
		Dim sCMD As String
		
		' The external program is started only when NewSMS returns Nothing.
		If Class5.dbsms.NewSMS(sNumbers, False) IsNot Nothing Then Exit Sub
		
		' Switches are separated by tabs: -f takes the stored Sync_Net_User setting, -u takes
		' string_4, -p takes the decoded Sync_Net_PWD setting and -d takes the recipient list.
		sCMD = "-f" & Class5.smethod_86("Setting", "Sync_Net_User", "") & vbTab & "-u" & Class5.string_4 & vbTab & "-p" & Class5.StringDecode(Class5.smethod_86("Setting", "Sync_Net_PWD", "")) & vbTab & "-d" & sNumbers
		' Spaces are replaced by "&nbsp" so values keep together on the Shell command line; the
		' arguments themselves are split by tabs.
		sCMD = Replace(sCMD, " ", "&nbsp")
		' Nothing happens if the program is not present in the folder held by string_29.
		If Class5.FileExists(Class5.string_29 & "smsmsger15.exe") Then Call Shell(Class5.string_29 & "smsmsger15.exe " & sCMD, AppWinStyle.NormalFocus)
		
	End Sub
	
	''' <summary>
	''' Builds one recipient list from the mobile numbers of every selected row, taken from the
	''' finder's report list in report mode or from the main list view otherwise.
	''' </summary>
	Public Sub BatchSMS()
		
		Dim slist As ListView
		Dim sReturn As String
		Dim sSQL As String
		Dim q As String
		Dim asplit() As String
		Dim i As Short
		
		If Class5.ReportMode Then
			slist = frmFinder.lvReport
		Else
			slist = lvListView
		End If
		
		sReturn = Class5.GetSelectedIds(slist)
		If sReturn <> "" Then
			sReturn = "'" & Replace(sReturn, ",", "','") & "'"
			' The query result separates records with null characters; each record's fields are
			' split on Chr(1) by CheckOneSMSnumber.
			sSQL = Class5.dbcontact_0.Query("select FullName,CompanyName,MobileTelephoneNumber,MobileTelephone2Number from main where ROWID in (" & sReturn & ")")
			If sSQL <> "" Then
				asplit = Split(sSQL, vbNullChar)
				For i = 0 To UBound(asplit)
					CheckOneSMSnumber(asplit(i), q)
				Next
			End If
		End If
		
		' This runs even when no rows were selected, in which case q is empty.
		sendtoSMSmessager(q)
		
	End Sub
	
	''' <summary>
	''' sRecord is expected to hold at least four Chr(1)-separated fields: name, company, mobile and
	''' mobile 2. Numbers already in sList are skipped.
	''' </summary>
	Private Sub CheckOneSMSnumber(ByVal sRecord As String, ByRef sList As String)
		
		Dim aTemp() As String
		Dim sTo As String
		
		If sRecord = "" Then Exit Sub
		aTemp = Split(sRecord, Chr(1))
		
		' -- name, or company if the name is empty
		If aTemp(0) = "" Then
			sTo = aTemp(1)
		Else
			sTo = aTemp(0)
		End If
		
		If aTemp(2) = "" Then ' -- mobile phone
		ElseIf InStr(sList, "<" & aTemp(2) & ">") = 0 Then ' -- mobile phone not yet in dialing list
			If sList <> "" Then sList = sList & ","
			sList = sList & sTo & "<" & aTemp(2) & ">"
		End If
		
		If aTemp(3) = "" Then ' -- mobile phone 2
		Else ' -- mobile phone 2
			' Duplicates are found by searching for the bracketed number among the entries already
			' listed.
			If InStr(sList, "<" & aTemp(3) & ">") Then Exit Sub ' -- mobile phone 2 already in dialing list
			If sList <> "" Then sList = sList & ","
			' If sList is "A<111>" and the record's numbers are 111 and 222, only "B<222>" is
			' added, giving "A<111>,B<222>".
			sList = sList & sTo & "<" & aTemp(3) & ">"
		End If
		
	End Sub
	
	
	Private Sub mMailEmpty_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mMailEmpty.Click
		' The address is passed in "Name <address>" form with mode 1.
		Call Class5.smethod_17(Class5.dbcontact_0.MailName & " <" & Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_EMail1Address) & ">", 1)
	End Sub
	
	Private Sub mMailSelect_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mMailSelect.Click
		' -- Single To list.
		TempMailList(False)
	End Sub
	
	Private Sub mMailModuleNew_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mMailModuleNew.Click
		Call Class5.dbmail_0.ModuleManagement()
	End Sub
	
	' -- Copy Internet address to Clipboard.
	Private Sub mCopyMail_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mCopyMail.Click
		CopyMailToClipboard()
	End Sub
	
	Private Sub mWWWS_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mWWWS.Click
		' -- company web home page
		StartWWW((Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_CompWebPage)))
	End Sub
	
	Private Sub mWWWPersonal_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mWWWPersonal.Click
		' -- personal web home page
		StartWWW((Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_WebPage)))
	End Sub
	
	Private Sub mSendIM_Click(ByVal sender As Object, ByVal e As EventArgs) Handles mSendIM.Click
		' The IM address is appended as the uin value of a protocol URL and passed with mode 0.
		Call Class5.smethod_17("tencent://message/?uin=" & Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_IMAddress), 0)
	End Sub
	
	Private Sub StartWWW(ByVal sURL As String)
		
		If sURL <> "" Then
			sURL = If(InStr(sURL, "://"), sURL, "http://" & sURL)
			Call Class5.smethod_17(sURL, 2)
		End If
		
	End Sub
	
	''' <summary>
	''' Refreshes the unread and total counts of the selected group through method_104. Because of
	''' On Error Resume Next, any failing statement is silently skipped.
	''' </summary>
	Private Sub UpdateGroupStatus()
		
		On Error Resume Next
		
		Dim nUnread As Integer
		Dim nTotal As Integer
		
		Select Case Class5.CurrentView
			Case 11
				' In view 11, only nodes named "C_*" have counts. Any other node shows an
				' information box with its text and version details instead.
				If tvInfo.SelectedNode.Name Like "C_*" Then
				Else
					MsgBox(ResourceStrings.GetString(30116) & ResourceStrings.GetString(30194) & vbCrLf & vbCrLf & ResourceStrings.FormatString(30195, ResourceStrings.GetString(30200), "", "") & tvInfo.SelectedNode.Text & vbCrLf & ResourceStrings.GetString(30197) & Class5.dbnote_0.GetInfo("WinPIMInfo", "Version", ""), MsgBoxStyle.Information)
					Exit Sub
				End If
				With tvInfo.SelectedNode
					If .Tag <> "" Then
						If IsNumeric(.Tag) Then
							Class5.dbnote_0.GetGroupInfo(CInt(.Tag), nTotal, nUnread, .Tag <> 1)
							' Group tag 1 is queried with a false flag and always reported with
							' zero unread.
							If .Tag = 1 Then nUnread = 0
							method_104(CInt(.Tag), StripCount(.Text), StripCount(.FullPath), nUnread, nTotal, False)
						End If
					End If
				End With
			Case Else
				With tvTreeView.SelectedNode
					If .Tag <> "" Then
						If IsNumeric(.Tag) Then
							Class5.dbcontact_0.GetGroupInfo(CInt(.Tag), nTotal, nUnread, .Tag <> 1)
							If .Tag = 1 Then nUnread = 0
							method_104(CInt(.Tag), StripCount(.Text), StripCount(.FullPath), nUnread, nTotal, False)
						End If
					End If
				End With
		End Select
		
	End Sub
	
	''' <summary>
	''' Removes a trailing " (number)" from each backslash-separated segment. "Contacts (12)\Work
	''' (3)" becomes "Contacts\Work", while "Notes (old)" stays as it is.
	''' </summary>
	Private Function StripCount(ByVal sPath As String) As String
		
		Dim aSplit() As String
		Dim i As Short
		Dim iPos As Short
		
		aSplit = Split(sPath, "\")
		For i = 0 To aSplit.Length - 1
			iPos = InStrRev(aSplit(i), " (")
			If iPos <> 0 Then
				If Strings.Right(aSplit(i), 1) = ")" Then
					' For "Work (3)", InStrRev returns 5, so Substring(6, 8 - 5 - 2) yields "3",
					' and Substring(0, 4) keeps "Work".
					If IsNumeric(aSplit(i).Substring(iPos + 1, aSplit(i).Length - iPos - 2)) Then
						aSplit(i) = aSplit(i).Substring(0, iPos - 1)
					End If
				End If
			End If
		Next
		
		Return Join(aSplit, "\")
		
	End Function
	
	Private Sub ShowFinder()
		
		Dim oNode As TreeNode
		
		With frmFinder
			.Show()
			' The finder tab follows the view: 7 selects tab 1, 9 selects 2, 11 selects 3, 13
			' selects 4 and any other view selects 0.
			Select Case Class5.CurrentView
				Case 7
					.TabStrip.SelectedIndex = 1
				Case 9
					.TabStrip.SelectedIndex = 2
				Case 11
					.TabStrip.SelectedIndex = 3
					' A non-numeric tag or the "search" node falls back to a resource caption with
					' group tag 0.
					If Not (IsNumeric(tvInfo.SelectedNode.Tag) And Not (tvInfo.SelectedNode.Name = "search")) Then
						.txtGroup.Text = ResourceStrings.GetString(30089)
						.txtGroup.Tag = 0
					Else
						.txtGroup.Text = StripCount(tvInfo.SelectedNode.FullPath)
						.txtGroup.Tag = tvInfo.SelectedNode.Tag
					End If
				Case 13
					.TabStrip.SelectedIndex = 4
					If tvMail.SelectedNode.Name = "search" Then
						.txtGroup.Text = ResourceStrings.GetString(10414)
						.txtGroup.Tag = Nothing
					Else
						' The node name is appended only when the group text has no backslash yet.
						If InStr(.txtGroup.Text, "\") Then
						Else
							.txtGroup.Text = .txtGroup.Text & "\" & StripCount(tvMail.SelectedNode.Text)
						End If
						.txtGroup.Tag = tvMail.SelectedNode.Tag
					End If
				Case Else
					.TabStrip.SelectedIndex = 0
					oNode = GetTreeViewSelectNode(Nothing)
					' The Recent and search pseudo-nodes are replaced by the first node named
					' "C_0" found anywhere in tvTreeView.
					If oNode.Name = "Recent" Or oNode.Name = "search" Then
						oNode = tvTreeView.Nodes.Find("C_0", True)(0)
					End If
					.txtGroup.Text = StripCount(oNode.FullPath)
					.txtGroup.Tag = oNode.Tag
			End Select
			.txtFind.Focus()
			' Text from textBox_0 is carried into the finder only when that box's Tag is
			' non-empty.
			If Class5.textBox_0.Tag <> "" Then .txtFind.Text = Class5.textBox_0.Text
		End With
		
	End Sub
	
End Class
End Namespace
