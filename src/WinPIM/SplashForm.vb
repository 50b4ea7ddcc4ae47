' Sets up the splash screen on load by making the bundled image see-through around its corner
' colour, loading the form's strings, and filling the labels with registration and edition text
' chosen from the application's license state; the form then stays topmost with a wait cursor.
Namespace WinPIM
Friend Class SplashForm
    Inherits System.Windows.Forms.Form


    Private Sub frmFlash_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim splashImage As System.Drawing.Bitmap = My.Resources.winpim_no
        ' The pixel at (1,1) picks the background colour, and using it as both BackColor and
        ' TransparencyKey hides those areas of the form.
        Dim tmpColor As System.Drawing.Color = splashImage.GetPixel(1, 1)
        splashImage.MakeTransparent(tmpColor)

        With Me
            .BackgroundImage = splashImage
            .BackColor = tmpColor
            .TransparencyKey = tmpColor
        End With

        Call AppState.MhtBuilder.ResourceLoadFormStrings(Me)

        Me.Cursor = Cursors.WaitCursor

        If AppState.IsUnregistered Then
            lblRegister.Text = ResourceStrings.GetString(20106)
            If (AppState.IsFreeEdition) Then
                lblEdition.Text = ResourceStrings.GetString(22413)
            Else
                lblEdition.Text = ResourceStrings.GetString(20118)

            End If
        Else
            lblRegister.Text = ResourceStrings.GetString(20105)
            Dim tcode_nameX As String
            ' A non-empty NameX registry value is shown in place of RegisteredName.
            tcode_nameX = AppState.GetRegistrySetting("WinPIM", "Register6", "NameX", "")

            If tcode_nameX = "" Then
                ' Ampersands are doubled so the label shows them literally rather than as mnemonic
                ' markers.
                lblRegName.Text = Replace(AppState.RegisteredName, "&", "&&")
            Else
                lblRegName.Text = Replace(tcode_nameX, "&", "&&")
            End If

            lblRegName.Visible = True

            If AppState.LicenseType <> 1 Then
                lblEdition.Text = ResourceStrings.GetString(20120)
            Else
                lblEdition.Text = ResourceStrings.GetString(20119)
            End If
        End If
        lblCopyright.Top = Me.Height - lblCopyright.Height - 40

        Me.TopMost = True

    End Sub

End Class
End Namespace
