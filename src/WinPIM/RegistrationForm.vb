' Reads a name and serial number from the form, cleans them up, and saves them to the "Register6"
' section of the WinPIM profile through AppState, then shows a confirmation and closes.
Option Strict Off
Option Explicit On
Namespace WinPIM
Partial Friend Class RegistrationForm
	Inherits System.Windows.Forms.Form

	Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        AppState.ShowHelp(Me, 260)
	End Sub

	Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
		Dim SN2 As String
		If Len(Trim(name1.Text)) = 0 Then
			Exit Sub
		End If
		' The serial is upper-cased first, so the "F" test and the O-to-zero swap below only ever
		' see capital letters.
		SN2 = Trim(sn.Text).ToUpper()
		If SN2.Length = 0 Then Exit Sub
		SN2 = Replace(SN2, Chr(13), "")
		SN2 = Replace(SN2, Chr(10), "")
		SN2 = Replace(SN2, Chr(9), "")
		' If the serial starts with a character that sorts at or below "F" (a digit or A–F), the
		' typed name is kept as the user. Otherwise the first four characters become the user: for
		' example, "GXYZ1234" gives user "GXYZ" and serial "1234".
		If StrComp(Strings.Left(SN2, 1), "F", CompareMethod.Binary) <= 0 Then
			AppState.g_strLongUser = Trim(name1.Text)
			AppState.g_strLongUser = Replace(AppState.g_strLongUser, Chr(13), "")
			AppState.g_strLongUser = Replace(AppState.g_strLongUser, Chr(10), "")
			AppState.g_strLongUser = Replace(AppState.g_strLongUser, Chr(9), "")
			AppState.g_strSN = SN2
		Else
			AppState.g_strLongUser = Mid(SN2, 1, 4)
			AppState.g_strSN = Mid(SN2, 5)
			' NameX is written before the empty-value check, so a serial of four or fewer
			' characters stores NameX and nothing else.
			AppState.WritePrivateProfileString("WinPIM", "Register6", "NameX", Trim(name1.Text))
		End If
		AppState.g_strSN = Replace(AppState.g_strSN, "O", "0", 1, -1, CompareMethod.Text)
		If AppState.g_strLongUser = "" Or AppState.g_strSN = "" Then Exit Sub
		AppState.WritePrivateProfileString("WinPIM", "Register6", "Name71", AppState.g_strLongUser)
		AppState.WritePrivateProfileString("WinPIM", "Register6", "SN11", UCase(AppState.g_strSN))

        MsgBox(ResourceStrings.LoadResString(20908), MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
		Me.Close()
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
		Me.Close()
	End Sub

	Private Sub frmRegist_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		AppState.MhtBuilder.ResourceLoadFormStrings(Me)
		' The order link is shown only when the interface language is "chs".
		If AppState.g_strLanguage = "chs" Then
			Me._lblOrder.Visible = True
		End If
	End Sub

	Private Sub lblOrder_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles _lblOrder.LinkClicked
		AppState.PIM_OpenHTTPURL("http://www.orders.example/QueryOrder.aspx", 0)
	End Sub
End Class
End Namespace
