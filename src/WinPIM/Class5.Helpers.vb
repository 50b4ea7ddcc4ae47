Option Strict Off
Option Explicit On

Imports System.Text
Imports System.Text.RegularExpressions

Namespace WinPIM
    ' Helper functions of the globals module: delimited lists, dates, bits, files and paths, list
    ' views, links and help, and the SQL the list controllers share.
    Partial Friend Module Class5
        ''' <summary>
        ''' The window messages the program sends to its own controls, done on the Windows Forms control
        ''' that the handle names: CB_SETDROPPEDWIDTH (352) sets a combo box's list width (wParam);
        ''' MCM_SETCALENDARBORDER (&H101E) repaints a month calendar; EM_FORMATRANGE (1081) with no
        ''' range frees nothing, as printing keeps no layout. LVM_GETHEADER (&H101F) gives 0: the header of
        ''' a Windows Forms list view is no window of its own. 0 for a handle that names no control.
        ''' </summary>
        Public Function SendMessageA_1(ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
            Dim target As Control = Control.FromHandle(New IntPtr(hWnd))
            If TypeOf target Is ComboBox AndAlso wMsg = 352 Then
                DirectCast(target, ComboBox).DropDownWidth = wParam
                Return wParam
            ElseIf TypeOf target Is MonthCalendar AndAlso wMsg = &H101E Then
                target.Invalidate()
            End If
            Return 0
        End Function

        ''' <summary>Appends an item to a delimited list; with unique, only when not yet in it.</summary>
        Public Sub AppendDelimited(ByRef list As String, ByVal item As Object, ByVal delimiter As String, Optional ByVal unique As Boolean = False)
            Dim text As String = CStr(item)
            If list = "" Then
                list = text
            ElseIf Not (unique AndAlso Array.IndexOf(Split(list, delimiter), text) >= 0) Then
                list = list & delimiter & text
            End If
        End Sub

        ''' <summary>Removes every occurrence of an item from a delimited list.</summary>
        Public Sub RemoveItem(ByRef list As String, ByVal item As String, ByVal delimiter As String)
            Dim kept As New List(Of String)
            For Each entry As String In Split(list, delimiter)
                If entry <> item Then kept.Add(entry)
            Next
            list = String.Join(delimiter, kept.ToArray())
        End Sub

        ''' <summary>The caption of an item: its subject, or the first line of its notes.</summary>
        Public Function smethod_64(ByVal subject As String, ByVal notes As String) As String
            If Trim(subject) <> "" Then Return subject
            Return TextCutter(smethod_65(notes))
        End Function

        ''' <summary>The plain text of a stored body (rich text or HTML).</summary>
        Public Function smethod_65(ByVal body As String) As String
            If body Is Nothing Then Return ""
            If body.StartsWith("{\rtf") Then
                Using box As New RichTextBox
                    box.Rtf = body
                    Return box.Text
                End Using
            End If
            If Regex.IsMatch(body, "<(html|body|p|div|br)\b", RegexOptions.IgnoreCase) Then
                Dim text As String = Regex.Replace(body, "<(br|/p|/div)[^>]*>", vbCrLf, RegexOptions.IgnoreCase)
                text = Regex.Replace(text, "<(script|style)[^>]*>.*?</\1>", "", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
                Return Net.WebUtility.HtmlDecode(Regex.Replace(text, "<[^>]*>", ""))
            End If
            Return body
        End Function

        ''' <summary>The first line of a text, for a list cell.</summary>
        Public Function TextCutter(ByVal text As String) As String
            text = Trim(Replace(text & "", vbCr, vbLf))
            Dim lineEnd As Integer = text.IndexOf(vbLf)
            If lineEnd >= 0 Then text = text.Substring(0, lineEnd)
            If text.Length > 255 Then text = text.Substring(0, 255)
            Return text
        End Function

        ''' <summary>A tree node caption, or a node path, without the " (n)" counts.</summary>
        Public Function smethod_100(ByVal caption As String) As String
            Return Regex.Replace(caption & "", " \(\d+\)(?=\\|$)", "")
        End Function

        ''' <summary>Shows a count after a tree node caption: count, or one less than shown for
        ''' -1; none for 0.</summary>
        Public Sub UpdateUnreadCount(ByVal node As TreeNode, ByVal count As Integer)
            Dim shown As Match = Regex.Match(node.Text, " \((\d+)\)$")
            If count = -1 Then count = If(shown.Success, CInt(shown.Groups(1).Value) - 1, 0)
            node.Text = smethod_100(node.Text) & If(count > 0, " (" & count & ")", "")
        End Sub

        Public Sub Sleep(ByVal milliseconds As Integer)
            Threading.Thread.Sleep(milliseconds)
        End Sub

        ''' <summary>How many main windows are open (0 or 1).</summary>
        Public Function IsMainRunning(ByVal unused As Integer) As Integer
            Dim count As Integer
            For Each frm As Form In Application.OpenForms
                If TypeOf frm Is frmMain Then count += 1
            Next
            Return count
        End Function

        ''' <summary>Repaints a list.</summary>
        Public Sub RefreshListView(ByVal list As ListView)
            list.Refresh()
        End Sub

        ''' <summary>A date as the data files store it: "yyyy-MM-dd HH:mm:ss", or the date alone.</summary>
        Public Function FormatDbDate(ByVal value As Date, ByVal dateOnly As Boolean) As String
            If dateOnly Then Return value.ToString("yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
            Return value.ToString("yyyy-MM-dd HH:mm:ss", Globalization.CultureInfo.InvariantCulture)
        End Function

        ''' <summary>A stored date; an empty or unreadable text gives the empty date.</summary>
        Public Function ParseDate(ByVal text As String) As Date
            Dim value As Date
            If Date.TryParseExact(text & "", New String() {"yyyy-MM-dd HH:mm:ss", "yyyy-MM-dd HH:mm", "yyyy-MM-dd", "yyyyMMdd'T'HHmmss", "yyyyMMdd"}, Globalization.CultureInfo.InvariantCulture, Globalization.DateTimeStyles.None, value) Then Return value
            If IsDate(text) Then Return CDate(text)
            Return Nothing
        End Function

        ''' <summary>A date for print: the short date, with the time when it has one.</summary>
        Public Function smethod_66(ByVal value As Date) As String
            If value = Nothing OrElse value.Year < 1900 Then Return ""
            If value.TimeOfDay = TimeSpan.Zero Then Return FormatDateTime(value, DateFormat.ShortDate)
            Return FormatDateTime(value, DateFormat.ShortDate) & " " & FormatDateTime(value, DateFormat.ShortTime)
        End Function

        ''' <summary>The caption of a day: its long date, or its short date.</summary>
        Public Function smethod_108(ByVal value As Date, ByVal shortDate As Boolean) As String
            Return FormatDateTime(value, IIf(shortDate, DateFormat.ShortDate, DateFormat.LongDate))
        End Function

        ''' <summary>The name of a week day (1 = the first day of the week, WeekStartDay) that fits a
        ''' width: the full name, else the abbreviation when allowed, else its first letter.</summary>
        Public Function DayStr(ByVal weekdayNumber As Short, ByVal abbreviate As Boolean, ByVal g As Graphics, ByVal font As Font, ByVal width As Short) As String
            Dim day As Integer = ((weekdayNumber - 1 + WeekStartDay - 1) Mod 7) + 1
            Dim name As String = WeekdayName(day, False, FirstDayOfWeek.Sunday)
            If abbreviate AndAlso g.MeasureString(name, font).Width > width Then name = WeekdayName(day, True, FirstDayOfWeek.Sunday)
            If g.MeasureString(name, font).Width > width Then name = Left(name, 1)
            Return name
        End Function

        ''' <summary>The festival of a day shown with the lunar calendar (the solar term), after
        ''' separator; "" when there is none or the lunar calendar is off.</summary>
        Public Function GetHolidayText(ByVal value As Date, ByVal separator As String, ByVal withDate As Boolean) As String
            If short_5 = 0 OrElse Not (LanguageCode = "chs" OrElse LanguageCode = "cht") Then Return ""
            LunarCalendar.DateNow = value
            Dim term As String = LunarCalendar.ChineseSolarTerm
            If term = "" Then Return ""
            Return separator & IIf(withDate, LunarCalendar.ChineseDate & " ", "") & term
        End Function

        ''' <summary>Days from one date to another.</summary>
        Public Function CalendarCount(ByVal fromDate As Date, ByVal toDate As Date) As Integer
            Return CInt(DateDiff(DateInterval.Day, fromDate, toDate))
        End Function

        Public Sub SetBit(ByRef value As Integer, ByVal bit As Integer)
            value = value Or (1 << bit)
        End Sub

        Public Sub ClearBit(ByRef value As Integer, ByVal bit As Integer)
            value = value And Not (1 << bit)
        End Sub

        Public Function smethod_40(ByVal value As Integer, ByVal bit As Integer) As Boolean
            Return (value And (1 << bit)) <> 0
        End Function

        Public Sub ShiftLeft(ByRef value As Integer, ByVal count As Integer)
            value = value << count
        End Sub

        Public Sub ShiftRight(ByRef value As Integer, ByVal count As Integer)
            value = value >> count
        End Sub

        ''' <summary>A file or folder exists.</summary>
        Public Function FileExists(ByVal path As String) As Boolean
            Return path <> "" AndAlso (IO.File.Exists(path) OrElse IO.Directory.Exists(path))
        End Function

        Public Function FolderExists(ByVal path As String) As Boolean
            Return path <> "" AndAlso IO.Directory.Exists(path)
        End Function

        ''' <summary>A folder path with a trailing "\".</summary>
        Public Function AddNetSlash(ByVal path As String) As String
            If path = "" OrElse path.EndsWith("\") OrElse path.EndsWith("/") Then Return path
            Return path & "\"
        End Function

        ''' <summary>Gives a folder path its trailing "\".</summary>
        Public Sub smethod_4(ByRef path As String)
            path = AddNetSlash(Trim(path))
        End Sub

        ''' <summary>A folder and a file name joined.</summary>
        Public Function smethod_92(ByVal folder As String, ByVal fileName As String) As String
            Return AddNetSlash(folder) & fileName
        End Function

        ''' <summary>The file name part of a path.</summary>
        Public Function GetFileName(ByVal path As String) As String
            Return Mid(path, InStrRev(Replace(path, "/", "\"), "\") + 1)
        End Function

        ''' <summary>A name with the characters a file name may not hold replaced.</summary>
        Public Function smethod_74(ByVal name As String, ByVal replacement As String) As String
            For Each c As Char In "\/:*?""<>|" & vbTab & vbCr & vbLf
                name = Replace(name & "", c, replacement)
            Next
            Return Trim(name)
        End Function

        ''' <summary>The path is a valid file or folder path: no part of it holds a character a name may not hold.</summary>
        Public Function smethod_6(ByVal name As String) As Boolean
            Dim parts As String = Replace(Replace(Trim(name & ""), "/", ""), "\", "")
            If parts Like "[A-Za-z]:*" Then parts = Mid(parts, 3)
            Return parts <> "" AndAlso smethod_74(parts, "") = parts
        End Function

        ''' <summary>A file may be written: it does not exist, or it is not read-only.</summary>
        Public Function smethod_103(ByVal fileName As String) As Boolean
            If Not IO.File.Exists(fileName) Then Return True
            Return (IO.File.GetAttributes(fileName) And IO.FileAttributes.ReadOnly) = 0
        End Function

        ''' <summary>Deletes a file, read-only or not; a failure is ignored.</summary>
        Public Sub smethod_126(ByVal fileName As String)
            Try
                If IO.File.Exists(fileName) Then
                    IO.File.SetAttributes(fileName, IO.FileAttributes.Normal)
                    IO.File.Delete(fileName)
                End If
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>The folder for the files an item is saved to before it is sent or opened.</summary>
        Public Function smethod_67() As String
            Dim folder As String = IO.Path.Combine(IO.Path.GetTempPath(), "WinPIM")
            IO.Directory.CreateDirectory(folder)
            Return AddNetSlash(folder)
        End Function

        ''' <summary>The id in an item or node key such as "Task_12" or "C_3": the number after the
        ''' last "_" (the whole key when it has none).</summary>
        Public Sub ParseItemId(ByVal key As String, ByRef id As Integer)
            id = CInt(Val(Mid(key & "", InStrRev(key & "", "_") + 1)))
        End Sub

        ''' <summary>The ids of the selected rows of a list, comma separated.</summary>
        Public Function GetSelectedIds(ByVal list As ListView, Optional ByVal pattern As String = "") As String
            Dim ids As String = ""
            For Each item As ListViewItem In list.SelectedItems
                If pattern = "" OrElse item.Name Like pattern Then AppendDelimited(ids, ListItemId(item), ",", False)
            Next
            Return ids
        End Function

        ''' <summary>The ids of all rows of a list, comma separated.</summary>
        Public Function smethod_51(ByVal list As ListView) As String
            Dim ids As String = ""
            For Each item As ListViewItem In list.Items
                AppendDelimited(ids, ListItemId(item), ",", False)
            Next
            Return ids
        End Function

        Private Function ListItemId(ByVal item As ListViewItem) As String
            If item.Tag IsNot Nothing AndAlso CStr(item.Tag) <> "" Then Return CStr(item.Tag)
            Dim id As Integer
            ParseItemId(item.Name, id)
            Return CStr(id)
        End Function

        ''' <summary>Selects and focuses one row of a list, given by index or by key.</summary>
        Public Sub SelectListItem(ByVal list As ListView, ByVal indexOrKey As Object)
            Dim index As Integer = -1
            If TypeOf indexOrKey Is String Then
                If list.Items.ContainsKey(CStr(indexOrKey)) Then index = list.Items(CStr(indexOrKey)).Index
            Else
                index = CInt(indexOrKey)
            End If
            If index < 0 OrElse index >= list.Items.Count Then Return
            list.SelectedItems.Clear()
            list.Items(index).Selected = True
            list.Items(index).Focused = True
            list.Items(index).EnsureVisible()
        End Sub

        ''' <summary>Selects all rows of a list.</summary>
        Public Sub SelectAllItems(ByVal list As Control)
            For Each item As ListViewItem In CType(list, ListView).Items
                item.Selected = True
            Next
        End Sub

        ''' <summary>Full-row selection, and the last column takes the width left.</summary>
        Public Sub FitColumns(ByVal list As ListView)
            list.FullRowSelect = True
            If list.Columns.Count = 0 Then Return
            Dim used As Integer
            For i As Integer = 0 To list.Columns.Count - 2
                used += list.Columns(i).Width
            Next
            Dim rest As Integer = list.ClientSize.Width - used
            If rest > 40 Then list.Columns(list.Columns.Count - 1).Width = rest
        End Sub

        ''' <summary>Marks the sorted column of a list in its header with the sort direction.</summary>
        Public Sub SortListView(ByVal list As ListView, ByVal column As Short)
            Dim direction As SortOrder = list.Sorting
            If TypeOf list Is SortableListView Then direction = CType(list, SortableListView).SortDirection
            For i As Integer = 0 To list.Columns.Count - 1
                Dim caption As String = list.Columns(i).Text.TrimEnd(" "c, ChrW(&H25B2), ChrW(&H25BC))
                If i = column AndAlso direction <> SortOrder.None Then caption &= " " & IIf(direction = SortOrder.Ascending, ChrW(&H25B2), ChrW(&H25BC))
                list.Columns(i).Text = caption
            Next
        End Sub

        ''' <summary>Widens the drop-down of a combo box to its longest entry, within the form.</summary>
        Public Sub smethod_37(ByVal owner As Form, ByVal combo As ComboBox, ByVal margin As Integer)
            Dim widest As Integer = combo.Width
            Using g As Graphics = combo.CreateGraphics()
                For Each entry As Object In combo.Items
                    widest = Math.Max(widest, CInt(g.MeasureString(combo.GetItemText(entry), combo.Font).Width) + SystemInformation.VerticalScrollBarWidth * margin)
                Next
            End Using
            combo.DropDownWidth = Math.Min(widest, Math.Max(combo.Width, owner.ClientSize.Width))
        End Sub

        ''' <summary>Lets a text box hold digits only: False when it held other characters.</summary>
        Public Function smethod_105(ByVal box As TextBox) As Boolean
            Dim digits As String = Regex.Replace(box.Text, "[^0-9]", "")
            If digits = box.Text Then Return True
            box.Text = digits
            box.SelectionStart = digits.Length
            Return False
        End Function

        ''' <summary>Makes a bitmap translucent (alpha 0 to 255).</summary>
        Public Sub BMPisTransparent(ByVal bmp As Bitmap, ByVal alpha As Integer)
            For y As Integer = 0 To bmp.Height - 1
                For x As Integer = 0 To bmp.Width - 1
                    Dim c As Color = bmp.GetPixel(x, y)
                    bmp.SetPixel(x, y, Color.FromArgb(c.A * alpha \ 255, c))
                Next
            Next
        End Sub

        ''' <summary>Opens a link: 0 a web or messenger address, 1 a mail address, 2 a web page.</summary>
        Public Sub smethod_17(ByVal address As String, ByVal kind As Integer)
            address = Trim(address & "")
            If address = "" Then Return
            If kind = 1 AndAlso Not address.ToLower().StartsWith("mailto:") Then address = "mailto:" & address
            If kind = 2 AndAlso Not address.Contains("://") Then address = "http://" & address
            If kind = 0 AndAlso Not address.Contains(":") Then address = "http://" & address
            ' A mail is written in the program's own mail window unless the options name another mail program (Program\EMail).
            Dim mailer As String = smethod_86("Program", "EMail", ResourceStrings.GetString(2000))
            If kind = 1 AndAlso mailer = ResourceStrings.GetString(2000) Then
                dbmail_0.NewWindow(address)
                Return
            End If
            Try
                ' A web page opens in the browser of the options (Program\Browser), else in the system's.
                If smethod_86("Program", "Browser", "") <> "" AndAlso LCase(address) Like "http*://*" Then
                    Process.Start(smethod_86("Program", "Browser", ""), address)
                ElseIf kind = 1 AndAlso mailer <> "" AndAlso mailer <> ResourceStrings.GetString(21656) Then
                    ' Another mail program the options name; the system's (21656) is the system's handler.
                    Process.Start(mailer, """" & address & """")
                Else
                    Process.Start(address)
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End Sub

        ''' <summary>Opens a help topic.</summary>
        Public Sub smethod_15(ByVal owner As Control, ByVal topicId As Integer)
            Try
                Help.ShowHelp(owner, string_29 & "WinPIM.chm", HelpNavigator.TopicId, CStr(topicId))
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>A number that orders version texts ("6.2.10" before "6.10.1").</summary>
        Public Function GetVersionValue(ByVal version As String) As Long
            Dim value As Long
            Dim parts() As String = Split(version & "", ".")
            For i As Integer = 0 To 3
                value = value * 100000
                If i <= UBound(parts) Then value += CLng(Val(parts(i)))
            Next
            Return value
        End Function

        ''' <summary>The file:// address of a local file.</summary>
        Public Function ToLocalFileUrl(ByVal path As String) As Uri
            Return New Uri(IO.Path.GetFullPath(path))
        End Function

        ''' <summary>A size of the screen or of window parts (GetSystemMetrics index): 0/1 screen
        ''' width/height, 2 vertical scroll bar width, 3 horizontal scroll bar height.</summary>
        Public Function GetSystemMetrics(ByVal index As Integer) As Integer
            Select Case index
                Case 0 : Return Screen.PrimaryScreen.Bounds.Width
                Case 1 : Return Screen.PrimaryScreen.Bounds.Height
                Case 2 : Return SystemInformation.VerticalScrollBarWidth
                Case 3 : Return SystemInformation.HorizontalScrollBarHeight
                Case Else : Return 0
            End Select
        End Function

        ''' <summary>A COM program can be created (fax engines, Outlook, Word).</summary>
        Public Function CanCreateObject(ByVal progId As String) As Boolean
            Try
                Return CreateObject(progId) IsNot Nothing
            Catch ex As Exception
                Return False
            End Try
        End Function

        ''' <summary>Lists the mail templates in a ribbon menu (the new mail button's, the contact's),
        ''' before its last item (the template list), as ModuleMenuLoad the contact menu; picking one
        ''' writes a mail from it, in the contacts to the current contact.</summary>
        Public Sub smethod_80(ByVal menuOwner As Object)
            Dim menu As Object = menuOwner.Items(0)
            Do While menu.Items.Count > 1
                menu.Items.RemoveAt(0)
            Loop
            For Each row As String In Split(dbmail_0.Query("select ROWID,Subject from main where Parent=" & dbmail_0.GetModuleGroup() & " and length(DeletedTime)=0 order by Subject"), vbNullChar)
                If row = "" Then Continue For
                Dim entry As New Divelements.SandRibbon.MenuItem With {.Text = Split(row, Chr(1))(1), .Tag = CInt(Split(row, Chr(1))(0))}
                AddHandler entry.Activate, Sub(sender As Object, e As EventArgs)
                                               If CurrentView < 7 Then TemplateMail_Click(sender, e) Else dbmail_0.NewWindow("", sender.Tag)
                                           End Sub
                menu.Items.Insert(menu.Items.Count - 1, entry)
            Next
        End Sub

        ''' <summary>The SQL condition for a category filter (",id,id,"): rows in any of them.</summary>
        Public Function GetCategorySql(ByVal filter As String, ByVal db As Object) As String
            Dim sql As String = ""
            For Each id As String In Split(filter & "", ",")
                If IsNumeric(id) Then AppendDelimited(sql, "instr(Categories,'," & CInt(id) & ",')", " or ", True)
            Next
            Return sql
        End Function

        ''' <summary>The ids of a folder and of all folders under it, comma separated.</summary>
        Public Sub GetCategoryIds(ByVal db As Object, ByVal folderId As Integer, ByRef ids As String)
            Dim children As String = ""
            GetChildFolders(folderId, children, False, db)
            ids = CStr(folderId)
            If children <> "" Then ids &= "," & children
        End Sub

        ''' <summary>The ids of the folders under a folder, at any depth (db Nothing = tasks); with
        ''' deletedOnly, only those in the recycle bin and the folders under them.</summary>
        Public Sub GetChildFolders(ByVal folderId As Integer, ByRef ids As String, ByVal deletedOnly As Boolean, ByVal db As Object)
            If db Is Nothing Then db = dbtask_0
            ids = ""
            Dim pending As New Queue(Of String)
            pending.Enqueue(CStr(folderId))
            Do While pending.Count > 0
                Dim rows As String = db.Query("select ROWID,DeletedTime from main where Type=9 and Parent=" & pending.Dequeue())
                If rows = "" Then Continue Do
                For Each row As String In Split(rows, vbNullChar)
                    Dim fields() As String = Split(row, Chr(1))
                    If deletedOnly And fields(1) = "" Then
                        pending.Enqueue(fields(0))
                    ElseIf deletedOnly Then
                        Dim deleted As String = ""
                        GetCategoryIds(db, CInt(fields(0)), deleted)
                        AppendDelimited(ids, deleted, ",", False)
                    ElseIf fields(1) = "" Then
                        AppendDelimited(ids, fields(0), ",", False)
                        pending.Enqueue(fields(0))
                    End If
                Next
            Loop
        End Sub

        ''' <summary>Collects the distinct values of one field of Chr(1)-separated rows; a list field
        ''' such as ",1,3," gives each of its entries.</summary>
        Public Sub ExtractFieldToCollection(ByVal rows As Object, ByVal fieldIndex As Integer, ByVal values As Collection)
            For Each row As String In rows
                Dim fields() As String = Split(row, Chr(1))
                If fields.Length <= fieldIndex Then Continue For
                For Each entry As String In Split(fields(fieldIndex), ",")
                    If entry <> "" AndAlso Not values.Contains(entry) Then values.Add(entry, entry)
                Next
            Next
        End Sub

        ''' <summary>Deletes items of a data file (a folder with its contents), after the user agrees
        ''' (caption names them) when Setting\RecycleConfirm is on: items already in the recycle bin,
        ''' or all with bSpecialMode (delete permanently), are removed, the others moved there; the
        ''' data file raises the change. True when deleted.</summary>
        Public Function CanOpenFolder(ByVal ids As String, ByVal parentId As Integer, ByVal db As Object, ByVal caption As String) As Boolean
            If ids = "" OrElse IsReadOnlyMode() Then Return False
            If CBool(smethod_86("Setting", "RecycleConfirm", 1)) AndAlso MsgBox(ResourceStrings.FormatString(30184, caption, "", ""), MsgBoxStyle.YesNo Or MsgBoxStyle.Question) <> MsgBoxResult.Yes Then Return False
            For Each id As String In Split(Replace(ids, "'", ""), ",")
                If Val(id) > 0 Then db.Delete(CInt(Val(id)), bSpecialMode OrElse db.Query("select length(DeletedTime)>0 from main where ROWID=" & CInt(Val(id))) = "1")
            Next
            common_0.PlaySound(WinPIM15.Common.YQSound.OPTYPE_DEL, 1)
            Return True
        End Function

        ''' <summary>The users of the data folder; without self, the signed-in user is left out.</summary>
        Public Function GetUserList(ByVal includeSelf As Boolean, ByVal withGroups As Boolean) As String()
            Dim names As New List(Of String)
            Dim entries() As String = Split(user_0.GetUsersList() & "", vbTab)
            For i As Integer = 0 To UBound(entries) - 2 Step 3
                If (withGroups OrElse Not CBool(entries(i + 2))) AndAlso (includeSelf OrElse entries(i) <> string_4) AndAlso entries(i) <> "" Then names.Add(entries(i))
            Next
            Return names.ToArray()
        End Function

        ''' <summary>The charset name of a code page (vCard export).</summary>
        Public Function GetCharsetName(ByVal codePage As Integer) As String
            Try
                Return Encoding.GetEncoding(codePage).WebName
            Catch ex As Exception
                Return "UTF-8"
            End Try
        End Function
    End Module
End Namespace
