Imports System.IO
Imports System.Text
Imports Microsoft.Win32

Namespace WinPIM15
    ''' <summary>
    ''' Helpers of the library: language texts applied to forms and menus, date and text helpers,
    ''' settings (app-wide values in the registry, or in winpim.ini beside the program when it runs
    ''' portable; the per-user settings file of the data folder), small choosers (category,
    ''' access, folder, contacts, a value), sounds and the options table of the data folder
    ''' (InfoDB). The program holds one object (objCommon); the members need no object.
    ''' </summary>
    Public Class Common
        ''' <summary>The texts of Boolean values in the CSV files.</summary>
        Public Const string_pim_true As String = "true"
        Public Const string_pim_false As String = "false"

        ''' <summary>Sounds: the program's own (by index) or the recycle bin's.</summary>
        Public Enum YQSound
            YQ_DEFAULT = 0
            Delete = 2
            OPTYPE_DEL = 2
        End Enum

        Private Const AppSettingsKey As String = "Software\VB and VBA Program Settings\"
        Private Const TrialDays As Integer = 30
        Private Shared ReadOnly instance As New Common
        Private Shared info As InfoTable

        Public Shared ReadOnly Property objCommon() As Common
            Get
                Return instance
            End Get
        End Property

#Region "Language texts"
        ''' <summary>Replaces the numeric captions of a form (its controls, columns, menus) by their texts.</summary>
        Public Shared Sub ResourceLoadFormStrings(ByVal form As Object)
            Dim control As Control = TryCast(form, Control)
            If control Is Nothing Then Return
            ' A browser has no caption: setting its Text throws.
            If Not TypeOf control Is WebBrowserBase Then control.Text = Translate(control.Text)
            For Each child As Control In control.Controls
                ResourceLoadFormStrings(child)
            Next
            If TypeOf control Is ListView Then
                For Each column As ColumnHeader In DirectCast(control, ListView).Columns
                    column.Text = Translate(column.Text)
                Next
            ElseIf TypeOf control Is ToolStrip Then
                For Each item As ToolStripItem In DirectCast(control, ToolStrip).Items
                    TranslateMenuItem(item)
                Next
            End If
            If control.ContextMenuStrip IsNot Nothing Then ResourceLoadMenuStrings(control.ContextMenuStrip)
        End Sub

        ''' <summary>Replaces the numeric captions of a menu and its submenus.</summary>
        Public Shared Sub ResourceLoadMenuStrings(ByVal menu As Object)
            Dim strip As ToolStrip = TryCast(menu, ToolStrip)
            If strip Is Nothing Then Return
            For Each item As ToolStripItem In strip.Items
                TranslateMenuItem(item)
            Next
        End Sub

        ''' <summary>Replaces the numeric captions of a ribbon item and the items inside it.</summary>
        Public Shared Sub ResourceLoadRibbonStrings(ByVal ribbonItem As Object)
            If ribbonItem Is Nothing Then Return
            Try
                ribbonItem.Text = Translate(CStr(ribbonItem.Text))
            Catch ex As MissingMemberException
            End Try
            Dim items As Object = Nothing
            Try
                items = ribbonItem.Items
            Catch ex As MissingMemberException
            End Try
            If items Is Nothing Then Return
            For Each child As Object In items
                ResourceLoadRibbonStrings(child)
            Next
        End Sub

        Private Shared Sub TranslateMenuItem(ByVal item As ToolStripItem)
            item.Text = Translate(item.Text)
            If TypeOf item Is ToolStripDropDownItem Then
                For Each child As ToolStripItem In DirectCast(item, ToolStripDropDownItem).DropDownItems
                    TranslateMenuItem(child)
                Next
            End If
        End Sub

        Private Shared Function Translate(ByVal text As String) As String
            Dim id As Integer
            If text IsNot Nothing AndAlso Integer.TryParse(text.Trim(), id) AndAlso id > 0 Then Return Language.GetString(id)
            Return text
        End Function

        ''' <summary>Reads the language texts again (after the language or its file changed).</summary>
        Public Sub UpdateSettings()
            Language.Reload()
        End Sub
#End Region

#Region "Dates"
        ''' <summary>The given day of the month of a date; negative days count from its end (-1 the last).</summary>
        Public Shared Function DateInSameMonth(ByVal value As Date, ByVal day As Integer) As Date
            Dim days As Integer = Date.DaysInMonth(value.Year, value.Month)
            If day < 0 Then day = days + 1 + day
            Return New Date(value.Year, value.Month, Math.Max(1, Math.Min(day, days)))
        End Function

        ''' <summary>The days of the month of a date, or of the month and year given (0 for the date's).</summary>
        Public Shared Function DaysInMonth(ByVal value As Date, Optional ByVal month As Integer = 0, Optional ByVal year As Integer = 0) As Short
            Return CShort(Date.DaysInMonth(If(year > 0, year, value.Year), If(month > 0, month, value.Month)))
        End Function

        ''' <summary>The time of day of a date alone (#12:00:00 AM# for a date without time).</summary>
        Public Shared Function TimeValueEx(ByVal value As Date) As Date
            Return New Date(value.TimeOfDay.Ticks)
        End Function

        ''' <summary>
        ''' A date as a list shows it: the time alone for today, the weekday and time within the
        ''' last week, else the date (with the time when it has one).
        ''' </summary>
        Public Shared Function FriendlyDate(ByVal value As Date) As String
            If value = New Date Then Return ""
            Dim hasTime As Boolean = value.TimeOfDay.Ticks <> 0
            If hasTime AndAlso value.Date = Today Then Return value.ToShortTimeString()
            If hasTime AndAlso value.Date < Today AndAlso value.Date > Today.AddDays(-7) Then
                Return WeekdayName(Weekday(value), True) & " " & value.ToShortTimeString()
            End If
            Return value.ToShortDateString() & If(hasTime, " " & value.ToShortTimeString(), "")
        End Function

        ''' <summary>Which of its weekday in the month the date is (1 for the first Monday ...).</summary>
        Public Shared Function WeekDayNumberInMonth(ByVal value As Date) As Short
            Return CShort((value.Day - 1) \ 7 + 1)
        End Function

        ''' <summary>Easter Sunday of a year (Gregorian calendar).</summary>
        Public Shared Function EasterDate(ByVal year As Short) As Date
            Dim a As Integer = year Mod 19, b As Integer = year \ 100, c As Integer = year Mod 100
            Dim h As Integer = (19 * a + b - b \ 4 - (b - (b + 8) \ 25 + 1) \ 3 + 15) Mod 30
            Dim l As Integer = (32 + 2 * (b Mod 4) + 2 * (c \ 4) - h - c Mod 4) Mod 7
            Dim m As Integer = (a + 11 * h + 22 * l) \ 451
            Dim n As Integer = h + l - 7 * m + 114
            Return New Date(year, n \ 31, n Mod 31 + 1)
        End Function
#End Region

#Region "Text and files"
        ''' <summary>A CSV value without the quotes around it ("" inside stands for one quote).</summary>
        Public Shared Function StripQuote(ByVal text As String) As String
            text = Trim(text & "")
            If text.Length >= 2 AndAlso text.StartsWith("""") AndAlso text.EndsWith("""") Then text = text.Substring(1, text.Length - 2).Replace("""""", """")
            Return text
        End Function

        ''' <summary>
        ''' The encoding of a text file: its byte order mark, else UTF-8 when its first bytes
        ''' (up to maxBytes) are valid UTF-8 with other than ASCII characters, else the system's.
        ''' charset gets the encoding's name. The flag is accepted as the callers pass it.
        ''' </summary>
        Public Shared Function detectTextEncoding(ByVal fileName As String, ByRef charset As String, Optional ByVal maxBytes As Integer = 10000, Optional ByVal flag As Boolean = False) As Encoding
            Dim bytes() As Byte
            Using stream As New FileStream(fileName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
                ReDim bytes(CInt(Math.Min(stream.Length, maxBytes)) - 1)
                stream.Read(bytes, 0, bytes.Length)
            End Using
            Dim result As Encoding = EncodingOf(bytes)
            charset = result.WebName
            Return result
        End Function

        ''' <summary>
        ''' The encoding of downloaded or stored text (found from its first maxBytes as for a file);
        ''' text gets the whole text, without its byte order mark. The flag is accepted as the
        ''' callers pass it.
        ''' </summary>
        Public Shared Function detectTextEncoding(ByVal bytes() As Byte, ByRef text As String, Optional ByVal maxBytes As Integer = 10000, Optional ByVal flag As Boolean = False) As Encoding
            If bytes Is Nothing Then bytes = New Byte() {}
            Dim head(Math.Min(bytes.Length, maxBytes) - 1) As Byte
            Array.Copy(bytes, head, head.Length)
            Dim result As Encoding = EncodingOf(head)
            Dim mark() As Byte = result.GetPreamble()
            Dim skip As Integer = If(head.Take(mark.Length).SequenceEqual(mark), mark.Length, 0)
            text = result.GetString(bytes, skip, bytes.Length - skip)
            Return result
        End Function

        Private Shared Function EncodingOf(ByVal bytes() As Byte) As Encoding
            If bytes.Length >= 3 AndAlso bytes(0) = &HEF AndAlso bytes(1) = &HBB AndAlso bytes(2) = &HBF Then Return Encoding.UTF8
            If bytes.Length >= 2 AndAlso bytes(0) = &HFF AndAlso bytes(1) = &HFE Then Return Encoding.Unicode
            If bytes.Length >= 2 AndAlso bytes(0) = &HFE AndAlso bytes(1) = &HFF Then Return Encoding.BigEndianUnicode
            If IsUtf8(bytes) Then Return Encoding.UTF8
            Return Encoding.Default
        End Function

        ' Valid UTF-8 with at least one multi-byte character; a sequence cut at the end counts.
        Private Shared Function IsUtf8(ByVal bytes() As Byte) As Boolean
            Dim i As Integer, multi As Boolean
            Do While i < bytes.Length
                Dim b As Byte = bytes(i)
                Dim follow As Integer = If(b < &H80, 0, If((b And &HE0) = &HC0, 1, If((b And &HF0) = &HE0, 2, If((b And &HF8) = &HF0, 3, -1))))
                If follow < 0 Then Return False
                For k As Integer = 1 To follow
                    If i + k >= bytes.Length Then Return multi
                    If (bytes(i + k) And &HC0) <> &H80 Then Return False
                Next
                If follow > 0 Then multi = True
                i += follow + 1
            Loop
            Return multi
        End Function

        ''' <summary>The text of a file, in the encoding detectTextEncoding finds; "" when it cannot be read. The flag is accepted as the callers pass it.</summary>
        Public Shared Function GetFileContent(ByVal fileName As String, Optional ByVal flag As Boolean = False) As String
            fileName = LocalPath(fileName)
            If Not File.Exists(fileName) Then Return ""
            Try
                Return File.ReadAllText(fileName, detectTextEncoding(fileName, ""))
            Catch ex As IOException
                Return ""
            End Try
        End Function

        ''' <summary>
        ''' A file fetched from the database server of a network data folder. This library keeps
        ''' its data in local files and reaches no such server, so nothing is fetched ("").
        ''' </summary>
        Public Shared Function GetFileFromServer(ByVal fileName As String, ByVal kind As Integer, ByVal extra As String) As String
            Return ""
        End Function

        ''' <summary>A name that can be a file name: characters a file name cannot hold become "_". The folder is accepted as the callers pass it.</summary>
        Public Shared Function GetValidFileName(ByVal name As String, Optional ByVal folder As String = "") As String
            Dim result As New StringBuilder(Trim(name & ""))
            For Each c As Char In Path.GetInvalidFileNameChars().Concat("\/:*?""<>|".ToCharArray())
                result.Replace(c, "_"c)
            Next
            Return result.ToString()
        End Function

        ''' <summary>
        ''' A path for a file of this name in the folder (the temporary folder when ""): with
        ''' replace an existing file of the name is deleted, else a free name is chosen. The last
        ''' argument is accepted as the callers pass it.
        ''' </summary>
        Public Shared Function GetTempFileName(ByVal name As String, ByVal replace As Boolean, Optional ByVal folder As String = "", Optional ByVal flags As Integer = 0) As String
            If folder = "" Then folder = Path.GetTempPath()
            Dim target As String = Path.Combine(LocalPath(folder), name), n As Integer = 1
            If replace Then
                If File.Exists(target) Then File.Delete(target)
                Return target
            End If
            Do While File.Exists(target)
                n += 1
                target = Path.Combine(LocalPath(folder), Path.GetFileNameWithoutExtension(name) & "(" & n & ")" & Path.GetExtension(name))
            Loop
            Return target
        End Function

        ''' <summary>Saves a document in the attach folder of the data folder under a free name; returns its path.</summary>
        Public Shared Function SaveDocument(ByVal data() As Byte, ByVal name As String) As String
            Dim folder As String = DataFolder() & "attach\"
            Directory.CreateDirectory(LocalPath(folder))
            name = GetValidFileName(name)
            Dim target As String = folder & name, n As Integer = 1
            Do While File.Exists(LocalPath(target))
                n += 1
                target = folder & Path.GetFileNameWithoutExtension(name) & "(" & n & ")" & Path.GetExtension(name)
            Loop
            File.WriteAllBytes(LocalPath(target), data)
            Return target
        End Function

        ''' <summary>The file names of an attachment list ("?" between the paths), one a line.</summary>
        Public Shared Function GetAttachInfo(ByVal attachments As String) As String
            Dim names As New List(Of String)
            For Each part As String In Split(attachments & "", "?")
                If Trim(part) <> "" Then names.Add(Path.GetFileName(part.Replace("\"c, "/"c)))
            Next
            Return String.Join(vbCrLf, names)
        End Function

        ''' <summary>A tool tip text with its long lines broken at spaces, 60 characters at most.</summary>
        Public Shared Function GetFormattedTips(ByVal text As String) As String
            Dim result As New StringBuilder
            For Each line As String In Split(Replace(text & "", vbCrLf, vbLf), vbLf)
                Do While line.Length > 60
                    Dim cut As Integer = line.LastIndexOf(" "c, 60)
                    If cut <= 0 Then cut = 60
                    result.Append(line.Substring(0, cut).TrimEnd() & vbCrLf)
                    line = line.Substring(cut).TrimStart()
                Loop
                result.Append(line & vbCrLf)
            Next
            Return result.ToString().TrimEnd(ChrW(13), ChrW(10))
        End Function

        ''' <summary>Decodes quoted-printable text in the given character set (the default one when unknown).</summary>
        Public Shared Function Decoding_Q_P(ByVal text As String, Optional ByVal extra As String = "", Optional ByVal charset As String = "") As String
            Dim bytes As New List(Of Byte)
            text = Replace(Replace(text & "", "=" & vbCrLf, ""), "=" & vbLf, "")
            Dim i As Integer
            Do While i < text.Length
                Dim code As Integer
                If text(i) = "="c AndAlso i + 2 < text.Length + 0 AndAlso Integer.TryParse(text.Substring(i + 1, 2), Globalization.NumberStyles.HexNumber, Nothing, code) Then
                    bytes.Add(CByte(code))
                    i += 3
                Else
                    bytes.AddRange(Encoding.UTF8.GetBytes(text(i).ToString()))
                    i += 1
                End If
            Loop
            Dim enc As Encoding = Encoding.Default
            Try
                If charset <> "" Then enc = Encoding.GetEncoding(charset.Trim(""""c))
            Catch ex As ArgumentException
            End Try
            Return enc.GetString(bytes.ToArray())
        End Function

        Public Shared Function DecodeBase64(ByVal text As String) As Byte()
            Try
                Return Convert.FromBase64String(Replace(Replace(Replace(text & "", vbCr, ""), vbLf, ""), " ", ""))
            Catch ex As FormatException
                Return New Byte() {}
            End Try
        End Function

        ''' <summary>A lighter colour of the same hue, the other end of an item's gradient.</summary>
        Public Shared Function GetGradientColor(ByVal value As Color) As Color
            Return Color.FromArgb(value.A, (value.R + 255) \ 2, (value.G + 255) \ 2, (value.B + 255) \ 2)
        End Function

        ''' <summary>Adds every node of the tree, children after their parent, to the collection.</summary>
        Public Shared Sub GetAllNodes(ByVal nodes As TreeNodeCollection, ByVal collection As Collection)
            For Each node As TreeNode In nodes
                collection.Add(node)
                GetAllNodes(node.Nodes, collection)
            Next
        End Sub

        ''' <summary>A date from the 8 bytes of its stored value (an OLE date).</summary>
        Public Shared Sub CopyMemory(ByRef destination As Date, ByVal source() As Byte, ByVal length As Integer)
            destination = Date.FromOADate(BitConverter.ToDouble(source, 0))
        End Sub

        ''' <summary>Copies length bytes of source from sourceIndex to destination from destinationIndex.</summary>
        Public Shared Sub CopyMemory(ByVal destination() As Byte, ByVal source() As Byte, ByVal destinationIndex As Integer, ByVal sourceIndex As Integer, ByVal length As Integer)
            Array.Copy(source, sourceIndex, destination, destinationIndex, length)
        End Sub

        ''' <summary>The bytes of a number, low byte first, into an array.</summary>
        Public Shared Sub CopyMemory(ByVal destination() As Byte, ByVal source As Short)
            Dim bytes() As Byte = BitConverter.GetBytes(source)
            Array.Copy(bytes, destination, Math.Min(bytes.Length, destination.Length))
        End Sub
#End Region

#Region "Searches"
        ''' <summary>
        ''' A condition for a search in a module (30110 contacts, 30111 calendar, 30115 tasks,
        ''' 30117 notes, 10414 mail): the field contains the text, or, with no field, any text
        ''' field does.
        ''' </summary>
        Public Shared Function InAllFields(ByVal moduleId As Integer, ByVal text As String, ByVal fieldName As String) As String
            Dim value As String = "'%" & Replace(text & "", "'", "''") & "%'"
            If fieldName <> "" Then Return "[" & fieldName & "] like " & value
            Dim db As DBDirect = ModuleDB(moduleId)
            Dim conditions As New List(Of String)
            If db IsNot Nothing Then
                For Each column As String In Split(db.Query("PRAGMA table_info(main)"), ChrW(0))
                    Dim cells() As String = Split(column, ChrW(1))
                    If cells.Length > 2 AndAlso cells(2) = "TEXT" Then conditions.Add("[" & cells(1) & "] like " & value)
                Next
            End If
            If conditions.Count = 0 Then Return "0"
            Return "(" & String.Join(" or ", conditions) & ")"
        End Function

        Private Shared Function ModuleDB(ByVal moduleId As Integer) As DBDirect
            Select Case moduleId
                Case 30111, 30114 : Return DBDirect.Opened(GetType(DBAppointment))
                Case 30115 : Return DBDirect.Opened(GetType(DBTask))
                Case 30117 : Return DBDirect.Opened(GetType(DBNote))
                Case 10414 : Return DBDirect.Opened(GetType(DBMail))
                Case Else : Return DBDirect.Opened(GetType(DBContact))
            End Select
        End Function

        ''' <summary>
        ''' Runs several selects at once: lines joined by vbCr, each the data file it reads (such
        ''' as "tasks.wpx") and its SQL joined by a tab; the results in the same order.
        ''' </summary>
        Public Shared Function QueryJoin(ByVal queries As String) As String()
            Dim lines() As String = Split(queries & "", vbCr)
            Dim results(lines.Length - 1) As String
            For i As Integer = 0 To lines.Length - 1
                Dim parts() As String = Split(lines(i), vbTab, 2)
                If parts.Length < 2 Then Continue For
                For Each kind As Type In New Type() {GetType(DBContact), GetType(DBAppointment), GetType(DBTask), GetType(DBNote), GetType(DBMail), GetType(DBSMS)}
                    Dim db As DBDirect = DBDirect.Opened(kind)
                    If db IsNot Nothing AndAlso String.Equals(db.DataFile, Trim(parts(0)), StringComparison.OrdinalIgnoreCase) Then results(i) = db.Query(parts(1))
                Next
            Next
            Return results
        End Function
#End Region

#Region "Choosers"
        ''' <summary>Lets the user tick the categories of a data file; categories is a comma list in and out.</summary>
        Public Shared Function SelectCategory(ByVal db As Object, ByRef categories As String) As Boolean
            Dim list As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
            Dim chosen As New List(Of String)(Split(categories & "", ","))
            For Each name As String In Split(CStr(db.Categories), ",")
                If name <> "" Then list.Items.Add(name, chosen.Contains(name))
            Next
            Dim extra As New TextBox With {.Dock = DockStyle.Bottom}
            If Not Choose(Language.GetString(21950), list, extra) Then Return False
            Dim names As New List(Of String)
            For Each name As Object In list.CheckedItems
                names.Add(CStr(name))
            Next
            For Each name As String In Split(extra.Text, ",")
                If Trim(name) <> "" AndAlso Not names.Contains(Trim(name)) Then names.Add(Trim(name))
            Next
            db.AddCategories(String.Join(",", names))
            categories = String.Join(",", names)
            Return True
        End Function

        ''' <summary>
        ''' Lets the user tick who may read and who may change items, beside their owner; the lists
        ''' hold user ids wrapped in commas (",2,5,").
        ''' </summary>
        Public Shared Function SetAccess(ByVal owner As String, ByRef readUsers As String, ByRef modifyUsers As String) As Boolean
            Dim users As DBDirect = DBDirect.Opened(GetType(DBContact))
            If users Is Nothing Then Return False
            Dim readList As New CheckedListBox With {.Dock = DockStyle.Left, .Width = 160, .CheckOnClick = True}
            Dim modifyList As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
            Dim ids As New List(Of String)
            For Each row As String In Split(users.Query("select ROWID,name from users order by name"), ChrW(0))
                Dim cells() As String = Split(row, ChrW(1))
                If row = "" OrElse String.Equals(cells(1), owner, StringComparison.OrdinalIgnoreCase) Then Continue For
                ids.Add(cells(0))
                readList.Items.Add(cells(1), InStr(readUsers & "", "," & cells(0) & ",") > 0)
                modifyList.Items.Add(cells(1), InStr(modifyUsers & "", "," & cells(0) & ",") > 0)
            Next
            If Not Choose(Language.GetString(30074) & " / " & Language.GetString(30077), modifyList, readList) Then Return False
            readUsers = "," : modifyUsers = ","
            For i As Integer = 0 To ids.Count - 1
                If readList.GetItemChecked(i) Then readUsers &= ids(i) & ","
                If modifyList.GetItemChecked(i) Then modifyUsers &= ids(i) & ","
            Next
            Return True
        End Function

        ''' <summary>
        ''' Lets the user pick a folder of the module the title names (mail 10414, notes 30089,
        ''' else contacts); gives its name and ROWID.
        ''' </summary>
        Public Shared Function BrowseFolder(ByVal title As String, ByRef folderName As String, ByRef folderId As Integer) As Boolean
            Dim db As DBDirect = ModuleDB(If(title = Language.GetString(10414), 10414, If(title = Language.GetString(30089), 30117, 30110)))
            If db Is Nothing Then Return False
            Dim tree As New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False}
            For Each entry As String In Split(db.GetAllGroups(), "\,")
                Dim folderPath As String = Split(entry, ";;")(0)
                If folderPath = "" Then Continue For
                Dim nodes As TreeNodeCollection = tree.Nodes
                For Each name As String In folderPath.Trim("\"c).Split("\"c)
                    If Not nodes.ContainsKey(name) Then nodes.Add(name, name).Tag = folderPath.Substring(0, folderPath.IndexOf("\" & name & "\") + name.Length + 2)
                    nodes = nodes(name).Nodes
                Next
            Next
            ' The selection is taken while the chooser is open: Mono's tree drops it when the dialog closes.
            Dim chosen As TreeNode = Nothing
            AddHandler tree.AfterSelect, Sub(sender As Object, e As TreeViewEventArgs) chosen = e.Node
            If Not Choose(title, tree) OrElse chosen Is Nothing Then Return False
            folderName = chosen.Text
            folderId = db.Group2Pointer(CStr(chosen.Tag))
            Return True
        End Function

        ''' <summary>Lets the user tick contacts; gives their UIDs as a comma list. The flags are accepted as the callers pass them.</summary>
        Public Shared Sub SelectContacts(ByRef uids As String, Optional ByVal b1 As Boolean = False, Optional ByVal b2 As Boolean = False, Optional ByVal b3 As Boolean = False, Optional ByVal b4 As Boolean = False, Optional ByVal b5 As Boolean = False)
            Dim contacts As DBDirect = DBDirect.Opened(GetType(DBContact))
            If contacts Is Nothing Then Return
            Dim list As New CheckedListBox With {.Dock = DockStyle.Fill, .CheckOnClick = True}
            Dim ids As New List(Of String)
            For Each row As String In Split(contacts.Query("select UID,FullName from main where Type<>9 and length(DeletedTime)=0 order by FullName"), ChrW(0))
                If row = "" Then Continue For
                ids.Add(Split(row, ChrW(1))(0))
                list.Items.Add(Split(row, ChrW(1))(1), InStr("," & uids & ",", "," & ids(ids.Count - 1) & ",") > 0)
            Next
            If Not Choose(Language.GetString(30110), list) Then Return
            Dim chosen As New List(Of String)
            For Each index As Integer In list.CheckedIndices
                chosen.Add(ids(index))
            Next
            uids = String.Join(",", chosen)
        End Sub

        ''' <summary>Asks for a value; False when the user cancels.</summary>
        Public Shared Function InputBoxEx(ByVal prompt As String, ByRef value As String, ByVal title As String, ByVal defaultValue As String) As Boolean
            Dim label As New Label With {.Dock = DockStyle.Top, .Text = prompt, .AutoSize = False, .Height = 36}
            Dim box As New TextBox With {.Dock = DockStyle.Top, .Text = defaultValue}
            If Not Choose(title, box, label) Then Return False
            value = box.Text
            Return True
        End Function

        ' Shows the controls in a small dialog with OK and Cancel; True on OK.
        Private Shared Function Choose(ByVal title As String, ByVal ParamArray controls() As Control) As Boolean
            Using dialog As New Form
                dialog.Text = title
                dialog.FormBorderStyle = FormBorderStyle.SizableToolWindow
                dialog.StartPosition = FormStartPosition.CenterParent
                dialog.ClientSize = New Size(340, If(TypeOf controls(0) Is TextBox, 110, 300))
                Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .Height = 34}
                Dim cancel As New Button With {.Text = "Cancel", .DialogResult = DialogResult.Cancel}
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK}
                buttons.Controls.AddRange(New Control() {cancel, ok})
                dialog.AcceptButton = ok
                dialog.CancelButton = cancel
                dialog.Controls.AddRange(controls)
                dialog.Controls.Add(buttons)
                Return dialog.ShowDialog() = DialogResult.OK
            End Using
        End Function
#End Region

#Region "Settings"
        ''' <summary>Reads an app-wide value (the registry, or winpim.ini beside the program when it runs portable).</summary>
        Public Shared Function ReadIniSetting(ByVal appName As String, ByVal section As String, ByVal key As String, Optional ByVal defaultValue As Object = "") As String
            If IsPortable() Then Return ReadIni(PortableFile(), section, key, CStr(defaultValue))
            Using regKey As RegistryKey = Registry.CurrentUser.OpenSubKey(AppSettingsKey & appName & "\" & section)
                If regKey Is Nothing Then Return CStr(defaultValue)
                Return CStr(regKey.GetValue(key, CStr(defaultValue)))
            End Using
        End Function

        ''' <summary>Writes an app-wide value.</summary>
        Public Shared Sub WriteIniSetting(ByVal appName As String, ByVal section As String, ByVal key As String, ByVal value As Object)
            If IsPortable() Then
                SaveSettingEx(PortableFile(), section, key, CStr(value))
                Return
            End If
            Using regKey As RegistryKey = Registry.CurrentUser.CreateSubKey(AppSettingsKey & appName & "\" & section)
                regKey.SetValue(key, CStr(value))
            End Using
        End Sub

        ''' <summary>Writes a value into an INI file, keeping its other values.</summary>
        Public Shared Sub SaveSettingEx(ByVal fileName As String, ByVal section As String, ByVal key As String, ByVal value As String)
            fileName = LocalPath(fileName)
            Dim lines As New List(Of String)
            If File.Exists(fileName) Then lines.AddRange(File.ReadAllLines(fileName, Encoding.Default))
            Dim line As String = key & "=" & Replace(Replace(value & "", vbCr, " "), vbLf, " ")
            Dim start As Integer = lines.FindIndex(Function(s) String.Equals(s.Trim(), "[" & section & "]", StringComparison.OrdinalIgnoreCase))
            If start < 0 Then
                lines.Add("[" & section & "]")
                lines.Add(line)
            Else
                Dim i As Integer = start + 1
                Do While i < lines.Count AndAlso Not lines(i).Trim().StartsWith("[")
                    If String.Equals(Split(lines(i), "=")(0).Trim(), key, StringComparison.OrdinalIgnoreCase) AndAlso InStr(lines(i), "=") > 0 Then
                        lines(i) = line
                        Exit Do
                    End If
                    i += 1
                Loop
                If i = lines.Count OrElse lines(i).Trim().StartsWith("[") Then lines.Insert(i, line)
            End If
            File.WriteAllLines(fileName, lines, Encoding.Default)
        End Sub

        ''' <summary>A value of an INI file, or the default.</summary>
        Friend Shared Function ReadIni(ByVal fileName As String, ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            fileName = LocalPath(fileName)
            If Not File.Exists(fileName) Then Return defaultValue
            Dim inSection As Boolean
            For Each line As String In File.ReadAllLines(fileName, Encoding.Default)
                Dim text As String = line.Trim()
                If text.StartsWith("[") AndAlso text.EndsWith("]") Then
                    inSection = String.Equals(text.Substring(1, text.Length - 2), section, StringComparison.OrdinalIgnoreCase)
                ElseIf inSection AndAlso text.IndexOf("="c) > 0 AndAlso String.Equals(text.Substring(0, text.IndexOf("="c)).Trim(), key, StringComparison.OrdinalIgnoreCase) Then
                    Return text.Substring(text.IndexOf("="c) + 1)
                End If
            Next
            Return defaultValue
        End Function

        ''' <summary>The settings file of the user logged in to the open data folder (setting10_&lt;user&gt;.INI).</summary>
        Friend Shared Function UserSettingsFile() As String
            Dim contacts As DBDirect = DBDirect.Opened(GetType(DBContact))
            If contacts Is Nothing Then Return ""
            Return contacts.DataFolder & "setting10_" & contacts.CurrentUser & ".INI"
        End Function

        ''' <summary>A setting of the logged-in user.</summary>
        Friend Shared Function UserSetting(ByVal section As String, ByVal key As String, ByVal defaultValue As String) As String
            Dim fileName As String = UserSettingsFile()
            If fileName = "" Then Return defaultValue
            Return ReadIni(fileName, section, key, defaultValue)
        End Function

        Private Shared Function IsPortable() As Boolean
            Return ReadIni(PortableFile(), "Setting", "UseINI", "0") = "1"
        End Function

        Private Shared Function PortableFile() As String
            Return Path.Combine(Application.StartupPath, "winpim.ini")
        End Function

        ''' <summary>The open data folder, ending in a backslash ("" before a login).</summary>
        Friend Shared Function DataFolder() As String
            Dim contacts As DBDirect = DBDirect.Opened(GetType(DBContact))
            Return If(contacts Is Nothing, "", contacts.DataFolder)
        End Function

        ''' <summary>A path with the program's backslashes turned into this system's separators.</summary>
        Friend Shared Function LocalPath(ByVal fileName As String) As String
            If Path.DirectorySeparatorChar <> "\"c Then fileName = fileName.Replace("\"c, Path.DirectorySeparatorChar)
            Return fileName
        End Function
#End Region

#Region "Program"
        ''' <summary>Opens a topic of the program's help.</summary>
        Public Shared Sub ShowHelp(ByVal owner As Control, ByVal topicId As Integer)
            Try
                Help.ShowHelp(owner, Path.Combine(Application.StartupPath, "WinPIM.chm"), HelpNavigator.TopicId, CStr(topicId))
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>Opens the order page of the program's web site.</summary>
        Public Shared Sub ShowOrderPage(ByVal owner As Control)
            OpenPage("http://www.organizer.example/order.htm")
        End Sub

        ''' <summary>Opens the comparison of the editions on the program's web site.</summary>
        Public Shared Sub OpenCompareTable()
            OpenPage("http://www.organizer.example/compare.htm")
        End Sub

        ''' <summary>Opens a web page in the browser of the options (Program\Browser), else in the system's.</summary>
        Friend Shared Sub OpenPage(ByVal url As String)
            Try
                If UserSetting("Program", "Browser", "") <> "" Then Process.Start(UserSetting("Program", "Browser", ""), url) Else Process.Start(url)
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End Sub

        ''' <summary>
        ''' Plays a sound of the sound scheme unless the user turned sounds off (Setting\Sound):
        ''' the recycle bin's for Delete, else the program's own, 9 when a window opens and 4 when
        ''' it closes.
        ''' </summary>
        Public Shared Sub PlaySound(ByVal sound As YQSound, ByVal index As Integer)
            If Val(UserSetting("Setting", "Sound", "1")) = 0 Then Return
            Dim soundEvent As String = If(sound = YQSound.Delete, "Explorer\EmptyRecycleBin", If(index = 9, ".Default\Open", If(index = 4, ".Default\Close", ".Default\.Default")))
            Try
                Using regKey As RegistryKey = Registry.CurrentUser.OpenSubKey("AppEvents\Schemes\Apps\" & soundEvent & "\.Current")
                    Dim wave As String = If(regKey Is Nothing, "", Environment.ExpandEnvironmentVariables(CStr(regKey.GetValue("", ""))))
                    If wave <> "" AndAlso File.Exists(wave) Then
                        Using player As New Media.SoundPlayer(wave)
                            player.Play()
                        End Using
                    End If
                End Using
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' The options table of the open data folder (info.wpx): record 1 holds the days the
        ''' program has been used (CompanyName, counted once a day) and the machines it ran on
        ''' (BusinessAddressCountry); fields 1 and 2 of record 4 the trusted and blocked mail
        ''' senders.
        ''' </summary>
        Public ReadOnly Property InfoDB() As InfoTable
            Get
                Dim folder As String = DataFolder()
                If info Is Nothing OrElse info.DataFolder <> folder Then
                    If info IsNot Nothing Then info.CloseDB()
                    info = New InfoTable
                    info.OpenDB(folder & "info.wpx")
                    info.CountDay()
                End If
                Return info
            End Get
        End Property

        ''' <summary>The days of the trial used so far; the trial ends at 30.</summary>
        Public Shared Function GetRemainingDays() As Integer
            Return Math.Min(TrialDays, CInt(Val(instance.InfoDB.Query("select CompanyName from main where ROWID=1"))))
        End Function
#End Region
    End Class
End Namespace
