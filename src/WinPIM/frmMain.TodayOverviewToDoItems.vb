' Builds the to-do part of the calendar picture box picCal: tasks, flagged contacts and flagged
' mails each become a checkbox control placed inside it, alongside header and line labels. The
' three builders place a box at xPos/yPos and advance the ByRef yPos past it, so a caller stacks
' items by passing the same variable again. Each box's Tag carries a kind prefix and a row id,
' which OnCheckItemMouseClick reads back to open the item or change its completion in the matching
' database. The builders and method_314 share the form fields font_0, int_7 and graphics_0 as
' scratch state, so each call overwrites what the previous one left there, and graphics_0 must be
' set before they run.
Imports Microsoft.VisualBasic.Compatibility.VB6
Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter

    ''' <summary>
    ''' Height of an auto-sized checkbox with a one-space caption, measured by method_313 only while
    ''' this is still 0 and then kept as the minimum row height for task boxes.
    ''' </summary>
    Dim int_11 As Integer

#Region "Calendar"
    ''' <summary>
    ''' Handles left clicks only; the Tag prefix picks the database ("CT_" contacts, "M_" mails, any
    ''' other prefix tasks) and ParseItemId pulls the row id out of the same Tag.
    ''' </summary>
    Private Sub OnCheckItemMouseClick(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim rowId As Integer
        Dim queryResult As String

        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            Dim isContact As Boolean
            Class5.ParseItemId(CType(sender.tag, String), rowId)
            isContact = (sender.tag Like "CT_*")
            Dim isMail As Boolean
            isMail = (sender.tag Like "M_*")
            ' A click more than 16 pixels from the left edge opens the item's editor instead of
            ' changing its completion, so the toggle below puts Checked back to its earlier value.
            If e.X > 16 Then
                ' The Condition has to be swapped because the event fires BEFORE the checkbox toggles
                sender.checked = Not (sender.checked)
                If Not isContact Then

                    If isMail Then
                        Class5.dbmail_0.Show(rowId, False, "")
                    Else
                        Class5.dbtask_0.Show(rowId, False)
                    End If
                Else
                    Class5.dbcontact_0.Show(rowId, False, "", "")
                End If
                Exit Sub
            End If

            ' Contacts and mails are updated the same way: TaskDate is reset to today in both
            ' branches, and the Checked value only chooses EncodeTag's second argument and whether
            ' the caption is shown regular black or struck-out gray.
            Dim newFont As System.Drawing.Font
            If isContact Then
                If Not CType(sender.checked, Boolean) Then
                    Class5.dbcontact_0.Execute("update main set TaskDate='" & Class5.FormatDbDate(Today.Date, False) & "',TaskTag=" & Class5.mailModule.EncodeTag(0, False) & " where ROWID=" & rowId, True)
                    newFont = New System.Drawing.Font(picCal.Font, FontStyle.Regular)
                    sender.forecolor = System.Drawing.Color.Black
                Else
                    Class5.dbcontact_0.Execute("update main set TaskDate='" & Class5.FormatDbDate(Today.Date, False) & "',TaskTag=" & Class5.mailModule.EncodeTag(0, True) & " where ROWID=" & rowId, True)
                    newFont = New System.Drawing.Font(picCal.Font, FontStyle.Strikeout)
                    sender.forecolor = System.Drawing.Color.Gray
                End If
                sender.font = newFont
            ElseIf isMail Then
                If Not CType(sender.checked, Boolean) Then
                    Class5.dbmail_0.Execute("update main set TaskDate='" & Class5.FormatDbDate(Today.Date, False) & "',TaskTag=" & Class5.mailModule.EncodeTag(0, False) & " where ROWID=" & rowId, True)
                    newFont = New System.Drawing.Font(picCal.Font, FontStyle.Regular)
                    sender.forecolor = System.Drawing.Color.Black
                Else
                    Class5.dbmail_0.Execute("update main set TaskDate='" & Class5.FormatDbDate(Today.Date, False) & "',TaskTag=" & Class5.mailModule.EncodeTag(0, True) & " where ROWID=" & rowId, True)
                    newFont = New System.Drawing.Font(picCal.Font, FontStyle.Strikeout)
                    sender.forecolor = System.Drawing.Color.Gray
                End If
                sender.font = newFont
            Else
                ' Tasks are not styled here: an unchecked box resets Status to 0 and clears
                ' DateCompleted, while a checked one hands the row id to method_226 through
                ' int_12.
                If Not CType(sender.checked, Boolean) Then
                    Class5.dbtask_0.Execute("update main set Status=0,DateCompleted='' where ROWID=" & rowId, True)
                Else
                    int_12 = rowId
                    method_226()
                End If
                ' The column order must match the indices method_314 reads (0 ROWID, 1 Body, 3
                ' End, 5 Status, 7 Importance, 8 Style, 9 Subject); the fields come back joined by
                ' Chr(1).
                queryResult = Class5.dbtask_0.Query("select ROWID,Body,Start,End,DateCompleted,Status,Type,Importance,Style,Subject from main where ROWID=" & rowId)
                method_314(Split(queryResult, Chr(1)), sender)

            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a task checkbox from an already split row, where row(5) = 2 marks it done and row(10)
    ''' is a completion percentage.
    ''' </summary>
    Private Sub method_313(ByRef row As Object, ByVal xPos As Short, ByRef yPos As Integer, ByVal itemWidth As Short)
        Dim taskBox As New System.Windows.Forms.CheckBox
        SubAddControls(taskBox)
        font_0 = picCal.Font
        Dim caption As String = Class5.smethod_64(CType(row(9), String), row(1))
        Dim isDone As Boolean = (row(5) = 2)
        Dim dueDate As Date
        Dim details As String = ""
        ' An unfinished task with a percentage from 1 to 99 shows it, e.g. row(10) = 40 with an
        ' end date gives a caption like "Subject (40%, 3/5/2024)"; a done task or one at 100 is
        ' struck out and shows no percentage.
        If Not (isDone Or (row(10) = 100)) Then
            If row(10) > 0 Then
                details = row(10) & "%"
            End If
        Else
            font_0 = Support.FontChangeStrikeout(font_0, True)
        End If
        dueDate = Class5.ParseDate(CType(row(3), String))
        ' The default Date value means the row has no end date; only a real date is appended, and
        ' it turns the caption bold when it is before today and the task is not done.
        If dueDate <> #12:00:00 AM# Then
            If details <> "" Then
                details = details & ", "
            End If
            details = details & dueDate.ToShortDateString
            If (dueDate < Today) And Not (row(5) = 2) Then
                font_0 = Support.FontChangeBold(font_0, True)
            End If
        End If
        If details <> "" Then
            caption = caption & " (" & details & ")"
        End If
        ' Text is measured wrapped to the box width minus int_23, kept to at least one line, then
        ' cut to whole lines with 3 extra pixels each: font height 13 and a measured 30 give 30 \
        ' 13 = 2 lines, so 2 * 16 = 32.
        Me.int_7 = CInt(Me.graphics_0.MeasureString(caption, Me.font_0, itemWidth - int_23).Height)
        If Me.int_7 < Me.font_0.Height Then
            Me.int_7 = Me.font_0.Height
        End If
        Me.int_7 = (Me.int_7 \ Me.font_0.Height) * (Me.font_0.Height + 3)
        ' AutoSize is switched on just long enough to read the natural height, then off again so
        ' SetBounds below controls the size.
        If Me.int_11 = 0 Then
            taskBox.AutoSize = True
            taskBox.Text = " "
            Me.int_11 = taskBox.Height
            taskBox.AutoSize = False
        End If
        If Me.int_7 < Me.int_11 Then
            Me.int_7 = Me.int_11
        End If
        ' The "TC_" prefix is the tag OnCheckItemMouseClick treats as a task.
        taskBox.Tag = "TC_" & row(0)
        taskBox.Font = Me.font_0
        taskBox.SetBounds(CInt(xPos), (yPos + 5), (itemWidth - 5), Me.int_7)
        ' Both colors come from taskModule using row fields 8, 5 and 7.
        taskBox.ForeColor = Class5.taskModule.GetItemColor(row(8), row(5), row(7), row(5))
        taskBox.BackColor = Class5.taskModule.GetSubItemColor(row(8), row(5), row(7), row(5))
        ' Ampersands are doubled so the checkbox shows them literally instead of as mnemonic
        ' markers.
        taskBox.Text = Replace(caption, "&", "&&")
        If row(5) = 2 Then
            taskBox.CheckState = CheckState.Checked
        End If
        taskBox.Visible = True
        ' Each box sits 5 pixels below the incoming yPos, and yPos moves past its height plus
        ' another 5, so stacked items keep a gap between them.
        yPos = yPos + Me.int_7 + 5
    End Sub

    ''' <summary>
    ''' Restyles an existing task checkbox in place after its completion changed, using the same
    ''' caption, font and color rules as method_313 but with no percentage and without moving or
    ''' resizing the box.
    ''' </summary>
    Private Sub method_314(ByRef row As Object, ByVal taskBox As System.Windows.Forms.CheckBox)

        font_0 = picCal.Font

        Dim caption As String = Class5.smethod_64(CType(row(9), String), row(1))
        Dim dueDate As Date = Class5.ParseDate(CType(row(3), String))
        If dueDate <> #12:00:00 AM# Then
            caption = caption & " (" & dueDate.ToShortDateString & ")"
            If (dueDate < Today) And Not (row(5) = 2) Then
                font_0 = Support.FontChangeBold(font_0, True)
            End If
        End If
        If row(5) = 2 Then
            font_0 = Support.FontChangeStrikeout(font_0, True)
        End If

        Dim textSize As SizeF
        textSize = graphics_0.MeasureString(caption, font_0, taskBox.Width - int_23)
        int_7 = CInt(textSize.Height)

        If int_7 < font_0.Height Then
            int_7 = font_0.Height
        End If
        int_7 = (int_7 \ font_0.Height) * (font_0.Height + 3)

        With taskBox
            .Font = font_0
            .ForeColor = Class5.taskModule.GetItemColor(row(8), row(5), row(7), row(5))
            .BackColor = Class5.taskModule.GetSubItemColor(row(8), row(5), row(7), row(5))
            .Text = Replace(caption, "&", "&&")
            If row(5) = 2 Then .CheckState = CheckState.Checked
        End With
    End Sub

    ' These routines adds a ToDo-label for the calendar
    Private Sub method_315(ByVal contactRowId As Integer, ByVal xPos As Short, ByRef yPos As Integer, ByVal itemWidth As Short)
        ' Caption, status and date come from contactModule's current record rather than a lookup
        ' by contactRowId, which is used only for the "CT_" tag.
        Dim contactBox As New System.Windows.Forms.CheckBox
        SubAddControls(contactBox)
        font_0 = picCal.Font

        Dim caption As String = ResourceStrings.GetString(30110) & ": " & Class5.smethod_64(Class5.contactModule.GetRecordField(DBContact.ContactFields.FirstName), Class5.contactModule.GetRecordField(DBContact.ContactFields.LastName))
        Dim dueDate As Date
        Dim status As Integer

        status = Class5.contactModule.GetRecordField(DBContact.ContactFields.Status)
        ' The due date is the stored TaskDate moved forward by GetFlagDays(status) days, e.g. a
        ' TaskDate of the 10th with 3 flag days gives the 13th.
        dueDate = DateAdd(DateInterval.Day, Class5.mailModule.GetFlagDays(status), Class5.contactModule.GetRecordField(DBContact.ContactFields.TaskDate))
        If dueDate <> #12:00:00 AM# Then
            caption = caption & " (" & dueDate.ToShortDateString & ")"
            ' Status bit 2 marks a finished follow-up: it blocks the overdue bold and makes the
            ' box struck out, checked and gray.
            If (dueDate < Today) And ((status And 2) = 0) Then
                font_0 = Support.FontChangeBold(font_0, True)
            End If
        End If
        If (status And 2) > 0 Then
            font_0 = Support.FontChangeStrikeout(font_0, True)
        End If

        Dim textSize As SizeF
        textSize = graphics_0.MeasureString(caption, font_0, itemWidth - int_23)
        int_7 = CInt(textSize.Height)
        If int_7 < font_0.Height Then
            int_7 = font_0.Height
        End If
        int_7 = (int_7 \ font_0.Height) * (font_0.Height + 3)
        With contactBox
            .Tag = "CT_" & contactRowId
            .Font = font_0
            ' Unlike task boxes, the height here has no int_11 minimum.
            .SetBounds(xPos, yPos + 5, itemWidth - 5, int_7)
            .Text = Replace(caption, "&", "&&")
            If (status And 2) > 0 Then
                .CheckState = CheckState.Checked
                .ForeColor = System.Drawing.Color.Gray
            End If
            .Visible = True

        End With

        yPos = yPos + int_7 + 5
    End Sub

    ''' <summary>
    ''' Same layout as method_315, reading sender, status and TaskDate from mailModule's current
    ''' fields and tagging the box "M_" with mailRowId.
    ''' </summary>
    Private Sub method_316(ByVal mailRowId As Integer, ByVal xPos As Short, ByRef yPos As Integer, ByVal itemWidth As Short)
        Dim mailBox As New System.Windows.Forms.CheckBox
        SubAddControls(mailBox)
        font_0 = picCal.Font
        Dim caption As String = ResourceStrings.GetString(10414) & ": " & Class5.mailModule.GetFieldByCol(DBMail.EMailFields.Sender)
        Dim dueDate As Date
        Dim status As Integer
        status = Class5.mailModule.GetFieldByCol(DBMail.EMailFields.Status)
        dueDate = DateAdd(DateInterval.Day, Class5.mailModule.GetFlagDays(status), Class5.mailModule.GetFieldByCol(DBMail.EMailFields.TaskDate))
        If dueDate <> #12:00:00 AM# Then
            caption = caption & " (" & dueDate.ToShortDateString & ")"
            If (dueDate < Today) And ((status And 2) = 0) Then
                font_0 = Support.FontChangeBold(font_0, True)
            End If
        End If
        If (status And 2) > 0 Then
            font_0 = Support.FontChangeStrikeout(font_0, True)
        End If

        Dim textSize As SizeF
        textSize = graphics_0.MeasureString(caption, font_0, itemWidth - int_23)
        int_7 = CInt(textSize.Height)
        If int_7 < font_0.Height Then
            int_7 = font_0.Height
        End If
        int_7 = (int_7 \ font_0.Height) * (font_0.Height + 3)
        With mailBox
            .Tag = "M_" & mailRowId
            .Font = font_0
            .SetBounds(xPos, yPos + 5, itemWidth - 5, int_7)
            .Text = Replace(caption, "&", "&&")
            If (status And 2) > 0 Then
                .CheckState = CheckState.Checked
                .ForeColor = System.Drawing.Color.Gray
            End If
            .Visible = True

        End With

        yPos = yPos + int_7 + 5
    End Sub

    ' This subroutine adds a header to the calendar
    Private Sub method_317(ByVal headerText As String, ByVal location As Point)
        ' The label sizes itself to the text and takes its color from the ribbon renderer so it
        ' matches the current theme.
        Dim headerLabel As New System.Windows.Forms.Label
        headerLabel.Text = headerText
        headerLabel.Font = Me.picCal.Font
        headerLabel.ForeColor = Me.RibbonManager_0.Renderer.ColorTable.RibbonText
        headerLabel.AutoSize = True
        headerLabel.Left = location.X
        headerLabel.Top = location.Y
        Me.picCal.Controls.Add(headerLabel)
    End Sub

    ''' <summary>
    ''' Draws only straight lines as 1-pixel labels: equal x values give a vertical line of height
    ''' y2 - y1, otherwise a horizontal line of width x2 - x1 at y1, and y2 is ignored.
    ''' </summary>
    Private Sub method_318(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)
        ' This routine adds a Line-Label directly inside the calendar-picturebox
        Dim lineLabel As New System.Windows.Forms.Label

        lineLabel.Left = x1
        lineLabel.Top = y1
        If x1 = x2 Then
            lineLabel.Height = y2 - y1
            lineLabel.Width = 1
        Else
            lineLabel.Height = 1
            lineLabel.Width = x2 - x1
        End If
        lineLabel.BackColor = RibbonManager_0.Renderer.ColorTable.RibbonText
        Me.picCal.Controls.Add(lineLabel)
    End Sub

    ''' <summary>
    ''' Subtracted from each item width before measuring text, so captions wrap in a narrower area
    ''' than the checkbox itself.
    ''' </summary>
    Private Const int_23 As Integer = 21
#End Region
End Class
End Namespace
