Imports System.IO
Imports System.Text

Namespace WinPIM15
    ''' <summary>
    ''' contacts.wpx: contacts and their groups (rows with Type=9; ROWID 1 is the root, Parent 1
    ''' the top level), plus the users of the data folder.
    ''' </summary>
    Partial Public Class DBContact
        Inherits DBDirect

        ''' <summary>Column positions of main in contacts.wpx, under every name the callers use.</summary>
        Public Enum ContactFields
            Hobby = 1
            GoodAt = 2
            NickName = 3
            Pager = 4
            cfMobileTel = 5
            e_MobilePhone = 5
            ICQ = 6
            Email1 = 7
            cfEMail = 7
            e_EMail1Address = 7
            Email2 = 8
            WebPage = 10
            cfURL = 10
            URL1 = 10
            e_WebPage = 10
            Home_Country = 11
            Home_State = 12
            Home_City = 13
            Home_PostalCode = 14
            Home_Street = 15
            Title = 21
            Company = 22
            Organization = 22
            cwzt = 22
            e_Company = 22
            Company_Country = 23
            Company_State = 24
            Company_City = 25
            Company_PostalCode = 26
            Company_Street = 27
            e_BizPhone = 28
            JobTitle = 34
            cfUrlW = 35
            ExtendField3 = 35
            e_CompWebPage = 35
            Account = 36
            contacts_Comments = 37
            Photo = 38
            contacts_Photo = 38
            FullName = 39
            FileAs = 39
            cwztxm = 39
            e_FullName = 39
            Gender = 40
            FirstName = 41
            LastName = 42
            cfMobileTel2 = 43
            QQ = 45
            cfQQId = 45
            IMGroup = 45
            e_IMAddress = 45
            contacts_Company = 47
            contacts_FieldsOrder = 48
            Birthday = 51
            Category = 52
            Style = 52
            contacts_ColorCategory = 52
            Attachments = 53
            Other_Country = 55
            Other_State = 56
            Other_City = 57
            Other_PostalCode = 58
            Other_Street = 59
            TaskDate = 73
            FollowUpDate = 73
            gl_datetimeSetRemindTime = 73
            TaskTag = 74
            Status = 74
            FollowUpFlag = 74
            ItemType = 75
            Group = 76
            Categories = 78
            ModifyTime = 80
            CreateTime = 81
            contacts_Access = 82
            Modifier = 83
            ReadAccess = 84
            Ownership = 84
            contacts_ReadAccess = 84
            Access = 85
            contacts_ModifyAccess = 85
            UID = 86
        End Enum

        Protected Overrides ReadOnly Property Layout As String
            Get
                Return "Hobby GoodAt NickName PagerNumber MobileTelephoneNumber ICQ EmailAddress Email2Address CustomField3 WebPage " &
                    "HomeAddressCountry HomeAddressState HomeAddressCity HomeAddressPostalCode HomeAddress HomeTelephoneNumber HomeTelephone2Number HomeFaxNumber Spouse CustomField4 " &
                    "Title CompanyName BusinessAddressCountry BusinessAddressState BusinessAddressCity BusinessAddressPostalCode BusinessAddress BusinessTelephoneNumber BusinessTelephone2Number BusinessFaxNumber " &
                    "Department OfficeLocation CustomField2 JobTitle BusinessHomePage Account Note Photo FullName Gender:I " &
                    "FirstName LastName MobileTelephone2Number Messenger QQ CustomField1 CustomField5 CustomField6 CustomField7 DefaultAddress:I " &
                    "Birthday:D Category:I Attachments SpecialDays OtherAddressCountry OtherAddressState OtherAddressCity OtherAddressPostalCode OtherAddress CustomField8 " &
                    "CustomField9 CustomField10 CustomField11 CustomField12 CustomField13 CustomField14 CustomField15 CustomField16 CustomField17 CustomField18 " &
                    "CustomField19 CustomField20 TaskDate:D TaskTag:I Type:I Parent:I:1 MapList Categories DeletedTime:D ModifyTime:D " &
                    "CREATETIME:D Creator Modifier ReadAccess ModifyAccess UID"
            End Get
        End Property

        Protected Overrides Sub CreateDefaults()
            Execute("insert into main (ROWID,Type,Parent) values (1,9,0)")
        End Sub

        Protected Overrides ReadOnly Property NameField As String
            Get
                Return "FullName"
            End Get
        End Property

        Public Sub NewContact()
            NewRecord()
        End Sub

        ''' <summary>Adds the current record as a new contact (a group with Type 9) in its folder; returns the ROWID.</summary>
        Public Function AddContact(Optional ByVal notify As Boolean = False) As Integer
            Return AddRecord()
        End Function

        Public ReadOnly Property IsGroup As Boolean
            Get
                Return CInt(GetField(ContactFields.ItemType)) = 9
            End Get
        End Property

        ''' <summary>The name of the current contact as it heads a mail address.</summary>
        Public ReadOnly Property MailName As String
            Get
                Return CStr(GetField(ContactFields.FullName))
            End Get
        End Property

        ''' <summary>True when the five fields of the address block starting at firstField are empty; found turns True otherwise.</summary>
        Public Function IsEmptyAddress(ByVal firstField As Integer, Optional ByRef found As Boolean = False) As Boolean
            For i As Integer = firstField To firstField + 4
                If CStr(GetField(i)).Trim() <> "" Then
                    found = True
                    Return False
                End If
            Next
            Return True
        End Function

        ''' <summary>The text of a field of the current record (or of value when given) as it is shown.</summary>
        Public Function FieldString(ByVal field As Integer, Optional ByVal value As String = "") As String
            If value = "" AndAlso field < FieldCount Then value = ToText(field, GetField(field))
            Return FieldText(field, value)
        End Function

        ''' <summary>
        ''' A field value as shown: dates as short dates; 87 and 88 the first and last name in a
        ''' full name; Item.FieldIndex.GROUP the name of the group with that ROWID.
        ''' </summary>
        Friend Function FieldText(ByVal field As Integer, ByVal value As String) As String
            If value Is Nothing Then value = ""
            Select Case field
                Case 87, 88
                    Dim name As String = value.Trim(), cut As Integer = name.IndexOf(" "c)
                    If cut > 0 Then Return If(field = 87, name.Substring(0, cut), name.Substring(cut + 1).Trim())
                    If name <> "" AndAlso AscW(name(0)) > 255 Then Return If(field = 87, name.Substring(1), name.Substring(0, 1))
                    Return If(field = 87, name, "")
                Case Item.FieldIndex.GROUP
                    Return QueryValue("select FullName from main where ROWID=@p0", CInt(Val(value)))
            End Select
            Dim shown As Object = ToValue(field, value)
            If TypeOf shown Is Date Then Return If(CDate(shown) = New Date, "", CDate(shown).ToShortDateString())
            Return value
        End Function

        ''' <summary>The full names of the contacts with these UIDs (a comma list), joined by separator.</summary>
        Public Function GetContactsFromID(ByVal uids As String, ByVal separator As String, Optional ByVal b1 As Boolean = False, Optional ByVal b2 As Boolean = False) As String
            Dim names As New List(Of String)
            For Each uid As String In uids.Split(","c)
                If uid.Trim() = "" Then Continue For
                Dim name As String = QueryValue("select FullName from main where UID=@p0 and length(DeletedTime)=0", uid.Trim())
                If name <> "" Then names.Add(name)
            Next
            Return String.Join(separator, names)
        End Function

        ''' <summary>
        ''' Appends a vCard of one contact, given as the values of FullName, Gender, Birthday,
        ''' NickName, CompanyName, Department, JobTitle, the phones, the addresses, web pages, ICQ,
        ''' e-mails, Spouse, Messenger, Categories, QQ, Note, UID, CustomField1-20 (the select of
        ''' the export callers).
        ''' </summary>
        Public Sub ExportvCard(ByVal record As Object, ByVal sb As StringBuilder, Optional ByVal charset As Object = Nothing)
            Dim f() As String = CType(record, String())
            Dim v = Function(i As Integer) If(i < f.Length, f(i).Replace("\", "\\").Replace(";", "\;").Replace(",", "\,").Replace(vbCrLf, "\n").Replace(vbLf, "\n"), "")
            Dim add = Sub(name As String, value As String)
                          If value.Replace(";", "") <> "" Then sb.Append(name & ":" & value & vbCrLf)
                      End Sub
            sb.Append("BEGIN:VCARD" & vbCrLf & "VERSION:3.0" & vbCrLf)
            sb.Append("FN:" & v(0) & vbCrLf)
            sb.Append("N:" & FieldText(88, f(0)) & ";" & FieldText(87, f(0)) & ";;;" & vbCrLf)
            add("NICKNAME", v(3))
            add("ORG", v(4) & ";" & v(5))
            add("TITLE", v(6))
            If f.Length > 2 AndAlso IsDate(f(2)) Then add("BDAY", CDate(f(2)).ToString("yyyy-MM-dd"))
            Dim tels() As String = {"WORK,VOICE", "WORK", "HOME,VOICE", "HOME", "CELL", "CELL", "PAGER", "WORK,FAX", "HOME,FAX"}
            For i As Integer = 0 To tels.Length - 1
                add("TEL;TYPE=" & tels(i), v(7 + i))
            Next
            add("ADR;TYPE=WORK", ";" & v(16) & ";" & v(17) & ";" & v(20) & ";" & v(21) & ";" & v(18) & ";" & v(22))
            add("ADR;TYPE=HOME", ";;" & v(23) & ";" & v(25) & ";" & v(26) & ";" & v(24) & ";" & v(27))
            add("ADR", ";;" & v(28) & ";" & v(30) & ";" & v(31) & ";" & v(29) & ";" & v(32))
            add("URL;TYPE=HOME", v(33))
            add("URL;TYPE=WORK", v(34))
            add("X-ICQ", v(35))
            add("EMAIL;TYPE=INTERNET", v(36))
            add("EMAIL;TYPE=INTERNET", v(37))
            add("X-SPOUSE", v(38))
            add("X-MSN", v(39))
            add("CATEGORIES", If(f.Length > 40, f(40), ""))
            add("X-QQ", v(41))
            add("NOTE", v(42))
            add("UID", v(43))
            sb.Append("END:VCARD" & vbCrLf)
        End Sub

        Private Shared ReadOnly captionKeys As String(,) = {{"HOBBY", "Hobby"}, {"GOODAT", "GoodAt"}, {"NICKNAME", "NickName"}, {"PAGER", "PagerNumber"}, {"ICQ", "ICQ"}, {"DEPARTMENT", "Department"}, {"OFFICE", "OfficeLocation"}, {"JOB", "JobTitle"}}

        ''' <summary>Reads the captions the user gave fields (section Fields of the user's settings: CUSTOMFIELD_n, PAGER, HOBBY ...).</summary>
        Public Overrides Sub GetFieldCaption()
            MyBase.GetFieldCaption()
            Dim path As String = UserSettingsFile()
            If Not File.Exists(path) Then Exit Sub
            Dim inFields As Boolean
            For Each line As String In File.ReadAllLines(path, Encoding.Default)
                If line.StartsWith("[") Then
                    inFields = line.Trim().Equals("[Fields]", StringComparison.OrdinalIgnoreCase)
                ElseIf inFields AndAlso line.Contains("=") Then
                    Dim key As String = line.Substring(0, line.IndexOf("=")).Trim().ToUpper(), text As String = line.Substring(line.IndexOf("=") + 1).Trim()
                    Dim column As String = ""
                    If key.StartsWith("CUSTOMFIELD_") Then column = "CustomField" & key.Substring(12)
                    For i As Integer = 0 To captionKeys.GetLength(0) - 1
                        If key = captionKeys(i, 0) Then column = captionKeys(i, 1)
                    Next
                    If column <> "" AndAlso text <> "" AndAlso FieldIndex(column) > 0 Then captions(FieldIndex(column)) = text
                End If
            Next
        End Sub

        ''' <summary>The fields a user picks (names, phones, addresses, custom fields ...), sorted by caption.</summary>
        Public Overrides Function GetSortedFields(ByVal b1 As Boolean, ByVal b2 As Boolean, ByVal b3 As Boolean, ByVal b4 As Boolean) As String
            Dim ids As New List(Of Integer)
            For i As Integer = 1 To 72
                If Not (i = 38 Or i = 41 Or i = 42 Or i = 50 Or (i >= 52 And i <= 54)) Then ids.Add(i)
            Next
            ' A search (b2) also offers the follow-up, categories, times, creator, modifier and
            ' access fields, and the zodiac sign (201), which the find window handles.
            If b2 Then ids.AddRange({73, 78, 80, 81, 82, 83, 84, 85, 201})
            Return SortByCaption(ids)
        End Function

        ''' <summary>A contact or group of the last opened contacts file.</summary>
        Public Class Item
            Inherits DBItem

            Public Enum FieldIndex
                GROUP = 89
            End Enum

            Public Sub New(Optional ByVal id As String = "")
                MyBase.New(GetType(DBContact), id)
            End Sub

            Public ReadOnly Property IsGroup As Boolean
                Get
                    Return CInt(GetField(ContactFields.ItemType)) = 9
                End Get
            End Property

            Public Function FieldString(ByVal field As Integer, Optional ByVal value As String = "") As String
                If value = "" Then value = DBDirect.ValueAt(Values, field)
                Return CType(DB, DBContact).FieldText(field, value)
            End Function
        End Class
    End Class
End Namespace
