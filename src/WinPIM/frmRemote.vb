' Lets the user pick a mail account, view the messages listed for it in lvItems, and mark each
' selected one with the caption of the button or menu entry used. It then passes the account's
' address and a mode number to FrmSendReceive.SendReceiveMail. The send/receive dialog fills
' lvItems and reports back through UpdateStatus and RefreshList. The bData flag records marks not
' yet sent: while it is set, closing the form, switching accounts or listing mail again asks for
' confirmation, and EnableControls(False) or a started run clears it. Column widths and the window
' state are written under the Setting section on close and read back on load.
Imports VB = Microsoft.VisualBasic
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6
Namespace WinPIM
Friend Class frmRemote
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' True once DoReceive has marked items that have not been sent yet; every prompt with string
    ''' 33108 depends on it.
    ''' </summary>
    Dim bData As Boolean
    ''' <summary>
    ''' Combo index of the account whose list is shown, used to put the selection back when the user
    ''' cancels an account switch.
    ''' </summary>
    Dim iOldAccount As Short
    ''' <summary>
    ''' Column last sorted on; -1 means none, so the first header click always counts as a new
    ''' column.
    ''' </summary>
    Dim lLastSelected As Integer = -1
    Public bFromSendReceive As Boolean
    ''' <summary>
    ''' Maps each combo index to the N in the "MailAccountN" section, because skipped accounts leave
    ''' gaps. For example, if account 1 is deleted, this holds {0, 2}, and combo index 1 reads
    ''' MailAccount2.
    ''' </summary>
    Dim iAccountIndex() As Short

    Private Sub frmRemote_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles MyBase.KeyDown
        If e.KeyCode = Keys.Escape Then
            Me.Close()
        End If
    End Sub

    ''' <summary>
    ''' Passing False also empties the list and drops pending marks, so any caller that switches
    ''' accounts or starts a listing discards earlier marks this way.
    ''' </summary>
    Public Sub EnableControls(ByVal bState As Boolean)
        iRun.Enabled = bState
        iReceive.Enabled = bState
        iNotReceive.Enabled = bState
        iReceiveDel.Enabled = bState
        iDel.Enabled = bState
        iNeverReceive.Enabled = bState

        DisplaySelected()

        If Not bState Then
            bData = False
            lvItems.Items.Clear()
        End If
    End Sub

    Public Sub DisplaySelected()
        sInfo.Text = ResourceStrings.FormatString(30131, CStr(lvItems.Items.Count), CStr(lvItems.SelectedItems.Count), "")
    End Sub

    ''' <summary>
    ''' If marks are pending, the user may cancel the close. The column widths are written whether
    ''' or not the close was cancelled.
    ''' </summary>
    Private Sub frmRemote_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        If bData Then
            If VB.MsgBox(ResourceStrings.GetString(33108), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then e.Cancel = True
        End If

        Dim sColumns As String
        Dim i As Short

        For i = 0 To lvItems.Columns.Count - 1
            ' Widths are stored as whole twips joined by commas, for example
            ' "1650,2000,5000,2000,1440", the same format that Load splits.
            Class5.AppendDelimited(sColumns, CStr(Int(VB6.PixelsToTwipsX(lvItems.Columns(i).Width))), ",", False)
        Next i
        Class5.smethod_87("Setting", "RemoteList", sColumns)

        ' A minimized state is never stored, so the last normal or maximized state is what Load
        ' restores.
        If Me.WindowState = FormWindowState.Minimized Then Exit Sub
        Class5.smethod_87("Setting", "RemoteWindow", Me.WindowState)
    End Sub

    Private Sub frmRemote_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim ihdrx As ColumnHeader
        Dim curcol As Integer
        Dim iColumns As String
        Dim vColumns As Object
        Dim i As Short
        Dim Account As String
        Dim iState As Short
        ' Clearing the list first leaves bData False, so selecting item 0 below does not trigger
        ' the unsaved-marks prompt.
        Class5.common_0.ResourceLoadFormStrings(Me)

        EnableControls(False)

        iState = CShort(Class5.smethod_86("Setting", "RemoteWindow", "0"))
        ' Value 1 is FormWindowState.Minimized, which is ignored so the form never opens
        ' minimized.
        If iState = 1 Then    ' Minimized
        Else
            Me.WindowState = iState
        End If

        ' Only sections MailAccount0 to MailAccount999 are scanned. An account is skipped when its
        ' Mail value is empty, when its Deleted value is set, or when its Type is "1".
        For i = 0 To 999
            Account = Class5.smethod_86("MailAccount" & i, "Mail", "")
            If Account <> "" And Class5.smethod_86("MailAccount" & i, "Deleted", "") = "" Then
                If Class5.smethod_86("MailAccount" & i, "Type", "0") = "1" Then GoTo next_account
                ' full name
                iAccount.Items.Add(Class5.smethod_86("MailAccount" & i, "From", "") & " (" & Account & ")")
                'handle the deleted accounts
                ReDim Preserve iAccountIndex(iAccount.Items.Count - 1)
                iAccountIndex(iAccount.Items.Count - 1) = i
            End If
next_account:
        Next i

        ' With no usable account, the user is asked through string 32040 whether to call
        ' dbmail_0.MailAccount(0), and the combo is left empty.
        If iAccount.Items.Count = 0 Then
            If MsgBox(ResourceStrings.GetString(32040), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                Class5.dbmail_0.MailAccount(0)
            End If
        Else
            iAccount.SelectedItem = iAccount.Items.Item(0)
        End If

        For curcol = 0 To lvItems.Columns.Count - 1
            lvItems.Columns(curcol).ImageKey = ""
        Next curcol

        ' If there are no accounts, SelectedIndex is -1.
        iOldAccount = CShort(iAccount.SelectedIndex)

        iColumns = Class5.smethod_86("Setting", "RemoteList", "")

        vColumns = Split(iColumns, ",")
        ' Pads the split list to five entries, so a shorter or empty saved value falls back to the
        ' default width for each missing column. For example, with "1650,2000", columns three to
        ' five get 5000, 2000 and 1440 twips, which at 1440 twips per inch and 96 DPI makes the
        ' 1440 column 96 pixels wide.
        ReDim Preserve vColumns(4)
        ihdrx = lvItems.Columns.Add("", ResourceStrings.GetString(32084), CInt(VB6.TwipsToPixelsX(VB.IIf(vColumns(0) <> "", vColumns(0), 1650))))
        ihdrx = lvItems.Columns.Add("", ResourceStrings.GetString(33007), CInt(VB6.TwipsToPixelsX(VB.IIf(vColumns(1) <> "", vColumns(1), 2000))))
        ihdrx = lvItems.Columns.Add("", ResourceStrings.GetString(33009), CInt(VB6.TwipsToPixelsX(VB.IIf(vColumns(2) <> "", vColumns(2), 5000))))
        ihdrx = lvItems.Columns.Add("", ResourceStrings.GetString(33010), CInt(VB6.TwipsToPixelsX(VB.IIf(vColumns(3) <> "", vColumns(3), 2000))))
        ' The Tag tells the comparer how to compare this column; the fifth column is tagged
        ' "Number".
        ihdrx.Tag = "Date"
        ihdrx = lvItems.Columns.Add("", ResourceStrings.GetString(32001), CInt(VB6.TwipsToPixelsX(VB.IIf(vColumns(4) <> "", vColumns(4), 1440))))
        ihdrx.Tag = "Number"
        ihdrx = Nothing
        lvItems.GridLines = False
        lvItems.SmallImageList = FrmMain.ImageList1

        ' Lays the list out once before the first Resize event.
        frmRemote_Resize(sender, e)
    End Sub

    ''' <summary>
    ''' Clicking the same header twice toggles between ascending and descending. A new column keeps
    ''' the current direction, or uses ascending if none is set yet.
    ''' </summary>
    Private Sub lvItems_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles lvItems.ColumnClick
        Dim backupkey As String

        ' The focused item's key is kept so it can be scrolled back into view after the rows move.
        If lvItems.FocusedItem IsNot Nothing Then backupkey = lvItems.FocusedItem.Name()

        If e.Column = lLastSelected Then
            If lvItems.SortDirection = SortOrder.Ascending Then
                lvItems.SortDirection = SortOrder.Descending
            Else
                lvItems.SortDirection = SortOrder.Ascending
            End If
        Else
            lLastSelected = e.Column
            If lvItems.SortDirection = SortOrder.None Then lvItems.SortDirection = SortOrder.Ascending
        End If

        lvItems.ListViewItemSorter = New WinPIM15.ListViewItemComparer(e.Column, lvItems.SortDirection, lvItems)
        Class5.SortListView(lvItems, CShort(lLastSelected))

        If backupkey <> "" Then
            lvItems.Items.Item(backupkey).EnsureVisible()
        End If
    End Sub

    Private Sub lvItems_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lvItems.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            MailMenu.Show(Me.lvItems, e.X, e.Y)
        End If
        ' Runs after every click, so the buttons and the status counts follow the current item and
        ' selection counts.
        EnableControls(lvItems.Items.Count <> 0)
    End Sub

    Private Sub iRun_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles iRun.Click
        ' Stops when CheckMailAccount returns True.
        If Class5.CheckMailAccount() Then Exit Sub
        ' The dialog is shown before the busy check, so a click during a run only brings the
        ' dialog forward.
        FrmSendReceive.Show()
        Dim machinename As String = Class5.smethod_86("MailAccount" & CStr(iAccountIndex(iAccount.SelectedIndex)), "Mail", "")
        If FrmSendReceive.bBusy = True Then
        Else
            ' Marks count as sent once the run starts, so closing afterwards does not prompt.
            bData = False
            FrmSendReceive.SendReceiveMail(machinename, False, True, 3)
        End If
    End Sub

    Private Sub iReceive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles iReceive.Click
        DoReceive(sender)
    End Sub

    ''' <summary>
    ''' Shared by all five mark buttons and their menu twins. The sender's caption, with
    ''' "&amp;&amp;" turned back into "&amp;", becomes the first column of each selected row. Both
    ''' Delete entries add strikeout, and the two "not"/"never" entries turn the row gray
    ''' (&amp;H808080); every other entry makes it black and regular. The sender is late-bound, so
    ''' it needs Text and Name members.
    ''' </summary>
    Private Sub DoReceive(ByVal object_Renamed As Object)
        Dim i As Integer
        For i = 0 To lvItems.Items.Count - 1
            If lvItems.Items.Item(i).Selected Then
                lvItems.Items.Item(i).Text = VB.Replace(object_Renamed.text, "&&", "&")
                If (object_Renamed.name = "mDel" Or object_Renamed.name = "iDel") Then
                    lvItems.Items.Item(i).Font = New Font(lvItems.Items.Item(i).Font, Drawing.FontStyle.Strikeout)
                Else
                    lvItems.Items.Item(i).Font = New Font(lvItems.Items.Item(i).Font, Drawing.FontStyle.Regular)
                End If
                Select Case object_Renamed.Name
                    Case "iNotReceive", "iNeverReceive", "mNotReceived", "mNeverReceived" : lvItems.Items.Item(i).ForeColor = ColorTranslator.FromOle(&H808080)
                    Case Else : lvItems.Items.Item(i).ForeColor = ColorTranslator.FromOle(&H0)
                End Select
            End If
        Next
        ' Set even when no row was selected.
        bData = True
    End Sub

    Private Sub iNotReceive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles iNotReceive.Click
        DoReceive(sender)
    End Sub

    Private Sub iReceiveDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles iReceiveDel.Click
        DoReceive(sender)
    End Sub

    Private Sub iDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles iDel.Click
        DoReceive(sender)
    End Sub

    Private Sub iNeverReceive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles iNeverReceive.Click
        DoReceive(sender)
    End Sub

    ''' <summary>
    ''' Cancelling puts the old selection back, which raises this event again. Because bData is
    ''' still set and the index now equals iOldAccount, that second call exits at once.
    ''' </summary>
    Private Sub iAccount_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles iAccount.SelectedIndexChanged
        If bData Then
            If iOldAccount <> iAccount.SelectedIndex Then
                If VB.MsgBox(ResourceStrings.GetString(33108), MsgBoxStyle.Critical Or MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                    iAccount.SelectedItem = iAccount.Items.Item(iOldAccount)
                    Exit Sub
                End If
            Else
                Exit Sub
            End If
        End If
        ' Switching accounts discards the list shown for the previous account.
        EnableControls(False)
        iOldAccount = CShort(iAccount.SelectedIndex)
    End Sub

    Private Sub iAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles iAll.Click
        If iAccount.Text = "" Then Exit Sub
        ' The address is read before the prompt, so it comes from the account selected when the
        ' button was clicked.
        Dim machinename As String = Class5.smethod_86("MailAccount" & CStr(iAccountIndex(iAccount.SelectedIndex)), "Mail", "")

        If bData Then
            If VB.MsgBox(ResourceStrings.GetString(33108), MsgBoxStyle.Critical Or MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If
        FrmSendReceive.Show()
        If FrmSendReceive.bBusy = True Then Exit Sub
        ' Modes 1 and 2 differ in bFromSendReceive, a public flag read outside this form.
        bFromSendReceive = True
        EnableControls(False)
        FrmSendReceive.SendReceiveMail(machinename, False, True, 1)
    End Sub

    Private Sub iNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles iNew.Click
        If iAccount.Text = "" Then Exit Sub
        If bData Then
            If VB.MsgBox(ResourceStrings.GetString(33108), MsgBoxStyle.Critical Or MsgBoxStyle.Exclamation Or MsgBoxStyle.OkCancel) = MsgBoxResult.Cancel Then
                Exit Sub
            End If
        End If
        FrmSendReceive.Show()
        Dim machinename As String = Class5.smethod_86("MailAccount" & CStr(iAccountIndex(iAccount.SelectedIndex)), "Mail", "")
        If FrmSendReceive.bBusy = True Then Exit Sub
        bFromSendReceive = False
        Call EnableControls(False)
        FrmSendReceive.SendReceiveMail(machinename, False, True, 2)
    End Sub

    Private Sub mSelAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mSelAll.Click
        Dim i As Integer
        For i = 0 To lvItems.Items.Count - 1
            lvItems.Items.Item(i).Selected = True
        Next
        Call DisplaySelected()
    End Sub

    Private Sub mSelInv_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mSelInv.Click
        Dim i As Integer
        For i = 0 To lvItems.Items.Count - 1
            lvItems.Items.Item(i).Selected = Not lvItems.Items.Item(i).Selected
        Next
        Call DisplaySelected()
    End Sub

    Private Sub frmRemote_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Fills the space between the toolbar and the status bar, leaving a one-pixel gap under
        ' the toolbar.
        lvItems.SetBounds(ToolBar.Left, ToolBar.Height + 1, ToolBar.Width, StatusBar.Top - ToolBar.Height - ToolBar.Top - 1)
    End Sub

    Private Sub MailMenu_Opening(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MailMenu.Opening
        ' Menu strings are loaded only while this caption is still numeric, and are skipped once
        ' it holds text.
        If IsNumeric(mNotReceived.Text) Then Call Class5.common_0.ResourceLoadMenuStrings(MailMenu)
    End Sub

    Private Sub mNotReceived_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mNotReceived.Click
        iNotReceive_Click(sender, e)
    End Sub
    Private Sub mNeverReceived_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mNeverReceived.Click
        iNeverReceive_Click(sender, e)
    End Sub
    Private Sub mReceiveDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mReceiveDel.Click
        iReceiveDel_Click(sender, e)
    End Sub
    Private Sub mReceive_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mReceive.Click
        iReceive_Click(sender, e)
    End Sub
    Private Sub mDel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles mDel.Click
        iDel_Click(sender, e)
    End Sub

    ''' <summary>
    ''' Recomputes the button state and counts from the current item count.
    ''' </summary>
    Private Sub lvItems_ListChanged() Handles lvItems.SelectAllRequested
        EnableControls(lvItems.Items.Count <> 0)
    End Sub

    ''' <summary>Called by the send/receive dialog once it has filled the list: the buttons follow
    ''' whether the list has items, and the counts are shown.</summary>
    Public Sub UpdateStatus()
        lvItems_ListChanged()
    End Sub

    ''' <summary>Called by the send/receive dialog after it listed the server's mail anew: with
    ''' bDone closing no longer asks about marks, and the buttons follow whether the list has
    ''' items.</summary>
    Public Sub RefreshList(ByVal bDone As Boolean)
        ' With bDone False, pending marks are kept and still prompt on close.
        If bDone Then bData = False
        EnableControls(lvItems.Items.Count <> 0)
    End Sub
End Class
End Namespace
