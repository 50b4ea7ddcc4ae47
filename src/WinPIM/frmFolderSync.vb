' Lets the user choose a folder, a user and sync options for folder synchronisation, and stores
' them as settings. Loading fills the folder combo from recent data folders and the last sync
' folder, fills the item checklist from a saved bitmask, and fills the manual/automatic combo.
' Choosing a folder opens its contacts.wpx to list its users. Start checks the login there before
' saving the folder, user, encoded password and sync type, and then sets bolOK. The checked items
' are saved every time the form closes, whichever way it is closed.
Imports WinPIM15
Imports Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Public Class frmFolderSync
    ''' <summary>
    ''' Set to True only by cmdStart_Click just before closing, so it stays False when the form is
    ''' closed any other way.
    ''' </summary>
    Public bolOK As Boolean

    Public Sub New()
        InitializeComponent()
        ' The handler is attached after InitializeComponent, so designer setup cannot trigger a
        ' user lookup.
        AddHandler cboPath.SelectedIndexChanged, AddressOf cboPath_SelectedIndexChanged
    End Sub

    '-----------------------------------------------------
    'フォームクローズ時
    '-----------------------------------------------------
    Private Sub frmFolderSync_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim i As Integer
        Dim bytData As Integer

        ' Class5.SetBit gets the row index of each checked row. bytData starts at 0, so unchecked
        ' rows add nothing.
        For i = 0 To Me.lstItem.Items.Count - 1
            If lstItem.Items(i).Checked Then
                Class5.SetBit(bytData, CShort(i))
            End If
        Next

        Class5.smethod_87("SyncFolder", "Sync_Items", CObj(bytData))

    End Sub

    '-----------------------------------------------------
    'フォームロード時
    '-----------------------------------------------------
    Private Sub frmFolderSync_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim i As Integer
        Dim j As Integer
        Dim h As Integer
        Dim strPath As String = ""
        Dim bolSW As Boolean
        Dim bolDrive As Boolean
        Dim lstA As System.Windows.Forms.ListView
        Dim cboA As System.Windows.Forms.ComboBox
        Dim iSyncInfo As Integer
        Dim size As System.Drawing.SizeF
        Dim ret As IntPtr
        Dim X As Integer

        'リソースロード
        Class5.common_0.ResourceLoadFormStrings(Me)

        ' Reads up to 12 recent folders and skips blank entries and the current DataFolder.
        For i = 1 To 12
            strPath = Class5.smethod_1("WinPIM", "RecentDataFolder", "DataFolder" & CStr(i), "")
            If (strPath <> "") And (strPath <> Class5.user_0.DataFolder) Then
                bolSW = True
                If Class5.g_Licence1 = 1 Then
                    ' True for a drive-relative path such as "C:data". These paths and network
                    ' drives are not offered when the licence kind is 1.
                    bolDrive = CBool((InStr(strPath, ":") <> 0) And (InStr(strPath, ":\") = 0))

                    ' "\\srv\share\" gives Network without touching the drive. "C:data" is
                    ' excluded through bolDrive.
                    If GetDriveType(strPath) = IO.DriveType.Network Or bolDrive Then
                        bolSW = False
                    End If

                End If

                If bolSW Then
                    cboPath.Items.Add(strPath)
                End If
            End If

        Next

        '前回の場所をセット
        strPath = GetSetting("SyncFolder", "Sync_Folder", "")
        ' The last sync folder is added if it is missing and becomes the combo text.
        If strPath <> "" Then
            If cboPath.Items.Contains(strPath) = False Then
                cboPath.Items.Add(strPath)
            End If
            cboPath.Text = strPath
        End If

        'コンボの幅をセット
        For j = 0 To 1

            ' The width starts at the combo's own width and grows to the widest measured item,
            ' plus 4. A 200-wide combo with a widest item of 260 gives 264. If every item is
            ' narrower, it gives 204.
            X = cboPath.Width
            For H2 As Short = 1 To CShort(cboPath.Items.Count)

                'サイズ取得
                Using g As Graphics = Me.CreateGraphics()
                    size = g.MeasureString(GetItemString(cboPath, H2 - 1), Me.Font)
                End Using
                'サイズを比較
                h = CInt(size.Width)
                If h > X Then
                    X = h
                End If
            Next

            'コンボの幅を設定
            X += 4

            ret = cboPath.Handle
            ' Sends message 352 with width X to the combo's window handle.
            Class5.SendMessageA_1(ret.ToInt32, 352, X, 0)

        Next

        lstA = lstItem

        '同期項目
        lstA.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)

        lstA.Items.Add(ResourceStrings.GetString(30110))
        lstA.Items.Add(ResourceStrings.GetString(30111))
        lstA.Items.Add(ResourceStrings.GetString(30115))
        lstA.Items.Add(ResourceStrings.GetString(30117))
        lstA.Items.Add(ResourceStrings.GetString(10414))

        '過去設定した値取得
        iSyncInfo = CInt(GetSetting("SyncFolder", "Sync_Items", CStr(&HFF)))

        ' With no stored value the default is &HFF. Rows are tested by index with smethod_40, so
        ' the five rows above must keep the order that FormClosed saves them in.
        For j = 0 To 4
            lstA.Items(j).Checked = Class5.smethod_40(iSyncInfo, CShort(j))
        Next

        lstA = Nothing

        '同期タイプ（手動、自動）
        cboA = cboSync
        cboA.Items.Add(ResourceStrings.GetString(50503))
        cboA.Items.Add(ResourceStrings.GetString(50504))
        ' Sync_Auto defaults to 0, which selects the first entry.
        cboA.SelectedIndex = CInt(GetSetting("SyncFolder", "Sync_Auto", CStr(0)))
        cboA = Nothing

    End Sub

    '参照ボタン
    Private Sub cmdBrowse_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdBrowse.Click
        Dim Dialog As FolderBrowserDialog = New FolderBrowserDialog
        Dim strCURDir As String
        Dim strPath As String

        ' strCURDir is used only when the dialog returns an empty SelectedPath.
        If cboPath.Text <> "" Then
            strCURDir = cboPath.Text
        Else
            strCURDir = My.Application.Info.DirectoryPath
        End If

        With Dialog
            'タイトル
            .Description = ResourceStrings.GetString(20708)

            If .ShowDialog = DialogResult.OK Then
                strPath = .SelectedPath

                If strPath = "" Then
                    strPath = strCURDir
                End If

                ' The trailing backslash lets the path compare with stored folders and lets
                ' "contacts.wpx" be appended directly.
                If Strings.Right(strPath, 1) <> "\" Then
                    strPath &= "\"
                End If

                ' Picking the current data folder leaves the combo unchanged.
                If strPath <> Class5.user_0.DataFolder Then
                    If cboPath.Items.Contains(strPath) = False Then
                        cboPath.Items.Add(strPath)
                    End If
                    cboPath.Text = strPath
                Else
                    Exit Sub
                End If

            End If
        End With

    End Sub

    ''' <summary>A chosen folder lists the users of its data, and a single user is chosen.</summary>
    Private Sub cboPath_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' With On Error Resume Next, a failing open or user-list call does not stop the handler,
        ' and the remaining lines still run.
        On Error Resume Next
        Dim strPath As String = cboPath.Text
        If strPath = "" Then Exit Sub
        Class5.smethod_4(strPath)
        ' This returns before cboUser is cleared, so the previous folder's user list stays in the
        ' combo.
        If Class5.g_Licence1 = 1 AndAlso GetDriveType(strPath) = IO.DriveType.Network Then
            MsgBox(ResourceStrings.GetString(20716), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxHelp)
            Exit Sub
        End If
        Dim DB As New WinPIM15.DBDirect
        cboUser.Items.Clear()
        DB.OpenDB(strPath & "contacts.wpx")
        SetUserItems(DB.GetUsersList(), cboUser)
        ' A folder with exactly one user has that user preselected.
        If cboUser.Items.Count = 1 Then cboUser.SelectedIndex = 0
        DB.CloseDB()
    End Sub

    ''' <summary>The kind of drive a folder is on; a UNC path is on the network.</summary>
    Private Function GetDriveType(ByVal path As String) As IO.DriveType
        ' For a relative path such as "data", GetPathRoot gives "", so DriveInfo throws and the
        ' result is Unknown.
        If path.StartsWith("\\") Then Return IO.DriveType.Network
        Try
            Return New IO.DriveInfo(IO.Path.GetPathRoot(path)).DriveType
        Catch ex As Exception
            Return IO.DriveType.Unknown
        End Try
    End Function

    ''' <summary>
    ''' Fields come in groups of three, and the first of each group is added. "ann,x,y,bob,x,y"
    ''' (tab-separated) adds ann and bob. An empty string splits into one empty field, which adds
    ''' one blank item.
    ''' </summary>
    Private Sub SetUserItems( _
        ByRef strInfo As String, _
        ByVal comboBox_0 As System.Windows.Forms.ComboBox)
        Dim strA() As String
        Dim i As Short

        comboBox_0.Items.Clear()
        strA = Split(strInfo, vbTab)

        For i = 0 To UBound(strA) Step 3
            comboBox_0.Items.Add(strA(i))
        Next

    End Sub

    '開始
    Private Sub cmdStart_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStart.Click
        Dim strPath As String

        ' Count is non-zero when the list has entries. So this blocks only when users are listed
        ' and none is chosen.
        If cboUser.Text = "" And cboUser.Items.Count Then
            MsgBox(ResourceStrings.GetString(20709), vbExclamation)
            Exit Sub
        Else

            ' If the folder or the user is empty, no login is tried. bolOK is still set and the
            ' form closes.
            If cboPath.Text <> "" And cboUser.Text <> "" Then

                Dim DB As WinPIM15.DBDirect = New WinPIM15.DBDirect

                strPath = cboPath.Text

                Class5.smethod_4(strPath)

                DB.OpenDB(strPath & "contacts.wpx")

                ' Settings are written only after a successful login. Sync_Folder stores the combo
                ' text, not the path as changed by smethod_4.
                If DB.Login(cboUser.Text, txtPass.Text, "") <> -1 Then
                    Class5.smethod_87("SyncFolder", "Sync_Folder", cboPath.Text)
                    Class5.smethod_87("SyncFolder", "Sync_User", cboUser.Text)
                    Class5.smethod_87("SyncFolder", "Sync_PWD", Class5.StringEncode(txtPass.Text))
                    Class5.smethod_87("SyncFolder", "Sync_Auto", CObj(Me.cboSync.SelectedIndex))

                    DB.CloseDB()
                Else
                    'エラー
                    DB.CloseDB()
                    MsgBox(ResourceStrings.GetString(30502), vbExclamation)
                    Return
                End If
            End If
        End If

        ' Reached after a successful login or when the login was skipped.
        bolOK = True
        Me.Close()
    End Sub

    Private Sub cmdHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdHelp.Click
        Class5.smethod_15(Me, 1001)
    End Sub

    'キーイベント
    Private Sub frmFolderSync_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' Closing with Escape still runs FormClosed, so the item checks are saved while bolOK
        ' stays False.
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If

    End Sub
End Class
End Namespace
