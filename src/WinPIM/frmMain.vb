' Holds the state of the program's main ribbon window: the ribbon chunks, buttons, popups and menu
' items the designer creates, the data objects and sync engines whose events the form handles, and
' the private fields that track calendar drawing, dragging, loading and background threads.
' Because the class is partial and marked as designer generated, these WithEvents fields are what
' link the controls to any Handles clauses on the form. Three small functions carry the names of
' Win32 calls but answer from Windows Forms objects: the double-click interval, a control's outer
' rectangle in screen coordinates, and the cursor's screen position. A shared P/Invoke declaration
' reaches urlmon's CoInternetSetFeatureEnabled to switch Internet feature controls for the
' process. Since the form implements IMessageFilter, it can be registered with
' Application.AddMessageFilter and then see window messages before they are dispatched.
Option Strict Off
Option Explicit On

Imports WinPIM15.DBUI
Imports Divelements.SandRibbon
Imports System.Collections.ObjectModel
Imports System.Management
Imports WinPIM15
Imports System.Threading
Imports System.Security.Permissions
Imports System.Security.Principal

Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm
    Implements System.Windows.Forms.IMessageFilter

    ''' <summary>
    ''' Starts as Nothing. Any component added to it can be disposed through it in one call when the
    ''' form goes away.
    ''' </summary>
    Private components As System.ComponentModel.IContainer
    ''' <summary>
    ''' WithEvents lets Handles clauses bind to each of these fields. Assigning a new object to such
    ''' a field detaches handlers from the old object and attaches them to the new one, so swapping
    ''' a control by assignment keeps its handlers working. Setting the field to Nothing silences
    ''' them.
    ''' </summary>
    Friend WithEvents ChunkNew As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents ChunkRelation As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents ChunkCalendarView As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents iMailMsg As Divelements.SandRibbon.Label
    Friend WithEvents iInfo As Divelements.SandRibbon.Label
    Friend WithEvents iContactNew As Divelements.SandRibbon.Button
    Friend WithEvents iGroupNew As Divelements.SandRibbon.Button
    Friend WithEvents ChunkContactWindow As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents iPhoto As Divelements.SandRibbon.Button
    Friend WithEvents iDetails As Divelements.SandRibbon.Button
    Friend WithEvents iGenaral As Divelements.SandRibbon.Button
    Friend WithEvents ChunkSave As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents iSave As Divelements.SandRibbon.Button
    Friend WithEvents iCancel As Divelements.SandRibbon.Button
    Friend WithEvents ChunkMail As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents iReply As Divelements.SandRibbon.Button
    Friend WithEvents iReplyAll As Divelements.SandRibbon.Button
    Friend WithEvents iForward As Divelements.SandRibbon.Button
    Friend WithEvents PopupForward As Divelements.SandRibbon.Popup
    Friend WithEvents iForwardAs As Divelements.SandRibbon.MenuItem
    Friend WithEvents iSendReceive As Divelements.SandRibbon.Button
    Friend WithEvents iTaskDone As Divelements.SandRibbon.Button
    Friend WithEvents iRemote As Divelements.SandRibbon.Button
    Friend WithEvents PopupSend As Divelements.SandRibbon.Popup
    Friend WithEvents iSendAll As Divelements.SandRibbon.MenuItem
    Friend WithEvents pbIMAP As Divelements.SandRibbon.ProgressBar
    Friend WithEvents MenuItem1 As Divelements.SandRibbon.MenuItem
    Friend WithEvents iMonth As Divelements.SandRibbon.Button
    Friend WithEvents iWeek As Divelements.SandRibbon.Button
    Friend WithEvents iDay As Divelements.SandRibbon.Button
    Friend WithEvents iToday As Divelements.SandRibbon.Button
    Friend WithEvents iTools As Divelements.SandRibbon.Button
    Friend WithEvents PopupTools As Divelements.SandRibbon.Popup
    Friend WithEvents iOptions As Divelements.SandRibbon.MenuItem
    Friend WithEvents Separator5 As Divelements.SandRibbon.Separator
    Friend WithEvents ChunkJump As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents iJumpToday As Divelements.SandRibbon.Button
    Friend WithEvents ChunkTask As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents iTaskOutdent As Divelements.SandRibbon.Button
    Friend WithEvents iTaskIndent As Divelements.SandRibbon.Button
    Friend WithEvents iNewItems As Divelements.SandRibbon.Button
    Friend WithEvents PopupNewItems As Divelements.SandRibbon.Popup
    Friend WithEvents iMoreNewAppointment As Divelements.SandRibbon.MenuItem
    Friend WithEvents iMoreNewTask As Divelements.SandRibbon.MenuItem
    Friend WithEvents iMoreNewNote As Divelements.SandRibbon.MenuItem
    Friend WithEvents iMoreNewMail As Divelements.SandRibbon.MenuItem
    Friend WithEvents iNewAppointmentContact As Divelements.SandRibbon.MenuItem
    Friend WithEvents iNewTaskContact As Divelements.SandRibbon.MenuItem
    Friend WithEvents ChunkAction As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents iMailMerge As Divelements.SandRibbon.Button
    Friend WithEvents iAction As Divelements.SandRibbon.Button
    Friend WithEvents PopupMailMerge As Divelements.SandRibbon.Popup
    Friend WithEvents iTemplateNew As Divelements.SandRibbon.MenuItem
    Friend WithEvents iTemplateEdit As Divelements.SandRibbon.MenuItem
    Friend WithEvents iTemplateMerge As Divelements.SandRibbon.MenuItem
    Friend WithEvents PopupAction As Divelements.SandRibbon.Popup
    Friend WithEvents iDialSP As Divelements.SandRibbon.MenuItem
    Friend WithEvents ChunkExpand As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents iTaskExpandAll As Divelements.SandRibbon.Button
    Friend WithEvents iDialSP2 As Divelements.SandRibbon.MenuItem
    Friend WithEvents iDialHP As Divelements.SandRibbon.MenuItem
    Friend WithEvents iDialHP2 As Divelements.SandRibbon.MenuItem
    Friend WithEvents iDialMP As Divelements.SandRibbon.MenuItem
    Friend WithEvents iDialMP2 As Divelements.SandRibbon.MenuItem
    Friend WithEvents iDialBP As Divelements.SandRibbon.MenuItem
    Friend WithEvents iFaxS As Divelements.SandRibbon.MenuItem
    Friend WithEvents iFaxH As Divelements.SandRibbon.MenuItem
    Friend WithEvents iMailEmpty As Divelements.SandRibbon.MenuItem
    Friend WithEvents iMailModule As Divelements.SandRibbon.MenuItem
    Friend WithEvents iMailSelect As Divelements.SandRibbon.MenuItem
    Friend WithEvents iCopyMail As Divelements.SandRibbon.MenuItem
    Friend WithEvents iWWWS As Divelements.SandRibbon.MenuItem
    Friend WithEvents iWWWPersonal As Divelements.SandRibbon.MenuItem
    Friend WithEvents iSendIM As Divelements.SandRibbon.MenuItem
    Friend WithEvents iMailModuleNew As Divelements.SandRibbon.MenuItem
    Friend WithEvents ChunkServer As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents iReceiveAll As Divelements.SandRibbon.MenuItem
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents MailMenu As System.Windows.Forms.ContextMenuStrip
    ''' <summary>
    ''' A Windows Forms Timer raises Tick on the UI thread, so its handler may touch controls
    ''' directly, but a long-running handler freezes the window for its whole run.
    ''' </summary>
    Friend WithEvents TimerCheck As System.Windows.Forms.Timer
    Friend WithEvents mFolderEmpty As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem13 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem14 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem15 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mFolderIMAP As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents bMonthNext As System.Windows.Forms.Button
    Friend WithEvents bMonthPre As System.Windows.Forms.Button
    Friend WithEvents lblMonth As System.Windows.Forms.Label
    Friend WithEvents iCloud16 As Divelements.SandRibbon.Label
    Friend WithEvents iSkin As Divelements.SandRibbon.Button
    Friend WithEvents iFunctions As Divelements.SandRibbon.Button
    Friend WithEvents iRecycleBin As Divelements.SandRibbon.Button
    Friend WithEvents FieldsMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mFields As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' A NotifyIcon shows in the notification area only while Visible is True. If it is neither
    ''' hidden nor disposed before the process ends, its icon can linger there until the pointer
    ''' passes over it.
    ''' </summary>
    Friend WithEvents cTray As System.Windows.Forms.NotifyIcon
    Friend WithEvents TrayMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents mTrayOpen As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem16 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mTrayExit As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem17 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem18 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuItem19 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mMailPrintSep As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mSepTaskEdit As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents mSepTaskNew As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents iRefresh As Divelements.SandRibbon.MenuItem
    Friend WithEvents sbStatus2 As Divelements.SandRibbon.StatusBarStrip
    Friend WithEvents PanelCalendar As System.Windows.Forms.Panel
    Friend WithEvents PanelCalendarInfo As System.Windows.Forms.Panel
    Friend WithEvents txtMsg As System.Windows.Forms.TextBox
    Friend WithEvents iHelp As Divelements.SandRibbon.Button
    Friend WithEvents PopupHelp As Divelements.SandRibbon.Popup
    Friend WithEvents iContent As Divelements.SandRibbon.MenuItem
    Friend WithEvents iWeb As Divelements.SandRibbon.MenuItem
    Friend WithEvents iUpgrade As Divelements.SandRibbon.MenuItem
    Friend WithEvents iFix As Divelements.SandRibbon.MenuItem
    Friend WithEvents iRegister As Divelements.SandRibbon.MenuItem
    Friend WithEvents iRegisterForm As Divelements.SandRibbon.MenuItem
    Friend WithEvents iAbout As Divelements.SandRibbon.MenuItem
    Friend WithEvents iFile As Divelements.SandRibbon.Button
    Friend WithEvents PopupFile As Divelements.SandRibbon.Popup
    Friend WithEvents iPrint As Divelements.SandRibbon.MenuItem
    Friend WithEvents iBackup As Divelements.SandRibbon.MenuItem
    Friend WithEvents iRestore As Divelements.SandRibbon.MenuItem
    Friend WithEvents iAccounts As Divelements.SandRibbon.MenuItem
    Friend WithEvents iLogOff As Divelements.SandRibbon.MenuItem
    Friend WithEvents iExit As Divelements.SandRibbon.MenuItem
    Friend WithEvents iRelation As Divelements.SandRibbon.Button
    Friend WithEvents iSearchReport As Divelements.SandRibbon.MenuItem
    Friend WithEvents popMonth As Divelements.SandRibbon.Popup
    Friend WithEvents iMonthBeside As Divelements.SandRibbon.MenuItem
    Friend WithEvents iBrief As Divelements.SandRibbon.Button
    Friend WithEvents Separator6 As Divelements.SandRibbon.Separator
    Friend WithEvents lvNav As SortableListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents picBarHeader As System.Windows.Forms.PictureBox
    Friend WithEvents TimerScrollCalendar As System.Windows.Forms.Timer
    Friend WithEvents iTrial As Divelements.SandRibbon.MenuItem
    Friend WithEvents PopupWeek As Divelements.SandRibbon.Popup
    Friend WithEvents iWeek2 As Divelements.SandRibbon.MenuItem
    Friend WithEvents iWeek1 As Divelements.SandRibbon.MenuItem
    Friend WithEvents ChunkICal As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents iICal As Divelements.SandRibbon.Button
    Friend WithEvents ChunkShare As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents iShare As Divelements.SandRibbon.Button
    Friend WithEvents iSync As Divelements.SandRibbon.Button
    Friend WithEvents PopupSync As Divelements.SandRibbon.Popup
    Friend WithEvents iSyncFolder As Divelements.SandRibbon.MenuItem
    Friend WithEvents iSyncOutlook As Divelements.SandRibbon.MenuItem
    Friend WithEvents iSyncGoogle As Divelements.SandRibbon.MenuItem
    Friend WithEvents iMapHome As Divelements.SandRibbon.MenuItem
    Friend WithEvents iMapCompany As Divelements.SandRibbon.MenuItem
    Friend WithEvents iMapOther As Divelements.SandRibbon.MenuItem
    Friend WithEvents iTaskCollapsAll As Divelements.SandRibbon.Button
    Friend WithEvents iNewContactSameCompany As Divelements.SandRibbon.MenuItem
    Friend WithEvents iSMS As Divelements.SandRibbon.Button
    Friend WithEvents PopupSMS As Divelements.SandRibbon.Popup
    Friend WithEvents iGSMMsg As Divelements.SandRibbon.MenuItem
    Friend WithEvents iSMSSelect As Divelements.SandRibbon.MenuItem
    Friend WithEvents iForwardItem As Divelements.SandRibbon.Button
    Friend WithEvents iImportExport As Divelements.SandRibbon.MenuItem
    Friend WithEvents iMoveable As Divelements.SandRibbon.MenuItem
    Friend WithEvents iTaskNew As Divelements.SandRibbon.Button
    Friend WithEvents iNoteNew As Divelements.SandRibbon.Button
    Friend WithEvents iMailNew As Divelements.SandRibbon.Button
    Friend WithEvents PopupNewMail As Divelements.SandRibbon.Popup
    Friend WithEvents iNewMailNewModule As Divelements.SandRibbon.MenuItem
    Friend WithEvents iCalendarNew As Divelements.SandRibbon.Button
    Friend WithEvents ChunkDelete As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents iDel As Divelements.SandRibbon.Button
    Friend WithEvents PopupDel As Divelements.SandRibbon.Popup
    Friend WithEvents iDelConfirm As Divelements.SandRibbon.MenuItem
    Friend WithEvents iSpam As Divelements.SandRibbon.Button
    Friend WithEvents PopupSpam As Divelements.SandRibbon.Popup
    Friend WithEvents iSpamOptions As Divelements.SandRibbon.MenuItem
    Friend WithEvents iMailRule As Divelements.SandRibbon.Button
    Friend WithEvents ChunkView As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents iContactViewBig As Divelements.SandRibbon.Button
    Friend WithEvents iViewDetails As Divelements.SandRibbon.Button
    Friend WithEvents iReadWindow As Divelements.SandRibbon.Button
    Friend WithEvents PopupReadWindow As Divelements.SandRibbon.Popup
    Friend WithEvents iReadRight As Divelements.SandRibbon.MenuItem
    Friend WithEvents iReadBottom As Divelements.SandRibbon.MenuItem
    Friend WithEvents iMoreNewContact As Divelements.SandRibbon.MenuItem
    Friend WithEvents iNewTaskLevel As Divelements.SandRibbon.MenuItem
    Friend WithEvents iNewTaskSub As Divelements.SandRibbon.MenuItem
    Friend WithEvents iDelRecycle As Divelements.SandRibbon.MenuItem
    Friend WithEvents iDelForever As Divelements.SandRibbon.MenuItem
    Friend WithEvents PopGroupList As Divelements.SandRibbon.Popup
    Friend WithEvents iGroupView As Divelements.SandRibbon.MenuItem
    Friend WithEvents mHideIndex As Divelements.SandRibbon.MenuItem
    Friend WithEvents PopupRule As Divelements.SandRibbon.Popup
    Friend WithEvents iSpamSafe As Divelements.SandRibbon.MenuItem
    Friend WithEvents iSpamBlocked As Divelements.SandRibbon.MenuItem
    Friend WithEvents iDefaultWeek As Divelements.SandRibbon.MenuItem
    Friend WithEvents iDefaultWeek1 As Divelements.SandRibbon.MenuItem
    Friend WithEvents iDefaultWeek2 As Divelements.SandRibbon.MenuItem
    Friend WithEvents iNetwork As Divelements.SandRibbon.Hyperlink
    Friend WithEvents iNewNoteContact As Divelements.SandRibbon.MenuItem
    Friend WithEvents iCloud As Divelements.SandRibbon.Button
    Friend WithEvents ChunkCloud As Divelements.SandRibbon.RibbonChunk
    Friend WithEvents iCloudSync As Divelements.SandRibbon.Button
    Friend WithEvents PopupSyncNet As Divelements.SandRibbon.Popup
    Friend WithEvents iSyncOptions As Divelements.SandRibbon.MenuItem
    Friend WithEvents iServerInfo As Divelements.SandRibbon.Label
    Friend WithEvents NoteMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents iCancelAll As Divelements.SandRibbon.Button
    Friend WithEvents iTemplate As Divelements.SandRibbon.MenuItem
    Friend WithEvents RecentPopup As Divelements.SandRibbon.ContextPopup
    Friend WithEvents PopupHeading1 As Divelements.SandRibbon.PopupHeading
    Friend WithEvents iRecentContacts As Divelements.SandRibbon.MenuItem
    Friend WithEvents iRecentCalendar As Divelements.SandRibbon.MenuItem
    Friend WithEvents iRecentTask As Divelements.SandRibbon.MenuItem
    Friend WithEvents iRecentNote As Divelements.SandRibbon.MenuItem
    Friend WithEvents iRecentMail As Divelements.SandRibbon.MenuItem
    Friend WithEvents iRecentDate As Divelements.SandRibbon.MenuItem
    Friend WithEvents iRecentOneWeek As Divelements.SandRibbon.MenuItem
    Friend WithEvents iRecent2Weeks As Divelements.SandRibbon.MenuItem
    Friend WithEvents iRecentOneMonth As Divelements.SandRibbon.MenuItem
    Friend WithEvents iReadLinks As Divelements.SandRibbon.MenuItem
    Friend WithEvents iMoreNewMeeting As Divelements.SandRibbon.MenuItem
    Friend WithEvents mnuTimeNewMeeting As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents mContactCopy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PopToday As Divelements.SandRibbon.Popup
    Friend WithEvents iShowDays As Divelements.SandRibbon.MenuItem
    Friend WithEvents iShowNoDueDateTasks As Divelements.SandRibbon.MenuItem
    ''' <summary>
    ''' Data objects for the five record kinds. As with the controls, only the instance currently
    ''' held in each field has its events delivered to the form's Handles clauses.
    ''' </summary>
    Friend WithEvents ECalendar As WinPIM15.DBAppointment
    Friend WithEvents EContact As WinPIM15.DBContact
    Friend WithEvents ETask As WinPIM15.DBTask
    Friend WithEvents ENote As WinPIM15.DBNote
    Friend WithEvents EMail As WinPIM15.DBMail
    Friend WithEvents SyncNet As WinPIM15.cSyncNet
    Friend WithEvents cCalSync As CloudCalendarSync
    Friend WithEvents cSyncOutlook As OutlookSyncer
    Friend WithEvents cSyncFolder As WinPIM15.cFolderSync
    Private m_ModuleIndex As Short
    ''' <summary>
    ''' Both start as Nothing, so code reading them must allow for Nothing when no drag is under
    ''' way.
    ''' </summary>
    Private m_DragNode As System.Windows.Forms.TreeNode
    Private m_DragItem As System.Windows.Forms.ListViewItem
    ''' <summary>
    ''' Like every Boolean field, these flags start False, so the form begins neither loading,
    ''' closing nor ready until code sets them.
    ''' </summary>
    Private m_Loading As Boolean
    Private m_Closing As Boolean
    Private m_Dragging As Boolean
    Private m_Refreshing As Boolean
    Private m_Ready As Boolean
    Private m_PinYin As WinPIM15.cPinYin
    Private m_Editing As Boolean
    Private m_SelectedNode As System.Windows.Forms.TreeNode
    Private m_SelectedId As Integer
    ''' <summary>
    ''' A Thread object can be started only once, so each new run of background work needs a fresh
    ''' Thread in this field and in m_MailThread and m_SyncThread.
    ''' </summary>
    Private m_LoadThread As System.Threading.Thread
    Friend WithEvents cIMAPHeader As ImapMailSync
    ''' <summary>
    ''' Controls created on the UI thread may not be touched from a worker thread. Passing a
    ''' delegate such as this one to Control.Invoke or BeginInvoke is the route back to the UI
    ''' thread for updates, including ones to pbIMAP or the status bar.
    ''' </summary>
    Private m_Invoker As InvokeDelegate
    Private m_ImapLoader As ImapMailSync
    Private m_FolderPath As String
    Private m_FolderType As Short
    Private m_AccountName As String
    Private m_AccountId As Integer
    Private m_StatusText As String
    Private m_MailThread As System.Threading.Thread
    Private m_SyncThread As System.Threading.Thread
    Private m_SearchText As String
    Private m_Searching As Boolean
    ''' <summary>
    ''' Public, so other forms can read or move the date directly. A DateTime field holds
    ''' DateTime.MinValue, 1 January of year 1, until it is set; the same holds for m_LastCheck and
    ''' m_MouseDownTime.
    ''' </summary>
    Public CurrentDate As System.DateTime
    Private m_LastCheck As System.DateTime
    Private m_MouseDown As Boolean
    Private m_MouseX As Integer
    Private m_MouseY As Integer
    ''' <summary>
    ''' Compared against GetDoubleClickTime below, a press time can tell two clicks apart from one
    ''' double click. For example, presses 300 ms apart fall inside the usual 500 ms interval, while
    ''' presses 700 ms apart do not.
    ''' </summary>
    Private m_MouseDownTime As System.DateTime
    Private m_CalLeft As Integer
    Private m_CalTop As Integer
    Private m_CalWidth As Integer
    Private m_CalHeight As Integer
    Private m_HourHeight As Integer
    ''' <summary>
    ''' Cell sizes are Single so they can hold a fraction. Splitting 701 pixels over DAYS_PER_WEEK
    ''' gives 100.142..., which an Integer would cut to 100, losing one pixel across the row.
    ''' </summary>
    Private m_CellWidth As Single
    Private m_CellHeight As Single
    ''' <summary>
    ''' Public flags that other code can set directly; all three start False.
    ''' </summary>
    Public CalendarDirty As Boolean
    Public ContactDirty As Boolean
    Public TaskDirty As Boolean
    ''' <summary>
    ''' Nothing until assigned, so reading its Length before then throws a NullReferenceException.
    ''' </summary>
    Private m_Fields As String()
    Private m_Resizing As Boolean
    Private m_DragStart As System.Drawing.Point
    Private m_DragIndex As Integer
    Private m_ViewMode As Short
    Private m_Expanded As Boolean
    Public IsLocked As Boolean
    Private m_Scrolling As Boolean
    Private m_Moving As Boolean
    Private m_Sizing As Boolean
    Private m_RangeStart As System.DateTime
    Private m_RangeEnd As System.DateTime
    ''' <summary>
    ''' A VB Collection counts indexes from 1. Its string keys must be unique, so Add with a key
    ''' already present throws an ArgumentException, and keys compare without regard to case. The
    ''' same rules hold for m_RecentItems.
    ''' </summary>
    Private m_Items As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' A Label created in code shows only after it is added to some control's Controls collection.
    ''' </summary>
    Private m_TipLabel As System.Windows.Forms.Label
    Private m_ScrollValue As Integer
    Private m_ScrollMax As Integer
    ''' <summary>
    ''' Pen and SolidBrush wrap native GDI+ objects. Each one replaced without Dispose keeps its
    ''' native object alive until finalization.
    ''' </summary>
    Private m_GridPen As System.Drawing.Pen
    Private m_BackBrush As System.Drawing.SolidBrush
    Private m_TodayBrush As System.Drawing.SolidBrush
    Private m_SelectBrush As System.Drawing.SolidBrush
    Private m_TextBrush As System.Drawing.SolidBrush
    ''' <summary>
    ''' Nothing until assigned. When sized with ReDim, a bound of n gives n + 1 elements, numbered 0
    ''' to n.
    ''' </summary>
    Private m_Blocks As ItemBlock()
    ''' <summary>
    ''' Typed Object, so with Option Strict Off any member call on it is late bound. A wrong member
    ''' name or type then fails only at run time.
    ''' </summary>
    Private m_SelectedObject As Object
    Public CalendarView As Short
    ''' <summary>
    ''' Each Bitmap is paired with a Graphics that draws onto it. The Graphics has to be disposed no
    ''' later than its Bitmap. A Bitmap's size is fixed, so after a resize both the Bitmap and its
    ''' Graphics have to be created anew.
    ''' </summary>
    Private m_CalBitmap As System.Drawing.Bitmap
    Private m_CalGraphics As System.Drawing.Graphics
    Private m_AllDayBitmap As System.Drawing.Bitmap
    Private m_AllDayGraphics As System.Drawing.Graphics
    Private m_TitleBitmap As System.Drawing.Bitmap
    Private m_TitleGraphics As System.Drawing.Graphics
    Public CalendarFont As System.Drawing.Font
    Private m_StartHour As Short
    Private m_EndHour As Short
    Private m_ItemLeft As Integer
    Private m_ItemTop As Integer
    Private m_ItemSelected As Boolean
    Private m_ItemWidth As Integer
    Private m_ItemHeight As Integer
    Private m_CutNode As System.Windows.Forms.TreeNode
    Private m_DropNode As System.Windows.Forms.TreeNode
    Private m_DropTarget As Short
    Private m_ScaleX As Single
    Private m_ScaleY As Single
    Public SelectedDate As System.DateTime
    Private Const DAYS_PER_WEEK As Integer = 7
    Private Const DEFAULT_HOUR As Integer = 9
    Private m_DayLeft As Integer
    Private m_DayTop As Integer
    Private m_DayWidth As Integer
    Private m_DayHeight As Integer
    Private m_Printing As Boolean
    Private m_RowCount As Integer
    Private m_ViewState As ViewState
    Private m_RecentItems As Microsoft.VisualBasic.Collection
    ''' <summary>
    ''' These ribbon objects are held without WithEvents, so their events reach code only through
    ''' AddHandler. They start as Nothing.
    ''' </summary>
    Private m_ExtraTab As Divelements.SandRibbon.RibbonTab
    Private m_ExtraButton1 As Divelements.SandRibbon.Button
    Private m_ExtraCombo As Divelements.SandRibbon.ComboBox
    Private m_ExtraButton2 As Divelements.SandRibbon.Button
    Private m_ExtraPopup As Divelements.SandRibbon.Popup
    Private m_ExtraMenu As Divelements.SandRibbon.Menu
    Private m_ExtraMenuItem1 As Divelements.SandRibbon.MenuItem
    Private m_ExtraMenuItem2 As Divelements.SandRibbon.MenuItem
    ''' <summary>
    ''' Integer constants, so arithmetic on them stays in whole pixels; for instance, ten rows at
    ''' ROW_HEIGHT take 210 pixels.
    ''' </summary>
    Private Const ROW_HEIGHT As Integer = 21
    Private Const ROW_PADDING As Integer = 2
    ''' <summary>
    ''' BackgroundWorker runs DoWork on a thread-pool thread. It raises ProgressChanged and
    ''' RunWorkerCompleted on the starting thread when that thread has a UI synchronization context.
    ''' Calling RunWorkerAsync while IsBusy is True throws an InvalidOperationException.
    ''' </summary>
    Friend WithEvents bgCheckFunction As System.ComponentModel.BackgroundWorker
    Friend WithEvents bgSync As System.ComponentModel.BackgroundWorker
    Private m_SyncRunning As Boolean
    Private m_CheckRunning As Boolean

    ''' <summary>
    ''' Returns the user's double-click interval in milliseconds, taken from the mouse settings
    ''' through SystemInformation; the Windows default is 500.
    ''' </summary>
    Private Function GetDoubleClickTime() As Integer
        Return SystemInformation.DoubleClickTime
    End Function
    ''' <summary>
    ''' Fills lpRect with the outer bounds of the window in screen coordinates, title bar and
    ''' borders included, in the order Left, Top, Right, Bottom (Width and Height hold the right
    ''' and bottom edges, which lie one past the last pixel). A zero return means the call failed,
    ''' for example for a handle that names no control of this program; lpRect is then left as it
    ''' is.
    ''' </summary>
    Public Function GetWindowRect(ByVal hWnd As Integer, ByRef lpRect As WindowPlacement) As Integer
        ' Control.FromHandle finds only handles of Windows Forms controls in this process. The
        ' Integer handle is widened to IntPtr before the lookup.
        Dim window As Control = Control.FromHandle(New IntPtr(hWnd))
        If window Is Nothing Then Return 0
        Dim bounds As Rectangle = window.Bounds
        ' A child's Bounds are in its parent's client coordinates, so they are mapped through the
        ' parent. A form with no parent keeps its Bounds as they are, already in screen
        ' coordinates. Example: Bounds (10, 20, 100, 30) inside a parent whose client area starts
        ' at screen (200, 150) become (210, 170, 100, 30).
        If window.Parent IsNot Nothing Then bounds = window.Parent.RectangleToScreen(bounds)
        lpRect.Left = bounds.Left
        lpRect.Top = bounds.Top
        ' Continuing the example, Right is 210 + 100 = 310 and Bottom is 170 + 30 = 200. lpRect
        ' therefore gets Left 210, Top 170, Width 310 and Height 200, and a caller wanting the
        ' size subtracts Left and Top.
        lpRect.Width = bounds.Right
        lpRect.Height = bounds.Bottom
        ' Any control that is found reports success, a hidden one included, since its Bounds still
        ' hold its last layout.
        Return 1
    End Function
    ''' <summary>
    ''' Gives the cursor position in screen coordinates, not client coordinates. It has to go
    ''' through PointToClient before it is compared with a control's bounds. Columns holds X and
    ''' Rows holds Y.
    ''' </summary>
    Public Function GetCursorPos(ByRef lpPoint As CursorPosition) As Integer
        lpPoint.Columns = Cursor.Position.X
        lpPoint.Rows = Cursor.Position.Y
        ' There is no failure branch: the result is 1 on every call, so a caller's test for 0
        ' never fires.
        Return 1
    End Function

    ''' <summary>
    ''' Shared P/Invoke into urlmon.dll. FeatureEntry takes an INTERNETFEATURELIST value, and
    ''' dwFlags takes a SET_FEATURE_ON_* value passed as an unsigned 32-bit integer. fEnable is
    ''' marshalled as a 4-byte Win32 BOOL. The return value is an HRESULT, 0 for S_OK, and the
    ''' setting affects the WebBrowser control and other Internet Explorer components in this
    ''' process.
    ''' </summary>
    <System.Runtime.InteropServices.DllImport("urlmon.dll")>
    Public Shared Function CoInternetSetFeatureEnabled(ByVal FeatureEntry As Integer, <System.Runtime.InteropServices.MarshalAs(System.Runtime.InteropServices.UnmanagedType.U4)> ByVal dwFlags As Integer, ByVal fEnable As Boolean) As Integer
    End Function
End Class
End Namespace
