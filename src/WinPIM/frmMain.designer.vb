Imports Divelements.SandRibbon
Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm
    Implements System.Windows.Forms.IMessageFilter

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmMain))
        Dim RibbonRenderer1 As Divelements.SandRibbon.Rendering.RibbonRenderer = New Divelements.SandRibbon.Rendering.RibbonRenderer
        Me.Label_1 = New Divelements.SandRibbon.Label
        Me.MenuItem_0 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_30 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_1 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_45 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_60 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_80 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_3 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_31 = New Divelements.SandRibbon.MenuItem
        Me.Button_19 = New Divelements.SandRibbon.Button
        Me.Button_20 = New Divelements.SandRibbon.Button
        Me.MenuItem_56 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_8 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_9 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_78 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_67 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_68 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_66 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_4 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_91 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_5 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_6 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_7 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_10 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_11 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_12 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_13 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_14 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_15 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_16 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_17 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_18 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_19 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_20 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_21 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_22 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_23 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_29 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_24 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_25 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_53 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_54 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_55 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_26 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_27 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_28 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_32 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_33 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_34 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_35 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_47 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_36 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_37 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_38 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_59 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_39 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_40 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_41 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_42 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_43 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_44 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_46 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_49 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_48 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_75 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_76 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_77 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_50 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_51 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_52 = New Divelements.SandRibbon.MenuItem
        Me.Button_24 = New Divelements.SandRibbon.Button
        Me.Button_35 = New Divelements.SandRibbon.Button
        Me.MenuItem_57 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_58 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_64 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_65 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_90 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_69 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_70 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_62 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_63 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_73 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_74 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_71 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_72 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_61 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_79 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_81 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_82 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_83 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_84 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_85 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_86 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_87 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_88 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_89 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_92 = New Divelements.SandRibbon.MenuItem
        Me.MenuItem_93 = New Divelements.SandRibbon.MenuItem
        Me.StatusBarStrip_0 = New Divelements.SandRibbon.StatusBarStrip
        Me.Label_3 = New Divelements.SandRibbon.Label
        Me.Label_0 = New Divelements.SandRibbon.Label
        Me.ProgressBar_0 = New Divelements.SandRibbon.ProgressBar
        Me.Hyperlink_0 = New Divelements.SandRibbon.Hyperlink
        Me.Label_2 = New Divelements.SandRibbon.Label
        Me.Button_25 = New Divelements.SandRibbon.Button
        Me.Button_27 = New Divelements.SandRibbon.Button
        Me.Button_26 = New Divelements.SandRibbon.Button
        Me.FieldsMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mFields = New System.Windows.Forms.ToolStripMenuItem
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.RibMain = New Divelements.SandRibbon.Ribbon
        Me.TabContacts = New Divelements.SandRibbon.RibbonTab
        Me.RibbonChunk_0 = New Divelements.SandRibbon.RibbonChunk
        Me.Button_0 = New Divelements.SandRibbon.Button
        Me.Button_41 = New Divelements.SandRibbon.Button
        Me.Button_38 = New Divelements.SandRibbon.Button
        Me.Button_39 = New Divelements.SandRibbon.Button
        Me.Button_40 = New Divelements.SandRibbon.Button
        Me.Popup_12 = New Divelements.SandRibbon.Popup
        Me.Button_1 = New Divelements.SandRibbon.Button
        Me.Button_21 = New Divelements.SandRibbon.Button
        Me.Popup_3 = New Divelements.SandRibbon.Popup
        Me.RibbonChunk_8 = New Divelements.SandRibbon.RibbonChunk
        Me.Button_22 = New Divelements.SandRibbon.Button
        Me.Popup_4 = New Divelements.SandRibbon.Popup
        Me.Button_23 = New Divelements.SandRibbon.Button
        Me.Popup_5 = New Divelements.SandRibbon.Popup
        Me.Button_36 = New Divelements.SandRibbon.Button
        Me.Popup_11 = New Divelements.SandRibbon.Popup
        Me.RibbonChunk_1 = New Divelements.SandRibbon.RibbonChunk
        Me.Button_30 = New Divelements.SandRibbon.Button
        Me.RibbonChunk_3 = New Divelements.SandRibbon.RibbonChunk
        Me.Button_31 = New Divelements.SandRibbon.Button
        Me.Separator_1 = New Divelements.SandRibbon.Separator
        Me.Button_4 = New Divelements.SandRibbon.Button
        Me.Button_3 = New Divelements.SandRibbon.Button
        Me.Button_2 = New Divelements.SandRibbon.Button
        Me.RibbonManager_0 = New Divelements.SandRibbon.RibbonManager(Me.components)
        Me.TabCalendar = New Divelements.SandRibbon.RibbonTab
        Me.RibbonChunk_2 = New Divelements.SandRibbon.RibbonChunk
        Me.Button_16 = New Divelements.SandRibbon.Button
        Me.Popup_19 = New Divelements.SandRibbon.Popup
        Me.Separator_0 = New Divelements.SandRibbon.Separator
        Me.Button_15 = New Divelements.SandRibbon.Button
        Me.Button_14 = New Divelements.SandRibbon.Button
        Me.Popup_9 = New Divelements.SandRibbon.Popup
        Me.Button_13 = New Divelements.SandRibbon.Button
        Me.Popup_8 = New Divelements.SandRibbon.Popup
        Me.RibbonChunk_6 = New Divelements.SandRibbon.RibbonChunk
        Me.Button_18 = New Divelements.SandRibbon.Button
        Me.RibbonChunk_11 = New Divelements.SandRibbon.RibbonChunk
        Me.Button_32 = New Divelements.SandRibbon.Button
        Me.TabTask = New Divelements.SandRibbon.RibbonTab
        Me.RibbonChunk_7 = New Divelements.SandRibbon.RibbonChunk
        Me.Button_11 = New Divelements.SandRibbon.Button
        Me.RibbonChunk_9 = New Divelements.SandRibbon.RibbonChunk
        Me.RibbonChunk_15 = New Divelements.SandRibbon.RibbonChunk
        Me.Button_49 = New Divelements.SandRibbon.Button
        Me.Popup_18 = New Divelements.SandRibbon.Popup
        Me.Button_48 = New Divelements.SandRibbon.Button
        Me.TabNote = New Divelements.SandRibbon.RibbonTab
        Me.RibbonChunk_4 = New Divelements.SandRibbon.RibbonChunk
        Me.Button_5 = New Divelements.SandRibbon.Button
        Me.Button_6 = New Divelements.SandRibbon.Button
        Me.RibbonChunk_12 = New Divelements.SandRibbon.RibbonChunk
        Me.Button_33 = New Divelements.SandRibbon.Button
        Me.Button_37 = New Divelements.SandRibbon.Button
        Me.RibbonChunk_14 = New Divelements.SandRibbon.RibbonChunk
        Me.Button_45 = New Divelements.SandRibbon.Button
        Me.Button_46 = New Divelements.SandRibbon.Button
        Me.Popup_16 = New Divelements.SandRibbon.Popup
        Me.Button_47 = New Divelements.SandRibbon.Button
        Me.Popup_15 = New Divelements.SandRibbon.Popup
        Me.TabMail = New Divelements.SandRibbon.RibbonTab
        Me.RibbonChunk_5 = New Divelements.SandRibbon.RibbonChunk
        Me.Button_7 = New Divelements.SandRibbon.Button
        Me.Button_8 = New Divelements.SandRibbon.Button
        Me.Button_9 = New Divelements.SandRibbon.Button
        Me.Popup_0 = New Divelements.SandRibbon.Popup
        Me.RibbonChunk_13 = New Divelements.SandRibbon.RibbonChunk
        Me.Button_42 = New Divelements.SandRibbon.Button
        Me.Popup_13 = New Divelements.SandRibbon.Popup
        Me.Button_43 = New Divelements.SandRibbon.Button
        Me.Popup_14 = New Divelements.SandRibbon.Popup
        Me.Button_44 = New Divelements.SandRibbon.Button
        Me.Popup_17 = New Divelements.SandRibbon.Popup
        Me.RibbonChunk_10 = New Divelements.SandRibbon.RibbonChunk
        Me.Button_10 = New Divelements.SandRibbon.Button
        Me.Popup_1 = New Divelements.SandRibbon.Popup
        Me.Button_50 = New Divelements.SandRibbon.Button
        Me.Button_12 = New Divelements.SandRibbon.Button
        Me.QuickAccessToolBar_0 = New Divelements.SandRibbon.QuickAccessToolBar
        Me.Button_29 = New Divelements.SandRibbon.Button
        Me.Popup_7 = New Divelements.SandRibbon.Popup
        Me.Button_17 = New Divelements.SandRibbon.Button
        Me.Popup_2 = New Divelements.SandRibbon.Popup
        Me.Button_34 = New Divelements.SandRibbon.Button
        Me.Popup_10 = New Divelements.SandRibbon.Popup
        Me.Button_28 = New Divelements.SandRibbon.Button
        Me.Popup_6 = New Divelements.SandRibbon.Popup
        Me.sbStatusBar = New Divelements.SandRibbon.StatusBar
        Me.TimerMail = New System.Windows.Forms.Timer(Me.components)
        Me.cTT = New System.Windows.Forms.ToolTip(Me.components)
        Me.PanelClient = New System.Windows.Forms.SplitContainer
        Me.PanelCalendar = New System.Windows.Forms.Panel
        Me.dpNav = New System.Windows.Forms.MonthCalendar
        Me.PanelFilter = New System.Windows.Forms.SplitContainer
        Me.tvFilter = New System.Windows.Forms.TreeView
        Me.PanelPreview = New System.Windows.Forms.SplitContainer
        Me.picTitle = New System.Windows.Forms.PictureBox
        Me.vsAllDay = New System.Windows.Forms.VScrollBar
        Me.picBarHeader = New System.Windows.Forms.PictureBox
        Me.PanelCalendarInfo = New System.Windows.Forms.Panel
        Me.bMonthPre = New System.Windows.Forms.Button
        Me.lblMonth = New System.Windows.Forms.Label
        Me.lblToday = New System.Windows.Forms.Label
        Me.bMonthNext = New System.Windows.Forms.Button
        Me.vsCalendar = New System.Windows.Forms.VScrollBar
        Me.txtMsg = New System.Windows.Forms.TextBox
        Me.picCal = New System.Windows.Forms.PictureBox
        Me.ContactItemMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mContactOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator
        Me.mContactCut = New System.Windows.Forms.ToolStripMenuItem
        Me.mContactCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.mContactMove = New System.Windows.Forms.ToolStripMenuItem
        Me.mContactShortcut = New System.Windows.Forms.ToolStripMenuItem
        Me.mContactClipSep = New System.Windows.Forms.ToolStripSeparator
        Me.mMailMerge = New System.Windows.Forms.ToolStripMenuItem
        Me.mTemplateNew = New System.Windows.Forms.ToolStripMenuItem
        Me.mTemplateEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mTemplateMerge = New System.Windows.Forms.ToolStripMenuItem
        Me.mCreate = New System.Windows.Forms.ToolStripMenuItem
        Me.mCreateSameCompany = New System.Windows.Forms.ToolStripMenuItem
        Me.mCreateAppointment = New System.Windows.Forms.ToolStripMenuItem
        Me.mCreateTask = New System.Windows.Forms.ToolStripMenuItem
        Me.mCreateNote = New System.Windows.Forms.ToolStripMenuItem
        Me.mAction = New System.Windows.Forms.ToolStripMenuItem
        Me.mDialSP = New System.Windows.Forms.ToolStripMenuItem
        Me.mDialSP2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mDialHP = New System.Windows.Forms.ToolStripMenuItem
        Me.mDialHP2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mDialMP = New System.Windows.Forms.ToolStripMenuItem
        Me.mDialMP2 = New System.Windows.Forms.ToolStripMenuItem
        Me.mDialBP = New System.Windows.Forms.ToolStripMenuItem
        Me.mDialSep = New System.Windows.Forms.ToolStripSeparator
        Me.mFaxS = New System.Windows.Forms.ToolStripMenuItem
        Me.mFaxH = New System.Windows.Forms.ToolStripMenuItem
        Me.mFaxSep = New System.Windows.Forms.ToolStripSeparator
        Me.mGSMMsg = New System.Windows.Forms.ToolStripMenuItem
        Me.mSMSSelect = New System.Windows.Forms.ToolStripMenuItem
        Me.mSMSSep = New System.Windows.Forms.ToolStripSeparator
        Me.mMailEmpty = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailModule = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailModuleNew = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailSelect = New System.Windows.Forms.ToolStripMenuItem
        Me.mCopyMail = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem5 = New System.Windows.Forms.ToolStripSeparator
        Me.mMapHome = New System.Windows.Forms.ToolStripMenuItem
        Me.mMapCompany = New System.Windows.Forms.ToolStripMenuItem
        Me.mMapOther = New System.Windows.Forms.ToolStripMenuItem
        Me.mMapSep = New System.Windows.Forms.ToolStripSeparator
        Me.mWWWS = New System.Windows.Forms.ToolStripMenuItem
        Me.mWWWPersonal = New System.Windows.Forms.ToolStripMenuItem
        Me.mWebSep = New System.Windows.Forms.ToolStripSeparator
        Me.mSendIM = New System.Windows.Forms.ToolStripMenuItem
        Me.mContactTagSep = New System.Windows.Forms.ToolStripSeparator
        Me.mContactTag = New System.Windows.Forms.ToolStripMenuItem
        Me.mContactTagToday = New System.Windows.Forms.ToolStripMenuItem
        Me.mContactTagTommorow = New System.Windows.Forms.ToolStripMenuItem
        Me.mContactTagThisWeek = New System.Windows.Forms.ToolStripMenuItem
        Me.mContactTagNextWeek = New System.Windows.Forms.ToolStripMenuItem
        Me.mContactTagNoDate = New System.Windows.Forms.ToolStripMenuItem
        Me.mContactTagCustomize = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.mContactTagDone = New System.Windows.Forms.ToolStripMenuItem
        Me.mContactTagClear = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator
        Me.mContactDel = New System.Windows.Forms.ToolStripMenuItem
        Me.NoteItemMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mNoteOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem11 = New System.Windows.Forms.ToolStripSeparator
        Me.mNoteCut = New System.Windows.Forms.ToolStripMenuItem
        Me.mNoteMove = New System.Windows.Forms.ToolStripMenuItem
        Me.mNoteShortcut = New System.Windows.Forms.ToolStripMenuItem
        Me.mNoteClipSep = New System.Windows.Forms.ToolStripSeparator
        Me.mNotePrint = New System.Windows.Forms.ToolStripMenuItem
        Me.mNoteSend = New System.Windows.Forms.ToolStripMenuItem
        Me.mNoteContactsSep = New System.Windows.Forms.ToolStripSeparator
        Me.mNoteContacts = New System.Windows.Forms.ToolStripMenuItem
        Me.mNoteContactsSendAll = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem4 = New System.Windows.Forms.ToolStripSeparator
        Me.mNoteDel = New System.Windows.Forms.ToolStripMenuItem
        Me.DragMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuDragMove = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDragCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDragMap = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDragAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuDragDel = New System.Windows.Forms.ToolStripMenuItem
        Me.TaskItemMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuTaskEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTaskDel = New System.Windows.Forms.ToolStripMenuItem
        Me.mSepTaskEdit = New System.Windows.Forms.ToolStripSeparator
        Me.mnuTaskAdd = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTaskLevel = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTaskSub = New System.Windows.Forms.ToolStripMenuItem
        Me.mSepTaskNew = New System.Windows.Forms.ToolStripSeparator
        Me.mnuTaskOutdent = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTaskIndent = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTaskDone = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTaskContactsSep = New System.Windows.Forms.ToolStripSeparator
        Me.mnuTaskContacts = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTaskContactsSendAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mSepTaskRefresh = New System.Windows.Forms.ToolStripSeparator
        Me.mnuTaskRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.CalendarItemMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mnuTimeNew = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTimeNewMeeting = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTimeEdit = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTimeDel = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem13 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuTimeCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTimeMove = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem14 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuTimeToday = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTimeGoto = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem15 = New System.Windows.Forms.ToolStripSeparator
        Me.mnuTimeSend = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTimeContactsSep = New System.Windows.Forms.ToolStripSeparator
        Me.mnuTimeContacts = New System.Windows.Forms.ToolStripMenuItem
        Me.mnuTimeContactsSendAll = New System.Windows.Forms.ToolStripMenuItem
        Me.MailItemMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mMailOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem17 = New System.Windows.Forms.ToolStripSeparator
        Me.mMailReply = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailReplyAll = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailForward = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailForwardAs = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailSendAgain = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem18 = New System.Windows.Forms.ToolStripSeparator
        Me.mMailRead = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailUnRead = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem19 = New System.Windows.Forms.ToolStripSeparator
        Me.mMailDel = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailSpam = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailPrintSep = New System.Windows.Forms.ToolStripSeparator
        Me.mMailPrint = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailTagSep = New System.Windows.Forms.ToolStripSeparator
        Me.mMailTag = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailTagToday = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailTagTommorow = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailTagThisWeek = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailTagNextWeek = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailTagNoDate = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailTagCustomize = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator
        Me.mMailTagDone = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailTagClear = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.mMailProp = New System.Windows.Forms.ToolStripMenuItem
        Me.ItemTag = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mTagToday = New System.Windows.Forms.ToolStripMenuItem
        Me.mTagTommorow = New System.Windows.Forms.ToolStripMenuItem
        Me.mTagThisWeek = New System.Windows.Forms.ToolStripMenuItem
        Me.mTagNextWeek = New System.Windows.Forms.ToolStripMenuItem
        Me.mTagNoDate = New System.Windows.Forms.ToolStripMenuItem
        Me.mTagCustomize = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem9 = New System.Windows.Forms.ToolStripSeparator
        Me.mTagDone = New System.Windows.Forms.ToolStripMenuItem
        Me.mTagClean = New System.Windows.Forms.ToolStripMenuItem
        Me.CategoryMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mCatN0 = New System.Windows.Forms.ToolStripMenuItem
        Me.mCatN99 = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mMailNew = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem10 = New System.Windows.Forms.ToolStripSeparator
        Me.mMailSendReceive = New System.Windows.Forms.ToolStripMenuItem
        Me.mMailRemote = New System.Windows.Forms.ToolStripMenuItem
        Me.FolderMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mFolderNew = New System.Windows.Forms.ToolStripMenuItem
        Me.mFolderSep = New System.Windows.Forms.ToolStripSeparator
        Me.mFolderCut = New System.Windows.Forms.ToolStripMenuItem
        Me.mFolderPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.mFolderSepClip = New System.Windows.Forms.ToolStripSeparator
        Me.mFolderDelete = New System.Windows.Forms.ToolStripMenuItem
        Me.mFolderRename = New System.Windows.Forms.ToolStripMenuItem
        Me.mFolderSep2 = New System.Windows.Forms.ToolStripSeparator
        Me.mFolderProp = New System.Windows.Forms.ToolStripMenuItem
        Me.mFolderEmpty = New System.Windows.Forms.ToolStripMenuItem
        Me.mFolderIMAP = New System.Windows.Forms.ToolStripMenuItem
        Me.TimerCheck = New System.Windows.Forms.Timer(Me.components)
        Me.NotifyIcon_0 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.TrayMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mTrayOpen = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem16 = New System.Windows.Forms.ToolStripSeparator
        Me.mTrayExit = New System.Windows.Forms.ToolStripMenuItem
        Me.Timer_0 = New System.Windows.Forms.Timer(Me.components)
        Me.iCalMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mICalRename = New System.Windows.Forms.ToolStripMenuItem
        Me.mICalStyle = New System.Windows.Forms.ToolStripMenuItem
        Me.mICalCopy = New System.Windows.Forms.ToolStripMenuItem
        Me.mICalDel = New System.Windows.Forms.ToolStripMenuItem
        Me.ContactMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mContactNew = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator
        Me.mContactBig = New System.Windows.Forms.ToolStripMenuItem
        Me.mContactDetails = New System.Windows.Forms.ToolStripMenuItem
        Me.mContactRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripMenuItem12 = New System.Windows.Forms.ToolStripSeparator
        Me.mContactPaste = New System.Windows.Forms.ToolStripMenuItem
        Me.mCantactPasteSep = New System.Windows.Forms.ToolStripSeparator
        Me.mContactProp = New System.Windows.Forms.ToolStripMenuItem
        Me.ContactMenu1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.mNoteNew = New System.Windows.Forms.ToolStripMenuItem
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.mNoteRefresh = New System.Windows.Forms.ToolStripMenuItem
        Me.mNoteRefreshSep = New System.Windows.Forms.ToolStripSeparator
        Me.mNotePaste = New System.Windows.Forms.ToolStripMenuItem
        Me.mNotePasteSep = New System.Windows.Forms.ToolStripSeparator
        Me.mNoteProp = New System.Windows.Forms.ToolStripMenuItem
        Me.ContextPopup_0 = New Divelements.SandRibbon.ContextPopup
        Me.PopupHeading_0 = New Divelements.SandRibbon.PopupHeading
        Me.tvMail = New CountedTreeView
        Me.lvPlan = New SortableListView
        Me.ColumnHeader_0 = New System.Windows.Forms.ColumnHeader
        Me.ColumnHeader_1 = New System.Windows.Forms.ColumnHeader
        Me.tvTreeView = New CountedTreeView
        Me.tvInfo = New CountedTreeView
        Me.lvNav = New SortableListView
        Me.ColumnHeader_2 = New System.Windows.Forms.ColumnHeader
        Me.lvMail = New SortableListView
        Me.lvTask = New SortableListView
        Me.lvInfo = New SortableListView
        Me.lvListView = New SortableListView
        Me.lvTime = New SortableListView
        Dim StatusBarStrip1 As Divelements.SandRibbon.StatusBarStrip = New Divelements.SandRibbon.StatusBarStrip
        Dim Menu1 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu7 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu9 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim StripLayout1 As Divelements.SandRibbon.StripLayout = New Divelements.SandRibbon.StripLayout
        Dim Menu3 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu5 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu17 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu10 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu8 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu22 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu23 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu24 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu25 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu21 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu19 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim StripLayout4 As Divelements.SandRibbon.StripLayout = New Divelements.SandRibbon.StripLayout
        Dim Menu11 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu26 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu27 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu28 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu30 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu20 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu33 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu29 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu18 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu2 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu6 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Dim Menu12 As Divelements.SandRibbon.Menu = New Divelements.SandRibbon.Menu
        Me.FieldsMenu.SuspendLayout()
        Me.RibMain.SuspendLayout()
        Me.PanelClient.Panel1.SuspendLayout()
        Me.PanelClient.Panel2.SuspendLayout()
        Me.PanelClient.SuspendLayout()
        Me.PanelCalendar.SuspendLayout()
        Me.PanelFilter.Panel1.SuspendLayout()
        Me.PanelFilter.Panel2.SuspendLayout()
        Me.PanelFilter.SuspendLayout()
        Me.PanelPreview.Panel1.SuspendLayout()
        Me.PanelPreview.Panel2.SuspendLayout()
        Me.PanelPreview.SuspendLayout()
        CType(Me.picTitle, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picBarHeader, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelCalendarInfo.SuspendLayout()
        CType(Me.picCal, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.ContactItemMenu.SuspendLayout()
        Me.NoteItemMenu.SuspendLayout()
        Me.DragMenu.SuspendLayout()
        Me.TaskItemMenu.SuspendLayout()
        Me.CalendarItemMenu.SuspendLayout()
        Me.MailItemMenu.SuspendLayout()
        Me.ItemTag.SuspendLayout()
        Me.CategoryMenu.SuspendLayout()
        Me.ContextMenuStrip1.SuspendLayout()
        Me.FolderMenu.SuspendLayout()
        Me.TrayMenu.SuspendLayout()
        Me.iCalMenu.SuspendLayout()
        Me.ContactMenu.SuspendLayout()
        Me.ContactMenu1.SuspendLayout()
        Me.SuspendLayout()
        '
        'StatusBarStrip1
        '
        StatusBarStrip1.DrawSeparators = False
        StatusBarStrip1.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Label_1})
        Me.Label_1.Text = "Label1"
        '
        'Menu1
        '
        Menu1.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_0})
        Me.MenuItem_0.Text = "32059"
        '
        'Menu7
        '
        Menu7.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_30, Me.MenuItem_1})
        Me.MenuItem_30.Text = "32010"
        Me.MenuItem_1.Text = "32053"
        '
        'Menu9
        '
        Menu9.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_45, Me.MenuItem_60, Me.MenuItem_80, Me.MenuItem_3, Me.MenuItem_31})
        Me.MenuItem_45.Shortcut = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Shift) _
                    Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.MenuItem_45.Text = "10456"
        Me.MenuItem_60.GroupName = "Tools"
        Me.MenuItem_60.Text = "50400"
        Me.MenuItem_80.GroupName = "Template"
        Me.MenuItem_80.Text = "50600"
        Me.MenuItem_3.GroupName = "Options"
        Me.MenuItem_3.Text = "10417"
        Me.MenuItem_31.Shortcut = System.Windows.Forms.Keys.F5
        Me.MenuItem_31.Text = "10341"
        '
        'StripLayout1
        '
        StripLayout1.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Button_19, Me.Button_20})
        StripLayout1.LayoutDirection = Divelements.SandRibbon.LayoutDirection.Vertical
        Me.Button_19.Image = My.Resources.Resources.Outdent16
        Me.Button_19.Text = "50017"
        Me.Button_20.Image = My.Resources.Resources.Indent16
        Me.Button_20.Text = "50018"
        '
        'Menu3
        '
        Menu3.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_56, Me.MenuItem_8, Me.MenuItem_9, Me.MenuItem_78, Me.MenuItem_67, Me.MenuItem_68, Me.MenuItem_66, Me.MenuItem_4, Me.MenuItem_91, Me.MenuItem_5, Me.MenuItem_6, Me.MenuItem_7})
        Me.MenuItem_56.GroupName = "Contact"
        Me.MenuItem_56.Text = "30086"
        Me.MenuItem_8.GroupName = "Contact"
        Me.MenuItem_8.Text = "30084"
        Me.MenuItem_9.GroupName = "Contact"
        Me.MenuItem_9.Text = "30085"
        Me.MenuItem_78.GroupName = "Contact"
        Me.MenuItem_78.Text = "30087"
        Me.MenuItem_67.GroupName = "Contact"
        Me.MenuItem_67.Text = "10252"
        Me.MenuItem_68.GroupName = "Contact"
        Me.MenuItem_68.Text = "10249"
        Me.MenuItem_66.Text = "10201"
        Me.MenuItem_4.Text = "30313"
        Me.MenuItem_91.Text = "33063"
        Me.MenuItem_5.Text = "10210"
        Me.MenuItem_6.Text = "30335"
        Me.MenuItem_7.Text = "32011"
        '
        'Menu5
        '
        Menu5.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_10, Me.MenuItem_11, Me.MenuItem_12})
        Me.MenuItem_10.Text = "10463"
        Me.MenuItem_11.Text = "10476"
        Me.MenuItem_12.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu17})
        Me.MenuItem_12.Text = "10464"
        '
        'Menu10
        '
        Menu10.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_13, Me.MenuItem_14, Me.MenuItem_15, Me.MenuItem_16, Me.MenuItem_17, Me.MenuItem_18, Me.MenuItem_19, Me.MenuItem_20, Me.MenuItem_21, Me.MenuItem_22, Me.MenuItem_23, Me.MenuItem_24, Me.MenuItem_25, Me.MenuItem_53, Me.MenuItem_54, Me.MenuItem_55, Me.MenuItem_26, Me.MenuItem_27, Me.MenuItem_28})
        Me.MenuItem_13.GroupName = "Phone"
        Me.MenuItem_13.Tag = "28"
        Me.MenuItem_13.Text = "MenuItem3"
        Me.MenuItem_14.GroupName = "Phone"
        Me.MenuItem_14.Tag = "29"
        Me.MenuItem_14.Text = "MenuItem2"
        Me.MenuItem_15.GroupName = "Phone"
        Me.MenuItem_15.Tag = "16"
        Me.MenuItem_15.Text = "MenuItem4"
        Me.MenuItem_16.GroupName = "Phone"
        Me.MenuItem_16.Tag = "17"
        Me.MenuItem_16.Text = "MenuItem5"
        Me.MenuItem_17.GroupName = "Phone"
        Me.MenuItem_17.Tag = "5"
        Me.MenuItem_17.Text = "MenuItem6"
        Me.MenuItem_18.GroupName = "Phone"
        Me.MenuItem_18.Tag = "43"
        Me.MenuItem_18.Text = "MenuItem7"
        Me.MenuItem_19.GroupName = "Phone"
        Me.MenuItem_19.Tag = "4"
        Me.MenuItem_19.Text = "MenuItem2"
        Me.MenuItem_20.GroupName = "Fax"
        Me.MenuItem_20.Tag = "30"
        Me.MenuItem_20.Text = "MenuItem3"
        Me.MenuItem_21.GroupName = "Fax"
        Me.MenuItem_21.Tag = "18"
        Me.MenuItem_21.Text = "MenuItem4"
        Me.MenuItem_22.GroupName = "Mail"
        Me.MenuItem_22.Text = "30212"
        Me.MenuItem_23.GroupName = "Mail"
        Me.MenuItem_23.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu8})
        Me.MenuItem_23.Text = "30213"
        '
        'Menu8
        '
        Menu8.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_29})
        Me.MenuItem_29.Text = "10463"
        Me.MenuItem_24.GroupName = "Mail"
        Me.MenuItem_24.Text = "10439"
        Me.MenuItem_25.GroupName = "Mail"
        Me.MenuItem_25.Text = "10475"
        Me.MenuItem_53.GroupName = "Map"
        Me.MenuItem_53.Text = "MenuItem2"
        Me.MenuItem_54.GroupName = "Map"
        Me.MenuItem_54.Text = "MenuItem3"
        Me.MenuItem_55.GroupName = "Map"
        Me.MenuItem_55.Text = "MenuItem4"
        Me.MenuItem_26.GroupName = "www"
        Me.MenuItem_26.Text = "10445"
        Me.MenuItem_27.GroupName = "www"
        Me.MenuItem_27.Text = "10443"
        Me.MenuItem_28.GroupName = "IM"
        Me.MenuItem_28.Text = "11303"
        '
        'Menu22
        '
        Menu22.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_32, Me.MenuItem_33, Me.MenuItem_34, Me.MenuItem_35, Me.MenuItem_47, Me.MenuItem_36, Me.MenuItem_37, Me.MenuItem_38})
        Me.MenuItem_32.GroupName = "Content"
        Me.MenuItem_32.Shortcut = System.Windows.Forms.Keys.F1
        Me.MenuItem_32.Text = "10501"
        Me.MenuItem_33.Text = "10508"
        Me.MenuItem_34.Text = "10510"
        Me.MenuItem_35.Text = "10522"
        Me.MenuItem_47.GroupName = "Trial"
        Me.MenuItem_47.Text = "22415"
        Me.MenuItem_36.Text = "10520"
        Me.MenuItem_37.Text = "10516"
        Me.MenuItem_38.GroupName = "About"
        Me.MenuItem_38.Text = "10518"
        '
        'Menu23
        '
        Menu23.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_59, Me.MenuItem_39, Me.MenuItem_40, Me.MenuItem_41, Me.MenuItem_42, Me.MenuItem_43, Me.MenuItem_44})
        Me.MenuItem_59.Text = "10064"
        Me.MenuItem_39.GroupName = "Print"
        Me.MenuItem_39.Image = My.Resources.Resources.Print16
        Me.MenuItem_39.Shortcut = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.P), System.Windows.Forms.Keys)
        Me.MenuItem_39.Text = "10010"
        Me.MenuItem_40.Text = "10058"
        Me.MenuItem_41.Text = "10059"
        Me.MenuItem_42.GroupName = "Accounts"
        Me.MenuItem_42.Text = "10061"
        Me.MenuItem_43.Text = "10016"
        Me.MenuItem_44.GroupName = "Exit"
        Me.MenuItem_44.Text = "10019"
        '
        'Menu24
        '
        Menu24.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_46})
        Me.MenuItem_46.Text = "10362"
        '
        'Menu25
        '
        Menu25.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_49, Me.MenuItem_48, Me.MenuItem_75})
        Me.MenuItem_49.Text = "10459"
        Me.MenuItem_48.Text = "10485"
        Me.MenuItem_75.GroupName = "default"
        Me.MenuItem_75.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu21})
        Me.MenuItem_75.Text = "22662"
        '
        'Menu21
        '
        Menu21.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_76, Me.MenuItem_77})
        Me.MenuItem_76.Text = "10459"
        Me.MenuItem_77.Text = "10485"
        '
        'Menu19
        '
        Menu19.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_50, Me.MenuItem_51, Me.MenuItem_52})
        Me.MenuItem_50.Text = "10469"
        Me.MenuItem_51.Text = "10473"
        Me.MenuItem_52.Text = "45030"
        '
        'StripLayout4
        '
        StripLayout4.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Button_24, Me.Button_35})
        StripLayout4.LayoutDirection = Divelements.SandRibbon.LayoutDirection.Vertical
        Me.Button_24.Image = My.Resources.Resources.Expand16
        Me.Button_24.Text = "50028"
        Me.Button_35.Image = My.Resources.Resources.Collapsed16
        Me.Button_35.Text = "50081"
        '
        'Menu11
        '
        Menu11.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_57, Me.MenuItem_58})
        Me.MenuItem_57.GroupName = "SMS"
        Me.MenuItem_57.Text = "10452"
        Me.MenuItem_58.GroupName = "SMS"
        Me.MenuItem_58.Text = "10461"
        '
        'Menu26
        '
        Menu26.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_64, Me.MenuItem_65, Me.MenuItem_90})
        Me.MenuItem_64.Text = "50011"
        Me.MenuItem_65.Text = "50012"
        Me.MenuItem_90.GroupName = "Links"
        Me.MenuItem_90.Text = "33052"
        '
        'Menu27
        '
        Menu27.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_69, Me.MenuItem_70, Me.MenuItem_62})
        Me.MenuItem_69.Text = "10253"
        Me.MenuItem_70.Text = "10254"
        Me.MenuItem_62.GroupName = "Confirm"
        Me.MenuItem_62.Text = "10255"
        '
        'Menu28
        '
        Menu28.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_63, Me.MenuItem_73, Me.MenuItem_74})
        Me.MenuItem_63.GroupName = "Options"
        Me.MenuItem_63.Text = "10480"
        Me.MenuItem_73.Text = "50155"
        Me.MenuItem_74.Text = "50156"
        '
        'Menu30
        '
        Menu30.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_71, Me.MenuItem_72})
        Me.MenuItem_71.Text = "30427"
        Me.MenuItem_72.Text = "30428"
        '
        'Menu33
        '
        Menu33.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_61})
        Me.MenuItem_61.Text = "22225"
        '
        'Menu29
        '
        Menu29.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_79})
        Me.MenuItem_79.Text = "10417"
        '
        'Menu18
        '
        Menu18.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_81, Me.MenuItem_82, Me.MenuItem_83, Me.MenuItem_84, Me.MenuItem_85, Me.MenuItem_86})
        Me.MenuItem_81.Text = "50085"
        Me.MenuItem_82.Text = "50086"
        Me.MenuItem_83.Text = "50087"
        Me.MenuItem_84.Text = "50088"
        Me.MenuItem_85.Text = "50089"
        Me.MenuItem_86.GroupName = "date"
        Me.MenuItem_86.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu2})
        Me.MenuItem_86.Text = "50090"
        '
        'Menu2
        '
        Menu2.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_87, Me.MenuItem_88, Me.MenuItem_89})
        Me.MenuItem_87.Text = "50091"
        Me.MenuItem_88.Text = "50092"
        Me.MenuItem_89.Text = "50093"
        '
        'Menu6
        '
        Menu6.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.MenuItem_92, Me.MenuItem_93})
        Me.MenuItem_92.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu12})
        Me.MenuItem_92.Text = "60001"
        Me.MenuItem_93.Text = "10363"
        '
        'StatusBarStrip_0
        '
        Me.StatusBarStrip_0.DrawSeparators = False
        Me.StatusBarStrip_0.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Label_3, Me.Label_0, Me.ProgressBar_0, Me.Hyperlink_0, Me.Label_2, Me.Button_25, Me.Button_27, Me.Button_26})
        '
        'Label_3
        '
        Me.Label_3.Image = My.Resources.Resources.Run
        Me.Label_3.LabelAlignment = Divelements.SandRibbon.Alignment.Far
        Me.Label_3.Visible = False
        '
        'Label_0
        '
        Me.Label_0.LabelAlignment = Divelements.SandRibbon.Alignment.Far
        '
        'ProgressBar_0
        '
        Me.ProgressBar_0.Text = "pbIMAP"
        Me.ProgressBar_0.Visible = False
        '
        'Hyperlink_0
        '
        Me.Hyperlink_0.Text = "Folder"
        Me.Hyperlink_0.Underline = False
        '
        'Label_2
        '
        Me.Label_2.Image = My.Resources.Resources.Sync16
        Me.Label_2.LabelAlignment = Divelements.SandRibbon.Alignment.Far
        Me.Label_2.Text = "30093"
        Me.Label_2.Visible = False
        '
        'Button_25
        '
        Me.Button_25.Image = My.Resources.Resources.skin
        Me.Button_25.Text = "50030"
        '
        'Button_27
        '
        Me.Button_27.Image = My.Resources.Resources.RecycleBinEmpty
        Me.Button_27.Text = "21918"
        '
        'Button_26
        '
        Me.Button_26.Text = "33701"
        Me.Button_26.Visible = False
        '
        'FieldsMenu
        '
        Me.FieldsMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.FieldsMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mFields})
        Me.FieldsMenu.Name = "FieldsMenu"
        Me.FieldsMenu.Size = New System.Drawing.Size(130, 30)
        '
        'mFields
        '
        Me.mFields.Name = "mFields"
        Me.mFields.Size = New System.Drawing.Size(129, 26)
        Me.mFields.Text = "10353"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ImageList1.Images.SetKeyName(0, "MAN")
        Me.ImageList1.Images.SetKeyName(1, "FOLDER")
        Me.ImageList1.Images.SetKeyName(2, "Z_BOOKS")
        Me.ImageList1.Images.SetKeyName(3, "REPEAT")
        Me.ImageList1.Images.SetKeyName(4, "ANote")
        Me.ImageList1.Images.SetKeyName(5, "CONTACT")
        Me.ImageList1.Images.SetKeyName(6, "CALENDAR")
        Me.ImageList1.Images.SetKeyName(7, "ALARM")
        Me.ImageList1.Images.SetKeyName(8, "COMPANY")
        Me.ImageList1.Images.SetKeyName(9, "GROUP")
        Me.ImageList1.Images.SetKeyName(10, "Task")
        Me.ImageList1.Images.SetKeyName(11, "MAIL")
        Me.ImageList1.Images.SetKeyName(12, "ATTACH")
        Me.ImageList1.Images.SetKeyName(13, "FORWARD")
        Me.ImageList1.Images.SetKeyName(14, "REPLY")
        Me.ImageList1.Images.SetKeyName(15, "TAG_RED")
        Me.ImageList1.Images.SetKeyName(16, "TAG_YELLOW")
        Me.ImageList1.Images.SetKeyName(17, "TAG_NO")
        Me.ImageList1.Images.SetKeyName(18, "TAG_DONE")
        Me.ImageList1.Images.SetKeyName(19, "_REPLY")
        Me.ImageList1.Images.SetKeyName(20, "_MAIL")
        Me.ImageList1.Images.SetKeyName(21, "SPAM")
        Me.ImageList1.Images.SetKeyName(22, "MAIL_OUT")
        Me.ImageList1.Images.SetKeyName(23, "MAIL_DELETED")
        Me.ImageList1.Images.SetKeyName(24, "MAIL_SENT")
        Me.ImageList1.Images.SetKeyName(25, "MAIL_DRAFTS")
        Me.ImageList1.Images.SetKeyName(26, "MAIL_IN")
        Me.ImageList1.Images.SetKeyName(27, "OPTION_1")
        Me.ImageList1.Images.SetKeyName(28, "CHECK_0")
        Me.ImageList1.Images.SetKeyName(29, "CHECK_1")
        Me.ImageList1.Images.SetKeyName(30, "CHECK_2")
        Me.ImageList1.Images.SetKeyName(31, "OPTION_0")
        Me.ImageList1.Images.SetKeyName(32, "COMPLETE")
        Me.ImageList1.Images.SetKeyName(33, "LOW")
        Me.ImageList1.Images.SetKeyName(34, "HIGH")
        Me.ImageList1.Images.SetKeyName(35, "DONE")
        Me.ImageList1.Images.SetKeyName(36, "IMPORTANCE")
        Me.ImageList1.Images.SetKeyName(37, "ATTACHMENT")
        Me.ImageList1.Images.SetKeyName(38, "COLLAPSED")
        Me.ImageList1.Images.SetKeyName(39, "EXPANDED")
        Me.ImageList1.Images.SetKeyName(40, "SendRec")
        Me.ImageList1.Images.SetKeyName(41, "MailNote")
        Me.ImageList1.Images.SetKeyName(42, "MailNoteHeader")
        Me.ImageList1.Images.SetKeyName(43, "UP")
        Me.ImageList1.Images.SetKeyName(44, "DOWN")
        Me.ImageList1.Images.SetKeyName(45, "FLAG")
        Me.ImageList1.Images.SetKeyName(46, "EMPTY")
        Me.ImageList1.Images.SetKeyName(47, "style12")
        Me.ImageList1.Images.SetKeyName(48, "style11")
        Me.ImageList1.Images.SetKeyName(49, "style10")
        Me.ImageList1.Images.SetKeyName(50, "style9")
        Me.ImageList1.Images.SetKeyName(51, "style8")
        Me.ImageList1.Images.SetKeyName(52, "style7")
        Me.ImageList1.Images.SetKeyName(53, "style6")
        Me.ImageList1.Images.SetKeyName(54, "style3")
        Me.ImageList1.Images.SetKeyName(55, "style2")
        Me.ImageList1.Images.SetKeyName(56, "style1")
        Me.ImageList1.Images.SetKeyName(57, "style5")
        Me.ImageList1.Images.SetKeyName(58, "style4")
        Me.ImageList1.Images.SetKeyName(59, "Tag")
        Me.ImageList1.Images.SetKeyName(60, "AContactsRecent")
        Me.ImageList1.Images.SetKeyName(61, "woman")
        Me.ImageList1.Images.SetKeyName(62, "ZSearch")
        Me.ImageList1.Images.SetKeyName(63, "RDiary")
        Me.ImageList1.Images.SetKeyName(64, "TaskAlarm")
        Me.ImageList1.Images.SetKeyName(65, "Shortcut")
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.ImageList2.Images.SetKeyName(0, "MAN")
        Me.ImageList2.Images.SetKeyName(1, "FOLDER")
        Me.ImageList2.Images.SetKeyName(2, "NOTES")
        Me.ImageList2.Images.SetKeyName(3, "COMPANY")
        Me.ImageList2.Images.SetKeyName(4, "Contact")
        Me.ImageList2.Images.SetKeyName(5, "WOMAN")
        Me.ImageList2.Images.SetKeyName(6, "Shortcut")
        '
        'RibMain
        '
        Me.RibMain.ApplicationImage = CType(resources.GetObject("RibMain.ApplicationImage"), System.Drawing.Image)
        Me.RibMain.ApplicationToolTip = New Divelements.SandRibbon.SuperToolTip("")
        Me.RibMain.Controls.Add(Me.TabContacts)
        Me.RibMain.Controls.Add(Me.TabCalendar)
        Me.RibMain.Controls.Add(Me.TabTask)
        Me.RibMain.Controls.Add(Me.TabNote)
        Me.RibMain.Controls.Add(Me.TabMail)
        Me.RibMain.EditingContexts.AddRange(New Divelements.SandRibbon.EditingContext() {New Divelements.SandRibbon.EditingContext("Edit", "EDIT", System.Drawing.Color.FromArgb(CType(CType(138, Byte), Integer), CType(CType(168, Byte), Integer), CType(CType(228, Byte), Integer)))})
        Me.RibMain.HelpText = ""
        Me.RibMain.HelpVisible = False
        Me.RibMain.Location = New System.Drawing.Point(3, 3)
        Me.RibMain.Manager = Me.RibbonManager_0
        Me.RibMain.Margin = New System.Windows.Forms.Padding(4)
        Me.RibMain.Name = "RibMain"
        Me.RibMain.Size = New System.Drawing.Size(1189, 178)
        Me.RibMain.TabIndex = 47
        Me.RibMain.ToolBar = Me.QuickAccessToolBar_0
        '
        'TabContacts
        '
        Me.TabContacts.Chunks.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.RibbonChunk_0, Me.RibbonChunk_8, Me.RibbonChunk_1, Me.RibbonChunk_3})
        Me.TabContacts.Location = New System.Drawing.Point(1, 64)
        Me.TabContacts.Manager = Me.RibbonManager_0
        Me.TabContacts.Margin = New System.Windows.Forms.Padding(4)
        Me.TabContacts.Name = "TabContacts"
        Me.TabContacts.Size = New System.Drawing.Size(1187, 111)
        Me.TabContacts.TabIndex = 0
        Me.TabContacts.Text = "30110"
        '
        'RibbonChunk_0
        '
        Me.RibbonChunk_0.FurtherOptions = False
        Me.RibbonChunk_0.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Button_0, Me.Button_41, Me.Button_38, Me.Button_39, Me.Button_40, Me.Button_1, Me.Button_21})
        Me.RibbonChunk_0.Text = "50002"
        '
        'Button_0
        '
        Me.Button_0.Image = My.Resources.Resources.Contact32
        Me.Button_0.Text = "10203"
        Me.Button_0.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Button_41
        '
        Me.Button_41.Image = My.Resources.Resources.Calendar32
        Me.Button_41.Text = "30314"
        Me.Button_41.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Button_38
        '
        Me.Button_38.Image = My.Resources.Resources.Task32
        Me.Button_38.Text = "10241"
        Me.Button_38.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Button_39
        '
        Me.Button_39.Image = My.Resources.Resources.Note32
        Me.Button_39.Text = "30336"
        Me.Button_39.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Button_40
        '
        Me.Button_40.Image = My.Resources.Resources.Mail32
        Me.Button_40.PopupWidget = Me.Popup_12
        Me.Button_40.Text = "32022"
        Me.Button_40.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Popup_12
        '
        Me.Popup_12.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu33})
        '
        'Button_1
        '
        Me.Button_1.Image = My.Resources.Resources.NewFolder32
        Me.Button_1.Text = "10229"
        Me.Button_1.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Button_21
        '
        Me.Button_21.DropDownStyle = Divelements.SandRibbon.DropDownStyle.Expand
        Me.Button_21.Image = My.Resources.Resources.NewItem32
        Me.Button_21.PopupWidget = Me.Popup_3
        Me.Button_21.Text = "50009"
        Me.Button_21.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Popup_3
        '
        Me.Popup_3.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu3})
        '
        'RibbonChunk_8
        '
        Me.RibbonChunk_8.FurtherOptions = False
        Me.RibbonChunk_8.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Button_22, Me.Button_23, Me.Button_36})
        Me.RibbonChunk_8.Text = "50010"
        '
        'Button_22
        '
        Me.Button_22.DropDownStyle = Divelements.SandRibbon.DropDownStyle.Expand
        Me.Button_22.Image = My.Resources.Resources.Tmplatee
        Me.Button_22.PopupWidget = Me.Popup_4
        Me.Button_22.Text = "10465"
        Me.Button_22.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Popup_4
        '
        Me.Popup_4.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu5})
        '
        'Button_23
        '
        Me.Button_23.DropDownStyle = Divelements.SandRibbon.DropDownStyle.Expand
        Me.Button_23.Image = My.Resources.Resources.Action
        Me.Button_23.PopupWidget = Me.Popup_5
        Me.Button_23.Text = "10451"
        Me.Button_23.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Popup_5
        '
        Me.Popup_5.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu10})
        '
        'Button_36
        '
        Me.Button_36.Image = My.Resources.Resources.SMS32
        Me.Button_36.PopupWidget = Me.Popup_11
        Me.Button_36.Text = "43036"
        Me.Button_36.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Popup_11
        '
        Me.Popup_11.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu11})
        '
        'RibbonChunk_1
        '
        Me.RibbonChunk_1.FurtherOptions = False
        Me.RibbonChunk_1.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Button_30})
        Me.RibbonChunk_1.Text = "10483"
        '
        'Button_30
        '
        Me.Button_30.Image = My.Resources.Resources.Relation32
        Me.Button_30.Text = "50060"
        Me.Button_30.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'RibbonChunk_3
        '
        Me.RibbonChunk_3.FurtherOptions = False
        Me.RibbonChunk_3.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Button_31, Me.Separator_1, Me.Button_4, Me.Button_3, Me.Button_2})
        Me.RibbonChunk_3.Text = "50001"
        '
        'Button_31
        '
        Me.Button_31.Image = My.Resources.Resources.ContactBrief32
        Me.Button_31.Text = "10319"
        Me.Button_31.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Separator_1
        '
        Me.Separator_1.Shortcut = System.Windows.Forms.Keys.None
        '
        'Button_4
        '
        Me.Button_4.Image = My.Resources.Resources.Contact32
        Me.Button_4.Text = "30100"
        Me.Button_4.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Button_3
        '
        Me.Button_3.Image = My.Resources.Resources.contactDetails
        Me.Button_3.Text = "30101"
        Me.Button_3.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Button_2
        '
        Me.Button_2.Image = My.Resources.Resources.contactPhoto
        Me.Button_2.Text = "30221"
        Me.Button_2.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'RibbonManager_0
        '
        Me.RibbonManager_0.OwnerForm = Me
        RibbonRenderer1.ColorScheme = Divelements.SandRibbon.Rendering.Office2007ColorScheme.Blue
        Me.RibbonManager_0.Renderer = RibbonRenderer1
        '
        'TabCalendar
        '
        Me.TabCalendar.Chunks.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.RibbonChunk_2, Me.RibbonChunk_6, Me.RibbonChunk_11})
        Me.TabCalendar.Location = New System.Drawing.Point(1, 64)
        Me.TabCalendar.Manager = Me.RibbonManager_0
        Me.TabCalendar.Margin = New System.Windows.Forms.Padding(4)
        Me.TabCalendar.Name = "TabCalendar"
        Me.TabCalendar.Size = New System.Drawing.Size(1187, 111)
        Me.TabCalendar.TabIndex = 1
        Me.TabCalendar.Text = "30111"
        '
        'RibbonChunk_2
        '
        Me.RibbonChunk_2.FurtherOptions = False
        Me.RibbonChunk_2.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Button_16, Me.Separator_0, Me.Button_15, Me.Button_14, Me.Button_13})
        Me.RibbonChunk_2.Text = "10364"
        '
        'Button_16
        '
        Me.Button_16.Image = My.Resources.Resources.TodayView
        Me.Button_16.PopupWidget = Me.Popup_19
        Me.Button_16.Text = "30229"
        Me.Button_16.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Popup_19
        '
        Me.Popup_19.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu6})
        '
        'Separator_0
        '
        Me.Separator_0.Shortcut = System.Windows.Forms.Keys.None
        '
        'Button_15
        '
        Me.Button_15.Image = My.Resources.Resources.Day
        Me.Button_15.Shortcut = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
                    Or System.Windows.Forms.Keys.D1), System.Windows.Forms.Keys)
        Me.Button_15.Text = "50004"
        Me.Button_15.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Button_14
        '
        Me.Button_14.Image = My.Resources.Resources.Week
        Me.Button_14.PopupWidget = Me.Popup_9
        Me.Button_14.Shortcut = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
                    Or System.Windows.Forms.Keys.D2), System.Windows.Forms.Keys)
        Me.Button_14.Text = "50005"
        Me.Button_14.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Popup_9
        '
        Me.Popup_9.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu25})
        '
        'Button_13
        '
        Me.Button_13.Image = My.Resources.Resources.Month
        Me.Button_13.PopupWidget = Me.Popup_8
        Me.Button_13.Shortcut = CType(((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.Alt) _
                    Or System.Windows.Forms.Keys.D3), System.Windows.Forms.Keys)
        Me.Button_13.Text = "50006"
        Me.Button_13.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Popup_8
        '
        Me.Popup_8.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu24})
        '
        'RibbonChunk_6
        '
        Me.RibbonChunk_6.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Button_18})
        Me.RibbonChunk_6.Text = "50007"
        '
        'Button_18
        '
        Me.Button_18.Image = My.Resources.Resources.GotoToday32
        Me.Button_18.Text = "30229"
        Me.Button_18.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'RibbonChunk_11
        '
        Me.RibbonChunk_11.FurtherOptions = False
        Me.RibbonChunk_11.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Button_32})
        Me.RibbonChunk_11.Text = "50146"
        '
        'Button_32
        '
        Me.Button_32.Image = My.Resources.Resources.ICal
        Me.Button_32.Text = "50147"
        Me.Button_32.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'TabTask
        '
        Me.TabTask.Chunks.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.RibbonChunk_7, Me.RibbonChunk_9, Me.RibbonChunk_15})
        Me.TabTask.Location = New System.Drawing.Point(1, 64)
        Me.TabTask.Manager = Me.RibbonManager_0
        Me.TabTask.Margin = New System.Windows.Forms.Padding(4)
        Me.TabTask.Name = "TabTask"
        Me.TabTask.Size = New System.Drawing.Size(1187, 111)
        Me.TabTask.TabIndex = 2
        Me.TabTask.Text = "30113"
        '
        'RibbonChunk_7
        '
        Me.RibbonChunk_7.FurtherOptions = False
        Me.RibbonChunk_7.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Button_11, StripLayout1})
        Me.RibbonChunk_7.Text = "50008"
        '
        'Button_11
        '
        Me.Button_11.Image = My.Resources.Resources.Done32
        Me.Button_11.Text = "50021"
        Me.Button_11.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'RibbonChunk_9
        '
        Me.RibbonChunk_9.FurtherOptions = False
        Me.RibbonChunk_9.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {StripLayout4})
        Me.RibbonChunk_9.Text = "10364"
        '
        'RibbonChunk_15
        '
        Me.RibbonChunk_15.FurtherOptions = False
        Me.RibbonChunk_15.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Button_49, Me.Button_48})
        Me.RibbonChunk_15.Text = "30091"
        '
        'Button_49
        '
        Me.Button_49.Image = My.Resources.Resources.winpim_cloud_sync
        Me.Button_49.PopupWidget = Me.Popup_18
        Me.Button_49.Text = "22650"
        Me.Button_49.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Popup_18
        '
        Me.Popup_18.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu29})
        '
        'Button_48
        '
        Me.Button_48.Image = My.Resources.Resources.winpim_cloud
        Me.Button_48.Text = "30092"
        Me.Button_48.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'TabNote
        '
        Me.TabNote.Chunks.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.RibbonChunk_4, Me.RibbonChunk_12, Me.RibbonChunk_14})
        Me.TabNote.Location = New System.Drawing.Point(1, 64)
        Me.TabNote.Manager = Me.RibbonManager_0
        Me.TabNote.Margin = New System.Windows.Forms.Padding(4)
        Me.TabNote.Name = "TabNote"
        Me.TabNote.Size = New System.Drawing.Size(1187, 111)
        Me.TabNote.TabIndex = 4
        Me.TabNote.Text = "30117"
        '
        'RibbonChunk_4
        '
        Me.RibbonChunk_4.FurtherOptions = False
        Me.RibbonChunk_4.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Button_5, Me.Button_6})
        Me.RibbonChunk_4.Text = "10220"
        Me.RibbonChunk_4.Visible = False
        '
        'Button_5
        '
        Me.Button_5.Image = My.Resources.Resources.Save
        Me.Button_5.Shortcut = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.Button_5.Text = "10220"
        Me.Button_5.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Button_6
        '
        Me.Button_6.Image = My.Resources.Resources.CancelSave
        Me.Button_6.Text = "11103"
        Me.Button_6.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'RibbonChunk_12
        '
        Me.RibbonChunk_12.FurtherOptions = False
        Me.RibbonChunk_12.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Button_33, Me.Button_37})
        Me.RibbonChunk_12.Text = "50200"
        '
        'Button_33
        '
        Me.Button_33.Image = My.Resources.Resources.Share32
        Me.Button_33.Text = "50212"
        Me.Button_33.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Button_37
        '
        Me.Button_37.Image = My.Resources.Resources.Forward32
        Me.Button_37.Shortcut = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.Button_37.Text = "50015"
        Me.Button_37.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'RibbonChunk_14
        '
        Me.RibbonChunk_14.FurtherOptions = False
        Me.RibbonChunk_14.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Button_45, Me.Button_46, Me.Button_47})
        Me.RibbonChunk_14.Text = "10364"
        '
        'Button_45
        '
        Me.Button_45.Image = My.Resources.Resources.ContactBigIcon
        Me.Button_45.Text = "10307"
        Me.Button_45.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Button_46
        '
        Me.Button_46.Image = My.Resources.Resources.ContactBrief32
        Me.Button_46.PopupWidget = Me.Popup_16
        Me.Button_46.Text = "10316"
        Me.Button_46.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Popup_16
        '
        Me.Popup_16.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu30})
        '
        'Button_47
        '
        Me.Button_47.GroupName = "ReadWindow"
        Me.Button_47.Image = My.Resources.Resources.ReadWindow32
        Me.Button_47.PopupWidget = Me.Popup_15
        Me.Button_47.Text = "50003"
        Me.Button_47.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Popup_15
        '
        Me.Popup_15.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu26})
        '
        'TabMail
        '
        Me.TabMail.Chunks.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.RibbonChunk_5, Me.RibbonChunk_13, Me.RibbonChunk_10})
        Me.TabMail.Location = New System.Drawing.Point(1, 64)
        Me.TabMail.Manager = Me.RibbonManager_0
        Me.TabMail.Margin = New System.Windows.Forms.Padding(4)
        Me.TabMail.Name = "TabMail"
        Me.TabMail.Size = New System.Drawing.Size(1187, 111)
        Me.TabMail.TabIndex = 5
        Me.TabMail.Text = "30006"
        '
        'RibbonChunk_5
        '
        Me.RibbonChunk_5.FurtherOptions = False
        Me.RibbonChunk_5.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Button_7, Me.Button_8, Me.Button_9})
        Me.RibbonChunk_5.Text = "50024"
        '
        'Button_7
        '
        Me.Button_7.Image = My.Resources.Resources.Reply32
        Me.Button_7.Shortcut = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.Button_7.Text = "50013"
        Me.Button_7.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Button_8
        '
        Me.Button_8.Image = My.Resources.Resources.ReplayAll32
        Me.Button_8.Shortcut = CType((System.Windows.Forms.Keys.Control Or (System.Windows.Forms.Keys.Shift Or System.Windows.Forms.Keys.R)), System.Windows.Forms.Keys)
        Me.Button_8.Text = "50014"
        Me.Button_8.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Button_9
        '
        Me.Button_9.Image = My.Resources.Resources.Forward32
        Me.Button_9.PopupWidget = Me.Popup_0
        Me.Button_9.Shortcut = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.F), System.Windows.Forms.Keys)
        Me.Button_9.Text = "50015"
        Me.Button_9.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Popup_0
        '
        Me.Popup_0.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu1})
        '
        'RibbonChunk_13
        '
        Me.RibbonChunk_13.FurtherOptions = False
        Me.RibbonChunk_13.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Button_42, Me.Button_43, Me.Button_44})
        Me.RibbonChunk_13.Text = "10238"
        '
        'Button_42
        '
        Me.Button_42.Image = My.Resources.Resources.Delete32
        Me.Button_42.PopupWidget = Me.Popup_13
        Me.Button_42.Text = "10238"
        Me.Button_42.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Popup_13
        '
        Me.Popup_13.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu27})
        '
        'Button_43
        '
        Me.Button_43.Image = My.Resources.Resources.Spam32
        Me.Button_43.PopupWidget = Me.Popup_14
        Me.Button_43.Text = "32092"
        Me.Button_43.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Popup_14
        '
        Me.Popup_14.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu28})
        '
        'Button_44
        '
        Me.Button_44.Image = My.Resources.Resources.Rule32
        Me.Button_44.PopupWidget = Me.Popup_17
        Me.Button_44.Text = "33200"
        Me.Button_44.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Popup_17
        '
        Me.Popup_17.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu20})
        '
        'RibbonChunk_10
        '
        Me.RibbonChunk_10.FurtherOptions = False
        Me.RibbonChunk_10.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Button_10, Me.Button_50, Me.Button_12})
        Me.RibbonChunk_10.Text = "50026"
        '
        'Button_10
        '
        Me.Button_10.Image = My.Resources.Resources.SendReceive32
        Me.Button_10.PopupWidget = Me.Popup_1
        Me.Button_10.Shortcut = System.Windows.Forms.Keys.F9
        Me.Button_10.Text = "50016"
        Me.Button_10.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Popup_1
        '
        Me.Popup_1.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu7})
        '
        'Button_50
        '
        Me.Button_50.Image = My.Resources.Resources.CancelSendReiceive
        Me.Button_50.Text = "50083"
        Me.Button_50.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'Button_12
        '
        Me.Button_12.Image = My.Resources.Resources.Remote32
        Me.Button_12.Shortcut = System.Windows.Forms.Keys.F12
        Me.Button_12.Text = "50027"
        Me.Button_12.TextContentRelation = Divelements.SandRibbon.TextContentRelation.Underneath
        '
        'QuickAccessToolBar_0
        '
        Me.QuickAccessToolBar_0.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.Button_29, Me.Button_17, Me.Button_34, Me.Button_28})
        Me.Button_29.DropDownStyle = Divelements.SandRibbon.DropDownStyle.Expand
        Me.Button_29.PopupWidget = Me.Popup_7
        Me.Button_29.Text = "22212"
        Me.Button_29.UseForeColor = True
        Me.Popup_7.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu23})
        Me.Button_17.DropDownStyle = Divelements.SandRibbon.DropDownStyle.Expand
        Me.Button_17.PopupWidget = Me.Popup_2
        Me.Button_17.Text = "10477"
        Me.Button_17.UseForeColor = True
        Me.Popup_2.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu9})
        Me.Button_34.DropDownStyle = Divelements.SandRibbon.DropDownStyle.Expand
        Me.Button_34.PopupWidget = Me.Popup_10
        Me.Button_34.Text = "22650"
        Me.Button_34.UseForeColor = True
        Me.Popup_10.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu19})
        Me.Button_28.DropDownStyle = Divelements.SandRibbon.DropDownStyle.Expand
        Me.Button_28.PopupWidget = Me.Popup_6
        Me.Button_28.Text = "10503"
        Me.Button_28.UseForeColor = True
        Me.Popup_6.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Menu22})
        '
        'sbStatusBar
        '
        Me.sbStatusBar.AllowDrop = True
        Me.sbStatusBar.ExtendedStrip = Me.StatusBarStrip_0
        Me.sbStatusBar.Location = New System.Drawing.Point(3, 764)
        Me.sbStatusBar.MainStrip = StatusBarStrip1
        Me.sbStatusBar.Manager = Me.RibbonManager_0
        Me.sbStatusBar.Margin = New System.Windows.Forms.Padding(4)
        Me.sbStatusBar.Name = "sbStatusBar"
        Me.sbStatusBar.Size = New System.Drawing.Size(1189, 27)
        Me.sbStatusBar.TabIndex = 48
        '
        'TimerMail
        '
        Me.TimerMail.Interval = 5000
        '
        'cTT
        '
        Me.cTT.AutoPopDelay = 5000
        Me.cTT.InitialDelay = 1000
        Me.cTT.ReshowDelay = 100
        '
        'PanelClient
        '
        Me.PanelClient.BackColor = System.Drawing.Color.Transparent
        Me.PanelClient.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelClient.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.PanelClient.Location = New System.Drawing.Point(3, 181)
        Me.PanelClient.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelClient.Name = "PanelClient"
        '
        'PanelClient.Panel1
        '
        Me.PanelClient.Panel1.Controls.Add(Me.PanelCalendar)
        Me.PanelClient.Panel1.Controls.Add(Me.PanelFilter)
        Me.PanelClient.Panel1.Controls.Add(Me.tvTreeView)
        Me.PanelClient.Panel1.Controls.Add(Me.tvInfo)
        '
        'PanelClient.Panel2
        '
        Me.PanelClient.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.PanelClient.Panel2.Controls.Add(Me.PanelPreview)
        Me.PanelClient.Size = New System.Drawing.Size(1189, 583)
        Me.PanelClient.SplitterDistance = 243
        Me.PanelClient.SplitterWidth = 5
        Me.PanelClient.TabIndex = 49
        Me.PanelClient.TabStop = False
        Me.PanelClient.Visible = False
        '
        'PanelCalendar
        '
        Me.PanelCalendar.BackColor = System.Drawing.SystemColors.Window
        Me.PanelCalendar.Controls.Add(Me.dpNav)
        Me.PanelCalendar.Location = New System.Drawing.Point(8, 216)
        Me.PanelCalendar.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelCalendar.Name = "PanelCalendar"
        Me.PanelCalendar.Size = New System.Drawing.Size(267, 210)
        Me.PanelCalendar.TabIndex = 25
        Me.PanelCalendar.Visible = False
        '
        'dpNav
        '
        Me.dpNav.Location = New System.Drawing.Point(20, 11)
        Me.dpNav.Margin = New System.Windows.Forms.Padding(12, 11, 12, 11)
        Me.dpNav.MaxSelectionCount = 1
        Me.dpNav.Name = "dpNav"
        Me.dpNav.TabIndex = 19
        '
        'PanelFilter
        '
        Me.PanelFilter.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.PanelFilter.Location = New System.Drawing.Point(4, 56)
        Me.PanelFilter.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelFilter.Name = "PanelFilter"
        Me.PanelFilter.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'PanelFilter.Panel1
        '
        Me.PanelFilter.Panel1.Controls.Add(Me.tvMail)
        '
        'PanelFilter.Panel2
        '
        Me.PanelFilter.Panel2.Controls.Add(Me.lvPlan)
        Me.PanelFilter.Panel2.Controls.Add(Me.tvFilter)
        Me.PanelFilter.Size = New System.Drawing.Size(225, 152)
        Me.PanelFilter.SplitterDistance = 26
        Me.PanelFilter.SplitterWidth = 5
        Me.PanelFilter.TabIndex = 23
        Me.PanelFilter.Visible = False
        '
        'tvFilter
        '
        Me.tvFilter.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvFilter.FullRowSelect = True
        Me.tvFilter.HotTracking = True
        Me.tvFilter.ImageIndex = 0
        Me.tvFilter.ImageList = Me.ImageList1
        Me.tvFilter.Indent = 20
        Me.tvFilter.Location = New System.Drawing.Point(4, 56)
        Me.tvFilter.Margin = New System.Windows.Forms.Padding(4)
        Me.tvFilter.Name = "tvFilter"
        Me.tvFilter.SelectedImageIndex = 0
        Me.tvFilter.Size = New System.Drawing.Size(161, 38)
        Me.tvFilter.TabIndex = 21
        '
        'PanelPreview
        '
        Me.PanelPreview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelPreview.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.PanelPreview.Location = New System.Drawing.Point(0, 0)
        Me.PanelPreview.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelPreview.Name = "PanelPreview"
        Me.PanelPreview.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'PanelPreview.Panel1
        '
        Me.PanelPreview.Panel1.Controls.Add(Me.picTitle)
        Me.PanelPreview.Panel1.Controls.Add(Me.vsAllDay)
        Me.PanelPreview.Panel1.Controls.Add(Me.picBarHeader)
        Me.PanelPreview.Panel1.Controls.Add(Me.lvNav)
        Me.PanelPreview.Panel1.Controls.Add(Me.PanelCalendarInfo)
        Me.PanelPreview.Panel1.Controls.Add(Me.lvMail)
        Me.PanelPreview.Panel1.Controls.Add(Me.lvTask)
        Me.PanelPreview.Panel1.Controls.Add(Me.lvInfo)
        Me.PanelPreview.Panel1.Controls.Add(Me.lvListView)
        '
        'PanelPreview.Panel2
        '
        Me.PanelPreview.Panel2.Controls.Add(Me.lvTime)
        Me.PanelPreview.Panel2.Controls.Add(Me.vsCalendar)
        Me.PanelPreview.Panel2.Controls.Add(Me.txtMsg)
        Me.PanelPreview.Panel2.Controls.Add(Me.picCal)
        Me.PanelPreview.Size = New System.Drawing.Size(941, 583)
        Me.PanelPreview.SplitterDistance = 206
        Me.PanelPreview.SplitterWidth = 5
        Me.PanelPreview.TabIndex = 47
        Me.PanelPreview.TabStop = False
        '
        'picTitle
        '
        Me.picTitle.Location = New System.Drawing.Point(236, 165)
        Me.picTitle.Margin = New System.Windows.Forms.Padding(4)
        Me.picTitle.Name = "picTitle"
        Me.picTitle.Size = New System.Drawing.Size(160, 32)
        Me.picTitle.TabIndex = 63
        Me.picTitle.TabStop = False
        Me.picTitle.Visible = False
        '
        'vsAllDay
        '
        Me.vsAllDay.Location = New System.Drawing.Point(412, 116)
        Me.vsAllDay.Name = "vsAllDay"
        Me.vsAllDay.Size = New System.Drawing.Size(17, 100)
        Me.vsAllDay.TabIndex = 62
        Me.vsAllDay.Visible = False
        '
        'picBarHeader
        '
        Me.picBarHeader.Location = New System.Drawing.Point(236, 205)
        Me.picBarHeader.Margin = New System.Windows.Forms.Padding(4)
        Me.picBarHeader.Name = "picBarHeader"
        Me.picBarHeader.Size = New System.Drawing.Size(160, 32)
        Me.picBarHeader.TabIndex = 60
        Me.picBarHeader.TabStop = False
        Me.picBarHeader.Visible = False
        '
        'PanelCalendarInfo
        '
        Me.PanelCalendarInfo.BackColor = System.Drawing.SystemColors.Window
        Me.PanelCalendarInfo.Controls.Add(Me.bMonthPre)
        Me.PanelCalendarInfo.Controls.Add(Me.lblMonth)
        Me.PanelCalendarInfo.Controls.Add(Me.lblToday)
        Me.PanelCalendarInfo.Controls.Add(Me.bMonthNext)
        Me.PanelCalendarInfo.Location = New System.Drawing.Point(236, 116)
        Me.PanelCalendarInfo.Margin = New System.Windows.Forms.Padding(4)
        Me.PanelCalendarInfo.Name = "PanelCalendarInfo"
        Me.PanelCalendarInfo.Size = New System.Drawing.Size(160, 41)
        Me.PanelCalendarInfo.TabIndex = 58
        Me.PanelCalendarInfo.Visible = False
        '
        'bMonthPre
        '
        Me.bMonthPre.BackColor = System.Drawing.SystemColors.Window
        Me.bMonthPre.FlatAppearance.BorderSize = 0
        Me.bMonthPre.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bMonthPre.Image = My.Resources.Resources.PreView
        Me.bMonthPre.Location = New System.Drawing.Point(4, 4)
        Me.bMonthPre.Margin = New System.Windows.Forms.Padding(4)
        Me.bMonthPre.Name = "bMonthPre"
        Me.bMonthPre.Size = New System.Drawing.Size(29, 25)
        Me.bMonthPre.TabIndex = 55
        Me.bMonthPre.TabStop = False
        Me.bMonthPre.UseVisualStyleBackColor = False
        '
        'lblMonth
        '
        Me.lblMonth.AutoSize = True
        Me.lblMonth.BackColor = System.Drawing.SystemColors.Window
        Me.lblMonth.Location = New System.Drawing.Point(68, 9)
        Me.lblMonth.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblMonth.Name = "lblMonth"
        Me.lblMonth.Size = New System.Drawing.Size(15, 15)
        Me.lblMonth.TabIndex = 57
        Me.lblMonth.Text = "#"
        '
        'lblToday
        '
        Me.lblToday.AutoSize = True
        Me.lblToday.BackColor = System.Drawing.SystemColors.Window
        Me.lblToday.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblToday.Font = New System.Drawing.Font("Tahoma", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.lblToday.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblToday.Location = New System.Drawing.Point(121, 2)
        Me.lblToday.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblToday.Name = "lblToday"
        Me.lblToday.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblToday.Size = New System.Drawing.Size(24, 23)
        Me.lblToday.TabIndex = 51
        Me.lblToday.Tag = "Font2"
        Me.lblToday.Text = "#"
        Me.lblToday.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'bMonthNext
        '
        Me.bMonthNext.BackColor = System.Drawing.SystemColors.Window
        Me.bMonthNext.FlatAppearance.BorderSize = 0
        Me.bMonthNext.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.bMonthNext.Image = My.Resources.Resources.NextView
        Me.bMonthNext.Location = New System.Drawing.Point(31, 4)
        Me.bMonthNext.Margin = New System.Windows.Forms.Padding(4)
        Me.bMonthNext.Name = "bMonthNext"
        Me.bMonthNext.Size = New System.Drawing.Size(29, 25)
        Me.bMonthNext.TabIndex = 56
        Me.bMonthNext.TabStop = False
        Me.bMonthNext.UseVisualStyleBackColor = False
        '
        'vsCalendar
        '
        Me.vsCalendar.Location = New System.Drawing.Point(533, 59)
        Me.vsCalendar.Name = "vsCalendar"
        Me.vsCalendar.Size = New System.Drawing.Size(17, 100)
        Me.vsCalendar.TabIndex = 61
        Me.vsCalendar.Visible = False
        '
        'txtMsg
        '
        Me.txtMsg.Location = New System.Drawing.Point(348, 118)
        Me.txtMsg.Margin = New System.Windows.Forms.Padding(4)
        Me.txtMsg.Name = "txtMsg"
        Me.txtMsg.Size = New System.Drawing.Size(132, 25)
        Me.txtMsg.TabIndex = 59
        Me.txtMsg.Visible = False
        '
        'picCal
        '
        Me.picCal.Location = New System.Drawing.Point(348, 170)
        Me.picCal.Margin = New System.Windows.Forms.Padding(4)
        Me.picCal.Name = "picCal"
        Me.picCal.Size = New System.Drawing.Size(133, 41)
        Me.picCal.TabIndex = 47
        Me.picCal.TabStop = False
        Me.picCal.Visible = False
        '
        'ContactItemMenu
        '
        Me.ContactItemMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContactItemMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mContactOpen, Me.ToolStripMenuItem6, Me.mContactCut, Me.mContactCopy, Me.mContactMove, Me.mContactShortcut, Me.mContactClipSep, Me.mMailMerge, Me.mCreate, Me.mAction, Me.mContactTagSep, Me.mContactTag, Me.ToolStripMenuItem3, Me.mContactDel})
        Me.ContactItemMenu.Name = "ContactItemMenu"
        Me.ContactItemMenu.Size = New System.Drawing.Size(130, 288)
        '
        'mContactOpen
        '
        Me.mContactOpen.Name = "mContactOpen"
        Me.mContactOpen.Size = New System.Drawing.Size(129, 26)
        Me.mContactOpen.Text = "10361"
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(126, 6)
        '
        'mContactCut
        '
        Me.mContactCut.Name = "mContactCut"
        Me.mContactCut.Size = New System.Drawing.Size(129, 26)
        Me.mContactCut.Text = "10101"
        '
        'mContactCopy
        '
        Me.mContactCopy.Name = "mContactCopy"
        Me.mContactCopy.Size = New System.Drawing.Size(129, 26)
        Me.mContactCopy.Text = "10104"
        '
        'mContactMove
        '
        Me.mContactMove.Name = "mContactMove"
        Me.mContactMove.Size = New System.Drawing.Size(129, 26)
        Me.mContactMove.Text = "10121"
        '
        'mContactShortcut
        '
        Me.mContactShortcut.Name = "mContactShortcut"
        Me.mContactShortcut.Size = New System.Drawing.Size(129, 26)
        Me.mContactShortcut.Text = "10125"
        '
        'mContactClipSep
        '
        Me.mContactClipSep.Name = "mContactClipSep"
        Me.mContactClipSep.Size = New System.Drawing.Size(126, 6)
        '
        'mMailMerge
        '
        Me.mMailMerge.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mTemplateNew, Me.mTemplateEdit, Me.mTemplateMerge})
        Me.mMailMerge.Name = "mMailMerge"
        Me.mMailMerge.Size = New System.Drawing.Size(129, 26)
        Me.mMailMerge.Text = "10462"
        '
        'mTemplateNew
        '
        Me.mTemplateNew.Name = "mTemplateNew"
        Me.mTemplateNew.Size = New System.Drawing.Size(129, 26)
        Me.mTemplateNew.Text = "10463"
        '
        'mTemplateEdit
        '
        Me.mTemplateEdit.Name = "mTemplateEdit"
        Me.mTemplateEdit.Size = New System.Drawing.Size(129, 26)
        Me.mTemplateEdit.Text = "10476"
        '
        'mTemplateMerge
        '
        Me.mTemplateMerge.Name = "mTemplateMerge"
        Me.mTemplateMerge.Size = New System.Drawing.Size(129, 26)
        Me.mTemplateMerge.Text = "10464"
        '
        'mCreate
        '
        Me.mCreate.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mCreateSameCompany, Me.mCreateAppointment, Me.mCreateTask, Me.mCreateNote})
        Me.mCreate.Name = "mCreate"
        Me.mCreate.Size = New System.Drawing.Size(129, 26)
        Me.mCreate.Text = "30083"
        '
        'mCreateSameCompany
        '
        Me.mCreateSameCompany.Name = "mCreateSameCompany"
        Me.mCreateSameCompany.Size = New System.Drawing.Size(129, 26)
        Me.mCreateSameCompany.Text = "30086"
        '
        'mCreateAppointment
        '
        Me.mCreateAppointment.Name = "mCreateAppointment"
        Me.mCreateAppointment.Size = New System.Drawing.Size(129, 26)
        Me.mCreateAppointment.Text = "30084"
        '
        'mCreateTask
        '
        Me.mCreateTask.Name = "mCreateTask"
        Me.mCreateTask.Size = New System.Drawing.Size(129, 26)
        Me.mCreateTask.Text = "30085"
        '
        'mCreateNote
        '
        Me.mCreateNote.Name = "mCreateNote"
        Me.mCreateNote.Size = New System.Drawing.Size(129, 26)
        Me.mCreateNote.Text = "30087"
        '
        'mAction
        '
        Me.mAction.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mDialSP, Me.mDialSP2, Me.mDialHP, Me.mDialHP2, Me.mDialMP, Me.mDialMP2, Me.mDialBP, Me.mDialSep, Me.mFaxS, Me.mFaxH, Me.mFaxSep, Me.mGSMMsg, Me.mSMSSelect, Me.mSMSSep, Me.mMailEmpty, Me.mMailModule, Me.mMailSelect, Me.mCopyMail, Me.ToolStripMenuItem5, Me.mMapHome, Me.mMapCompany, Me.mMapOther, Me.mMapSep, Me.mWWWS, Me.mWWWPersonal, Me.mWebSep, Me.mSendIM})
        Me.mAction.Name = "mAction"
        Me.mAction.Size = New System.Drawing.Size(129, 26)
        Me.mAction.Text = "10415"
        '
        'mDialSP
        '
        Me.mDialSP.Name = "mDialSP"
        Me.mDialSP.Size = New System.Drawing.Size(197, 26)
        Me.mDialSP.Tag = "28"
        Me.mDialSP.Text = "10435"
        '
        'mDialSP2
        '
        Me.mDialSP2.Name = "mDialSP2"
        Me.mDialSP2.Size = New System.Drawing.Size(197, 26)
        Me.mDialSP2.Tag = "29"
        Me.mDialSP2.Text = "sp2"
        '
        'mDialHP
        '
        Me.mDialHP.Name = "mDialHP"
        Me.mDialHP.Size = New System.Drawing.Size(197, 26)
        Me.mDialHP.Tag = "16"
        Me.mDialHP.Text = "10433"
        '
        'mDialHP2
        '
        Me.mDialHP2.Name = "mDialHP2"
        Me.mDialHP2.Size = New System.Drawing.Size(197, 26)
        Me.mDialHP2.Tag = "17"
        Me.mDialHP2.Text = "hp2"
        '
        'mDialMP
        '
        Me.mDialMP.Name = "mDialMP"
        Me.mDialMP.Size = New System.Drawing.Size(197, 26)
        Me.mDialMP.Tag = "5"
        Me.mDialMP.Text = "10431"
        '
        'mDialMP2
        '
        Me.mDialMP2.Name = "mDialMP2"
        Me.mDialMP2.Size = New System.Drawing.Size(197, 26)
        Me.mDialMP2.Tag = "43"
        Me.mDialMP2.Text = "mp2"
        '
        'mDialBP
        '
        Me.mDialBP.Name = "mDialBP"
        Me.mDialBP.Size = New System.Drawing.Size(197, 26)
        Me.mDialBP.Tag = "4"
        Me.mDialBP.Text = "10429"
        '
        'mDialSep
        '
        Me.mDialSep.Name = "mDialSep"
        Me.mDialSep.Size = New System.Drawing.Size(194, 6)
        '
        'mFaxS
        '
        Me.mFaxS.Name = "mFaxS"
        Me.mFaxS.Size = New System.Drawing.Size(197, 26)
        Me.mFaxS.Tag = "30"
        Me.mFaxS.Text = "faxs"
        '
        'mFaxH
        '
        Me.mFaxH.Name = "mFaxH"
        Me.mFaxH.Size = New System.Drawing.Size(197, 26)
        Me.mFaxH.Tag = "18"
        Me.mFaxH.Text = "faxh"
        '
        'mFaxSep
        '
        Me.mFaxSep.Name = "mFaxSep"
        Me.mFaxSep.Size = New System.Drawing.Size(194, 6)
        '
        'mGSMMsg
        '
        Me.mGSMMsg.Name = "mGSMMsg"
        Me.mGSMMsg.Size = New System.Drawing.Size(197, 26)
        Me.mGSMMsg.Text = "10452"
        '
        'mSMSSelect
        '
        Me.mSMSSelect.Name = "mSMSSelect"
        Me.mSMSSelect.Size = New System.Drawing.Size(197, 26)
        Me.mSMSSelect.Text = "10461"
        '
        'mSMSSep
        '
        Me.mSMSSep.Name = "mSMSSep"
        Me.mSMSSep.Size = New System.Drawing.Size(194, 6)
        '
        'mMailEmpty
        '
        Me.mMailEmpty.Name = "mMailEmpty"
        Me.mMailEmpty.Size = New System.Drawing.Size(197, 26)
        Me.mMailEmpty.Text = "30212"
        '
        'mMailModule
        '
        Me.mMailModule.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mMailModuleNew})
        Me.mMailModule.Name = "mMailModule"
        Me.mMailModule.Size = New System.Drawing.Size(197, 26)
        Me.mMailModule.Text = "30213"
        '
        'mMailModuleNew
        '
        Me.mMailModuleNew.Name = "mMailModuleNew"
        Me.mMailModuleNew.Size = New System.Drawing.Size(129, 26)
        Me.mMailModuleNew.Text = "10463"
        '
        'mMailSelect
        '
        Me.mMailSelect.Name = "mMailSelect"
        Me.mMailSelect.Size = New System.Drawing.Size(197, 26)
        Me.mMailSelect.Text = "10439"
        '
        'mCopyMail
        '
        Me.mCopyMail.Name = "mCopyMail"
        Me.mCopyMail.Size = New System.Drawing.Size(197, 26)
        Me.mCopyMail.Text = "10475"
        '
        'ToolStripMenuItem5
        '
        Me.ToolStripMenuItem5.Name = "ToolStripMenuItem5"
        Me.ToolStripMenuItem5.Size = New System.Drawing.Size(194, 6)
        '
        'mMapHome
        '
        Me.mMapHome.Name = "mMapHome"
        Me.mMapHome.Size = New System.Drawing.Size(197, 26)
        Me.mMapHome.Text = "mmaphome"
        '
        'mMapCompany
        '
        Me.mMapCompany.Name = "mMapCompany"
        Me.mMapCompany.Size = New System.Drawing.Size(197, 26)
        Me.mMapCompany.Text = "mmapcompany"
        '
        'mMapOther
        '
        Me.mMapOther.Name = "mMapOther"
        Me.mMapOther.Size = New System.Drawing.Size(197, 26)
        Me.mMapOther.Text = "mmapother"
        '
        'mMapSep
        '
        Me.mMapSep.Name = "mMapSep"
        Me.mMapSep.Size = New System.Drawing.Size(194, 6)
        '
        'mWWWS
        '
        Me.mWWWS.Name = "mWWWS"
        Me.mWWWS.Size = New System.Drawing.Size(197, 26)
        Me.mWWWS.Tag = "35"
        Me.mWWWS.Text = "10445"
        '
        'mWWWPersonal
        '
        Me.mWWWPersonal.Name = "mWWWPersonal"
        Me.mWWWPersonal.Size = New System.Drawing.Size(197, 26)
        Me.mWWWPersonal.Tag = "10"
        Me.mWWWPersonal.Text = "10443"
        '
        'mWebSep
        '
        Me.mWebSep.Name = "mWebSep"
        Me.mWebSep.Size = New System.Drawing.Size(194, 6)
        '
        'mSendIM
        '
        Me.mSendIM.Name = "mSendIM"
        Me.mSendIM.Size = New System.Drawing.Size(197, 26)
        Me.mSendIM.Text = "11303"
        '
        'mContactTagSep
        '
        Me.mContactTagSep.Name = "mContactTagSep"
        Me.mContactTagSep.Size = New System.Drawing.Size(126, 6)
        '
        'mContactTag
        '
        Me.mContactTag.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mContactTagToday, Me.mContactTagTommorow, Me.mContactTagThisWeek, Me.mContactTagNextWeek, Me.mContactTagNoDate, Me.mContactTagCustomize, Me.ToolStripSeparator1, Me.mContactTagDone, Me.mContactTagClear})
        Me.mContactTag.Name = "mContactTag"
        Me.mContactTag.Size = New System.Drawing.Size(129, 26)
        Me.mContactTag.Text = "32084"
        '
        'mContactTagToday
        '
        Me.mContactTagToday.Name = "mContactTagToday"
        Me.mContactTagToday.Size = New System.Drawing.Size(129, 26)
        Me.mContactTagToday.Text = "32085"
        '
        'mContactTagTommorow
        '
        Me.mContactTagTommorow.Name = "mContactTagTommorow"
        Me.mContactTagTommorow.Size = New System.Drawing.Size(129, 26)
        Me.mContactTagTommorow.Text = "32086"
        '
        'mContactTagThisWeek
        '
        Me.mContactTagThisWeek.Name = "mContactTagThisWeek"
        Me.mContactTagThisWeek.Size = New System.Drawing.Size(129, 26)
        Me.mContactTagThisWeek.Text = "32087"
        '
        'mContactTagNextWeek
        '
        Me.mContactTagNextWeek.Name = "mContactTagNextWeek"
        Me.mContactTagNextWeek.Size = New System.Drawing.Size(129, 26)
        Me.mContactTagNextWeek.Text = "32088"
        '
        'mContactTagNoDate
        '
        Me.mContactTagNoDate.Name = "mContactTagNoDate"
        Me.mContactTagNoDate.Size = New System.Drawing.Size(129, 26)
        Me.mContactTagNoDate.Text = "32089"
        '
        'mContactTagCustomize
        '
        Me.mContactTagCustomize.Name = "mContactTagCustomize"
        Me.mContactTagCustomize.Size = New System.Drawing.Size(129, 26)
        Me.mContactTagCustomize.Text = "10928"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(126, 6)
        '
        'mContactTagDone
        '
        Me.mContactTagDone.Image = My.Resources.Resources.Done16
        Me.mContactTagDone.Name = "mContactTagDone"
        Me.mContactTagDone.Size = New System.Drawing.Size(129, 26)
        Me.mContactTagDone.Text = "32090"
        '
        'mContactTagClear
        '
        Me.mContactTagClear.Name = "mContactTagClear"
        Me.mContactTagClear.Size = New System.Drawing.Size(129, 26)
        Me.mContactTagClear.Text = "32091"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(126, 6)
        '
        'mContactDel
        '
        Me.mContactDel.Image = My.Resources.Resources.Delete
        Me.mContactDel.Name = "mContactDel"
        Me.mContactDel.Size = New System.Drawing.Size(129, 26)
        Me.mContactDel.Text = "20305"
        '
        'NoteItemMenu
        '
        Me.NoteItemMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.NoteItemMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mNoteOpen, Me.ToolStripMenuItem11, Me.mNoteCut, Me.mNoteMove, Me.mNoteShortcut, Me.mNoteClipSep, Me.mNotePrint, Me.mNoteSend, Me.mNoteContactsSep, Me.mNoteContacts, Me.ToolStripMenuItem4, Me.mNoteDel})
        Me.NoteItemMenu.Name = "NoteItemMenu"
        Me.NoteItemMenu.Size = New System.Drawing.Size(130, 236)
        '
        'mNoteOpen
        '
        Me.mNoteOpen.Name = "mNoteOpen"
        Me.mNoteOpen.Size = New System.Drawing.Size(129, 26)
        Me.mNoteOpen.Text = "10361"
        '
        'ToolStripMenuItem11
        '
        Me.ToolStripMenuItem11.Name = "ToolStripMenuItem11"
        Me.ToolStripMenuItem11.Size = New System.Drawing.Size(126, 6)
        '
        'mNoteCut
        '
        Me.mNoteCut.Name = "mNoteCut"
        Me.mNoteCut.Size = New System.Drawing.Size(129, 26)
        Me.mNoteCut.Text = "10101"
        '
        'mNoteMove
        '
        Me.mNoteMove.Name = "mNoteMove"
        Me.mNoteMove.Size = New System.Drawing.Size(129, 26)
        Me.mNoteMove.Text = "10121"
        '
        'mNoteShortcut
        '
        Me.mNoteShortcut.Name = "mNoteShortcut"
        Me.mNoteShortcut.Size = New System.Drawing.Size(129, 26)
        Me.mNoteShortcut.Text = "10125"
        '
        'mNoteClipSep
        '
        Me.mNoteClipSep.Name = "mNoteClipSep"
        Me.mNoteClipSep.Size = New System.Drawing.Size(126, 6)
        '
        'mNotePrint
        '
        Me.mNotePrint.Image = My.Resources.Resources.Print16
        Me.mNotePrint.Name = "mNotePrint"
        Me.mNotePrint.Size = New System.Drawing.Size(129, 26)
        Me.mNotePrint.Text = "10010"
        '
        'mNoteSend
        '
        Me.mNoteSend.Name = "mNoteSend"
        Me.mNoteSend.Size = New System.Drawing.Size(129, 26)
        Me.mNoteSend.Text = "30421"
        '
        'mNoteContactsSep
        '
        Me.mNoteContactsSep.Name = "mNoteContactsSep"
        Me.mNoteContactsSep.Size = New System.Drawing.Size(126, 6)
        '
        'mNoteContacts
        '
        Me.mNoteContacts.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mNoteContactsSendAll})
        Me.mNoteContacts.Name = "mNoteContacts"
        Me.mNoteContacts.Size = New System.Drawing.Size(129, 26)
        Me.mNoteContacts.Text = "10200"
        '
        'mNoteContactsSendAll
        '
        Me.mNoteContactsSendAll.Name = "mNoteContactsSendAll"
        Me.mNoteContactsSendAll.Size = New System.Drawing.Size(129, 26)
        Me.mNoteContactsSendAll.Text = "30429"
        '
        'ToolStripMenuItem4
        '
        Me.ToolStripMenuItem4.Name = "ToolStripMenuItem4"
        Me.ToolStripMenuItem4.Size = New System.Drawing.Size(126, 6)
        '
        'mNoteDel
        '
        Me.mNoteDel.Image = My.Resources.Resources.Delete
        Me.mNoteDel.Name = "mNoteDel"
        Me.mNoteDel.Size = New System.Drawing.Size(129, 26)
        Me.mNoteDel.Text = "20305"
        '
        'DragMenu
        '
        Me.DragMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.DragMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuDragMove, Me.mnuDragCopy, Me.mnuDragMap, Me.mnuDragAdd, Me.mnuDragDel})
        Me.DragMenu.Name = "DragMenu"
        Me.DragMenu.Size = New System.Drawing.Size(126, 134)
        '
        'mnuDragMove
        '
        Me.mnuDragMove.Name = "mnuDragMove"
        Me.mnuDragMove.Size = New System.Drawing.Size(125, 26)
        Me.mnuDragMove.Text = "move"
        '
        'mnuDragCopy
        '
        Me.mnuDragCopy.Name = "mnuDragCopy"
        Me.mnuDragCopy.Size = New System.Drawing.Size(125, 26)
        Me.mnuDragCopy.Text = "copy"
        '
        'mnuDragMap
        '
        Me.mnuDragMap.Name = "mnuDragMap"
        Me.mnuDragMap.Size = New System.Drawing.Size(125, 26)
        Me.mnuDragMap.Text = "map"
        '
        'mnuDragAdd
        '
        Me.mnuDragAdd.Name = "mnuDragAdd"
        Me.mnuDragAdd.Size = New System.Drawing.Size(125, 26)
        Me.mnuDragAdd.Text = "add"
        '
        'mnuDragDel
        '
        Me.mnuDragDel.Name = "mnuDragDel"
        Me.mnuDragDel.Size = New System.Drawing.Size(125, 26)
        Me.mnuDragDel.Text = "del"
        '
        'TaskItemMenu
        '
        Me.TaskItemMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.TaskItemMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTaskEdit, Me.mnuTaskDel, Me.mSepTaskEdit, Me.mnuTaskAdd, Me.mnuTaskLevel, Me.mnuTaskSub, Me.mSepTaskNew, Me.mnuTaskOutdent, Me.mnuTaskIndent, Me.mnuTaskDone, Me.mnuTaskContactsSep, Me.mnuTaskContacts, Me.mSepTaskRefresh, Me.mnuTaskRefresh})
        Me.TaskItemMenu.Name = "TaskItemMenu"
        Me.TaskItemMenu.Size = New System.Drawing.Size(130, 288)
        '
        'mnuTaskEdit
        '
        Me.mnuTaskEdit.Name = "mnuTaskEdit"
        Me.mnuTaskEdit.Size = New System.Drawing.Size(129, 26)
        Me.mnuTaskEdit.Text = "10212"
        '
        'mnuTaskDel
        '
        Me.mnuTaskDel.Image = My.Resources.Resources.Delete
        Me.mnuTaskDel.Name = "mnuTaskDel"
        Me.mnuTaskDel.Size = New System.Drawing.Size(129, 26)
        Me.mnuTaskDel.Text = "10216"
        '
        'mSepTaskEdit
        '
        Me.mSepTaskEdit.Name = "mSepTaskEdit"
        Me.mSepTaskEdit.Size = New System.Drawing.Size(126, 6)
        '
        'mnuTaskAdd
        '
        Me.mnuTaskAdd.Name = "mnuTaskAdd"
        Me.mnuTaskAdd.Size = New System.Drawing.Size(129, 26)
        Me.mnuTaskAdd.Text = "10210"
        '
        'mnuTaskLevel
        '
        Me.mnuTaskLevel.Name = "mnuTaskLevel"
        Me.mnuTaskLevel.Size = New System.Drawing.Size(129, 26)
        Me.mnuTaskLevel.Text = "10252"
        '
        'mnuTaskSub
        '
        Me.mnuTaskSub.Name = "mnuTaskSub"
        Me.mnuTaskSub.Size = New System.Drawing.Size(129, 26)
        Me.mnuTaskSub.Text = "10249"
        '
        'mSepTaskNew
        '
        Me.mSepTaskNew.Name = "mSepTaskNew"
        Me.mSepTaskNew.Size = New System.Drawing.Size(126, 6)
        '
        'mnuTaskOutdent
        '
        Me.mnuTaskOutdent.Image = My.Resources.Resources.Outdent16
        Me.mnuTaskOutdent.Name = "mnuTaskOutdent"
        Me.mnuTaskOutdent.Size = New System.Drawing.Size(129, 26)
        Me.mnuTaskOutdent.Text = "10250"
        '
        'mnuTaskIndent
        '
        Me.mnuTaskIndent.Image = My.Resources.Resources.Indent16
        Me.mnuTaskIndent.Name = "mnuTaskIndent"
        Me.mnuTaskIndent.Size = New System.Drawing.Size(129, 26)
        Me.mnuTaskIndent.Text = "10251"
        '
        'mnuTaskDone
        '
        Me.mnuTaskDone.Image = My.Resources.Resources.Done16
        Me.mnuTaskDone.Name = "mnuTaskDone"
        Me.mnuTaskDone.Size = New System.Drawing.Size(129, 26)
        Me.mnuTaskDone.Text = "10214"
        '
        'mnuTaskContactsSep
        '
        Me.mnuTaskContactsSep.Name = "mnuTaskContactsSep"
        Me.mnuTaskContactsSep.Size = New System.Drawing.Size(126, 6)
        '
        'mnuTaskContacts
        '
        Me.mnuTaskContacts.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTaskContactsSendAll})
        Me.mnuTaskContacts.Name = "mnuTaskContacts"
        Me.mnuTaskContacts.Size = New System.Drawing.Size(129, 26)
        Me.mnuTaskContacts.Text = "10200"
        '
        'mnuTaskContactsSendAll
        '
        Me.mnuTaskContactsSendAll.Name = "mnuTaskContactsSendAll"
        Me.mnuTaskContactsSendAll.Size = New System.Drawing.Size(129, 26)
        Me.mnuTaskContactsSendAll.Text = "30429"
        '
        'mSepTaskRefresh
        '
        Me.mSepTaskRefresh.Name = "mSepTaskRefresh"
        Me.mSepTaskRefresh.Size = New System.Drawing.Size(126, 6)
        '
        'mnuTaskRefresh
        '
        Me.mnuTaskRefresh.Name = "mnuTaskRefresh"
        Me.mnuTaskRefresh.Size = New System.Drawing.Size(129, 26)
        Me.mnuTaskRefresh.Text = "10341"
        '
        'CalendarItemMenu
        '
        Me.CalendarItemMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.CalendarItemMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTimeNew, Me.mnuTimeNewMeeting, Me.mnuTimeEdit, Me.mnuTimeDel, Me.ToolStripMenuItem13, Me.mnuTimeCopy, Me.mnuTimeMove, Me.ToolStripMenuItem14, Me.mnuTimeToday, Me.mnuTimeGoto, Me.ToolStripMenuItem15, Me.mnuTimeSend, Me.mnuTimeContactsSep, Me.mnuTimeContacts})
        Me.CalendarItemMenu.Name = "CalendarItemMenu"
        Me.CalendarItemMenu.Size = New System.Drawing.Size(130, 288)
        '
        'mnuTimeNew
        '
        Me.mnuTimeNew.Name = "mnuTimeNew"
        Me.mnuTimeNew.Size = New System.Drawing.Size(129, 26)
        Me.mnuTimeNew.Text = "30313"
        '
        'mnuTimeNewMeeting
        '
        Me.mnuTimeNewMeeting.Name = "mnuTimeNewMeeting"
        Me.mnuTimeNewMeeting.Size = New System.Drawing.Size(129, 26)
        Me.mnuTimeNewMeeting.Text = "33063"
        '
        'mnuTimeEdit
        '
        Me.mnuTimeEdit.Name = "mnuTimeEdit"
        Me.mnuTimeEdit.Size = New System.Drawing.Size(129, 26)
        Me.mnuTimeEdit.Text = "10206"
        '
        'mnuTimeDel
        '
        Me.mnuTimeDel.Image = My.Resources.Resources.Delete
        Me.mnuTimeDel.Name = "mnuTimeDel"
        Me.mnuTimeDel.Size = New System.Drawing.Size(129, 26)
        Me.mnuTimeDel.Text = "10208"
        '
        'ToolStripMenuItem13
        '
        Me.ToolStripMenuItem13.Name = "ToolStripMenuItem13"
        Me.ToolStripMenuItem13.Size = New System.Drawing.Size(126, 6)
        '
        'mnuTimeCopy
        '
        Me.mnuTimeCopy.Name = "mnuTimeCopy"
        Me.mnuTimeCopy.Size = New System.Drawing.Size(129, 26)
        Me.mnuTimeCopy.Text = "10120"
        '
        'mnuTimeMove
        '
        Me.mnuTimeMove.Name = "mnuTimeMove"
        Me.mnuTimeMove.Size = New System.Drawing.Size(129, 26)
        Me.mnuTimeMove.Text = "10121"
        '
        'ToolStripMenuItem14
        '
        Me.ToolStripMenuItem14.Name = "ToolStripMenuItem14"
        Me.ToolStripMenuItem14.Size = New System.Drawing.Size(126, 6)
        '
        'mnuTimeToday
        '
        Me.mnuTimeToday.Name = "mnuTimeToday"
        Me.mnuTimeToday.Size = New System.Drawing.Size(129, 26)
        Me.mnuTimeToday.Text = "10233"
        '
        'mnuTimeGoto
        '
        Me.mnuTimeGoto.Name = "mnuTimeGoto"
        Me.mnuTimeGoto.Size = New System.Drawing.Size(129, 26)
        Me.mnuTimeGoto.Text = "10236"
        '
        'ToolStripMenuItem15
        '
        Me.ToolStripMenuItem15.Name = "ToolStripMenuItem15"
        Me.ToolStripMenuItem15.Size = New System.Drawing.Size(126, 6)
        '
        'mnuTimeSend
        '
        Me.mnuTimeSend.Name = "mnuTimeSend"
        Me.mnuTimeSend.Size = New System.Drawing.Size(129, 26)
        Me.mnuTimeSend.Text = "30421"
        '
        'mnuTimeContactsSep
        '
        Me.mnuTimeContactsSep.Name = "mnuTimeContactsSep"
        Me.mnuTimeContactsSep.Size = New System.Drawing.Size(126, 6)
        '
        'mnuTimeContacts
        '
        Me.mnuTimeContacts.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mnuTimeContactsSendAll})
        Me.mnuTimeContacts.Name = "mnuTimeContacts"
        Me.mnuTimeContacts.Size = New System.Drawing.Size(129, 26)
        Me.mnuTimeContacts.Text = "10200"
        '
        'mnuTimeContactsSendAll
        '
        Me.mnuTimeContactsSendAll.Name = "mnuTimeContactsSendAll"
        Me.mnuTimeContactsSendAll.Size = New System.Drawing.Size(129, 26)
        Me.mnuTimeContactsSendAll.Text = "30429"
        '
        'MailItemMenu
        '
        Me.MailItemMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.MailItemMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mMailOpen, Me.ToolStripMenuItem17, Me.mMailReply, Me.mMailReplyAll, Me.mMailForward, Me.mMailForwardAs, Me.mMailSendAgain, Me.ToolStripMenuItem18, Me.mMailRead, Me.mMailUnRead, Me.ToolStripMenuItem19, Me.mMailDel, Me.mMailSpam, Me.mMailPrintSep, Me.mMailPrint, Me.mMailTagSep, Me.mMailTag, Me.ToolStripMenuItem1, Me.mMailProp})
        Me.MailItemMenu.Name = "MailItemMenu"
        Me.MailItemMenu.Size = New System.Drawing.Size(130, 378)
        '
        'mMailOpen
        '
        Me.mMailOpen.Name = "mMailOpen"
        Me.mMailOpen.Size = New System.Drawing.Size(129, 26)
        Me.mMailOpen.Text = "10419"
        '
        'ToolStripMenuItem17
        '
        Me.ToolStripMenuItem17.Name = "ToolStripMenuItem17"
        Me.ToolStripMenuItem17.Size = New System.Drawing.Size(126, 6)
        '
        'mMailReply
        '
        Me.mMailReply.Name = "mMailReply"
        Me.mMailReply.Size = New System.Drawing.Size(129, 26)
        Me.mMailReply.Text = "32012"
        '
        'mMailReplyAll
        '
        Me.mMailReplyAll.Name = "mMailReplyAll"
        Me.mMailReplyAll.Size = New System.Drawing.Size(129, 26)
        Me.mMailReplyAll.Text = "32013"
        '
        'mMailForward
        '
        Me.mMailForward.Name = "mMailForward"
        Me.mMailForward.Size = New System.Drawing.Size(129, 26)
        Me.mMailForward.Text = "32014"
        '
        'mMailForwardAs
        '
        Me.mMailForwardAs.Name = "mMailForwardAs"
        Me.mMailForwardAs.Size = New System.Drawing.Size(129, 26)
        Me.mMailForwardAs.Text = "32059"
        '
        'mMailSendAgain
        '
        Me.mMailSendAgain.Name = "mMailSendAgain"
        Me.mMailSendAgain.Size = New System.Drawing.Size(129, 26)
        Me.mMailSendAgain.Text = "50154"
        '
        'ToolStripMenuItem18
        '
        Me.ToolStripMenuItem18.Name = "ToolStripMenuItem18"
        Me.ToolStripMenuItem18.Size = New System.Drawing.Size(126, 6)
        '
        'mMailRead
        '
        Me.mMailRead.Name = "mMailRead"
        Me.mMailRead.Size = New System.Drawing.Size(129, 26)
        Me.mMailRead.Text = "32060"
        '
        'mMailUnRead
        '
        Me.mMailUnRead.Name = "mMailUnRead"
        Me.mMailUnRead.Size = New System.Drawing.Size(129, 26)
        Me.mMailUnRead.Text = "32061"
        '
        'ToolStripMenuItem19
        '
        Me.ToolStripMenuItem19.Name = "ToolStripMenuItem19"
        Me.ToolStripMenuItem19.Size = New System.Drawing.Size(126, 6)
        '
        'mMailDel
        '
        Me.mMailDel.Image = My.Resources.Resources.Delete
        Me.mMailDel.Name = "mMailDel"
        Me.mMailDel.Size = New System.Drawing.Size(129, 26)
        Me.mMailDel.Text = "10208"
        '
        'mMailSpam
        '
        Me.mMailSpam.Name = "mMailSpam"
        Me.mMailSpam.Size = New System.Drawing.Size(129, 26)
        Me.mMailSpam.Text = "32093"
        '
        'mMailPrintSep
        '
        Me.mMailPrintSep.Name = "mMailPrintSep"
        Me.mMailPrintSep.Size = New System.Drawing.Size(126, 6)
        '
        'mMailPrint
        '
        Me.mMailPrint.Image = My.Resources.Resources.Print16
        Me.mMailPrint.Name = "mMailPrint"
        Me.mMailPrint.Size = New System.Drawing.Size(129, 26)
        Me.mMailPrint.Text = "10010"
        '
        'mMailTagSep
        '
        Me.mMailTagSep.Name = "mMailTagSep"
        Me.mMailTagSep.Size = New System.Drawing.Size(126, 6)
        '
        'mMailTag
        '
        Me.mMailTag.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mMailTagToday, Me.mMailTagTommorow, Me.mMailTagThisWeek, Me.mMailTagNextWeek, Me.mMailTagNoDate, Me.mMailTagCustomize, Me.ToolStripSeparator3, Me.mMailTagDone, Me.mMailTagClear})
        Me.mMailTag.Name = "mMailTag"
        Me.mMailTag.Size = New System.Drawing.Size(129, 26)
        Me.mMailTag.Text = "32084"
        '
        'mMailTagToday
        '
        Me.mMailTagToday.Name = "mMailTagToday"
        Me.mMailTagToday.Size = New System.Drawing.Size(129, 26)
        Me.mMailTagToday.Text = "32085"
        '
        'mMailTagTommorow
        '
        Me.mMailTagTommorow.Name = "mMailTagTommorow"
        Me.mMailTagTommorow.Size = New System.Drawing.Size(129, 26)
        Me.mMailTagTommorow.Text = "32086"
        '
        'mMailTagThisWeek
        '
        Me.mMailTagThisWeek.Name = "mMailTagThisWeek"
        Me.mMailTagThisWeek.Size = New System.Drawing.Size(129, 26)
        Me.mMailTagThisWeek.Text = "32087"
        '
        'mMailTagNextWeek
        '
        Me.mMailTagNextWeek.Name = "mMailTagNextWeek"
        Me.mMailTagNextWeek.Size = New System.Drawing.Size(129, 26)
        Me.mMailTagNextWeek.Text = "32088"
        '
        'mMailTagNoDate
        '
        Me.mMailTagNoDate.Name = "mMailTagNoDate"
        Me.mMailTagNoDate.Size = New System.Drawing.Size(129, 26)
        Me.mMailTagNoDate.Text = "32089"
        '
        'mMailTagCustomize
        '
        Me.mMailTagCustomize.Name = "mMailTagCustomize"
        Me.mMailTagCustomize.Size = New System.Drawing.Size(129, 26)
        Me.mMailTagCustomize.Text = "10928"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        Me.ToolStripSeparator3.Size = New System.Drawing.Size(126, 6)
        '
        'mMailTagDone
        '
        Me.mMailTagDone.Image = My.Resources.Resources.Done16
        Me.mMailTagDone.Name = "mMailTagDone"
        Me.mMailTagDone.Size = New System.Drawing.Size(129, 26)
        Me.mMailTagDone.Text = "32090"
        '
        'mMailTagClear
        '
        Me.mMailTagClear.Name = "mMailTagClear"
        Me.mMailTagClear.Size = New System.Drawing.Size(129, 26)
        Me.mMailTagClear.Text = "32091"
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(126, 6)
        '
        'mMailProp
        '
        Me.mMailProp.Name = "mMailProp"
        Me.mMailProp.Size = New System.Drawing.Size(129, 26)
        Me.mMailProp.Text = "10013"
        '
        'ItemTag
        '
        Me.ItemTag.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ItemTag.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mTagToday, Me.mTagTommorow, Me.mTagThisWeek, Me.mTagNextWeek, Me.mTagNoDate, Me.mTagCustomize, Me.ToolStripMenuItem9, Me.mTagDone, Me.mTagClean})
        Me.ItemTag.Name = "ItemTag"
        Me.ItemTag.Size = New System.Drawing.Size(130, 218)
        '
        'mTagToday
        '
        Me.mTagToday.Name = "mTagToday"
        Me.mTagToday.Size = New System.Drawing.Size(129, 26)
        Me.mTagToday.Text = "32085"
        '
        'mTagTommorow
        '
        Me.mTagTommorow.Name = "mTagTommorow"
        Me.mTagTommorow.Size = New System.Drawing.Size(129, 26)
        Me.mTagTommorow.Text = "32086"
        '
        'mTagThisWeek
        '
        Me.mTagThisWeek.Name = "mTagThisWeek"
        Me.mTagThisWeek.Size = New System.Drawing.Size(129, 26)
        Me.mTagThisWeek.Text = "32087"
        '
        'mTagNextWeek
        '
        Me.mTagNextWeek.Name = "mTagNextWeek"
        Me.mTagNextWeek.Size = New System.Drawing.Size(129, 26)
        Me.mTagNextWeek.Text = "32088"
        '
        'mTagNoDate
        '
        Me.mTagNoDate.Name = "mTagNoDate"
        Me.mTagNoDate.Size = New System.Drawing.Size(129, 26)
        Me.mTagNoDate.Text = "32089"
        '
        'mTagCustomize
        '
        Me.mTagCustomize.Name = "mTagCustomize"
        Me.mTagCustomize.Size = New System.Drawing.Size(129, 26)
        Me.mTagCustomize.Text = "10928"
        '
        'ToolStripMenuItem9
        '
        Me.ToolStripMenuItem9.Name = "ToolStripMenuItem9"
        Me.ToolStripMenuItem9.Size = New System.Drawing.Size(126, 6)
        '
        'mTagDone
        '
        Me.mTagDone.Image = My.Resources.Resources.Done16
        Me.mTagDone.Name = "mTagDone"
        Me.mTagDone.Size = New System.Drawing.Size(129, 26)
        Me.mTagDone.Text = "32090"
        '
        'mTagClean
        '
        Me.mTagClean.Name = "mTagClean"
        Me.mTagClean.Size = New System.Drawing.Size(129, 26)
        Me.mTagClean.Text = "32091"
        '
        'CategoryMenu
        '
        Me.CategoryMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.CategoryMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mCatN0, Me.mCatN99})
        Me.CategoryMenu.Name = "CategoryMenu"
        Me.CategoryMenu.Size = New System.Drawing.Size(130, 56)
        '
        'mCatN0
        '
        Me.mCatN0.Name = "mCatN0"
        Me.mCatN0.Size = New System.Drawing.Size(129, 26)
        Me.mCatN0.Text = "30703"
        '
        'mCatN99
        '
        Me.mCatN99.Name = "mCatN99"
        Me.mCatN99.Size = New System.Drawing.Size(129, 26)
        Me.mCatN99.Text = "21231"
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mMailNew, Me.ToolStripMenuItem10, Me.mMailSendReceive, Me.mMailRemote})
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(130, 88)
        '
        'mMailNew
        '
        Me.mMailNew.Name = "mMailNew"
        Me.mMailNew.Size = New System.Drawing.Size(129, 26)
        Me.mMailNew.Text = "32011"
        '
        'ToolStripMenuItem10
        '
        Me.ToolStripMenuItem10.Name = "ToolStripMenuItem10"
        Me.ToolStripMenuItem10.Size = New System.Drawing.Size(126, 6)
        '
        'mMailSendReceive
        '
        Me.mMailSendReceive.Name = "mMailSendReceive"
        Me.mMailSendReceive.Size = New System.Drawing.Size(129, 26)
        Me.mMailSendReceive.Text = "32007"
        '
        'mMailRemote
        '
        Me.mMailRemote.Name = "mMailRemote"
        Me.mMailRemote.Size = New System.Drawing.Size(129, 26)
        Me.mMailRemote.Text = "10478"
        '
        'FolderMenu
        '
        Me.FolderMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.FolderMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mFolderNew, Me.mFolderSep, Me.mFolderCut, Me.mFolderPaste, Me.mFolderSepClip, Me.mFolderDelete, Me.mFolderRename, Me.mFolderSep2, Me.mFolderProp, Me.mFolderEmpty, Me.mFolderIMAP})
        Me.FolderMenu.Name = "FolderMenu"
        Me.FolderMenu.Size = New System.Drawing.Size(132, 230)
        '
        'mFolderNew
        '
        Me.mFolderNew.Name = "mFolderNew"
        Me.mFolderNew.Size = New System.Drawing.Size(131, 26)
        Me.mFolderNew.Text = "10227"
        '
        'mFolderSep
        '
        Me.mFolderSep.Name = "mFolderSep"
        Me.mFolderSep.Size = New System.Drawing.Size(128, 6)
        '
        'mFolderCut
        '
        Me.mFolderCut.Name = "mFolderCut"
        Me.mFolderCut.Size = New System.Drawing.Size(131, 26)
        Me.mFolderCut.Text = "10101"
        '
        'mFolderPaste
        '
        Me.mFolderPaste.Name = "mFolderPaste"
        Me.mFolderPaste.Size = New System.Drawing.Size(131, 26)
        Me.mFolderPaste.Text = "10107"
        '
        'mFolderSepClip
        '
        Me.mFolderSepClip.Name = "mFolderSepClip"
        Me.mFolderSepClip.Size = New System.Drawing.Size(128, 6)
        '
        'mFolderDelete
        '
        Me.mFolderDelete.Image = My.Resources.Resources.Delete
        Me.mFolderDelete.Name = "mFolderDelete"
        Me.mFolderDelete.Size = New System.Drawing.Size(131, 26)
        Me.mFolderDelete.Text = "20305"
        '
        'mFolderRename
        '
        Me.mFolderRename.Name = "mFolderRename"
        Me.mFolderRename.Size = New System.Drawing.Size(131, 26)
        Me.mFolderRename.Text = "10239"
        '
        'mFolderSep2
        '
        Me.mFolderSep2.Name = "mFolderSep2"
        Me.mFolderSep2.Size = New System.Drawing.Size(128, 6)
        '
        'mFolderProp
        '
        Me.mFolderProp.Name = "mFolderProp"
        Me.mFolderProp.Size = New System.Drawing.Size(131, 26)
        Me.mFolderProp.Text = "10013"
        '
        'mFolderEmpty
        '
        Me.mFolderEmpty.Name = "mFolderEmpty"
        Me.mFolderEmpty.Size = New System.Drawing.Size(131, 26)
        Me.mFolderEmpty.Text = "empty"
        '
        'mFolderIMAP
        '
        Me.mFolderIMAP.Name = "mFolderIMAP"
        Me.mFolderIMAP.Size = New System.Drawing.Size(131, 26)
        Me.mFolderIMAP.Text = "10482"
        '
        'TimerCheck
        '
        Me.TimerCheck.Enabled = True
        Me.TimerCheck.Interval = 60000
        '
        'NotifyIcon_0
        '
        Me.NotifyIcon_0.ContextMenuStrip = Me.TrayMenu
        Me.NotifyIcon_0.Text = "WinPIM"
        '
        'TrayMenu
        '
        Me.TrayMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.TrayMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mTrayOpen, Me.ToolStripMenuItem16, Me.mTrayExit})
        Me.TrayMenu.Name = "TrayMenu"
        Me.TrayMenu.Size = New System.Drawing.Size(130, 62)
        '
        'mTrayOpen
        '
        Me.mTrayOpen.Name = "mTrayOpen"
        Me.mTrayOpen.Size = New System.Drawing.Size(129, 26)
        Me.mTrayOpen.Text = "2000"
        '
        'ToolStripMenuItem16
        '
        Me.ToolStripMenuItem16.Name = "ToolStripMenuItem16"
        Me.ToolStripMenuItem16.Size = New System.Drawing.Size(126, 6)
        '
        'mTrayExit
        '
        Me.mTrayExit.Name = "mTrayExit"
        Me.mTrayExit.Size = New System.Drawing.Size(129, 26)
        Me.mTrayExit.Text = "10019"
        '
        'iCalMenu
        '
        Me.iCalMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.iCalMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mICalRename, Me.mICalStyle, Me.mICalCopy, Me.mICalDel})
        Me.iCalMenu.Name = "iCalMenu"
        Me.iCalMenu.Size = New System.Drawing.Size(130, 108)
        '
        'mICalRename
        '
        Me.mICalRename.Name = "mICalRename"
        Me.mICalRename.Size = New System.Drawing.Size(129, 26)
        Me.mICalRename.Text = "10239"
        '
        'mICalStyle
        '
        Me.mICalStyle.Name = "mICalStyle"
        Me.mICalStyle.Size = New System.Drawing.Size(129, 26)
        Me.mICalStyle.Text = "21255"
        '
        'mICalCopy
        '
        Me.mICalCopy.Name = "mICalCopy"
        Me.mICalCopy.Size = New System.Drawing.Size(129, 26)
        Me.mICalCopy.Text = "50151"
        '
        'mICalDel
        '
        Me.mICalDel.Name = "mICalDel"
        Me.mICalDel.Size = New System.Drawing.Size(129, 26)
        Me.mICalDel.Text = "20305"
        '
        'ContactMenu
        '
        Me.ContactMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContactMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mContactNew, Me.ToolStripMenuItem7, Me.mContactBig, Me.mContactDetails, Me.mContactRefresh, Me.ToolStripMenuItem12, Me.mContactPaste, Me.mCantactPasteSep, Me.mContactProp})
        Me.ContactMenu.Name = "ContactMenu"
        Me.ContactMenu.Size = New System.Drawing.Size(130, 178)
        '
        'mContactNew
        '
        Me.mContactNew.Name = "mContactNew"
        Me.mContactNew.Size = New System.Drawing.Size(129, 26)
        Me.mContactNew.Text = "10201"
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(126, 6)
        '
        'mContactBig
        '
        Me.mContactBig.Name = "mContactBig"
        Me.mContactBig.Size = New System.Drawing.Size(129, 26)
        Me.mContactBig.Text = "10307"
        '
        'mContactDetails
        '
        Me.mContactDetails.Name = "mContactDetails"
        Me.mContactDetails.Size = New System.Drawing.Size(129, 26)
        Me.mContactDetails.Text = "10316"
        '
        'mContactRefresh
        '
        Me.mContactRefresh.Name = "mContactRefresh"
        Me.mContactRefresh.Size = New System.Drawing.Size(129, 26)
        Me.mContactRefresh.Text = "10341"
        '
        'ToolStripMenuItem12
        '
        Me.ToolStripMenuItem12.Name = "ToolStripMenuItem12"
        Me.ToolStripMenuItem12.Size = New System.Drawing.Size(126, 6)
        '
        'mContactPaste
        '
        Me.mContactPaste.Name = "mContactPaste"
        Me.mContactPaste.Size = New System.Drawing.Size(129, 26)
        Me.mContactPaste.Text = "10107"
        '
        'mCantactPasteSep
        '
        Me.mCantactPasteSep.Name = "mCantactPasteSep"
        Me.mCantactPasteSep.Size = New System.Drawing.Size(126, 6)
        '
        'mContactProp
        '
        Me.mContactProp.Name = "mContactProp"
        Me.mContactProp.Size = New System.Drawing.Size(129, 26)
        Me.mContactProp.Text = "10425"
        '
        'ContactMenu1
        '
        Me.ContactMenu1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContactMenu1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.mNoteNew, Me.ToolStripSeparator2, Me.mNoteRefresh, Me.mNoteRefreshSep, Me.mNotePaste, Me.mNotePasteSep, Me.mNoteProp})
        Me.ContactMenu1.Name = "ContactMenu"
        Me.ContactMenu1.Size = New System.Drawing.Size(130, 126)
        '
        'mNoteNew
        '
        Me.mNoteNew.Name = "mNoteNew"
        Me.mNoteNew.Size = New System.Drawing.Size(129, 26)
        Me.mNoteNew.Text = "30335"
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(126, 6)
        '
        'mNoteRefresh
        '
        Me.mNoteRefresh.Name = "mNoteRefresh"
        Me.mNoteRefresh.Size = New System.Drawing.Size(129, 26)
        Me.mNoteRefresh.Text = "10341"
        '
        'mNoteRefreshSep
        '
        Me.mNoteRefreshSep.Name = "mNoteRefreshSep"
        Me.mNoteRefreshSep.Size = New System.Drawing.Size(126, 6)
        '
        'mNotePaste
        '
        Me.mNotePaste.Name = "mNotePaste"
        Me.mNotePaste.Size = New System.Drawing.Size(129, 26)
        Me.mNotePaste.Text = "10107"
        '
        'mNotePasteSep
        '
        Me.mNotePasteSep.Name = "mNotePasteSep"
        Me.mNotePasteSep.Size = New System.Drawing.Size(126, 6)
        '
        'mNoteProp
        '
        Me.mNoteProp.Name = "mNoteProp"
        Me.mNoteProp.Size = New System.Drawing.Size(129, 26)
        Me.mNoteProp.Text = "10425"
        '
        'ContextPopup_0
        '
        Me.ContextPopup_0.Items.AddRange(New Divelements.SandRibbon.WidgetBase() {Me.PopupHeading_0, Menu18})
        Me.ContextPopup_0.Manager = Me.RibbonManager_0
        '
        'PopupHeading_0
        '
        Me.PopupHeading_0.Text = "50084"
        '
        'tvMail
        '
        Me.tvMail.AllowDrop = True
        Me.tvMail.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvMail.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawAll
        Me.tvMail.FullRowSelect = True
        Me.tvMail.HideSelection = False
        Me.tvMail.HotTracking = True
        Me.tvMail.ImageIndex = 0
        Me.tvMail.ImageList = Me.ImageList1
        Me.tvMail.Indent = 20
        Me.tvMail.Location = New System.Drawing.Point(4, 4)
        Me.tvMail.Margin = New System.Windows.Forms.Padding(4)
        Me.tvMail.Name = "tvMail"
        Me.tvMail.SelectedImageIndex = 0
        Me.tvMail.ShowLines = False
        Me.tvMail.ShowRootLines = False
        Me.tvMail.Size = New System.Drawing.Size(161, 35)
        Me.tvMail.TabIndex = 17
        Me.tvMail.Visible = False
        '
        'lvPlan
        '
        Me.lvPlan.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvPlan.AllowDrop = True
        Me.lvPlan.BackColor = System.Drawing.SystemColors.Window
        Me.lvPlan.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvPlan.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader_0, Me.ColumnHeader_1})
        Me.lvPlan.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvPlan.FullRowSelect = True
        Me.lvPlan.GridLines = True
        Me.lvPlan.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.lvPlan.Location = New System.Drawing.Point(4, 4)
        Me.lvPlan.Margin = New System.Windows.Forms.Padding(4)
        Me.lvPlan.Name = "lvPlan"
        Me.lvPlan.OwnerDraw = True
        Me.lvPlan.Size = New System.Drawing.Size(168, 46)
        Me.lvPlan.SmallImageList = Me.ImageList1
        Me.lvPlan.TabIndex = 22
        Me.cTT.SetToolTip(Me.lvPlan, " ")
        Me.lvPlan.UseCompatibleStateImageBehavior = False
        Me.lvPlan.View = System.Windows.Forms.View.Details
        Me.lvPlan.Visible = False
        '
        'ColumnHeader_0
        '
        Me.ColumnHeader_0.Width = 113
        '
        'ColumnHeader_1
        '
        Me.ColumnHeader_1.Width = 0
        '
        'tvTreeView
        '
        Me.tvTreeView.AllowDrop = True
        Me.tvTreeView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvTreeView.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawAll
        Me.tvTreeView.FullRowSelect = True
        Me.tvTreeView.HideSelection = False
        Me.tvTreeView.HotTracking = True
        Me.tvTreeView.ImageIndex = 0
        Me.tvTreeView.ImageList = Me.ImageList1
        Me.tvTreeView.Indent = 20
        Me.tvTreeView.Location = New System.Drawing.Point(4, 6)
        Me.tvTreeView.Margin = New System.Windows.Forms.Padding(4)
        Me.tvTreeView.Name = "tvTreeView"
        Me.tvTreeView.SelectedImageIndex = 0
        Me.tvTreeView.ShowLines = False
        Me.tvTreeView.ShowRootLines = False
        Me.tvTreeView.Size = New System.Drawing.Size(61, 42)
        Me.tvTreeView.TabIndex = 6
        Me.tvTreeView.Visible = False
        '
        'tvInfo
        '
        Me.tvInfo.AllowDrop = True
        Me.tvInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.tvInfo.DrawMode = System.Windows.Forms.TreeViewDrawMode.OwnerDrawAll
        Me.tvInfo.FullRowSelect = True
        Me.tvInfo.HideSelection = False
        Me.tvInfo.HotTracking = True
        Me.tvInfo.ImageIndex = 0
        Me.tvInfo.ImageList = Me.ImageList1
        Me.tvInfo.Indent = 20
        Me.tvInfo.Location = New System.Drawing.Point(73, 6)
        Me.tvInfo.Margin = New System.Windows.Forms.Padding(4)
        Me.tvInfo.Name = "tvInfo"
        Me.tvInfo.SelectedImageIndex = 0
        Me.tvInfo.ShowLines = False
        Me.tvInfo.ShowRootLines = False
        Me.tvInfo.Size = New System.Drawing.Size(79, 42)
        Me.tvInfo.TabIndex = 7
        Me.tvInfo.Visible = False
        '
        'lvNav
        '
        Me.lvNav.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvNav.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvNav.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader_2})
        Me.lvNav.FullRowSelect = True
        Me.lvNav.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvNav.Location = New System.Drawing.Point(188, 10)
        Me.lvNav.Margin = New System.Windows.Forms.Padding(4)
        Me.lvNav.MultiSelect = False
        Me.lvNav.Name = "lvNav"
        Me.lvNav.OwnerDraw = True
        Me.lvNav.Scrollable = False
        Me.lvNav.Size = New System.Drawing.Size(48, 100)
        Me.lvNav.SmallImageList = Me.ImageList1
        Me.lvNav.TabIndex = 59
        Me.lvNav.TabStop = False
        Me.lvNav.UseCompatibleStateImageBehavior = False
        Me.lvNav.View = System.Windows.Forms.View.Details
        Me.lvNav.Visible = False
        '
        'lvMail
        '
        Me.lvMail.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvMail.BackColor = System.Drawing.SystemColors.Window
        Me.lvMail.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvMail.ContextMenuStrip = Me.FieldsMenu
        Me.lvMail.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvMail.FullRowSelect = True
        Me.lvMail.Location = New System.Drawing.Point(412, 4)
        Me.lvMail.Margin = New System.Windows.Forms.Padding(4)
        Me.lvMail.Name = "lvMail"
        Me.lvMail.OwnerDraw = True
        Me.lvMail.Size = New System.Drawing.Size(171, 45)
        Me.lvMail.SmallImageList = Me.ImageList1
        Me.lvMail.TabIndex = 44
        Me.cTT.SetToolTip(Me.lvMail, " ")
        Me.lvMail.UseCompatibleStateImageBehavior = False
        Me.lvMail.View = System.Windows.Forms.View.Details
        Me.lvMail.Visible = False
        '
        'lvTask
        '
        Me.lvTask.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvTask.AllowDrop = True
        Me.lvTask.BackColor = System.Drawing.SystemColors.Window
        Me.lvTask.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvTask.ContextMenuStrip = Me.FieldsMenu
        Me.lvTask.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvTask.FullRowSelect = True
        Me.lvTask.HideSelection = False
        Me.lvTask.Location = New System.Drawing.Point(17, 55)
        Me.lvTask.Margin = New System.Windows.Forms.Padding(4)
        Me.lvTask.Name = "lvTask"
        Me.lvTask.OwnerDraw = True
        Me.lvTask.Size = New System.Drawing.Size(161, 55)
        Me.lvTask.SmallImageList = Me.ImageList1
        Me.lvTask.TabIndex = 45
        Me.cTT.SetToolTip(Me.lvTask, " ")
        Me.lvTask.UseCompatibleStateImageBehavior = False
        Me.lvTask.View = System.Windows.Forms.View.Details
        Me.lvTask.Visible = False
        '
        'lvInfo
        '
        Me.lvInfo.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvInfo.AllowColumnReorder = True
        Me.lvInfo.BackColor = System.Drawing.SystemColors.Window
        Me.lvInfo.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvInfo.ContextMenuStrip = Me.FieldsMenu
        Me.lvInfo.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvInfo.FullRowSelect = True
        Me.lvInfo.LargeImageList = Me.ImageList2
        Me.lvInfo.Location = New System.Drawing.Point(17, 4)
        Me.lvInfo.Margin = New System.Windows.Forms.Padding(4)
        Me.lvInfo.Name = "lvInfo"
        Me.lvInfo.OwnerDraw = True
        Me.lvInfo.Size = New System.Drawing.Size(161, 45)
        Me.lvInfo.SmallImageList = Me.ImageList1
        Me.lvInfo.TabIndex = 43
        Me.cTT.SetToolTip(Me.lvInfo, " ")
        Me.lvInfo.UseCompatibleStateImageBehavior = False
        Me.lvInfo.View = System.Windows.Forms.View.Details
        Me.lvInfo.Visible = False
        '
        'lvListView
        '
        Me.lvListView.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvListView.AllowColumnReorder = True
        Me.lvListView.BackColor = System.Drawing.SystemColors.Window
        Me.lvListView.BorderStyle = System.Windows.Forms.BorderStyle.None
        Me.lvListView.ContextMenuStrip = Me.FieldsMenu
        Me.lvListView.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvListView.FullRowSelect = True
        Me.lvListView.LargeImageList = Me.ImageList2
        Me.lvListView.Location = New System.Drawing.Point(244, 4)
        Me.lvListView.Margin = New System.Windows.Forms.Padding(4)
        Me.lvListView.Name = "lvListView"
        Me.lvListView.OwnerDraw = True
        Me.lvListView.Size = New System.Drawing.Size(153, 45)
        Me.lvListView.SmallImageList = Me.ImageList1
        Me.lvListView.TabIndex = 42
        Me.lvListView.UseCompatibleStateImageBehavior = False
        Me.lvListView.View = System.Windows.Forms.View.Details
        Me.lvListView.Visible = False
        '
        'lvTime
        '
        Me.lvTime.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.lvTime.AllowDrop = True
        Me.lvTime.BackColor = System.Drawing.SystemColors.Window
        Me.lvTime.BorderStyle = System.Windows.Forms.BorderStyle.None
        ' The columns of the appointments listed (a search): time, label, attendees, address.
        Me.lvTime.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {New System.Windows.Forms.ColumnHeader, New System.Windows.Forms.ColumnHeader, New System.Windows.Forms.ColumnHeader, New System.Windows.Forms.ColumnHeader})
        Me.lvTime.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lvTime.FullRowSelect = True
        Me.lvTime.Location = New System.Drawing.Point(348, 39)
        Me.lvTime.Margin = New System.Windows.Forms.Padding(4)
        Me.lvTime.Name = "lvTime"
        Me.lvTime.OwnerDraw = True
        Me.lvTime.Size = New System.Drawing.Size(133, 54)
        Me.lvTime.SmallImageList = Me.ImageList1
        Me.lvTime.TabIndex = 40
        Me.lvTime.UseCompatibleStateImageBehavior = False
        Me.lvTime.View = System.Windows.Forms.View.Details
        Me.lvTime.Visible = False
        '
        'frmMain
        '
        Me.ApplicationText = ""
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1195, 792)
        Me.Controls.Add(Me.PanelClient)
        Me.Controls.Add(Me.RibMain)
        Me.Controls.Add(Me.sbStatusBar)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.ImeMode = System.Windows.Forms.ImeMode.[On]
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "frmMain"
        Me.FieldsMenu.ResumeLayout(False)
        Me.RibMain.ResumeLayout(False)
        Me.PanelClient.Panel1.ResumeLayout(False)
        Me.PanelClient.Panel2.ResumeLayout(False)
        Me.PanelClient.ResumeLayout(False)
        Me.PanelCalendar.ResumeLayout(False)
        Me.PanelFilter.Panel1.ResumeLayout(False)
        Me.PanelFilter.Panel2.ResumeLayout(False)
        Me.PanelFilter.ResumeLayout(False)
        Me.PanelPreview.Panel1.ResumeLayout(False)
        Me.PanelPreview.Panel2.ResumeLayout(False)
        Me.PanelPreview.Panel2.PerformLayout()
        Me.PanelPreview.ResumeLayout(False)
        CType(Me.picTitle, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picBarHeader, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelCalendarInfo.ResumeLayout(False)
        Me.PanelCalendarInfo.PerformLayout()
        CType(Me.picCal, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ContactItemMenu.ResumeLayout(False)
        Me.NoteItemMenu.ResumeLayout(False)
        Me.DragMenu.ResumeLayout(False)
        Me.TaskItemMenu.ResumeLayout(False)
        Me.CalendarItemMenu.ResumeLayout(False)
        Me.MailItemMenu.ResumeLayout(False)
        Me.ItemTag.ResumeLayout(False)
        Me.CategoryMenu.ResumeLayout(False)
        Me.ContextMenuStrip1.ResumeLayout(False)
        Me.FolderMenu.ResumeLayout(False)
        Me.TrayMenu.ResumeLayout(False)
        Me.iCalMenu.ResumeLayout(False)
        Me.ContactMenu.ResumeLayout(False)
        Me.ContactMenu1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
End Namespace
