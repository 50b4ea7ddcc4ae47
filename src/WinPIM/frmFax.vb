' Collects a fax number, recipient name, subject, note, attachment and cover page, then hands them
' to WinFax or the Windows fax service through late-bound COM objects. On load the recipient name
' comes from the current contact, and the cover list is filled from the common cover page folder
' with the stored cover put back in the box. On close the cover text is stored again. cDlg is
' shared by both browse buttons, so each one clears FileName before showing it.
Imports WinPIM15

Namespace WinPIM
Partial Friend Class frmFax

    Private Sub cboCover_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboCover.TextChanged
        ' Mirrors the whole cover text into the tooltip, so a long path picked with the browse
        ' button can still be read in full.
        ToolTip1.SetToolTip(cboCover, cboCover.Text)
    End Sub

    Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
        Me.Close()
    End Sub

    Private Sub cmdCover_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCover.Click
        Dim lRet As Integer
        Dim strKey As String
        Dim strVal As String
        Dim strPath As String
        Dim strCoverName As String

        Dim strCoverDirExt As String

        lRet = &H80000001 ' HKEY_CURRENT_USER
        strKey = "Software\Microsoft\Windows\CurrentVersion\Explorer\Shell Folders"
        strVal = "Personal"
        ' Starts from the current user's Personal shell folder; if that value cannot be read,
        ' strPath stays unset and the dialog opens in its own default folder.
        If RegQueryString(lRet, strKey, strVal, strPath) Then
            ' Drops one trailing backslash, e.g. D:\Docs\ becomes D:\Docs, because the
            ' CoverPageDir value is appended directly.
            If Strings.Right(strPath, 1) <> "\" Then
            Else
                strPath = Strings.Left(strPath, Len(strPath) - 1)
            End If
            lRet = &H80000001 ' HKEY_CURRENT_USER
            strVal = "Software\Microsoft\Fax\Setup"
            strKey = "CoverPageDir"
            ' The cover subfolder is only added when CoverPageDir is found; otherwise the dialog
            ' opens in the Personal folder itself.
            If RegQueryString(lRet, strVal, strKey, strCoverDirExt) Then
                strPath = strPath & strCoverDirExt
            End If
        End If

        cDlg.Filter = "*.cov|*.cov"
        cDlg.InitialDirectory = strPath
        cDlg.FileName = ""

        If cDlg.ShowDialog = Windows.Forms.DialogResult.OK Then
            strCoverName = cDlg.FileName
            ' The chosen full path goes into the box, and SendFax passes that text as the cover
            ' page.
            cboCover.Text = strCoverName
        End If

    End Sub

    Private Sub cmdFile_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFile.Click
        ' InitialDirectory is not reset here, so after browsing for a cover this dialog opens in
        ' the cover folder.
        cDlg.Filter = "*.*|*.*"
        cDlg.FileName = ""

        If cDlg.ShowDialog <> Windows.Forms.DialogResult.OK Then Exit Sub
        txtFile.Text = cDlg.FileName

    End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        SendFax()
    End Sub

    ''' <summary>Hands the fax to the fax program chosen in the options (Program\FaxProgram):
    ''' WinFax, or the Windows fax service, which also takes the cover page and the note.</summary>
    Private Sub SendFax()
        Try
            ' WinFax is also used whenever a FaxComEx.FaxDocument cannot be created, whatever the
            ' option says.
            If Class5.smethod_86("Program", "FaxProgram", "") = "Symantec WinFax" OrElse Not Class5.CanCreateObject("FaxComEx.FaxDocument") Then
                Dim oWinFax As Object = CreateObject("WinFax.SDKSend")
                oWinFax.SetNumber(txtNumber.Text)
                oWinFax.SetTo(txtName.Text)
                oWinFax.SetSubject(txtSubject.Text)
                ' An empty file box sends the fax with no attachment.
                If txtFile.Text <> "" Then oWinFax.AddAttachmentFile(txtFile.Text)
                oWinFax.Send(0)
            Else
                Dim oFax As Object = CreateObject("FaxComEx.FaxDocument")
                oFax.Body = txtFile.Text
                ' With an empty subject, the document name falls back to what GetFileName returns
                ' for the attachment path.
                oFax.DocumentName = IIf(txtSubject.Text <> "", txtSubject.Text, GetFileName(txtFile.Text))
                oFax.CoverPage = cboCover.Text
                oFax.Subject = txtSubject.Text
                oFax.Note = txtNote.Text
                oFax.Recipients.Add(txtNumber.Text, txtName.Text)
                oFax.Submit("")
            End If
        Catch ex As Exception
            ' Any failure from either COM object is shown, and the form stays open with its
            ' entries for another try; only a send without an exception reaches Close.
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            Exit Sub
        End Try
        Me.Close()
    End Sub

    Private Sub frmFax_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        Me.Icon = Nothing
        Class5.common_0.ResourceLoadFormStrings(Me)
        cmdCover.Height = cboCover.Height
        cmdFile.Height = txtFile.Height
        ' The recipient name is built from two fields of Class5.dbcontact_0 each time the form
        ' opens.
        txtName.Text = Class5.contactModule.ComposeDisplayName(Class5.dbcontact_0.GetField(DBContact.ContactFields.cwztxm), Class5.dbcontact_0.GetField(DBContact.ContactFields.cwzt))
        GetCoverfilesByFileSystem()
    End Sub

    Private Sub GetCoverfilesByFileSystem()
        Dim strShellDir As String
        Dim strCoverDir As String
        Dim str() As String
        Dim i As Integer

        'HKEY_LOCAL_MACHINE\Software\Microsoft\Fax\Setup 
        'CoverPageDir:REG_EXPAND_SZ:%Personal%\Fax\Coverpages 
        'WinXP的默认安装: c:\Documents and Settings\All Users\Documents\Fax\Personal Coverpages

        ' there is no registry of fax, use file system instead.
        strShellDir = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        ' The folder name below is appended with no separator of its own, so it relies on
        ' strShellDir as it stands after this call.
        Class5.smethod_4(strShellDir)
        ' When this folder is missing, nothing is listed and the stored cover is not put back.
        If FolderExists(strShellDir & "Microsoft\Windows NT\MSFax\Common Coverpages") Then
            strCoverDir = strShellDir & "Microsoft\Windows NT\MSFax\Common Coverpages"

            str = System.IO.Directory.GetFiles(strCoverDir, "*.cov")
            If str.Length > 0 Then
                For i = 0 To str.Length - 1
                    cboCover.Items.Add(GetFileName(str(i)))
                Next
            End If
            ' Reads the Setting/FaxCover value, the same section and key that frmFax_FormClosed
            ' passes to smethod_87, after the list is filled.
            cboCover.Text = Class5.smethod_86("Setting", "FaxCover", "")
        End If

    End Sub

    Private Sub frmFax_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Runs on every close, including Cancel and a successful send, and stores whatever the
        ' cover box holds, even an empty string.
        Class5.smethod_87("Setting", "FaxCover", cboCover.Text)
    End Sub

End Class
End Namespace
