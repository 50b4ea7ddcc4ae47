' Lets the user pick which item kinds to sync with Outlook, the sync direction, an Outlook
' top-level folder and an automatic-sync mode, stored under the "SyncOutlook" settings section.
' Load lists the folders through Outlook's automation object and then fills the controls from the
' saved settings. SaveSyncSettings writes the choices back, both when Start is clicked and again
' when the form closes. _syncRequested becomes True only through Start, which tells it apart from
' closing by Escape or the window frame.
Namespace WinPIM
Friend Class OutlookSyncForm
    Inherits System.Windows.Forms.Form
    Private _outlookSyncer As New OutlookSyncer()
    Dim YYObjMAPI As Object
    Dim YYObjMPFolder As Object
    Public _syncRequested As Boolean

    Private Sub cmdStart_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStart.Click
        'Set our sync settings based on selections made above
        SaveSyncSettings()

        _syncRequested = True

        'UPGRADE_WARNING: Unload was upgraded to System.Windows.Forms.Form.Close and has a new behavior. Click for more: 'ms-help://MS.VSCC.9.0/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
        Me.Close()
    End Sub

    ''' <summary>
    ''' Sync is reused: first as a bit mask with one bit per checked item index, the form
    ''' Sng_IsBitSet reads at load, then as the sync action code.
    ''' </summary>
    Private Sub SaveSyncSettings()
        Dim Sync As Integer
        Dim Item As Short

        'Which items?

        For Item = 0 To 3
            If ItemList2.Items(Item).Checked Then
                AppState.Sng_SetBit(Sync, Item)
            End If
        Next Item

        AppState.SaveSetting("SyncOutlook", "SyncItem", CStr(Sync))

        'Sync type
        If optSync.Checked Then
            Sync = 0
        ElseIf optOutlook2WinPIM.Checked Then
            Sync = 1
        ElseIf optWinPIM2Outlook.Checked Then
            Sync = 2
        End If

        AppState.SaveSetting("SyncOutlook", "SyncAction", CStr(Sync))

        ' The folder is stored 1-based, so the third folder (index 2) saves "3", and no selection
        ' (-1) saves "0".
        AppState.SaveSetting("SyncOutlook", "OutlookFolder", CStr(cboOutlook.SelectedIndex + 1))

        'Sync range
        If optAll.Checked Then
            ' Choosing All clears the stored LastSync value; any other range leaves it unchanged.
            AppState.SaveSetting("SyncOutlook", "LastSync", "")
        End If
    End Sub


    Private Sub OutlookSyncForm_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Dim Item As Short
        Dim Sync As Integer

        'Start Outlook, make sure we get it.
        On Error Resume Next
        YYObjMAPI = CreateObject("Outlook.Application")

        'We have Outlook now, let's get the MAPI namespace
        YYObjMPFolder = YYObjMAPI.GetNamespace("MAPI")

        Dim xx As Short
        ' Outlook's Folders collection is 1-based, so folder xx lands at combo index xx - 1.
        For xx = 1 To YYObjMPFolder.folders.Count
            cboOutlook.Items.Add(YYObjMPFolder.folders(xx).Name)
        Next xx
        'UPGRADE_WARNING: Couldn't resolve default property of object YYObjMPFolder.folders. Click for more: 'ms-help://MS.VSCC.9.0/dv_commoner/local/redirect.htm?keyword="6A50421D-15FE-4896-8A1B-2EC21E9037B2"'

        If cboOutlook.Items.Count = 1 Then
            cboOutlook.SelectedIndex = 0
        Else
            Dim T = AppState.GetSetting("SyncOutlook", "OutlookFolder", CStr(0))
            If T <> 0 Then
                cboOutlook.SelectedIndex = Val(T) - 1
            End If
        End If


        With ItemList2
            .Columns(0).AutoResize(System.Windows.Forms.ColumnHeaderAutoResizeStyle.HeaderSize)
            .Items.Add(ResourceStrings.LoadResString(30110))
            .Items.Add(ResourceStrings.LoadResString(30111))
            .Items.Add(ResourceStrings.LoadResString(30115))
            .Items.Add(ResourceStrings.LoadResString(30117) & ResourceStrings.LoadResString(45033)) ' Tasks and Lists

            ' The default mask 255 has every bit from 0 to 7 set, covering all four item indexes
            ' on first use.
            Sync = AppState.GetSetting("SyncOutlook", "SyncItem", CStr(255))
            For Item = 0 To 3
                .Items(Item).Checked = AppState.Sng_IsBitSet(Sync, Item)
            Next

        End With

        'What type of sync?
        Sync = AppState.GetSetting("SyncOutlook", "SyncAction", CStr(0))
        ' Any other saved code leaves the three options as they were.
        Select Case Sync
            Case 0
                optSync.Checked = True
            Case 1
                optOutlook2WinPIM.Checked = True
            Case 2
                optWinPIM2Outlook.Checked = True
        End Select

        DoSyncModeComboBox()

        With SyncCombo2
            .Items.Add(CStr(ResourceStrings.LoadResString(50503)))
            .Items.Add(CStr(ResourceStrings.LoadResString(50504)))
            ' The two modes are indexes 0 and 1; the index is saved back when the form closes.
            .SelectedIndex = AppState.GetSetting("SyncOutlook", "Sync_Auto", CStr(0))
        End With

    End Sub


    ''' <summary>
    ''' Saving here keeps the choices even when the form is closed by Escape, so the Start path
    ''' saves twice.
    ''' </summary>
    Private Sub OutlookSyncForm_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        SaveSyncSettings()

        AppState.SaveSetting("SyncOutlook", "Sync_Auto", SyncCombo2.SelectedIndex)

        ' Dropping the references releases the Outlook objects held since Load.
        YYObjMAPI = Nothing
        YYObjMPFolder = Nothing
    End Sub
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        AppState.Help_Renamed(Me, 1005)
    End Sub


    ''' <summary>
    ''' Escape closes without setting _syncRequested, although the settings are still saved on
    ''' close.
    ''' </summary>
    Private Sub OutlookSyncForm_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown

        ' ESC
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Escape Then
            'UPGRADE_WARNING: Unload was upgraded to System.Windows.Forms.Form.Close and has a new behavior. Click for more: 'ms-help://MS.VSCC.9.0/dv_commoner/local/redirect.htm?keyword="6BA9B8D2-2A32-4B6E-8D36-44949974A5B4"'
            Me.Close()
        End If
    End Sub

End Class
End Namespace
