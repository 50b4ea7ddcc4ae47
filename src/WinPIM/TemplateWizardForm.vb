' Runs a two-step wizard that exports selected settings to an XML template file or imports them
' back. The settings covered are contact groups, contact custom fields, categories for contacts,
' calendar and tasks, calendar and task styles, and note groups. On the first Next press, export
' fills ItemsList with eight fixed rows, while import lets the user pick a file and lists one row
' per known section found in it. The second press writes or reads the checked sections and then
' closes the form. The step is tracked by cmdNext's caption, and the chosen import file is kept in
' strFileName_Template between the two presses.
Imports System.Xml
Imports WinPIM

Namespace WinPIM
Public Class TemplateWizardForm
    ''' <summary>
    ''' Set when the user picks a file in step one of import; vbuf_ShowImportItems parses it to
    ''' build the list, and vbuf_ImportTemplate loads the same path again on the second press.
    ''' </summary>
    Dim strFileName_Template As String
    Private Sub TemplateWizardForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub TemplateWizardForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        AppState.MhtBuilder.ResourceLoadFormStrings(Me)
    End Sub

    Private Sub cmdNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNext.Click
        If cmdNext.Text = SR(21329) Then
            If ExportOption.Checked Then
                'Export template
                Dim dlgSave As New SaveFileDialog
                Dim blnSuccess As DialogResult

                dlgSave.Filter = "*.xml|*.xml"
                ' If the save dialog is cancelled nothing is written, and the wizard stays on the
                ' item list so the user can press Next again.
                blnSuccess = dlgSave.ShowDialog
                If blnSuccess = DialogResult.OK Then
                    '導出設定
                    vbuf_ExportTemplate(dlgSave.FileName)
                End If
            End If
            ' Uses the file chosen in step one, together with the check states the user left on
            ' the rows that vbuf_ShowImportItems added.
            If ImportOption.Checked Then
                'Import template
                Call vbuf_ImportTemplate()
            End If
        Else
            '顯示匯出項目
            If ExportOption.Checked Then
                ' Export rows are added by position 0–7, and vbuf_ExportTemplate reads them back
                ' by the same indexes.
                Call vbuf_ShowExportItems()
                InfoLabel.Text = SR(50605)
            End If
            If ImportOption.Checked Then
                '選取匯入檔案
                Dim dlgOpen As New OpenFileDialog
                Dim blnSuccess As DialogResult

                dlgOpen.Filter = "*.xml|*.xml"
                blnSuccess = dlgOpen.ShowDialog
                If blnSuccess = DialogResult.OK Then
                    strFileName_Template = dlgOpen.FileName
                    ' A failed database connection, an unparsable file, a missing root element or
                    ' a file with no known sections all end here; the Return leaves the caption
                    ' and panels unchanged, so the wizard stays on step one.
                    If Not vbuf_ShowImportItems() Then
                        MsgBox(SR(21331), MsgBoxStyle.Information)
                        Return
                    End If
                    InfoLabel.Text = SR(50606)
                Else
                    ' Cancelling the open dialog returns before the caption and panel switch,
                    ' keeping the first step on screen.
                    Return
                End If
            End If

            cmdNext.Text = SR(21329)
            cmdBack.Enabled = True
        End If

        ' Reached after step two (unless the form was closed) and after a successful step one, so
        ' the item list is shown in both cases.
        StartPanel.Visible = False
        TreePanel.Visible = True
    End Sub
    ''' <summary>
    ''' Walks the root's children in file order and applies each section whose list row, found by
    ''' the element-name key set in vbuf_ShowImportItems, is checked. Element names that match no
    ''' case are ignored. After all sections are applied it shows a message and closes the form.
    ''' </summary>
    Private Sub vbuf_ImportTemplate()
        'Import setting
        Dim xmlDoc As New XmlDocument
        Dim xmlNodes As XmlNodeList
        Dim xmlNode As XmlNode
        ' With no resolver, external resources referenced by the file are not fetched while it
        ' loads.
        xmlDoc.XmlResolver = Nothing
        xmlDoc.Load(strFileName_Template)
        ' Selects the root element named WinPIM_Template and takes its direct children as the list
        ' of sections.
        xmlNodes = xmlDoc.SelectSingleNode("WinPIM_Template").ChildNodes

        For Each xmlNode In xmlNodes
            Select Case xmlNode.Name
                Case "Contacts_Group" '通訊錄的通訊錄分組設定
                    If ItemsList.Items.Item(xmlNode.Name).Checked Then
                        Call vbuf_InContact_Group(xmlNode.InnerText)
                    End If
                Case "Contacts_Fields"
                    If ItemsList.Items.Item(xmlNode.Name).Checked Then
                        Call vbuf_InContact_Fields(xmlNode)
                    End If
                Case "Contacts_Categories"
                    If ItemsList.Items.Item(xmlNode.Name).Checked Then
                        Contact.AddCategories(xmlNode.InnerText)
                    End If
                Case "Calendar_Style"
                    If ItemsList.Items.Item(xmlNode.Name).Checked Then
                        Call vbuf_InCalendar_Style(xmlNode)
                    End If
                Case "Calendar_Categories"
                    If ItemsList.Items.Item(xmlNode.Name).Checked Then
                        Calendar.AddCategories(xmlNode.InnerText)
                    End If
                Case "Task_Style"
                    If ItemsList.Items.Item(xmlNode.Name).Checked Then
                        Call vbuf_InTask_Style(xmlNode)
                    End If
                Case "Task_Categories"
                    If ItemsList.Items.Item(xmlNode.Name).Checked Then
                        CalTodo.AddCategories(xmlNode.InnerText)
                    End If
                Case "Note_Group"
                    If ItemsList.Items.Item(xmlNode.Name).Checked Then
                        Call vbuf_InNote_Group(xmlNode.InnerText)
                    End If
            End Select
        Next
        xmlDoc.Clone()
        MsgBox(SR(30153), MsgBoxStyle.Information)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Each child is expected to be named Style_N. Substring(6) strips "Style_", and the rest
    ''' converts implicitly to the style number, so "Style_12" gives 12. Known children are stored
    ''' under the same prefixes vbuf_Calendar_Style reads: BackColor goes to T_12, ForeColor to
    ''' FT_12, Icon to IT_12, Name to NT_12 and PreTag to PT_12. Unknown child names are skipped.
    ''' </summary>
    Private Sub vbuf_InCalendar_Style(ByVal p_xmlNode As XmlNode)
        Dim xmlNodes As XmlNodeList = p_xmlNode.ChildNodes
        Dim xmlNode As XmlNode
        Dim xmlElement As XmlElement
        Dim xmlNodes_inStyle As XmlNodeList
        Dim xmlNode_inStyle As XmlNode
        Dim strID As String
        Dim intStyleNum As Integer

        For Each xmlNode In xmlNodes
            xmlElement = xmlNode

            intStyleNum = xmlNode.Name.Substring(6)
            xmlNodes_inStyle = xmlElement.ChildNodes

            For Each xmlNode_inStyle In xmlNodes_inStyle
                strID = ""
                Select Case xmlNode_inStyle.Name
                    Case "BackColor"
                        strID = "T_"
                    Case "ForeColor"
                        strID = "FT_"
                    Case "Icon"
                        strID = "IT_"
                    Case "Name"
                        strID = "NT_"
                    Case "PreTag"
                        strID = "PT_"
                End Select
                If strID = "" Then
                    Continue For
                Else
                    AppState.SetSetting("Calendar", strID & intStyleNum, xmlNode_inStyle.InnerText)
                End If
            Next
        Next


    End Sub
    ''' <summary>
    ''' Same layout as the calendar import, but only BackColor, ForeColor and Name are stored in the
    ''' Task section, matching what vbuf_Task_Style writes; any other child element is skipped.
    ''' </summary>
    Private Sub vbuf_InTask_Style(ByVal p_xmlNode As XmlNode)
        Dim xmlNodes As XmlNodeList = p_xmlNode.ChildNodes
        Dim xmlNode As XmlNode
        Dim xmlElement As XmlElement
        Dim xmlNodes_inStyle As XmlNodeList
        Dim xmlNode_inStyle As XmlNode
        Dim strID As String
        Dim intStyleNum As Integer

        For Each xmlNode In xmlNodes
            xmlElement = xmlNode
            intStyleNum = xmlNode.Name.Substring(6)
            xmlNodes_inStyle = xmlElement.ChildNodes
            For Each xmlNode_inStyle In xmlNodes_inStyle
                strID = ""
                Select Case xmlNode_inStyle.Name
                    Case "BackColor"
                        strID = "T_"
                    Case "ForeColor"
                        strID = "FT_"
                    Case "Name"
                        strID = "NT_"
                End Select
                If strID = "" Then
                    Continue For
                Else
                    AppState.SetSetting("Task", strID & intStyleNum, xmlNode_inStyle.InnerText)
                End If
            Next
        Next
    End Sub
    ''' <summary>
    ''' Elements not named CUSTOMFIELD_* (PAGER, HOBBY and so on) are stored as-is under their own
    ''' name in the Fields section. For CUSTOMFIELD_n, the Type attribute goes to Type_n, the Name
    ''' child is stored under the element's own name, and the Values child goes to Items_n. After
    ''' all elements are stored, Contact.GetFieldCaption is called once.
    ''' </summary>
    Private Sub vbuf_InContact_Fields(ByVal p_xmlNode As XmlNode)
        Dim xmlNodes As XmlNodeList = p_xmlNode.ChildNodes
        Dim xmlNode As XmlNode
        Dim xmlElement As XmlElement
        Dim xmlNodes_inStyle As XmlNodeList
        Dim xmlNode_inStyle As XmlNode
        Dim shtID As Short

        For Each xmlNode In xmlNodes
            xmlElement = xmlNode
            If Not xmlElement.Name Like "CUSTOMFIELD_*" Then
                AppState.SetSetting("Fields", xmlElement.Name, xmlElement.InnerText)
                Continue For
            End If
            ' "CUSTOMFIELD_" is 12 characters long, so Substring(12) leaves the number;
            ' "CUSTOMFIELD_7" yields 7.
            shtID = xmlElement.Name.Substring(12)
            AppState.SetSetting("Fields", "Type_" & shtID, xmlElement.GetAttribute("Type"))
            xmlNodes_inStyle = xmlElement.ChildNodes
            For Each xmlNode_inStyle In xmlNodes_inStyle
                ' Only children named Name or Values are stored; any other child passes through
                ' both empty branches.
                If xmlNode_inStyle.Name <> "Name" Then

                Else
                    AppState.SetSetting("Fields", xmlElement.Name, xmlNode_inStyle.InnerText)
                End If
                If xmlNode_inStyle.Name <> "Values" Then

                Else
                    AppState.SetSetting("Fields", "Items_" & shtID, Replace(xmlNode_inStyle.InnerText, "\,", vbTab))
                End If
            Next
        Next

        Contact.GetFieldCaption()
    End Sub
    ''' <summary>
    ''' The group text holds entries separated by "\,". Each entry is a path, then ";;", then data,
    ''' and "; ;" inside the data becomes a tab. The path is padded to start and end with a
    ''' backslash, so "Work;;a; ;b" is passed as path "\Work\" with data a, tab, b.
    ''' </summary>
    Private Sub vbuf_InContact_Group(ByVal p_strGroupText As String)
        Dim strContactGroup() As String
        Dim intLoopA As Integer
        Dim strTemp() As String

        ' An empty section imports nothing.
        If p_strGroupText = "" Then Exit Sub
        strContactGroup = Split(p_strGroupText, "\,")

        For intLoopA = 0 To strContactGroup.Length - 1
            strTemp = Split(strContactGroup(intLoopA), ";;")

            ' An entry without ";;" gets a second element (Nothing) so strTemp(1) can be indexed
            ' below.
            If strTemp.Length < 2 Then ReDim Preserve strTemp(1)

            ' Empty entries, such as the one produced by a trailing separator, are skipped.
            If strTemp(0) = "" Then Continue For

            If strTemp(0).Substring(strTemp(0).Length - 1, 1) <> "\" Then 'If last char is NOT "\"
                strTemp(0) = strTemp(0) & "\"
            End If

            If strTemp(0).Substring(0, 1) <> "\" Then 'If first char is NOT "\"
                strTemp(0) = "\" & strTemp(0)
            End If
            strTemp(1) = Replace(strTemp(1), "; ;", vbTab)

            Contact.Group2Pointer(strTemp(0), strTemp(1))
        Next
    End Sub
    ''' <summary>
    ''' Same "\," splitting and backslash padding as the contact groups, but each entry is only a
    ''' path, with no data part: "Ideas" becomes "\Ideas\".
    ''' </summary>
    Private Sub vbuf_InNote_Group(ByVal p_strGroupText As String)
        Dim strTemp() As String
        Dim intLoopA As Integer

        If p_strGroupText = "" Then Exit Sub

        strTemp = Split(p_strGroupText, "\,")

        For intLoopA = 0 To strTemp.Length - 1
            If strTemp(intLoopA) = "" Then Continue For

            If strTemp(intLoopA).Substring(strTemp(intLoopA).Length - 1, 1) <> "\" Then 'If last char is NOT "\"
                strTemp(intLoopA) = strTemp(intLoopA) & "\"
            End If

            If strTemp(intLoopA).Substring(0, 1) <> "\" Then 'If first char is NOT "\"
                strTemp(intLoopA) = "\" & strTemp(intLoopA)
            End If

            Note.Group2Pointer(strTemp(intLoopA))
        Next

    End Sub
    ''' <summary>
    ''' Writes the WinPIM_Template root element with one child element per checked export row. Rows
    ''' are read by index 0–7, and the order of case 0 through case 7 matches the captions SR(50607)
    ''' to SR(50614) used in vbuf_ShowExportItems and vbuf_ShowImportItems. The element names match
    ''' the ones vbuf_ImportTemplate dispatches on.
    ''' </summary>
    Private Sub vbuf_ExportTemplate(ByVal p_strFileName As String)
        ' Passing Nothing as the encoding makes the writer use UTF-8 without an encoding attribute
        ' in the declaration.
        Dim xmlWriter As XmlTextWriter = New XmlTextWriter(p_strFileName, Nothing)

        xmlWriter.Formatting = System.Xml.Formatting.Indented

        xmlWriter.WriteStartDocument()
        xmlWriter.WriteStartElement("WinPIM_Template")
        For intLoop1 As Integer = 0 To 7
            ' Rows the user unchecked produce no element, so import later lists only the sections
            ' that are present.
            If Not ItemsList.Items.Item(intLoop1).Checked Then Continue For
            Select Case intLoop1
                Case 0
                    '通訊錄---第一個
                    xmlWriter.WriteElementString("Contacts_Group", Contact.GetAllGroups)
                Case 1
                    '通訊錄---第二個
                    xmlWriter.WriteStartElement("Contacts_Fields")
                    Call vbuf_Contact_Fields(xmlWriter)
                    xmlWriter.WriteEndElement()


                Case 2
                    '通訊錄---第三個
                    xmlWriter.WriteElementString("Contacts_Categories", DirectCast(Contact, WinPIM16.DBDirect).Categories)
                Case 3
                    '行事曆---第一個
                    xmlWriter.WriteStartElement("Calendar_Style")
                    Call vbuf_Calendar_Style(xmlWriter)
                    xmlWriter.WriteEndElement()

                Case 4
                    '行事曆---第二個
                    xmlWriter.WriteElementString("Calendar_Categories", DirectCast(Calendar, WinPIM16.DBDirect).Categories)

                Case 5
                    '工作事項---第一個
                    xmlWriter.WriteStartElement("Task_Style")
                    Call vbuf_Task_Style(xmlWriter)
                    xmlWriter.WriteEndElement()
                Case 6
                    '工作事項---第二個
                    xmlWriter.WriteElementString("Task_Categories", DirectCast(CalTodo, WinPIM16.DBDirect).Categories)
                Case 7
                    '記事---第一個
                    xmlWriter.WriteElementString("Note_Group", Note.GetAllGroups)
            End Select
        Next
        ' Closes the root element; the writer must be closed before the confirmation so the file
        ' is complete on disk.
        xmlWriter.WriteEndElement()
        xmlWriter.WriteEndDocument()
        xmlWriter.Close()

        MsgBox(SR(50616), MsgBoxStyle.Information)
        Me.Close()
    End Sub
    ''' <summary>
    ''' Writes styles 0–13 and 16; the Select skips 14 and 15. Every written style gets BackColor
    ''' and ForeColor, and all except 0 and 16 get Icon. Only styles 3–11 get Name and PreTag. Each
    ''' value is read from the saved setting, falling back to the default shown.
    ''' </summary>
    Private Sub vbuf_Calendar_Style(ByVal p_xmlWriter As XmlTextWriter)
        For intStyleNum As Integer = 0 To 16
            Select Case intStyleNum
                Case 0 To 13, 16
                    p_xmlWriter.WriteStartElement("Style_" & intStyleNum)
                    p_xmlWriter.WriteElementString("BackColor", AppState.GetSetting("Calendar", "T_" & intStyleNum, AppState.AppointmentIndex.SystemColorInteger(intStyleNum, False).ToString))
                    p_xmlWriter.WriteElementString("ForeColor", AppState.GetSetting("Calendar", "FT_" & intStyleNum, CStr(&H80000012)))
                    If intStyleNum <> 0 And intStyleNum <> 16 Then
                        Dim shtIcon As Short
                        ' The default icon equals the style number for styles 1 and 2 and is 0
                        ' from style 3 on.
                        If intStyleNum >= 3 Then
                            shtIcon = 0
                        Else
                            shtIcon = CShort(intStyleNum)
                        End If
                        p_xmlWriter.WriteElementString("Icon", AppState.GetSetting("Calendar", "IT_" & intStyleNum, shtIcon.ToString))
                    End If
                    If intStyleNum >= 3 And intStyleNum <= 11 Then
                        ' The default name numbers the styles from 1, so style 3 becomes SR(21254)
                        ' followed by " 1" and style 11 is followed by " 9".
                        p_xmlWriter.WriteElementString("Name", AppState.GetSetting("Calendar", "NT_" & intStyleNum, SR(21254) & " " & (intStyleNum - 2).ToString))
                        p_xmlWriter.WriteElementString("PreTag", AppState.GetSetting("Calendar", "PT_" & intStyleNum, ""))
                    End If
                    p_xmlWriter.WriteEndElement()
            End Select

        Next
    End Sub
    ''' <summary>
    ''' Writes task styles 1–11. Name is written only from style 3 on, with the same default
    ''' numbering as the calendar, so style 3 gets " 1". ForeColor defaults come from aryTaskFore;
    ''' slots 7–11 are left at 0, so styles 7–11 default to "0".
    ''' </summary>
    Private Sub vbuf_Task_Style(ByVal p_xmlWriter As XmlTextWriter)
        Dim aryTaskFore() As Integer = New Integer(11) {}

        aryTaskFore(0) = &H80000012
        aryTaskFore(1) = RGB(192, 0, 0)
        aryTaskFore(2) = RGB(0, 0, 192)
        aryTaskFore(3) = RGB(0, 192, 0)
        aryTaskFore(4) = RGB(192, 192, 0)
        aryTaskFore(5) = RGB(192, 0, 192)
        aryTaskFore(6) = RGB(0, 192, 192)

        For intLoop1 As Integer = 1 To 11
            p_xmlWriter.WriteStartElement("Style_" & intLoop1)
            If intLoop1 > 2 Then
                p_xmlWriter.WriteElementString("Name", AppState.GetSetting("Task", "NT_" & intLoop1, SR(21254) & " " & (intLoop1 - 2).ToString))
            End If

            p_xmlWriter.WriteElementString("BackColor", AppState.GetSetting("Task", "T_" & intLoop1, CStr(&H80000005)))
            p_xmlWriter.WriteElementString("ForeColor", AppState.GetSetting("Task", "FT_" & intLoop1, aryTaskFore(intLoop1).ToString))
            p_xmlWriter.WriteEndElement()
        Next
    End Sub
    ''' <summary>
    ''' Two parallel 28-slot arrays pair each element name with the key passed to
    ''' Contact.FieldDefineName. Slots 0–19 are CUSTOMFIELD_1 to CUSTOMFIELD_20, which get a Type
    ''' attribute, a Name child and, for type 2, a Values child. Slots 20–27 are fixed fields
    ''' written as plain elements holding their name text.
    ''' </summary>
    Private Sub vbuf_Contact_Fields(ByVal p_xmlWriter As XmlTextWriter)
        Dim aryFieldsKey() As String = New String(27) {}
        Dim aryFieldsValue() As String = New String(27) {}

        For intLoop1 As Integer = 1 To 20
            aryFieldsValue(intLoop1 - 1) = "CUSTOMFIELD_" & intLoop1.ToString
        Next

        aryFieldsKey(0) = CStr(46)
        aryFieldsKey(1) = CStr(33)
        aryFieldsKey(2) = CStr(9)
        aryFieldsKey(3) = CStr(20)
        aryFieldsKey(4) = CStr(47)
        aryFieldsKey(5) = CStr(48)
        aryFieldsKey(6) = CStr(49)



        ' Fills key slots 7–19 with a consecutive run: intLoop1 = 8 gives slot 7 the value "60",
        ' and intLoop1 = 20 gives slot 19 the value "72".
        For intLoop1 As Integer = 8 To 20
            aryFieldsKey(intLoop1 - 1) = (60 + intLoop1 - 8).ToString
        Next

        aryFieldsValue(20) = "PAGER"
        aryFieldsKey(20) = CStr(4)
        aryFieldsValue(21) = "HOBBY"
        aryFieldsKey(21) = CStr(1)
        aryFieldsValue(22) = "GOODAT"
        aryFieldsKey(22) = CStr(2)
        aryFieldsValue(23) = "NICKNAME"
        aryFieldsKey(23) = CStr(3)
        aryFieldsValue(24) = "DEPARTMENT"
        aryFieldsKey(24) = CStr(31)
        aryFieldsValue(25) = "OFFICE"
        aryFieldsKey(25) = CStr(32)
        aryFieldsValue(26) = "JOB"
        aryFieldsKey(26) = CStr(34)
        aryFieldsValue(27) = "ICQ"
        aryFieldsKey(27) = CStr(6)

        For intLoop1 As Integer = 0 To 19
            p_xmlWriter.WriteStartElement(aryFieldsValue(intLoop1))
            ' Settings are numbered from 1, so slot 0 reads Type_1, matching CUSTOMFIELD_1.
            p_xmlWriter.WriteAttributeString("Type", AppState.GetSetting("Fields", "Type_" & (intLoop1 + 1), CStr(0)))
            p_xmlWriter.WriteElementString("Name", Contact.FieldDefineName(CShort(aryFieldsKey(intLoop1))))
            If AppState.GetSetting("Fields", "Type_" & (intLoop1 + 1), CStr(0)) = 2 Then
                p_xmlWriter.WriteElementString("Values", Replace(AppState.GetSetting("Fields", "Items_" & (intLoop1 + 1), ""), vbTab, "\,"))
            End If
            p_xmlWriter.WriteEndElement()
        Next

        For intLoop1 As Integer = 20 To 27
            p_xmlWriter.WriteElementString(aryFieldsValue(intLoop1), Contact.FieldDefineName(CShort(aryFieldsKey(intLoop1))))
        Next
    End Sub
    ''' <summary>
    ''' Connects to the database, then parses the chosen file. Each recognised section becomes one
    ''' row keyed by its element name, with image index 0. All rows start checked. Returns False on
    ''' a failed connection, an XmlException, a missing root or when no recognised section is found.
    ''' </summary>
    Private Function vbuf_ShowImportItems() As Boolean
        '顯示匯入選項區
        Dim intLoop1 As Integer

        If Not AppState.ConnectDB_WithData(False, 0) Then Return False
        ' Rows left from an earlier visit are cleared, so the list shows only this file's
        ' sections.
        ItemsList.Items.Clear()
        '載入xml
        Dim xmlDoc As New XmlDocument
        Dim xmlNodes As XmlNodeList
        Dim xmlNode As XmlNode
        Dim xmlRoot As XmlNode
        xmlDoc.XmlResolver = Nothing
        Try
            xmlDoc.Load(strFileName_Template)
        Catch ex As XmlException
            Return False
        End Try
        xmlRoot = xmlDoc.SelectSingleNode("WinPIM_Template")
        If xmlRoot Is Nothing Then Return False
        xmlNodes = xmlRoot.ChildNodes

        '設定顯示項目清單
        For Each xmlNode In xmlNodes
            Select Case xmlNode.Name
                Case "Contacts_Group"
                    ' The key must equal the element name, because vbuf_ImportTemplate finds each
                    ' row by xmlNode.Name.
                    ItemsList.Items.Add(xmlNode.Name, SR(50607), 0)
                Case "Contacts_Fields"
                    ItemsList.Items.Add(xmlNode.Name, SR(50608), 0)
                Case "Contacts_Categories"
                    ItemsList.Items.Add(xmlNode.Name, SR(50609), 0)
                Case "Calendar_Style"
                    ItemsList.Items.Add(xmlNode.Name, SR(50610), 0)
                Case "Calendar_Categories"
                    ItemsList.Items.Add(xmlNode.Name, SR(50611), 0)
                Case "Task_Style"
                    ItemsList.Items.Add(xmlNode.Name, SR(50612), 0)
                Case "Task_Categories"
                    ItemsList.Items.Add(xmlNode.Name, SR(50613), 0)
                Case "Note_Group"
                    ItemsList.Items.Add(xmlNode.Name, SR(50614), 0)
            End Select
        Next
        xmlDoc.Clone()
        If ItemsList.Items.Count() <> 0 Then
            For intLoop1 = 0 To ItemsList.Items.Count - 1
                ItemsList.Items(intLoop1).Checked = True
            Next
            Call LvFocusItem(ItemsList)
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Adds eight unkeyed rows whose captions run from SR(50607) to SR(50614), all checked; their
    ''' positions 0–7 are the indexes vbuf_ExportTemplate tests.
    ''' </summary>
    Private Sub vbuf_ShowExportItems()
        '顯示匯出選項
        Dim intLoop1 As Integer

        ItemsList.Items.Clear()
        '掛載顯示項目清單
        For intLoop1 = 0 To 7
            ItemsList.Items.Add(SR(50607 + intLoop1))
        Next
        For intLoop1 = 0 To 7
            ItemsList.Items(intLoop1).Checked = True
        Next
        Call LvFocusItem(ItemsList)

    End Sub

    ''' <summary>
    ''' Returns to the first step: restoring caption SR(21320) makes the next press run the step-one
    ''' branch again, and Back is disabled because there is no earlier step.
    ''' </summary>
    Private Sub cmdBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBack.Click
        StartPanel.Visible = True
        TreePanel.Visible = False
        cmdNext.Text = SR(21320)
        cmdBack.Enabled = False
    End Sub


End Class
End Namespace
