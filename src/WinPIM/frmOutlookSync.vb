' Lets the user choose which of four item kinds to sync with Outlook, the sync direction, the
' Outlook folder and an auto-sync mode. Load starts Outlook through COM, lists the top-level
' folders of its MAPI namespace, and restores each SyncOutlook key read through smethod_86. Save
' writes the same keys back through smethod_87. Save runs from both the Start button and
' FormClosed, so Start writes the settings twice; bOK tells the caller whether Start was used.
Option Strict Off
Option Explicit On

Namespace WinPIM
Friend Class frmOutlookSync
    Dim SynObj As New WinPIM.OutlookSyncer
    ''' <summary>
    ''' olnp and olFolder hold the Outlook application and its MAPI namespace from Load until
    ''' FormClosed releases them.
    ''' </summary>
    Dim olnp As Object
    Dim olFolder As Object

    ''' <summary>
    ''' Set only by Start, so closing with Escape or the window button leaves it False.
    ''' </summary>
    Public bOK As Boolean
    Private Sub cmdStart_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStart.Click
        Save()
        bOK = True
        Me.Close()

    End Sub
    Private Sub Save()
        Dim i As Short
        Dim item As Integer
        ' item starts at 0, and each checked entry passes its index to SetBit, building one value
        ' for all four choices.
        For i = 0 To 3
            If lstItem.Items.Item(i).Checked Then
                Call WinPIM.Class5.SetBit(item, i)
            End If
        Next i
        WinPIM.Class5.smethod_87("SyncOutlook", "SyncItem", item)

        If optSync.Checked = True Then
            item = 0
        Else
            If optOutlook2CyveRo.Checked = True Then
                item = 1
            Else
                If optCyveRo2Outlook.Checked = True Then item = 2
            End If
        End If
        WinPIM.Class5.smethod_87("SyncOutlook", "SyncAction", item)
        ' The folder is stored one-based so 0 can mean none chosen: SelectedIndex 2 is stored as 3
        ' and restored in Load as 3 - 1 = 2, while no selection (-1) stores 0.
        WinPIM.Class5.smethod_87("SyncOutlook", "OutlookFolder", cboOutlook.SelectedIndex + 1)
        If optAll.Checked = True Then
            ' Choosing optAll blanks LastSync; otherwise it is left unchanged.
            WinPIM.Class5.smethod_87("SyncOutlook", "LastSync", "")
        End If

    End Sub


    Private Sub frmOutlookSync_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' Save runs here too, so the settings are written however the form closes; Sync_Auto is
        ' written only here.
        Save()
        WinPIM.Class5.smethod_87("SyncOutlook", "Sync_Auto", cboSync.SelectedIndex)
        olnp = Nothing
        olFolder = Nothing
    End Sub

    ''' <summary>Fills the mail client's folders (none when it cannot be started) and the items,
    ''' direction and mode last saved.</summary>
    Private Sub frmOutlookSync_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        Dim i As Short
        Dim item As Integer
        WinPIM15.Common.ResourceLoadFormStrings(Me)
        ' Because errors are resumed, the form still loads with an empty folder list when Outlook
        ' cannot be created.
        On Error Resume Next
        olnp = CreateObject("Outlook.Application")
        olFolder = olnp.GetNamespace("MAPI")
        For i = 1 To olFolder.Folders.Count
            cboOutlook.Items.Add(olFolder.Folders(i).Name)
        Next i
        ' A single folder is selected directly; otherwise the stored one-based index is applied,
        ' and 0 leaves nothing selected.
        If cboOutlook.Items.Count = 1 Then
            cboOutlook.SelectedIndex = 0
        Else
            item = CInt(Val(WinPIM.Class5.smethod_86("SyncOutlook", "OutlookFolder", 0)))
            If item <> 0 Then cboOutlook.SelectedIndex = item - 1
        End If

        With lstItem
            .Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
            .Items.Add(WinPIM.ResourceStrings.GetString(30110))
            .Items.Add(WinPIM.ResourceStrings.GetString(30111))
            .Items.Add(WinPIM.ResourceStrings.GetString(30115))
            .Items.Add(WinPIM.ResourceStrings.GetString(30117) & WinPIM.ResourceStrings.GetString(45033))
            ' The default of 255 checks all four entries when nothing has been stored.
            item = CInt(Val(WinPIM.Class5.smethod_86("SyncOutlook", "SyncItem", 255)))
            For i = 0 To 3
                .Items(i).Checked = WinPIM.Class5.smethod_40(item, i)
            Next i
        End With

        Select Case CInt(Val(WinPIM.Class5.smethod_86("SyncOutlook", "SyncAction", 0)))
            Case 0
                optSync.Checked = True
            Case 1
                optOutlook2CyveRo.Checked = True
            Case 2
                optCyveRo2Outlook.Checked = True
        End Select

        cboSync.Items.Add(WinPIM.ResourceStrings.GetString(50503))
        cboSync.Items.Add(WinPIM.ResourceStrings.GetString(50504))
        cboSync.SelectedIndex = CInt(Val(WinPIM.Class5.smethod_86("SyncOutlook", "Sync_Auto", 0)))
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        WinPIM.Class5.smethod_15(Me, 1005)
    End Sub

    Private Sub frmOutlookSync_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        ' Escape closes without setting bOK, although FormClosed still saves the settings.
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Escape Then Me.Close()
    End Sub
End Class
End Namespace
