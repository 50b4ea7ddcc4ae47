Namespace WinPIM
    Partial Class frmMain
        ' The messages a starting copy sends to the hidden text box of a copy already running.
        ' Windows Forms reaches only the windows of its own process, so another running copy is
        ' never found: FindInstanceWindow gives 0 and each copy starts on its own. The text
        ' messages work on a window of this process.

        Private Function FindInstanceWindow(ByVal instance As Integer) As Integer
            Return 0
        End Function

        ' WM_GETTEXTLENGTH (14).
        Private Function SendMessageInt(ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer
            Dim target As Control = Control.FromHandle(New IntPtr(hWnd))
            If target Is Nothing OrElse wMsg <> 14 Then Return 0
            Return Len(target.Text)
        End Function

        ' WM_GETTEXT (13) copies at most wParam - 1 characters into lParam; WM_SETTEXT (12) sets it.
        Private Function SendMessageA(ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByRef lParam As String) As Integer
            Dim target As Control = Control.FromHandle(New IntPtr(hWnd))
            If target Is Nothing Then Return 0
            Select Case wMsg
                Case 13
                    lParam = Strings.Left(target.Text, Math.Max(wParam - 1, 0))
                    Return Len(lParam)
                Case 12
                    target.Text = lParam
                    Return 1
            End Select
            Return 0
        End Function

        Private Function TrimNulls(ByVal text As String) As String
            Dim cut As Integer = InStr(text, vbNullChar)
            If cut > 0 Then Return Strings.Left(text, cut - 1)
            Return text
        End Function
    End Class
End Namespace
