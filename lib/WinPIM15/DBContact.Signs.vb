Namespace WinPIM15
    Partial Public Class DBContact

        ' The signs of the zodiac from Capricorn, and the first day (in January to December) of the sign that begins in each month.
        Private Shared ReadOnly SignNames() As String = {"Capricorn", "Aquarius", "Pisces", "Aries", "Taurus", "Gemini", "Cancer", "Leo", "Virgo", "Libra", "Scorpio", "Sagittarius"}
        Private Const SignNamesChinese As String = "摩羯水瓶双鱼白羊金牛双子巨蟹狮子处女天秤天蝎射手"
        Private Shared ReadOnly SignStarts() As Integer = {20, 19, 21, 20, 21, 21, 23, 23, 23, 23, 22, 22}

        ''' <summary>
        ''' The sign of the zodiac of a day (such as a birthday), after the separator: in Chinese
        ''' for the Chinese languages (Taurus is 金牛座), else in English. The flag is accepted as
        ''' the callers pass it.
        ''' </summary>
        Public Function GetXZ(ByVal day As Date, ByVal separator As String, Optional ByVal flag As Boolean = False) As String
            If day = New Date Then Return ""
            Dim sign As Integer = If(day.Day >= SignStarts(day.Month - 1), day.Month, day.Month - 1) Mod 12
            If Language.LanguageCode = "chs" Or Language.LanguageCode = "cht" Then
                Return separator & Mid(SignNamesChinese, sign * 2 + 1, 2) & "座"
            End If
            Return separator & SignNames(sign)
        End Function
    End Class
End Namespace
