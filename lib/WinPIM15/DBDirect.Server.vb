Imports System.IO
Imports Microsoft.VisualBasic.FileIO

Namespace WinPIM15
    ''' <summary>
    ''' A data folder on a network database server ("host:port"). The vendor's server program
    ''' cannot be had; its stand-in is a folder on this machine that holds the server's data files,
    ''' WinPIM\Server\&lt;host&gt;_&lt;port&gt; in the user's local application data, so the
    ''' program's server mode runs against files like any data folder.
    ''' </summary>
    Partial Public Class DBDirect

        ''' <summary>The folder of a data folder: the stand-in folder for a server address, else the folder itself.</summary>
        Friend Shared Function ServerFolder(ByVal folder As String) As String
            If folder Is Nothing OrElse InStr(folder, ":") = 0 OrElse InStr(folder, ":\") <> 0 OrElse InStr(folder, ":/") <> 0 Then Return folder
            Dim name As String = folder.Trim().TrimEnd("\"c, "/"c).Replace(":"c, "_"c)
            Return Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "WinPIM", "Server", name) & Path.DirectorySeparatorChar
        End Function

        ''' <summary>
        ''' Imports a file into the data of the server: kind 2 an iCalendar text (appointments),
        ''' kind 3 a CSV file with a header line, its columns given as "column,field,column,field"
        ''' (a contact's Group field names its group folder, a note's text becomes its body).
        ''' </summary>
        Public Sub ImportToServer(ByVal kind As Integer, ByVal data() As Byte, Optional ByVal fields As String = "")
            ImportToServer(kind, groupID, data, fields)
        End Sub

        ''' <summary>As ImportToServer, the imported contacts going to the folder group.</summary>
        Public Sub ImportToServer(ByVal kind As Integer, ByVal group As Integer, ByVal data() As Byte, ByVal fields As String)
            Dim content As String = System.Text.Encoding.UTF8.GetString(data)
            BeginTransaction("import")
            If kind = 2 AndAlso TypeOf Me Is DBAppointment Then CType(Me, DBAppointment).ImportICS(content)
            If kind = 3 Then
                Dim map() As String = Split(fields, ",")
                Using parser As New TextFieldParser(New StringReader(content))
                    parser.TextFieldType = FieldType.Delimited
                    parser.SetDelimiters(",")
                    parser.HasFieldsEnclosedInQuotes = True
                    If Not parser.EndOfData Then parser.ReadFields()
                    Do While Not parser.EndOfData
                        Dim values() As String = parser.ReadFields()
                        Dim row() As String = NewValues()
                        If FieldIndex("Parent") > 0 AndAlso group > 0 Then row(FieldIndex("Parent")) = CStr(group)
                        For i As Integer = 0 To map.Length - 2 Step 2
                            Dim column As Integer = CInt(Val(map(i))), field As Integer = CInt(Val(map(i + 1)))
                            If column >= values.Length Then Continue For
                            Dim value As String = Common.StripQuote(values(column))
                            If TypeOf Me Is DBContact AndAlso field = DBContact.ContactFields.Group Then
                                row(field) = CStr(Group2Pointer(value))
                            Else
                                SetValue(row, field, value)
                            End If
                        Next
                        Dim id As Integer = InsertRow(row)
                        If TypeOf Me Is DBNote Then SaveBody(id, "MIME-Version: 1.0" & vbCrLf & vbCrLf & ValueAt(row, DBNote.NoteFields.NoteText), "")
                    Loop
                End Using
            End If
            Commit("import")
        End Sub
    End Class
End Namespace
