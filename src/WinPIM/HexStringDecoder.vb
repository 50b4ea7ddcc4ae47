' Turns a string of two-digit hex pairs into text by passing each byte value, with the seed and
' multiplier, through DecodeValue and appending the resulting character; decoding stops early
' after two seconds.
Namespace WinPIM
Friend Partial Class HexStringDecoder

    Public Function DecodeHexString(ByRef hexText As String, ByRef seed As Double, ByRef multiplier As Double) As String
        On Error Resume Next

        Dim i, num_chars As Short
        Dim startTime As Single
        Dim val_num As Short

        startTime = Microsoft.VisualBasic.DateAndTime.Timer

        DecodeHexString = ""
        num_chars = Len(hexText)

        ' Stepping by 2 reads pairs, so an odd-length input ends with a single digit, e.g. "4"
        ' gives 4.
        For i = 1 To num_chars Step 2
            val_num = Val("&H" & Mid(hexText, i, 2))
            DecodeHexString = DecodeHexString & Chr(DecodeValue(val_num, seed, multiplier))
            If Microsoft.VisualBasic.DateAndTime.Timer - startTime > 2 Then Exit For
        Next i
    End Function

    Private Function Modulo(ByRef dividend As Double, ByRef divisor As Double) As Double
        On Error Resume Next

        ' Floored remainder taking the divisor's sign: for -7 and 3, -7 - Int(-2.33)*3 = -7 + 9 =
        ' 2.
        Modulo = dividend - Int(dividend / divisor) * divisor
    End Function

End Class
End Namespace
