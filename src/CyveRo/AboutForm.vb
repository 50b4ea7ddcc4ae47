' Shows the application's about box: a title carrying a cached, formatted version string and an
' optional suffix chosen by AppState.regMaint, a registration line read through AppState, and a
' sound on opening and closing. The system-info button finds the system information tool through
' two registry lookups and launches it, showing a message if either lookup fails. The link labels
' hand fixed targets to AppState.WWWShell.
#Region "Namespace Imports"

Imports Microsoft.Win32
Imports Microsoft.VisualBasic.Compatibility

#End Region

Namespace CyveRo
Friend Class AboutForm
	Inherits System.Windows.Forms.Form
	
	' Windows API and other Constants
	Const RegistryLoc As String = "SOFTWARE\Microsoft\Shared Tools Location"
	
	Const MSInfo As String = "MSINFO"
	Const MSInfoLoc As String = "SOFTWARE\Microsoft\Shared Tools\MSINFO"
	Const RegistrySubkey As String = "PATH"
	
	' Variables
    Private msVersion As String


    ''' <summary>
    ''' Builds the string once and caches it in msVersion, which is empty until the first call. Trim
    ''' removes the leading space Str gives positive numbers. For example, Major 3, Minor 5 and
    ''' Revision 7 give "3.05.0007".
    ''' </summary>
    Private Function Version() As String

        If msVersion = "" Then
            msVersion = Trim(Str(My.Application.Info.Version.Major)) & "." & VB6.Format(My.Application.Info.Version.Minor, "##00") & "." & VB6.Format(My.Application.Info.Version.Revision, "0000")
        End If
        Version = msVersion

    End Function
	
	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		
		Me.Close()
		
	End Sub
	
	Private Sub cmdSysInfo_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdSysInfo.Click
		
		Dim nKey As Integer
		Dim sKeyName As String
		Dim sValueName As String
		Dim sMsInfoPath As String = Nothing
		
		' Any runtime error below, including a failing Shell, jumps to the same message as a
		' failed lookup.
		On Error GoTo SysInfoErr
		
		nKey = &H80000002 ' HKEY_LOCAL_MACHINE
		sKeyName = MSInfoLoc
		sValueName = RegistrySubkey
		
		' The first lookup's value is used as the full path to run. Only if it fails is the second
		' key read, whose value is treated as a folder that must contain MSINFO32.EXE.
		If AppState.GetKeyValue(nKey, sKeyName, sValueName, sMsInfoPath) = False Then
			
			nKey = &H80000002 ' HKEY_LOCAL_MACHINE
			sKeyName = RegistryLoc
			sValueName = MSInfo
			
			If AppState.GetKeyValue(nKey, sKeyName, sValueName, sMsInfoPath) Then
				
				If AppState.FileExists(sMsInfoPath & "\MSINFO32.EXE") Then
					
					sMsInfoPath = sMsInfoPath & "\MSINFO32.EXE"
					
				Else
					
					GoTo SysInfoErr
					
				End If
				
			Else
				
				GoTo SysInfoErr
				
			End If
			
		End If
		
		Shell(sMsInfoPath, AppWinStyle.NormalFocus)
		
' Stops a successful launch from falling through into the error message.
Exit Sub

SysInfoErr: 
		
		MsgBox(ResourceStrings.GetString(20104), MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
		
	End Sub

    Private Sub AboutForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        AppState.MhtBuilder.ResourceLoadFormStrings(Me)

        Me.icoImage.Image = My.MyApplication.FormInstances.MainForm.Icon.ToBitmap

        If Not AppState.regGuide AndAlso AppState.regMaint = 2 Then
            ' Doubling each "&" keeps the label from treating it as a mnemonic prefix, so the
            ' registered name shows literally.
            Me.lblRegister.Text = ResourceStrings.GetString(20105) & Replace(AppState.RegTokenValueString("CyveRo", "Register6", "Name75", ""), "&", "&&")
        Else
            Me.lblRegister.Text = ResourceStrings.GetString(20105) & Replace(AppState.RegTokenValueString("CyveRo", "Register6", "Name71", ""), "&", "&&")
        End If

        Me.lblTitle.Text = ResourceStrings.AppTitle() & " (" & Me.Version & ")"
        ' Only the values 1 and 2 add a suffix; any other value leaves the title as the name and
        ' version.
        Select Case AppState.regMaint
            Case 1
                Me.lblTitle.Text = Me.lblTitle.Text & " " & ResourceStrings.GetString(20119)
            Case 2
                Me.lblTitle.Text = Me.lblTitle.Text & " " & ResourceStrings.GetString(20120)
        End Select

        AppState.MhtBuilder.PlaySound(CyveRo16.Common.YQSound.None, 9)

    End Sub

    Private Sub AboutForm_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        AppState.MhtBuilder.PlaySound(CyveRo16.Common.YQSound.None, 4)

    End Sub

    Private Sub hlblEMail_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles hlblEMail.Click

    End Sub

    Private Sub hlblWeb_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles hlblWeb.Click

    End Sub

    Private Sub HyperLabel1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles HyperLabel1.Click

    End Sub

    Private Sub hlblWeb_LinkClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles hlblWeb.LinkClicked

        Call AppState.WWWShell("www.vendor.example", 2)

    End Sub

    Private Sub HyperLabel1_LinkClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles HyperLabel1.LinkClicked

        Call AppState.WWWShell("www.vendor-net.example", 2)

    End Sub

    Private Sub hlblEMail_LinkClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles hlblEMail.LinkClicked

        Call AppState.WWWShell("Support <support@vendor.example>", 1)

    End Sub
End Class
End Namespace
