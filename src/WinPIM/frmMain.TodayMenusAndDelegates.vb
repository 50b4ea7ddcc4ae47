' Forms part of the main ribbon form: menu and event handlers for mail properties, note printing,
' linked-item display, new-meeting creation and the Today view's day-count and no-due-task
' options, plus helper structures and delegate types. Each option handler writes its choice
' through Class5.smethod_87 under a section and key name, and the Today popup reads them back
' through Class5.smethod_86 with a default. Whenever bool_10 is set, the day-count and no-due-task
' handlers call CalendarPreview so the preview reflects the new setting.
Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm
    Implements System.Windows.Forms.IMessageFilter

    Private m_sOFile As String
    Public m_bHasMBox As Boolean
    ''' <summary>
    ''' Body index that mMailProp_Click reads whenever the current view is not 13.
    ''' </summary>
    Private m_iAttIndex As Integer
    Friend WithEvents mnuShowLinkedItems As Divelements.SandRibbon.MenuItem
    Friend WithEvents mnuTodayDays As Divelements.SandRibbon.MenuItem
    Friend WithEvents mnuShowNoDueTasks As Divelements.SandRibbon.MenuItem

    Public Structure DistributionData
        Dim iTotal As Integer
        Dim iMain As Integer
        Dim iPreparing As Integer
    End Structure
    Private Structure CalendarItemData
        Dim dtDate As Date
        Dim iType As Short
        Dim dtStart As Date
        Dim dtEnd As Date
        Dim dtFrom As Date
        Dim dtTo As Date
        Dim sText As String
        Dim iIndex As Integer
        Dim rcBounds As System.Drawing.Rectangle
        Dim iColor As Integer
        Dim iMode As Short
        Dim bSelected As Boolean
        Dim bVisible As Boolean
    End Structure
    Public Structure RangeData
        Dim iStart As Integer
        Dim iEnd As Integer
    End Structure
    Public Structure RectData
        Dim iLeft As Integer
        Dim iTop As Integer
        Dim iRight As Integer
        Dim iBottom As Integer
    End Structure

    ''' <summary>
    ''' Picks the text source by view: in view 13 with Button_47 checked the bound file's content is
    ''' read; otherwise the body is taken either from m_iAttIndex or from the Tag of lvMail's
    ''' focused item.
    ''' </summary>
    Private Sub mMailProp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mMailProp.Click
        Dim frmNewMail As New frmMailProp
        If Class5.CurrentView = 13 And Button_47.Checked = True Then
            frmNewMail.mstrInfo = Class5.common_0.GetFileContent(Class5.dbmail_0.BindFile, False)
        Else
            If Class5.CurrentView <> 13 Then
                ' The 10000 is passed unchanged alongside the body and the target field mstrInfo.
                Class5.common_0.detectTextEncoding(Class5.dbmail_0.GetBody(m_iAttIndex), frmNewMail.mstrInfo, 10000)
            Else
                Class5.common_0.detectTextEncoding(Class5.dbmail_0.GetBody(CInt(lvMail.FocusedItem.Tag)), frmNewMail.mstrInfo, 10000)
            End If
        End If
        frmNewMail.ShowDialog()
    End Sub

    Private Sub NoteDB_OnPrint(ByVal iPrint As Integer) Handles DBNote_0.OnPrint
        ' Forwards the print value with the fixed first argument 12.
        method_439(12, iPrint)
    End Sub

    Private Sub mnuShowLinkedItems_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_90.Activate
        ' Stores 0 while the item reads as checked and 1 otherwise, then rebinds the related-items
        ' panel so it follows the new value.
        Class5.smethod_87("Mail", _
                   "ShowLinkedItems", IIf(MenuItem_90.Checked, 0, 1))
        Class5.dbmail_0.BindPanelShowRelatedItems()
    End Sub

    Private Sub mnuMailNewMeeting_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_91.Activate
        Dim EndDate As Date
        Dim StartDate As Date
        If dpNav.Visible = True Then
            ' Adds 8 hours to the navigator's selection start; without the navigator the current
            ' time is used.
            StartDate = dpNav.SelectionStart.AddHours(8)
        Else
            StartDate = Now
        End If
        ' Moves the minute to :30 within the same hour, e.g. 9:10 becomes 9:30 and 9:45 becomes
        ' 9:30; seconds are kept.
        StartDate = StartDate.AddMinutes(30 - StartDate.Minute)
        EndDate = StartDate.AddMinutes(30)
        ' Both times use the "g" (general short) format and are joined as start=...&end=...,
        ' giving a 30-minute meeting.
        Class5.dbmail_0.NewWindow("start=" & StartDate.ToString("g") & "&end=" & EndDate.ToString("g"), 0, False)
    End Sub
    Private Sub mnuTimeNewMeeting_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuTimeNewMeeting.Click
        mnuMailNewMeeting_Activate(Nothing, Nothing)
    End Sub
    Private Sub popToday_BeforePopup(ByVal sender As System.Object, ByVal e As Divelements.SandRibbon.BeforePopupEventArgs) Handles Popup_19.BeforePopup
        Dim ipop As Divelements.SandRibbon.Menu
        Dim lr As Integer
        Dim mi2 As Divelements.SandRibbon.MenuItem
        ipop = MenuItem_92.Items.Item(0)
        ' The 15 day entries, labelled 1 to 15, are added only while MenuItem_92's text is
        ' numeric; the check loop below expects all 15 to exist.
        If IsNumeric(MenuItem_92.Text) Then
            Class5.common_0.ResourceLoadRibbonStrings(sender.Items(0))
            For lr = 1 To 15
                mi2 = New Divelements.SandRibbon.MenuItem
                mi2.Text = lr
                ipop.Items.Add(mi2)
                AddHandler mi2.Activate, AddressOf MenuToday_Days_Activate
            Next
        End If
        For lr = 0 To 14
            mi2 = _
                ipop.Items.Item(lr)
            ' Checks only the entry whose position plus one equals the TodayDays setting, which
            ' defaults to 5.
            mi2.Checked = CShort(Class5.smethod_86("Setting", "TodayDays", 5)) = _
                lr + 1
        Next
        MenuItem_93.Checked = _
            CBool(Class5.smethod_86("Task", "ShowNoDueTasks", True))
    End Sub

    Private Sub MenuToday_Days_Activate(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The clicked entry's label (1 to 15) is stored directly as the day count.
        Class5.smethod_87("Setting", "TodayDays", sender.Text)
        If bool_10 Then
            CalendarPreview()
        End If
    End Sub

    Private Sub mnuShowNoDueTasks_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles MenuItem_93.Activate
        ' Assigns the negation of the current state, so each click toggles the check before it is
        ' saved.
        MenuItem_93.Checked = MenuItem_93.Checked = False
        Class5.smethod_87("Task", "ShowNoDueTasks", MenuItem_93.Checked)
        If bool_10 Then
            CalendarPreview()
        End If
    End Sub

    ''' <summary>
    ''' Delegate types; the last five share one signature of Short, String, Short.
    ''' </summary>
    Public Delegate Sub ProgressDelegate(ByVal iProgress As Integer, ByVal e As String())
    Public Delegate Sub NoArgDelegate()
    Public Delegate Sub MailCountDelegate(ByVal iIn As Integer, ByVal iOut As Integer, ByVal iDrafts As Integer)
    Private Delegate Sub ShortStringShortDelegate(ByVal iAction As Short, ByVal sInfo As String, ByVal iMode As Short)
    Private Delegate Sub Long6Delegate(ByVal iAction As Short, ByVal lPointer As String, ByVal iMode As Short)
    Private Delegate Sub Long7Delegate(ByVal iAction As Short, ByVal lPointer As String, ByVal iMode As Short)
    Private Delegate Sub Long4Delegate(ByVal iAction As Short, ByVal lPointer As String, ByVal iMode As Short)
    Private Delegate Sub Long5Delegate(ByVal iAction As Short, ByVal lPointer As String, ByVal iMode As Short)
End Class
End Namespace
