' Edits the value list of one field row, whose number the caller puts in int_0. On load, the
' tab-separated string is shown with one value per line. OK sorts the lines, drops blanks and
' duplicates, and joins them with tabs.
Namespace WinPIM
Public Class frmPreDefine
    Public int_0 As Integer
    Private Sub frmPreDefine_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub frmPreDefine_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim tt As String
        common_0.ResourceLoadFormStrings(Me)
        tt = Class5.smethod_86("Fields", "Items_" & int_0, "")
        txtItems.Text = Replace(tt, vbTab, vbCrLf)
    End Sub


    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim tt() As String
        Dim i As Integer
        tt = Split(txtItems.Text, vbCrLf)
        System.Array.Sort(tt)
        Dim clcNew As New Collection()
        For i = 0 To tt.Length - 1
            ' The Collection keys on the text itself, so repeats are dropped; e.g. "b","a","","b"
            ' sorts to "","a","b","b" and keeps a and b.
            If tt(i) <> "" AndAlso Not clcNew.Contains(tt(i)) Then
                clcNew.Add(tt(i), tt(i), Nothing, Nothing)
            End If
        Next
        Dim str As String = Nothing
        ' Collection indexes start at 1.
        For i = 1 To clcNew.Count
            Class5.AppendDelimited(str, CStr(clcNew(i)), vbTab, False)
        Next
        Class5.smethod_87("Fields", "Items_" & int_0, str)
        Me.Close()
    End Sub
End Class
End Namespace
