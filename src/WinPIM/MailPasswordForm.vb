' Asks for a mail server logon: the caller fills the public fields before showing the form and
' reads them back afterwards; they hold the entered values only when OK passed its check.
Namespace WinPIM
Friend Class MailPasswordForm
    Inherits System.Windows.Forms.Form


    Public SavedUser As String        ' name to logon to mail server
    Public SavedPassword As String    ' password for account
    Public RememberPassword As Boolean   ' remember entry
    Public ServerAddress As String    ' mail server name

    Private Sub MailPasswordForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Class5.common_0.ResourceLoadFormStrings(Me)   ' Load Form Strings
        ServerLabel.Text = ResourceStrings.FormatString(50051, ServerAddress, "", "")

        txtUser.Text = SavedUser
        txtPWD.Text = SavedPassword
        If RememberPassword Then SaveCheckBox.Checked = True
        ' Cleared once copied into the box, so closing with the other button leaves SavedUser
        ' empty.
        SavedUser = ""
    End Sub


    Private Sub OK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles OK.Click
        Dim ctl As Control
        For Each ctl In Controls
            If TypeOf ctl Is TextBox Then
                ' Every text box except txtSign and txtPWD must be filled; the first empty one
                ' takes focus, a warning shows, and the form stays open.
                If (ctl.Text = "") And Not (ctl.Name = "txtSign") And Not (ctl.Name = "txtPWD") Then
                    ctl.Focus()
                    MsgBox(ResourceStrings.GetString(20820), MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            End If
        Next
        SavedUser = txtUser.Text
        SavedPassword = txtPWD.Text
        RememberPassword = SaveCheckBox.Checked
        Me.Close()
    End Sub

    Private Sub Close_Renamed_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Close_Renamed.Click
        Me.Close()
    End Sub
End Class
End Namespace
