' Lets the user choose a sync folder and user, checks the login against that folder's
' contacts.wpx, and saves folder, user, encoded password, sync mode and a checked-items bitmask
' under the "SyncFolder" ini section. Load fills the path combo from up to twelve recent-folder
' registry entries plus the saved sync folder, widens the combo's dropdown to fit the longest
' entry, and restores checkboxes and mode from the ini. Picking a path reopens that folder's
' database to refill the user combo. SyncConfirmed is set only at the end of the Start handler.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports CyveRo16
Namespace CyveRo
Partial Public Class FolderSyncForm
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' Public so code holding the form can read it after closing; it stays False when the form is
	''' closed with Escape.
	''' </summary>
	Public SyncConfirmed As Boolean
	
	Private Sub FolderSyncForm_Load(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles MyBase.Load
		Dim lpos As Integer
		
		Call AppState.MhtBuilder.ResourceLoadFormStrings(Me) 'Read strings from file
		
		' Recent folders are read as DataFolder1 to DataFolder12; blank entries and the current
		' data folder are skipped.
		For lpos = 1 To 12
			Dim folder As String
			folder = AppState.ReadRegistrySetting("CyveRo", "RecentDataFolder", "DataFolder" & lpos, "")
			If folder = "" Or folder = AppState.CurrentOptions.DataFolder Then
				GoTo NextFolder
			End If
			
			' Under license type 1, network drives and paths with a colon but no ":\" are dropped,
			' so "C:data" is skipped while "C:\data" is kept.
			If AppState.LicenseType = 1 Then
				Dim hasColon As Boolean
				Dim noDriveRoot As Boolean
				hasColon = (InStr(folder, ":") <> 0)
				noDriveRoot = (InStr(folder, ":\") = 0)
				If (AppState.GetPathDriveType(folder) = System.IO.DriveType.Network) Or (hasColon And noDriveRoot) Then
					GoTo NextFolder
				End If
			End If
			
			cboPath.Items.Add(folder)
			
NextFolder:
		Next
		
		Dim syncFolder As String
		syncFolder = AppState.GetIniSetting("SyncFolder", "Sync_Folder", "")
		' The saved sync folder is added if missing and then preselected.
		If syncFolder <> "" Then
			If cboPath.Items.Contains(syncFolder) = False Then cboPath.Items.Add(syncFolder)
			cboPath.Text = syncFolder
		End If
		
		Dim pass As Integer
		For pass = 0 To 1
			Dim itemIndex As Short
			Dim maxWidth As Integer
			Dim hwnd As System.IntPtr
			' Starting from the combo's own width keeps the sent width from ever being smaller
			' than the combo.
			maxWidth = cboPath.Width
			For itemIndex = 1 To cboPath.Items.Count
				' Get size of text
				Dim w As Integer
				Using g As System.Drawing.Graphics = CreateGraphics()
					' itemIndex counts from 1, so the list index is one less.
					w = g.MeasureString(GetItemString(cboPath, itemIndex - 1), Font).Width
				End Using
				' Get maximum width found.
				If w > maxWidth Then
					maxWidth = w
				End If
			Next
			maxWidth = maxWidth + 4
			
			hwnd = cboPath.Handle
			' The widest measured text plus 4 pixels is sent as message 352 to the combo's window
			' handle.
			AppState.SendMessageByLong(hwnd.ToInt32, 352, maxWidth, 0)
			
		Next
		Dim itm As ListView
		itm = ItemList
		itm.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.HeaderSize)
		itm.Items.Add(ResourceStrings.GetString(30110))
		itm.Items.Add(ResourceStrings.GetString(30111))
		itm.Items.Add(ResourceStrings.GetString(30115))
		itm.Items.Add(ResourceStrings.GetString(30117))
		itm.Items.Add(ResourceStrings.GetString(10414))
		Dim syncItems As Integer
		' Bit n of Sync_Items sets the checkbox of item n; the default 255 checks all five items.
		syncItems = AppState.GetIniSetting("SyncFolder", "Sync_Items", 255)
		For lpos = 0 To 4
			itm.Items.Item(lpos).Checked = AppState.IsBitSet(syncItems, lpos)
		Next
		itm = Nothing
		
		With SyncTypeCombo
			.Items.Add(ResourceStrings.GetString(50503))
			.Items.Add(ResourceStrings.GetString(50504))
			' Sync_Auto stores the index into the two mode entries, defaulting to the first.
			.SelectedIndex = AppState.GetIniSetting("SyncFolder", "Sync_Auto", 0)
		End With
	End Sub
	
	Private Sub cmdBrowse_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdBrowse.Click
		Dim fb As New FolderBrowserDialog
		Dim current_folder As String
		If cboPath.Text = "" Then
			current_folder = My.Application.Info.DirectoryPath
		Else
			current_folder = cboPath.Text
		End If
		
		' Tell them what to do.
		fb.Description = ResourceStrings.GetString(20708)
		
		' Let the user select a folder.
		If fb.ShowDialog() <> DialogResult.OK Then Exit Sub
		
		' Add \ to the end if needed.
		Dim txt As String
		txt = fb.SelectedPath
		' The trailing backslash lets "contacts.wpx" be appended directly when the path is later
		' opened.
		If txt = "" Then txt = current_folder
		If VB.Right(txt, 1) = "\" Then
		Else
			txt = txt & "\"
		End If
		
		' Choosing the current data folder leaves the combo as it was.
		If txt = AppState.CurrentOptions.DataFolder Then Exit Sub 'No change
		
		If cboPath.Items.Contains(txt) = False Then
			cboPath.Items.Add(txt)
		End If
		
		cboPath.Text = txt
	End Sub
	
	
	Private Sub cboPath_SelectedIndexChanged(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cboPath.SelectedIndexChanged
		' Errors from opening the database or reading users are passed over, which can leave the
		' user combo empty.
		On Error Resume Next
		
		Dim txtpath As String
		txtpath = cboPath.Text
		If txtpath = "" Then Exit Sub
		
		Call AppState.AppendBackslash(txtpath)
		' Restricted mode blocks network folders in the same way as license type 1.
		If AppState.LicenseType = 1 Or AppState.IsRestricted Then
			If (AppState.GetPathDriveType(txtpath) = System.IO.DriveType.Network) Or AppState.NetworkFolderBlocked Then
				Call MsgBox(ResourceStrings.GetString(20716), MsgBoxStyle.OkOnly Or MsgBoxStyle.Information Or MsgBoxStyle.MsgBoxHelp)
				Exit Sub
			End If
		End If
		
		Dim oDb As DBDirect
		oDb = New DBDirect
		
		cboUser.Items.Clear()
		oDb.OpenDB(txtpath & "contacts.wpx")
		Call FillUserCombo(oDb.GetUsersList, cboUser)
		If cboUser.Items.Count = 1 Then
			cboUser.SelectedIndex = 0
		End If
		oDb.CloseDB()
	End Sub
	
	Private Sub FillUserCombo(ByRef usersList As String, ByVal combo As System.Windows.Forms.ComboBox)
		Dim lpos As Short
		Dim parts() As String
		
		combo.Items.Clear()
		
		' The list holds three tab-separated fields per user and only the first of each group is
		' shown, so "ann,x,y,bob,x,y" with tabs gives ann and bob.
		parts = VB.Split(usersList, Chr(9))
		For lpos = 0 To UBound(parts) Step 3
			combo.Items.Add(parts(lpos))
		Next
	End Sub
	
	Private Sub cmdStart_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdStart.Click
		' A blank user is refused only when users exist; with an empty list nothing is saved, but
		' SyncConfirmed is still set.
		If cboUser.Text = "" And cboUser.Items.Count Then
			Call MsgBox(ResourceStrings.GetString(20709), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly)
			Exit Sub
		End If
		
		If cboPath.Text <> "" And cboUser.Text <> "" Then
			Dim oDb As DBDirect
			oDb = New DBDirect
			Dim path As String
			path = cboPath.Text
			
			Call AppState.AppendBackslash(path)
			oDb.OpenDB(path & "contacts.wpx")
			' A Login result of -1 means failure, and the database is closed before the message is
			' shown.
			If oDb.Login(cboUser.Text, txtPass.Text, "") = -1 Then
				oDb.CloseDB()
				Call MsgBox(ResourceStrings.GetString(30502), MsgBoxStyle.Exclamation Or MsgBoxStyle.OkOnly)
				Exit Sub
			End If
			
			Call AppState.SaveIniSetting("SyncFolder", "Sync_Folder", cboPath.Text)
			Call AppState.SaveIniSetting("SyncFolder", "Sync_User", cboUser.Text)
			Call AppState.SaveIniSetting("SyncFolder", "Sync_PWD", AppState.EncodePassword(txtPass.Text))
			
			Call AppState.SaveIniSetting("SyncFolder", "Sync_Auto", SyncTypeCombo.SelectedIndex)
			
			Dim itemIndex As Integer
			Dim syncItems As Integer
			' The mask starts at zero, so with items 0 and 2 checked it is saved as 5.
			For itemIndex = 0 To ItemList.Items.Count - 1
				If ItemList.Items.Item(itemIndex).Checked Then
					Call AppState.SetBit(syncItems, itemIndex)
				End If
			Next
			Call AppState.SaveIniSetting("SyncFolder", "Sync_Items", syncItems)
			
			oDb.CloseDB()
		End If
		
		SyncConfirmed = True
		Me.Close()
	End Sub
	
	Private Sub cmdHelp_Click(ByVal eventSender As Object, ByVal eventArgs As EventArgs) Handles cmdHelp.Click
		Call AppState.ShowHelpTopic(Me, 1001)
	End Sub
	
	Private Sub FolderSyncForm_KeyDown(ByVal eventSender As Object, ByVal eventArgs As KeyEventArgs) Handles MyBase.KeyDown
		If eventArgs.KeyCode = Keys.Escape Then
			Me.Close()
		End If
	End Sub
End Class
End Namespace
