Option Strict Off
Option Explicit On

Namespace WinPIM
    ''' <summary>
    ''' The program's globals: the open data files of the signed-in user and the library helpers,
    ''' the list controllers, the state of the main window, and the settings and helper functions
    ''' the forms call (Class5.Settings.vb, Class5.Helpers.vb). Old code also reaches it as
    ''' shortPIM15, DBUtil, ModMain, modMain and modGeneral.
    ''' </summary>
    Partial Friend Module Class5

        ' The data files of the signed-in user, opened at login, and the users table of the data
        ' folder.
        Public dbcontact_0 As WinPIM15.DBContact
        Public dbappointment_0 As WinPIM15.DBAppointment
        Public dbtask_0 As WinPIM15.DBTask
        Public dbnote_0 As WinPIM15.DBNote
        Public dbmail_0 As WinPIM15.DBMail
        Public dbsms As WinPIM15.DBSMS
        Public user_0 As WinPIM15.DBDirect

        ' Library helpers: language strings applied to forms, date and file helpers, the options
        ' table (InfoDB); the Chinese lunar calendar.
        Public common_0 As New WinPIM15.Common
        Public LunarCalendar As New WinPIM15.Lunar

        ' The list controllers of the modules: calendar, tasks, mail, contacts, notes.
        Public calendarModule As New AppointmentView
        Public taskModule As New TaskListController
        Public mailModule As New MailListController
        Public noteModule As New NoteListController
        Private contactManager_0 As ContactManager

        ''' <summary>The contacts list controller, made on first use (after login).</summary>
        Public Property contactModule As ContactManager
            Get
                If contactManager_0 Is Nothing Then contactManager_0 = New ContactManager
                Return contactManager_0
            End Get
            Set(ByVal value As ContactManager)
                contactManager_0 = value
            End Set
        End Property

        ' The main window's quick-search box (Tag keeps the last typed text), and the folder tree
        ' and item list of the active module.
        Public textBox_0 As TextBox
        Public treeView_0 As TreeView
        Public gclass0_0 As SortableListView

        ' Active module: below 7 contacts, 7 calendar, 9 tasks, 11 notes, 13 mail; -1 none.
        Public CurrentView As Short = -1
        ' Print type taken from CurrentView (4 calendar, 9 tasks, 12 notes, 13 mail, 0 contacts); it
        ' is also the key suffix of the print settings.
        Public short_118 As Short
        ' First day of the week (FirstDayOfWeek value) and the lunar date display (0 off).
        Public WeekStartDay As Short = FirstDayOfWeek.Sunday
        Public short_5 As Short
        ' Field id printed and exported as the name: the name column of the contact list.
        Public short_23 As Short = WinPIM15.DBContact.ContactFields.FullName
        ' Field order of the contact print (ReDim by frmPrint).
        Public FieldOrder() As Integer
        ' Data folder and program folder, each with a trailing "\".
        Public DataFolder As String = ""
        Public string_29 As String = Application.StartupPath & "\"
        ' Signed-in user, language folder code ("" until loaded), current search text.
        Public string_4 As String = ""
        Public Property LanguageCode As String
            Get
                Return WinPIM15.Language.LanguageCode
            End Get
            Set(ByVal value As String)
                WinPIM15.Language.LanguageCode = value
            End Set
        End Property
        Public SearchKey As String = ""
        ' Password of the signed-in user and whether that user is an administrator.
        Public gUserPassword As String = ""
        Public gIsAdmin As Boolean
        ' Full permission of the contact list (frmMain: folders under a folder, grouping, counts);
        ' nothing sets it, so the list works as without it.
        Public IsFullPermission As Boolean
        ' The current user may write: else edit commands are off and the title says so.
        Public bool_3 As Boolean
        ' The search/report window drives export and print instead of the main window.
        Public ReportMode As Boolean
        ' Set while the recycle bin menu's delete permanently runs the delete (CanOpenFolder).
        Public bSpecialMode As Boolean
        ' The wizard changed the data (import, new login): the main window reloads.
        Public bool_5 As Boolean
        ' The search window is open.
        Public bool_16 As Boolean
        ' The main window is up: its timer runs the licence check, and dialogs opened from it
        ' refresh it first.
        Public bool_15 As Boolean
        ' The mail list shows a search among deleted items.
        Public bool_21 As Boolean
        ' Components found on this computer: phone dialer, fax, SMS, instant messenger, and the
        ' "show all functions" override; Outlook and Word (the templates and the mail merge).
        Public bool_8, bool_9, bool_10, bool_11, bool_12 As Boolean
        Public bOutlookInstalled, bWordInstalled As Boolean
        ' The data folder is a database server ("host:port"), not a local folder.
        Public bool_0 As Boolean
        ' Cut/copy clipboard of folders and items, one FolderType_Info per source, keyed
        ' "Clipboard_" & source.
        Public collection_0 As New Collection
        ' Contact list columns: field ids in display order.
        Public ColumnOrder() As Object
        ' Send/receive cancel request, and a send/receive started by the timer.
        Public bCancelSendReceive, bAutoCheck As Boolean
        ' Task list query options: only the tasks of the calendar, the join prefix, hidden tasks.
        Public UseQueryJoin As Boolean
        Public MySetHead As String = ""
        Public HideTasks As Boolean
        ' The contact list is filtered.
        Public IsFiltered As Boolean

        ' Licence state: registration text ("" = not registered), registered, terminate notice
        ' pending, licence file read, start mode. Set by the licence check only.
        Public string_0 As String = ""
        Public bool_2 As Boolean
        Public bool_18 As Boolean
        Public bool_19 As Boolean
        Public short_0 As Short
        ' Name and serial typed in the registration dialog.
        Public NameU As String = ""
        Public SNU As String = ""

        ''' <summary>One entry of the cut/copy clipboard (collection_0).</summary>
        Public Structure FolderType_Info
            ' Source list or tree, whether the entries are folders, 1 = copy or 2 = cut, and the
            ' ids or item keys, each its own key.
            Public type_ As Integer
            Public isTreeView_ As Boolean
            Public Mode As Integer
            Public collection_0 As Collection
        End Structure

        ''' <summary>The work days of the week, one bit a day from Sunday (Calendar\WorkDay).</summary>
        Public Property g_Workday As Integer
            Get
                Return CInt(Val(smethod_86("Calendar", "WorkDay", "62")))
            End Get
            Set(ByVal value As Integer)
                smethod_87("Calendar", "WorkDay", value)
            End Set
        End Property

        ''' <summary>The program version, as "major.minor.build".</summary>
        Public ReadOnly Property sAppVersion As String
            Get
                With Reflection.Assembly.GetExecutingAssembly().GetName().Version
                    Return .Major & "." & .Minor & "." & .Build
                End With
            End Get
        End Property

        ''' <summary>The edition in use (Setting\UseEdition): 0 free, 1 standard.</summary>
        Public ReadOnly Property gEdition As Integer
            Get
                Return CInt(Val(smethod_1("WinPIM", "Setting", "UseEdition", "1")))
            End Get
        End Property

        ''' <summary>How many more runs of a counted licence process may be seen between two ticks
        ''' of the licence check before the program closes: one, this process.</summary>
        Public Function smethod_119() As Integer
            Return 1
        End Function

        ''' <summary>The run counter (Register6\B1Times).</summary>
        Public Function smethod_18() As Short
            Return CShort(Val(smethod_1("WinPIM", "Register6", "B1Times", "0")))
        End Function

        ''' <summary>Shows the registration dialog.</summary>
        Public Sub smethod_16(ByVal owner As Form)
            Using frm As New frmRegist
                frm.ShowDialog(owner)
            End Using
        End Sub

        ''' <summary>The user limit of the edition is reached: the free edition has one user.</summary>
        Public Function IsUserLimitReached() As Boolean
            If gEdition <> 0 Then Return False
            Return UBound(Split(user_0.GetUsersList(), vbTab)) >= 3
        End Function

        ''' <summary>Ends the program; with restart it starts again.</summary>
        Public Sub smethod_21(ByVal restart As Boolean)
            If restart Then
                Application.Restart()
            Else
                Application.Exit()
            End If
        End Sub

        ''' <summary>True (after a message) when the current user may not change the data.</summary>
        Public Function IsReadOnlyMode() As Boolean
            If bool_3 Then Return False
            MsgBox(ResourceStrings.GetString(21119), MsgBoxStyle.Exclamation)
            Return True
        End Function

        ''' <summary>True when the current user may change the data; otherwise False, after a
        ''' message unless silent.</summary>
        Public Function smethod_56(ByVal silent As Boolean, ByVal kind As Integer) As Boolean
            If bool_3 Then Return True
            If Not silent Then MsgBox(ResourceStrings.GetString(21119), MsgBoxStyle.Exclamation)
            Return False
        End Function

        ''' <summary>True (after a message) while a send/receive runs.</summary>
        Public Function CheckMailAccount() As Boolean
            For Each frm As Form In Application.OpenForms
                If TypeOf frm Is frmSendReceive AndAlso frm.Visible Then
                    frm.Activate()
                    Return True
                End If
            Next
            Return False
        End Function

        ''' <summary>Clears the search of the active module: the mail search results and the
        ''' search text.</summary>
        Public Sub smethod_99()
            SearchKey = ""
            bool_21 = False
            If textBox_0 IsNot Nothing AndAlso textBox_0.Focused = False Then
                textBox_0.Tag = ""
                textBox_0.Text = ""
            End If
        End Sub

        ''' <summary>After the views were refreshed: repaints the active tree and list.</summary>
        Public Sub smethod_122()
            If treeView_0 IsNot Nothing Then treeView_0.Refresh()
            If gclass0_0 IsNot Nothing Then gclass0_0.Refresh()
        End Sub
    End Module
End Namespace
