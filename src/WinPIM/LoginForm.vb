' Runs the login dialog: it picks a data folder, lists the users stored there and prefills any
' saved password. ShowLogin reads the last-used folder from profile settings, SelectFolder
' resolves it and applies it to AppState, FillUsers locks the folder and loads its users into
' cboUser, and SelectDefaultUser or CreateUser settle which user is shown first. The FolderButton
' menu lists up to 12 recent folders. Hovering the rightmost 16 pixels of an entry sets bfilemenu,
' which turns a click from opening that folder into removing it. Outcomes are read back through
' LoginAccepted, AutoLoggedIn and SelectedFolder.
Imports System.Runtime.InteropServices
Imports Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Friend Class LoginForm
    Public IsCancelled As Boolean
    Public LoginAccepted As Boolean
    Public AutoLoggedIn As Boolean
    ''' <summary>
    ''' True while the pointer is in the removal zone of a recent-folder item; MenuItem_MouseUp,
    ''' MenuItem_Paint and FolderMenu_Closing all act on it.
    ''' </summary>
    Dim bfilemenu As Boolean
    Public SelectedFolder As String
    Dim mbMODOk As Boolean
    Private nhelpresourceID As Integer

    ''' <summary>
    ''' Win32 call that takes the window handle as a 32-bit Integer, hence Handle.ToInt32 in
    ''' ShowLogin.
    ''' </summary>
    Private Declare Function SetForegroundWindow Lib "user32" (ByVal hwnd As Integer) As Integer

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        On Error Resume Next
        LoginAccepted = False
        Me.Close()
    End Sub
    ''' <summary>
    ''' In NoLogin mode no user is created; the form closes as an automatic login. Otherwise
    ''' NewUserForm opens with the access-level and second-password fields hidden. A returned user
    ''' is added and selected, sUID is placed in the password box, and the login is submitted at
    ''' once if this form is visible.
    ''' </summary>
    Private Sub CreateUser()
        If AppState.NoLogin Then
            Me.AutoLoggedIn = True
            Me.Close()
            Exit Sub
        End If
        With My.Forms.NewUserForm
            .bNewUser = True
            .TopMost = True
            .lblAccess.Visible = False
            .txtPassword2.Visible = False
            .lblLevel.Visible = False
            .cboLevel.Visible = False
            .ShowDialog()
            If .sDefaultUser <> "" Then
                Me.cboUser.Items.Add(.sDefaultUser)
                Me.cboUser.SelectedIndex = Me.cboUser.Items.Count - 1
                Me.txtPassword.Text = .sUID
                If Me.Visible Then Call Me.cmdOK_Click(Me.cmdOK, New EventArgs())
            End If
            .Dispose()
        End With
    End Sub
    ''' <summary>
    ''' A "mailto:" command line, matched case-insensitively through LCase, prefers the MailFolder
    ''' setting. Otherwise, or if that is empty, the first non-empty slot of DataFolder1 to
    ''' DataFolder12 is used.
    ''' </summary>
    Private Sub GetIniStrings()
        If LCase(Command()) Like "mailto:*" Then
            Me.SelectedFolder = AppState.GetProfileItem("WinPIM", "Setting", "MailFolder", "")
        End If
        If Me.SelectedFolder = "" Then
            Dim i As Short
            For i = 1 To 12
                Me.SelectedFolder = AppState.GetProfileItem("WinPIM", "RecentDataFolder", "DataFolder" & i, "")
                If Me.SelectedFolder <> "" Then Exit For
            Next i
        End If
        ' True when the folder has a colon but no ":\", e.g. "srv:data" gives True while "C:\Data"
        ' gives False.
        AppState.bNoPath = InStr(SelectedFolder, ":") <> 0 And InStr(SelectedFolder, ":\") = 0

    End Sub
    Private Sub FormHelpRequested(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        AppState.ShowHelp(Me, nhelpresourceID)
    End Sub

    ''' <summary>
    ''' Fades the bottom 11 rows of the login bitmap by scaling each alpha byte. A row k rows above
    ''' the bottom gets op = k/10*255: the bottom row becomes fully transparent. At k=3, op =
    ''' CInt(76.5) = 76, so alpha 200 becomes about 60. The row at k=10 would be 255 but is forced
    ''' to 128.
    ''' </summary>
    Private Sub FadeTitleImage()
        Dim bm As New Bitmap(My.Resources.login)
        Dim bmData As System.Drawing.Imaging.BitmapData = New System.Drawing.Imaging.BitmapData
        bmData = bm.LockBits(New Rectangle(0, 0, bm.Width, bm.Height), Drawing.Imaging.ImageLockMode.ReadWrite, Drawing.Imaging.PixelFormat.Format32bppArgb)
        Dim pxs(bmData.Stride * bmData.Height) As Byte
        Marshal.Copy(bmData.Scan0, pxs, 0, pxs.Length - 1)

        Dim val As Integer = 0
        For y As Integer = bmData.Height - 1 To bmData.Height - 11 Step -1
            Dim op As Integer
            op = CInt(((bmData.Height - 1 - y) / 10) * 255)
            If y = bmData.Height - 11 Then op = 128
            For x As Integer = 0 To bmData.Width - 1
                ' In Format32bppArgb the bytes of a pixel lie in memory as blue, green, red,
                ' alpha, so +3 selects the alpha byte.
                Dim alphaofs As Integer = y * bmData.Stride + x * 4 + 3
                val = CInt(pxs(alphaofs) * (op / 255))
                pxs(alphaofs) = CByte(val)
            Next
        Next
        Marshal.Copy(pxs, 0, bmData.Scan0, pxs.Length - 1)
        bm.UnlockBits(bmData)
        Me.PanelTitle.BackgroundImage = bm
        Me.PanelTitle.Height = bm.Height
    End Sub
    ''' <summary>
    ''' Loads localized strings and builds the faded title. NoLogin disables choosing a folder or
    ''' user, and bNoPath folders get their default user here.
    ''' </summary>
    Private Sub LoginForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        AppState.MhtBuilder.ResourceLoadFormStrings(Me)
        Me.Icon = Nothing
        FadeTitleImage()
        If AppState.NoLogin Then
            FolderButton.Enabled = False
            cboUser.Enabled = False
        End If
        If AppState.bNoPath Then
            SelectDefaultUser()
        End If
    End Sub


    ''' <summary>
    ''' GetIniStrings must run first because it fills SelectedFolder. In NoLogin mode the configured
    ''' sDataFolder replaces it. The method returns early when the folder yielded no users, so no
    ''' default user is picked and the window is not brought forward.
    ''' </summary>
    Public Sub ShowLogin()
        GetIniStrings()
        If AppState.NoLogin Then
            SelectedFolder = AppState.sDataFolder
        End If
        SelectFolder(SelectedFolder)
        If cboUser.Items.Count = 0 Then Exit Sub

        If cboUser.Text = "" Then
            SelectDefaultUser()
        End If

        SetForegroundWindow(Me.Handle.ToInt32)
    End Sub

    ''' <summary>
    ''' A single user is simply selected; otherwise the RecentUser profile value is placed in the
    ''' box, and a failure on that assignment is ignored.
    ''' </summary>
    Private Sub SelectDefaultUser()
        Dim sResult As String
        If cboUser.Items.Count <> 1 Then
            sResult = AppState.GetProfileItem("WinPIM", "RecentDataFolder", "RecentUser", "")
            On Error Resume Next
            cboUser.Text = sResult
        Else
            cboUser.SelectedIndex = 0
        End If


    End Sub

    ''' <summary>
    ''' Returns False, and disables cmdOK, when an existing folder cannot be locked. It also returns
    ''' False after a message when DataStore.DataFolder ends up empty.
    ''' </summary>
    Private Function FillUsers() As Boolean
        Dim sUsers As Object
        Dim i As Short
        Dim sStr As String
        Dim bItem As Boolean

        cboUser.Items.Clear()
        If System.IO.Directory.Exists(AppState.sDataFolder) Then
            If Not AppState.DataStore.LockFolder(AppState.sDataFolder) Then
                MsgBox(ResourceStrings.FormatString(63052, AppState.sDataFolder, "", ""), MsgBoxStyle.Exclamation)
                cmdOK.Enabled = False
                FillUsers = False
                Exit Function
            End If
        End If
        cmdOK.Enabled = True
        AppState.DataStore.DataFolder = AppState.sDataFolder
        If AppState.DataStore.DataFolder <> "" Then
            ' GetUsersList is read as tab-separated triples: field 0 is the name and field 2 is a
            ' flag parsed with CBool. Users whose flag is true are skipped, and names already in
            ' the list are not added again. Example: "ann\tx\tFalse\tbob\ty\tTrue" adds only ann.
            ' An empty list splits to a single element with UBound 0, so nothing is added.
            sUsers = Split((AppState.DataStore.GetUsersList()), vbTab)
            If UBound(sUsers) > 0 Then
                For i = 0 To UBound(sUsers) Step 3
                    bItem = False
                    If Not CBool(sUsers(i + 2)) Then
                        For j As Int16 = 0 To Me.cboUser.Items.Count - 1
                            sStr = GetItemString(cboUser, j)
                            If sStr = sUsers(i) Then
                                bItem = True
                                Exit For
                            End If
                        Next
                        If Not bItem Then
                            cboUser.Items.Add(sUsers(i))
                        End If
                    End If
                Next
            End If
            If cboUser.Items.Count = 1 Then
                cboUser.SelectedIndex = 0
            End If
        Else
            MsgBox(ResourceStrings.FormatString(20725, AppState.sDataFolder, "", ""), MsgBoxStyle.Exclamation)
            FillUsers = False
            Exit Function
        End If
        FillUsers = True


    End Function

    ''' <summary>
    ''' A value containing both "@" and ":" is resolved through DoADCSQL "Get2". The text before the
    ''' first colon (e.g. "a@b" from "a@b:x") is passed along with the server read from profile key
    ''' "Server_a@b". If the result contains a dot, the original text is kept in sPrestr and the
    ''' result becomes the folder.
    ''' </summary>
    Public Sub SelectFolder(ByVal sFolder As String)
        AppState.sPrestr = ""
        If (InStr(sFolder, "@") > 0) And (InStr(sFolder, ":") > 0) Then
            Dim iPos As Integer = InStr(sFolder, ":")
            Dim sLeft As String = Strings.Left(sFolder, iPos - 1)
            Dim sRight As String = AppState.DoADCSQL("Get2", sLeft, AppState.ServID(AppState.GetProfileItem("WinPIM", "Setting", "Server_" & sLeft, "")), "", False)
            If InStr(sRight, ".") <> 0 Then
                AppState.sPrestr = sFolder
                AppState.revprestr(AppState.sPrestr)
                sFolder = sRight
            End If
        End If

        SelectedFolder = sFolder
        AppState.sDataFolder = sFolder
        AppState.revprestr(AppState.sDataFolder)
        txtPassword.Text = ""
        AppState.bNoPath = (InStr(AppState.sDataFolder, ":") <> 0 And InStr(AppState.sDataFolder, ":\") = 0)
        ' With no users, CreateUser runs only if the DataStore has a folder that is local or
        ' bNoPath. Focus moves to the password box once a user is shown.
        If FillUsers() Then
            If cboUser.Items.Count = 0 Then
                If AppState.DataStore.DataFolder <> "" And (AppState.LocalFMFolder(AppState.sDataFolder) Or AppState.bNoPath) Then
                    CreateUser()
                End If
            Else
                SelectDefaultUser()
            End If
            If cboUser.Text <> "" Then
                txtPassword.Focus()
            End If
        End If


    End Sub

    Private Sub HelpLink_LinkClicked(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        AppState.ShowHelp(Me, 1024)
    End Sub


    Private Sub FolderButton_MouseUp(ByVal eventSender As Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles FolderButton.MouseUp
        Me.FolderMenu.Show(Me.FolderButton, eventArgs.Location)
    End Sub

    ''' <summary>
    ''' Cancelling the close while in the removal zone keeps the menu open, so the click can remove
    ''' the entry instead of dismissing the menu.
    ''' </summary>
    Private Sub FolderMenu_Closing(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosingEventArgs) Handles FolderMenu.Closing
        If bfilemenu = True Then
            e.Cancel = True
        End If
    End Sub

    ''' <summary>
    ''' The menu is rebuilt on every opening from the 12 recent slots, with the current folder or
    ''' sPrestr in bold. After a separator come three command items; CommandItem_MouseUp tells them
    ''' apart by their localized text.
    ''' </summary>
    Private Sub FolderMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles FolderMenu.Opening
        Dim sRes As String
        Dim i As Short
        Me.FolderMenu.Items.Clear()
        For i = 1 To 12
            sRes = AppState.GetProfileItem("WinPIM", "RecentDataFolder", "DataFolder" & i, "")
            If sRes <> "" Then
                Dim t As System.Windows.Forms.ToolStripItem
                t = FolderMenu.Items.Add(sRes)
                If sRes = SelectedFolder Or sRes = AppState.sPrestr Then
                    t.Font = New System.Drawing.Font(t.Font, System.Drawing.FontStyle.Bold)
                End If
                AddHandler t.Paint, AddressOf MenuItem_Paint
                AddHandler t.MouseMove, AddressOf MenuItem_MouseMove
                AddHandler t.MouseUp, AddressOf MenuItem_MouseUp
                AddHandler t.MouseLeave, AddressOf MenuItem_MouseLeave

            End If
        Next
        Me.FolderMenu.Items.Add("-")
        Dim y As ToolStripItem
        y = Me.FolderMenu.Items.Add(ResourceStrings.GetString(20726))
        AddHandler y.MouseUp, AddressOf CommandItem_MouseUp
        y = Me.FolderMenu.Items.Add(ResourceStrings.GetString(63035))
        AddHandler y.MouseUp, AddressOf CommandItem_MouseUp
        y = Me.FolderMenu.Items.Add(ResourceStrings.GetString(20727))
        AddHandler y.MouseUp, AddressOf CommandItem_MouseUp

    End Sub
    ''' <summary>
    ''' Only the highlighted item shows the removal icon at its right edge: the coloured icon in the
    ''' removal zone, the gray one elsewhere.
    ''' </summary>
    Private Sub MenuItem_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If sender.Selected Then
            If bfilemenu Then
                e.Graphics.DrawImage(My.Resources.RemoveItem, e.ClipRectangle.Width - 16, e.ClipRectangle.Y + CInt((e.ClipRectangle.Height - 8) / 2))
            Else
                e.Graphics.DrawImage(My.Resources.RemoveItemGray, e.ClipRectangle.Width - 16, e.ClipRectangle.Y + CInt((e.ClipRectangle.Height - 8) / 2))
            End If
        End If

    End Sub

    ''' <summary>
    ''' bfilemenu and the cursor change only when the pointer crosses the zone boundary, which
    ''' limits repaints. For an item 200 pixels wide, the zone is X &gt; 184.
    ''' </summary>
    Private Sub MenuItem_MouseMove(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If (e.X > (sender.Bounds.Width - 16)) Then
            If Not bfilemenu Then
                bfilemenu = True
                Me.FolderMenu.Cursor = Cursors.Hand
                sender.Invalidate()
            End If
        Else
            If bfilemenu Then
                bfilemenu = False
                Me.FolderMenu.Cursor = Cursors.Default
                sender.Invalidate()
            End If


        End If
    End Sub
    ''' <summary>
    ''' In removal mode, the first profile slot matching the item text is blanked and the item is
    ''' dropped from the menu; otherwise the folder is opened.
    ''' </summary>
    Private Sub MenuItem_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If bfilemenu Then
            Dim i As Short
            For i = 1 To 12
                Dim sRes As String
                sRes = AppState.GetProfileItem("WinPIM", "RecentDataFolder", "DataFolder" & i, "")
                If sRes = sender.text Then
                    AppState.WriteProfileString("WinPIM", "RecentDataFolder", "DataFolder" & i, "")
                    Exit For
                End If
            Next

            Me.FolderMenu.Items.Remove(sender)
        Else
            SelectFolder(sender.text)
        End If

    End Sub

    ''' <summary>
    ''' Leaving an item clears removal mode, so the menu can close again.
    ''' </summary>
    Private Sub MenuItem_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        bfilemenu = False
    End Sub

    ''' <summary>
    ''' Text matching resource 20726 browses and 63035 opens RestoreForm; any other text creates a
    ''' new folder. A folder returned by RestoreForm is passed through revprestr before being
    ''' selected.
    ''' </summary>
    Private Sub CommandItem_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)

        If sender.text = ResourceStrings.GetString(20726) Then
            BrowseFolder()
        ElseIf Not sender.text = ResourceStrings.GetString(63035) Then
            NewFolder()
        Else
            My.Forms.RestoreForm.TopMost = True
            My.Forms.RestoreForm.ShowDialog()
            Dim s As String
            s = My.Forms.RestoreForm.SelectedFolder
            If s <> "" Then
                AppState.revprestr(s)
                SelectFolder(s)
            End If
            My.Forms.RestoreForm.Dispose()
        End If
    End Sub

    ''' <summary>
    ''' The saved password is looked up under the key folder, tab, user, tab; the checkbox is ticked
    ''' only when one is found.
    ''' </summary>
    Private Sub cboUser_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As System.EventArgs) Handles cboUser.SelectedIndexChanged
        txtPassword.Text = ""
        SaveCheckBox.Checked = False
        txtPassword.Text = (AppState.GetSavedPassword(SelectedFolder & vbTab & cboUser.Text & vbTab))
        If txtPassword.Text = "" Then Exit Sub
        SaveCheckBox.Checked = True
    End Sub

End Class
End Namespace
