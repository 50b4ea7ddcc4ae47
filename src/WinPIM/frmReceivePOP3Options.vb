' Dialog that asks how much message history to fetch from a POP3 server. The caller fills the
' server name and port before showing it and reads m_iPOP3RecevieHistory after it closes. The
' value is 1 for all, 2 for none, or a message count.
Namespace WinPIM
Public Class frmReceivePOP3Options
    Public m_sPop3ServerName As String
    Public m_iPOP3ServerPort As Integer
    Public m_iPOP3RecevieHistory As Integer

    Private Sub frmReceivePOP3Options_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        ' Escape closes without running cmdOK_Click, so the history keeps the value Load set.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    Private Sub frmReceivePOP3Options_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Class5.common_0.ResourceLoadFormStrings(Me)

        lblInfo.Text = ResourceStrings.FormatString(32401, m_sPop3ServerName, CStr(m_iPOP3ServerPort), "")

        With cboRecent
            .Items.Add("100")
            .Items.Add("200")
            .Items.Add("300")
            .Items.Add("400")
            .Items.Add("500")
            .SelectedIndex = 0
        End With

        optReceiveRecent.Checked = True

        ' Matches the default selection of "100", so closing without OK still yields 100.
        m_iPOP3RecevieHistory = 100

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If optReceiveAll.Checked Then
            m_iPOP3RecevieHistory = 1
        End If

        If optNotReceive.Checked Then
            m_iPOP3RecevieHistory = 2
        End If

        If optReceiveRecent.Checked Then
            ' A selected item such as "300" becomes 300. The counts start at 100, so they never
            ' clash with codes 1 and 2.
            m_iPOP3RecevieHistory = CInt(cboRecent.SelectedItem)
        End If

        Me.Close()

    End Sub
End Class
End Namespace
