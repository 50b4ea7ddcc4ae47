' Shows the raw text of a mail item, held in mstrInfo, in a text box, either the header part alone
' or the whole text. The caller must set mstrInfo before the form loads. The toolbar buttons
' switch views, toggle word wrap and copy text.
Imports WinPIM15.Common
Imports WinPIM15.Language
Namespace WinPIM
Public Class frmMailProp
    Public mstrInfo As String

    Private Sub frmMailProp_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ResourceLoadFormStrings(Me)
        ShowHeader()
    End Sub

    Private Sub ShowHeader()
        ' InStr is 1-based and gives 0 when there is no blank line. For "A: b" CrLf "C: d" CrLf
        ' CrLf "body", it returns 11, so Substring(0, 10) keeps the two header lines.
        Dim iPos As Integer = InStr(mstrInfo, vbCrLf & vbCrLf)
        If iPos Then
            txtInfo.Text = mstrInfo.Substring(0, iPos - 1)
        Else
            ' Text with no blank line shows an empty header.
            txtInfo.Text = ""
        End If
        tbHeader.Checked = True
        tbAll.Checked = False
    End Sub

    Private Sub tbHeader_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbHeader.Click
        ShowHeader()
    End Sub

    Private Sub tbAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbAll.Click
        txtInfo.Text = mstrInfo
        tbHeader.Checked = False
        tbAll.Checked = True
    End Sub

    Private Sub tbWrap_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbWrap.Click
        txtInfo.WordWrap = Not txtInfo.WordWrap
        tbWrap.Checked = txtInfo.WordWrap
        txtInfo.SelectionLength = 0
    End Sub

    Private Sub tbCopy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles tbCopy.Click
        ' A nonzero selection length counts as True, so a selection is copied in preference to the
        ' whole text. Empty text copies nothing.
        If txtInfo.SelectionLength Then
            System.Windows.Forms.Clipboard.SetText(txtInfo.SelectedText)
        ElseIf txtInfo.Text <> "" Then
            System.Windows.Forms.Clipboard.SetText(txtInfo.Text)
        End If
    End Sub

    Private Sub frmMailProp_Shown(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Shown
        ' Clears any selection the text box has when the form first appears.
        txtInfo.SelectionLength = 0
    End Sub

    Private Sub txtInfo_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles txtInfo.KeyDown
        If (e.KeyCode = Keys.Escape) Then
            Me.Close()
        End If
    End Sub
End Class
End Namespace
