' Drives the finder form's item context menu, its list tooltip and a few form-level hooks. When
' ContactItemMenu opens, the selected TabStrip index decides which entries show. On tab 0, the
' record dbcontact_0 currently holds decides which dial, mail, web, IM and map entries are
' enabled. The click handlers then read fields from that same dbcontact_0 record, so they act on
' whatever contact it points at when clicked. The cTT tooltip maps the list row under a stored
' point back to a contact, appointment, task or note and asks the matching module for the tip
' text, while the remaining handlers forward to methods or forms defined elsewhere.
Option Compare Text
Option Explicit On

Imports System.ComponentModel
Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmFinder

    Inherits System.Windows.Forms.Form
#Region "系统生成代码"


    ''' <summary>
    ''' Shared by mTemplateEdit_Click, which sets its filter and starting folder again on every use
    ''' before showing it.
    ''' </summary>
    Friend WithEvents OpenFileDialog_0 As System.Windows.Forms.OpenFileDialog


#End Region
#Region "常用变量"
    Private short_1 As Short
    ''' <summary>
    ''' int_1 and int_2 are the point handed to lvReport.HitTest when the tooltip pops up, so by
    ''' then they must hold a position in the list view's client coordinates.
    ''' </summary>
    Private int_1, int_2 As Integer
