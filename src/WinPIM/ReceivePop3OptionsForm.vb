' Shows a receive-options dialog for one account and reports the user's choice through
' ReceiveSelection once it closes. After it closes, the caller reads 1 or 2 for the first two
' option buttons, or a message count from 100 to 500 for the recent option.
Namespace WinPIM
Public Class ReceivePop3OptionsForm
    Public AccountName As String
    Public AccountId As Integer
    Public ReceiveSelection As Integer
    Private Sub Form_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Windows.Forms.Keys.Escape Then
            Close()
        End If
    End Sub

    Private Sub Form_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        AppState.MhtBuilder.ResourceLoadFormStrings(Me)

        ' AccountName and AccountId must be set before the form loads, because they are formatted
        ' into this label.
        InfoLabel.Text = ResourceStrings.xe9da902cd476d42f(32401, AccountName, CStr(AccountId), "")

        With RecentComboBox
            .Items.Add("100")
            .Items.Add("200")
            .Items.Add("300")
            .Items.Add("400")
            .Items.Add("500")
            .SelectedIndex = 0
        End With

        ReceiveRecentOption.Checked = True
        ' This default matches the first combo item, so closing with Escape still leaves
        ' ReceiveSelection at 100.
        ReceiveSelection = 100

    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If ReceiveAllOption.Checked Then
            ReceiveSelection = 1
        End If

        If NotReceiveOption.Checked Then
            ReceiveSelection = 2
        End If

        If ReceiveRecentOption.Checked Then
            ' The combo items are numeric strings, so CInt yields 100 to 500, which never collide
            ' with the codes 1 and 2.
            ReceiveSelection = CInt(RecentComboBox.SelectedItem)
        End If

        Close()
    End Sub
End Class
End Namespace
