Namespace WinPIM15
    ''' <summary>Field ids the search window compares with (frmFinder imports them).</summary>
    Public NotInheritable Class Constants
        Public Const CONTACT_PHONE As Integer = DBContact.ContactFields.e_BizPhone
        Public Const CONTACT_EMAIL As Integer = DBContact.ContactFields.e_EMail1Address
    End Class
End Namespace
