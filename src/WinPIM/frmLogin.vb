' The login dialog picks a data folder (a local path or a server address), lists the users of that
' folder, fills in any saved password and, when the login passes, opens the folder's data files. A
' folder reaches Retrieve_DataFolder from FilterDb, from the recent-folder context menu, from the
' folder dialog or from a new server address. Retrieve_DataFolder sets Class5.DataFolder and calls
' GetUser to fill cboUser; ShowRecent then picks a user, and cboUser_SelectedIndexChanged loads
' that user's saved password. State is shared through Class5 fields and through stored settings
' that Class5.smethod_1 reads and smethod_2 writes, where up to 12 recent folders are kept.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Friend Class frmLogin
    Inherits System.Windows.Forms.Form
    Public bCanceled As Boolean
    Public bForce As Boolean
    ''' <summary>
    ''' Set only by AddNewUser in read-only mode, just before the dialog closes instead of asking
    ''' for a user.
    ''' </summary>
    Public bRestart As Boolean
    ''' <summary>
    ''' True while the pointer is in the 16-pixel remove zone at the right edge of a recent-folder
    ''' item; it keeps the menu open and turns a click into a removal.
    ''' </summary>
    Dim CancelRemove As Boolean
    ''' <summary>
    ''' The folder or server text as chosen, used in the recent list and the saved-password key;
    ''' Class5.DataFolder can differ from it (server lookup, trailing "\" from the users table).
    ''' </summary>
    Public strDataFolder As String
    Dim bReopen As Boolean
    Dim intHelpID As Integer
    ' Set by a login that passed (cmdOK); the main window reads it after the dialog.
    Public isLogin As Boolean

    ''' <summary>Brings the form of the window handle to the front; 0 when the handle is no
    ''' window of this program.</summary>
    Private Function SetForegroundWindow(ByVal hwnd As Integer) As Integer
        ' FromHandle finds only controls of this process, so a foreign handle gives Nothing and
        ' the function returns 0.
        Dim target As Control = Control.FromHandle(New IntPtr(hwnd))
        If target Is Nothing OrElse target.FindForm() Is Nothing Then Return 0
        target.FindForm().Activate()
        Return 1
    End Function

    Private Sub AddNewUser()
        ' In read-only mode no user can be created, so the dialog closes with bRestart set.
        If Class5.G_ReadOnlyMode Then
            bRestart = True
            Me.Close()
        Else
            With My.Forms.frmUser
                .bNew = True
                .TopMost = True
                .lblAccess.Visible = False
                .lstAccess.Visible = False
                .lblLevel.Visible = False
                .cboLevel.Visible = False
                .ShowDialog()
                ' An empty PUSER means the user dialog was left without creating a user.
                If .PUSER <> "" Then
                    cboUser.Items.Add(.PUSER)
                    cboUser.SelectedIndex = cboUser.Items.Count - 1
                    ' Order matters: selecting the item raises cboUser_SelectedIndexChanged, which
                    ' clears the password box, so the new password must be written after the
                    ' selection.
                    txtPassword.Text = .Password
                    ' When the dialog is already shown, the new user is logged in at once.
                    If Me.Visible Then cmdOK_Click(cmdOK, New System.EventArgs())
                End If
                .Dispose()
            End With
        End If
    End Sub


    Private Sub AddNewServer()
        On Error Resume Next
        Dim frm As New ServerConnectForm
        Dim p As Short
        Dim strDB As String

        frm.TopMost = True
        frm.ShowDialog()

        If frm.ServerAddress <> "" Then
            strDB = frm.ServerAddress
            ' InStr finds the first colon; with none, the address is given the default port 6512,
            ' so "server" becomes "server:6512".
            p = InStr(strDB, ":")
            If p = 0 Then
                strDB = strDB & ":6512"
            Else
                ' Text after the colon must be numeric; "server:abc" shows a warning and nothing
                ' is changed.
                If Not IsNumeric(Mid(strDB, p + 1)) Then
                    MsgBox(ResourceStrings.GetString(21208), MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            End If

            strDataFolder = strDB
            Retrieve_DataFolder(strDataFolder)
        End If
        frm.Dispose()
    End Sub


    Private Sub Get_MailFolder()
        ' When the program is started with a mailto: argument, the mail folder setting takes
        ' priority over the recent list.
        If LCase(Command()) Like "mailto:*" Then
            Me.strDataFolder = Class5.smethod_1("WinPIM", "Setting", "MailFolder", "")
        End If

        If Me.strDataFolder = "" Then
            ' Falls back to the first non-empty of the 12 recent slots, in slot order.
            For i As Short = 1 To 12
                Dim strFolder As String = Class5.smethod_1("WinPIM", "RecentDataFolder", "DataFolder" & CStr(i), "")
                If strFolder <> "" Then
                    Me.strDataFolder = strFolder
                    Exit For
                End If
            Next i
        End If

        ' True for a server address such as "server:6512" (a colon but no ":\"), false for a drive
        ' path such as "C:\Data\"; an empty folder also gives false.
        Class5.bool_0 = ((InStr(Me.strDataFolder, ":") <> 0) And (InStr(Me.strDataFolder, ":\") = 0))
    End Sub


    Private Sub frmLogin_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Class5.smethod_15(Me, intHelpID)
    End Sub


    Private Sub picLogo_Paint()

        ' Fades the bottom edge of the logo bitmap by scaling the alpha byte of its last rows,
        ' then uses it as the title panel background.
        Dim bmpBand As New Bitmap(My.Resources.login)

        Dim bmpd As System.Drawing.Imaging.BitmapData
        bmpd = New System.Drawing.Imaging.BitmapData

        With bmpBand
            bmpd = .LockBits(New Rectangle(0, 0, bmpBand.Width, bmpBand.Height), System.Drawing.Imaging.ImageLockMode.ReadWrite, Drawing.Imaging.PixelFormat.Format32bppArgb)
        End With

        ' The VB upper bound makes the array one byte longer than Stride*Height; both copies move
        ' exactly Stride*Height bytes.
        Dim bytBitmap(bmpd.Stride * bmpd.Height) As Byte
        System.Runtime.InteropServices.Marshal.Copy(bmpd.Scan0, bytBitmap, 0, (bytBitmap.Length - 1))
        Dim bytChg As Integer = 0
        ' The 11 bottom rows, from the last row upward.
        For L As Integer = bmpd.Height - 1 To bmpd.Height - 11 Step -1
            ' The division is floating point: the last row gets factor 0 (fully transparent), and
            ' the row 5 above it gets 127.5, which rounds to 128, so an alpha of 200 becomes 100.
            Dim Factor As Integer = ((((bmpd.Height - 1) - L) / 10) * 255)
            ' The eleventh row would get 255 by the formula; it is held at 128 instead.
            If L = bmpd.Height - 11 Then Factor = 128

            For M As Integer = 0 To bmpd.Width - 1
                ' In 32bpp ARGB each pixel is 4 bytes stored as B, G, R, A, so offset 3 is the
                ' alpha byte.
                Dim i As Integer = ((L * bmpd.Stride) + (M * 4)) + 3
                bytChg = CInt(bytBitmap(i) * (Factor / 255))
                bytBitmap(i) = CByte(bytChg)
            Next
        Next


        System.Runtime.InteropServices.Marshal.Copy(bytBitmap, 0, bmpd.Scan0, (bytBitmap.Length - 1))
        bmpBand.UnlockBits(bmpd)
        Me.PanelTitle.BackgroundImage = bmpBand
        Me.PanelTitle.Height = bmpBand.Height

    End Sub


    Private Sub frmLogin_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Class5.common_0.ResourceLoadFormStrings(Me)

        Me.Icon = Nothing
        picLogo_Paint()
        ' In read-only mode the folder and the user cannot be changed.
        If Class5.G_ReadOnlyMode Then
            Me.cmdFolder.Enabled = False
            Me.cboUser.Enabled = False
        End If

        If bReopen Then
            ShowRecent()
        End If
    End Sub


    ''' <summary>
    ''' Entry point for the caller before the dialog is shown: the mail or recent folder is chosen
    ''' first, read-only mode overrides it with Class5.DataFolder, then the users are loaded.
    ''' </summary>
    Public Sub FilterDb()
        Call Get_MailFolder()
        If Class5.G_ReadOnlyMode Then
            strDataFolder = Class5.DataFolder
        End If
        Retrieve_DataFolder(strDataFolder)

        ' The dialog is only brought to the front when the folder has users to choose from.
        If cboUser.Items.Count <> 0 Then
            If cboUser.Text = "" Then
                ShowRecent()
            End If
            SetForegroundWindow(CInt(Me.Handle))
        End If
    End Sub


    Private Sub GetUser()
        Dim s As Object
        Dim p, o As Short
        Dim b As Boolean

        cboUser.Items.Clear()
        ' The users object is created once and kept in Class5; later calls only point it at a new
        ' folder.
        If Class5.user_0 Is Nothing Then Class5.user_0 = New WinPIM15.DBDirect
        Class5.user_0.DataFolder = Class5.DataFolder
        ' An empty DataFolder after assignment means the users table could not take the folder, so
        ' the list stays empty.
        If Class5.user_0.DataFolder = "" Then
            MsgBox(ResourceStrings.FormatString(20725, Class5.DataFolder, "", ""), MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        ' The data folder as the users table took it, with its trailing "\".
        Class5.DataFolder = Class5.user_0.DataFolder
        ' Without a server user name, strDataFolder takes the backslash-terminated form too, so
        ' recent-list and password keys match it.
        If Class5.G_strUserNameDB = "" Then strDataFolder = Class5.DataFolder

        ' The list is tab separated in triples; an empty list splits to one element, so UBound is
        ' 0 and nothing is added.
        s = Split(Class5.user_0.GetUsersList, vbTab)
        If UBound(s) > 0 Then
            For p = 0 To UBound(s) Step 3
                b = False
                ' Entries whose third field is true (groups) are not offered as logins.
                If Not CBool(s(p + 2)) Then
                    For o = 0 To cboUser.Items.Count - 1
                        ' Duplicate names are skipped by an exact, case-sensitive comparison.
                        If VB6.GetItemString(cboUser, o) = s(p) Then
                            b = True
                            Exit For
                        End If
                    Next o
                    If Not b Then
                        cboUser.Items.Add(s(p))
                    End If
                End If
            Next p
        End If
        ' A single user is selected at once, which also loads any saved password.
        If cboUser.Items.Count = 1 Then
            cboUser.SelectedIndex = 0
        End If

    End Sub


    Public Sub Retrieve_DataFolder(ByVal strDB As String)
        Class5.G_strUserNameDB = ""
        ' Text with both "@" and ":" is taken as account plus server; the account is everything
        ' before the first colon.
        If InStr(strDB, "@") > 0 And InStr(strDB, ":") > 0 Then
            Dim n As Integer = InStr(strDB, ":")
            Dim strAccount As String = VB.Left(strDB, n - 1)
            Dim strServer As String = Class5.LookupServer("Get2", strAccount, Class5.StringEncode(Class5.smethod_1("WinPIM", "Setting", "Server_" & strAccount, "")), "", False)
            ' Only a looked-up result containing a dot replaces the folder; otherwise the text is
            ' used unchanged as the folder.
            If InStr(strServer, ".") <> 0 Then
                Class5.G_strUserNameDB = strDB
                Class5.StringDecode(Class5.G_strUserNameDB)
                strDB = strServer
            End If

        End If

        strDataFolder = strDB
        Class5.DataFolder = strDB
        Class5.StringDecode(Class5.DataFolder)

        ' The password of the previous folder must not carry over.
        txtPassword.Text = ""
        Class5.bool_0 = ((InStr(Class5.DataFolder, ":") <> 0) And (InStr(Class5.DataFolder, ":\") = 0))

        GetUser()

        ' A folder without users asks for its first user, but only when the users table accepted
        ' it and it is an existing local folder or a server address.
        If cboUser.Items.Count <> 0 Then
            ShowRecent()
        ElseIf Class5.user_0.DataFolder <> "" And (Class5.FolderExists(Class5.DataFolder) Or Class5.bool_0) Then
            'Add first user
            AddNewUser()
        End If

        If cboUser.Text <> "" Then
            txtPassword.Focus()
        End If

    End Sub


    Private Sub MenuItem3_Click(ByVal eventSender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs)
        Class5.smethod_15(Me, 1024)
    End Sub


    Private Sub cmdFolder_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles cmdFolder.MouseUp
        ' The menu opens where the button was released, over the button.
        ContextMenuStrip1.Show(cmdFolder, e.Location)
    End Sub


    Private Sub ContextMenuStrip1_Closing(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripDropDownClosingEventArgs) Handles ContextMenuStrip1.Closing
        ' Clicking the remove zone would normally close the menu; cancelling keeps it open so more
        ' folders can be removed.
        If CancelRemove Then e.Cancel = True
    End Sub


    Private Sub ContextMenuStrip1_Opening(ByVal sender As System.Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles ContextMenuStrip1.Opening

        ' The menu is rebuilt on every opening, so removed or new recent folders show up and
        ' handlers are attached to fresh items only.
        ContextMenuStrip1.Items.Clear()
        For i As Short = 1 To 12
            Dim s As String
            Dim n As ToolStripItem

            s = Class5.smethod_1("WinPIM", "RecentDataFolder", "DataFolder" & CStr(i), "")
            If s = "" Then Continue For
            n = ContextMenuStrip1.Items.Add(s)
            ' The current folder, or the server user name, is shown in bold.
            If s = Me.strDataFolder Or s = Class5.G_strUserNameDB Then
                n.Font = New Font(n.Font, FontStyle.Bold)
            End If
            AddHandler n.Paint, AddressOf MenuItem1_Paint
            AddHandler n.MouseMove, AddressOf MenuItem1_MouseMove
            AddHandler n.MouseUp, AddressOf MenuItem1_MouseUp
            AddHandler n.MouseLeave, AddressOf MenuItem1_MouseLeave

        Next i
        ' The two fixed commands below are told apart by their text in MenuItem2_Click.
        ContextMenuStrip1.Items.Add("-")
        Dim x As ToolStripItem
        x = ContextMenuStrip1.Items.Add(ResourceStrings.GetString(20726))
        AddHandler x.MouseUp, AddressOf MenuItem2_Click
        x = ContextMenuStrip1.Items.Add(ResourceStrings.GetString(20727))
        AddHandler x.MouseUp, AddressOf MenuItem2_Click

    End Sub


    Private Sub MenuItem1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs)
        If sender.Selected Then
            If Not CancelRemove Then
                ' The gray icon marks the remove zone; the other icon shows while the pointer is
                ' inside it.
                e.Graphics.DrawImage(My.Resources.RemoveItemGray, e.ClipRectangle.Width - 16, e.ClipRectangle.Y + CInt((e.ClipRectangle.Height - 8) / 2))
            Else
                e.Graphics.DrawImage(My.Resources.RemoveItem, e.ClipRectangle.Width - 16, e.ClipRectangle.Y + CInt((e.ClipRectangle.Height - 8) / 2))
            End If
        End If
    End Sub


    Private Sub MenuItem1_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        ' The last 16 pixels of the item width form the remove zone; Invalidate repaints the icon
        ' only when the state changes.
        If e.X > sender.Bounds.Width - 16 Then
            If Not CancelRemove Then
                CancelRemove = True
                ContextMenuStrip1.Cursor = Cursors.Hand
                sender.Invalidate()
            End If
        ElseIf CancelRemove Then
            CancelRemove = False
            ContextMenuStrip1.Cursor = Cursors.Default
            sender.Invalidate()
        End If
    End Sub


    Private Sub MenuItem1_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If CancelRemove Then
            ' Only the first slot holding this exact text is cleared; the other slots keep their
            ' positions, leaving a gap.
            For i As Short = 1 To 12
                If Class5.smethod_1("WinPIM", "RecentDataFolder", "DataFolder" & CStr(i), "") = sender.text Then
                    Class5.smethod_2("WinPIM", "RecentDataFolder", "DataFolder" & CStr(i), "")
                    Exit For
                End If
            Next i
            ContextMenuStrip1.Items.Remove(sender)
        Else
            ' Outside the remove zone a click switches to that folder.
            Retrieve_DataFolder(sender.text)
        End If
    End Sub


    Private Sub MenuItem1_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Leaving an item ends the remove state, so the next click elsewhere closes the menu
        ' normally.
        CancelRemove = False
    End Sub


    Private Sub MenuItem2_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        If sender.text = ResourceStrings.GetString(20726) Then
            CreateUser()
        Else
            AddNewServer()
        End If
    End Sub


    ''' <summary>
    ''' The login: the user and password are checked against the users of the data folder. A
    ''' login that passes leaves the folder, the user and the opened data files in Class5, keeps
    ''' (chkSave) or clears the saved password, puts the folder first in the recent list and
    ''' closes the dialog with isLogin set.
    ''' </summary>
    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        If Class5.user_0 Is Nothing OrElse Class5.user_0.DataFolder = "" Then
            MsgBox(ResourceStrings.FormatString(20725, Class5.DataFolder, "", ""), MsgBoxStyle.Exclamation)
            Exit Sub
        End If
        If cboUser.Text = "" Then
            MsgBox(ResourceStrings.GetString(20709), MsgBoxStyle.Exclamation)
            cboUser.Focus()
            Exit Sub
        End If
        ' -1 from Login is a failed login; the dialog stays open with the password selected for
        ' retyping.
        If Class5.user_0.Login(cboUser.Text, txtPassword.Text, "") = -1 Then
            MsgBox(ResourceStrings.GetString(30502), MsgBoxStyle.Exclamation)
            txtPassword.SelectAll()
            txtPassword.Focus()
            Exit Sub
        End If
        Class5.string_4 = cboUser.Text
        Class5.gUserPassword = txtPassword.Text
        Class5.bool_3 = Not Class5.G_ReadOnlyMode
        ' The users list holds name, rights and group flag; the rights keep the access bits in
        ' the low byte and the level (cboLevel of frmUser, 1 to 5) in the high byte. Level 5
        ' administers the users.
        Class5.gIsAdmin = False
        Dim users() As String = Split(Class5.user_0.GetUsersList(), vbTab)
        ' Stopping two before the end keeps users(i + 1) in range; for example rights 1535 give
        ' 1535 \ 256 = 5, an administrator, and 1279 give 4.
        For i As Integer = 0 To UBound(users) - 2 Step 3
            If LCase(users(i)) = LCase(Class5.string_4) Then Class5.gIsAdmin = CInt(Val(users(i + 1))) \ 256 >= 5
        Next i

        ' The data files of the folder; objects of an earlier login are opened again, so
        ' handlers bound to them stay.
        If Class5.dbcontact_0 Is Nothing Then Class5.dbcontact_0 = New WinPIM15.DBContact
        Class5.dbcontact_0.OpenDB(Class5.DataFolder & "contacts.wpx")
        If Class5.dbappointment_0 Is Nothing Then Class5.dbappointment_0 = New WinPIM15.DBAppointment
        Class5.dbappointment_0.OpenDB(Class5.DataFolder & "calendar.wpx")
        If Class5.dbtask_0 Is Nothing Then Class5.dbtask_0 = New WinPIM15.DBTask
        Class5.dbtask_0.OpenDB(Class5.DataFolder & "tasks.wpx")
        If Class5.dbnote_0 Is Nothing Then Class5.dbnote_0 = New WinPIM15.DBNote
        Class5.dbnote_0.OpenDB(Class5.DataFolder & "note2_index.wpx")
        If Class5.dbmail_0 Is Nothing Then Class5.dbmail_0 = New WinPIM15.DBMail
        Class5.dbmail_0.OpenDB(Class5.DataFolder & "mail_index.wpx")
        If Class5.dbsms Is Nothing Then Class5.dbsms = New WinPIM15.DBSMS
        Class5.dbsms.OpenDB(Class5.DataFolder & "sms.wpx")

        ' The saved password goes under the key GetS256 reads; an unticked box clears it.
        Class5.smethod_2("WinPIM", "UserPWD", Replace(strDataFolder & vbTab & cboUser.Text & vbTab, vbTab, ""), IIf(chkSave.Checked, Class5.StringEncode(txtPassword.Text), ""))
        ' The folder goes first in the 12 recent slots, the others follow without repeats.
        Dim folders As New List(Of String)
        folders.Add(strDataFolder)
        ' Matches are case-insensitive; if all 12 slots hold other folders the list has 13
        ' entries, and the last one is dropped. For example slots B, A, C with a login to A become
        ' A, B, C.
        For i As Short = 1 To 12
            Dim s As String = Class5.smethod_1("WinPIM", "RecentDataFolder", "DataFolder" & CStr(i), "")
            If s <> "" AndAlso LCase(s) <> LCase(strDataFolder) Then folders.Add(s)
        Next i
        For i As Short = 1 To 12
            Class5.smethod_2("WinPIM", "RecentDataFolder", "DataFolder" & CStr(i), If(i <= folders.Count, folders(i - 1), ""))
        Next i
        ' ShowRecent selects this user the next time.
        Class5.smethod_2("WinPIM", "RecentDataFolder", "RecentUser", Class5.string_4)

        isLogin = True
        Me.Close()
    End Sub


    ''' <summary>Menu item 20726: a data folder chosen in the folder dialog. A folder without
    ''' users asks for its first user (Retrieve_DataFolder).</summary>
    Private Sub CreateUser()
        cDlg.Description = ResourceStrings.GetString(20708)
        cDlg.SelectedPath = strDataFolder
        ' A cancelled folder dialog leaves the current folder unchanged.
        If cDlg.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        Retrieve_DataFolder(cDlg.SelectedPath)
    End Sub


    ''' <summary>Selects the single user, or else the user of the last login.</summary>
    Private Sub ShowRecent()
        ' With zero or several users the last login's user is tried; with one it is simply
        ' selected.
        If cboUser.Items.Count <> 1 Then
            ' A remembered user no longer in the list is ignored.
            On Error Resume Next
            cboUser.Text = Class5.smethod_1("WinPIM", "RecentDataFolder", "RecentUser", "")
        Else
            cboUser.SelectedIndex = 0
        End If
    End Sub


    Private Sub cboUser_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboUser.SelectedIndexChanged
        ' Cleared first so a user without a saved password gets an empty box and an unticked
        ' chkSave.
        txtPassword.Text = ""
        chkSave.Checked = False

        ' The saved password is looked up by folder and user.
        txtPassword.Text = Class5.GetS256(strDataFolder & vbTab & cboUser.Text & vbTab)
        If txtPassword.Text = "" Then Exit Sub
        chkSave.Checked = True

    End Sub
End Class
End Namespace
