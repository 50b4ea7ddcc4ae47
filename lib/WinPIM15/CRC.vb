Namespace WinPIM15
    ''' <summary>
    ''' CRC-32 (the polynomial of zip and PNG, reflected, initial and final value &amp;HFFFFFFFF) of
    ''' a byte array. Each CalculateBytes starts afresh; Value is the result of the last call, as a
    ''' signed Integer (Hex(Value) gives the usual 8 hex digits).
    ''' </summary>
    Public Class CRC
        Private Shared table() As UInteger
        Private crcValue As Integer

        Public Sub CalculateBytes(ByVal bytes() As Byte)
            If table Is Nothing Then
                Dim t(255) As UInteger
                For i As Integer = 0 To 255
                    Dim c As UInteger = CUInt(i)
                    For k As Integer = 1 To 8
                        c = If((c And 1UI) <> 0, &HEDB88320UI Xor (c >> 1), c >> 1)
                    Next
                    t(i) = c
                Next
                table = t
            End If
            Dim crc As UInteger = &HFFFFFFFFUI
            If bytes IsNot Nothing Then
                For Each b As Byte In bytes
                    crc = table(CInt((crc Xor b) And &HFFUI)) Xor (crc >> 8)
                Next
            End If
            crcValue = BitConverter.ToInt32(BitConverter.GetBytes(crc Xor &HFFFFFFFFUI), 0)
        End Sub

        Public ReadOnly Property Value() As Integer
            Get
                Return crcValue
            End Get
        End Property
    End Class
End Namespace
