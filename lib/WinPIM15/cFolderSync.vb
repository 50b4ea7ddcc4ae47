Namespace WinPIM15
    ''' <summary>
    ''' Synchronises the data files of the open data folder with those of another folder (another
    ''' computer, a stick), as frmFolderSync set it up in the user's settings (section SyncFolder):
    ''' Sync_Folder the other folder, Sync_Items which files (bit 0 contacts, 1 calendar, 2 tasks,
    ''' 3 notes, 4 mail; all when unset), Sync_Auto 1 when it also runs on its own. Both folders
    ''' end with every item of both, the last changed copy of each. Progress reports 31 to 35 for
    ''' the file being synchronised (-1 with the message of an error).
    ''' </summary>
    Public Class cFolderSync
        Public Event Progress(ByVal percent As Integer, ByVal message As String)

        Friend Shared ReadOnly Files(,) As String = {{"contacts.wpx", ""}, {"calendar.wpx", ""}, {"tasks.wpx", ""}, {"note2_index.wpx", "note2_body.wpx"}, {"mail_index.wpx", "mail_body.wpx"}}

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

        ''' <summary>Synchronises now; a run that names what started it ("" for the user's command) only when Sync_Auto is set.</summary>
        Public Sub StartSync(ByVal startedBy As String)
            If startedBy <> "" AndAlso Val(Common.UserSetting("SyncFolder", "Sync_Auto", "0")) = 0 Then Return
            Dim localFolder As String = Common.DataFolder()
            Dim otherFolder As String = Common.UserSetting("SyncFolder", "Sync_Folder", "")
            If otherFolder = "" OrElse localFolder = "" Then Return
            If Not (otherFolder.EndsWith("\") Or otherFolder.EndsWith("/")) Then otherFolder &= "\"
            If String.Equals(otherFolder, localFolder, StringComparison.OrdinalIgnoreCase) Then Return
            Dim items As Integer = CInt(Val(Common.UserSetting("SyncFolder", "Sync_Items", CStr(&HFF))))
            busy = True
            stopRequested = False
            Try
                For i As Integer = 0 To Files.GetLength(0) - 1
                    If stopRequested Then Exit For
                    If (items And (1 << i)) = 0 OrElse Not IO.File.Exists(Common.LocalPath(otherFolder & Files(i, 0))) Then Continue For
                    RaiseEvent Progress(31 + i, otherFolder & Files(i, 0))
                    Try
                        SyncFile(localFolder, otherFolder, i)
                    Catch ex As Exception
                        RaiseEvent Progress(-1, otherFolder & Files(i, 0) & ": " & ex.Message)
                    End Try
                Next
            Finally
                busy = False
            End Try
        End Sub

        ' Each file takes what the other has newer.
        Private Shared Sub SyncFile(ByVal localFolder As String, ByVal otherFolder As String, ByVal index As Integer)
            Dim body As String = Files(index, 1)
            Using here As New SyncRecords(localFolder & Files(index, 0), If(body = "", "", localFolder & body)),
                  there As New SyncRecords(otherFolder & Files(index, 0), If(body = "", "", otherFolder & body))
                Dim ours As List(Of SyncRecords.Record) = here.Records("")
                Dim theirs As List(Of SyncRecords.Record) = there.Records("")
                there.Apply(ours)
                here.Apply(theirs)
            End Using
        End Sub
    End Class
End Namespace
