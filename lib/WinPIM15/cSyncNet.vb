Imports System.Net
Imports System.Xml.Linq

Namespace WinPIM15
    ''' <summary>
    ''' Synchronises contacts, calendar and tasks with the web sync service, whose address,
    ''' account and password the user's settings hold (section Setting: Sync_Net_Server,
    ''' Sync_Net_User, Sync_Net_PWD; Sync_Net_Auto 1 when it also runs on its own). Each run posts
    ''' the items changed since the last run and takes the items the service got from elsewhere
    ''' since then (its revision, Sync_Net_Rev&lt;n&gt;); the last changed copy of an item wins.
    ''' Progress reports 1 to 3 for the file being synchronised (-1 with the message of an error).
    ''' The exchange is XML posted to &lt;server&gt;/sync:
    ''' &lt;sync user password kind since&gt;&lt;item uid changed folder&gt;&lt;f n="column"&gt;value&lt;/f&gt;...
    ''' answered by &lt;sync rev&gt; with the items, or &lt;error&gt; (HTTP 403) for a wrong password.
    ''' </summary>
    Public Class cSyncNet
        Public Event Progress(ByVal percent As Integer, ByVal message As String)

        Private Shared ReadOnly Kinds() As String = {"contacts.wpx", "calendar.wpx", "tasks.wpx"}
        Private busy As Boolean
        Private stopRequested As Boolean

        Public ReadOnly Property bIsBusy() As Boolean
            Get
                Return busy
            End Get
        End Property

        ''' <summary>Ends the sync after the file in hand.</summary>
        Public Sub StopSync()
            stopRequested = True
        End Sub

        ''' <summary>Synchronises now; a run that names what started it ("" for the user's command) only when Sync_Net_Auto is set.</summary>
        Public Sub Start(ByVal startedBy As String)
            If startedBy <> "" AndAlso Val(Common.UserSetting("Setting", "Sync_Net_Auto", "0")) = 0 Then Return
            Dim server As String = Common.UserSetting("Setting", "Sync_Net_Server", "")
            Dim user As String = Common.UserSetting("Setting", "Sync_Net_User", "")
            Dim folder As String = Common.DataFolder()
            If folder = "" Then Return
            If server = "" OrElse user = "" Then
                RaiseEvent Progress(-1, "No web sync server or account is set (web sync options).")
                Return
            End If
            Dim password As String = DecodePassword(Common.UserSetting("Setting", "Sync_Net_PWD", ""))
            busy = True
            stopRequested = False
            Try
                For i As Integer = 0 To Kinds.Length - 1
                    If stopRequested Then Exit For
                    RaiseEvent Progress(i + 1, server)
                    Try
                        SyncFile(server, user, password, folder, i)
                    Catch ex As Exception
                        RaiseEvent Progress(-1, ex.Message)
                        Exit For
                    End Try
                Next
            Finally
                busy = False
            End Try
        End Sub

        Private Shared Sub SyncFile(ByVal server As String, ByVal user As String, ByVal password As String, ByVal folder As String, ByVal index As Integer)
            Dim settings As String = Common.UserSettingsFile()
            Dim since As String = Common.ReadIni(settings, "Setting", "Sync_Net_Time" & index, "")
            Dim revision As String = Common.ReadIni(settings, "Setting", "Sync_Net_Rev" & index, "0")
            Dim started As String = Date.Now.ToString(DBDirect.DateFormat, Globalization.CultureInfo.InvariantCulture)
            Using records As New SyncRecords(folder & Kinds(index), "")
                Dim request As New XElement("sync", New XAttribute("user", user), New XAttribute("password", password),
                    New XAttribute("kind", Kinds(index)), New XAttribute("since", revision))
                For Each item As SyncRecords.Record In records.Records(since)
                    Dim element As New XElement("item", New XAttribute("uid", item.UID), New XAttribute("changed", item.Changed), New XAttribute("folder", item.Folder))
                    For Each field As KeyValuePair(Of String, Object) In item.Fields
                        element.Add(New XElement("f", New XAttribute("n", field.Key), Convert.ToString(field.Value, Globalization.CultureInfo.InvariantCulture)))
                    Next
                    request.Add(element)
                Next
                Dim answer As XElement
                Using client As New WebClient
                    client.Encoding = Text.Encoding.UTF8
                    client.Headers(HttpRequestHeader.ContentType) = "text/xml; charset=utf-8"
                    answer = XElement.Parse(client.UploadString(server.TrimEnd("/"c) & "/sync", request.ToString()))
                End Using
                Dim received As New List(Of SyncRecords.Record)
                For Each element As XElement In answer.Elements("item")
                    Dim item As New SyncRecords.Record With {.UID = element.@uid, .Changed = element.@changed, .Folder = element.@folder}
                    For Each field As XElement In element.Elements("f")
                        item.Fields(field.@n) = field.Value
                    Next
                    received.Add(item)
                Next
                records.Apply(received)
                Common.SaveSettingEx(settings, "Setting", "Sync_Net_Rev" & index, answer.@rev)
                Common.SaveSettingEx(settings, "Setting", "Sync_Net_Time" & index, started)
            End Using
        End Sub

        ''' <summary>Lets the user set the service's address, the account and its password.</summary>
        Public Sub ShowOptions()
            Dim settings As String = Common.UserSettingsFile()
            If settings = "" Then Return
            Dim server As New TextBox With {.Dock = DockStyle.Top, .Text = Common.ReadIni(settings, "Setting", "Sync_Net_Server", "")}
            Dim user As New TextBox With {.Dock = DockStyle.Top, .Text = Common.ReadIni(settings, "Setting", "Sync_Net_User", "")}
            Dim password As New TextBox With {.Dock = DockStyle.Top, .UseSystemPasswordChar = True, .Text = DecodePassword(Common.ReadIni(settings, "Setting", "Sync_Net_PWD", ""))}
            Dim auto As New CheckBox With {.Dock = DockStyle.Top, .Text = "Auto", .Checked = Val(Common.ReadIni(settings, "Setting", "Sync_Net_Auto", "0")) <> 0}
            Using dialog As New Form
                dialog.Text = Language.GetString(22650)
                dialog.FormBorderStyle = FormBorderStyle.FixedDialog
                dialog.StartPosition = FormStartPosition.CenterParent
                dialog.ClientSize = New Size(340, 190)
                Dim ok As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Dock = DockStyle.Bottom}
                dialog.AcceptButton = ok
                dialog.Controls.AddRange(New Control() {ok, auto, password, New Label With {.Text = "Password", .Dock = DockStyle.Top},
                    user, New Label With {.Text = "User", .Dock = DockStyle.Top}, server, New Label With {.Text = "Server (http://host:port/)", .Dock = DockStyle.Top}})
                If dialog.ShowDialog() <> DialogResult.OK Then Return
            End Using
            Common.SaveSettingEx(settings, "Setting", "Sync_Net_Server", Trim(server.Text))
            Common.SaveSettingEx(settings, "Setting", "Sync_Net_User", Trim(user.Text))
            Common.SaveSettingEx(settings, "Setting", "Sync_Net_PWD", If(password.Text = "", "", "~" & Convert.ToBase64String(Text.Encoding.UTF8.GetBytes(password.Text))))
            Common.SaveSettingEx(settings, "Setting", "Sync_Net_Auto", If(auto.Checked, "1", "0"))
        End Sub

        ''' <summary>A password as the settings store it ("~" and its UTF-8 in Base64, as the program's StringEncode writes it).</summary>
        Friend Shared Function DecodePassword(ByVal stored As String) As String
            If stored.StartsWith("~") Then
                Try
                    Return Text.Encoding.UTF8.GetString(Convert.FromBase64String(stored.Substring(1)))
                Catch ex As FormatException
                End Try
            End If
            Return stored
        End Function
    End Class
End Namespace
