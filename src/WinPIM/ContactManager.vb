' Manages contact rows from Class5.dbcontact_0 for three uses: a ListView of a folder's contacts,
' a calendar collection of contacts that carry a task flag, and a text list of dated entries
' gathered for one contact. ShowData remembers the list, condition and folder it filled, so
' ShowSelectedItems, UpdateItems and RefreshItems can run FillItems again against the same list.
' FillItems takes its display columns from Class5.ColumnOrder, which LoadColumnTypes fills, and
' uses MergeFieldList to decide where each column lands in a row. LoadCalendarTasks rebuilds
' xl_DateView, RemoveContactIds and RefreshRecords patch it, and SelectTask points _currentRecord
' at one entry for GetRecordField to read. Query results arrive as one string, with records split
' by vbNullChar and fields split by Chr(1).
Option Explicit On
Imports System.Text
Imports System.IO
Imports Microsoft.VisualBasic.Compatibility
Namespace WinPIM
Friend Class ContactManager
#Region "Private variables"
	''' <summary>
	''' Scratch list for GetContactDates. Index 0 is the placeholder left by ReDim Tomany(0), and
	''' real entries start at 1, which is why SortNotes and the output loop both begin at 1.
	''' </summary>
	Dim Tomany() As DatedNote
    ''' <summary>
    ''' Calendar entries are held as ContactRecord values keyed "C_" plus ROWID. LoadCalendarTasks
    ''' rebuilds the collection and RefreshRecords replaces single keys. Readers walk it 1-based, as
    ''' Collection requires.
    ''' </summary>
    Private xl_DateView As New Collection
    ''' <summary>
    ''' Set by SelectTask and read by GetRecordField, so SelectTask must run first or every field
    ''' holds the structure's default.
    ''' </summary>
    Private _currentRecord As ContactRecord
#End Region

#Region "Public Variables"
    ''' <summary>
    ''' ComposeDisplayName treats &amp;H16 as company first and 0 as full name with the NameAs
    ''' reformatting; any other value gives the full name unchanged.
    ''' </summary>
    Public _nameOrder As Short

    ''' <summary>
    ''' Used only by SetSortKey, for first characters whose Asc is negative.
    ''' </summary>
    Dim Pinyin As New WinPIM15.cPinYin

    ''' <summary>
    ''' Appended as the last line of the Name of the &amp;H49 subitem in FillSubItems.
    ''' </summary>
    Dim _flagCaption As String = ResourceStrings.GetString(50074)

    ''' <summary>
    ''' Never saved; only its FieldString method is used, to derive text from a stored value for
    ''' columns &amp;H57, &amp;H58 and &amp;H28.
    ''' </summary>
    Dim _fieldHelper As New WinPIM15.DBContact.Item
#End Region
    ''' <summary>
    ''' Calendar row built by FillRecord from a fixed 13-column query. Fields are filled by column
    ''' position, so TaskDate lands in Birthday and TaskTag in ContactType, and Date holds the day
    ''' the calendar shows.
    ''' </summary>
    Private Structure ContactRecord
        Dim Id As Integer
        Dim [Date] As Date
        Dim NickName As String
        Dim FullName As String
        Dim Birthday As Date
        Dim ContactType As Integer
        Dim Company As String
        Dim Remark As String
        Dim Address As String
        Dim Email As String
        Dim Website As String
        Dim Tag As String
        Dim CreatedTime As Date
        Dim ModifiedTime As Date
    End Structure
    ''' <summary>
    ''' One line of GetContactDates output; a Date equal to Nothing means no date is printed for it.
    ''' </summary>
    Private Structure DatedNote
        Dim [Date] As Date
        Dim Label As String
        Dim Text As String
    End Structure

    ''' <summary>
    ''' Reads the column id list through Class5.smethod_86 with "22,7,28,16,5,73" as the third
    ''' argument (&amp;H49S converts to "73") and copies each entry into Class5.ColumnOrder, resized
    ''' to match. FillItems calls this while ColumnOrder is still Nothing.
    ''' </summary>
    Public Sub LoadColumnTypes()
        Dim temp As Object
        Dim i As Short

        temp = Split(Class5.smethod_86("ListView", "ListView", "22,7,28,16,5," & CType(&H49S, String)), ",")

        'assign column order array
        If UBound(temp) >= 0 Then
            ReDim Class5.ColumnOrder(UBound(temp))
            For i = 0 To UBound(temp)
                Class5.ColumnOrder(i) = temp(i)
            Next i
        End If

    End Sub
    ''' <summary>
    ''' Adds mapId to the comma-wrapped MapList of each listed contact using one UPDATE whose CASE
    ''' has a WHEN for each row that needs it. Rows whose MapList already holds ",mapId," or whose
    ''' Parent is mapId get no WHEN and keep their value through the ELSE. For example MapList ",3,"
    ''' with mapId 7 becomes ",3,7,". On Error Resume Next lets any failing step continue silently.
    ''' </summary>
    Public Sub SetMapListEntry(ByVal ids As String, ByVal mapId As Integer)
        On Error Resume Next
        Dim where1 As String, rest1() As String
        Dim sql As String
        Dim DateView As String

        Dim temp() As String
        Dim i As Integer
        Dim id As Integer

        temp = Split(ids, ",")
        For i = 0 To UBound(temp)
            ' Each entry goes through Class5.ParseItemId, and the resulting id is added to where1,
            ' which both the select and the update use.
            Class5.ParseItemId(temp(i), id)
            Class5.AppendDelimited(where1, CStr(id), ",", False)
        Next i

        'first, dim update group
        sql = "update main set Maplist = case ROWID "

        Dim tmp As String
        tmp = Class5.dbcontact_0.Query("select ROWID,MapList,Parent from main where rowid in (" & where1 & ")")

        temp = Split(tmp, vbNullChar)
        For i = 0 To temp.Length - 1
            ' Fields come in the order ROWID, MapList, Parent, so rest1(1) is the current list and
            ' rest1(2) the owning folder.
            rest1 = Split(temp(i), Chr(1))
            DateView = rest1(1)
            If InStr(DateView, "," & mapId & ",") = 0 And CDbl(rest1(2)) <> mapId Then
                DateView = DateView & mapId & ","
                sql = sql & " when '" & rest1(0) & "' then '" & DateView & "'"
            End If
        Next i

        sql = sql & " else Maplist end where rowid in (" & where1 & ")"
        Class5.dbcontact_0.Execute(sql, True)
    End Sub
    ''' <summary>
    ''' Copies the listed contacts into folderId as new records inside one transaction labelled
    ''' "import". It selects fields 0 to 78 by the names from FieldName, so item(j) is field j, and
    ''' then builds a fresh Item for each row.
    ''' </summary>
    Public Sub ImportContacts(ByVal ids As String, ByVal folderId As Integer) 'contacts,paste to folder
        Dim rst As WinPIM15.DBContact.Item
        Dim items() As String, item() As String, fields As String
        Dim i As Integer, j As Integer
        Dim fTmp As Integer

        For fTmp = 0 To 78
            Class5.AppendDelimited(fields, Class5.dbcontact_0.FieldName(fTmp), ",", False)
        Next

        items = Split(Class5.dbcontact_0.Query("select " & fields & " from main where ROWID in ('" & Replace(Replace(ids, "'", "''"), ",", "','") & "')"), vbNullChar)

        Class5.dbcontact_0.BeginTransaction("import")
        For i = 0 To UBound(items)
            item = Split(items(i), Chr(1))

            rst = New WinPIM15.DBContact.Item
            rst.Parent = folderId

            ' Starting at 1 skips field 0. Fields 73, 74, 76 and 77 are not copied, so the new
            ' record keeps its own values for those.
            For j = 1 To UBound(item)
                Select Case j
                    Case 73, 74, 76, 77
                    Case Else
                        rst.SetField(j, item(j))
                End Select
            Next j
            ' When Class5.smethod_86 returns nonzero for Setting/Private, fields 85 and 84 are
            ' overwritten with Class5.string_4.
            If Class5.smethod_86("Setting", "Private", 0) <> 0 Then
                rst.SetField(85, Class5.string_4)
                rst.SetField(84, Class5.string_4)
            End If
            rst.Save(False)
        Next
        ' The Commit label matches the BeginTransaction label above.
        Class5.dbcontact_0.Commit("import")
    End Sub
    ''' <summary>
    ''' Delegates wholly to Class5.CanOpenFolder with the contact database, passing parentId -1 and
    ''' an empty operation as defaults.
    ''' </summary>
    Public Function TryExecute(ByVal ids As String, Optional ByVal parentId As Integer = -1, Optional ByVal operation As String = "") As Boolean
        Return Class5.CanOpenFolder(ids, parentId, Class5.dbcontact_0, operation)
    End Function

    ''' <summary>
    ''' Gathers dated entries linked to the contact from three sources, sorts them newest first and
    ''' returns one line per entry as "date, (label), text", leaving out any empty part.
    ''' Appointments and notes match when their Contacts column contains the contact's field 86
    ''' text, and the contact's own field 54 adds the rest.
    ''' </summary>
    Public Function GetContactDates(ByVal contact As WinPIM15.DBContact.Item) As String
        ' Resets the shared array to the single placeholder slot.
        ReDim Tomany(0)

        Dim temp As String, signal As String
        Dim hd As Date
        Dim j As Short
        Dim d As Date
        Dim array As Object
        Dim item As Object

        'birthday,anniversary
        signal = "Body,Start,IsBirthday"
        ' Quotes in field 86 are doubled so the instr literal stays inside its quotes.
        temp = Class5.dbappointment_0.Query("select " & signal & " from main where instr(Contacts,'" & Replace(contact.GetField(86) & "", "'", "''") & "')")

        If temp <> "" Then
            array = Split(temp, vbNullChar)
            For j = 0 To UBound(array)
                item = Split(array(j), Chr(1))
                ' Only rows with exactly the three selected fields and a Start whose Val is
                ' positive are taken. Rows with IsBirthday "1" are skipped, and .Date drops the
                ' time of day.
                If UBound(item) = 2 Then
                    If Val(item(1)) > 0 Then
                        hd = CDate(item(1))
                        d = hd.Date
                        If item(2) <> "1" Then
                            ReDim Preserve Tomany(UBound(Tomany) + 1)
                            With Tomany(UBound(Tomany))
                                .Date = d
                                .Label = ResourceStrings.GetString(30114)
                                .Text = item(0)
                            End With
                        End If
                    End If
                End If
            Next
        End If

        'memo day
        signal = "Body,Start"

        temp = Class5.dbnote_0.Query("select " & signal & " from main where instr(Contacts,'" & Replace(contact.GetField(86) & "", "'", "''") & "')")
        If temp <> "" Then
            array = Split(temp, vbNullChar)
            For j = 0 To UBound(array)
                item = Split(array(j), Chr(1))
                ' Notes need both fields. An empty Start is kept with a Nothing date, which the
                ' descending sort places last.
                If UBound(item) = 1 Then
                    If item(1) <> "" Then
                        d = CDate(item(1))
                    Else
                        d = Nothing
                    End If

                    ReDim Preserve Tomany(UBound(Tomany) + 1)
                    With Tomany(UBound(Tomany))
                        .Date = d
                        .Label = ResourceStrings.GetString(30115)
                        .Text = item(0)
                    End With
                End If
            Next
        End If

        'special day
        temp = contact.GetField(54)
        If temp <> "" Then
            ' Field 54 is tab-separated in groups of three: text, label, date. A date string that
            ' IsDate rejects becomes Nothing.
            array = Split(temp, vbTab)
            For j = 0 To UBound(array) Step 3
                ReDim Preserve Tomany(UBound(Tomany) + 1)
                With Tomany(UBound(Tomany))
                    .Date = If(IsDate(array(j + 2)), CDate(array(j + 2)), Nothing)
                    .Label = array(j + 1)
                    .Text = array(j)
                End With
            Next
        End If

        'sort by date
        SortNotes(Tomany, 1, UBound(Tomany))

        ' After sorting, entries are joined with vbCrLf, one per line; an entry with all three
        ' parts prints its date, then ", (label), ", then its text.
        Dim s As String
        For j = 1 To UBound(Tomany)
            If s <> "" Then
                s = s & vbCrLf
            End If
            ' Nothing here is the default Date, so undated entries print without a date part.
            If Tomany(j).Date <> Nothing Then
                s = s & Tomany(j).Date & ", "
            End If
            If Tomany(j).Label <> "" Then
                s = s & "(" & Tomany(j).Label & "), "
            End If
            If Tomany(j).Text <> "" Then
                s = s & Tomany(j).Text
            End If
        Next

        Return s
    End Function
    ''' <summary>
    ''' Quicksort on Date in descending order: i moves right past later dates, j moves left past
    ''' earlier ones, and then the pair is swapped. The pivot index (low + high) / 2 is a Double
    ''' converted to Integer with banker's rounding, so low 1 and high 4 give 2.5, which rounds to
    ''' 2.
    ''' </summary>
    Private Sub SortNotes(ByRef notes() As DatedNote, ByRef low As Integer, ByRef high As Integer)
        Dim i As Integer, j As Integer
        Dim x As Double
        Dim str As DatedNote

        i = low
        j = high

        ' The pivot is kept as an OLE date number and turned back into a Date for each comparison.
        x = notes((low + high) / 2).Date.ToOADate

        Do While i <= j
            Do While ((notes(i).Date > System.DateTime.FromOADate(x)) And (i < high))
                i += 1
            Loop
            Do While ((System.DateTime.FromOADate(x) > notes(j).Date) And (j > low))
                j -= 1
            Loop

            If (i <= j) Then
                CopyNote(notes(i), str)
                CopyNote(notes(j), notes(i))
                CopyNote(str, notes(j))
                i += 1 : j -= 1
            End If
        Loop

        ' Each side is then sorted on its own; entries with equal dates may end up in either
        ' order.
        If (low < j) Then SortNotes(notes, low, j)
        If (i < high) Then SortNotes(notes, i, high)
    End Sub
    ''' <summary>
    ''' Copies the three fields one at a time; SortNotes uses it with a temporary to swap two
    ''' entries.
    ''' </summary>
    Private Sub CopyNote(ByRef source As DatedNote, ByRef target As DatedNote)
        With source
            target.Date = source.Date
            target.Text = source.Text
            target.Label = source.Label
        End With
    End Sub
    ''' <summary>
    ''' Stores a sort prefix plus the text in ToolTipText. A to Z keep their letter. Characters with
    ''' negative Asc (double-byte ones in a DBCS code page) get what Pinyin.GetPY returns, or # if
    ''' that is empty, and anything else gets #. For "anna" the tip becomes "Aanna" and for "3M" it
    ''' becomes "#3M". Text must not be empty, since Asc of an empty string fails, and FillItems
    ''' checks this before calling.
    ''' </summary>
    Private Sub SetSortKey(ByVal listItem As System.Windows.Forms.ListViewItem)
        Dim FC As String
        FC = UCase(Left(listItem.Text, 1))
        Select Case Asc(FC)
            Case 65 To 90
            Case Is < 0
                FC = Pinyin.GetPY(FC, True)
                If FC = "" Then FC = "#"
            Case Else
                FC = "#"
        End Select
        listItem.ToolTipText = FC & listItem.Text
    End Sub

    ''' <summary>
    ''' Gives 9 when there is no full name, otherwise gender plus 1.
    ''' </summary>
    Private Function GetIconIndex(ByVal fullName As String, ByVal gender As Short) As Short
        If fullName = "" Then
            GetIconIndex = &H9
        Else
            GetIconIndex = gender + 1
        End If
    End Function
    ''' <summary>
    ''' Adds one subitem per entry of Class5.ColumnOrder, in that order, taking its value from
    ''' values(columnMap(i)). The exceptions are the name columns &amp;H57 and &amp;H58, which
    ''' derive from values(1), and column &amp;H49, which also reads the final value (TaskTag, which
    ''' FillItems selects last). Date columns also keep the parsed Date in Tag and, for &amp;H33 and
    ''' &amp;H49, extra text in Name.
    ''' </summary>
    Private Sub FillSubItems(ByVal listItem As System.Windows.Forms.ListViewItem, ByRef values As Object, ByVal columnMap As Object)
        Dim i As Short, tmp As String
        Dim s As String, d As Date
        Dim bHasGroup As Boolean
        ' FillItems only passes items with no group, so from there this is False and subitems are
        ' added rather than overwritten.
        bHasGroup = Not listItem.Group Is Nothing

        Dim item As System.Windows.Forms.ListViewItem
        item = listItem
        For i = 0 To CType(UBound(Class5.ColumnOrder), Short)
            Dim m_order As Short
            m_order = Class5.ColumnOrder(i)
            Select Case m_order
                Case &H58, &H57
                    tmp = _fieldHelper.FieldString(Class5.ColumnOrder(i), values(1))
                Case &H33, &H50, &H51
                    d = Class5.ParseDate(values(columnMap(i)))
                    tmp = Class5.common_0.FriendlyDate(d)
                Case &H49 '信息日期
                    tmp = ""
                    d = Class5.ParseDate(values(columnMap(i)))
                    ' GetFlagTags fills both tmp and s for this column.
                    Class5.mailModule.GetFlagTags(values(UBound(values)), d, tmp, s)
                Case &H28
                    tmp = _fieldHelper.FieldString(Class5.ColumnOrder(i), values(columnMap(i)))
                Case Else
                    tmp = CType(values(columnMap(i)), String)
            End Select
            ' SubItems(0) is the item itself, so column i sits at i + 1.
            If bHasGroup Then listItem.SubItems(i + 1).Text = tmp Else listItem.SubItems.Add(tmp)
            Dim iSwitch As Short = Class5.ColumnOrder(i)
            Select Case iSwitch
                Case &H33, &H50, &H51
                    If Class5.ColumnOrder(i) = &H33 Then
                        item.SubItems(i + 1).Name = Class5.contactModule.FormatLongDate(d, 0)
                    End If
                    item.SubItems(i + 1).Tag = d
                Case &H49
                    item.SubItems(i + 1).Tag = d
                    If s = "" Then
                    Else
                        s = s & vbCrLf
                    End If
                    ' _flagCaption follows any text GetFlagTags put in s, on a new line.
                    s = s & _flagCaption
                    item.SubItems(i + 1).Name = s
            End Select
        Next i
        item = Nothing
    End Sub
    ''' <summary>
    ''' Returns fieldList with the field of each display column appended when it is not already
    ''' present, and writes to indexList the position of each column's field in that select list, so
    ''' FillSubItems can find it by column. For example, with six base fields the first new field
    ''' gets position 6 and the next gets 7, while a column whose field is already listed gets its
    ''' existing position.
    ''' </summary>
    Private Function MergeFieldList(ByVal fieldList As String, ByRef indexList As String) As String
        Dim tmp_field() As String 'exists fields
        Dim tmp_str As String
        Dim len_field As Short
        Dim i As Short, j As Short
        Dim result As String

        tmp_field = Split(fieldList, ",")
        len_field = tmp_field.Length

        fieldList = fieldList & "," 'for InStr to find the last field

        For i = 0 To CType(UBound(Class5.ColumnOrder), Short)
            ' Name columns read FullName, so they add nothing to the select list and leave only a
            ' separator in indexList.
            If Class5.ColumnOrder(i) <> &H58 And Class5.ColumnOrder(i) <> &H57 Then 'not username
                tmp_str = Class5.dbcontact_0.FieldName(Class5.ColumnOrder(i))
                If tmp_str = "" Then 'no content
                Else
                    If InStr(1, fieldList, "," & tmp_str & ",", vbTextCompare) Then 'exists
                        tmp_field = Split(fieldList, ",")
                        ' The position search ignores case, the same as the vbTextCompare InStr
                        ' above.
                        For j = 0 To UBound(tmp_field)
                            If LCase(tmp_field(j)) = LCase(tmp_str) Then
                                Exit For 'get pos j
                            End If
                        Next j
                        If j <= UBound(tmp_field) Then
                            Class5.AppendDelimited(indexList, CType(j, String), ",", False)
                        End If
                    Else 'not exists
                        fieldList = fieldList & tmp_str & ","
                        Class5.AppendDelimited(indexList, CType(len_field, String), ",", False)
                        len_field = len_field + 1
                    End If
                End If
            Else
                indexList = indexList & ","
            End If
        Next i

        ' Drops the trailing comma added at the start.
        result = Left(fieldList, Len(fieldList) - 1)
        Return result
    End Function
    ''' <summary>
    ''' Maps label 1 to red, 2 to green (0, 221, 0) and 3 to blue, as OLE colour integers; any other
    ''' value gives 0.
    ''' </summary>
    Public Function GetLabelColor(ByVal label As Short) As Integer
        Dim tmp As Integer
        Select Case label
            Case 1
                tmp = ColorTranslator.ToOle(Color.Red)
            Case 2
                tmp = RGB(0, &HDD, 0)
            Case 3
                tmp = ColorTranslator.ToOle(Color.Blue)
        End Select
        GetLabelColor = tmp
    End Function
    ''' <summary>
    ''' Returns "" for the default Date, the short date for mode 0, or ChineseGanZhi followed by
    ''' ChineseDate from Class5.LunarCalendar for mode 1; other modes return Nothing. Mode 1 changes
    ''' the shared calendar's DateNow and ChineseDateType.
    ''' </summary>
    Public Function FormatDateWithLunar(ByVal value As Date, Optional ByVal mode As Short = 0) As String
        Select Case value
            Case Nothing
                FormatDateWithLunar = ""
            Case Else
                Select Case mode
                    Case 0
                        FormatDateWithLunar = value.ToShortDateString()
                    Case 1
                        Class5.LunarCalendar.DateNow = value
                        Class5.LunarCalendar.ChineseDateType = WinPIM15.Lunar.TypesOfChineseDate.Normal
                        FormatDateWithLunar = Class5.LunarCalendar.ChineseGanZhi & Class5.LunarCalendar.ChineseDate

                End Select
        End Select
    End Function
    ''' <summary>
    ''' Builds a long text for a date. Mode 0 gives the weekday plus the GetXZ text, with lunar text
    ''' added for chs and cht. Mode 1 gives the long date, with the weekday put in front when the
    ''' format lacks it, followed by GetXZ and ChineseAnimal. For dates in past years, the full
    ''' years since then follow _ageLabel. The default Date returns Nothing.
    ''' </summary>
    Public Function FormatLongDate(ByVal value As Date, ByVal mode As Short) As String
        Dim tmp As String

        Select Case value
            Case Nothing
            Case Else
                Select Case mode
                    Case 0
                        tmp = WeekdayName(Weekday(value)) & Class5.dbcontact_0.GetXZ(value, ", ", False)
                        If Class5.LanguageCode = "chs" Or Class5.LanguageCode = "cht" Then
                            Class5.LunarCalendar.DateNow = value
                            Class5.LunarCalendar.ChineseDateType = WinPIM15.Lunar.TypesOfChineseDate.Normal
                            tmp = tmp & ", " & Class5.LunarCalendar.ChineseGanZhi & Class5.LunarCalendar.ChineseDate & ", " & Class5.LunarCalendar.ChineseAnimal
                        End If
                    Case 1
                        Class5.LunarCalendar.DateNow = value
                        Class5.LunarCalendar.ChineseDateType = WinPIM15.Lunar.TypesOfChineseDate.Normal
                        tmp = VB6.Format(value, "long date")
                        If InStr(tmp, WeekdayName(Weekday(value))) = 0 Then
                            tmp = WeekdayName(Weekday(value)) & ", " & tmp
                        End If
                        tmp = tmp & Class5.dbcontact_0.GetXZ(value, ", ", False) & ", " & Class5.LunarCalendar.ChineseAnimal
                End Select

                Dim todayYear, oldYear, Yeard As Short

                todayYear = Year(Today)
                oldYear = Year(value)
                ' The year count drops by one when this year's anniversary is still ahead. For a
                ' date of 15 June checked on 1 March 24 calendar years later, Yeard starts at 24,
                ' d falls after today, and 23 is shown. Dates in the current or a later year add
                ' no age.
                Yeard = todayYear - oldYear
                If Yeard > 0 Then '显示年份差
                    Dim d As Date
                    d = DateAdd(DateInterval.Year, Yeard, value)
                    If d > Today Then Yeard = Yeard - 1

                    ' The label is loaded on first use and then kept in _ageLabel.
                    If _ageLabel = "" Then
                        _ageLabel = ResourceStrings.GetString(30408)
                    End If
                    tmp = tmp & ", " & _ageLabel & " " & Yeard
                End If

                FormatLongDate = tmp

        End Select
    End Function
    Private _ageLabel As String
    ''' <summary>
    ''' Chooses the list text: company first when _nameOrder is &amp;H16, otherwise the full name.
    ''' With _nameOrder 0, or with &amp;H16 and no company, the full name may be rebuilt from its
    ''' &amp;H57 and &amp;H58 parts when the NameAs setting is nonzero. If the result is still
    ''' empty, the company is used.
    ''' </summary>
    Public Function ComposeDisplayName(ByVal fullName As String, ByVal company As String) As String
        Dim tmp As String

        Dim temp1 As String, temp2 As String

        If _nameOrder = &H16 Then
            tmp = company
        Else
            tmp = fullName
        End If

        ' And binds tighter than Or, so this reads _nameOrder = 0 Or (tmp = "" And _nameOrder =
        ' &H16).
        If _nameOrder = 0 Or tmp = "" And _nameOrder = &H16 Then

            tmp = fullName
            If tmp <> "" Then
                ' Names starting with a character whose Asc is negative keep their stored form.
                If Asc(Left(tmp, 1)) > 0 Then 'for west name 
                    Dim xNameAs As Integer
                    xNameAs = CShort(Class5.smethod_86("Setting", "NameAs", 0))
                    If xNameAs <> 0 Then
                        temp1 = _fieldHelper.FieldString(CType(&H57, Short), fullName) 'first name
                        temp2 = _fieldHelper.FieldString(CType(&H58, Short), fullName) ' last name
                        ' Reformatting happens only when both parts are found. NameAs 1 gives the
                        ' &H57 part, a comma, then the &H58 part; any other nonzero value gives
                        ' the &H58 part, a space, then the &H57 part.
                        If temp1 <> "" And temp2 <> "" Then
                            Select Case xNameAs
                                Case 1 'west
                                    tmp = temp1 & ", " & temp2
                                Case Else
                                    tmp = temp2 & " " & temp1
                            End Select
                        End If
                    End If
                End If
            End If
        End If

        If tmp = "" Then
            tmp = company
        End If

        ComposeDisplayName = tmp
    End Function
    ''' <summary>
    ''' Returns the image key FillItems uses: "COMPANY" when there is no full name, otherwise one
    ''' chosen by gender. A gender outside 0 to 2 returns Nothing.
    ''' </summary>
    Public Function GetGenderLabel(ByVal fullName As String, ByVal gender As Short) As String
        If fullName <> "" Then
            Select Case gender
                Case 0
                    GetGenderLabel = "Contact"
                Case 1 'woMan
                    GetGenderLabel = "WOMAN"
                Case 2 'Man
                    GetGenderLabel = "MAN"
            End Select
        Else
            GetGenderLabel = "COMPANY"
        End If
    End Function

    ''' <summary>
    ''' State of the last ShowData call. ShowSelectedItems replays it, and UpdateItems and
    ''' RefreshItems use it as their target list; before the first ShowData, all three do nothing.
    ''' </summary>
    Private _shownList As ListView
    Private _shownWhere As String
    Private _shownFolder As Integer
    Private _shownSubFolders As Boolean

    ''' <summary>
    ''' Fills a list with the contacts of a folder (with its subfolders when asked) that match a
    ''' condition. Contacts linked into the folder (MapList) come as ghosts "C_folder_id".
    ''' </summary>
    Public Sub ShowData(ByVal list As ListView, ByVal where As String, ByVal folderId As Integer, ByVal includeSubFolders As Boolean)
        _shownList = list
        _shownWhere = where
        _shownFolder = folderId
        _shownSubFolders = includeSubFolders
        ' BeginUpdate and EndUpdate bracket the clear and refill so the list redraws once.
        list.BeginUpdate()
        list.Items.Clear()
        FillItems(list, where, folderId, includeSubFolders, False)
        list.EndUpdate()
    End Sub

    ''' <summary>Shows the list of the last ShowData again.</summary>
    Public Sub ShowSelectedItems()
        If _shownList IsNot Nothing Then ShowData(_shownList, _shownWhere, _shownFolder, _shownSubFolders)
    End Sub

    ''' <summary>Adds the rows of new contacts (a comma list of ids) of a folder to the list shown.</summary>
    Public Sub UpdateItems(ByVal ids As String, ByVal folderId As Integer)
        ' Quotes are doubled and commas become ',', so "4,9" turns into ROWID in ('4','9').
        If _shownList IsNot Nothing Then FillItems(_shownList, "ROWID in ('" & Replace(Replace(ids, "'", "''"), ",", "','") & "')", folderId, False, False)
    End Sub

    ''' <summary>Reads the rows of changed contacts (a comma list of ids) again, where the list shows them.</summary>
    Public Sub RefreshItems(ByVal ids As String)
        ' With folderId -1 no folder filter applies and keys are always built as "C_" plus ROWID,
        ' so only rows shown under that plain key are updated. shownOnly stops new rows from being
        ' added.
        If _shownList IsNot Nothing Then FillItems(_shownList, "ROWID in ('" & Replace(Replace(ids, "'", "''"), ",", "','") & "')", -1, False, True)
    End Sub

    ''' <summary>Takes ghosts ("C_folder_id", comma separated) out of their folders: the folder leaves the contact's MapList.</summary>
    Public Sub RemoveLinked(ByVal keys As String)
        ' For "C_3_12", parts(1) is 3 and parts(2) is 12, and ",3," in MapList becomes ","; so
        ' ",3,7," turns into ",7,". Keys with fewer than three parts, such as a plain "C_12", are
        ' skipped.
        For Each key As String In Split(keys, ",")
            Dim parts() As String = Split(key, "_")
            If parts.Length < 3 Then Continue For
            Class5.dbcontact_0.Execute("update main set MapList=replace(MapList,'," & CInt(Val(parts(1))) & ",',',') where ROWID=" & CInt(Val(parts(2))), True)
        Next
    End Sub

    ''' <summary>The dated entries of the current contact of the contact file.</summary>
    Public Function GetContactDates() As String
        ' Builds an Item from the string form of Class5.dbcontact_0.GetPointer() and hands it to
        ' the overload above.
        Return GetContactDates(New WinPIM15.DBContact.Item(CStr(Class5.dbcontact_0.GetPointer())))
    End Function

    ''' <summary>Adds (or, with shownOnly, only refreshes) the rows of the contacts that match; folderId -1 takes every folder.</summary>
    Private Sub FillItems(ByVal list As ListView, ByVal where As String, ByVal folderId As Integer, ByVal includeSubFolders As Boolean, ByVal shownOnly As Boolean)
        ' Column order is loaded on first use.
        If Class5.ColumnOrder Is Nothing Then LoadColumnTypes()
        Dim folders As String = CStr(folderId)
        ' folders starts as the single id, and GetCategoryIds extends it when subfolders are
        ' wanted.
        If includeSubFolders Then Class5.GetCategoryIds(Class5.dbcontact_0, folderId, folders)
        Dim indexList As String = ""
        ' Rows come out as ROWID, FullName, CompanyName, Gender, Parent, MapList, then any display
        ' fields MergeFieldList adds, then TaskTag last; FillSubItems relies on that order. Rows
        ' with a non-empty DeletedTime or with Type 9 are excluded.
        Dim sql As String = "select " & MergeFieldList("ROWID,FullName,CompanyName,Gender,Parent,MapList", indexList) & ",TaskTag from main where length(DeletedTime)=0 and Type<>9"
        ' A row belongs to the folder when its Parent is among folders or its MapList holds
        ' ",folderId,".
        If folderId >= 0 Then sql = sql & " and (Parent in (" & folders & ") or instr(MapList,'," & folderId & ",'))"
        If where <> "" Then sql = sql & " and (" & where & ")"
        Dim rows As String = Class5.dbcontact_0.Query(sql)
        If rows = "" Then Exit Sub
        Dim columnMap() As String = Split(indexList, ",")
        For Each row As String In Split(rows, vbNullChar)
            Dim values() As String = Split(row, Chr(1))
            Dim key As String = "C_" & values(0)
            Dim imageKey As String = GetGenderLabel(values(1), CShort(Val(values(3))))
            ' A row that matched only through MapList is a ghost: its key becomes "C_folder_id"
            ' and its image key gets the GHOSTED_ prefix, so one contact can appear as itself and
            ' once per linked folder.
            If folderId >= 0 AndAlso InStr("," & folders & ",", "," & values(4) & ",") = 0 Then
                key = "C_" & folderId & "_" & values(0)
                imageKey = "GHOSTED_" & imageKey
            End If
            Dim item As ListViewItem
            ' An existing row is reused with its group and subitems cleared and is rebuilt in
            ' place.
            If list.Items.ContainsKey(key) Then
                item = list.Items(key)
                item.Group = Nothing
                item.SubItems.Clear()
            ElseIf shownOnly Then
                Continue For
            Else
                item = list.Items.Add(key, "", imageKey)
            End If
            item.Text = ComposeDisplayName(values(1), values(2))
            item.ImageKey = imageKey
            If item.Text <> "" Then SetSortKey(item)
            FillSubItems(item, values, columnMap)
        Next
    End Sub

    ''' <summary>
    ''' Empties the calendar collection without loading it again.
    ''' </summary>
    Private Sub ClearRecords()
        xl_DateView.Clear()
    End Sub
    ''' <summary>
    ''' Rebuilds xl_DateView with flagged contacts from folder 1 and its subfolders, but only in
    ''' views 7 and 9 with no filter active; view 7 also needs ShowTasksInCalendar. The showInDue
    ''' argument is always replaced by the ShowInDue setting, which can only be True in view 7.
    ''' </summary>
    Public Sub LoadCalendarTasks(ByVal startDate As Date, ByVal days As Short, Optional ByVal showInDue As Boolean = False)
        Dim tmp As String, items() As String, item() As String
        Dim d2 As Date

        Dim h As Boolean
        Dim DateView As ContactRecord
        Dim i As Short

        Dim d3 As Date
        Dim tag As Byte
        Dim h1 As Boolean
        Dim folderIds As String

        xl_DateView.Clear()

        If (Class5.CurrentView = &H7 Or Class5.CurrentView = &H9) And Class5.IsFiltered = False Then 'task
            If (CBool(Class5.smethod_86("Calendar", "ShowTasksInCalendar", 1)) Or Class5.CurrentView = &H9) Then

                showInDue = CBool(Class5.smethod_86("Calendar", "ShowInDue", 1)) And Class5.CurrentView = &H7

                Dim mydate As Date
                ' The window runs from startDate to startDate plus days.
                mydate = startDate.AddDays(days)
                xl_DateView.Clear()

                Dim bShowComplete As Boolean
                bShowComplete = CBool(Class5.smethod_86("Calendar", "ShowDoneTasksInCalendar", 1))

                Class5.GetCategoryIds(Class5.dbcontact_0, 1, folderIds)
                tmp = Class5.dbcontact_0.Query("select ROWID,FullName,CompanyName,TaskDate,TaskTag,Attachments,Categories,Creator,Modifier,ReadAccess,ModifyAccess,CREATETIME,ModifyTime from [main] where length(DeletedTime)=0 and TaskTag>0 and Parent in (" & folderIds & ")")
                If tmp = "" Then Exit Sub

                items = Split(tmp, vbNullChar)
                For i = 0 To CType(UBound(items), Short)
                    h = False
                    item = Split(items(i), Chr(1))
                    ' Columns follow the select: item(3) is TaskDate and item(4) is TaskTag. An
                    ' empty TaskDate leaves d2 at Nothing, and that row is not shown.
                    d2 = If(item(3) <> "", CDate(item(3)), Nothing)
                    tag = CByte(item(4))
                    If d2 <> Nothing Then
                        ' d3 is the due day, GetFlagDays(tag) days after the start.
                        d3 = d2.AddDays(Class5.mailModule.GetFlagDays(tag))

                        ' Bit &H2 of TaskTag chooses between the two branches below: clear means
                        ' unfinished, set means finished.
                        h1 = Not ((tag And &H2) = 0)

                        ' Unfinished tasks whose start or due day has passed are moved to today,
                        ' and they show whenever they start by the window's end. For example, a
                        ' task started three days ago with a two-day span gets both dates set to
                        ' today.
                        If Not h1 Then 'a uncomplete task
                            If d2 < Today Then
                                d2 = Today
                            End If
                            If d3 < Today Then
                                d3 = Today
                            End If
                            h = (mydate >= d2) Or (startDate = Nothing)
                        Else
                            ' Finished tasks show only when ShowDoneTasksInCalendar is on and
                            ' their start day lies inside the window.
                            If bShowComplete Then
                                h = (d2 >= startDate And d2 <= mydate) Or (startDate = Nothing)
                            End If
                        End If
                    End If
                    If h Then
                        DateView = New ContactRecord
                        With DateView
                            ' FillRecord sets Birthday from the raw TaskDate; the next line
                            ' overwrites it with the clamped d2.
                            FillRecord(DateView, item)
                            .Birthday = d2

                            ' The shown day is the start day, or the due day for unfinished tasks
                            ' when showInDue is set.
                            If Not (h1) Then
                                If Not (showInDue) Then
                                    .Date = d2
                                Else
                                    .Date = d3
                                End If
                            Else
                                .Date = d2
                            End If
                            ' RefreshRecords and SelectTask look entries up by this "C_" plus
                            ' ROWID key.
                            xl_DateView.Add(DateView, "C_" & item(0))
                        End With
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Collects the ids already held in xl_DateView and reads only those again through
    ''' RefreshRecords; other ids are ignored. Each id must be numeric, since it is compared through
    ''' CDbl.
    ''' </summary>
    Public Sub RemoveContactIds(ByVal ids As String)
        Dim s1 As String, items() As String
        items = Split(ids, ",")
        Dim i As Integer, j As Integer
        Dim DateView As ContactRecord
        For i = 0 To items.Length - 1
            For j = 1 To xl_DateView.Count
                DateView = CType(xl_DateView.Item(j), ContactRecord)
                If DateView.Id = CDbl(items(i)) Then 'ID match
                    Class5.AppendDelimited(s1, items(i), ",", False)
                    Exit For
                End If
            Next
        Next i

        If s1 <> "" Then
            RefreshRecords(s1)
        End If
    End Sub
    ''' <summary>
    ''' Reads the listed contacts again with the same 13-column query as LoadCalendarTasks and puts
    ''' each back under "C_" plus ROWID. A key already present has its shown day worked out again
    ''' with the same clamping and ShowInDue rule, then is removed and re-added at the end of the
    ''' collection. A key not yet present is added with Date at its default.
    ''' </summary>
    Private Sub RefreshRecords(ByVal ids As String)
        Dim temp As String, items() As String, item() As String
        Dim DateView As ContactRecord
        Dim i As Short

        temp = Class5.dbcontact_0.Query("select ROWID,FullName,CompanyName,TaskDate,TaskTag,Attachments,Categories,Creator,Modifier,ReadAccess,ModifyAccess,CREATETIME,ModifyTime from [main] where ROWID in ('" & Replace(Replace(ids, "'", "''"), ",", "','") & "')")
        If temp = "" Then Exit Sub

        items = Split(temp, vbNullChar)
        For i = 0 To CType(UBound(items), Short)
            item = Split(items(i), Chr(1))
            DateView = New ContactRecord
            FillRecord(DateView, item)

            If xl_DateView.Contains("C_" & item(0)) Then
                With DateView
                    .Date = .Birthday
                    ' Applies only to a dated task whose bit &H2 is clear: Birthday and the due
                    ' day are clamped to today.
                    If .Birthday <> Nothing And (CByte(item(4)) And &H2) = 0 Then
                        Dim d3 As Date = .Birthday.AddDays(Class5.mailModule.GetFlagDays(CByte(item(4))))
                        If .Birthday < Today Then .Birthday = Today
                        If d3 < Today Then d3 = Today
                        .Date = .Birthday
                        If CBool(Class5.smethod_86("Calendar", "ShowInDue", 1)) And Class5.CurrentView = &H7 Then .Date = d3
                    End If
                End With
                xl_DateView.Remove("C_" & item(0))
            End If

            xl_DateView.Add(DateView, "C_" & item(0))

        Next
    End Sub

    ''' <summary>
    ''' Fills the record by position from the 13-column calendar query. ROWID, FullName,
    ''' CompanyName, TaskDate, TaskTag, Attachments, Categories, Creator, Modifier, ReadAccess,
    ''' ModifyAccess, CREATETIME and ModifyTime go, in that order, into Id, NickName, FullName,
    ''' Birthday, ContactType, Company, Remark, Address, Email, Website, Tag, CreatedTime and
    ''' ModifiedTime. Text converts to Integer on assignment, so a non-numeric ROWID or TaskTag
    ''' fails.
    ''' </summary>
    Private Sub FillRecord(ByRef record As ContactRecord, ByVal fields() As String)
        With record
            .Id = fields(0)
            .NickName = fields(1)
            .FullName = fields(2)
            .ContactType = fields(4)
            .Birthday = Class5.ParseDate(fields(3))
            .Company = fields(5)
            .Remark = fields(6)
            .Address = fields(7)
            .Email = fields(8)
            .Website = fields(9)
            .Tag = fields(10)
            .CreatedTime = Class5.ParseDate(fields(11))
            .ModifiedTime = Class5.ParseDate(fields(12))
        End With
    End Sub
    ''' <summary>
    ''' Returns the ids of entries whose shown Date equals value exactly, as "CT_" plus id joined by
    ''' commas; a time part on either side prevents a match.
    ''' </summary>
    Public Function GetTaskIdsOnDate(ByVal value As Date) As String
        Dim i As Short, item As ContactRecord
        Dim s As String
        For i = 1 To CType(xl_DateView.Count, Short)
            item = CType(xl_DateView.Item(i), ContactRecord)
            If item.Date = value Then
                If s <> "" Then s = s & ","
                s = s & "CT_" & CType(item.Id, String)
            End If
        Next
        GetTaskIdsOnDate = s
    End Function

    ''' <summary>
    ''' Returns the same "CT_" key list as GetTaskIdsOnDate, but for every entry, in collection
    ''' order.
    ''' </summary>
    Public Function GetAllTaskKeys() As String
        Dim i As Short, item As ContactRecord
        Dim s As String
        For i = 1 To CType(xl_DateView.Count, Short)
            item = CType(xl_DateView.Item(i), ContactRecord)
            If s <> "" Then s = s & ","
            s = s & "CT_" & CType(item.Id, String)
        Next
        GetAllTaskKeys = s
    End Function
    ''' <summary>
    ''' Loads the contact into xl_DateView when it is missing, then makes it current. If no row
    ''' exists for the id, the keyed lookup raises an error.
    ''' </summary>
    Public Sub SelectTask(ByVal id As Integer)
        If Not xl_DateView.Contains("C_" & id) Then
            RefreshRecords(id)
        End If
        _currentRecord = xl_DateView("C_" & CType(id, String))
    End Sub
    ''' <summary>
    ''' Maps a field id to the value stored in _currentRecord. Following FillRecord, &amp;H16
    ''' returns the CompanyName column and &amp;H27 the FullName one. Ids not listed return Nothing.
    ''' </summary>
    Public Function GetRecordField(ByVal field As WinPIM15.DBContact.ContactFields) As Object
        With _currentRecord
            Select Case field
                Case &H16 '22
                    Return (.FullName)
                Case &H27 '39
                    Return (.NickName)
                Case &H2A '42
                    Return (.Company)
                Case &H49 '73
                    Return (.Birthday)
                Case &H4A '74
                    Return (.ContactType)
                Case &H4E '78
                    Return (.Remark)
                Case &H50 '80
                    Return (.ModifiedTime)
                Case &H51 '81
                    Return (.CreatedTime)
                Case &H52 '82
                    Return (.Address)
                Case &H53 '83
                    Return (.Email)
                Case &H54 '84
                    Return (.Website)
                Case &H55 '85
                    Return (.Tag)
            End Select
        End With
    End Function

    ''' <summary>
    ''' Turns one search rule into an SQL condition. op picks the operator: 1 to 6 are plain
    ''' comparisons, 7 is between, and 8 and 9 make d1 "&gt;0" or "=0" for contains tests. fieldId
    ''' picks how the value is written, and user fields first look up the ROWID for the given name
    ''' in the users table.
    ''' </summary>
    Public Function BuildCondition(ByVal fieldId As Integer, ByVal subField As Integer, ByVal op As Integer, ByVal value As String, ByVal optionValue As Integer) As String
        Dim tmp As String
        Dim d As String
        Dim hz As String, d1 As String, dayFrom As String, dayTo As String

        Select Case op
            Case 1
                hz = "="
            Case 2
                hz = ">"
            Case 3
                hz = ">="
            Case 4
                hz = "<"
            Case 5
                hz = "<="
            Case 6
                hz = "<>"
            Case 7
                hz = " between "
            Case 8
                hz = "="
                d1 = ">0"
            Case 9
                hz = "<>"
                d1 = "=0"
        End Select

        Select Case fieldId
            Case -99 'All Field
                tmp = Class5.common_0.InAllFields(30110, value, "")
            Case 201 'zodiac sign of the birthday
                GetZodiacRange(optionValue, dayFrom, dayTo)
                ' Only "<>" negates the range; any other operator is taken as inside it. Capricorn
                ' (9) runs past the year end, so inside means mmdd >= "1222" or <= "0120", and
                ' outside means between those two, joined by and.
                If hz = "<>" Then
                    If optionValue = &H9 Then
                        tmp = "Format$(Birthday,'mmdd') >'" & dayTo & "' and Format$(Birthday,'mmdd')<'" & dayFrom & "'"
                    Else
                        tmp = "Format$(Birthday,'mmdd') <'" & dayFrom & "' or Format$(Birthday,'mmdd')>'" & dayTo & "'"

                    End If
                Else
                    If optionValue <> &H9 Then
                        tmp = "Format$(Birthday,'mmdd') between '" & dayFrom & "' and '" & dayTo & "'"
                    Else
                        tmp = "Format$(Birthday,'mmdd') >='" & dayFrom & "' or Format$(Birthday,'mmdd')<='" & dayTo & "'"
                    End If
                End If
            Case &H35 'RemindBirthday
                ' A nonzero optionValue compares RemindBirthday with 0, and zero compares it with
                ' 1.
                tmp = "RemindBirthday" & hz & IIf(optionValue, 0, 1)
            Case &H28 'Sex
                tmp = "Gender" & hz & CType(optionValue, String)
            Case &H49
                ' TaskTag>0 is produced for "=" with option 0 or "<>" with option 1; every other
                ' pairing gives TaskTag=0.
                If (hz = "=" And optionValue = 0) Or (hz = "<>" And optionValue = 1) Then
                    tmp = "TaskTag>0"
                Else
                    tmp = "TaskTag=0"
                End If

            Case &H52, &H53
                d = Class5.dbcontact_0.Query("select ROWID from users where name='" & Replace(value, "'", "''") & "'")
                tmp = Class5.dbcontact_0.FieldName(CShort(fieldId)) & hz & "'" & d & "'"
            Case &H55
                d = Class5.dbcontact_0.Query("select ROWID from users where name='" & Replace(value, "'", "''") & "'")
                ' Access lists are matched as ",id,". Operators other than 8 and 9 leave d1 empty,
                ' so the bare instr value is used.
                tmp = "instr(ModifyAccess,'," & d & ",')" & d1
            Case &H54
                d = Class5.dbcontact_0.Query("select ROWID from users where name='" & Replace(value, "'", "''") & "'")
                tmp = "instr(ReadAccess,'," & d & ",')" & d1
            Case &H33, &H50, &H51
                tmp = Class5.BuildFieldCondition(Class5.dbcontact_0, fieldId, subField, hz, value)
            Case &H4E ' TextLen.
                tmp = Class5.BuildTextCondition(Class5.dbcontact_0, hz, d1, value, optionValue)
            Case Else
                tmp = Class5.common_0.InAllFields(30110, value, Class5.dbcontact_0.FieldName(CShort(fieldId)))
        End Select
        BuildCondition = tmp
    End Function
    ''' <summary>
    ''' Sets the range as zero-padded "mmdd" text so string comparison follows calendar order. Sign
    ''' 9 is the only range whose end comes before its start. A sign outside 0 to 11 leaves both
    ''' strings unchanged.
    ''' </summary>
    Private Sub GetZodiacRange(ByVal sign As Short, ByRef dayFrom As String, ByRef dayTo As String)
        Select Case sign
            Case 0 'Aries
                dayFrom = "0321"
                dayTo = "0420"
            Case 1 'Taurus
                dayFrom = "0421"
                dayTo = "0521"
            Case 2 'Gemini
                dayFrom = "0522"
                dayTo = "0621"
            Case 3 'Cancer
                dayFrom = "0622"
                dayTo = "0722"
            Case 4 'Leo
                dayFrom = "0723"
                dayTo = "0823"
            Case 5 'Virgo
                dayFrom = "0824"
                dayTo = "0923"
            Case 6 'Libra
                dayFrom = "0924"
                dayTo = "1023"
            Case 7 'Scorpio
                dayFrom = "1024"
                dayTo = "1122"
            Case 8 'Sagittarius
                dayFrom = "1123"
                dayTo = "1221"
            Case 9 'Capricorn
                dayFrom = "1222"
                dayTo = "0120"
            Case 10 'Aquarius
                dayFrom = "0121"
                dayTo = "0219"
            Case 11 'Pisces
                dayFrom = "0220"
                dayTo = "0320"
        End Select

    End Sub
    ''' <summary>
    ''' Exports the listed contacts as vCard text built by ExportvCard: one file per contact, named
    ''' from its full name, or all of them into path when singleFile is set. Only targets for which
    ''' Class5.smethod_103 returns True are written. The charset passed is UTF-8 or the name of the
    ''' default code page.
    ''' </summary>
    Public Sub ExportVCards(ByVal ids As String, ByVal path As String, Optional ByVal singleFile As Boolean = False, Optional ByVal useUtf8 As Boolean = False, Optional ByVal progress As ProgressBar = Nothing)
        Dim tmp As String
        Dim i As Integer, filename As String
        Dim b As StringBuilder

        If ids <> "" Then
            ' FullName comes first so that item(0) can name the per-contact file; CustomField1 to
            ' CustomField20 are appended after UID.
            tmp = "FullName,Gender,Birthday,NickName,CompanyName,Department,JobTitle,BusinessTelephoneNumber,BusinessTelephone2Number,HomeTelephoneNumber,HomeTelephone2Number,MobileTelephoneNumber,MobileTelephone2Number,PagerNumber,BusinessFaxNumber,HomeFaxNumber,"
            tmp = tmp & "OfficeLocation,BusinessAddress,BusinessAddressPostalCode,DefaultAddress,BusinessAddressCity,BusinessAddressState, BusinessAddressCountry,"
            tmp = tmp & "HomeAddress,HomeAddressPostalCode,HomeAddressCity,HomeAddressState,HomeAddressCountry,"
            tmp = tmp & "OtherAddress,OtherAddressPostalCode,OtherAddressCity,OtherAddressState,OtherAddressCountry,"
            tmp = tmp & "WebPage,BusinessHomePage,ICQ,EmailAddress,Email2Address,Spouse,Messenger,Categories,QQ,Note,UID"

            For i = 1 To 20
                tmp = tmp & ",CustomField" & i

            Next i
            ids = Replace(Replace(ids, "'", "''"), ",", "','")
            tmp = Class5.dbcontact_0.Query("select " & tmp & " from main where rowid in ('" & ids & "')")
            Dim item() As String, items() As String
            items = Split(tmp, vbNullChar)
            If Not progress Is Nothing Then
                ' Maximum is the row count, and the loop's end sets the bar to it.
                progress.Maximum = UBound(items) + 1
            End If
            For i = 0 To UBound(items)
                ' i / 10 = i \ 10 holds only for multiples of ten, so the bar moves every tenth
                ' row. With 25 rows, Maximum is 25, the values go 1, 11, 21, and the end sets 25.
                If ((i / 10) = (i \ 10)) And (progress IsNot Nothing) Then
                    progress.Value = i + 1
                End If
                item = Split(items(i), Chr(1))
                ' In single-file mode the name is set to path once, while the builder is still
                ' Nothing.
                If singleFile Then
                    If b Is Nothing Then
                        filename = path
                    End If
                Else
                    filename = Class5.smethod_92(path, Class5.smethod_74(item(0), " ") & ".vcf")
                End If

                If Class5.smethod_103(filename) Then
                    ' A single file shares one builder across all rows, while separate files start
                    ' a fresh builder for each row and write it at once.
                    If (singleFile And b Is Nothing) Or (Not singleFile) Then
                        b = New StringBuilder
                    End If
                    Call Class5.dbcontact_0.ExportvCard(item, b, IIf(useUtf8, "UTF-8", Class5.GetCharsetName(Encoding.Default.CodePage)))

                    If Not singleFile Then
                        System.IO.File.WriteAllText(filename, b.ToString())
                    End If
                End If
            Next i

            If progress IsNot Nothing Then
                progress.Value = progress.Maximum
            End If

            ' The single file is written once after all rows, and only when at least one row
            ' passed the smethod_103 check.
            If singleFile And b IsNot Nothing Then
                System.IO.File.WriteAllText(filename, b.ToString())
            End If

        End If
    End Sub
End Class
End Namespace
