Imports System.Globalization
Imports System.Text.RegularExpressions

Namespace WinPIM15
    ''' <summary>
    ''' The spam filter of received mail. Settings (section Mail): Spam, the level (0 off; 1 the
    ''' blocked senders only; 2 and 3 also the word statistics, 3 more strictly; 4 every sender
    ''' that is not trusted; default 2), ContactsIsWhite and SentIsWhite (default 1: the addresses
    ''' of the contacts, and those mail was sent to, are trusted). Record 4 of the options table
    ''' (Common.InfoDB) holds the trusted senders (field 1) and the blocked ones (field 2) as
    ''' ",entry,entry,": an address, or a domain that the address ends in. A trusted sender is
    ''' never junk. The word statistics are Bayes.dat of the data folder (table Main: Token, RATE
    ''' the chance that a mail with the word is junk); when it is empty (as the spam options make
    ''' it anew), they are learned from the mails kept: those in the Junk folder are junk, those
    ''' in other folders but Deleted are not.
    ''' </summary>
    Partial Public Class DBMail

        ''' <summary>True when a received mail from sender (its From), with text (sender, subject, body ...), is junk.</summary>
        Public Function IsJunkMail(ByVal sender As String, ByVal text As String) As Boolean
            Dim level As Integer = CInt(Val(Common.UserSetting("Mail", "Spam", "2")))
            If level <= 0 Then Return False
            Dim address As String = LCase(GetSenderInfo(If(sender, ""), 1, ";"))
            Dim lists() As String = Split(Common.objCommon.InfoDB.Query("select WhiteList,BlackList from main where ROWID=4") & ChrW(1), ChrW(1))
            If InList(address, lists(0)) Then Return False
            If Val(Common.UserSetting("Mail", "ContactsIsWhite", "1")) <> 0 AndAlso
                SafeValue("select count(*) from folderusers.main where length(DeletedTime)=0 and (lower(EmailAddress)=@p0 or lower(Email2Address)=@p0)", address) > 0 Then Return False
            If Val(Common.UserSetting("Mail", "SentIsWhite", "1")) <> 0 AndAlso
                SafeValue("select count(*) from main where Parent=@p0 and instr(lower(MailTo),@p1)>0", GetMailFolderPointer(MailFolder.Sent), address) > 0 Then Return False
            If InList(address, lists(1)) Or level >= 4 Then Return True
            If level = 1 Then Return False
            Using bayes As New BayesFile(DataFolder & "Bayes.dat")
                If bayes.IsEmpty Then bayes.Learn(Me)
                Return bayes.JunkChance(If(text, "")) > If(level = 2, 0.9, 0.6)
            End Using
        End Function

        ''' <summary>An address is in a list of addresses and domains.</summary>
        Private Shared Function InList(ByVal address As String, ByVal list As String) As Boolean
            If address = "" Then Return False
            For Each entry As String In LCase(list).Split(","c)
                entry = entry.Trim()
                If entry = "" Then Continue For
                If address = entry OrElse address.EndsWith("@" & entry.TrimStart("@"c)) OrElse address.EndsWith("." & entry.TrimStart("@"c)) Then Return True
            Next
            Return False
        End Function

        Private Function SafeValue(ByVal sql As String, ByVal ParamArray args() As Object) As Double
            Try
                Return Val(QueryValue(sql, args))
            Catch
                Return 0
            End Try
        End Function

        ''' <summary>The words of a text that the statistics count (letters and digits, 3 to 30 long, lower case).</summary>
        Private Shared Function Tokens(ByVal text As String) As HashSet(Of String)
            Dim result As New HashSet(Of String)
            For Each m As Match In Regex.Matches(text, "[\w'$-]{3,30}")
                result.Add(m.Value.ToLowerInvariant())
            Next
            Return result
        End Function

        ''' <summary>Bayes.dat: the junk chance of each word.</summary>
        Private Class BayesFile
            Inherits DBDirect

            Public Sub New(ByVal path As String)
                OpenDB(path)
                Execute("CREATE TABLE IF NOT EXISTS Main (ROWID INTEGER PRIMARY KEY, Token TEXT, RATE TEXT)")
                Execute("create index IF NOT EXISTS idxT1 on Main(Token)")
            End Sub

            Public ReadOnly Property IsEmpty As Boolean
                Get
                    Return Query("select count(*) from Main") = "0"
                End Get
            End Property

            ''' <summary>Counts in how many junk and other mails each word is; its chance weighs the other mails twice.</summary>
            Public Sub Learn(ByVal mails As DBMail)
                Dim junk As String = CStr(mails.GetMailFolderPointer(MailFolder.Junk)), deleted As String = CStr(mails.GetMailFolderPointer(MailFolder.Deleted))
                Dim counts As New Dictionary(Of String, Integer())
                Dim total(1) As Integer
                For Each row As String In Split(mails.Query("select ROWID,Parent,MailFrom,Subject from main where Type<>9 and length(DeletedTime)=0"), ChrW(0))
                    Dim f() As String = Split(row, ChrW(1))
                    If f.Length < 4 OrElse f(1) = deleted Then Continue For
                    Dim kind As Integer = If(f(1) = junk, 1, 0)
                    total(kind) += 1
                    For Each word As String In Tokens(f(2) & " " & f(3) & " " & mails.QueryBody("select BodyText from main where ROWID=" & CInt(Val(f(0)))))
                        If Not counts.ContainsKey(word) Then counts(word) = New Integer(1) {}
                        counts(word)(kind) += 1
                    Next
                Next
                If total(0) = 0 Or total(1) = 0 Then Return
                BeginTransaction("learn")
                For Each word As KeyValuePair(Of String, Integer()) In counts
                    Dim good As Double = Math.Min(1, 2 * word.Value(0) / total(0)), bad As Double = Math.Min(1, word.Value(1) / total(1))
                    Dim rate As Double = Math.Max(0.01, Math.Min(0.99, bad / (good + bad)))
                    ExecuteParams("insert into Main (Token,RATE) values (@p0,@p1)", word.Key, rate.ToString(CultureInfo.InvariantCulture))
                Next
                Commit("learn")
            End Sub

            ''' <summary>The chance that a text is junk, from its 15 words whose chance is farthest from one half (0.5 for none known).</summary>
            Public Function JunkChance(ByVal text As String) As Double
                Dim rates As New List(Of Double)
                For Each word As String In Tokens(text)
                    Dim rate As String = QueryValue("select RATE from Main where Token=@p0", word)
                    If rate <> "" Then rates.Add(Double.Parse(rate, CultureInfo.InvariantCulture))
                Next
                rates.Sort(Function(a, b) Math.Abs(b - 0.5).CompareTo(Math.Abs(a - 0.5)))
                Dim yes As Double = 1, no As Double = 1
                For Each rate As Double In rates.Take(15)
                    yes *= rate
                    no *= 1 - rate
                Next
                Return yes / (yes + no)
            End Function
        End Class
    End Class
End Namespace
