Namespace WinPIM15
End Namespace
