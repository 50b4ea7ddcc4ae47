Imports System.IO
Imports System.Text
Imports WinPIM15
Imports Xunit

''' <summary>The mail rules (frmRule's stored rules) applied to a mail folder, as the mail ribbon's rule menu does.</summary>
Public Class MailRulesEngineTests
    Implements IDisposable

    ''' <summary>
    ''' Each test instance gets its own temp data folder with a unique name, so tests never share
    ''' databases; the trailing slash matters because file names are appended to it by plain
    ''' concatenation.
    ''' </summary>
    Private ReadOnly folder As String = Path.Combine(Path.GetTempPath(), "wpr" & Guid.NewGuid().ToString("N")) & "/"
    Private ReadOnly contacts As New DBContact
    Private ReadOnly mails As New DBMail
    ''' <summary>
    ''' Row id of the inbox folder, read once after the mail index opens; Receive files every mail
    ''' under it.
    ''' </summary>
    Private ReadOnly inbox As Integer

    ''' <summary>
    ''' Order matters: the user must exist before the contacts database can log in, the account
    ''' settings go into that user's settings file, and the mail index opens last so the inbox
    ''' pointer can be read from it.
    ''' </summary>
    Public Sub New()
        Dim users As New DBDirect
        users.DataFolder = folder
        users.CreateUser("Ann", 1287, "pw", False, "")
        users.CloseDB()
        contacts.OpenDB(folder & "contacts.wpx")
        contacts.Login("Ann", "pw", "")
        Setting("MailAccount1", "Mail", "ann@here.example")
        Setting("MailAccount1", "From", "Ann")
        mails.OpenDB(folder & "mail_index.wpx")
        inbox = mails.GetMailFolderPointer(DBMail.MailFolder.Inbox)
    End Sub

    ''' <summary>
    ''' Databases are closed before the folder is deleted so no open file blocks the delete; a
    ''' failed delete is swallowed so cleanup cannot fail a test.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        mails.CloseDB()
        contacts.CloseDB()
        Try
            Directory.Delete(folder, True)
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Writes into the per-user INI file, whose name carries the user name given to CreateUser.
    ''' </summary>
    Private Sub Setting(ByVal section As String, ByVal key As String, ByVal value As String)
        Common.SaveSettingEx(folder & "setting10_Ann.INI", section, key, value)
    End Sub

    ' A received mail in the inbox, its fields read from the message; returns its ROWID.
    Private Function Receive(ByVal from As String, ByVal cc As String, ByVal subject As String, Optional ByVal text As String = "hello", Optional ByVal attachment As String = "") As Integer
        ' The Cc header is written even when empty; with an attachment the body becomes a two-part
        ' multipart/mixed message with boundary b, the plain text first and then a small base64
        ' part named after the attachment.
        Dim message As String = "From: " & from & vbCrLf & "To: ann@here.example" & vbCrLf & "Cc: " & cc & vbCrLf & "Subject: " & subject & vbCrLf
        If attachment = "" Then
            message &= vbCrLf & text
        Else
            message &= "Content-Type: multipart/mixed; boundary=""b""" & vbCrLf & vbCrLf & "--b" & vbCrLf & "Content-Type: text/plain" & vbCrLf & vbCrLf & text & vbCrLf &
                "--b" & vbCrLf & "Content-Type: application/octet-stream; name=""" & attachment & """" & vbCrLf & "Content-Transfer-Encoding: base64" & vbCrLf & vbCrLf & "QUJD" & vbCrLf & "--b--" & vbCrLf
        End If
        Dim body() As Byte = Encoding.UTF8.GetBytes(message)
        Dim uidl As String = ""
        ' The group is set before NewMail so the new record lands in the inbox; ImportMailBody
        ' fills the record's fields from the headers, then AddMail stores it under a fresh uidl so
        ' no two test mails collide.
        mails.Group = inbox
        mails.NewMail()
        mails.ImportMailBody(body, False, uidl)
        Return mails.AddMail("uidl" & Guid.NewGuid().ToString("N"), body)
    End Function

    ''' <summary>
    ''' Parent is the row id of the folder holding the mail, so comparing it with folder ids shows
    ''' where a rule moved it.
    ''' </summary>
    Private Function ParentOf(ByVal id As Integer) As Integer
        Return CInt(mails.Query("select Parent from main where ROWID=" & id))
    End Function

    ''' <summary>
    ''' Rules name their target folder by this UID rather than by row id.
    ''' </summary>
    Private Function UidOf(ByVal folderId As Integer) As String
        Return mails.Query("select UID from main where ROWID=" & folderId)
    End Function

    <Fact>
    Public Sub ARuleMovesTheMailsMeetingAllItsConditionsAndNoOthers()
        ' Group2Pointer yields the row id of a folder named Deals, used both as the rule target
        ' and in the asserts.
        Dim deals As Integer = mails.Group2Pointer("Deals")
        ' Only offer meets both Rule1 conditions: its sender domain differs just in case and its
        ' 3000-character body passes the 2 KB size, while small has the sender but is short and
        ' other is large but from another sender.
        Dim offer As Integer = Receive("Shop <news@DEALS.example>", "", "Big offer", New String("x"c, 3000))
        Dim small As Integer = Receive("Shop <news@deals.example>", "", "Small offer")
        Dim other As Integer = Receive("Bob <bob@work.example>", "", "Big offer", New String("x"c, 3000))
        Dim withFile As Integer = Receive("Bob <bob@work.example>", "team@here.example", "Report", "see file", "report.pdf")
        Dim noFile As Integer = Receive("Bob <bob@work.example>", "team@here.example", "Report")
        ' Sender contains (case aside) and larger than 2 KB; copy recipients contain and has attachments; a subject.
        Setting("Mail", "Rule1", "Deals" & vbTab & "1,deals.example" & vbTab & "11,2" & vbTab & "move," & UidOf(deals))
        ' Each rule is its name, then tab-separated code,value conditions, then action,argument;
        ' here the upper-case TEAM@ must still match the lower-case Cc, and code 8 takes an empty
        ' value, so only withFile qualifies and noFile stays.
        Setting("Mail", "Rule2", "Files" & vbTab & "3,TEAM@" & vbTab & "8," & vbTab & "move," & UidOf(deals))
        ' Rule 3 matches the subject of small, but it is only ever run on the deals folder, where
        ' that mail is not.
        Setting("Mail", "Rule3", "Small" & vbTab & "5,small" & vbTab & "move," & UidOf(deals))

        ' Records the action code of each DBChange event raised while the rules run.
        Dim changes As New List(Of Short)
        AddHandler mails.DBChange, Sub(action, ids, flag) changes.Add(action)
        Dim rules As New MailRules
        ' The second argument picks which stored rules run; here only the first.
        rules.doRuleProcess(inbox, "1")
        Assert.Equal({deals, inbox, inbox, inbox, inbox}, {ParentOf(offer), ParentOf(small), ParentOf(other), ParentOf(withFile), ParentOf(noFile)})
        ' Moving one mail raises exactly one change event, with action 4.
        Assert.Equal({4S}, changes.ToArray())
        rules.doRuleProcess(inbox, "2")
        Assert.Equal({inbox, deals, inbox}, {ParentOf(other), ParentOf(withFile), ParentOf(noFile)})
        ' Another folder's mails are not touched.
        rules.doRuleProcess(deals, "3")
        Assert.Equal(inbox, ParentOf(small))
    End Sub

    <Fact>
    Public Sub ActionsDeleteCopyAndForwardAndTheAllEntryRunsTheListedRulesInTurn()
        Dim keep As Integer = mails.Group2Pointer("Keep")
        Dim deleted As Integer = mails.GetMailFolderPointer(DBMail.MailFolder.Deleted)
        Dim outbox As Integer = mails.GetMailFolderPointer(DBMail.MailFolder.Outbox)
        ' spam matches the first rule by subject, invoice the third by sender, and letter neither.
        Dim spam As Integer = Receive("x@pills.example", "", "cheap pills")
        Dim invoice As Integer = Receive("billing@shop.example", "", "Invoice 7", "amount due", "invoice.pdf")
        Dim letter As Integer = Receive("bob@work.example", "", "Lunch")
        ' Delete is the move to the deleted folder; copy keeps the mail; a removed rule ("//") is skipped.
        Setting("Mail", "Rule1", "Pills" & vbTab & "5,pills" & vbTab & "move," & UidOf(deleted))
        Setting("Mail", "Rule2", "//")
        ' A rule may hold several actions; for one matching mail both the copy into Keep and the
        ' forward are carried out.
        Setting("Mail", "Rule3", "Bills" & vbTab & "1,billing@" & vbTab & "copy," & UidOf(keep) & vbTab & "forward,acct@office.example")

        Dim rules As New MailRules
        ' The folder may be passed as a string, and the rule list is comma-separated numbers run
        ' in turn; listing the removed rule 2 does no harm.
        rules.doRuleProcess(CStr(inbox), "1,2,3")
        Assert.Equal({deleted, inbox, inbox}, {ParentOf(spam), ParentOf(invoice), ParentOf(letter)})
        ' Keep held nothing before, so the one row under it is the copy.
        Dim copy As String = mails.Query("select ROWID from main where Parent=" & keep)
        Assert.Equal("Invoice 7", mails.Query("select Subject from main where ROWID=" & copy))
        Assert.Equal(mails.GetBody(invoice), mails.GetBody(CInt(copy)))
        ' The copy gets its own UID, making it a separate mail that shares the original's body.
        Assert.NotEqual(mails.Query("select UID from main where ROWID=" & invoice), mails.Query("select UID from main where ROWID=" & copy))

        ' Query joins the fields with ChrW(1); the forward is queued in the outbox with the
        ' subject prefixed by "Fw: ", a sender built from the account's From and Mail settings,
        ' and the original's attachment name.
        Dim sent() As String = Split(mails.Query("select MailTo,Subject,MailFrom,Attachments from main where Parent=" & outbox), ChrW(1))
        Assert.Equal({"acct@office.example", "Fw: Invoice 7", "Ann <ann@here.example>", "invoice.pdf"}, sent)
        ' Forwarding also sets the bit with value 2 in the original mail's Status; masking with &2
        ' isolates that bit.
        Assert.Equal("2", mails.Query("select Status&2 from main where ROWID=" & invoice))
    End Sub
End Class
