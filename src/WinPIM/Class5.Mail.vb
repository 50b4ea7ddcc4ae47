Option Strict Off
Option Explicit On

Namespace WinPIM
    ' Contact actions the main window and the finder share: fax, mail to the selected contacts,
    ' the mail templates (mails kept in the templates folder of the mail file) and the mail-merge
    ' templates (Word .dot files in the data folder).
    Partial Friend Module Class5
        ''' <summary>Opens the fax dialog for a number of the current contact.</summary>
        Public Sub StartFax(ByVal number As String)
            Dim fax As New frmFax
            fax.txtNumber.Text = number
            fax.ShowDialog()
            fax.Dispose()
        End Sub

        ''' <summary>Writes a mail to the selected contacts that have an address: all in its To
        ''' list, or with bBcc in its Bcc list.</summary>
        Public Sub TempMailList(ByVal bBcc As Boolean)
            Dim list As String = SelectedMailList()
            If list = "" Then Return
            smethod_17(IIf(bBcc, "mailto:?bcc=" & Uri.EscapeDataString(list), list), 1)
        End Sub

        ''' <summary>Copies the addresses of the selected contacts ("Name &lt;address&gt;; ...").</summary>
        Public Sub CopyMailToClipboard()
            Dim list As String = SelectedMailList()
            If list <> "" Then Clipboard.SetText(list)
        End Sub

        ' The selected contacts of the finder when it is the active window, else of the main list.
        Private Function SelectedMailList() As String
            Dim view As ListView = gclass0_0
            If TypeOf Form.ActiveForm Is frmFinder Then view = CType(Form.ActiveForm, frmFinder).lvReport
            Dim list As String = ""
            If view Is Nothing Then Return ""
            For Each id As String In Split(GetSelectedIds(view), ",")
                If id = "" Then Continue For
                Dim contact As New WinPIM15.DBContact.Item(id)
                Dim address As String = contact.GetField(WinPIM15.DBContact.ContactFields.e_EMail1Address)
                If address <> "" Then AppendDelimited(list, contact.GetField(WinPIM15.DBContact.ContactFields.FullName) & " <" & address & ">", "; ", True)
            Next
            Return list
        End Function

        ''' <summary>Lists the mail templates in a menu, before its last item (new template); picking
        ''' one writes a mail from it to the current contact.</summary>
        Public Sub ModuleMenuLoad(ByVal menu As ToolStripMenuItem)
            Do While menu.DropDownItems.Count > 1
                menu.DropDownItems.RemoveAt(0)
            Loop
            For Each row As String In Split(dbmail_0.Query("select ROWID,Subject from main where Parent=" & dbmail_0.GetModuleGroup() & " and length(DeletedTime)=0 order by Subject"), vbNullChar)
                If row = "" Then Continue For
                Dim item As New ToolStripMenuItem(Split(row, Chr(1))(1)) With {.Tag = CInt(Split(row, Chr(1))(0))}
                AddHandler item.Click, AddressOf TemplateMail_Click
                menu.DropDownItems.Insert(menu.DropDownItems.Count - 1, item)
            Next
        End Sub

        Private Sub TemplateMail_Click(ByVal sender As Object, ByVal e As EventArgs)
            dbmail_0.NewWindow("mailto:" & Uri.EscapeDataString(dbcontact_0.MailName & " <" & dbcontact_0.GetField(WinPIM15.DBContact.ContactFields.e_EMail1Address) & ">"), sender.Tag)
        End Sub

        ''' <summary>Lists the mail-merge templates (*.dot of the data folder) in a menu; picking one
        ''' makes a new Word document from it. The menu is enabled when there is one.</summary>
        Public Sub ModuleMenuEnable(ByVal menu As ToolStripMenuItem)
            menu.DropDownItems.Clear()
            If FolderExists(DataFolder) Then
                For Each file As String In IO.Directory.GetFiles(DataFolder, "*.dot")
                    Dim item As New ToolStripMenuItem(IO.Path.GetFileNameWithoutExtension(file)) With {.Tag = file}
                    AddHandler item.Click, Sub(sender, e) TemplateWord(sender.Tag, False)
                    menu.DropDownItems.Add(item)
                Next
            End If
            menu.Enabled = menu.DropDownItems.Count > 0
        End Sub

        ''' <summary>A new document in Word, to be saved as a mail-merge template.</summary>
        Public Sub TemplateNew()
            TemplateWord("", False)
        End Sub

        ''' <summary>Opens a mail-merge template in Word.</summary>
        Public Sub TemplateOpen(ByVal file As String)
            TemplateWord(file, True)
        End Sub

        ' A visible Word with a document opened from file (open), made from the template file,
        ' or new (file "").
        Private Sub TemplateWord(ByVal file As String, ByVal open As Boolean)
            Try
                Dim word As Object = CreateObject("Word.Application")
                word.Visible = True
                If open Then
                    word.Documents.Open(file)
                ElseIf file = "" Then
                    word.Documents.Add()
                Else
                    word.Documents.Add(file)
                End If
            Catch ex As Exception
                MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            End Try
        End Sub
    End Module
End Namespace
