Imports System.IO

Namespace WinPIM15
    ''' <summary>
    ''' note2_index.wpx (the notes and their folders, rows with Type=9; ROWID 1 is the root) and
    ''' note2_body.wpx (the text of each note, a MIME document, under the same ROWID).
    ''' </summary>
    Partial Public Class DBNote
        Inherits DBDirect

        ''' <summary>Column positions of main in note2_index.wpx, under every name the callers use.</summary>
        Public Enum NoteFields
            Subject = 1
            Note = 2
            Notes_BodyText = 2
            Notes_Attachments = 3
            Notes_Color = 6
            Type = 8
            CodePage = 8
            Group = 9
            NoteText = 12
            ClassName = 17
            Notes_ReadAccess = 17
            DBNOTE_MAP_LIST = 17
            ProgID = 18
            Notes_ModifyAccess = 18
            DBNOTE_PARENT = 18
            DateStart = 20
            Folder = 21
            Contacts = 22
        End Enum

        Protected Overrides ReadOnly Property Layout As String
            Get
                Return "Subject BodyText Attachments Start:D CompanyName Left MapList Type:I Parent:I:1 BusinessAddressCountry Categories Body " &
                    "MODIFYTIME:D CREATETIME:D Creator MODIFIER READACCESS ModifyAccess UID Date:D Tag Contacts DeletedTime:D"
            End Get
        End Property

        Protected Friend Overrides ReadOnly Property DataFile As String
            Get
                Return "note2_index.wpx"
            End Get
        End Property

        Protected Overrides ReadOnly Property BodyFile As String
            Get
                Return "note2_body.wpx"
            End Get
        End Property

        Protected Overrides Sub CreateDefaults()
            Execute("insert into main (ROWID,Type,Parent) values (1,9,0)")
        End Sub

        Public Sub NewNote()
            NewRecord()
        End Sub

        ''' <summary>Adds the current record as a new note (or folder) with its text; returns the ROWID.</summary>
        Public Function AddNote(ByVal body As String, Optional ByVal notify As Boolean = False) As Integer
            Dim id As Integer = AddRecord()
            SaveBody(id, If(body, ""), "")
            Return id
        End Function

        ''' <summary>Saves the current record under id, and its text unless body is "".</summary>
        Public Overloads Sub Update(ByVal id As Integer, ByVal body As String)
            MyBase.Update(False, id)
            If body <> "" Then SaveBody(id, body, "")
        End Sub

        Public Function GetBody(ByVal id As Integer) As String
            Dim body As Object = BodyValue(id)
            If body Is Nothing OrElse IsDBNull(body) Then Return ""
            If TypeOf body Is Byte() Then Return System.Text.Encoding.UTF8.GetString(CType(body, Byte()))
            Return CStr(body)
        End Function

        ''' <summary>Writes the text of a note to a file (path, or a new temporary .mht) and returns its path.</summary>
        Public Function NoteFile(ByVal b1 As Boolean, ByVal id As Integer, Optional ByVal path As String = "", Optional ByVal b2 As Boolean = False) As String
            If path = "" Then path = IO.Path.Combine(IO.Path.GetTempPath(), "note" & id & ".mht")
            File.WriteAllText(path, GetBody(id))
            Return path
        End Function

        ''' <summary>The text of element key inside element section of an info book file (the data folder's WinPIMInfo.xml when file is "").</summary>
        Public Function GetInfo(ByVal section As String, ByVal key As String, Optional ByVal file As String = "") As String
            If file = "" Then file = DataFolder & "WinPIMInfo.xml"
            file = file.Replace("\"c, IO.Path.DirectorySeparatorChar)
            If Not IO.File.Exists(file) Then Return ""
            Try
                Dim doc As New Xml.XmlDocument
                doc.Load(file)
                Dim node As Xml.XmlNode = doc.SelectSingleNode("//" & section & "/" & key)
                Return If(node Is Nothing, "", node.InnerText)
            Catch
                Return ""
            End Try
        End Function

        ''' <summary>A note of the last opened notes file.</summary>
        Public Class Item
            Inherits DBItem

            Public Sub New(Optional ByVal id As String = "")
                MyBase.New(GetType(DBNote), id)
            End Sub

            ''' <summary>Adds or saves the note with its text; returns its ROWID.</summary>
            Public Overloads Function Save(ByVal body As String, Optional ByVal notify As Boolean = False) As Integer
                Dim id As Integer = MyBase.Save(notify)
                DB.SaveBody(id, body, "")
                Return id
            End Function
        End Class
    End Class
End Namespace
