Namespace WinPIM15
    ''' <summary>
    ''' The mail rules of the user (the object the program holds as oMailRules), as the rules
    ''' dialog (frmRule) stores them in the user's settings: Mail\Rule&lt;n&gt; is the name, then
    ''' "code,value" for each condition and action, all tab-separated; a removed rule is "//".
    ''' Conditions, all of which must hold (a code is the mail column, as EMailFields numbers it):
    ''' 1 the sender, 5 the subject, 2 the recipients, 3 the copy recipients contain the value
    ''' (case aside); 11 the mail is larger than the value in KB; 8 the mail has attachments. Actions: move and copy (the value is the UID of the target folder: one of the
    ''' user's, or the drafts, deleted or spam folder), forward (to the address of the value, by a
    ''' mail put in the outbox).
    ''' </summary>
    Public Class MailRules

        ''' <summary>Applies rules (one number, or a comma list) to the mails of a folder (its ROWID), one rule after the other.</summary>
        Public Sub doRuleProcess(ByVal folder As Object, ByVal rules As Object)
            Dim db As DBMail = CType(DBDirect.Opened(GetType(DBMail)), DBMail)
            Dim folderId As Integer = CInt(Val(folder))
            For Each number As String In Split(CStr(rules), ",")
                Dim rule() As String = Split(Common.UserSetting("Mail", "Rule" & Trim(number), ""), vbTab)
                If UBound(rule) <= 1 Then Continue For
                For Each id As String In Split(db.Query("select ROWID from main where Type<>9 and length(DeletedTime)=0 and Parent=" & folderId), ChrW(0))
                    If id <> "" AndAlso Matches(db, CInt(id), rule) Then Apply(db, CInt(id), folderId, rule)
                Next
            Next
        End Sub

        ''' <summary>True when the mail meets every condition of the rule.</summary>
        Private Shared Function Matches(ByVal db As DBMail, ByVal id As Integer, ByVal rule() As String) As Boolean
            db.SetPointer(id)
            For i As Integer = 1 To UBound(rule)
                Dim code As String = Split(rule(i), ",")(0)
                Dim value As String = Mid(rule(i), Len(code) + 2)
                If Not IsNumeric(code) Then Continue For
                Dim field As DBMail.EMailFields = CType(CInt(code), DBMail.EMailFields)
                Select Case field
                    Case DBMail.EMailFields.efSize
                        If CDbl(db.GetField(field)) <= Val(value) * 1024 Then Return False
                    Case DBMail.EMailFields.Attachments
                        If CStr(db.GetField(field)) = "" Then Return False
                    Case Else
                        If InStr(CStr(db.GetField(field)), value, CompareMethod.Text) = 0 Then Return False
                End Select
            Next
            Return True
        End Function

        ''' <summary>Takes the actions of the rule on the mail, in their order.</summary>
        Private Shared Sub Apply(ByVal db As DBMail, ByVal id As Integer, ByVal folderId As Integer, ByVal rule() As String)
            For i As Integer = 1 To UBound(rule)
                Dim code As String = Split(rule(i), ",")(0)
                Dim value As String = Mid(rule(i), Len(code) + 2)
                db.SetPointer(id)
                Select Case code
                    Case "move"
                        Dim target As Integer = FolderOf(db, value)
                        If target > 0 And target <> folderId Then db.Move(CStr(id), target)
                    Case "copy"
                        Dim target As Integer = FolderOf(db, value)
                        If target = 0 Then Continue For
                        db.Parent = target
                        db.SetField(DBMail.EMailFields.mail_UniqueID, "")
                        db.AddMail("", db.GetBody(id))
                    Case "forward"
                        Dim message As String = db.MessageOf(id)
                        Using w As New MailWindow(db, 0, True) With {.Original = id, .OriginalFlag = 2}
                            w.Value(DBMail.EMailFields.Subject) = "Fw: " & CStr(db.GetField(DBMail.EMailFields.Subject))
                            w.Value(DBMail.EMailFields.mail_To) = value
                            w.Body.Text = DBMail.MessageText(message)
                            w.AddAttachments(db.SaveParts(message))
                            w.Send()
                        End Using
                End Select
            Next
        End Sub

        ''' <summary>The ROWID of the mail folder with this UID (0 when there is none).</summary>
        Private Shared Function FolderOf(ByVal db As DBMail, ByVal uid As String) As Integer
            For Each row As String In Split(db.Query("select ROWID,UID from main where Type=9 and length(DeletedTime)=0"), ChrW(0))
                Dim fields() As String = Split(row, ChrW(1))
                If UBound(fields) = 1 AndAlso uid <> "" AndAlso fields(1) = uid Then Return CInt(fields(0))
            Next
            Return 0
        End Function
    End Class
End Namespace
