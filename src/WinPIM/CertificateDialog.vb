Namespace WinPIM
''' <summary>
''' The question CertificateVerifier asks when a server's certificate does not validate: the problems
''' found and the certificate's names and dates, with OK to trust it and Cancel to refuse it.
''' </summary>
Friend Class CertificateDialog
    Inherits System.Windows.Forms.Form

    Public sMessageText As String
    Public sCommon As String
    Public sSubject As String
    Public sSigner As String
    Public sFrom As String
    Public sUntil As String
    Public bNoRoot As Boolean
    Public bOKClick As Boolean
    Public bAlways As Boolean

    Private txtInfo As New TextBox
    Private WithEvents cmdOK As New Button
    Private WithEvents cmdCancel As New Button

    Public Sub New()
        Text = "Server certificate"
        FormBorderStyle = FormBorderStyle.FixedDialog
        MaximizeBox = False
        MinimizeBox = False
        StartPosition = FormStartPosition.CenterScreen
        ClientSize = New Size(440, 260)
        txtInfo.Multiline = True
        txtInfo.ReadOnly = True
        txtInfo.ScrollBars = ScrollBars.Vertical
        txtInfo.SetBounds(10, 10, 420, 200)
        cmdOK.Text = "OK"
        cmdOK.SetBounds(260, 222, 80, 26)
        cmdCancel.Text = "Cancel"
        cmdCancel.SetBounds(350, 222, 80, 26)
        Controls.AddRange(New Control() {txtInfo, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    Private Sub CertificateDialog_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' The caller sets the fields before it shows the form; they are read when it becomes visible.
        If Not Visible Then Exit Sub
        txtInfo.Text = sMessageText & vbCrLf & "Issued to: " & sCommon & vbCrLf & "Subject: " & sSubject & vbCrLf & _
            "Issued by: " & sSigner & vbCrLf & "Valid from " & sFrom & " to " & sUntil
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' OK trusts the certificate: it is stored and accepted for the rest of this run.
        bOKClick = True
        bAlways = True
        Close()
    End Sub

    Private Sub cmdCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdCancel.Click
        Close()
    End Sub
End Class
End Namespace
