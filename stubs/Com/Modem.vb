' Stand-in for the telephone modem and the GSM phone that the program dials and sends text
' messages through (its dialer: cModem, Dialer and GetModemList in the support library, and the
' SMS program it starts, smsmsger). There is no such device here: this is the one modem present,
' and it records each number it is asked to dial and each number and text it is asked to send.
Namespace Devices

    Public Class Modem

        Public Const DeviceName As String = "Modem stand-in"
        Public Shared ReadOnly Dialed As New List(Of String)
        Public Shared ReadOnly Messages As New List(Of KeyValuePair(Of String, String))

        ' The names of the modems present.
        Public Shared Function GetModemList() As String()
            Return {DeviceName}
        End Function

        Public Sub Dial(ByVal number As String)
            Dialed.Add(number)
        End Sub

        Public Sub SendSms(ByVal number As String, ByVal text As String)
            Messages.Add(New KeyValuePair(Of String, String)(number, text))
        End Sub

    End Class

End Namespace
