' Syncs the organizer's contact, appointment, task and note databases with Outlook's default
' folder for each type and its subfolders, using late-bound Outlook COM objects. RunSync handles
' one item type (iSyncType 1 to 4) and, through OutlookSync and switchFinished, calls itself for
' the next type, so one call can walk all four types inside a single call chain. Each organizer
' row is linked to an Outlook item through its EntryID in the OLSync column. OLSyncTag holds the
' checksum of the "/"-joined field values last seen on both sides. prepareSync rebuilds hash (tag
' to ROWID), hash2 (unlinked rows) and hash3 (EntryID to ROWID) for each type, and every later
' step shares them. Outlook items travel as Chr(0)-separated field strings whose order matches the
' organizer's own Chr(0) and "/" tags, so the readers and builders for a type must change
' together, and all writes go into the "outlook" transaction that prepareSync opens and
' switchFinished commits.
Option Strict Off
Option Explicit On
Imports System.Text
Imports Microsoft.VisualBasic.Compatibility

Namespace WinPIM
	Partial Friend Class OutlookSyncer

		''' <summary>
		''' Maps each organizer row's "/" tag from makeItemTag(True) to its ROWID; when two rows
		''' share a tag only the first is kept. findNewItems uses it to link an unlinked Outlook
		''' item to an equal row.
		''' </summary>
		Private hash As Hashtable
		''' <summary>
		''' Rows present in hash but not linked to any Outlook item, with the ROWID as both key and
		''' value; filled at the end of prepareSync and emptied by ReconcileItems.
		''' </summary>
		Private hash2 As Hashtable
		''' <summary>
		''' Maps an Outlook EntryID stored in a row's OLSync column to that row's ROWID; a second
		''' row carrying the same EntryID is unlinked in loadMainItems instead of added.
		''' </summary>
		Private hash3 As Hashtable
		''' <summary>
		''' Shared checksum object: every use calls CalculateBytes and then reads Value, so Value
		''' always belongs to the latest call.
		''' </summary>
		Private m_icrc As WinPIM15.CRC
		''' <summary>
		''' Organizer field numbers for the 41 contact positions 0 to 40 of the Outlook contact
		''' string; filled by setArray and read when importing contacts and when building the
		''' contact tag.
		''' </summary>
		Private sFieldString() As Short
		''' <summary>
		''' Set by filterOutlookItems when no Outlook item of the type was left unlinked, which lets
		''' OutlookSync skip findNewItems.
		''' </summary>
		Private bFounded As Boolean
		''' <summary>
		''' True while RunSync is working, including the nested calls for the later types.
		''' </summary>
		Public _isRunning As Boolean
		''' <summary>
		''' Current record of each type, loaded by backupCurrentItem or created by the set...ItemTag
		''' methods; makeItemTag, getFieldItem, getMainPointer and padOutlookItemTag read the one
		''' that matches iSyncType.
		''' </summary>
		Private m_contact As WinPIM15.DBContact.Item
		Private m_appoint As WinPIM15.DBAppointment.Item
		Private m_task As WinPIM15.DBTask.Item
		Private m_note As WinPIM15.DBNote.Item
		''' <summary>
		''' Item type being synced: 1 contacts, 2 appointments, 3 tasks, 4 notes, as prepareSync's
		''' choice of database shows.
		''' </summary>
		Private iSyncType As Short
		''' <summary>
		''' Database object of the current type, set in prepareSync and used late-bound for queries,
		''' schema changes, deletes and the transaction.
		''' </summary>
		Private m_rs As Object
		''' <summary>
		''' Field index of the OLSync column (linked Outlook EntryID), found or created by
		''' checkSyncFields.
		''' </summary>
		Private m_iMaxOrg As Integer
		''' <summary>
		''' Field index of OLSyncTag, always one past OLSync; it holds the checksum of the last
		''' synced "/" tag.
		''' </summary>
		Private m_iMaxReverse As Integer
		''' <summary>
		''' Sync direction, read again from the SyncAction setting for each type.
		''' </summary>
		Private enumOperation As SyncDirection
		''' <summary>
		''' EntryIDs of every Outlook item of the current type in the default folder and its
		''' subfolders, Chr(0)-joined by findMailFolder.
		''' </summary>
		Private m_strOutlookItemId As String
		''' <summary>
		''' Time read from the LastSync setting, or Nothing when that setting is absent or not a
		''' date; reconciling deleted items only runs when it is set, and the Chr(0) tags leave out
		''' OLSync while it is Nothing.
		''' </summary>
		Private m_lastSync As Date
		''' <summary>
		''' Passed back unchanged in every ProgressChanged event.
		''' </summary>
		Private m_strClassName As String

		''' <summary>
		''' These values match the DefaultItemType numbers that findDefaultFolder compares; they are
		''' not the iSyncType numbers (notes are 5 here but 4 in iSyncType).
		''' </summary>
		Private Const OL_APPOINTMENT_ITEM As Short = 1
		Private Const OL_CONTACT_ITEM As Short = 2
		Private Const OL_TASK_ITEM As Short = 3
		Private Const OL_NOTE_ITEM As Short = 5

		''' <summary>
		''' Raised by findOutlook with a code of 21 to 24 per item type and a formatted resource
		''' text.
		''' </summary>
		Public Event StatusChanged As StatusHandler
		''' <summary>
		''' Raised with the class name when a run ends after notes, or at once when RunSync decides
		''' not to sync.
		''' </summary>
		Public Event ProgressChanged As ProgressHandler

		''' <summary>
		''' Outlook COM objects held for the whole run; Reset sets the application and namespace
		''' references to Nothing.
		''' </summary>
		Private mailObject As Object
		Private m_objFolder As Object
		Private m_nameSpace As Object
		''' <summary>
		''' The folder findMailFolder is scanning and its Items collection, which getFolderItemIds
		''' reads.
		''' </summary>
		Private m_currentFolder As Object
		Private m_itemCollection As Object

		''' <summary>
		''' Position i of an Outlook contact string maps to organizer field sFieldString(i).
		''' setContactItemTag, getContactCurTime and, through the tag, setOutlookContact all rely on
		''' this order, so changing one entry changes the mapping in all three. Example: position 0,
		''' the display name, maps to field 39, and position 29, Categories, maps to field 78.
		''' </summary>
		Private Sub setArray()
			sFieldString(0) = 39
			sFieldString(1) = 4
			sFieldString(2) = 5
			sFieldString(3) = 7
			sFieldString(4) = 8
			sFieldString(5) = 10
			sFieldString(6) = 11
			sFieldString(7) = 12
			sFieldString(8) = 13
			sFieldString(9) = 14
			sFieldString(10) = 15
			sFieldString(11) = 16
			sFieldString(12) = 17
			sFieldString(13) = 18
			sFieldString(14) = 19
			sFieldString(15) = 21
			sFieldString(16) = 22
			sFieldString(17) = 23
			sFieldString(18) = 24
			sFieldString(19) = 25
			sFieldString(20) = 26
			sFieldString(21) = 27
			sFieldString(22) = 28
			sFieldString(23) = 29
			sFieldString(24) = 30
			sFieldString(25) = 31
			sFieldString(26) = 32
			sFieldString(27) = 34
			sFieldString(28) = 37
			sFieldString(29) = 78
			sFieldString(30) = 43
			sFieldString(31) = 55
			sFieldString(32) = 56
			sFieldString(33) = 57
			sFieldString(34) = 58
			sFieldString(35) = 59
			sFieldString(36) = 3
			sFieldString(37) = 46
			sFieldString(38) = 33
			sFieldString(39) = 9
			sFieldString(40) = 20
		End Sub

		''' <summary>
		''' Loads the existing organizer record with ROWID iPointer into the field for iSyncType, so
		''' the tag and field helpers that follow read that row; any other type number leaves every
		''' field unchanged.
		''' </summary>
		Private Sub backupCurrentItem(ByVal iPointer As Integer)
			Select Case iSyncType
				Case 1
					m_contact = New WinPIM15.DBContact.Item(CStr(iPointer))
				Case 2
					m_appoint = New WinPIM15.DBAppointment.Item(CStr(iPointer))
				Case 3
					m_task = New WinPIM15.DBTask.Item(CStr(iPointer))
				Case 4
					m_note = New WinPIM15.DBNote.Item(CStr(iPointer))
			End Select
		End Sub

		''' <summary>
		''' Returns the 1-based position of str among hash's keys, in the order getKeyItem also
		''' uses, or 0 when str is absent. Each step copies all keys, so one lookup costs time in
		''' proportion to the square of the table size.
		''' </summary>
		Private Function findIndex(ByRef hash As Hashtable, ByVal str As String, Optional ByVal compare As CompareMethod = CompareMethod.Text) As Integer
			Dim i As Integer

			findIndex = 0
			For i = 1 To hash.Count
				If getKeyItem(i, hash) = str Then
					findIndex = i
					Exit For
				End If
			Next
		End Function

		Private Function findFromHashtable(ByRef hash As Hashtable, ByVal sIndex As String) As Boolean
			findFromHashtable = hash.ContainsKey(sIndex)
		End Function

		''' <summary>
		''' Writes a changed Outlook item into the row that backupCurrentItem already loaded; xVal
		''' False keeps the record and its OLSync value. This only happens when enumOperation is
		''' Both or ToOutlook, and notes are never updated here.
		''' </summary>
		Private Sub updateItem(ByRef objOrg As Object, ByVal iPointer As Integer)
			If enumOperation = SyncDirection.Both Or enumOperation = SyncDirection.ToOutlook Then
				Select Case iSyncType
					Case 4
					Case 1
						setContactItemTag(objOrg, iPointer, False)
					Case 2
						setAppointItemTag(objOrg, iPointer, False)
					Case 3
						setTaskItemTag(objOrg, iPointer, False)
				End Select
			End If
		End Sub

		''' <summary>
		''' Creates a new organizer row for an unlinked Outlook item whose fields start at
		''' objOrg(iPointer), and stores the item's EntryID in OLSync.
		''' </summary>
		Private Sub addItem(ByRef objOrg As Object, ByVal iPointer As Integer)
			Select Case iSyncType
				Case 1
					setContactItemTag(objOrg, iPointer, True)
				Case 2
					setAppointItemTag(objOrg, iPointer, True)
				Case 3
					setTaskItemTag(objOrg, iPointer, True)
				Case 4
					setNoteItemTag(objOrg, iPointer, True)
			End Select
		End Sub

		''' <summary>
		''' Copies a note's three fields (body, categories, EntryID) into m_note, first setting
		''' field 9 to 1 on a new record. OLSyncTag gets the checksum of body and categories joined
		''' by "/", the same text that getCurTime builds in filterOutlookItems.
		''' </summary>
		Private Sub setNoteItemTag(ByRef objOrg As Object, ByVal iPointer As Integer, ByVal xVal As Boolean)
			Dim str1 As String

			If xVal Then
				'从OLOutlook到Main，Main更新
				m_note = New WinPIM15.DBNote.Item
				m_note.SetField(9, 1)
			End If

			With m_note
				.SetField(1, Class5.smethod_65(objOrg(iPointer)))
				.SetField(2, objOrg(iPointer))
				.SetField(21, objOrg(iPointer + 1))
				.SetField(8, 3)
				.SetField(m_iMaxReverse, getCurTime(objOrg, iPointer, 2))

				' Save receives the body behind a MIME header and is only called for new notes, so
				' this text is only used on the import path.
				str1 = "MIME-Version: 1.0" & vbNewLine & vbNewLine & objOrg(iPointer)
				If xVal Then
					.SetField(m_iMaxOrg, objOrg(iPointer + 2))
					Call .Save(str1, True)
				End If
			End With
		End Sub

		''' <summary>
		''' Copies the 17-field Outlook task string at iPointer into m_task and saves it; m_task is
		''' a new record when xVal is True and the loaded row otherwise. getTaskCurTime reads the
		''' same fields back in the same positions, so an unchanged item produces the same "/" text
		''' on both sides.
		''' </summary>
		Private Sub setTaskItemTag(ByRef objOrg As Object, ByVal iPointer As Integer, ByVal xVal As Boolean)
			Dim iVal As Integer
			Dim bRev As Boolean

			If xVal Then
				'从OLOutlook到Main，Main更新
				m_task = New WinPIM15.DBTask.Item
			End If

			With m_task
				.SetField(4, objOrg(iPointer))
				.SetField(22, objOrg(iPointer + 1))
				'StartDate
				If objOrg(iPointer + 2) <> "" Then .SetField(1, CDate(objOrg(iPointer + 2)))
				'DueDate
				If objOrg(iPointer + 3) <> "" Then .SetField(2, CDate(objOrg(iPointer + 3)))
				'CompleteDate
				If objOrg(iPointer + 4) <> "" Then .SetField(12, CDate(objOrg(iPointer + 4)))
				'Complete
				.SetField(11, objOrg(iPointer + 5))

				' Field 7 stores the gap between the due date and the reminder as a Date built
				' from the OA difference; getTaskCurTime subtracts it from the due date to get the
				' reminder back. Example: a reminder two days before the due date stores a gap of
				' 2 days. With no due date or no reminder the field gets -1.
				If Val(objOrg(iPointer + 6)) >= 0 And objOrg(iPointer + 3) <> "" And objOrg(iPointer + 6) <> "" Then
					.SetField(7, Date.FromOADate(CDate(objOrg(iPointer + 3)).ToOADate - CDate(objOrg(iPointer + 6)).ToOADate))
				Else
					.SetField(7, -1)
				End If

				.SetField(9, objOrg(iPointer + 7))
				.SetField(10, objOrg(iPointer + 8))

				' Position 9 is the recurrence type from getRecurrenceString (1 to 4); an empty
				' value or 0 clears field 15 and leaves the end date, mask, interval and flag
				' untouched.
				If Val(objOrg(iPointer + 9)) <= 0 Then
					.SetField(15, 0)
				Else
					.SetField(15, objOrg(iPointer + 9))
					'ReminderTime
					If objOrg(iPointer + 10) <> "" Then
						.SetField(18, CDate(objOrg(iPointer + 10)))
					End If

					' For weekly recurrence the day mask goes through smethod_40, ClearBit,
					' ShiftRight and SetBit on bits 0 and 6. getTaskCurTime runs the mirror steps
					' (bit 6, ShiftLeft, bit 0) when it builds the tag, so the two must be changed
					' together.
					iVal = CInt(Val(objOrg(iPointer + 11)))
					If Val(objOrg(iPointer + 9)) = 2 Then
						bRev = Class5.smethod_40(iVal, 0)
						Class5.ClearBit(iVal, 0)
						Class5.ShiftRight(iVal, 1)
						If bRev Then Class5.SetBit(iVal, 6)
					End If
					.SetField(17, iVal)
					' Yearly recurrence (type 4) keeps the stored interval, because
					' getRecurrenceString always sends 0 for yearly.
					If objOrg(iPointer + 9) <> 4 Then
						.SetField(16, objOrg(iPointer + 12))
					End If
					' Position 13 is always empty in getTaskString, so a task coming from Outlook
					' sets field 19 to False.
					If objOrg(iPointer + 13) <> "" Then
						.SetField(19, True)
					Else
						.SetField(19, False)
					End If
				End If

				' Position 15 is the subject. Positions 0 to 15 are checksummed into OLSyncTag,
				' and position 16, the EntryID, becomes OLSync only for a new record.
				.SetField(3, objOrg(iPointer + 15))
				.SetField(m_iMaxReverse, getCurTime(objOrg, iPointer, 16))
				If xVal Then
					.SetField(m_iMaxOrg, objOrg(iPointer + 16))
				End If
				Call .Save(True)
			End With
		End Sub

		''' <summary>
		''' Copies the 12-field Outlook appointment string at iPointer into m_appoint and saves it.
		''' Positions 0 to 10 line up with getAppointCurTime, so the Outlook-side checksum and the
		''' saved row's checksum agree while neither side changes.
		''' </summary>
		Private Sub setAppointItemTag(ByRef objOrg As Object, ByVal iPointer As Integer, ByVal xVal As Boolean)
			Dim iVal As Integer
			Dim bRev As Boolean

			If xVal Then
				'从OLOutlook到Main，Main更新
				m_appoint = New WinPIM15.DBAppointment.Item
			End If

			With m_appoint
				.SetField(3, objOrg(iPointer))
				'Start Local
				.SetField(1, CDate(objOrg(iPointer + 1)))
				'End local
				.SetField(2, CDate(objOrg(iPointer + 2)))
				'Body
				.SetField(5, objOrg(iPointer + 3))

				'AllDayEvent
				If objOrg(iPointer + 4) <> "" Then
					' Position 4 is the reminder lead time in minutes, empty when Outlook has no
					' reminder; -1 in field 8 makes getAppointCurTime emit an empty field again.
					Dim iDuration As Integer
					iDuration = CInt(objOrg(iPointer + 4))
					.SetField(8, iDuration)
				Else
					.SetField(8, -1)
				End If

				.SetField(18, objOrg(iPointer + 5))
				' Positions 6 to 9 are the recurrence type, end date, day mask and interval; a
				' type of 0 or empty only clears field 13.
				If Val(objOrg(iPointer + 6)) <= 0 Then
					.SetField(13, 0)
				Else
					.SetField(13, objOrg(iPointer + 6))
					'ReminderTime
					If objOrg(iPointer + 7) <> "" Then
						.SetField(16, CDate(objOrg(iPointer + 7)))
					End If

					' Weekly masks are reordered here and reversed in getAppointCurTime, with the
					' same steps as in setTaskItemTag.
					iVal = CInt(Val(objOrg(iPointer + 8)))
					If Val(objOrg(iPointer + 6)) = 2 Then
						bRev = Class5.smethod_40(iVal, 0)
						Class5.ClearBit(iVal, 0)
						Class5.ShiftRight(iVal, 1)
						If bRev Then Class5.SetBit(iVal, 6)
					End If
					.SetField(15, iVal)
					If objOrg(iPointer + 6) <> 4 Then
						.SetField(14, objOrg(iPointer + 9))
					End If
				End If

				' Position 10 is Location. The checksum covers positions 0 to 10, and position 11
				' is the EntryID.
				.SetField(4, objOrg(iPointer + 10))
				.SetField(m_iMaxReverse, getCurTime(objOrg, iPointer, 11))
				If xVal Then
					.SetField(m_iMaxOrg, objOrg(iPointer + 11))
				End If
				Call .Save(True)
			End With
		End Sub

		''' <summary>
		''' Copies the 43-field Outlook contact string into m_contact through the sFieldString map.
		''' It also stores the birthday in field 51 when it parses as a date, the checksum of
		''' positions 0 to 41 in OLSyncTag and, for a new record, the EntryID in OLSync.
		''' </summary>
		Private Sub setContactItemTag(ByRef objOrg As Object, ByVal iPointer As Integer, ByVal xVal As Boolean)
			Dim iIdx As Short

			If xVal Then
				'从OLOutlook到Main，Main更新
				m_contact = New WinPIM15.DBContact.Item
				' New contacts go under parent 1, the folder whose tree loadMainItems(1) reads.
				m_contact.Parent = 1
			End If

			With m_contact
				For iIdx = 0 To 40
					.SetField(sFieldString(iIdx), objOrg(iPointer + iIdx))
				Next

				If IsDate(objOrg(iPointer + 41)) Then
					.SetField(51, CDate(objOrg(iPointer + 41)))
				End If

				.SetField(m_iMaxReverse, getCurTime(objOrg, iPointer, 42))
				If xVal Then
					.SetField(m_iMaxOrg, objOrg(iPointer + 42))
				End If
				Call .Save(True)
			End With
		End Sub

		''' <summary>
		''' Joins iLength values starting at objOrg(iPointer) with "/" and returns their checksum as
		''' text, the form OLSyncTag holds. Example: a note at iPointer 3 with iLength 2 hashes
		''' objOrg(3) &amp; "/" &amp; objOrg(4).
		''' </summary>
		Private Function getCurTime(ByRef objOrg As Object, ByVal iPointer As Integer, ByVal iLength As Integer) As String
			Dim iL As Integer
			Dim strA As String

			For iL = iPointer To iPointer + iLength - 1
				If iL <> iPointer Then
					strA = strA & "/" & objOrg(iL)
				Else
					strA = objOrg(iL)
				End If
			Next

			m_icrc.CalculateBytes(Encoding.Default.GetBytes(strA))
			getCurTime = CStr(m_icrc.Value)
		End Function

		''' <summary>
		''' Scans field names from index 1 until it finds OLSync or the first empty name. If OLSync
		''' is missing, OLSync and OLSyncTag are added as TEXT columns and take the index of that
		''' empty slot and the next one. Either way OLSyncTag is taken to be the index right after
		''' OLSync. Example: fields 1 to 20 named and 21 empty gives OLSync 21 and OLSyncTag 22.
		''' </summary>
		Private Sub checkSyncFields()
			Dim sSync As String = "OLSync"
			Dim sSyncTag As String = "OLSyncTag"
			Dim iIdx As Short
			Dim sName As String

			Do
				iIdx = iIdx + 1
				sName = m_rs.FieldName(iIdx)
				If sName = sSync Then Exit Do
				If sName = "" Then
					m_rs.Execute("ALTER TABLE main ADD " & sSync & " TEXT", True)
					m_rs.Execute("ALTER TABLE main ADD " & sSyncTag & " TEXT", True)
					m_iMaxOrg = iIdx
					m_iMaxReverse = iIdx + 1
					Exit Sub
				End If
			Loop

			m_iMaxOrg = iIdx
			m_iMaxReverse = iIdx + 1
		End Sub

		''' <summary>
		''' Fills hash with the tag of every non-deleted row, and hash3 with every row that already
		''' has an OLSync EntryID. Contacts skip folder rows (Type 9), and contacts and notes only
		''' read rows whose Parent is iParent or one of its subfolders. Tasks use the folder list
		''' from GetChildFolders(0), or all rows when that list is empty, and appointments take
		''' every row. On Error Resume Next means a failing statement does not stop the loop.
		''' </summary>
		Private Sub loadMainItems(ByVal iParent As Integer)
			On Error Resume Next
			Dim iIdx As Integer
			Dim arrID As Object
			Dim sTag As String
			Dim sResult As String
			Dim sParents As String

			Select Case iSyncType
				Case 1
					getFolderList(m_rs, iParent, sParents)
					sResult = m_rs.Query("select ROWID from [main] where Type<>'9' and DeletedTime='' and Parent in (" & sParents & ")")
				Case 3
					Class5.GetChildFolders(0, sParents, False, Class5.dbtask_0)
					If sParents = "" Then
						sResult = m_rs.Query("select ROWID from [main] where DeletedTime=''")
					Else
						sResult = m_rs.Query("select ROWID from [main] where DeletedTime='' and Parent in (" & sParents & ")")
					End If
				Case 4
					getFolderList(m_rs, iParent, sParents)
					sResult = m_rs.Query("select ROWID from [main] where DeletedTime='' and Parent in (" & sParents & ")")
				Case Else
					sResult = m_rs.Query("select ROWID from [main] where DeletedTime=''")
			End Select

			If sResult = "" Then Exit Sub

			' The query returns ROWIDs joined by Chr(0); each row is loaded so that makeItemTag
			' and getFieldItem read it.
			arrID = Split(sResult, Chr(0))
			For iIdx = 0 To UBound(arrID)
				backupCurrentItem(arrID(iIdx))
				sTag = makeItemTag(True)
				' Only the first row with a given tag is kept, so two equal rows cannot both be
				' linked by findNewItems.
				If Not hash.Contains(sTag) Then
					hash.Add(sTag, arrID(iIdx))
				End If
				If getFieldItem(m_iMaxOrg) <> "" Then
					If Not hash3.Contains(getFieldItem(m_iMaxOrg)) Then
						hash3.Add(getFieldItem(m_iMaxOrg), arrID(iIdx))
					Else
						' A second row with an EntryID already in hash3 is unlinked:
						' padOutlookItemTag("") clears its OLSync and refreshes OLSyncTag, so the
						' first row stays the link.
						padOutlookItemTag("")
					End If
				End If
			Next
		End Sub

		''' <summary>
		''' ROWID of the record loaded for the current type, used in the UPDATE statements of
		''' padOutlookItemTag.
		''' </summary>
		Private Function getMainPointer() As Integer
			Select Case iSyncType
				Case 1
					Return m_contact.GetPointer()
				Case 2
					Return m_appoint.GetPointer()
				Case 3
					Return m_task.GetPointer()
				Case 4
					Return m_note.GetPointer()
				Case Else
					Return m_rs.GetPointer()
			End Select
		End Function

		Private Function getFieldItem(ByVal xNum As Integer) As String
			Select Case iSyncType
				Case 1
					Return m_contact.GetField(xNum)
				Case 2
					Return m_appoint.GetField(xNum)
				Case 3
					Return m_task.GetField(xNum)
				Case 4
					Return m_note.GetField(xNum)
				Case Else
					Return m_rs.GetField(xNum)
			End Select
		End Function

		''' <summary>
		''' Builds the quoted Parent list for an IN clause: iParent plus every descendant folder
		''' found among the Type 9 rows, in query order. Example: with folder rows returned as 5
		''' (under 1), 7 (under 1) and 8 (under 5), the list is "'1','5','8','7'".
		''' </summary>
		Private Sub getFolderList(ByRef objDB As Object, ByVal iParent As Integer, ByRef sParents As String)
			Dim arrFolder As Object
			Dim sResult As String

			sResult = objDB.Query("select ROWID,Parent from [main] where DeletedTime='' and Type='9'")
			arrFolder = Split(sResult, Chr(0))
			addChildFolders(iParent, sParents, arrFolder)
		End Sub

		''' <summary>
		''' Walks the same folder array depth first at each level, where each entry is a ROWID and a
		''' Parent separated by Chr(1). The Parent links must form a tree, since a cycle would
		''' recurse without end.
		''' </summary>
		Private Sub addChildFolders(ByVal iParent As Integer, ByRef sParents As String, ByRef arrFolder As Object)
			Dim iIdx As Short
			Dim arrItem As Object

			appendString(sParents, "'" & iParent & "'", ",")
			For iIdx = 0 To UBound(arrFolder)
				arrItem = Split(arrFolder(iIdx), Chr(1))
				If arrItem(1) = iParent Then
					addChildFolders(arrItem(0), sParents, arrFolder)
				End If
			Next
		End Sub

		''' <summary>
		''' Appends sItem after sSplit, or without sSplit when sTarget is empty; with bSkipEmpty an
		''' empty sItem is dropped. Example: "a" plus "b" with Chr(0) gives "a" &amp; Chr(0) &amp;
		''' "b".
		''' </summary>
		Private Sub appendString(ByRef sTarget As String, ByVal sItem As String, Optional ByVal sSplit As String = ",", Optional ByRef bSkipEmpty As Boolean = False)
			If bSkipEmpty And sItem = "" Then Exit Sub
			If sTarget <> "" Then
				sTarget = sTarget & sSplit
			End If
			sTarget = sTarget & sItem
		End Sub

		''' <summary>
		''' Stores the link sString (an EntryID, or empty to unlink) together with the checksum of
		''' the loaded row's current "/" tag. If OLSync already equals sString, only OLSyncTag is
		''' written, and only when it differs; otherwise both columns are set, with single quotes
		''' doubled for SQL. The row must already be loaded by backupCurrentItem or a set...ItemTag
		''' call.
		''' </summary>
		Private Sub padOutlookItemTag(ByVal sString As String)
			m_icrc.CalculateBytes(Encoding.Default.GetBytes(makeItemTag(True)))
			If getFieldItem(m_iMaxOrg) = sString Then
				If getFieldItem(m_iMaxReverse) <> CStr(m_icrc.Value) Then
					m_rs.Execute("update main set OLSyncTag='" & m_icrc.Value & "' where ROWID='" & getMainPointer() & "'", True)
				End If
			Else
				m_rs.Execute("update main set OLSync='" & Replace(sString, "'", "''") & "',OLSyncTag='" & m_icrc.Value & "' where ROWID='" & getMainPointer() & "'", True)
			End If
		End Sub

		''' <summary>
		''' Picks the tag builder for iSyncType: xVal True gives the "/" form used for matching and
		''' checksums, and False gives the Chr(0) form that writeOutlookItem splits. Notes have no
		''' builder and get no text.
		''' </summary>
		Private Function makeItemTag(ByVal xVal As Boolean) As String
			Select Case iSyncType
				Case 1
					makeItemTag = getContactCurTime(xVal)
				Case 2
					makeItemTag = getAppointCurTime(xVal)
				Case 3
					makeItemTag = getTaskCurTime(xVal)
				Case 4
			End Select
		End Function

		''' <summary>
		''' Builds the task tag in getTaskString's field order, leaving out the EntryID. Recurrence
		''' mask and interval are normalized the way getRecurrenceString treats Outlook's values.
		''' With xVal False two more fields follow: field 30 and, once a LastSync exists, OLSync.
		''' </summary>
		Private Function getTaskCurTime(ByVal xVal As Boolean) As String
			Dim strSplit As String
			Dim strResult As String
			Dim dTime As Date
			Dim iVal As Integer
			Dim bRev As Boolean
			Dim xItem As Short

			If xVal = True Then
				strSplit = "/"
			Else
				strSplit = Chr(0)
			End If

			With m_task
				strResult = .GetField(4)
				strResult = strResult & strSplit & sortList(.GetField(22))
				'StartDate
				dTime = .GetField(1)
				' An unset Date equals Nothing and gives an empty field, as getDateString does for
				' Outlook's unset dates.
				If dTime = Nothing Then
					strResult = strResult & strSplit
				Else
					strResult = strResult & strSplit & Class5.FormatDbDate(dTime, False)
				End If
				'DueDate
				dTime = .GetField(2)
				If dTime = Nothing Then
					strResult = strResult & strSplit
				Else
					strResult = strResult & strSplit & Class5.FormatDbDate(dTime, False)
				End If
				'CompleteDate
				dTime = .GetField(12)
				If dTime = Nothing Then
					strResult = strResult & strSplit
				Else
					strResult = strResult & strSplit & Class5.FormatDbDate(dTime, False)
				End If
				'Complete
				strResult = strResult & strSplit & .GetField(11)

				' Field 7 is the due-to-reminder gap that setTaskItemTag stores. A negative value
				' gives an empty reminder field; otherwise subtracting its days from the due date
				' gives the reminder time back.
				If Not (.GetField(7) >= 0) Then
					strResult = strResult & strSplit
				Else
					strResult = strResult & strSplit & Class5.FormatDbDate(DateAdd(DateInterval.Day, -.GetField(7), .GetField(2)), False)
				End If

				strResult = strResult & strSplit & .GetField(9)
				' Together with field 9 this matches getTaskString's status pair: 2 and 100 for a
				' complete task, 0 and 0 otherwise.
				strResult = strResult & strSplit & getAllAlarmType()

				' Without recurrence, six empty fields stand in for type, end date, mask,
				' interval, flag and start date, the same count that getTaskString emits.
				If Not (.GetField(15) > 0) Then
					strResult = strResult & New String(strSplit, 6)
				Else
					strResult = strResult & strSplit & .GetField(15)

					'ReminderTime
					dTime = .GetField(18)
					If dTime <> Nothing Then
						strResult = strResult & strSplit & Class5.FormatDbDate(dTime, False)
					Else
						strResult = strResult & strSplit
					End If

					iVal = .GetField(17)
					If .GetField(15) = 2 Then
						bRev = Class5.smethod_40(iVal, 6)
						Class5.ClearBit(iVal, 6)
						Class5.ShiftLeft(iVal, 1)
						If bRev Then Class5.SetBit(iVal, 0)
					' Monthly and yearly keep only masks 0, 1 and 3 and turn others into 0, and
					' daily turns anything above 1 into 0; getRecurrenceString only produces 0 or
					' 1 for these types.
					ElseIf .GetField(15) = 3 Or .GetField(15) = 4 Then
						Select Case iVal
							Case 0, 1, 3
							Case Else
								iVal = 0
						End Select
					ElseIf iVal > 1 Then
						iVal = 0
					End If
					strResult = strResult & strSplit & iVal

					' An interval of 0 is sent as 1, and yearly always as 0, as
					' getRecurrenceString does.
					xItem = .GetField(16)
					If xItem = 0 Then xItem = 1
					If .GetField(15) = 4 Then xItem = 0
					strResult = strResult & strSplit & xItem

					'RepeatFlag
					If Not CBool(.GetField(19)) Then
						strResult = strResult & strSplit
					Else
						strResult = strResult & strSplit & "1"
					End If

					' The pattern start is field 1, the start date, or field 25 when the start
					' date is the zero time value.
					If .GetField(1) <> #12:00:00 AM# Then
						strResult = strResult & strSplit & Class5.FormatDbDate(.GetField(1), False)
					Else
						strResult = strResult & strSplit & Class5.FormatDbDate(.GetField(25), False)
					End If
				End If

				strResult = strResult & strSplit & .GetField(3)
				If Not xVal Then
					strResult = strResult & strSplit & .GetField(30) & strSplit
					' Before any LastSync the OLSync value is left out; writeOutlookItem never
					' reads these trailing fields.
					If m_lastSync = Nothing Then
						strResult = strResult & ""
					Else
						strResult = strResult & .GetField(m_iMaxOrg)
					End If
				End If
			End With

			getTaskCurTime = strResult
		End Function

		'根据重复类型,获取提前提醒时间
		Private Function getAllAlarmType() As Short
			' Field 9 of 2 gives 100 and 0 gives 0, matching the percentages getTaskString reports
			' for complete and open tasks; other values pass field 10 through.
			If m_task.GetField(9) = 2 Then
				getAllAlarmType = 100
			ElseIf m_task.GetField(9) = 0 Then
				getAllAlarmType = 0
			Else
				getAllAlarmType = m_task.GetField(10)
			End If
		End Function

		''' <summary>
		''' Builds the appointment tag in getAppointString's order, leaving out the EntryID:
		''' subject, start, end, body, reminder minutes, sorted categories, four recurrence fields
		''' and location. With xVal False, field 26 and, after a LastSync, OLSync follow.
		''' </summary>
		Private Function getAppointCurTime(ByVal xVal As Boolean) As String
			Dim strSplit As String
			Dim strResult As String
			Dim dTime As Date
			Dim iVal As Integer
			Dim bRev As Boolean
			Dim xItem As Short

			If xVal = True Then
				strSplit = "/"
			Else
				strSplit = Chr(0)
			End If

			With m_appoint
				strResult = .GetField(3)
				'Start local
				strResult = strResult & strSplit & VB6.Format(.GetField(1), "YYYY-MM-DD HH:NN")
				'End local
				strResult = strResult & strSplit & VB6.Format(.GetField(2), "YYYY-MM-DD HH:NN")
				'Body
				strResult = strResult & strSplit & .GetField(5)

				'AllDayEvent
				If Not (.GetField(8) >= 0) Then
					strResult = strResult & strSplit
				Else
					Dim iL As Integer
					iL = .GetField(8)
					strResult = strResult & strSplit & iL
				End If
				strResult = strResult & strSplit & sortList(.GetField(18))

				' Without recurrence, four empty fields match what getRecurrenceString gives for a
				' non-recurring item.
				If Not (.GetField(13) > 0) Then
					strResult = strResult & New String(strSplit, 4)
				Else
					strResult = strResult & strSplit & .GetField(13)

					dTime = .GetField(16)
					If dTime <> Nothing Then
						strResult = strResult & strSplit & Class5.FormatDbDate(dTime, False)
					Else
						strResult = strResult & strSplit
					End If

					' The weekly mask is turned back into Outlook's order, undoing the step in
					' setAppointItemTag.
					iVal = .GetField(15)
					If .GetField(13) = 2 Then
						bRev = Class5.smethod_40(iVal, 6)
						Class5.ClearBit(iVal, 6)
						Class5.ShiftLeft(iVal, 1)
						If bRev Then Class5.SetBit(iVal, 0)
					ElseIf .GetField(13) = 3 Or .GetField(13) = 4 Then
						Select Case iVal
							Case 0, 1, 3
							Case Else
								iVal = 0
						End Select
					ElseIf iVal > 1 Then
						iVal = 0
					End If
					strResult = strResult & strSplit & iVal

					xItem = .GetField(14)
					If xItem = 0 Then xItem = 1
					If .GetField(13) = 4 Then xItem = 0
					strResult = strResult & strSplit & xItem
				End If

				strResult = strResult & strSplit & .GetField(4)
				If Not xVal Then
					strResult = strResult & strSplit & .GetField(26) & strSplit
					If m_lastSync = Nothing Then
						strResult = strResult & ""
					Else
						strResult = strResult & .GetField(m_iMaxOrg)
					End If
				End If
			End With

			getAppointCurTime = strResult
		End Function

		''' <summary>
		''' Builds the contact tag through the sFieldString map in getContactString's order, leaving
		''' out the EntryID: positions 0 to 28, sorted categories, positions 30 to 40 and the
		''' birthday. With xVal False, field 86 and, after a LastSync, OLSync follow.
		''' </summary>
		Private Function getContactCurTime(ByVal xVal As Boolean) As String
			Dim iL As Short
			Dim strSplit As String
			Dim strResult As String

			If xVal = True Then
				strSplit = "/"
			Else
				strSplit = Chr(0)
			End If

			With m_contact
				For iL = 0 To 28
					If iL <> 0 Then
						strResult = strResult & strSplit
					End If
					strResult = strResult & .GetField(sFieldString(iL))
					' Only one vbNewLine is cut, and only from the end of the text built so far,
					' so a field ending in two line breaks keeps one.
					If Right(strResult, 2) = vbNewLine Then
						strResult = Left(strResult, Len(strResult) - 2)
					End If
				Next

				strResult = strResult & strSplit & sortList(.GetField(78))
				strResult = strResult & strSplit & .GetField(sFieldString(30))

				For iL = 31 To 40
					strResult = strResult & strSplit & .GetField(sFieldString(iL))
					If Right(strResult, 2) = vbNewLine Then
						strResult = Left(strResult, Len(strResult) - 2)
					End If
				Next

				' An unset birthday is the zero time value and gives an empty field, as
				' getContactString does for Outlook's unset birthday.
				If .GetField(51) <> #12:00:00 AM# Then
					strResult = strResult & strSplit & Class5.FormatDbDate(.GetField(51), False)
				Else
					strResult = strResult & strSplit & ""
				End If

				If Not xVal Then
					strResult = strResult & strSplit & .GetField(86) & strSplit
					If m_lastSync = Nothing Then
						strResult = strResult & ""
					Else
						strResult = strResult & .GetField(m_iMaxOrg)
					End If
				End If
			End With

			getContactCurTime = strResult
		End Function

		''' <summary>
		''' Trims each comma-separated entry and, when there are two or more, sorts them
		''' case-insensitively and rejoins them with ", ", so the same categories in a different
		''' order give the same tag. Example: "Work, home ,Alpha" gives "Alpha, home, Work". A
		''' single entry comes back as given, untrimmed, and an empty list gives no text.
		''' </summary>
		Private Function sortList(ByVal sList As String) As String
			Dim arrList As Object
			Dim iL As Integer
			Dim iC As Integer
			Dim sTemp As String

			If sList <> "" Then
				arrList = Split(sList, ",")
				For iL = 0 To UBound(arrList)
					arrList(iL) = Trim(arrList(iL))
				Next

				If UBound(arrList) = 0 Then
					sortList = sList
				Else
					For iL = 0 To UBound(arrList)
						For iC = iL + 1 To UBound(arrList)
							If StrComp(arrList(iL), arrList(iC), CompareMethod.Text) = 1 Then
								sTemp = arrList(iC)
								arrList(iC) = arrList(iL)
								arrList(iL) = sTemp
							End If
						Next
					Next

					sTemp = ""
					For iL = 0 To UBound(arrList)
						If sTemp <> "" Then
							sTemp = sTemp & ", "
						End If
						sTemp = sTemp & arrList(iL)
					Next
					sortList = sTemp
				End If
			End If
		End Function

		Private Sub pulshSyncTagCode()
			setArray()
		End Sub

		''' <summary>
		''' Creates the three tables and the checksum object, and sizes sFieldString to 41 entries
		''' (0 to 40) before setArray fills it.
		''' </summary>
		Public Sub New()
			MyBase.New()

			hash = New Hashtable
			hash2 = New Hashtable
			hash3 = New Hashtable
			m_icrc = New WinPIM15.CRC
			ReDim sFieldString(40)
			pulshSyncTagCode()
		End Sub

		''' <summary>
		''' Handles rows linked to an Outlook item that is no longer among sItemIds. With ToOutlook
		''' the row is deleted, and with FromOutlook its EntryID goes into sChanged so that
		''' syncChangedItems recreates the item. With Both the row is deleted only if its current
		''' tag checksum still equals OLSyncTag; otherwise the item is recreated. For Both and
		''' FromOutlook it then unlinks the hash2 rows and returns their ROWIDs, Chr(0)-joined.
		''' </summary>
		Public Function ReconcileItems(ByVal sItemIds As String, ByRef sChanged As String) As String
			' isset is indexed by the findIndex positions 1 to hash3.Count; slot 0 stays unused.
			Dim isset(hash3.Count) As Boolean
			Dim iIdx As Integer
			Dim sResult As String
			Dim sTag As String
			Dim bDelete As Boolean
			Dim arrID As Object
			Dim bFound() As Boolean

			If sItemIds <> "" Then
				arrID = Split(sItemIds, Chr(0))
				If sItemIds <> "" Then
					ReDim bFound(UBound(arrID))
				End If
				For iIdx = 0 To UBound(arrID)
					If findFromHashtable(hash3, arrID(iIdx)) Then
						bFound(iIdx) = True
						isset(findIndex(hash3, arrID(iIdx))) = True
					End If
				Next
			End If

			' Walks the hash3 positions from last to first; getKeyItem and getItemItem rebuild the
			' key and value lists on each call and read them at the same position.
			For iIdx = hash3.Count To 1 Step -1
				If Not isset(iIdx) Then
					bDelete = False
					If enumOperation = SyncDirection.ToOutlook Then
						backupCurrentItem(getItemItem(iIdx, hash3))
						sTag = makeItemTag(True)
						bDelete = True
					ElseIf enumOperation = SyncDirection.FromOutlook Then
						appendString(sChanged, getKeyItem(iIdx, hash3), Chr(0))
					ElseIf enumOperation = SyncDirection.Both Then
						backupCurrentItem(getItemItem(iIdx, hash3))
						sTag = makeItemTag(True)
						m_icrc.CalculateBytes(Encoding.Default.GetBytes(sTag))
						' Val of the stored OLSyncTag text is compared with the fresh checksum;
						' equal means the row was not edited since it was last synced.
						If m_icrc.Value <> Val(getFieldItem(m_iMaxReverse)) Then
							appendString(sChanged, getKeyItem(iIdx, hash3), Chr(0))
						Else
							bDelete = True
						End If
					End If

					' Deleting drops the row's tag from hash, clears its link while the row is
					' still loaded, deletes the row and removes its EntryID from hash3.
					If bDelete Then
						If findFromHashtable(hash, sTag) Then
							hash.Remove(sTag)
						End If
						padOutlookItemTag("")
						m_rs.Delete(getItemItem(iIdx, hash3))
						hash3.Remove(getKeyItem(iIdx, hash3))
					End If
				End If
			Next

			' Rows that were never linked go through padOutlookItemTag("") so OLSyncTag holds
			' their current checksum, and their ROWIDs are returned for syncMainItems.
			For iIdx = hash2.Count To 1 Step -1
				If enumOperation = SyncDirection.Both Or enumOperation = SyncDirection.FromOutlook Then
					If sResult <> "" Then
						sResult = sResult & Chr(0)
					End If
					sResult = sResult & getKeyItem(iIdx, hash2)
					backupCurrentItem(getItemItem(iIdx, hash2))
					padOutlookItemTag("")
				End If
				hash2.Remove(iIdx)
			Next

			ReconcileItems = sResult
		End Function

		''' <summary>
		''' Returns the key at 1-based position iIndex; Hashtable enumerates Keys and Values in the
		''' same order, so getItemItem at the same position returns the matching value.
		''' </summary>
		Private Function getKeyItem(ByVal iIndex As Integer, ByRef xObj As Hashtable) As String
			Dim objName As ArrayList

			objName = New ArrayList(xObj.Keys)

			getKeyItem = objName.Item(iIndex - 1)
		End Function

		Private Function getItemItem(ByVal iIndex As Integer, ByRef xObj As Hashtable) As String
			Dim objName As ArrayList

			objName = New ArrayList(xObj.Values)

			getItemItem = objName.Item(iIndex - 1)
		End Function

		''' <summary>
		''' Sets the Outlook application and namespace references to Nothing and clears the running
		''' flag; the folder references stay.
		''' </summary>
		Public Sub Reset()
			mailObject = Nothing
			m_nameSpace = Nothing
			_isRunning = False
		End Sub

		''' <summary>
		''' Syncs item type iType and then, through switchFinished, each later type up to 4 by
		''' calling itself. It only syncs when strClassName is empty or smethod_86 returns a
		''' non-zero Sync_Auto value; otherwise it raises ProgressChanged at once and syncs nothing.
		''' </summary>
		Public Sub RunSync(ByVal iType As Short, ByVal strClassName As String)
			m_strClassName = strClassName
			If Not (m_strClassName <> "" And Class5.smethod_86("SyncOutlook", "Sync_Auto", 0) = 0) Then
				_isRunning = True
				' A missing or malformed LastSync counts as a first run, which skips
				' ReconcileItems.
				If IsDate(Class5.smethod_86("SyncOutlook", "LastSync", "")) Then
					m_lastSync = CDate(Class5.smethod_86("SyncOutlook", "LastSync", ""))
				Else
					m_lastSync = Nothing
				End If
				iSyncType = iType
				Dim iSyncFolders As Integer

				iSyncFolders = Class5.smethod_86("SyncOutlook", "SyncItem", 255)
				' A new Outlook application object and MAPI namespace are obtained on every type
				' step.
				mailObject = CreateObject("Outlook.Application")
				m_nameSpace = mailObject.GetNamespace("MAPI")

				' smethod_40, given the SyncItem value (default 255) and iType - 1, decides
				' whether this type is enabled. A disabled type or a missing Outlook folder moves
				' on to the next type, and after notes switchFinished ends the run.
				If Not Class5.smethod_40(iSyncFolders, iType - 1) Then
					If iSyncType <> 4 Then
						RunSync(iSyncType + 1, m_strClassName)
					Else
						switchFinished()
					End If
				ElseIf Not findOutlook() Then
					If iSyncType <> 4 Then
						RunSync(iSyncType + 1, m_strClassName)
					Else
						switchFinished()
					End If
				Else
					' EntryIDs are gathered fresh from the default folder and all its subfolders
					' before OutlookSync reads them.
					m_strOutlookItemId = ""
					findMailFolder(m_objFolder)
					OutlookSync()
				End If
				' Reached only after the nested calls for all later types have returned.
				_isRunning = False
			Else
				RaiseEvent ProgressChanged(m_strClassName)
			End If
		End Sub

		''' <summary>
		''' Commits the current type's changes, then starts the next type or, after notes, records
		''' LastSync. LastSync is the current time plus 3 seconds, so a run ending at 10:00:00
		''' records 10:00:03. ProgressChanged is raised once a run, after the notes, the last type.
		''' </summary>
		Private Sub switchFinished()
			Select Case iSyncType
				Case 1
					CType(Class5.dbcontact_0, WinPIM15.DBDirect).Commit("outlook")
				Case 2
					CType(Class5.dbappointment_0, WinPIM15.DBDirect).Commit("outlook")
				Case 3
					CType(Class5.dbtask_0, WinPIM15.DBDirect).Commit("outlook")
				Case 4
					Class5.dbnote_0.Commit("outlook")
			End Select
			If iSyncType = 4 Then
				Class5.smethod_87("SyncOutlook", "LastSync", VB6.Format(DateAdd(DateInterval.Second, 3, Now), "YYYY-MM-DD HH:NN:SS"))
				RaiseEvent ProgressChanged(m_strClassName)
			Else
				iSyncType = iSyncType + 1
				RunSync(iSyncType, m_strClassName)
			End If
		End Sub

		''' <summary>
		''' prepareSync runs first and builds the tables. On runs after the first, deleted Outlook
		''' items and never-linked rows are handled next. Then the current Outlook items are
		''' compared, and last the unmatched ones are linked or imported. findNewItems only sees the
		''' items that filterOutlookItems found unlinked.
		''' </summary>
		Private Sub OutlookSync()
			prepareSync()
			Dim sItems As String
			Dim sList As String
			Dim sChanged As String

			If m_lastSync <> Nothing Then
				sList = m_strOutlookItemId
				' Items exported by syncChangedItems or syncMainItems get EntryIDs that are not in
				' m_strOutlookItemId, so getOutlookItems does not read them again in this run.
				sList = ReconcileItems(sList, sChanged)
				syncChangedItems(sChanged)
				syncMainItems(sList)
			End If

			sItems = getOutlookItems()
			sItems = filterOutlookItems(sItems)
			sList = ""
			' When every Outlook item was already linked there is nothing to match or import.
			If Not bFounded Then
				sList = findNewItems(sItems)
				If sList <> "" Then
					importNewItems(sList)
				End If
				switchFinished()
				Exit Sub
			End If
			switchFinished()
		End Sub

		''' <summary>
		''' Readies one item type: its database, the direction (SyncAction: 0 both ways, 1 from
		''' Outlook, 2 to Outlook), the OLSync columns and the organizer rows. Rows not linked to an
		''' Outlook item go into hash2 (ROWID both as key and value) for syncMainItems. The
		''' "outlook" transaction is committed by switchFinished.
		''' </summary>
		Private Sub prepareSync()
			Select Case iSyncType
				Case 1
					m_rs = Class5.dbcontact_0
				Case 2
					m_rs = Class5.dbappointment_0
				Case 3
					m_rs = Class5.dbtask_0
				Case 4
					m_rs = Class5.dbnote_0
			End Select
			enumOperation = CType(CInt(Class5.smethod_86("SyncOutlook", "SyncAction", 0)), SyncDirection)
			hash.Clear()
			hash2.Clear()
			hash3.Clear()
			bFounded = False
			m_rs.BeginTransaction("outlook")
			checkSyncFields()
			loadMainItems(1)

			' Only rows kept in hash are scanned, so a row whose tag duplicates an earlier row's
			' tag never reaches hash2.
			Dim linked As New ArrayList(hash3.Values)
			For Each sRow As String In hash.Values
				If Not linked.Contains(sRow) And Not hash2.Contains(sRow) Then hash2.Add(sRow, sRow)
			Next
		End Sub

		''' <summary>
		''' The number of Chr(0) fields of one Outlook item string, its EntryID being the last.
		''' </summary>
		Private Function getItemWidth() As Integer
			Select Case iSyncType
				Case 1
					Return 43
				Case 2
					Return 12
				Case 3
					Return 17
				Case Else
					Return 3
			End Select
		End Function

		''' <summary>
		''' sChanged holds OLSync values whose Outlook item is gone while the organizer row is kept;
		''' each row gets a new Outlook item. Notes only come from Outlook (they have no tag).
		''' </summary>
		Private Sub syncChangedItems(ByVal sChanged As String)
			If sChanged = "" Or iSyncType = 4 Then Exit Sub
			Dim arrID As Object = Split(sChanged, Chr(0))
			Dim iIdx As Integer
			For iIdx = 0 To UBound(arrID)
				' Each EntryID maps to the row it was linked to; exportItem creates a new Outlook
				' item and relinks the row to it.
				If findFromHashtable(hash3, arrID(iIdx)) Then exportItem(hash3(arrID(iIdx)))
			Next
		End Sub

		''' <summary>
		''' sList holds the ROWIDs of organizer rows with no Outlook item yet. A row equal to an
		''' Outlook item (the same "/" tag, as GetItemPath gives it) is linked to it; the others get
		''' a new Outlook item.
		''' </summary>
		Private Sub syncMainItems(ByVal sList As String)
			If sList = "" Or iSyncType = 4 Then Exit Sub
			Dim hashOutlook As New Hashtable
			Dim arrID As Object = Split(m_strOutlookItemId, Chr(0))
			Dim iIdx As Integer
			Dim sTag As String
			For iIdx = 0 To UBound(arrID)
				' Each current Outlook item's "/" path is read again from Outlook; the first item
				' with a given path wins.
				If arrID(iIdx) <> "" Then sTag = GetItemPath(arrID(iIdx))
				If sTag <> "" AndAlso Not hashOutlook.Contains(sTag) Then hashOutlook.Add(sTag, arrID(iIdx))
			Next

			arrID = Split(sList, Chr(0))
			For iIdx = 0 To UBound(arrID)
				backupCurrentItem(arrID(iIdx))
				sTag = makeItemTag(True)
				' A matching Outlook item is linked without writing anything to Outlook; otherwise
				' a new item is created.
				If hashOutlook.Contains(sTag) Then
					padOutlookItemTag(hashOutlook(sTag))
				Else
					exportItem(arrID(iIdx))
				End If
			Next
		End Sub

		''' <summary>
		''' Creates a new item in the folder found by findDefaultFolder (never in a subfolder),
		''' fills and saves it, then links the row to its EntryID. The link is written after the
		''' save inside writeOutlookItem or setOutlookContact.
		''' </summary>
		Private Sub exportItem(ByVal sRow As String)
			backupCurrentItem(sRow)
			Dim objItem As Object = m_objFolder.Items.Add()
			writeOutlookItem(objItem)
			padOutlookItemTag(objItem.EntryID)
		End Sub

		''' <summary>
		''' Writes the current organizer record into the Outlook item and saves it. The organizer's
		''' Chr(0) tag has the layout of the Outlook item string.
		''' </summary>
		Private Sub writeOutlookItem(ByVal objItem As Object)
			' The Chr(0) tag is split so its positions match getAppointString and getTaskString.
			' For appointments, 4 is the reminder, 5 the categories, 6 to 9 the recurrence and 10
			' the location. For tasks, 6 is the reminder time, 7 the status, 9 to 12 the
			' recurrence and 15 the subject.
			Dim objOrg As Object = Split(makeItemTag(False), Chr(0))
			Dim iPointer As Integer
			Select Case iSyncType
				Case 1
					setOutlookContact(objItem, objOrg, iPointer)
				Case 2
					objItem.Subject = objOrg(0)
					objItem.Start = CDate(objOrg(1))
					objItem.End = CDate(objOrg(2))
					objItem.Location = objOrg(10)
					objItem.ReminderSet = objOrg(4) <> ""
					If objOrg(4) <> "" Then objItem.ReminderMinutesBeforeStart = CInt(objOrg(4))
					objItem.Categories = objOrg(5)
					setOutlookRecurrence(objItem, objOrg, 6)
					objItem.Body = objOrg(3)
					objItem.Save()
				Case 3
					objItem.Body = objOrg(0)
					objItem.Categories = objOrg(1)
					If objOrg(2) <> "" Then objItem.StartDate = CDate(objOrg(2))
					If objOrg(3) <> "" Then objItem.DueDate = CDate(objOrg(3))
					If objOrg(4) <> "" Then objItem.DateCompleted = CDate(objOrg(4))
					objItem.Importance = CInt(Val(objOrg(5)))
					objItem.ReminderSet = objOrg(6) <> ""
					If objOrg(6) <> "" Then objItem.ReminderTime = CDate(objOrg(6))
					' Status 2 is the value getTaskString reports for a completed task.
					objItem.Complete = (Val(objOrg(7)) = 2)
					setOutlookRecurrence(objItem, objOrg, 9)
					objItem.Subject = objOrg(15)
					objItem.Save()
			End Select
		End Sub

		''' <summary>
		''' From the organizer's type (1 daily, 2 weekly, 3 monthly, 4 yearly), end date, day mask
		''' (already in Outlook's order for weekly) and interval at iPointer.
		''' </summary>
		Private Sub setOutlookRecurrence(ByVal objItem As Object, ByRef objOrg As Object, ByVal iPointer As Integer)
			' A type of 0 or empty removes any existing pattern. The RecurrenceType numbers used
			' below are Outlook's: daily 0, weekly 1, monthly 2, month-nth 3, yearly 5 and
			' year-nth 6, the reverse of getRecurrenceString's mapping.
			If Val(objOrg(iPointer)) <= 0 Then
				If objItem.IsRecurring Then objItem.ClearRecurrencePattern()
				Exit Sub
			End If
			Dim objPattern As Object = objItem.GetRecurrencePattern()
			Select Case Val(objOrg(iPointer))
				Case 1
					objPattern.RecurrenceType = 0
				Case 2
					objPattern.RecurrenceType = 1
					objPattern.DayOfWeekMask = CInt(Val(objOrg(iPointer + 2)))
				Case 3
					' For monthly, mask 0 chooses the plain form and any other value the
					' nth-weekday form; for yearly, only mask 1 chooses the nth form.
					objPattern.RecurrenceType = IIf(Val(objOrg(iPointer + 2)) = 0, 2, 3)
				Case 4
					objPattern.RecurrenceType = IIf(Val(objOrg(iPointer + 2)) = 1, 6, 5)
			End Select
			' An interval of 0 leaves Outlook's interval as it is, and an empty end date leaves
			' the pattern open.
			If Val(objOrg(iPointer + 3)) > 0 Then objPattern.Interval = CInt(Val(objOrg(iPointer + 3)))
			If objOrg(iPointer + 1) <> "" Then objPattern.PatternEndDate = CDate(objOrg(iPointer + 1))
		End Sub

		''' <summary>
		''' Handles the Outlook items already linked to an organizer row and returns the others. A
		''' linked item changed in Outlook updates the row (updateItem); a row changed in the
		''' organizer only updates the Outlook item, except when syncing from Outlook. bFounded
		''' tells that every item was linked.
		''' </summary>
		Private Function filterOutlookItems(ByVal sItems As String) As String
			' No Outlook items counts as all linked, so OutlookSync skips findNewItems.
			If sItems = "" Then
				bFounded = True
				Return ""
			End If
			Dim objOrg As Object = Split(sItems, Chr(0))
			Dim iWidth As Integer = getItemWidth()
			Dim iPointer As Integer
			Dim sEntryID As String
			Dim sStored As String
			Dim sb As New StringBuilder

			' Each record is iWidth fields long with the EntryID last. Example: two notes give 6
			' fields and UBound 5, so iPointer takes 0 and 3; a trailing partial record is not
			' visited.
			For iPointer = 0 To UBound(objOrg) - iWidth + 1 Step iWidth
				sEntryID = objOrg(iPointer + iWidth - 1)
				If findFromHashtable(hash3, sEntryID) Then
					backupCurrentItem(hash3(sEntryID))
					sStored = getFieldItem(m_iMaxReverse)
					' The Outlook side's checksum, over all fields but the EntryID, is compared
					' with OLSyncTag first. So when both sides changed, the Outlook copy is
					' applied, provided updateItem's direction check allows it.
					If getCurTime(objOrg, iPointer, iWidth - 1) <> sStored Then
						updateItem(objOrg, iPointer)
					ElseIf iSyncType <> 4 AndAlso enumOperation <> SyncDirection.ToOutlook Then
						m_icrc.CalculateBytes(Encoding.Default.GetBytes(makeItemTag(True)))
						If CStr(m_icrc.Value) <> sStored Then
							writeOutlookItem(m_nameSpace.GetItemFromID(sEntryID))
							padOutlookItemTag(sEntryID)
						End If
					End If
				Else
					' Unlinked items are passed on whole, EntryID included, and Chr(0)-joined like
					' the input.
					If sb.Length <> 0 Then sb.Append(Chr(0))
					sb.Append(Join(getRange(objOrg, iPointer, iWidth), Chr(0)))
				End If
			Next

			bFounded = (sb.Length = 0)
			Return sb.ToString()
		End Function

		''' <summary>
		''' Copies iLength fields starting at iPointer into a new array, cutting one record out of
		''' the flat field list.
		''' </summary>
		Private Function getRange(ByRef objOrg As Object, ByVal iPointer As Integer, ByVal iLength As Integer) As String()
			Dim arrItem(iLength - 1) As String
			Dim iL As Integer
			For iL = 0 To iLength - 1
				arrItem(iL) = objOrg(iPointer + iL)
			Next
			Return arrItem
		End Function

		''' <summary>
		''' Of the Outlook items not linked yet, one equal to an organizer row (the same "/" tag) is
		''' linked to that row. The rest are returned for import, except when syncing to Outlook.
		''' </summary>
		Private Function findNewItems(ByVal sItems As String) As String
			Dim objOrg As Object = Split(sItems, Chr(0))
			Dim iWidth As Integer = getItemWidth()
			Dim iPointer As Integer
			Dim sTag As String
			Dim sb As New StringBuilder

			For iPointer = 0 To UBound(objOrg) - iWidth + 1 Step iWidth
				' The "/" tag of the Outlook record without its EntryID has the same shape as
				' makeItemTag(True), so an equal row in hash is linked instead of imported a
				' second time.
				sTag = Join(getRange(objOrg, iPointer, iWidth - 1), "/")
				If iSyncType <> 4 And findFromHashtable(hash, sTag) Then
					backupCurrentItem(hash(sTag))
					padOutlookItemTag(objOrg(iPointer + iWidth - 1))
				ElseIf enumOperation <> SyncDirection.FromOutlook Then
					If sb.Length <> 0 Then sb.Append(Chr(0))
					sb.Append(Join(getRange(objOrg, iPointer, iWidth), Chr(0)))
				End If
			Next
			Return sb.ToString()
		End Function

		''' <summary>
		''' Adds an organizer record for each Outlook item of sList, linked to it.
		''' </summary>
		Private Sub importNewItems(ByVal sList As String)
			Dim objOrg As Object = Split(sList, Chr(0))
			Dim iWidth As Integer = getItemWidth()
			Dim iPointer As Integer
			' Each record creates one new row; the Outlook items themselves are not changed.
			For iPointer = 0 To UBound(objOrg) - iWidth + 1 Step iWidth
				addItem(objOrg, iPointer)
			Next
		End Sub

		''' <summary>
		''' Reads every gathered EntryID back from Outlook and joins the item strings with Chr(0),
		''' giving a flat list of records of getItemWidth fields each.
		''' </summary>
		Private Function getOutlookItems() As String
			Dim arrID As Object = Split(m_strOutlookItemId, Chr(0))
			Dim iIdx As Integer
			Dim sb As StringBuilder
			Dim sItem As String
			Dim iCount As Integer = UBound(arrID)
			' Errors are skipped and sItem is cleared first, so an EntryID that Outlook cannot
			' open, or a note that is not a sticky note, adds no record.
			On Error Resume Next
			sb = New StringBuilder

			For iIdx = 0 To iCount
				sItem = ""
				sItem = getOutlookItemString(m_nameSpace.GetItemFromID(arrID(iIdx)))
				If sItem <> "" Then
					If sb.Length <> 0 Then
						sb.Append(Chr(0))
					End If
					sb.Append(sItem)
				End If
			Next

			Return sb.ToString()
		End Function

		Private Function checkedEqual(ByVal date1 As Date, ByVal date2 As Date) As Boolean
			checkedEqual = VB6.Format(date1, "YYYYMMDDHHNN") = VB6.Format(date2, "YYYYMMDDHHNN")
		End Function

		Private Function getWeeklyNum(ByVal xweek As Date) As Short
			Select Case Weekday(xweek)
				Case 1
					getWeeklyNum = 1
				Case 2
					getWeeklyNum = 2
				Case 3
					getWeeklyNum = 4
				Case 4
					getWeeklyNum = 8
				Case 5
					getWeeklyNum = 16
				Case 6
					getWeeklyNum = 32
				Case 7
					getWeeklyNum = 64
			End Select
		End Function

		'查找Outlook文件夹及其子文件夹中的项目
		Private Sub findMailFolder(ByRef objFolder As Object)
			' Appends the EntryIDs of objFolder and then, depth first, those of each subfolder to
			' m_strOutlookItemId. m_itemCollection must be set before getFolderItemIds reads it,
			' and each level overwrites it.
			Dim iIdx As Short
			Dim sIds As String

			m_currentFolder = objFolder
			m_itemCollection = m_currentFolder.Items
			sIds = getFolderItemIds()
			If sIds <> "" Then
				If m_strOutlookItemId <> "" Then
					m_strOutlookItemId = m_strOutlookItemId & Chr(0)
				End If
				m_strOutlookItemId = m_strOutlookItemId & sIds
			End If

			For iIdx = 1 To objFolder.folders.Count
				findMailFolder(objFolder.folders(iIdx))
			Next
		End Sub

		''' <summary>
		''' For notes, only items whose MessageClass is IPM.StickyNote are taken; the other types
		''' take every item in the folder.
		''' </summary>
		Private Function getFolderItemIds() As String
			Dim iCount As Integer = m_itemCollection.Count
			Dim sb As New StringBuilder
			Dim iIdx As Integer
			Dim bInclude As Boolean

			For iIdx = 1 To iCount
				If iSyncType <> 4 Then
					bInclude = True
				Else
					bInclude = m_itemCollection.Item(iIdx).MessageClass = "IPM.StickyNote"
				End If
				If bInclude Then
					If sb.Length <> 0 Then
						sb.Append(Chr(0))
					End If
					sb.Append(m_itemCollection.Item(iIdx).EntryID)
				End If
			Next

			getFolderItemIds = sb.ToString()
		End Function

		''' <summary>
		''' Sets m_objFolder to the default folder for the current type and reports progress;
		''' returns True when a folder was found.
		''' </summary>
		Private Function findOutlook() As Boolean
			Select Case iSyncType
				Case 1
					findDefaultFolder(OL_CONTACT_ITEM)
					RaiseEvent StatusChanged(21, ResourceStrings.FormatString(45003, ResourceStrings.GetString(30110), "", ""))
				Case 2
					findDefaultFolder(OL_APPOINTMENT_ITEM)
					RaiseEvent StatusChanged(22, ResourceStrings.FormatString(45003, ResourceStrings.GetString(30111), "", ""))
				Case 3
					findDefaultFolder(OL_TASK_ITEM)
					RaiseEvent StatusChanged(23, ResourceStrings.FormatString(45003, ResourceStrings.GetString(30115), "", ""))
				Case 4
					findDefaultFolder(OL_NOTE_ITEM)
					RaiseEvent StatusChanged(24, ResourceStrings.FormatString(45003, ResourceStrings.GetString(30117), "", ""))
			End Select

			findOutlook = Not (m_objFolder Is Nothing)
		End Function

		''' <summary>
		''' Searches only the direct subfolders of the store chosen by the OutlookFolder setting for
		''' the first one with the wanted DefaultItemType. The setting is 1-based and falls back to
		''' 1 when out of range. If nothing matches or the search fails, m_objFolder stays Nothing
		''' and a warning naming the store and the type is shown.
		''' </summary>
		Private Sub findDefaultFolder(ByVal iItemType As Integer)
			Dim iFolderCount As Integer
			Dim iIdx As Integer
			Dim sName As String

			iFolderCount = Class5.smethod_86("SyncOutlook", "OutlookFolder", 1)
			If iFolderCount > m_nameSpace.folders.count Or iFolderCount < 1 Then iFolderCount = 1

			Try
				' Cleared first so that a folder from an earlier type is not reused when the
				' search fails.
				m_objFolder = Nothing
				For iIdx = 1 To m_nameSpace.folders(iFolderCount).folders.Count
					If m_nameSpace.folders(iFolderCount).folders(iIdx).DefaultItemType = iItemType Then
						m_objFolder = m_nameSpace.folders(iFolderCount).folders(iIdx)
						Exit Sub
					End If
				Next
			Catch ex As Exception
			End Try

			Select Case iItemType
				Case OL_APPOINTMENT_ITEM
					sName = ResourceStrings.GetString(30111)
				Case OL_CONTACT_ITEM
					sName = ResourceStrings.GetString(30110)
				Case OL_TASK_ITEM
					sName = ResourceStrings.GetString(30115)
				Case OL_NOTE_ITEM
					sName = ResourceStrings.GetString(30117)
			End Select
			MsgBox(ResourceStrings.FormatString(45029, m_nameSpace.folders(iFolderCount).name, sName, ""), MsgBoxStyle.Exclamation)
		End Sub

		''' <summary>
		''' Writes positions 0 to 41 of the Chr(0) contact tag into the Outlook contact and saves
		''' it; the order must match getContactString and sFieldString. Position 0 holds the full
		''' name, which getFirstName and getLastName split.
		''' </summary>
		Private Sub setOutlookContact(ByVal objItem As Object, ByRef objOrg As Object, ByRef iPointer As Integer)
			objItem.FirstName = getFirstName(objOrg(iPointer + 0))
			objItem.LastName = getLastName(objOrg(iPointer + 0))
			objItem.PagerNumber = objOrg(iPointer + 1)
			objItem.MobileTelephoneNumber = objOrg(iPointer + 2)
			objItem.Email1Address = objOrg(iPointer + 3)
			objItem.Email2Address = objOrg(iPointer + 4)
			objItem.WebPage = objOrg(iPointer + 5)
			objItem.HomeAddressCountry = objOrg(iPointer + 6)
			objItem.HomeAddressState = objOrg(iPointer + 7)
			objItem.HomeAddressCity = objOrg(iPointer + 8)
			objItem.HomeAddressPostalCode = objOrg(iPointer + 9)
			objItem.HomeAddressStreet = objOrg(iPointer + 10)
			objItem.HomeTelephoneNumber = objOrg(iPointer + 11)
			objItem.Home2TelephoneNumber = objOrg(iPointer + 12)
			objItem.HomeFaxNumber = objOrg(iPointer + 13)
			objItem.Spouse = objOrg(iPointer + 14)
			objItem.Children = objOrg(iPointer + 15)
			objItem.CompanyName = objOrg(iPointer + 16)
			objItem.BusinessAddressCountry = objOrg(iPointer + 17)
			objItem.BusinessAddressState = objOrg(iPointer + 18)
			objItem.BusinessAddressCity = objOrg(iPointer + 19)
			objItem.BusinessAddressPostalCode = objOrg(iPointer + 20)
			objItem.BusinessAddressStreet = objOrg(iPointer + 21)
			objItem.BusinessTelephoneNumber = objOrg(iPointer + 22)
			objItem.Business2TelephoneNumber = objOrg(iPointer + 23)
			objItem.BusinessFaxNumber = objOrg(iPointer + 24)
			objItem.Department = objOrg(iPointer + 25)
			objItem.OfficeLocation = objOrg(iPointer + 26)
			objItem.JobTitle = objOrg(iPointer + 27)
			objItem.Body = objOrg(iPointer + 28)
			objItem.Categories = objOrg(iPointer + 29)
			objItem.RadioTelephoneNumber = objOrg(iPointer + 30)
			objItem.OtherAddressCountry = objOrg(iPointer + 31)
			objItem.OtherAddressState = objOrg(iPointer + 32)
			objItem.OtherAddressCity = objOrg(iPointer + 33)
			objItem.OtherAddressPostalCode = objOrg(iPointer + 34)
			objItem.OtherAddressStreet = objOrg(iPointer + 35)
			objItem.NickName = objOrg(iPointer + 36)
			objItem.User1 = objOrg(iPointer + 37)
			objItem.User2 = objOrg(iPointer + 38)
			objItem.User3 = objOrg(iPointer + 39)
			objItem.User4 = objOrg(iPointer + 40)
			' A birthday that is not a date leaves the Outlook value unchanged.
			If IsDate(objOrg(iPointer + 41)) Then
				objItem.Birthday = CDate(objOrg(iPointer + 41))
			End If
			objItem.Save()
		End Sub

		''' <summary>
		''' Splits the full name the way getContactString joins it. A first character with a
		''' negative Asc value (a double-byte character) means the family name comes first, so
		''' everything after that first character is the first name. Otherwise "Last, First" gives
		''' the text after the last comma, and a spaced name gives everything before the last space.
		''' Example: "Ann Lee Park" gives "Ann Lee"; a name with no comma and no space is all first
		''' name.
		''' </summary>
		Private Function getFirstName(ByVal sName As String) As String
			Dim iPos As Short

			If sName <> "" Then
				If Asc(Mid(sName, 1, 1)) < 0 Then
					getFirstName = Mid(sName, 2)
				Else
					iPos = InStrRev(sName, ",")
					If iPos = 0 Then
						iPos = InStr(sName, " ")
						If iPos <> 0 Then
							iPos = InStrRev(sName, " ")
							getFirstName = Mid(sName, 1, iPos - 1)
						Else
							getFirstName = sName
						End If
					Else
						getFirstName = LTrim(Mid(sName, iPos + 1))
					End If
				End If
			End If
		End Function

		''' <summary>
		''' Mirrors getFirstName: the first double-byte character, the text before the last comma,
		''' or the text after the last space. Example: "Park, Ann" gives "Park"; a single word gives
		''' no last name.
		''' </summary>
		Private Function getLastName(ByVal sName As String) As String
			Dim iPos As Short

			If sName <> "" Then
				If Asc(Mid(sName, 1, 1)) >= 0 Then
					iPos = InStrRev(sName, ",")
					If iPos = 0 Then
						iPos = InStrRev(sName, " ")
						If iPos <> 0 Then
							getLastName = Mid(sName, iPos + 1)
						End If
					Else
						getLastName = Mid(sName, 1, iPos - 1)
					End If
				Else
					getLastName = Mid(sName, 1, 1)
				End If
			End If
		End Function

		''' <summary>
		''' Returns the item's field string without its trailing EntryID, joined by "/", the same
		''' shape as makeItemTag(True); an item that gives no string gives no text.
		''' </summary>
		Public Function GetItemPath(ByVal sEntryID As String) As String
			Dim arrItem As Object
			Dim sItem As String

			sItem = getOutlookItemString(m_nameSpace.GetItemFromID(sEntryID))
			If sItem <> "" Then
				arrItem = Split(sItem, Chr(0))
				ReDim Preserve arrItem(UBound(arrItem) - 1)
				GetItemPath = Join(arrItem, "/")
			End If
		End Function

		''' <summary>
		''' Dispatches to the string builder for the type; a type outside 1 to 4 returns no text.
		''' </summary>
		Private Function getOutlookItemString(ByVal objItem As Object) As String
			Select Case iSyncType
				Case 1
					Return getContactString(objItem)
				Case 2
					Return getAppointString(objItem)
				Case 3
					Return getTaskString(objItem)
				Case 4
					Return getNoteString(objItem)
			End Select
		End Function

		''' <summary>
		''' Outlook's type, end date, day mask and interval in the organizer's form, Chr(0)
		''' separated: types 1 to 4 daily, weekly, monthly, yearly; mask 1 for the nth weekday of a
		''' month or year; four empty fields when the item does not recur.
		''' </summary>
		Private Function getRecurrenceString(ByVal objItem As Object) As String
			Dim strSplit As String = Chr(0)
			' Three separators make four empty fields, which keeps the record width fixed.
			If Not objItem.IsRecurring Then Return New String(strSplit, 3)

			Dim objPattern As Object = objItem.GetRecurrencePattern()
			Dim iType As Integer
			Dim iMask As Integer
			Dim iInterval As Integer = objPattern.Interval
			Select Case objPattern.RecurrenceType
				Case 0
					iType = 1
				Case 1
					iType = 2
					iMask = objPattern.DayOfWeekMask
				Case 2
					iType = 3
				Case 3
					iType = 3
					iMask = 1
				Case 5
					iType = 4
				Case 6
					iType = 4
					iMask = 1
			End Select
			' An interval of 0 becomes 1, and yearly patterns always report 0; the organizer tag
			' builders apply the same rules.
			If iInterval = 0 Then iInterval = 1
			If iType = 4 Then iInterval = 0

			getRecurrenceString = iType & strSplit & getDateString(objPattern.PatternEndDate) & strSplit & iMask & strSplit & iInterval
		End Function

		''' <summary>
		''' Outlook's unset date (1/1/4501 or later) gives an empty field.
		''' </summary>
		Private Function getDateString(ByVal dTime As Date) As String
			If dTime.Year >= 4500 Or dTime = Nothing Then Return ""
			Return Class5.FormatDbDate(dTime, False)
		End Function

		''' <summary>
		''' Builds the 12-field appointment record, whose order must match setAppointItemTag,
		''' getAppointCurTime and writeOutlookItem.
		''' </summary>
		Private Function getAppointString(ByVal objItem As Object) As String
			Dim strSplit As String = Chr(0)
			Dim sb As New StringBuilder

			With objItem
				sb.Append(.Subject)
				' Start and end are cut to minutes, so the seconds play no part in the comparison.
				sb.Append(strSplit & VB6.Format(.Start, "YYYY-MM-DD HH:NN"))
				sb.Append(strSplit & VB6.Format(.End, "YYYY-MM-DD HH:NN"))
				sb.Append(strSplit & .Body)
				' Minutes before the start, empty without a reminder.
				If .ReminderSet Then
					sb.Append(strSplit & .ReminderMinutesBeforeStart)
				Else
					sb.Append(strSplit)
				End If
				sb.Append(strSplit & sortList(.Categories))
				sb.Append(strSplit & getRecurrenceString(objItem))
				sb.Append(strSplit & .Location)
				sb.Append(strSplit & .EntryID)
			End With

			Return sb.ToString()
		End Function

		''' <summary>
		''' Builds the 17-field task record, whose order must match setTaskItemTag, getTaskCurTime
		''' and writeOutlookItem.
		''' </summary>
		Private Function getTaskString(ByVal objItem As Object) As String
			Dim strSplit As String = Chr(0)
			Dim sb As New StringBuilder

			With objItem
				sb.Append(.Body)
				sb.Append(strSplit & sortList(.Categories))
				sb.Append(strSplit & getDateString(.StartDate))
				sb.Append(strSplit & getDateString(.DueDate))
				sb.Append(strSplit & getDateString(.DateCompleted))
				sb.Append(strSplit & .Importance)
				If .ReminderSet Then
					sb.Append(strSplit & getDateString(.ReminderTime))
				Else
					sb.Append(strSplit)
				End If
				' Status 2 and 100 percent for a completed task, 0 and 0 otherwise.
				If .Complete Then
					sb.Append(strSplit & "2" & strSplit & "100")
				Else
					sb.Append(strSplit & "0" & strSplit & "0")
				End If
				sb.Append(strSplit & getRecurrenceString(objItem))
				' The regenerate flag (not kept by Outlook here) and the pattern start.
				If .IsRecurring Then
					sb.Append(strSplit & strSplit & getDateString(.GetRecurrencePattern().PatternStartDate))
				Else
					sb.Append(strSplit & strSplit)
				End If
				sb.Append(strSplit & .Subject)
				sb.Append(strSplit & .EntryID)
			End With

			Return sb.ToString()
		End Function

		''' <summary>
		''' Builds the 3-field note record of body, categories and EntryID; an item that is not a
		''' sticky note gives no text, and getOutlookItems drops it.
		''' </summary>
		Private Function getNoteString(ByVal objItem As Object) As String
			Dim sBody As String
			Dim strSplit As String = Chr(0)

			If objItem.MessageClass = "IPM.StickyNote" Then
				sBody = objItem.Body
				' Bare CR line breaks become CRLF only when the body has no CRLF at all, so a body
				' that already has CRLF breaks is left as it is.
				If InStr(sBody, vbCr) > 0 And InStr(sBody, vbCrLf) = 0 Then
					sBody = Replace(sBody, vbCr, vbCrLf)
				End If
				sBody = sBody & strSplit & objItem.Categories
				sBody = sBody & strSplit & objItem.EntryID
				Return sBody
			End If
		End Function

		''' <summary>
		''' Builds the 43-field contact record: a display name, 40 properties in sFieldString's
		''' order, the birthday and the EntryID.
		''' </summary>
		Private Function getContactString(ByVal objItem As Object) As String
			Dim strSplit As String = Chr(0)
			Dim sb As New StringBuilder
			Dim sName As String

			With objItem
				' Name rules: one part alone when the other part is empty, no space when the first
				' name starts with a double-byte character, and otherwise first name, space, last
				' name. FileAs is used only when both the name and the company are empty.
				If .FirstName = "" Then
					sName = .LastName
				ElseIf Not (.LastName <> "") Then
					sName = .FirstName
				ElseIf Asc(Mid(.FirstName, 1, 1)) < 0 Then
					sName = .LastName & .FirstName
				Else
					sName = .FirstName & " " & .LastName
				End If

				If sName = "" And .CompanyName = "" Then
					sName = .FileAs
				End If

				sb.Append(sName)
				sb.Append(strSplit & .PagerNumber)
				sb.Append(strSplit & .MobileTelephoneNumber)
				sb.Append(strSplit & .Email1Address)
				sb.Append(strSplit & .Email2Address)
				sb.Append(strSplit & .WebPage)
				sb.Append(strSplit & .HomeAddressCountry)
				sb.Append(strSplit & .HomeAddressState)
				sb.Append(strSplit & .HomeAddressCity)
				sb.Append(strSplit & .HomeAddressPostalCode)
				sb.Append(strSplit & .HomeAddressStreet)
				sb.Append(strSplit & .HomeTelephoneNumber)
				sb.Append(strSplit & .Home2TelephoneNumber)
				sb.Append(strSplit & .HomeFaxNumber)
				sb.Append(strSplit & .Spouse)
				sb.Append(strSplit & .Children)
				sb.Append(strSplit & .CompanyName)
				sb.Append(strSplit & .BusinessAddressCountry)
				sb.Append(strSplit & .BusinessAddressState)
				sb.Append(strSplit & .BusinessAddressCity)
				sb.Append(strSplit & .BusinessAddressPostalCode)
				sb.Append(strSplit & .BusinessAddressStreet)
				sb.Append(strSplit & .BusinessTelephoneNumber)
				sb.Append(strSplit & .Business2TelephoneNumber)
				sb.Append(strSplit & .BusinessFaxNumber)
				sb.Append(strSplit & .Department)
				sb.Append(strSplit & .OfficeLocation)
				sb.Append(strSplit & .JobTitle)
				sb.Append(strSplit & .Body)
				sb.Append(strSplit & .Categories)
				sb.Append(strSplit & .RadioTelephoneNumber)
				sb.Append(strSplit & .OtherAddressCountry)
				sb.Append(strSplit & .OtherAddressState)
				sb.Append(strSplit & .OtherAddressCity)
				sb.Append(strSplit & .OtherAddressPostalCode)
				sb.Append(strSplit & .OtherAddressStreet)
				sb.Append(strSplit & .NickName)
				sb.Append(strSplit & .User1)
				sb.Append(strSplit & .User2)
				sb.Append(strSplit & .User3)
				sb.Append(strSplit & .User4)
				' Outlook's unset-birthday value gives an empty field.
				If Not (.Birthday <> #1/1/4501#) Then
					sb.Append(strSplit & "")
				Else
					sb.Append(strSplit & Class5.FormatDbDate(.Birthday, False))
				End If
				sb.Append(strSplit & .EntryID)
			End With

			Return sb.ToString()
		End Function

		''' <summary>
		''' Values of the SyncAction setting, as cast in prepareSync.
		''' </summary>
		Private Enum SyncDirection As Integer
			Both = 0
			ToOutlook = 1
			FromOutlook = 2
		End Enum

		Public Delegate Sub ProgressHandler(ByVal sPara As String)

		Public Delegate Sub StatusHandler(ByVal iType As Integer, ByVal sInfo As String)

	End Class
End Namespace
