Namespace WinPIM15
    ''' <summary>
    ''' The caption ids that mark a group of contact menu items (frmFinder imports them): the phone
    ''' numbers (shown for dialling) and the fax numbers.
    ''' </summary>
    Public NotInheritable Class Constants
        Public Const CONTACT_PHONE As Integer = 10429
        Public Const CONTACT_EMAIL As Integer = 10430
    End Class
End Namespace
