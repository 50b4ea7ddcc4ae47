Namespace WinPIM15
    ''' <summary>
    ''' The library's texts by numeric id, read with the program's rules from the language file
    ''' of the current language beside the program: Language\&lt;code&gt;\Language.ini, one
    ''' "id=text" a line, where %1, %2 and %3 stand for the values FormatString fills in. An id that
    ''' no file supplies reads as its number.
    ''' </summary>
    Public NotInheritable Class Language
        Private Shared code As String = ""
        Private Shared table As Dictionary(Of Integer, String)

        ''' <summary>The language folder code ("chs", "eng", ...); "" until the program sets it.</summary>
        Public Shared Property LanguageCode() As String
            Get
                Return code
            End Get
            Set(ByVal value As String)
                If value & "" <> code Then table = Nothing
                code = value & ""
            End Set
        End Property

        ''' <summary>Reads the language file again at the next look-up.</summary>
        Friend Shared Sub Reload()
            table = Nothing
        End Sub

        ''' <summary>The text of a string id.</summary>
        Public Shared Function GetString(ByVal id As Integer) As String
            If table Is Nothing Then table = LoadTable(code)
            Dim text As String = Nothing
            If table.TryGetValue(id, text) Then Return text
            Return CStr(id)
        End Function

        ''' <summary>The text of a string id with its placeholders %1, %2, %3 filled.</summary>
        Public Shared Function FormatString(ByVal id As Integer, Optional ByVal a1 As String = "", Optional ByVal a2 As String = "", Optional ByVal a3 As String = "") As String
            Return Replace(Replace(Replace(GetString(id), "%1", a1 & ""), "%2", a2 & ""), "%3", a3 & "")
        End Function

        Private Shared Function LoadTable(ByVal languageCode As String) As Dictionary(Of Integer, String)
            Dim result As New Dictionary(Of Integer, String)
            Dim path As String = IO.Path.Combine(IO.Path.Combine(IO.Path.Combine(Application.StartupPath, "Language"), languageCode), "Language.ini")
            If languageCode <> "" AndAlso IO.File.Exists(path) Then
                For Each line As String In IO.File.ReadAllLines(path)
                    Dim pos As Integer = InStr(line, "=")
                    Dim id As Integer
                    If pos > 1 AndAlso Integer.TryParse(Trim(Left(line, pos - 1)), id) Then result(id) = Mid(line, pos + 1)
                Next
            End If
            Return result
        End Function
    End Class
End Namespace
