Namespace WinPIM15
    ''' <summary>
    ''' Pinyin initials of Chinese characters, for finding list items by typed letters. The
    ''' characters of the first level of GB2312 are sorted by their pinyin, so the code of a
    ''' character tells its initial; other characters (second level, symbols) have none.
    ''' </summary>
    Public Class cPinYin
        ' First GB2312 code of each initial (I, U and V begin no syllable).
        Private Shared ReadOnly Bounds() As Integer = {&HB0A1, &HB0C5, &HB2C1, &HB4EE, &HB6EA, &HB7A2, &HB8C1, &HB9FE, &HBBF7,
            &HBFA6, &HC0AC, &HC2E8, &HC4C3, &HC5B6, &HC5BE, &HC6DA, &HC8BB, &HC8F6, &HCBFA, &HCDDA, &HCEF4, &HD1B9, &HD4D1}
        Private Const Initials As String = "ABCDEFGHJKLMNOPQRSTWXYZ"
        Private Const LastFirstLevel As Integer = &HD7F9
        Private Shared gb As Text.Encoding

        ''' <summary>
        ''' The initials of the text: a Chinese character gives its pinyin initial, a Latin letter
        ''' or digit itself in upper case, anything else nothing. With firstOnly, only the initial
        ''' of the first character that has one.
        ''' </summary>
        Public Function GetPY(ByVal text As String, ByVal firstOnly As Boolean) As String
            Dim result As New Text.StringBuilder
            For Each c As Char In text & ""
                Dim initial As String = InitialOf(c)
                If initial <> "" Then
                    result.Append(initial)
                    If firstOnly Then Exit For
                End If
            Next
            Return result.ToString()
        End Function

        ''' <summary>
        ''' The key (Name) of the first item of the list whose text begins with a Chinese
        ''' character of the given initial, or "". The same rule serves the contact and note lists.
        ''' </summary>
        Public Function SeekListviewByPY(ByVal letter As String, ByVal contactList As Boolean, ByVal listView As ListView) As String
            Dim key As String = UCase(Left(letter & "", 1))
            If key = "" Then Return ""
            For Each item As ListViewItem In listView.Items
                If item.Text <> "" AndAlso AscW(item.Text(0)) > 127 AndAlso InitialOf(item.Text(0)) = key Then Return item.Name
            Next
            Return ""
        End Function

        ''' <summary>
        ''' The key (Name) of the first item whose initials begin with those of the search text
        ''' followed by the letter of the key code keyCode (such as 65 for A), or "".
        ''' </summary>
        Public Function SeekPYOver(ByVal text As String, ByVal keyCode As Short, ByVal contactList As Boolean, ByVal listView As ListView) As String
            Dim wanted As String = GetPY(text, False) & If(keyCode >= 65 AndAlso keyCode <= 90, ChrW(keyCode), "")
            If wanted = "" Then Return ""
            For Each item As ListViewItem In listView.Items
                If GetPY(item.Text, False).StartsWith(wanted, StringComparison.Ordinal) Then Return item.Name
            Next
            Return ""
        End Function

        Private Shared Function InitialOf(ByVal c As Char) As String
            If Char.IsLetterOrDigit(c) AndAlso AscW(c) < 128 Then Return Char.ToUpperInvariant(c).ToString()
            If AscW(c) < 128 Then Return ""
            If gb Is Nothing Then gb = Text.Encoding.GetEncoding(936)
            Dim bytes() As Byte = gb.GetBytes(c.ToString())
            If bytes.Length <> 2 Then Return ""
            Dim code As Integer = bytes(0) * 256 + bytes(1)
            If code < Bounds(0) OrElse code > LastFirstLevel Then Return ""
            Dim i As Integer = Bounds.Length - 1
            Do While code < Bounds(i)
                i -= 1
            Loop
            Return Initials(i).ToString()
        End Function
    End Class
End Namespace
