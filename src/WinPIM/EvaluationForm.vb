' A dialog that lets the user choose the free, personal or business edition while evaluating. Load
' shows the usage-day count and restores the saved edition, but forces the free edition when the
' count is exactly 30. The evaluate button (or a completed code entry) saves the chosen edition,
' updates the main form's info text and closes. While KeepOpen is True and evaluate is still
' disabled, any close is cancelled; the timer enables evaluate once.
Namespace WinPIM
Friend Class EvaluationForm

    Public Evaluated As Boolean
    ''' <summary>
    ''' Together with a disabled evaluate button, this makes FormClosing cancel every close.
    ''' </summary>
    Public KeepOpen As Boolean

    Private Sub cmdCode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCode.Click
        My.Forms.CodeEntryForm.ShowDialog()
        My.Forms.CodeEntryForm.Dispose()
        ' Runs the evaluate logic directly, so the edition is saved and the form closes even if
        ' the button is still disabled.
        cmdEvaluate_Click(Me.cmdEvaluate, New System.EventArgs())
    End Sub

    Private Sub cmdEvaluate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEvaluate.Click
        Evaluated = True
        KeepOpen = False
        Dim edition As Integer
        ' The edition stays 0 (free) unless an option below is checked, e.g. only FreeOption
        ' checked gives 0 and IsFreeEdition True.
        If PersonalOption.Checked = True Then
            edition = 1
        End If
        If BusinessOption.Checked = True Then
            edition = 2
        End If
        AppState.IsFreeEdition = If(edition = 0, True, False)
        AppState.SaveSettingValue("WinPIM", "Setting", "UseEdition", edition)
        My.Forms.MainForm.AppInfoTextBox.Text = AppState.AppVersion & vbTab & AppState.AppTitle & vbTab & AppState.IsFreeEdition
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        AppState.ShowHelp(Me, 260)
    End Sub

    Private Sub cmdOrder_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOrder.Click
        AppState.ShowOrderPage(Me)
    End Sub

    Private Sub cmdQuit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdQuit.Click
        ' Only once the timer has enabled evaluate is KeepOpen cleared; before that the close may
        ' be cancelled.
        If cmdEvaluate.Enabled = True Then
            Me.KeepOpen = False
        End If
        Me.Close()
    End Sub

    Private Sub frmEvaluation_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If (KeepOpen = True) And (cmdEvaluate.Enabled = False) Then
            e.Cancel = True
        End If
    End Sub

    Private Sub frmEvaluation_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Icon = Nothing
        AppState.MhtBuilder.ResourceLoadFormStrings(Me)
        Dim usageDays As Integer = AppState.GetUsageDays()
        lblUses.Text = ResourceStrings.FormatString(22407, CStr(usageDays), "", "")
        ' Defaults to 1 when nothing is stored; values outside 0–2 leave the options as designed.
        Select Case AppState.GetSettingValue("WinPIM", "Setting", "UseEdition", 1)
            Case 0
                FreeOption.Checked = True
            Case 1
                PersonalOption.Checked = True
            Case 2
                BusinessOption.Checked = True
        End Select
        ' Only exactly 30 days locks the choice; day 31 keeps the saved edition.
        If usageDays = 30 Then
            FreeOption.Checked = True
            PersonalOption.Enabled = False
            BusinessOption.Enabled = False
        End If
    End Sub

    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Me.cmdEvaluate.Enabled = True
        ' Stops after one tick, so evaluate is enabled once.
        Me.Timer1.Enabled = False
    End Sub

    Private Sub CompareLink_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles CompareLink.LinkClicked
        AppState.ShowEditionComparison()
    End Sub
End Class
End Namespace
