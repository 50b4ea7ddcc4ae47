Option Strict Off
Option Explicit On

Namespace WinPIM
    ' The login's globals (frmLogin).
    Partial Friend Module Class5
        ' Started read-only: the login keeps the data folder of Class5.DataFolder, adds no user and
        ' lets nothing be changed (bool_3). Nothing in the program turns it on yet.
        Public G_ReadOnlyMode As Boolean
        ' The account entry ("account@...:port") the data folder of the login was looked up from;
        ' "" for a plain folder or server address.
        Public G_strUserNameDB As String = ""

        ''' <summary>The saved login password for "folder&lt;Tab&gt;user&lt;Tab&gt;" (section
        ''' UserPWD of the app-wide settings, key folder and user), "" when none is saved.</summary>
        Public Function GetS256(ByVal key As String) As String
            Return StringDecode(smethod_1("WinPIM", "UserPWD", Replace(key, vbTab, ""), ""))
        End Function
    End Module
End Namespace
