' Lays out and drives the main form's today overview and calendar preview. CalendarPreview fills
' picCal in two columns: on the left, one SetCalendarPreview entry per configured day; on the
' right, mail folder links, a background mail check, and the task tree built by the recursive
' ShowTaskList. It then swaps in a fresh back buffer and sets up scrolling through ScrollCalendar.
' Controls added by SubAddControls send clicks to NewControl_Click, which dispatches on each
' control's Tag, and hover handlers toggle underline and strikeout. PreviewCalendarRemind moves
' dateTime_0 by key code, and bool_8 chooses month-style or week-style stepping; Button_13 and
' Button_14 set that flag.
Option Explicit On
Imports WinPIM15
Imports Microsoft.VisualBasic.Compatibility

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter

    ''' <summary>
    ''' Holds the most recently started StartCheckMail thread; each CalendarPreview run starts a new
    ''' one.
    ''' </summary>
    Private mailCheckerThread As System.Threading.Thread
    Private dateToday As Date

    ''' <summary>
    ''' Its Height sets the vertical spacing after each caption call in CalendarPreview, so it must
    ''' be set before those additions run.
    ''' </summary>
    Private lblCaption As Label

    Private Coll As Collection

    ''' <summary>
    ''' When bool_9 is set the key is ignored, and when bool_13 is set it goes to MoveWeekCalendar.
    ''' Otherwise On Error Resume Next skips any failing statement, so a bad date step leaves the
    ''' routine quietly instead of raising.
    ''' </summary>
    Private Sub PreviewCalendarRemind(ByRef intKeyCode As Integer)
        If bool_9 Then Exit Sub
        If bool_13 Then
            MoveWeekCalendar(intKeyCode)
            Exit Sub
        End If

        On Error Resume Next
        Dim DatGoDate As Date
        ' With bool_8 off, codes 33/34 step a month, 35/36 go through DateInSameMonth, 37/39 step
        ' a day and 38/40 step a week. Any other code keeps the current date.
        If Not bool_8 Then
            Select Case intKeyCode
                Case 33
                    DatGoDate = DateAdd(DateInterval.Month, -1, dateTime_0)
                Case 34
                    DatGoDate = DateAdd(DateInterval.Month, 1, dateTime_0)
                Case 35
                    DatGoDate = Class5.common_0.DateInSameMonth(dateTime_0, -1)
                Case 36
                    DatGoDate = Class5.common_0.DateInSameMonth(dateTime_0, 1)
                Case 37
                    DatGoDate = dateTime_0.AddDays(-1)
                Case 38
                    DatGoDate = dateTime_0.AddDays(-7)
                Case 39
                    DatGoDate = dateTime_0.AddDays(1)
                Case 40
                    DatGoDate = dateTime_0.AddDays(7)
                Case Else
                    DatGoDate = dateTime_0
            End Select

            '判断是否直接移动到另一天
            If Not IsDateVisible(DatGoDate) Then
                '不直接跳到该日期
                dateTime_0 = DatGoDate
                ' A target that is not visible becomes dateTime_0 before method_298 runs. A
                ' visible one is handed to method_262 and dateTime_0 is left as it is.
                method_298()
            Else
                method_262(DatGoDate, 0)
            End If
        Else
            ' Weekday with Monday first gives Monday=1 through Sunday=7, so this is the Monday of
            ' dateTime_0's week; for a Wednesday (3) it is the date minus 2 days.
            Dim CalWeekStartDate As Date = dateTime_0.AddDays(-Weekday(dateTime_0, FirstDayOfWeek.Monday) + 1)
            Select Case intKeyCode
                Case 33
                    DatGoDate = dateTime_0.AddDays(-7)
                Case 34
                    DatGoDate = dateTime_0.AddDays(7)
                Case 35
                    DatGoDate = CalWeekStartDate.AddDays(6)
                Case 36
                    DatGoDate = CalWeekStartDate
                Case 37
                    ' Tracing the code: from a Thursday (4) this lands on Monday, while from a
                    ' Tuesday (2) the extra day gives the previous Friday.
                    DatGoDate = dateTime_0.AddDays(-3)
                    If (Weekday(dateTime_0, FirstDayOfWeek.Monday) = 7 Or Weekday(dateTime_0, FirstDayOfWeek.Monday) < 4) Then DatGoDate = DatGoDate.AddDays(-1)
                Case 38
                    DatGoDate = dateTime_0.AddDays(-1)
                Case 39
                    ' Tracing the code: from a Monday this gives Thursday, while from a Thursday
                    ' the extra day gives the next Monday.
                    DatGoDate = dateTime_0.AddDays(3)
                    If (Weekday(dateTime_0, FirstDayOfWeek.Monday) > 3 And Weekday(dateTime_0, FirstDayOfWeek.Monday) < 7) Then DatGoDate = DatGoDate.AddDays(1)
                Case 40
                    DatGoDate = dateTime_0.AddDays(1)
                Case Else
                    DatGoDate = dateTime_0
            End Select

            ' Only a target outside Monday..Sunday of the current week replaces dateTime_0 and
            ' calls method_292; a target inside the week is passed to method_293.
            If DatGoDate < CalWeekStartDate Or DatGoDate > CalWeekStartDate.AddDays(6) Then
                dateTime_0 = DatGoDate
                method_292(graphics_0, True, True)
            Else
                method_293(DatGoDate)
            End If
        End If
    End Sub

    Private Sub Button_14_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_14.Activate
        bool_10 = False
        bool_9 = False
        bool_8 = True
        Class5.CurrentView = -1
        ' bool_13 becomes True only when the Calendar\WeekDefault setting is 0 (the default),
        ' which sends later key handling to MoveWeekCalendar.
        bool_13 = GetSetting("Calendar", "WeekDefault", 0) = 0
        method_15(7)
    End Sub

    Private Sub Button_13_Activate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Button_13.Activate
        bool_10 = False
        bool_9 = False
        bool_8 = False
        Class5.CurrentView = -1
        ' Clearing bool_8 and bool_13 makes PreviewCalendarRemind use its month-style steps.
        bool_13 = False
        method_15(7)
    End Sub

    ''' <summary>
    ''' Removing picCal's child controls drops the labels and check boxes from the previous layout.
    ''' Tag 0 makes ScrollCalendar do nothing until CalendarPreview sets it to 1 again.
    ''' </summary>
    Private Sub InitCaldendar()
        picCal.Controls.Clear()
        vsCalendar.Visible = False
        vsCalendar.Tag = 0
    End Sub

    Private Sub CalendarPreview()
        Dim x As Short
        Dim P, iHight, iWidth As Integer
        Dim strSql As String

        ' A collapsed panel (zero width or height) leaves the previous layout untouched.
        If PanelClient.Panel2.Width <= 0 Or PanelClient.Panel2.Height <= 0 Then Exit Sub

        InitCaldendar()

        bool_13 = False

        picCal.SetBounds(0, 0, PanelClient.Panel2.Width, PanelClient.Panel2.Height)
        ' The previous Graphics is disposed before replacing it so each rebuild does not leak a
        ' handle.
        If graphics_0 IsNot Nothing Then graphics_0.Dispose()
        graphics_0 = picCal.CreateGraphics()

        Class5.calendarModule.GetDaysInfo(Today)
        P = 20
        iHight = 20
        ' The left column gets 60% of the width after 60 pixels of margins, and the right gets
        ' 40%. For a 1060-pixel box the widths are 600 and 400, and the right column starts at
        ' 20+600+20=640.
        iWidth = (picCal.ClientRectangle.Width - 60) * 0.6

        SetCalendarPreview2(30314, "NewAppointment", iHight, P, iWidth, False, True, True)

        SetCalendarPreview2(30111, "Calendar", iHight, P, iWidth, True, True, True)

        iHight = iHight + lblCaption.Height + 5

        dateToday = Today
        Class5.calendarModule.BuildFilter(strSql)

        ' TodayDays (default 5) sets how many days are drawn, from Today through Today+n-1; a
        ' value of 0 draws none.
        For x = 0 To CShort(GetSetting("Setting", "TodayDays", 5)) - 1
            SetCalendarPreview(Today.AddDays(x), iHight, iWidth, strSql)
        Next

        ' iHight has grown by each day's height, so picCal is stretched to fit the content plus 10
        ' pixels.
        If picCal.Height < iHight + 10 Then
            SetCalendarPicBox(iHight + 10)
        End If

        P = P + iWidth + 20

        iWidth = (picCal.ClientRectangle.Width - 60) * 0.4

        iHight = 20

        SetCalendarPreview2(32022, "NewMail", iHight, P, iWidth, False, True, True)
        SetCalendarPreview2(10414, "Mail", iHight, P, iWidth, True, True, True)

        iHight = iHight + lblCaption.Height + 10
        SetCalendarPreview2(32003, "InBox", iHight, P, iWidth, True, False, False)
        SetCalendarPreview2(0, "InBoxNumber", iHight, P + iWidth - 10, iWidth, True, False, False)
        iHight = iHight + lblCaption.Height + 2

        iHight = iHight + 5
        SetCalendarPreview2(32062, "Drafts", iHight, P, iWidth, True, False, False)
        SetCalendarPreview2(0, "DraftsNumber", iHight, P + iWidth - 10, iWidth, True, False, False)
        iHight = iHight + lblCaption.Height + 2

        iHight = iHight + 5
        SetCalendarPreview2(32004, "OutBox", iHight, P, iWidth, True, False, False)
        SetCalendarPreview2(0, "OutBoxNumber", iHight, P + iWidth - 10, iWidth, True, False, False)
        iHight = iHight + lblCaption.Height + 2

        ' The mail check runs on its own below-normal thread while layout continues, so work done
        ' there cannot assume the count labels below already exist.
        mailCheckerThread = New System.Threading.Thread(AddressOf StartCheckMail)
        mailCheckerThread.Priority = System.Threading.ThreadPriority.BelowNormal
        mailCheckerThread.Start()

        iHight = iHight + 15

        SetCalendarPreview2(10241, "NewTask", iHight, P, iWidth, False, True, True)
        SetCalendarPreview2(30115, "Task", iHight, P, iWidth, True, True, True)

        iHight = iHight + lblCaption.Height + 5
        ' Root tasks use parent 0. iHight is passed ByRef and returns below the last task row
        ' listed.
        ShowTaskList(0, iHight, P, iWidth, 0)

        If picCal.Height < iHight + 10 Then SetCalendarPicBox(iHight + 10)

        Dim X1 As Integer = 20 + CInt((picCal.Width - 60) * 0.6) + 10
        Dim Y1 As Integer = 20
        Dim X3 As Integer = 20

        DrawRect(X1, Y1, X3 + CInt((picCal.ClientRectangle.Width - 60) * 0.6) + 10, picCal.Height - 20)
        ' The new bitmap is assigned to picCal.Image before the old one is disposed, so the box
        ' never holds a disposed image. From here on, graphics_0 draws into the bitmap instead of
        ' the screen.
        Dim oldBitmap As Image = bitmap_0
        bitmap_0 = New Bitmap(picCal.Width, picCal.Height)
        graphics_0.Dispose()
        graphics_0 = Graphics.FromImage(bitmap_0)
        graphics_0.Clear(SystemColors.Window)
        picCal.Image = bitmap_0
        If oldBitmap IsNot Nothing Then oldBitmap.Dispose()
        dateTime_0 = Today
        lblToday.Text = BuildDayTooltip(Today.Date)

        ' When content is taller than the panel, picCal is narrowed by GetSystemMetrics(3). Tag 1
        ' is set only when vsCalendar is shown, and ScrollCalendar requires it.
        If picCal.Height > PanelClient.Panel2.Height Then
            picCal.SetBounds(0, 0, picCal.Width - GetSystemMetrics(3), picCal.Height)
            vsCalendar.Visible = picCal.Height > PanelPreview.Panel2.Height
            vsCalendar.Tag = IIf(picCal.Height > PanelPreview.Panel2.Height, 1, 0)
            ScrollCalendar()
        End If
    End Sub

    Private Sub SetCalendarPicBox(ByVal intHeight As Integer)
        picCal.Height = intHeight
    End Sub

    ''' <summary>
    ''' Scroll steps follow the font: one row is the measured text height plus 4, at least 20
    ''' pixels, and a page is four rows. Maximum adds LargeChange-1 because the highest reachable
    ''' Value is Maximum-LargeChange+1. For example, a 900-pixel picCal in a 600-pixel panel with
    ''' 20-pixel rows gives LargeChange 80, Maximum 379, and a top value of exactly 300.
    ''' </summary>
    Private Sub ScrollCalendar(Optional ByVal intValue As Integer = 0)
        With vsCalendar
            If .Tag <> 1 Then Exit Sub
            .SetBounds(picCal.Width, 0, .Width, PanelPreview.Panel2.Height)
            Dim intHei As Single
            Using g As Graphics = picCal.CreateGraphics
                intHei = g.MeasureString("A", Me.Font).Height
            End Using
            Dim int As Short = Math.Max(intHei + 4, 20)
            .LargeChange = int * 4
            .SmallChange = int
            .Maximum = picCal.Height - PanelPreview.Panel2.Height + .LargeChange - 1
            ' Assigning an unchanged Value raises no ValueChanged event, so the handler is called
            ' directly to reposition the view anyway.
            If .Value <> intValue Then
                .Value = intValue
            Else
                vsCalendar_ValueChanged(vsCalendar, Nothing)
            End If
            .BringToFront()
        End With
    End Sub

    ''' <summary>
    ''' Rows come back separated by vbNullChar, with fields separated by Chr(1) in the SELECT order:
    ''' 0 ROWID, 2 Start, 4 DateCompleted, 5 Status. intTop is shared ByRef through the recursion,
    ''' so each nested level continues below the rows already placed.
    ''' </summary>
    Private Sub ShowTaskList(ByVal intParent As Integer, ByRef intTop As Integer, ByVal intLeft As Short, ByVal intWidth As Short, ByVal intLevel As Short)
        Dim intDays As Short = GetSetting("Setting", "TodayDays", 5)

        Dim strSql As String = "select ROWID,Body,Start,End,DateCompleted,Status,Type,Importance,Style,Subject,Complete" & " from main where Parent='" & intParent & "' and length(DeletedTime)=0"

        Class5.taskModule.AppendFilters(strSql)

        Dim s As String = Class5.dbtask_0.Query(strSql & " Order By SortValue")

        ' An empty result means no tasks at this level, which also ends the recursion for this
        ' branch.
        If s = "" Then Exit Sub

        Dim x As Short
        Dim AArray As Object
        Dim CheckDat As Boolean
        Dim DatStart As Date

        Dim SArray As Object = Split(s, vbNullChar)

        For x = 0 To UBound(SArray)
            AArray = Split(SArray(x), Chr(1))

            CheckDat = False
            DatStart = Nothing

            ' Tasks without status 2 show when they start within TodayDays, or have no start date
            ' while Task\ShowNoDueTasks is on. Status 2 tasks show only when their DateCompleted is today.
            If AArray(5) <> 2 Then
                DatStart = Class5.ParseDate(AArray(2))
                If DatStart <> Nothing Then
                    ' The check has no lower bound, so tasks that started earlier still show. With
                    ' TodayDays 5, a task starting on Today+5 is included even though the calendar
                    ' column stops at Today+4.
                    CheckDat = DatStart <= Today.AddDays(intDays)
                Else
                    CheckDat = CBool(Class5.smethod_86("Task", "ShowNoDueTasks", True))
                End If
            Else
                DatStart = Class5.ParseDate(AArray(4))
                If DatStart <> Nothing Then
                    CheckDat = DatStart = Today
                End If
            End If

            If CheckDat = True Then
                ' Each nesting level indents by 20 pixels and narrows by the same amount; at level
                ' 2 the row starts 40 pixels right with 40 fewer pixels of width.
                method_313(AArray, intLeft + intLevel * 20, intTop, intWidth - intLevel * 20)

                ' Children are listed only under a shown parent whose "C_" key is in Class5.taskModule.ParentKeys.
                If Class5.taskModule.ParentKeys.Contains("C_" & AArray(0)) Then ShowTaskList(AArray(0), intTop, intLeft, intWidth, intLevel + 1)
            End If
        Next
    End Sub

    Private Sub SubAddControls(ByVal ctlLabel As System.Windows.Forms.Label)
        picCal.Controls.Add(ctlLabel)
        AddHandler ctlLabel.Click, AddressOf NewControl_Click
        AddHandler ctlLabel.MouseEnter, AddressOf Cont_MouseEnter
        AddHandler ctlLabel.MouseLeave, AddressOf Cont_MouseLeave
    End Sub

    ''' <summary>
    ''' Check boxes use MouseClick rather than Click and go to OnCheckItemMouseClick instead of
    ''' NewControl_Click. They share the hover handlers used for labels.
    ''' </summary>
    Private Sub SubAddControls(ByVal ctlCheck As System.Windows.Forms.CheckBox)
        picCal.Controls.Add(ctlCheck)
        AddHandler ctlCheck.MouseClick, AddressOf OnCheckItemMouseClick
        AddHandler ctlCheck.MouseEnter, AddressOf Cont_MouseEnter
        AddHandler ctlCheck.MouseLeave, AddressOf Cont_MouseLeave
    End Sub

    Private Sub NewControl_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim intIndex As Integer
        Dim strKey As String

        ' Fixed tags open a new item or switch views through method_15. The InBox, Drafts and
        ' OutBox tags and their count labels then select the matching tvMail node found by key.
        Select Case sender.Tag

            Case "NewMail"
                Class5.dbmail_0.NewWindow("", 0, False)

            Case "Mail"
                method_15(13)

            Case "InBox", "InBoxNumber"
                method_15(13)
                tvMail.SelectedNode = tvMail.Nodes.Find("inbox", True)(0)
            Case "Drafts", "DraftsNumber"
                method_15(13)
                tvMail.SelectedNode = tvMail.Nodes.Find("drafts", True)(0)
            Case "OutBox", "OutBoxNumber"
                method_15(13)
                tvMail.SelectedNode = tvMail.Nodes.Find("outbox", True)(0)

            Case "NewAppointment"
                Class5.calendarModule.NewWindow(Today.Date, "", Date.MinValue, Date.MinValue, 0, "", "", "")
            Case "NewTask"
                Class5.dbtask_0.NewWindow("", "", "", 0, "", #12:00:00 PM#, False)
            Case "Calendar"
                method_15(7)
            Case "Task"
                method_15(9)
            Case Else
                ' Any other Tag is an item key that ParseItemId turns into intIndex. Keys
                ' beginning with "A" open an appointment whose date is read from characters 2-5
                ' (year), 6-7 (month) and 8-9 (day); all other keys open a task.
                strKey = sender.Tag
                Class5.ParseItemId(strKey, intIndex)
                If strKey Like "A*" Then
                    Class5.calendarModule.ShowAppointment(intIndex, 0, DateSerial(Mid(strKey, 2, 4), Mid(strKey, 6, 2), Mid(strKey, 8, 2)), False)
                Else
                    Class5.taskModule.ShowTask(intIndex, False)
                End If
        End Select
    End Sub

    ''' <summary>
    ''' Strikeout is cleared while hovering so the underline stays readable. sender is late-bound,
    ''' so the same handler serves labels and check boxes.
    ''' </summary>
    Private Sub Cont_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        sender.Font = VB6.FontChangeUnderline(sender.Font, True)
        sender.Font = VB6.FontChangeStrikeout(sender.Font, False)
    End Sub

    Private Sub Cont_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        sender.Font = VB6.FontChangeUnderline(sender.Font, False)
        ' Only a checked CheckBox gets strikeout back on leave, so a checked item stays struck
        ' through except while the pointer is over it.
        If TypeOf (sender) Is System.Windows.Forms.CheckBox Then
            If sender.checked Then sender.Font = VB6.FontChangeStrikeout(sender.Font, True)
        End If
    End Sub
End Class
End Namespace
