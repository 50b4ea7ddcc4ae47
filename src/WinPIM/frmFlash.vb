' Shows a splash form shaped by its background bitmap, with its labels set from resource strings
' according to Class5 state. The load handler makes one background color transparent, so only the
' image outline shows. It then fills the register, name and edition labels depending on
' Class5.bool_2, and shows a wait cursor while the form is up.
Namespace WinPIM
Friend Class frmFlash
    Private Sub frmFlash_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        Dim bmTemp As System.Drawing.Bitmap = My.Resources.winpim_no
        Dim colBack As System.Drawing.Color
        colBack = bmTemp.GetPixel(1, 1)       'get the color in the top left pixel
        'set the background color and give it a color to make transparent
        bmTemp.MakeTransparent(colBack)
        Me.BackgroundImage = bmTemp
        Me.BackColor = colBack
        ' Using one color for BackColor and TransparencyKey makes the window see-through wherever
        ' that color shows, so the form takes the bitmap's shape.
        Me.TransparencyKey = colBack
        Class5.common_0.ResourceLoadFormStrings(Me)
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        If Class5.bool_2 Then

        
            lblRegister.Text = ResourceStrings.GetString(20105)
            Dim Reg As String = Class5.smethod_1("WinPIM", "Register6", "1", "sampleuser[URET]")
            ' An empty stored name falls back to Class5.NameU.
            If Reg = "" Then
                ' Doubling "&" keeps the label from reading it as a mnemonic prefix, so "A & B"
                ' shows as typed.
                lblRegName.Text = Replace(Class5.NameU, "&", "&&")
            Else
                lblRegName.Text = Replace(Reg, "&", "&&")
            End If
            lblRegName.Visible = True
            If Class5.g_Licence1 = 1 Then
                lblEdition.Text = ResourceStrings.GetString(20119)
            Else
                lblEdition.Text = ResourceStrings.GetString(20120)
            End If
        Else
            lblRegister.Text = ResourceStrings.GetString(20106)
            If Class5.gEdition <> 0 Then
                lblEdition.Text = ResourceStrings.GetString(20118)
            Else
                lblEdition.Text = ResourceStrings.GetString(22413)
            End If
        End If
        lblCopyright.Top = Me.Height - lblCopyright.Height - 40
        Me.TopMost = True
    End Sub
End Class
End Namespace
