Option Strict Off
Option Explicit On

Namespace WinPIM
    ' Globals the dialogs share with the main window.
    Partial Friend Module Class5
        ' How many components (Outlook, Word, modem, fax, SMS, messenger) this computer lacks, as
        ' the main window's background check counted them; the missing-functions dialog adds the
        ' ones its re-check still misses.
        Public iMissingComponents As Integer
        ' Kind of the registered licence: 1 has its own edition name on the splash and offers no
        ' network or drive-relative folders to folder sync. Set by the licence check only.
        Public g_Licence1 As Short
        ' Upgrade state of the licence: 1 just upgraded to this version, 2 evaluation copy. Set
        ' by the licence check only.
        Public lJustUpgraded As Integer
    End Module
End Namespace
