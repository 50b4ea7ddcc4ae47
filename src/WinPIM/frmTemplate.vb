' Exports selected settings to an XML file with a WinPIM_Template root and imports them back, in
' two steps driven by the Next button. The first click builds a checked list: for export, eight
' fixed entries; for import, one keyed entry per recognised section found in a file the user
' picks. The second click writes or reads only the checked sections. On export, list position 0–7
' picks the section. On import, the list is looked up by section name. The chosen import file is
' held in strfile between the two clicks.
Imports System.Xml


Namespace WinPIM
Public Class frmTemplate
    ''' <summary>
    ''' Set by the open dialog in the first import click and read again by both TreeInitAllPackages
    ''' and Import, so Import must only run after that first click has filled it.
    ''' </summary>
    Dim strfile As String

    Private Sub frmTemplate_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub frmTemplate_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Class5.common_0.ResourceLoadFormStrings(Me)
    End Sub

    ''' <summary>
    ''' Which phase runs depends on the current caption of cmdNext: resource 21329 means the list is
    ''' showing and the chosen action should run; any other caption means the list still has to be
    ''' built.
    ''' </summary>
    Private Sub cmdNext_Click(sender As Object, e As EventArgs) Handles cmdNext.Click
        Dim dlgf As SaveFileDialog
        Dim df As OpenFileDialog

        If cmdNext.Text = ResourceStrings.GetString(21329) Then
            If optExport.Checked Then
                dlgf = New SaveFileDialog
                dlgf.Filter = "*.xml|*.xml"
                If dlgf.ShowDialog = DialogResult.OK Then
                    Export(dlgf.FileName)
                End If
            End If
            If optImport.Checked Then
                Import()
            End If
        Else
            ' The export list has no keys, and Export reads it by position, so its order must stay
            ' the one TreeInitAllPackages_1 builds.
            If optExport.Checked Then
                'Display tree when export
                TreeInitAllPackages_1()
                lblInfo.Text = ResourceStrings.GetString(50605)
            End If
            If optImport.Checked Then
                df = New OpenFileDialog
                df.Filter = "*.xml|*.xml"
                If df.ShowDialog <> DialogResult.OK Then Exit Sub
                strfile = df.FileName
                ' A False result leaves the caption and panels unchanged, so the user stays on the
                ' start page and can pick another file.
                If TreeInitAllPackages() = False Then
                    MsgBox(ResourceStrings.GetString(21331), MsgBoxStyle.Information)
                    Exit Sub
                End If
                lblInfo.Text = ResourceStrings.GetString(50606)
            End If

            ' Switching the caption here is what makes the next click run Export or Import instead
            ' of rebuilding the list.
            cmdNext.Text = ResourceStrings.GetString(21329)
            cmdBack.Enabled = True
        End If
        ' Runs after both phases; when the save dialog is cancelled in the second phase, the list
        ' panel simply stays shown.
        PanelStart.Visible = False
        PanelTree.Visible = True
    End Sub

    ''' <summary>
    ''' Reloads the file chosen in the first phase and passes each known section of the root to its
    ''' importer, then closes the form.
    ''' </summary>
    Private Sub Import()
        Dim xmldoc As New XmlDocument
        Dim node As XmlNode
        Dim elemNode As XmlElement
        Dim xmllist As XmlNodeList

        'To open an xml file, the following step should be done 
        xmldoc.XmlResolver = Nothing
        xmldoc.Load(strfile)
        ' The root is not checked here because TreeInitAllPackages already rejected this file if
        ' WinPIM_Template was missing.
        xmllist = xmldoc.SelectSingleNode("WinPIM_Template").ChildNodes

        'Add into WinPIM database
        For Each node In xmllist
            ' The checked-state lookups use the section name as the item key, which matches the
            ' keys TreeInitAllPackages gave the list entries for this same file.
            Select Case node.Name
                Case "Contacts_Group"
                    'Import Contacts Group
                    If lvItems.Items("Contacts_Group").Checked Then
                        'import contacts group
                        Contacts_Group_Import(node.InnerText)
                    End If

                Case "Contacts_Fields"
                    Contacts_fields_Import(node)

                Case "Contacts_Categories"
                    If lvItems.Items("Contacts_Categories").Checked Then
                        Class5.dbcontact_0.AddCategories(node.InnerText)
                    End If

                Case "Calendar_Style"
                    Calendar_style_Import(node)

                Case "Calendar_Categories"
                    If lvItems.Items("Calendar_Categories").Checked Then
                        Class5.dbappointment_0.AddCategories(node.InnerText)
                    End If

                Case "Task_Style"
                    Task_Style_Import(node)

                Case "Task_Categories"
                    If lvItems.Items("Task_Categories").Checked Then
                        Class5.dbtask_0.AddCategories(node.InnerText)
                    End If

                Case "Note_Group"
                    'Import Note Group
                    If lvItems.Items("Note_Group").Checked Then
                        Note_Group_Import(node.InnerText)
                    End If
            End Select
        Next node

        ' Clone XmlDoCument
        xmldoc.Clone()
        MsgBox(ResourceStrings.GetString(30153), MsgBoxStyle.Information)
        Me.Close()
    End Sub

    ''' <summary>
    ''' Reads Style_n children and stores each known tag under a key made of a prefix plus n in the
    ''' "Calendar" section, the reverse of WriteCalendar_leg.
    ''' </summary>
    Private Sub Calendar_style_Import(sectionNode As XmlNode)
        Dim xmllist As XmlNodeList
        Dim elemnode As XmlElement
        Dim stylenode As XmlNode
        Dim node As XmlNode
        Dim str1 As String
        Dim style As Integer

        xmllist = sectionNode.ChildNodes
        For Each stylenode In xmllist
            elemnode = stylenode
            ' "Style_" is six characters, so "Style_12" gives 12; a child whose name does not
            ' follow that pattern makes CInt throw.
            style = CInt(stylenode.Name.Substring(6))

            ' The outer For Each keeps enumerating the collection it started with, so reusing
            ' xmllist for the child list does not disturb it.
            xmllist = elemnode.ChildNodes
            For Each node In xmllist
                str1 = ""
                Select Case node.Name
                    Case "BackColor"
                        str1 = "T_"
                    Case "ForeColor"
                        str1 = "FT_"
                    Case "Icon"
                        str1 = "IT_"
                    Case "Name"
                        str1 = "NT_"
                    Case "PreTag"
                        str1 = "PT_"
                End Select

                ' Tags outside the five known ones get no prefix and are skipped without writing
                ' anything.
                If str1 = "" Then
                    GoTo goon
                End If
                ' For example, a ForeColor child of Style_5 is stored under "FT_5" with the
                ' element text as its value.
                Class5.smethod_87("Calendar", str1 & style, node.InnerText)
goon:
            Next node
        Next stylenode
    End Sub

    ''' <summary>
    ''' Same pattern as Calendar_style_Import for the "Task" section, but only BackColor, ForeColor
    ''' and Name are recognised, matching what WriteTask_leg writes.
    ''' </summary>
    Private Sub Task_Style_Import(sectionNode As XmlNode)
        Dim xmllist As XmlNodeList
        Dim elemnode As XmlElement
        Dim stylenode As XmlNode
        Dim node As XmlNode
        Dim str1 As String
        Dim style As Integer

        xmllist = sectionNode.ChildNodes
        For Each stylenode In xmllist
            elemnode = stylenode
            style = CInt(stylenode.Name.Substring(6))

            xmllist = elemnode.ChildNodes
            For Each node In xmllist
                str1 = ""
                Select Case node.Name
                    Case "BackColor"
                        str1 = "T_"
                    Case "ForeColor"
                        str1 = "FT_"
                    Case "Name"
                        str1 = "NT_"
                End Select

                If str1 = "" Then
                    GoTo goon
                End If

                Class5.smethod_87("Task", str1 & style, node.InnerText)
goon:
            Next node
        Next stylenode

    End Sub

    ''' <summary>
    ''' Stores the contact field definitions written by WriteContacts_Fields into the "Fields"
    ''' section, then calls GetFieldCaption once after all of them are stored.
    ''' </summary>
    Private Sub Contacts_fields_Import(sectionNode As XmlNode)
        Dim xmllist As XmlNodeList
        Dim elemnode As XmlElement
        Dim fieldnode As XmlNode
        Dim node As XmlNode
        Dim index As Short

        xmllist = sectionNode.ChildNodes
        For Each fieldnode In xmllist
            elemnode = fieldnode
            Select Case True
                ' Plain elements such as PAGER or HOBBY are stored under their own element name
                ' with their text.
                Case Not (elemnode.Name Like "CUSTOMFIELD_*")
                    Class5.smethod_87("Fields", elemnode.Name, elemnode.InnerText)
                Case True
                    ' "CUSTOMFIELD_" is twelve characters, so "CUSTOMFIELD_7" gives 7, and its
                    ' values go to Type_7, CUSTOMFIELD_7 and Items_7.
                    index = CShort(elemnode.Name.Substring(12))
                    Class5.smethod_87("Fields", "Type_" & index, elemnode.GetAttribute("Type"))
                    xmllist = elemnode.ChildNodes
                    For Each node In xmllist
                        If node.Name = "Name" Then
                            Class5.smethod_87("Fields", elemnode.Name, node.InnerText)
                        End If
                        If node.Name = "Values" Then
                            ' Export turned tab separators into "\,", so this restores the
                            ' tab-separated list before storing it.
                            Class5.smethod_87("Fields", "Items_" & index, Replace(node.InnerText, "\,", Chr(9)))
                        End If
                    Next node
                Case Else
            End Select
        Next fieldnode
        Class5.dbcontact_0.GetFieldCaption()

    End Sub

    ''' <summary>
    ''' The text is a "\,"-separated list of entries, each "path;;second part"; every non-empty path
    ''' is passed with its second part to Group2Pointer.
    ''' </summary>
    Private Sub Contacts_Group_Import(strgroup As String)
        Dim istr1 As String
        Dim string_array1 As String()
        Dim string_array2() As String
        Dim istr2, istr3 As Integer

        If strgroup = "" Then Exit Sub
        string_array1 = Split(strgroup, "\,")

        For istr2 = 0 To string_array1.Length - 1
            string_array2 = Split(string_array1(istr2), ";;")
            ' An entry without ";;" yields one element, so the array is grown to two before index
            ' 1 is read.
            If string_array2.Length < 2 Then
                ReDim Preserve string_array2(1)
            End If
            If string_array2(0) = "" Then Continue For

            ' Paths are normalised to start and end with a backslash, so "Work" becomes "\Work\";
            ' a path that is already "\Work\" stays as it is.
            If string_array2(0).Substring(string_array2(0).Length - 1, 1) <> "\" Then
                string_array2(0) = string_array2(0) & "\"
            End If
            If string_array2(0).Substring(0, 1) <> "\" Then
                string_array2(0) = "\" & string_array2(0)
            End If
            ' Occurrences of "; ;" in the second part become tab characters before they are handed
            ' on.
            string_array2(1) = Replace(string_array2(1), "; ;", Chr(9))
            Class5.dbcontact_0.Group2Pointer(string_array2(0), string_array2(1))
        Next istr2
    End Sub

    ''' <summary>
    ''' Like Contacts_Group_Import, but each "\,"-separated entry is only a path, normalised to
    ''' "\path\" and passed alone to Group2Pointer.
    ''' </summary>
    Private Sub Note_Group_Import(strgroup As String)
        Dim istr1 As String
        Dim string_array1 As String()
        Dim istr2, istr3 As Integer


        If strgroup = "" Then Exit Sub
        string_array1 = Split(strgroup, "\,")

        For istr2 = 0 To string_array1.Length - 1
            If string_array1(istr2) = "" Then Continue For
            If string_array1(istr2).Substring(string_array1(istr2).Length - 1, 1) <> "\" Then
                string_array1(istr2) = string_array1(istr2) & "\"
            End If
            If string_array1(istr2).Substring(0, 1) <> "\" Then
                string_array1(istr2) = "\" & string_array1(istr2)
            End If

            Class5.dbnote_0.Group2Pointer(string_array1(istr2))
        Next istr2
    End Sub


    ''' <summary>
    ''' Writes the root element, then one element for each checked list position, then closes the
    ''' writer and the form.
    ''' </summary>
    Private Sub Export(ByVal file As String)
        Dim writer As XmlTextWriter
        Dim i As Integer

        ' Passing Nothing as the encoding lets XmlTextWriter use its default encoding; the file is
        ' overwritten if it exists.
        writer = New XmlTextWriter(file, Nothing)
        writer.Formatting = Formatting.Indented
        writer.WriteStartDocument()

        ' Write the child elements associated with a parent element '
        writer.WriteStartElement("WinPIM_Template")

        ' Position i must match the order of TreeInitAllPackages_1: 0 contact groups, 1 contact
        ' fields, 2 contact categories, 3 calendar styles, 4 calendar categories, 5 task styles, 6
        ' task categories, 7 note groups.
        For i = 0 To 7
            If lvItems.Items(i).Checked = False Then Continue For
            Select Case i
                Case 0
                    writer.WriteElementString("Contacts_Group", Class5.dbcontact_0.GetAllGroups())
                Case 1
                    writer.WriteStartElement("Contacts_Fields")
                    WriteContacts_Fields(writer)
                    writer.WriteEndElement()
                Case 2
                    writer.WriteElementString("Contacts_Categories", Class5.dbcontact_0.Categories)
                Case 3
                    writer.WriteStartElement("Calendar_Style")
                    WriteCalendar_leg(writer)
                    writer.WriteEndElement()
                Case 4
                    writer.WriteElementString("Calendar_Categories", Class5.dbappointment_0.Categories)
                Case 5
                    writer.WriteStartElement("Task_Style")
                    WriteTask_leg(writer)
                    writer.WriteEndElement()
                Case 6
                    writer.WriteElementString("Task_Categories", Class5.dbtask_0.Categories)
                Case 7
                    writer.WriteElementString("Note_Group", Class5.dbnote_0.GetAllGroups())
            End Select
        Next

        writer.WriteEndElement()
        writer.WriteEndDocument()
        writer.Close()
        MsgBox(ResourceStrings.GetString(50616), MsgBoxStyle.Information)
        Me.Close()
    End Sub

    ''' <summary>
    ''' For each calendar style, writes the stored value, or the default passed as the third
    ''' argument, under the same keys that Calendar_style_Import reads back.
    ''' </summary>
    Private Sub WriteCalendar_leg(ByVal xmlWriter As XmlTextWriter)
        Dim style As Integer
        Dim int1 As Short

        For style = 0 To 16
            Select Case style
                ' Styles 14 and 15 fall through the Select and are not written.
                Case 0 To 13, 16
                    xmlWriter.WriteStartElement("Style_" & style)
                    xmlWriter.WriteElementString("BackColor", Class5.smethod_86("Calendar", "T_" & style, System.Drawing.ColorTranslator.ToOle(Class5.dbappointment_0.GetColorHSL(style, False)).ToString()))
                    xmlWriter.WriteElementString("ForeColor", Class5.smethod_86("Calendar", "FT_" & style, -2147483630))
                    ' Icon is written for styles 1 to 13 only; its default is the style number for
                    ' styles 1 and 2 and 0 for the rest.
                    If style <> 0 And style <> 16 Then
                        If style < 3 Then int1 = CShort(style) Else int1 = 0
                        xmlWriter.WriteElementString("Icon", Class5.smethod_86("Calendar", "IT_" & style, int1))
                    End If
                    If style >= 3 And style <= 11 Then
                        ' The default name is resource 21254 followed by the style minus two, so
                        ' style 3 defaults to that text followed by " 1".
                        xmlWriter.WriteElementString("Name", Class5.smethod_86("Calendar", "NT_" & style, ResourceStrings.GetString(21254) & " " & (style - 2)))
                        xmlWriter.WriteElementString("PreTag", Class5.smethod_86("Calendar", "PT_" & style, ""))
                    End If
                    xmlWriter.WriteEndElement()
            End Select
        Next style
    End Sub

    ''' <summary>
    ''' Writes task styles 1 to 11 with Name, BackColor and ForeColor, the three tags
    ''' Task_Style_Import reads back.
    ''' </summary>
    Private Sub WriteTask_leg(ByVal xmlWriter As XmlTextWriter)
        Dim aint(11) As Integer
        Dim defnum As Integer

        aint(0) = -2147483630
        aint(1) = RGB(192, 0, 0)
        aint(2) = RGB(0, 0, 192)
        aint(3) = RGB(0, 192, 0)
        aint(4) = RGB(192, 192, 0)
        aint(5) = RGB(192, 0, 192)
        aint(6) = RGB(0, 192, 192)

        ' Only aint(1) to aint(6) are set, so styles 7 to 11 get 0 as their default foreground.
        For defnum = 1 To 11
            xmlWriter.WriteStartElement("Style_" & defnum)
            If defnum > 2 Then
                ' Styles 1 and 2 get no Name element; style 3 defaults to resource 21254 followed
                ' by " 1".
                xmlWriter.WriteElementString("Name", Class5.smethod_86("Task", "NT_" & defnum, ResourceStrings.GetString(21254) & " " & (defnum - 2)))
            End If
            xmlWriter.WriteElementString("BackColor", Class5.smethod_86("Task", "T_" & defnum, -2147483643))
            xmlWriter.WriteElementString("ForeColor", Class5.smethod_86("Task", "FT_" & defnum, aint(defnum)))
            xmlWriter.WriteEndElement()
        Next defnum
    End Sub

    ''' <summary>
    ''' Pairs element names in acustomfield with the field ids in astrindex that FieldDefineName
    ''' takes. The first 20 become CUSTOMFIELD_n elements with a type, a name and an optional values
    ''' list. The last 8 become plain named elements.
    ''' </summary>
    Private Sub WriteContacts_Fields(ByVal xmlWriter As XmlTextWriter)
        Dim astrindex(27) As String
        Dim acustomfield(27) As String
        Dim index As Integer

        For index = 1 To 20
            acustomfield(index - 1) = "CUSTOMFIELD_" & index
        Next index

        ' These are fields name that do not need to define, 
        ' but they need exported acording to the original version.

        astrindex(0) = CStr(46)
        astrindex(1) = CStr(33)
        astrindex(2) = CStr(9)
        astrindex(3) = CStr(20)
        astrindex(4) = CStr(47)
        astrindex(5) = CStr(48)
        astrindex(6) = CStr(49)
        ' Fills positions 7 to 19 with ids 60 to 72; for example, index 8 puts "60" at
        ' astrindex(7) and index 20 puts "72" at astrindex(19).
        For index = 8 To 20
            astrindex(index - 1) = CStr(60 + index - 8)
        Next index
        acustomfield(20) = "PAGER"
        astrindex(20) = CStr(4)
        acustomfield(21) = "HOBBY"
        astrindex(21) = CStr(1)
        acustomfield(22) = "GOODAT"
        astrindex(22) = CStr(2)
        acustomfield(23) = "NICKNAME"
        astrindex(23) = CStr(3)
        acustomfield(24) = "DEPARTMENT"
        astrindex(24) = CStr(31)
        acustomfield(25) = "OFFICE"
        astrindex(25) = CStr(32)
        acustomfield(26) = "JOB"
        astrindex(26) = CStr(34)
        acustomfield(27) = "ICQ"
        astrindex(27) = CStr(6)

        For index = 0 To 19
            xmlWriter.WriteStartElement(acustomfield(index))
            ' In VB, + binds tighter than &, so this is "Type_" & (index + 1); index 0 reads
            ' Type_1, matching the CUSTOMFIELD_1 element.
            xmlWriter.WriteAttributeString("Type", Class5.smethod_86("Fields", "Type_" & index + 1, 0))
            xmlWriter.WriteElementString("Name", Class5.dbcontact_0.FieldDefineName(astrindex(index)))

            ' A "Values" list is written only for fields whose stored type is 2. The type and list of
            ' CUSTOMFIELD_n are stored under Type_n and Items_n.
            If Class5.smethod_86("Fields", "Type_" & index + 1, 0) = 2 Then
                xmlWriter.WriteElementString("Values", Replace(Class5.smethod_86("Fields", "Items_" & index + 1, ""), Chr(9), "\,"))
            End If
            xmlWriter.WriteEndElement()
        Next index
        ' These eight fields carry only their defined name as element text, which
        ' Contacts_fields_Import stores under the element name itself.
        For index = 20 To 27
            xmlWriter.WriteElementString(acustomfield(index), Class5.dbcontact_0.FieldDefineName(astrindex(index)))
        Next index
    End Sub


    ''' <summary>
    ''' Validates the chosen import file and lists the sections it contains. Returns False if the
    ''' check at the top fails, the XML is malformed, the root is missing or no known section is
    ''' found.
    ''' </summary>
    Private Function TreeInitAllPackages() As Boolean
        Dim xmldoc As New XmlDocument
        Dim node As XmlNode
        Dim elemNode As XmlElement
        Dim xmllist As XmlNodeList
        Dim index As Integer

        ' Import writes through the database objects, so a user who may not change the data gets
        ' a message and no list.
        If Class5.smethod_56(False, 0) = False Then Return False

        lvItems.Items.Clear()

        ' With no resolver, Load does not fetch external DTDs or entities that the file refers to.
        xmldoc.XmlResolver = Nothing
        Try
            xmldoc.Load(strfile)
        Catch ex As XmlException
            Return False
        End Try
        ' Returning early avoids reading ChildNodes from a missing root on the next line.
        If xmldoc.SelectSingleNode("WinPIM_Template") Is Nothing Then Return False
        xmllist = xmldoc.SelectSingleNode("WinPIM_Template").ChildNodes

        For Each node In xmllist
            Select Case node.Name
                Case "Contacts_Group"
                    ' The section name is used as the item key so that Import can look up each
                    ' item's checked state by name; unknown sections get no item.
                    lvItems.Items.Add(node.Name, ResourceStrings.GetString(50607), 0)
                Case "Contacts_Fields"
                    lvItems.Items.Add(node.Name, ResourceStrings.GetString(50608), 0)
                Case "Contacts_Categories"
                    lvItems.Items.Add(node.Name, ResourceStrings.GetString(50609), 0)
                Case "Calendar_Style"
                    lvItems.Items.Add(node.Name, ResourceStrings.GetString(50610), 0)
                Case "Calendar_Categories"
                    lvItems.Items.Add(node.Name, ResourceStrings.GetString(50611), 0)
                Case "Task_Style"
                    lvItems.Items.Add(node.Name, ResourceStrings.GetString(50612), 0)
                Case "Task_Categories"
                    lvItems.Items.Add(node.Name, ResourceStrings.GetString(50613), 0)
                Case "Note_Group"
                    lvItems.Items.Add(node.Name, ResourceStrings.GetString(50614), 0)
            End Select
        Next node
        'Clone XmlDoCument
        xmldoc.Clone()

        ' An empty list means nothing could be imported, which the caller reports with message
        ' 21331.
        If lvItems.Items.Count = 0 Then
            Return False
        Else
            For index = 0 To lvItems.Items.Count - 1
                lvItems.Items(index).Checked = True
            Next index

            Class5.FitColumns(lvItems)

            Return True
        End If
    End Function

    ''' <summary>
    ''' Builds the export list from resources 50607 to 50614 in the order Export expects, with every
    ''' entry checked.
    ''' </summary>
    Private Sub TreeInitAllPackages_1()
        Dim index As Integer

        lvItems.Items.Clear()
        For index = 0 To 7
            lvItems.Items.Add(ResourceStrings.GetString(50607 + index))
        Next index

        For index = 0 To 7
            lvItems.Items(index).Checked = True
        Next index

        Class5.FitColumns(lvItems)
    End Sub

    ''' <summary>
    ''' Restores the start page and the first caption, so the next Next click builds the list again
    ''' instead of running the action.
    ''' </summary>
    Private Sub cmdBack_Click(sender As Object, e As EventArgs) Handles cmdBack.Click
        PanelStart.Visible = True
        PanelTree.Visible = False
        cmdNext.Text = ResourceStrings.GetString(21320)
        cmdBack.Enabled = False
    End Sub
End Class
End Namespace
