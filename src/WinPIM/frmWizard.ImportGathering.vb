Imports System.IO
Imports Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Friend Class frmWizard
    Inherits System.Windows.Forms.Form

    Private Sub method_20(ByVal sb As System.Text.StringBuilder, ByVal text As String)
        sb.Append(text & vbCrLf)
    End Sub

    Private Sub lsSourceField_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lsSourceField.SelectedIndexChanged
        ' Errors are skipped, for example when nothing is selected or TopItem is Nothing.
        On Error Resume Next
        ' The combo shows the mapping of the selected row. While the list has focus the combo's
        ' own handler leaves the mapping alone.
        cboYS.SelectedIndex = CInt(lsSourceField.SelectedItems(0).Tag)
        ' The combo floats over the second column of the selected row, only while the list or the
        ' combo has focus and the row is inside the visible part of the list.
        If Not (lsSourceField.Focused Or cboYS.Focused) Or lsSourceField.SelectedItems.Count = 0 Then
            cboYS.Visible = False
            Exit Sub
        End If
        If lsSourceField.SelectedItems(0).Index < lsSourceField.TopItem.Index Then
            cboYS.Visible = False
            Exit Sub
        End If
        cboYS.Top = lsSourceField.Top + lsSourceField.SelectedItems(0).Bounds.Top + 2
        cboYS.Visible = cboYS.Top + cboYS.Height <= lsSourceField.Top + lsSourceField.Height
        If cboYS.Visible Then cboYS.BringToFront()
    End Sub

    ''' <summary>
    ''' The content of a note saved as base64 text; a text that is not base64 is kept as it is.
    ''' </summary>
    Private Function decodeMimeAttachment(ByVal strText As String) As String
        Try
            Return System.Text.Encoding.UTF8.GetString(Convert.FromBase64String(strText))
        Catch
            Return strText
        End Try
    End Function

    ''' <summary>A date text with its date separator replaced, e.g. "15/12/2026" gives "15-12-2026".</summary>
    Private Function DateToString(ByVal strDate As String, ByVal strSeparator As String) As String
        Return Replace(strDate, Globalization.DateTimeFormatInfo.CurrentInfo.DateSeparator, strSeparator)
    End Function

    ''' <summary>
    ''' The path of a new file in a folder: the name with the characters a file name may not hold
    ''' replaced, and " (n)" added before the extension while a file of that name exists.
    ''' </summary>
    Private Function FileNameCombine(ByVal strFolder As String, ByVal strName As String) As String
        Dim strExt As String = Path.GetExtension(Class5.smethod_74(strName, "_"))
        Dim strBase As String = Strings.Left(Class5.smethod_74(strName, "_"), Len(Class5.smethod_74(strName, "_")) - Len(strExt))
        Dim strFile As String = Class5.smethod_92(strFolder, strBase & strExt)
        Dim i As Integer
        Do While Class5.FileExists(strFile)
            i = i + 1
            strFile = Class5.smethod_92(strFolder, strBase & " (" & i & ")" & strExt)
        Loop
        Return strFile
    End Function

    ''' <summary>The files an import reads: those picked together in the browse dialog, else the typed one.</summary>
    Private Function ImportFiles() As String()
        If string_2 Is Nothing OrElse Array.IndexOf(string_2, txtFileName.Text) < 0 Then string_2 = New String() {txtFileName.Text}
        Return string_2
    End Function

    ''' <summary>
    ''' Imports vCard files into the selected contact group: each VCARD becomes a contact, its
    ''' properties read back into the fields ExportvCard writes them from.
    ''' </summary>
    Private Sub GatherCSVInfo()
        Dim colField As New Collection
        Dim i As Integer
        ' Field numbers by column name, so each property lands in its column.
        For i = 1 To 100
            If Class5.dbcontact_0.FieldName(i) <> "" AndAlso Not colField.Contains(Class5.dbcontact_0.FieldName(i)) Then colField.Add(i, Class5.dbcontact_0.FieldName(i))
        Next
        Dim bolPrivate As Boolean = Val(Class5.smethod_86("Setting", "Private", 0)) <> 0
        Class5.dbcontact_0.Group = getSelectedIDHeuristic()
        Class5.dbcontact_0.BeginTransaction("import")
        For Each strFile As String In ImportFiles()
            Dim strLines() As String = Split(Replace(Replace(Replace(Class5.common_0.GetFileContent(strFile, False), vbCrLf, vbLf), vbLf & " ", ""), vbLf & vbTab, ""), vbLf)
            Dim colCard As Collection = Nothing
            For Each strLine As String In strLines
                Dim iColon As Integer = InStr(strLine, ":")
                If iColon = 0 Then Continue For
                Dim strName As String = UCase(Strings.Left(strLine, iColon - 1))
                Dim strProp As String = Split(strName, ";")(0)
                Dim strValue As String = Mid(strLine, iColon + 1)
                Dim strParts() As String = Split(Replace(strValue, "\;", vbNullChar), ";")
                For i = 0 To UBound(strParts)
                    strParts(i) = Replace(Replace(Replace(Replace(Replace(strParts(i), vbNullChar, ";"), "\n", vbCrLf), "\N", vbCrLf), "\,", ","), "\\", "\")
                Next
                If strProp = "BEGIN" And UCase(strValue) = "VCARD" Then
                    colCard = New Collection
                ElseIf colCard Is Nothing Then
                ElseIf strProp = "END" Then
                    Class5.dbcontact_0.NewContact()
                    If bolPrivate Then
                        Class5.dbcontact_0.SetField(WinPIM15.DBContact.ContactFields.Ownership, Class5.string_4)
                        Class5.dbcontact_0.SetField(WinPIM15.DBContact.ContactFields.Access, Class5.string_4)
                    End If
                    For Each strPair As String() In colCard
                        If strPair(0) = "Birthday" Then
                            Class5.dbcontact_0.SetField(colField(strPair(0)), Class5.ParseDate(strPair(1)))
                        Else
                            Class5.dbcontact_0.SetField(colField(strPair(0)), strPair(1))
                        End If
                    Next
                    If CStr(Class5.dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.FullName)) <> "" Then Class5.dbcontact_0.AddContact(False)
                    colCard = Nothing
                Else
                    ' The fields a property fills, in the order of its parts.
                    Dim strFields As String = ""
                    Select Case strProp
                        Case "FN" : strFields = "FullName"
                        Case "N" : strFields = "LastName;FirstName"
                        Case "NICKNAME" : strFields = "NickName"
                        Case "ORG" : strFields = "CompanyName;Department"
                        Case "TITLE" : strFields = "JobTitle"
                        Case "BDAY" : strFields = "Birthday"
                        Case "NOTE" : strFields = "Note"
                        Case "UID" : strFields = "UID"
                        Case "CATEGORIES" : strFields = "Categories"
                        Case "X-ICQ" : strFields = "ICQ"
                        Case "X-SPOUSE" : strFields = "Spouse"
                        Case "X-MSN" : strFields = "Messenger"
                        Case "X-QQ" : strFields = "QQ"
                        Case "EMAIL" : strFields = "EmailAddress|Email2Address"
                        Case "URL" : strFields = IIf(InStr(strName, "WORK"), "BusinessHomePage", "WebPage")
                        Case "TEL"
                            If InStr(strName, "FAX") Then
                                strFields = IIf(InStr(strName, "HOME"), "HomeFaxNumber", "BusinessFaxNumber")
                            ElseIf InStr(strName, "CELL") Then
                                strFields = "MobileTelephoneNumber|MobileTelephone2Number"
                            ElseIf InStr(strName, "PAGER") Then
                                strFields = "PagerNumber"
                            ElseIf InStr(strName, "HOME") Then
                                strFields = "HomeTelephoneNumber|HomeTelephone2Number"
                            Else
                                strFields = "BusinessTelephoneNumber|BusinessTelephone2Number"
                            End If
                        Case "ADR"
                            If InStr(strName, "WORK") Then
                                strFields = ";OfficeLocation;BusinessAddress;BusinessAddressCity;BusinessAddressState;BusinessAddressPostalCode;BusinessAddressCountry"
                            ElseIf InStr(strName, "HOME") Then
                                strFields = ";;HomeAddress;HomeAddressCity;HomeAddressState;HomeAddressPostalCode;HomeAddressCountry"
                            Else
                                strFields = ";;OtherAddress;OtherAddressCity;OtherAddressState;OtherAddressPostalCode;OtherAddressCountry"
                            End If
                    End Select
                    Dim strTargets() As String = Split(strFields, ";")
                    For i = 0 To Math.Min(UBound(strTargets), UBound(strParts))
                        ' "A|B" fills A, or B when A already holds a value of this card.
                        Dim strField As String = Split(strTargets(i), "|")(0)
                        If colCard.Contains(strField) And InStr(strTargets(i), "|") > 0 Then strField = Split(strTargets(i), "|")(1)
                        If strField <> "" AndAlso strParts(i) <> "" AndAlso colField.Contains(strField) And Not colCard.Contains(strField) Then colCard.Add(New String() {strField, strParts(i)}, strField)
                    Next
                End If
            Next
        Next
        Class5.dbcontact_0.Commit("import")
    End Sub

    ''' <summary>
    ''' Imports note files (as written by ExportBook) into the notes: the file is the note's text,
    ''' and the MiscInfo.xml beside it, when there is one, gives its title, date and tag.
    ''' </summary>
    Private Sub GatherMultiNote()
        Dim xmlInfo As System.Xml.XmlDocument
        Dim strKey As String
        Dim strText As String
        Dim dtDate As Date
        Class5.dbnote_0.BeginTransaction("import")
        For Each strFile As String In ImportFiles()
            xmlInfo = Nothing
            If Class5.FileExists(Class5.AddNetSlash(Path.GetDirectoryName(strFile)) & "MiscInfo.xml") Then
                xmlInfo = New System.Xml.XmlDocument
                xmlInfo.Load(Class5.AddNetSlash(Path.GetDirectoryName(strFile)) & "MiscInfo.xml")
            End If
            strKey = Class5.GetFileName(strFile)
            strText = Class5.common_0.GetFileContent(strFile, False)
            ' A plain text or RTF file becomes a MIME text note, as the CSV import stores notes.
            If InStr(1, strText, "MIME-Version", CompareMethod.Text) = 0 Then
                If strText.StartsWith("{\rtf") Then strText = method_32(strText)
                strText = "MIME-Version: 1.0" & ControlChars.CrLf & ControlChars.CrLf & strText
            End If
            Class5.dbnote_0.NewNote()
            Class5.dbnote_0.SetField(WinPIM15.DBNote.NoteFields.Subject, method_29("Title", strKey, Path.GetFileNameWithoutExtension(strFile), xmlInfo, ""))
            dtDate = Class5.ParseDate(method_29("Date", strKey, "", xmlInfo, ""))
            If dtDate <> Nothing Then Class5.dbnote_0.SetField(WinPIM15.DBNote.NoteFields.DateStart, dtDate)
            ' The Tag column of the notes (21) holds the Tag that ExportBook writes out.
            Class5.dbnote_0.SetField(WinPIM15.DBNote.NoteFields.Folder, method_29("Tag", strKey, "", xmlInfo, ""))
            Class5.dbnote_0.AddNote(strText, False)
        Next
        Class5.dbnote_0.Commit("import")
    End Sub

    ''' <summary>
    ''' Imports message files (.eml) into the chosen mailbox, as mail received by the chosen
    ''' account.
    ''' </summary>
    Private Sub GatherContact()
        Dim strUIDL As String
        Dim byteBody() As Byte
        Class5.dbmail_0.BeginTransaction("import")
        For Each strFile As String In ImportFiles()
            byteBody = File.ReadAllBytes(Replace(strFile, "\", Path.DirectorySeparatorChar))
            strUIDL = ""
            Class5.dbmail_0.NewMail()
            Class5.dbmail_0.ImportMailBody(byteBody, False, strUIDL)
            Class5.dbmail_0.Group = GetItemData(cboMailBox, cboMailBox.SelectedIndex)
            Class5.dbmail_0.SetField(WinPIM15.DBMail.EMailFields.efAccount, Class5.dbmail_0.Group)
            Class5.dbmail_0.SetField(WinPIM15.DBMail.EMailFields.efPOP3Status, Class5.smethod_86("MailAccount" & GetItemData(cboAccount, cboAccount.SelectedIndex), "Mail", ""))
            Class5.dbmail_0.AddMail(strUIDL, byteBody)
        Next
        Class5.dbmail_0.Commit("import")
    End Sub

    ''' <summary>
    ''' Backup copies the files of the data folder to the chosen folder (with its sub-folders when
    ''' chkFiles is checked); restore, called once every user is logged out, copies the chosen
    ''' backup back into the data folder. The wizard then closes.
    ''' </summary>
    Private Sub PasswordSelect(ByVal bBackup As Boolean, ByVal strUsers As String)
        Dim strData As String = Class5.AddNetSlash(Class5.DataFolder)
        Dim strBackup As String = Class5.AddNetSlash(txtFolder.Text)
        If bBackup And Class5.bool_0 Then
            ' A data folder on a server: its settings are fetched from the server.
            CopySettingsFromString("settings.xml", strBackup)
        ElseIf bBackup Then
            CopyFolder(strData, strBackup, chkFiles.CheckState = CheckState.Checked)
        Else
            CopyFolder(strBackup, strData, True)
        End If
        Me.Close()
    End Sub

    Private Sub CopyFolder(ByVal strFrom As String, ByVal strTo As String, ByVal bSubFolders As Boolean)
        CopySettingsFromServer(strFrom, strTo, "*")
        If Not bSubFolders Then Exit Sub
        For Each strFolder As String In Directory.GetDirectories(Replace(strFrom, "\", Path.DirectorySeparatorChar))
            CopyFolder(Class5.AddNetSlash(strFolder), strTo & Class5.GetFileName(strFolder) & "\", True)
        Next
    End Sub

End Class
End Namespace
