Namespace WinPIM
Public Class ServerConnectForm
    ''' <summary>
    ''' This is set only when OK succeeds. If validation or lookup fails, it keeps its earlier
    ''' value.
    ''' </summary>
    Public ServerAddress As String


    Private Sub frmNewServer_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Class5.common_0.ResourceLoadFormStrings(Me)
        IpTextBox.Focus()
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        ' Connect button first check radio/check input fields

        If IpOption.Checked = True Then
            If ValidateEntry(IpTextBox) = True Then
                If ValidateEntry(PortTextBox) = True Then
                    ServerAddress = IpTextBox.Text & ":" & PortTextBox.Text
                    ' Add winpim to Firewall
                    '   - Redirect error and ignore
                    '   - If Firewall disable then error and ignore
                    AddFirewallException("WinPIM", Class5.string_29 & "winpim.exe")
                    AddFirewallException("WinPIM Alerts", Class5.string_29 & "Alerts16.exe")
                    Me.Close()
                Else
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        End If

        ' The IP branch above has already closed the form, but the radio buttons are exclusive, so
        ' only one branch does any work.
        If IdOption.Checked = True Then
            If ValidateEntry(IdTextBox) = False Then Exit Sub
            If ValidateEntry(PasswordTextBox) = False Then Exit Sub

            Dim result As String = Class5.LookupServer("Get2", IdTextBox.Text, PasswordTextBox.Text, "", False)
            ' A result without a dot counts as a failed lookup. Only "1" gets a message; any other
            ' such result returns silently and leaves the dialog open.
            If InStr(result, ".") = 0 Then
                If result = "1" Then
                    ' ID not found - try again (46028)
                    MsgBox(ResourceStrings.GetString(46028), MsgBoxStyle.Exclamation)
                End If
                Exit Sub
            End If
            Dim parts() As String
            ' The result must contain a colon, because parts(1) is the text after the first one.
            ' For example, "a.b:6512" with ID "abc" gives ServerAddress "abc:6512".
            parts = Split(result, ":")
            ' Store the server address and save the information
            ServerAddress = IdTextBox.Text & ":" & parts(1)
            Dim appName As String = "WinPIM"
            Dim section As String = "Setting"
            ' The key includes the ID, so each account's password is saved under its own setting.
            Dim key As String = "Server_" & IdTextBox.Text
            Dim value As String = Class5.StringEncode(PasswordTextBox.Text)

            Class5.smethod_2(appName, section, key, value)
            ' Add winpim to Firewall
            AddFirewallException("WinPIM", Class5.string_29 & "winpim.exe")
            AddFirewallException("WinPIM Alerts", Class5.string_29 & "Alerts16.exe")
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' All errors are swallowed, so a missing or disabled firewall never stops the dialog from
    ''' closing.
    ''' </summary>
    Private Sub AddFirewallException(ByVal appName As String, ByVal imagePath As String)
        Try
            ' Create a new instance of firewall manager COM object
            Dim fwMgr As Object ' firewall manager object
            Dim authApp As Object ' Authorized Application
            ' Create an instance of the firewall manager object 
            fwMgr = CreateObject("HNetCfg.FwMgr")
            ' Create an instance of the auth. app object 
            authApp = CreateObject("HNetCfg.FwAuthorizedApplication")
            With authApp
                ' Set the name of the auth. app. object
                .Name = appName
                ' Set the application path 
                .ProcessImageFileName = imagePath
                ' if the application gets blocked, the service automatically prompts the user
                .Enabled = True
            End With
            ' Add the application to the collection of authorized applications 
            fwMgr.LocalPolicy.CurrentProfile.AuthorizedApplications().Add(authApp)
        Catch ex As Exception
        End Try
    End Sub

    Private Function ValidateEntry(ByVal entryBox As TextBox) As Boolean
        ' Only an empty box is rejected; spaces count as a value.
        If entryBox.Text = "" Then
            'You do not enter a value (20820)
            MsgBox(ResourceStrings.GetString(20820), MsgBoxStyle.Exclamation)
            entryBox.Focus()
            Return False
        End If
        Return True
    End Function
    Private Sub optConnect_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IpOption.CheckedChanged
        IdTextBox.ReadOnly = True
        PasswordTextBox.ReadOnly = True
        IpTextBox.ReadOnly = False
        PortTextBox.ReadOnly = False
        IpTextBox.Focus()
    End Sub
    Private Sub optID_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles IdOption.CheckedChanged
        IdTextBox.ReadOnly = False
        PasswordTextBox.ReadOnly = False
        IpTextBox.ReadOnly = True
        PortTextBox.ReadOnly = True
        IdTextBox.Focus()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Class5.smethod_15(Me, 445)
    End Sub
End Class
End Namespace