#End Region

    Private Sub ContactItemMenu_Opening(sender As Object, e As CancelEventArgs) Handles ContactItemMenu.Opening
        ' Captions are loaded through common_0 only while mMailMerge's text is numeric; once it
        ' holds non-numeric text, later openings skip the load.
        If IsNumeric(mMailMerge.Text) Then Call common_0.ResourceLoadMenuStrings(ContactItemMenu)

        ' These three entries show only on tab 0, and on that tab mMailMerge's visibility is
        ' computed again further down from bWordInstalled and bool_12.
        mMailMerge.Visible = TabStrip.SelectedIndex = 0
        mAction.Visible = TabStrip.SelectedIndex = 0
        mLine.Visible = TabStrip.SelectedIndex = 0

        ' Index 5 hides the open and change entries with their separators. Open is also disabled
        ' when nothing is focused or when the focused row's image key is Folder, which is compared
        ' case-insensitively under Option Compare Text.
        mOpen.Visible = Not TabStrip.SelectedIndex = 5
        mOpen.Enabled = lvReport.FocusedItem IsNot Nothing AndAlso Not lvReport.FocusedItem.ImageKey = "Folder"
        mOpenSep.Visible = Not TabStrip.SelectedIndex = 5
        mChange.Visible = Not TabStrip.SelectedIndex = 5
        mChangeSep.Visible = Not TabStrip.SelectedIndex = 5


        ' Everything in this block reads the record dbcontact_0 currently holds, so it must
        ' already point at the contact the menu was opened for.
        If TabStrip.SelectedIndex = 0 Then
            Call ModuleMenuEnable(mTemplateMerge) : Call ModuleMenuLoad(mMailModule)

            Call method_3(mDialSP, 10429)
            Call method_3(mDialSP2, 10429)
            Call method_3(mDialHP, 10429)
            Call method_3(mDialHP2, 10429)
            Call method_3(mDialMP, 10429)
            Call method_3(mDialMP2, 10429)
            Call method_3(mDialBP, 10429)

            Call method_3(mFaxS, 10430)
            Call method_3(mFaxH, 10430)

            ' Each group shows when its own flag is set or when bool_12 is set, so bool_12 alone
            ' makes every group visible.
            mMailMerge.Visible = bWordInstalled Or bool_12
            mDialSep.Visible = bool_8 Or bool_12
            mFaxSep.Visible = bool_9 Or bool_12
            mSMSSep.Visible = bool_10 Or bool_12
            mGSMMsg.Visible = bool_10 Or bool_12
            mSMSSelect.Visible = bool_10 Or bool_12
            mQQSep.Visible = bool_11 Or bool_12
            mSendIM.Visible = bool_11 Or bool_12


            ' Each map entry is hidden when the address block starting at the given field is
            ' empty. That start field is also the fourth OpenMap argument in the matching click
            ' handler: home uses fields 11 to 15, company 23 to 27 and other 55 to 59.
            mMapHome.Text = ResourceStrings.FormatString(10488, ResourceStrings.GetString(30069))
            mMapHome.Visible = Not dbcontact_0.IsEmptyAddress(11)
            mMapCompany.Text = ResourceStrings.FormatString(10488, ResourceStrings.GetString(30068))
            mMapCompany.Visible = Not dbcontact_0.IsEmptyAddress(23)
            mMapOther.Text = ResourceStrings.FormatString(10488, ResourceStrings.GetString(30103))
            mMapOther.Visible = Not dbcontact_0.IsEmptyAddress(55)

            ' The two mobile fields are joined before the length test, so SMS stays enabled if
            ' either one is non-empty, and only both empty gives length 0.
            mGSMMsg.Enabled = Len(dbcontact_0.GetField(DBContact.ContactFields.cfMobileTel) & dbcontact_0.GetField(DBContact.ContactFields.cfMobileTel2)) <> 0

            ' Both mail entries depend only on the e-mail field being non-empty.
            mMailEmpty.Enabled = Len(dbcontact_0.GetField(DBContact.ContactFields.cfEMail)) <> 0
            mMailModule.Enabled = Len(dbcontact_0.GetField(DBContact.ContactFields.cfEMail)) <> 0

            mWWWPersonal.Enabled = Len(dbcontact_0.GetField(DBContact.ContactFields.cfURL)) <> 0
            mWWWS.Enabled = Len(dbcontact_0.GetField(DBContact.ContactFields.cfUrlW)) <> 0
            mSendIM.Enabled = Len(dbcontact_0.GetField(DBContact.ContactFields.cfQQId)) <> 0
        End If

    End Sub

    Private Sub mChangeAccess_Click(sender As Object, e As EventArgs) Handles mChangeAccess.Click
        Call method_47()
    End Sub

    Private Sub mChangeCategory_Click(sender As Object, e As EventArgs) Handles mChangeCategory.Click
        Call method_42()
    End Sub

    Private Sub mContactDel_Click(sender As Object, e As EventArgs) Handles mContactDel.Click
        Call method_41()
    End Sub

    Private Sub mSelAll_Click(sender As Object, e As EventArgs) Handles mSelAll.Click
        Call method_51()
    End Sub

    Private Sub mSelInv_Click(sender As Object, e As EventArgs) Handles mSelInv.Click
        Call method_50()
    End Sub


    Private Sub mTemplateNew_Click(sender As Object, e As EventArgs) Handles mTemplateNew.Click
        Call TemplateNew()
    End Sub

    Private Sub mTemplateEdit_Click(sender As Object, e As EventArgs) Handles mTemplateEdit.Click
        OpenFileDialog_0.Filter = "*.dot|*.dot"
        OpenFileDialog_0.InitialDirectory = Class5.DataFolder

        ' Any result other than Cancel, such as OK, opens the chosen .dot file.
        If OpenFileDialog_0.ShowDialog <> DialogResult.Cancel Then
            Call TemplateOpen(OpenFileDialog_0.FileName)
        End If
    End Sub

    Private Sub mDialSP_Click(sender As Object, e As EventArgs) Handles mDialSP.Click
        ' The field number comes from the clicked item's Tag through late binding, so each dial
        ' entry must carry a field index GetField accepts. The seven dial handlers differ only in
        ' which item raises them.
        cModem.DialPhone(dbcontact_0.GetField(sender.Tag), dbcontact_0.GetPointer)
    End Sub

    Private Sub mDialSP2_Click(sender As Object, e As EventArgs) Handles mDialSP2.Click
        cModem.DialPhone(dbcontact_0.GetField(sender.Tag), dbcontact_0.GetPointer)
    End Sub

    Private Sub mDialHP_Click(sender As Object, e As EventArgs) Handles mDialHP.Click
        cModem.DialPhone(dbcontact_0.GetField(sender.Tag), dbcontact_0.GetPointer)
    End Sub

    Private Sub mDialHP2_Click(sender As Object, e As EventArgs) Handles mDialHP2.Click
        cModem.DialPhone(dbcontact_0.GetField(sender.Tag), dbcontact_0.GetPointer)
    End Sub

    Private Sub mDialMP_Click(sender As Object, e As EventArgs) Handles mDialMP.Click
        cModem.DialPhone(dbcontact_0.GetField(sender.Tag), dbcontact_0.GetPointer)
    End Sub

    Private Sub mDialBP_Click(sender As Object, e As EventArgs) Handles mDialBP.Click
        cModem.DialPhone(dbcontact_0.GetField(sender.Tag), dbcontact_0.GetPointer)
    End Sub

    Private Sub mDialMP2_Click(sender As Object, e As EventArgs) Handles mDialMP2.Click
        cModem.DialPhone(dbcontact_0.GetField(sender.Tag), dbcontact_0.GetPointer)
    End Sub

    Private Sub mFaxS_Click(sender As Object, e As EventArgs) Handles mFaxS.Click
        ' As with dialing, the clicked item's Tag picks which number field is faxed.
        Call StartFax(dbcontact_0.GetField(sender.Tag))
    End Sub

    Private Sub mFaxH_Click(sender As Object, e As EventArgs) Handles mFaxH.Click
        Call StartFax(dbcontact_0.GetField(sender.Tag))
    End Sub

    Private Sub mGSMMsg_Click(sender As Object, e As EventArgs) Handles mGSMMsg.Click
        My.Forms.frmMain.SMSsendContact()
    End Sub

    Private Sub mSMSSelect_Click(sender As Object, e As EventArgs) Handles mSMSSelect.Click
        My.Forms.frmMain.BatchSMS()
    End Sub

    Private Sub mMailEmpty_Click(sender As Object, e As EventArgs) Handles mMailEmpty.Click
        ' Joins field 39, a space and the e-mail field wrapped in angle brackets, so a field 39
        ' value of Ann yields text of the form Ann <address>.
        Call smethod_17(dbcontact_0.GetField(39) & " <" & dbcontact_0.GetField(DBContact.ContactFields.cfEMail) & ">", 1)
    End Sub

    Private Sub mMailSelect_Click(sender As Object, e As EventArgs) Handles mMailSelect.Click
        Call TempMailList(False)
    End Sub

    Private Sub mCopyMail_Click(sender As Object, e As EventArgs) Handles mCopyMail.Click
        Call CopyMailToClipboard()
    End Sub

    Private Sub mWWWS_Click(sender As Object, e As EventArgs) Handles mWWWS.Click
        Call smethod_17(dbcontact_0.GetField(DBContact.ContactFields.cfUrlW), 2)
    End Sub

    Private Sub mWWWPersonal_Click(sender As Object, e As EventArgs) Handles mWWWPersonal.Click
        Call smethod_17(dbcontact_0.GetField(DBContact.ContactFields.cfURL), 2)
    End Sub

    Private Sub mSendIM_Click(sender As Object, e As EventArgs) Handles mSendIM.Click
        ' The QQ id field is appended unchanged to the message URI. The opening handler disables
        ' this entry when that field is empty.
        Call smethod_17(("tencent://message/?uin=" & dbcontact_0.GetField(DBContact.ContactFields.cfQQId)), 0)
    End Sub

    Private Sub mMailModuleNew_Click(sender As Object, e As EventArgs) Handles mMailModuleNew.Click
        dbmail_0.ModuleManagement()
    End Sub

    Private Sub frmFinder_HelpRequested(ByVal sender As Object, ByVal e As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Call smethod_15(Me, int_0)
    End Sub

    Private Sub cTT_Popup(sender As Object, e As PopupEventArgs) Handles cTT.Popup

        ' The hit test uses the stored int_1 and int_2 point, not the current mouse position, and
        ' finding no row there cancels the popup.
        Dim oItem As System.Windows.Forms.ListViewItem = lvReport.HitTest(int_1, int_2).Item
        Dim sTips As String
        Dim iPointer As Integer

        If oItem Is Nothing Then
            e.Cancel = True
            Exit Sub
        End If

        ' The tooltip's Tag remembers the last row name, and a popup over the same row returns
        ' without cancelling, which keeps the text already set. Tag is updated before any branch
        ' can cancel, so a repeat over a row whose tip was cancelled also returns early.
        If cTT.Tag <> oItem.Name Then
            cTT.Tag = oItem.Name
            ' iPointer is filled only here, and the Else branch exits, so every later use of it
            ' has been parsed from the row name.
            Class5.ParseItemId(oItem.Name, iPointer)
        Else
            Exit Sub
        End If

        ' Adding 1 maps the zero-based tab index onto the cases: case 1 is tab 0 and cases 6 and 7
        ' are tabs 5 and 6. Tabs 1 to 3 pass the row's Tag as the record key, while tab 0 and tabs
        ' 5 and 6 use iPointer.
        Select Case TabStrip.SelectedIndex + 1


            Case 1
                sTips = dbcontact_0.Tips(iPointer, True, True)
                cTT.ToolTipTitle = oItem.Text
                cTT.SetToolTip(lvReport, sTips)

            Case 2
                ' An empty description cancels the popup instead of showing a blank tip.
                sTips = calendarModule.GetAppointmentDescription(oItem.Tag)
                If sTips = "" Then
                    e.Cancel = True
                    Exit Sub
                Else
                    cTT.ToolTipTitle = ResourceStrings.GetString(30166)
                    cTT.SetToolTip(lvReport, sTips)
                End If

            Case 3
                sTips = taskModule.GetTaskTooltip(oItem.Tag)
                If sTips <> "" Then
                    cTT.ToolTipTitle = taskModule.GetFieldByCol(DBTask.TaskFields.cfTaskSubject)
                    cTT.SetToolTip(lvReport, sTips)

                Else
                    e.Cancel = True
                    Exit Sub
                End If

            Case 4
                ' Unlike appointments and tasks, an empty note tip does not cancel the popup, and
                ' the title is cleared.
                sTips = dbnote_0.Tips(oItem.Tag)
                cTT.ToolTipTitle = ""
                cTT.SetToolTip(lvReport, sTips)

            Case 6, 7
                ' Here the row's Tag identifies which kind of record the row came from, and an
                ' unrecognised kind cancels the popup.
                Select Case oItem.Tag
                    Case 30110
                        sTips = dbcontact_0.Tips(iPointer, True, True)
                        cTT.ToolTipTitle = oItem.Text
                        cTT.SetToolTip(lvReport, sTips)

                    Case 30114
                        sTips = calendarModule.GetAppointmentDescription(iPointer)
                        ' Under Option Compare Text this match ignores case, so a row name
                        ' starting with E or e blanks the tip, and the popup is then cancelled
                        ' below.
                        If oItem.Name Like "E*" Then sTips = ""
                        If sTips <> "" Then
                            cTT.ToolTipTitle = ResourceStrings.GetString(30166)
                            cTT.SetToolTip(lvReport, sTips)
                        Else
                            e.Cancel = True
                            Exit Sub
                        End If
                    Case 30115
                        sTips = taskModule.GetTaskTooltip(iPointer)
                        If sTips <> "" Then
                            cTT.ToolTipTitle = taskModule.GetFieldByCol(DBTask.TaskFields.cfTaskSubject)
                            cTT.SetToolTip(lvReport, sTips)

                        Else
                            e.Cancel = True
                            Exit Sub
                        End If
                    Case 30117
                        sTips = dbnote_0.Tips(iPointer)
                        cTT.ToolTipTitle = ""
                        cTT.SetToolTip(lvReport, sTips)


                    Case Else
                        e.Cancel = True
                        Exit Sub
                End Select

            ' Tab 4 and any index above 6 get no tooltip.
            Case Else
                e.Cancel = True
        End Select

    End Sub

    Private Sub mMapHome_Click(sender As Object, e As EventArgs) Handles mMapHome.Click
        dbcontact_0.OpenMap(dbcontact_0.GetField(15), dbcontact_0.GetField(13), dbcontact_0.GetField(12), dbcontact_0.GetField(11), dbcontact_0.GetField(14))
    End Sub

    ''' <summary>
    ''' Despite its name, this handler runs on mMapCompany's Click and opens the company address
    ''' block.
    ''' </summary>
    Private Sub mMapCompany_DisplayStyleChanged(sender As Object, e As EventArgs) Handles mMapCompany.Click
        dbcontact_0.OpenMap(dbcontact_0.GetField(27), dbcontact_0.GetField(25), dbcontact_0.GetField(24), dbcontact_0.GetField(23), dbcontact_0.GetField(26))
    End Sub

    Private Sub mMapOther_Click(sender As Object, e As EventArgs) Handles mMapOther.Click
        dbcontact_0.OpenMap(dbcontact_0.GetField(59), dbcontact_0.GetField(57), dbcontact_0.GetField(56), dbcontact_0.GetField(55), dbcontact_0.GetField(58))
    End Sub

    Private Sub lvReport_Event_0() Handles lvReport.SelectAllRequested
        ' A select-all requested by the list view itself goes to method_52, not to the method_51
        ' used by the mSelAll menu entry.
        Call method_52()
    End Sub

    Private Sub mExport_Click(sender As Object, e As EventArgs) Handles mExport.Click
        ' Both wizard fields are set before ShowDialog, so they are already in place when the
        ' modal wizard starts.
        frmWizard.short_2 = 0

        frmWizard.short_1 = 0
        frmWizard.ShowDialog()
    End Sub

    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            ' On OS major versions above 5, one extra bit is ORed into ExStyle, while version 5
            ' and lower return the base parameters unchanged. Because this is the CreateParams
            ' override, the style takes effect when the window handle is created.
            If Environment.OSVersion.Version.Major > 5 Then

                Dim cp As CreateParams = MyBase.CreateParams

                cp.ExStyle = cp.ExStyle Or &H2000000
                Return cp
            Else
                Return MyBase.CreateParams
            End If
        End Get
    End Property

    Private Sub mOpen_Click(sender As Object, e As EventArgs) Handles mOpen.Click
        ' Passes the focused row, which the opening handler requires to be present and not a
        ' folder before enabling this entry.
        Call method_38(lvReport.FocusedItem)
    End Sub

    Private Sub DBAppointment_0_DBChange(ByVal iKind As Integer, ByVal sValue As String, ByVal iId As Integer) Handles DBAppointment_0.DBChange
        ' CShort throws an OverflowException when iKind or iId falls outside -32768 to 32767, for
        ' example an id of 40000.
        Call method_30(CShort(iKind), sValue, CShort(iId))
    End Sub

    Private Delegate Sub Delegate10(ByVal iStyle As Short, ByVal iAction As Short, ByVal sList As String)

End Class

End Namespace
