' Declares the form's ribbon and link controls, its five record stores, and its sync and
' background-loading components as WithEvents fields, so that each object can raise events into
' this form.
Imports WinPIM16

Namespace WinPIM
Partial Friend Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm

    ''' <summary>
    ''' Ribbon and link controls are Friend, so other code in the same assembly can reach them, and
    ''' WithEvents lets a Handles clause on any method of this class receive their events.
    ''' </summary>
    Friend WithEvents ToolsPopup As Divelements.SandRibbon.Popup
    Friend WithEvents HelpMenuItem2 As Divelements.SandRibbon.MenuItem
    Friend WithEvents PrintButton As Divelements.SandRibbon.Button
    Friend WithEvents ContactsPopup As Divelements.SandRibbon.Popup
    Friend WithEvents ExportMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents ImportMenuItem2 As Divelements.SandRibbon.MenuItem
    Friend WithEvents MailFilterFourItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents WebsiteLinkLabel As System.Windows.Forms.LinkLabel
    Friend WithEvents NewAppointmentButton As Divelements.SandRibbon.Button
    Friend WithEvents NewTaskButton As Divelements.SandRibbon.Button
    Friend WithEvents NewNoteButton As Divelements.SandRibbon.Button
    Friend WithEvents NewContactButton As Divelements.SandRibbon.Button
    Friend WithEvents NewMailButton As Divelements.SandRibbon.Button
    Friend WithEvents SyncButton As Divelements.SandRibbon.Button
    Friend WithEvents CloseMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents TasksButtonGroup As Divelements.SandRibbon.ButtonGroup
    Friend WithEvents PrintPreviewButton As Divelements.SandRibbon.Button
    Friend WithEvents ShowDiaryButton As Divelements.SandRibbon.Button
    Friend WithEvents ShowTagButton As Divelements.SandRibbon.Button
    Friend WithEvents ExitButton As Divelements.SandRibbon.Button
    Friend WithEvents ViewPopup3 As Divelements.SandRibbon.Popup
    Friend WithEvents AboutMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents HideCalendarInStartItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents HelpContentsMenuItem As Divelements.SandRibbon.MenuItem
    Friend WithEvents RefreshButton3 As Divelements.SandRibbon.Button
    Friend WithEvents ToolbarSeparator As Divelements.SandRibbon.Separator

#Region "DB"
    ''' <summary>
    ''' Assigning a new object to a WithEvents field such as these detaches Handles-bound handlers
    ''' from the old object and attaches them to the new one, and while a field is Nothing none of
    ''' its handlers run.
    ''' </summary>
    Private WithEvents AppointmentStore As WinPIM16.DBAppointment
    Private WithEvents ContactStore As WinPIM16.DBContact
    Private WithEvents TaskStore As WinPIM16.DBTask
    Private WithEvents NoteStore As WinPIM16.DBNote
    Private WithEvents MailStore As WinPIM16.DBMail
#End Region

#Region "Syncing"
    ''' <summary>
    ''' Sync components follow the same WithEvents rule, so their events reach this form only while
    ''' the field holds an instance.
    ''' </summary>
    Private WithEvents NetSync As WinPIM16.cSyncNet
    Private WithEvents CloudSync As CloudCalendarSync
    Private WithEvents SecondarySource As CardDavSync
    Private WithEvents OutlookSync As OutlookSyncer
    Private WithEvents FolderSync As WinPIM16.cFolderSync
    Private WithEvents HeaderReceiver As ImapMailSync
    ''' <summary>
    ''' When RunWorkerAsync is called from a thread with a UI synchronization context,
    ''' ProgressChanged and RunWorkerCompleted are raised back on that thread, so handlers bound
    ''' here can update controls directly.
    ''' </summary>
    Private WithEvents BackgroundLoader As System.ComponentModel.BackgroundWorker
#End Region
End Class
End Namespace
