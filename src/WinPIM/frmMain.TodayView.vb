Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

#Region "Today view"

    ''' <summary>
    ''' A caption of the today view (CalendarPreview) on picCal: the text of a string id, named and
    ''' tagged so a click acts on it (NewControl_Click). With useWidth it stands at xOffset, beside
    ''' the label made before it; otherwise it is right-aligned to xOffset + nWidth. Bold with
    ''' useArrow; on the button-group colour with noBackground.
    ''' </summary>
    Private Sub SetCalendarPreview2(ByVal key As Integer, ByVal sTag As String, ByRef yOffset As Integer, ByRef xOffset As Integer, ByRef nWidth As Integer, ByVal useWidth As Boolean, Optional ByVal useArrow As Boolean = True, Optional ByVal noBackground As Boolean = False)
        Dim o As New System.Windows.Forms.Label
        SubAddControls(o)

        With o
            .Text = ResourceStrings.GetString(key)
            If noBackground Then
                .BackColor = RibbonManager_0.Renderer.ColorTable.ButtonGroupBackground
            End If
            .Top = yOffset
            If useWidth Then
                .Left = xOffset
                ' After a previous label, this one takes nWidth minus that label's width and a 10
                ' px gap, and matches its height. The first label takes the full nWidth.
                If lblCaption IsNot Nothing Then
                    .Width = nWidth - lblCaption.Width - 10
                    .Height = lblCaption.Height
                Else
                    .Width = nWidth
                End If
            Else
                ' AutoSize is set first so Width is final before the label is right-aligned to
                ' xOffset + nWidth.
                .AutoSize = True
                .Left = xOffset + nWidth - .Width
            End If
            .Font = Microsoft.VisualBasic.Compatibility.VB6.FontChangeBold(.Font, useArrow)
            .Name = sTag
            .Tag = sTag
            .Visible = True
        End With

        ' Remembered so the next label can size itself against this one.
        lblCaption = o
    End Sub

    ''' <summary>
    ''' One day of the today view: its date, then each of its appointments, tagged
    ''' "A" &amp; yyyyMMdd &amp; "_" &amp; id so a click opens that occurrence (NewControl_Click).
    ''' </summary>
    Private Sub SetCalendarPreview(ByVal day As Date, ByRef top As Integer, ByVal width As Integer, ByVal filter As String)
        Dim caption As New System.Windows.Forms.Label
        picCal.Controls.Add(caption)
        caption.AutoSize = True
        caption.Left = 20
        caption.Top = top
        caption.Text = Class5.smethod_108(day, False)
        caption.Font = Microsoft.VisualBasic.Compatibility.VB6.FontChangeBold(picCal.Font, True)
        If day = Today Then caption.ForeColor = Color.Red
        top = top + caption.Height + 2

        Dim ids As String = Class5.calendarModule.GetDayList(day, filter)
        If ids <> "" Then
            For Each entry As String In Split(ids, ",")
                If Trim(entry) = "" Then Continue For
                Dim id As Integer = CInt(Val(Trim(entry)))
                Class5.dbappointment_0.GetBuffer(id)
                Dim item As New System.Windows.Forms.Label
                SubAddControls(item)
                item.AutoSize = False
                item.Left = 30
                item.Top = top
                item.Width = width - 10
                item.Text = Trim(Class5.dbappointment_0.DisplayTime(CDate(Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.StartTime)), CDate(Class5.dbappointment_0.GetBufferField(DBAppointment.AppointmentFields.EndTime)), "", False) & " " & Class5.calendarModule.GetAppointmentLabel())
                item.Height = item.PreferredHeight
                item.Tag = "A" & day.ToString("yyyyMMdd") & "_" & id
                item.Name = item.Tag
                top = top + item.Height + 2
            Next
        End If
        top = top + 5
    End Sub

    ''' <summary>The line between the two columns of the today view.</summary>
    Private Sub DrawRect(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        Dim line As New System.Windows.Forms.Label
        line.BorderStyle = BorderStyle.Fixed3D
        line.SetBounds(Math.Min(x1, x2), y1, Math.Max(Math.Abs(x2 - x1), 2), Math.Max(y2 - y1, 1))
        picCal.Controls.Add(line)
    End Sub

    ''' <summary>
    ''' Runs on its own thread (CalendarPreview): the unread mail of the inbox and the mail of the
    ''' drafts and the outbox are counted, and the count labels of the today view show them.
    ''' </summary>
    Private Sub StartCheckMail()
        On Error Resume Next
        Dim counts(2) As String
        counts(0) = Class5.dbmail_0.Query("select count(*) from main where length(DeletedTime)=0 and Type<>9 and UnRead=1 and Parent=" & Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Inbox))
        counts(1) = Class5.dbmail_0.Query("select count(*) from main where length(DeletedTime)=0 and Type<>9 and Parent=" & Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Drafts))
        counts(2) = Class5.dbmail_0.Query("select count(*) from main where length(DeletedTime)=0 and Type<>9 and Parent=" & Class5.dbmail_0.GetMailFolderPointer(DBMail.MailFolder.Outbox))
        Me.Invoke(New ProgressDelegate(AddressOf ShowMailCounts), 0, counts)
    End Sub

    Private Sub ShowMailCounts(ByVal iProgress As Integer, ByVal counts As String())
        Dim names() As String = {"InBoxNumber", "DraftsNumber", "OutBoxNumber"}
        For i As Integer = 0 To 2
            If picCal.Controls.ContainsKey(names(i)) Then
                Dim label As Control = picCal.Controls(names(i))
                Dim right As Integer = label.Right
                label.Text = CStr(Val(counts(i)))
                ' The count stays right-aligned where its caption put it.
                label.Left = right - label.Width
            End If
        Next
    End Sub

#End Region

#Region "Keys"

    ''' <summary>
    ''' Left and right move the day in the all-day grid; the view follows the date (method_185).
    ''' </summary>
    Private Sub MoveWeekCalendar(ByVal keyCode As Integer)
        Select Case keyCode
            Case Keys.Left
                method_185(dateTime_0.AddDays(-1))
            Case Keys.Right
                method_185(dateTime_0.AddDays(1))
        End Select
    End Sub

#End Region

End Class
End Namespace
