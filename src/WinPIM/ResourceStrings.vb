Namespace WinPIM
    ''' <summary>
    ''' The program's texts by numeric id. They come from the language file of the current
    ''' language (Class5.LanguageCode) beside the program, read by the library's look-up (WinPIM15.Language): Language\&lt;code&gt;\Language.ini, one
    ''' "id=text" a line, where %1, %2 and %3 stand for the values FormatString fills in. An id that
    ''' no file supplies reads as its number, so captions then show their ids.
    ''' </summary>
    Friend Module ResourceStrings
        ''' <summary>The text of a string id.</summary>
        Public Function GetString(ByVal id As Integer) As String
            Return WinPIM15.Language.GetString(id)
        End Function

        ''' <summary>The text of a string id with its placeholders %1, %2, %3 filled.</summary>
        Public Function FormatString(ByVal id As Integer, Optional ByVal a1 As String = "", Optional ByVal a2 As String = "", Optional ByVal a3 As String = "") As String
            Return WinPIM15.Language.FormatString(id, a1, a2, a3)
        End Function

        ''' <summary>A text with its placeholders %1, %2, %3 filled.</summary>
        Public Function TextFormatter(ByVal text As String, Optional ByVal a1 As String = "", Optional ByVal a2 As String = "", Optional ByVal a3 As String = "") As String
            Return Replace(Replace(Replace(text, "%1", a1 & ""), "%2", a2 & ""), "%3", a3 & "")
        End Function

        ''' <summary>The ordinal of a number for the repeat rules ("1st", "2nd", ...).</summary>
        Public Function OrdinalText(ByVal n As Short) As String
            Select Case If(n Mod 100 >= 11 And n Mod 100 <= 13, 0, n Mod 10)
                Case 1 : Return n & "st"
                Case 2 : Return n & "nd"
                Case 3 : Return n & "rd"
                Case Else : Return n & "th"
            End Select
        End Function
    End Module
End Namespace
