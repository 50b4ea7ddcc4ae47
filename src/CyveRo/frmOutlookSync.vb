Option Strict Off
Option Explicit On

Namespace CyveRo
Friend Class frmOutlookSync
    Dim SynObj As New WinPIM.OutlookSyncer
    Dim olnp As Object
    Dim olFolder As Object

    Public bOK As Boolean
    Private Sub cmdStart_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdStart.Click
        Save()
        bOK = True
        Me.Close()

    End Sub
    ''' <summary>
    ''' Runs twice when Start is clicked (here, then again from FormClosed), so it must only write
    ''' settings. Requires lstItem to hold at least four items.
    ''' </summary>
    Private Sub Save()
        Dim i As Short
        Dim item As Integer
        For i = 0 To 3
            If lstItem.Items.Item(i).Checked Then
                Call SetBit(item, i)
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
        ' Stored one-based; with no selection this writes 0.
        WinPIM.Class5.smethod_87("SyncOutlook", "OutlookFolder", cboOutlook.SelectedIndex + 1)
        If optAll.Checked = True Then
            ' Clearing LastSync makes the next sync take every item, not only changes.
            WinPIM.Class5.smethod_87("SyncOutlook", "LastSync", "")
        End If

    End Sub


    ''' <summary>
    ''' Every close path saves, including Escape and the title bar; bOK only tells whether Start was
    ''' used.
    ''' </summary>
    Private Sub frmOutlookSync_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        Save()
        ' Written only on close; -1 when nothing is selected.
        WinPIM.Class5.smethod_87("SyncOutlook", "Sync_Auto", cboSync.SelectedIndex)
        olnp = Nothing
        olFolder = Nothing
    End Sub

    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        WinPIM.Class5.smethod_15(Me, 1005)
    End Sub

    Private Sub frmOutlookSync_KeyDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If eventArgs.KeyCode = System.Windows.Forms.Keys.Escape Then Me.Close()
    End Sub
End Class
End Namespace
