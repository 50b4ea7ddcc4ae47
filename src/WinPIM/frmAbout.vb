' Shows the application's about dialog. On load it fills the registration label, builds a title
' from the version with an upgrade or evaluation suffix, and plays a sound; another sound plays on
' closing. f_GetVersion builds the version string once and caches it. The system info button looks
' up the system information tool's location under two registry keys, tried in order, and launches
' it, or shows a resource message. The link labels pass fixed web or mail addresses to
' Class5.smethod_17.
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Imports WinPIM15.Common

Namespace WinPIM
Friend Class frmAbout

    Const sMSINFO As String = "MSINFO"
    Const sKEY As String = "SOFTWARE\Microsoft\Shared Tools\MSINFO"
    Const sVALUE As String = "PATH"

    ''' <summary>
    ''' This is the predefined Win32 handle value for HKEY_LOCAL_MACHINE, used as the root key for
    ''' both registry lookups.
    ''' </summary>
    Const gHKEY_LOCAL_MACHINE = &H80000002

    ''' <summary>
    ''' This is the fallback key, read with the value name MSINFO and expected to hold a folder, not
    ''' a full executable path.
    ''' </summary>
    Const sMSINFO2 As String = "SOFTWARE\Microsoft\Shared Tools Location"

    Private Function f_GetVersion() As String

        ' Static keeps the formatted string between calls, and the result is never empty, so the
        ' version is formatted only on the first call.
        Static sVersion As String

        If sVersion = "" Then
            sVersion = Trim(Str(My.Application.Info.Version.Major)) & "." & VB6.Format(My.Application.Info.Version.Minor, "##00") & "." & VB6.Format(My.Application.Info.Version.Revision, "0000")
        End If

        f_GetVersion = sVersion

    End Function

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click

        ' Close about dialog
        Me.Close()

    End Sub

    Private Sub cmdSysInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSysInfo.Click

        Dim sBuf As String

        ' Any runtime error, including a failed Shell, jumps to the message below.
        On Error GoTo errLabel

        If Not Class5.RegQueryString(gHKEY_LOCAL_MACHINE, sKEY, sVALUE, sBuf) Then
            ' Check if the MS Info file really exists.
            If Class5.RegQueryString(gHKEY_LOCAL_MACHINE, sMSINFO2, sMSINFO, sBuf) AndAlso Class5.FileExists(sBuf & "\MSINFO32.EXE") Then
                ' Only the fallback result is checked for existence and gets the executable name
                ' appended; the first key's value is passed to Shell as it is.
                sBuf = sBuf & "\MSINFO32.EXE"
            Else
                GoTo errLabel
            End If
        End If
        ' Normal..
        Shell(sBuf, AppWinStyle.NormalFocus)

        Exit Sub

errLabel:
        MsgBox(ResourceStrings.GetString(20104), MsgBoxStyle.Information)

    End Sub

    Private Sub frmAbout_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim sBuf As String

        ' Load form strings
        Class5.common_0.ResourceLoadFormStrings(Me)

        ' Get the small versions to use on the screen
        icoImage.Image = My.Forms.frmMain.Icon.ToBitmap

        If Class5.bool_2 Then

            lblRegister.Text = ResourceStrings.GetString(20106)

        Else

            ' Value 2 marks the evaluation version (see the title suffix below), which takes its
            ' name from the Name75 entry instead of the "1" entry.
            If Class5.lJustUpgraded <> 2 Then
                sBuf = Class5.smethod_1("WinPIM", "Register6", "1", "jalvatix[URET]")
                ' An empty result from the "1" entry falls back to the Name71 entry.
                If sBuf = "" Then
                    ' Doubling each ampersand stops the label treating it as a mnemonic prefix, so
                    ' a name like "A & B" shows literally.
                    lblRegister.Text = ResourceStrings.GetString(20105) & Replace(Class5.smethod_1("WinPIM", "Register6", "Name71", ""), "&", "&&")
                Else
                    lblRegister.Text = ResourceStrings.GetString(20105) & Replace(sBuf, "&", "&&")
                End If
            Else
                lblRegister.Text = ResourceStrings.GetString(20105) & Replace(Class5.smethod_1("WinPIM", "Register6", "Name75", ""), "&", "&&")
            End If
        End If

        lblTitle.Text = My.Application.Info.Title & " (" & f_GetVersion() & ")"

        ' Any value other than 1 or 2 leaves the title as just the name and version.
        Select Case Class5.lJustUpgraded
            Case 1 ' Just upgraded to new version
                lblTitle.Text = lblTitle.Text & " " & ResourceStrings.GetString(20119)
            Case 2 ' Evaluation version
                lblTitle.Text = lblTitle.Text & " " & ResourceStrings.GetString(20120)
        End Select

        ' Activate about dialog. 
        Class5.common_0.PlaySound(WinPIM15.Common.YQSound.YQ_DEFAULT, 9)

    End Sub

    Private Sub frmAbout_FormClosed(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Activate sound
        Class5.common_0.PlaySound(WinPIM15.Common.YQSound.YQ_DEFAULT, 4)

    End Sub

    Private Sub hlblEMail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles hlblEMail.Click

    End Sub

    Private Sub hlblWeb_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles hlblWeb.Click

    End Sub

    Private Sub HyperLabel1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles HyperLabel1.Click

    End Sub

    Private Sub hlblWeb_LinkClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles hlblWeb.LinkClicked

        Class5.smethod_17("www.organizer.example", 2)

    End Sub

    Private Sub HyperLabel1_LinkClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles HyperLabel1.LinkClicked

        Class5.smethod_17("www.organizer-net.example", 2)

    End Sub

    ''' <summary>
    ''' Despite its name, this handler is wired to the e-mail label, and passes 1 instead of the 2
    ''' used for the web links.
    ''' </summary>
    Private Sub HyperLabel2_LinkClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles hlblEMail.LinkClicked

        Class5.smethod_17("WinPIM Support <support@organizer.example>", 1)

    End Sub

End Class
End Namespace
