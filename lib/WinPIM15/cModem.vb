Namespace WinPIM15
    ''' <summary>
    ''' The phone dialer: dials a contact's number on the modem (the device of stubs/Com), with the
    ''' outside-line prefix of the user's options (Program\DialerOutLine), and when the options
    ''' keep calls (Program\SaveCall, on unless 0) records the call as a note linked to the contact.
    ''' </summary>
    Public Class cModem

        ''' <summary>The names of the modems present (the device list of the options).</summary>
        Public Shared Function GetModemList() As String()
            Return Devices.Modem.GetModemList()
        End Function

        ''' <summary>Dials number for the contact with ROWID contactId.</summary>
        Public Shared Sub DialPhone(ByVal number As String, ByVal contactId As Integer)
            number = Trim(number & "")
            If number = "" Then Return
            Dim modem As New Devices.Modem
            modem.Dial(Common.UserSetting("Program", "DialerOutLine", "") & number)
            If Common.UserSetting("Program", "SaveCall", "1") = "0" Or DBDirect.Opened(GetType(DBNote)) Is Nothing Or DBDirect.Opened(GetType(DBContact)) Is Nothing Then Return
            Dim record As New DBNote.Item()
            record.SetField(DBNote.NoteFields.Subject, number)
            record.SetField(DBNote.NoteFields.DateStart, Now)
            record.SetField(DBNote.NoteFields.Contacts, New DBContact.Item(CStr(contactId)).GetField(DBContact.ContactFields.UID))
            record.Save("", True)
        End Sub

    End Class
End Namespace
