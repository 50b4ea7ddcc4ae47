Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

    ' The module to open at start (Setting\DefaultView or the .wpx file of the command line).
    Private StartupView As Short

    ''' <summary>
    ''' The start before the main window shows: a command line for a copy already running on the
    ''' same data folder is handed to it; the language and the registered name are read and the
    ''' splash shows them; the data folder and user are chosen and opened through the login dialog;
    ''' an unregistered copy shows the evaluation form, and leaving it otherwise than with its
    ''' Continue button ends the program. False ends the program.
    ''' </summary>
    Private Function method_46() As Boolean
        If Command() <> "" AndAlso ForwardToRunningInstance() Then Return False

        ' The language folder of the system language (chs, cht, enu ...), else enu.
        Class5.LanguageCode = LCase(Globalization.CultureInfo.CurrentUICulture.ThreeLetterWindowsLanguageName)
        If Not Class5.FolderExists(Class5.string_29 & "Language\" & Class5.LanguageCode) Then Class5.LanguageCode = "enu"
        LoadRegisteredName()

        Dim splash As New frmFlash
        splash.Show()
        splash.Refresh()
        splash.Close()

        If Not DBLogin() Then Return False

        If Class5.string_0 = "" Then
            frmEvaluation.ShowDialog()
            Dim continued As Boolean = frmEvaluation.blnUserOperated
            frmEvaluation.Dispose()
            If Not continued Then Return False
        End If
        Return True
    End Function

    ''' <summary>
    ''' The main window after a login: the data files opened at login raise their events here, the
    ''' window (only at start, bReload False) and the ribbon take their saved state, the start module
    ''' opens and, at start, the command line is carried out and the check of the programs and
    ''' devices the functions need (BackgroundWorker_0) begins; from then on the main window is up
    ''' (Class5.bool_15) and its timer runs its checks.
    ''' </summary>
    Private Sub method_9(ByVal bReload As Boolean)
        DBAppointment_0 = Class5.dbappointment_0
        DBContact_0 = Class5.dbcontact_0
        DBTask_0 = Class5.dbtask_0
        DBNote_0 = Class5.dbnote_0
        DBMail_0 = Class5.dbmail_0

        If Not bReload Then
            ' Positions are stored in twips.
            Dim savedLeft As String = Class5.smethod_1("WinPIM", "Setting", "MainLeft", "")
            Dim savedTop As String = Class5.smethod_1("WinPIM", "Setting", "MainTop", "")
            If savedLeft <> "" And savedTop <> "" Then
                Me.StartPosition = FormStartPosition.Manual
                Me.Location = New Point(VB6.TwipsToPixelsX(Val(savedLeft)), VB6.TwipsToPixelsY(Val(savedTop)))
            End If
            If Val(Class5.smethod_1("WinPIM", "Setting", "WindowState", FormWindowState.Normal)) = FormWindowState.Maximized Then
                Me.WindowState = FormWindowState.Maximized
            End If
        End If
        RibMain.Minimized = CBool(Class5.smethod_1("WinPIM", "Setting", "RibbonMinimized", False))
        RibMain.ToolBarPosition = Val(Class5.smethod_1("WinPIM", "Setting", "RibbonToolBarPosition", RibMain.ToolBarPosition))
        ' The skin the user picked (Button_25).
        RibbonManager_0.Renderer.ColorScheme = Val(Class5.smethod_86("Setting", "ColorScheme", RibbonManager_0.Renderer.ColorScheme))
        ChangeColorScheme()

        ResetViews()
        UpdateTitle()
        If Not bReload Then HandleCommandLine()
        If Not bReload Then BackgroundWorker_0.RunWorkerAsync()
        Class5.bool_15 = True
    End Sub

    ''' <summary>
    ''' The program's own command line goes the way a second copy hands it on (txtMsg_TextChanged):
    ''' mailto: opens a new mail, a quoted .vcf, .ics or .eml file is opened, -find shows the find
    ''' window.
    ''' </summary>
    Private Sub HandleCommandLine()
        If LCase(Command()) Like "mailto:*" Then
            txtMsg.Text = "new" & vbTab & "6" & vbTab & Command()
        ElseIf Command() Like """*""" Then
            txtMsg.Text = "file" & vbTab & LCase(Mid$(Command(), 2, Len(Command()) - 2))
        ElseIf Command() = "-find" Then
            txtMsg.Text = "search"
        End If
    End Sub

    ''' <summary>
    ''' Closing asks to save an in-place edit, closes the other windows (one that refuses stops the
    ''' exit), minimizes instead when Setting\Close2Min is set, saves the window and module state,
    ''' checks the licence file against the registration (a mismatch removes the licence) and
    ''' counts the run of a copy without a licence.
    ''' </summary>
    Private Sub frmMain_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        Dim i As Short
        Dim k As Integer
        Dim tmpStr As String
        Dim temp() As Byte
        Dim startTime2 As Single

        ' Nothing was opened when the start ended before a login.
        If Class5.string_4 = "" Then Exit Sub

        ' Cancel aborts the exit; Yes saves first and cancels the exit if the save fails; No
        ' closes without saving.
        If RibbonChunk_4.Visible Then
            Select Case MsgBox(ResourceStrings.GetString(30404), MsgBoxStyle.YesNoCancel)
                Case MsgBoxResult.Cancel
                    e.Cancel = True
                    Exit Sub
                Case MsgBoxResult.Yes
                    Select Case Class5.CurrentView
                        Case 11
                            SaveBindChanges(Nothing, Nothing)
                        Case Else
                            If Class5.dbcontact_0.SaveBingChanges() = False Then
                                e.Cancel = True
                                Exit Sub
                            End If
                    End Select
            End Select
        End If

        ' From here on, errors are skipped and the next statement runs, so the remaining save
        ' steps still run even if one of them fails.
        On Error Resume Next
        Dim openForms(Application.OpenForms.Count - 1) As Form
        CType(Application.OpenForms, ICollection).CopyTo(openForms, 0)
        For Each f As Form In openForms
            ' The reading pane's item window sits in the main window and stays with it.
            If f.Name <> "frmMain" AndAlso f.TopLevel Then
                ' If the count is unchanged after Close, that form refused to close, so the whole
                ' exit is cancelled.
                Dim nCount As Integer = Application.OpenForms.Count
                f.Close()
                If nCount = Application.OpenForms.Count Then
                    e.Cancel = True
                    Exit Sub
                End If
            End If
        Next

        ' Minimize-on-close applies only to closes started by the user, so shutdown and other
        ' close reasons still exit.
        If Class5.smethod_86("Setting", "Close2Min", "0") = 1 And e.CloseReason = CloseReason.UserClosing Then
            e.Cancel = True
            Me.WindowState = FormWindowState.Minimized
            Exit Sub
        End If

        SavePanelSize()
        If Class5.string_0 <> "" Then
            ' Asc is negative for double-byte characters; those become four hex digits, e.g.
            ' -12080 becomes "D0D0", so the text is plain ASCII before it is encoded below.
            For k = 1 To Len(Class5.string_0)
                If Asc(Mid(Class5.string_0, k, 1)) >= 0 Then
                    tmpStr = tmpStr & Mid(Class5.string_0, k, 1)
                Else
                    tmpStr = tmpStr & Hex(CShort(Asc(Mid(Class5.string_0, k, 1))))
                End If
            Next k
            Class5.string_0 = tmpStr
        End If

        SaveAndCloseModules()
        If Me.WindowState <> FormWindowState.Minimized Then
            Class5.smethod_2("WinPIM", "Setting", "WindowState", Me.WindowState)
            If Me.WindowState = FormWindowState.Normal Then
                ' Positions are stored in twips, e.g. 100 px at 96 DPI is 1500 twips.
                Class5.smethod_2("WinPIM", "Setting", "MainLeft", VB6.PixelsToTwipsX(Me.Left))
                Class5.smethod_2("WinPIM", "Setting", "MainTop", VB6.PixelsToTwipsY(Me.Top))
            End If
        End If

        If Class5.string_0 <> "" Then
            ' Each output byte starts as the text byte XORed with resource byte st+i, then XORs
            ' further resource bytes until it lands in printable ASCII (32 to 126); temp is padded
            ' to indices 0..2000 so the walk can reach 2000.
            temp = My.Resources.GIF_71
            ReDim Preserve temp(2000)
            startTime2 = DateAndTime.Timer
            Dim en As Byte() = System.Text.Encoding.ASCII.GetBytes(Class5.string_0)
            Dim anotherbyte(UBound(en)) As Byte
            ' The start offset is the first byte plus the text length, e.g. "AB" gives 65 + 2 = 67.
            Dim st As Short = en(0) + Len(Class5.string_0)
            For i = 0 To UBound(en)
                For k = st + i To 2000
                    If k = st + i Then
                        anotherbyte(i) = temp(k) Xor en(i)
                    Else
                        anotherbyte(i) = temp(k) Xor anotherbyte(i)
                    End If
                    If anotherbyte(i) >= 32 And anotherbyte(i) <= 126 Then Exit For
                Next
                ' The inner loop ran past 2000 without a printable result, so the original byte is
                ' kept.
                If k = 2001 Then
                    anotherbyte(i) = en(i)
                End If
                ' Timer is in seconds, so after more than 3 seconds this sleeps 30 seconds and
                ' stops; any bytes not yet produced stay 0.
                If DateAndTime.Timer - startTime2 > 3 Then
                    Class5.Sleep(30000)
                    Exit For
                End If
            Next i
            Class5.string_0 = System.Text.Encoding.ASCII.GetString(anotherbyte)
        End If

        ' A mismatch deletes the licence file, blanks the stored name and clears the licence
        ' state; a missing licence file decodes to "", so any non-empty registration fails.
        If Class5.string_0 <> Decrypt(GetRegisterKey()) Then
            If Class5.FileExists(Class5.string_29 & "wpwlic.wp7") Then
                Kill(Class5.string_29 & "wpwlic.wp7")
            End If
            Class5.smethod_2("WinPIM", "Register6", "Name75", "")
            Class5.bool_19 = False
        End If

        ' Each close of a copy without a licence adds one to the stored B1Times count.
        If Class5.bool_19 = False Then
            IncrementRunCount()
        End If

        If txtMsg.Text <> "" Then Class5.smethod_2("WinPIM", "Setting", "Handle", "")
    End Sub

End Class
End Namespace
