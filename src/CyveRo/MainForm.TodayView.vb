' Builds the Today view's clickable items on CalendarCanvas and reacts to clicks on them.
' AddChildItems walks the task tree level by level and places each row that is due within the
' configured day window. AddLabelItem and AddCheckItem add controls and wire them to shared click
' and hover handlers. Label clicks are routed by Tag, either to a fixed action or to opening an
' appointment or task node. Check box clicks either open the record or toggle its done state in
' the task, mail or contact store.
Imports System.Math
Imports Microsoft.VisualBasic.Compatibility.VB6.Support

Namespace CyveRo
Partial Friend Class MainForm
    Inherits Divelements.SandRibbon.RibbonForm
    ''' <summary>
    ''' Holds the id of the task being checked off and is set just before CompleteCachedTask is
    ''' called.
    ''' </summary>
    Private _cachedThirdId As Integer
    Public WithEvents tvMail As CountedTreeView
    Friend WithEvents CalendarCanvas As PictureBox
#Region "Create Today view"
    ''' <summary>
    ''' Selects non-deleted rows whose Parent is int_Parent, narrowed by BuildFilter and sorted by
    ''' SortValue. Each level indents by 20 per depth, so depth 2 with left 10 and right 300 yields
    ''' 50 and 260. intColCount is ByRef so placement continues across recursive calls.
    ''' </summary>
    Private Sub AddChildItems(ByVal int_Parent As Integer, ByRef intColCount As Integer, ByVal shorToday_Left As Short, ByVal shorToday_Right As Short, ByVal shor_Deep As Short)
        Dim shor_Days As Short
        ' Day window comes from the stored setting and defaults to 5.
        shor_Days = GetSetting("Setting", "TodayDays", 5)

        Dim obj_StrSearch As String
        Dim obj_arr() As String
        Dim obj_Temp As Object
        Dim i As Short
        Dim bo_CheckDate As Boolean
        Dim date_Temp As Date
        obj_StrSearch = "select ROWID,Body,Start,End,DateCompleted,Status,Type,Importance,Style,Subject,Complete from main where Parent='" & int_Parent & "' and length(DeletedTime)=0"
        xGeneralList.BuildFilter(obj_StrSearch)
        Dim strTempQ As String = mTask.Query(obj_StrSearch & " Order By SortValue")
        If strTempQ = "" Then Exit Sub
        ' Rows are split on the null character and fields on Chr(1), with indices following the
        ' select order: 0 ROWID, 2 Start, 4 DateCompleted, 5 Status.
        obj_arr = Split(strTempQ, vbNullChar)
        For i = 0 To UBound(obj_arr)
            obj_Temp = Split(obj_arr(i), Chr(1))
            bo_CheckDate = False
            date_Temp = #12:00:00 AM#

            ' Rows with a status other than 2 count when Start is blank (midnight) or falls no
            ' later than today plus the window, so overdue starts always qualify.
            If obj_Temp(5) <> 2 Then
                date_Temp = SafeDateFromDBString(obj_Temp(2))
                If date_Temp <> #12:00:00 AM# Then
                    bo_CheckDate = CDate(date_Temp) <= (Today.AddDays(shor_Days))

                Else
                    bo_CheckDate = True
                End If
            Else
                ' Status 2 rows appear only if completed today, and a blank completion date leaves
                ' bo_CheckDate False.
                date_Temp = SafeDateFromDBString(obj_Temp(4))
                If date_Temp = #12:00:00 AM# Then GoTo next_Line
                bo_CheckDate = date_Temp = Today

            End If
next_Line:

            If bo_CheckDate Then


                AddTaskItem(obj_Temp, (shorToday_Left + (shor_Deep * 20)), intColCount, (shorToday_Right - (shor_Deep * 20)))

                ' Children are visited only under a shown parent whose "C_" key is in xSubItem.
                If xGeneralList.xSubItem.Contains("C_" & obj_Temp(0)) Then
                    AddChildItems(obj_Temp(0), intColCount, shorToday_Left, shorToday_Right, shor_Deep + 1)
                End If
            End If
        Next
    End Sub

    Private Sub AddLabelItem(ByVal xLabel As System.Windows.Forms.Label)
        Me.CalendarCanvas.Controls.Add(xLabel)

        AddHandler xLabel.Click, AddressOf OnItemClick
        AddHandler xLabel.MouseEnter, AddressOf OnItemMouseEnter
        AddHandler xLabel.MouseLeave, AddressOf OnItemMouseLeave
    End Sub
    Private Sub AddCheckItem(ByVal xCheckBox As System.Windows.Forms.CheckBox)
        Me.CalendarCanvas.Controls.Add(xCheckBox)
        AddHandler xCheckBox.MouseClick, AddressOf OnCheckItemMouseClick
        AddHandler xCheckBox.MouseEnter, AddressOf OnItemMouseEnter
        AddHandler xCheckBox.MouseLeave, AddressOf OnItemMouseLeave
    End Sub
    ''' <summary>
    ''' Fixed tags trigger new-item windows, view switches or mail folder selection. Other tags give
    ''' their id through ParseItemTag.
    ''' </summary>
    Private Sub OnItemClick(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim bo_Temp As Object
        Dim intTemp As Integer
        Dim str_Tag As String
        bo_Temp = sender.Tag
        Select Case bo_Temp
            Case "NewMail"
                mMail.NewWindow("", 0, False, Nothing)
            Case "Mail"
                SwitchView(13)
            Case "InBox", "InBoxNumber"
                SwitchView(13)
                ' Selects the first node with that key, searching all tree levels.
                tvMail.SelectedNode = tvMail.Nodes.Find("inbox", True)(0)
            Case "Drafts", "DraftsNumber"
                SwitchView(13)
                tvMail.SelectedNode = tvMail.Nodes.Find("drafts", True)(0)
            Case "OutBox", "OutBoxNumber"
                SwitchView(13)
                tvMail.SelectedNode = tvMail.Nodes.Find("outbox", True)(0)
            Case "NewAppointment"
                appCalendar.NewWindow(Today.Date, "", #12:00:00 AM#, #12:00:00 AM#, "", "", "", False, "")
            Case "NewTask"
                mTask.NewWindow("", "", "", 0, "", #12:00:00 PM#, False)
            Case "Calendar"
                SwitchView(7)
            Case "Task"
                SwitchView(9)
            Case Else
                str_Tag = sender.Tag
                ParseItemTag(str_Tag, intTemp)
                ' Appointment tags carry a date, with characters 2–5 as the year, 6–7 as the month
                ' and 8–9 as the day.
                If str_Tag Like ("A*") Then
                    AppointmentIndex.ShowAppointment(intTemp, 0, DateSerial(Mid(str_Tag, 2, 4), Mid(str_Tag, 6, 2), Mid(str_Tag, 8, 2)), False)
                Else
                    xGeneralList.ExpandTreeView(intTemp, False)
                End If
        End Select
    End Sub
    ''' <summary>
    ''' Hover underlines the text and drops strikeout so checked items stay readable while pointed
    ''' at.
    ''' </summary>
    Private Sub OnItemMouseEnter(ByVal sender As Object, ByVal e As System.EventArgs)
        With sender
            .Font = FontChangeUnderline(.Font, True)
            .Font = FontChangeStrikeout(.Font, False)

        End With

    End Sub
    Private Sub OnItemMouseLeave(ByVal sender As Object, ByVal e As System.EventArgs)
        With sender
            .Font = FontChangeUnderline(.Font, False)

        End With
        ' Only a checked CheckBox gets its strikeout back, matching the style set when it was
        ' checked.
        If TypeOf sender Is CheckBox Then
            If sender.checked Then
                sender.Font = FontChangeStrikeout(sender.Font, True)
            End If
        End If
    End Sub
    ''' <summary>
    ''' AnalyText pulls the id from the tag. A "CT_" prefix means a contact, "M_" means mail and
    ''' anything else means a task.
    ''' </summary>
    Private Sub OnCheckItemMouseClick(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs)
        Dim collCheckBox As Object
        Dim stmp_Temp As String

        Dim obj_Temp As Object
        Dim intId As Integer
        If e.Button <> Windows.Forms.MouseButtons.Left Then Exit Sub
        AnalyText(sender.tag, intId)
        Dim isCTTask As Boolean = (sender.tag Like "CT_*")
        Dim isMTask As Boolean = (sender.tag Like "M_*")
        ' A click right of x=16, past the box glyph, inverts Checked again so the click's toggle
        ' is undone, and the record is opened instead.
        If e.X > 16 Then
            sender.checked = Not sender.checked
            If Not isCTTask Then
                If Not isMTask Then
                    mTask.Show(intId, False)
                Else
                    mMail.Show(intId, False, "")
                End If
            Else
                mContact.Show(intId, False, "", "")
            End If
        Else
            If Not isCTTask Then
                If Not isMTask Then

                    ' Unchecking a task resets Status to 0 and clears DateCompleted. Checking it
                    ' hands the id to CompleteCachedTask through _cachedThirdId.
                    If Not sender.checked Then
                        mTask.Execute("update main set Status=0,DateCompleted='' where ROWID=" & intId, True)
                    Else
                        _cachedThirdId = intId
                        CompleteCachedTask()
                    End If

                    ' Re-reads the row so UpdateTaskItem can restyle the control from its stored
                    ' state.
                    stmp_Temp = mTask.Query("select ROWID,Body,Start,End,DateCompleted,Status,Type,Importance,Style,Subject from main where ROWID=" & intId)
                    obj_Temp = Split(stmp_Temp, Chr(1))

                    UpdateTaskItem(obj_Temp, sender)

                Else
                    ' For mail, TaskDate is set to today and TaskTag encodes the done flag, with
                    ' the font and colour matching: regular and black, or strikeout and gray.
                    If Not sender.checked Then
                        mMail.Execute("update main set TaskDate='" & EncodeDate16(Today.Date, False) & "',TaskTag=" & m_Parameter.EncodeTag(0, False) & " where ROWID=" & intId, True)

                        collCheckBox = New Font(CalendarCanvas.Font, FontStyle.Regular)
                        sender.forecolor = Color.Black
                    Else
                        mMail.Execute("update main set TaskDate='" & EncodeDate16(Today.Date, False) & "',TaskTag=" & m_Parameter.EncodeTag(0, True) & " where ROWID=" & intId, True)
                        collCheckBox = New Font(CalendarCanvas.Font, FontStyle.Strikeout)
                        sender.forecolor = Color.Gray
                    End If

                    sender.font = collCheckBox

                End If
            Else
                ' Contacts follow the same TaskDate/TaskTag update and styling as mail.
                If sender.checked Then
                    mContact.Execute("update main set TaskDate='" & EncodeDate16(Today.Date, False) & "',TaskTag=" & m_Parameter.EncodeTag(0, True) & " where ROWID=" & intId, True)
                    collCheckBox = New Font(CalendarCanvas.Font, FontStyle.Strikeout)
                    sender.forecolor = Color.Gray
                Else

                    mContact.Execute("update main set TaskDate='" & EncodeDate16(Today.Date, False) & "',TaskTag=" & m_Parameter.EncodeTag(0, False) & " where ROWID=" & intId, True)
                    collCheckBox = New Font(CalendarCanvas.Font, FontStyle.Regular)
                    sender.forecolor = Color.Black
                End If
                sender.font = collCheckBox

            End If
        End If
    End Sub
#End Region

End Class
End Namespace
