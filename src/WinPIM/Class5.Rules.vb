Option Strict Off
Option Explicit On

Namespace WinPIM
    Partial Friend Module Class5
        ' The mail rules of the signed-in user, applied by the mail ribbon's rule menu.
        Public oMailRules As New WinPIM15.MailRules
    End Module
End Namespace
