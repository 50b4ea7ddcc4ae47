' Fills the print dialog's printer, font and page combo boxes from the installed printers and from
' saved settings. Settings keys get short_118 appended, so each value of short_118 keeps its own
' font, paper and orientation. method_1 also sets the print document's default paper size as it
' looks up the paper name. method_2 chooses which list view supplies the rows to print.
Imports System.Windows.Forms
Imports System.Drawing.Printing
Namespace WinPIM
Partial Class frmPrint
    Inherits System.Windows.Forms.Form

    Public toolTip_0 As System.Windows.Forms.ToolTip
    Friend WithEvents PrintDocument_0 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PageSetupDialog_0 As System.Windows.Forms.PageSetupDialog
    Friend WithEvents PrintPreviewDialog1 As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents FontDialog_0 As System.Windows.Forms.FontDialog
    Public WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader_0 As System.Windows.Forms.ColumnHeader
    Public WithEvents _imgDemo_1 As System.Windows.Forms.PictureBox
    Public WithEvents cboFormat As System.Windows.Forms.ComboBox
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    Public WithEvents _imgDemo_2 As System.Windows.Forms.PictureBox
    Public WithEvents Image1 As System.Windows.Forms.PictureBox
    Public WithEvents _Label1_4 As System.Windows.Forms.Label
    Public WithEvents chkSubject As System.Windows.Forms.CheckBox
    Public WithEvents optAllFields As System.Windows.Forms.RadioButton
    Public WithEvents lstStyle As System.Windows.Forms.ListBox
    Public WithEvents chkIndex As System.Windows.Forms.CheckBox
    Public WithEvents _Label1_5 As System.Windows.Forms.Label
    Public WithEvents optList As System.Windows.Forms.RadioButton
    Public WithEvents _Label1_6 As System.Windows.Forms.Label
    Public WithEvents optPhone As System.Windows.Forms.RadioButton
    Public WithEvents txtRow As System.Windows.Forms.TextBox
    Public WithEvents txtCol As System.Windows.Forms.TextBox
    Public WithEvents chkGrid As System.Windows.Forms.CheckBox
    Public WithEvents chkEmpty As System.Windows.Forms.CheckBox
    Public WithEvents chkPage As System.Windows.Forms.CheckBox
    Public WithEvents tsTabStrip As System.Windows.Forms.TabControl
    Public WithEvents cmdFrom As System.Windows.Forms.Button
    Public WithEvents rtxtTmp As System.Windows.Forms.RichTextBox

    ''' <summary>
    ''' Must run after PrintDocument_0 exists, because method_1 and the orientation step write into
    ''' its DefaultPageSettings.
    ''' </summary>
    Private Sub method_0()
        Dim lstPrinter As System.Drawing.Printing.PrinterSettings
        Dim defaultPrinter As String = ""

        lstPrinter = New System.Drawing.Printing.PrinterSettings
        defaultPrinter = lstPrinter.PrinterName
        Me.cboPrinter.Items.Clear()
        ' The printer that a new PrinterSettings reports is the one selected, so a fresh dialog
        ' starts on the system default printer.
        For Each strValue As String In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            Me.cboPrinter.Items.Add(strValue)
            ' If the default printer name is not among the installed printers, no item is selected
            ' here.
            If defaultPrinter = strValue Then Me.cboPrinter.SelectedIndex = Me.cboPrinter.Items.Count - 1
        Next

        Class5.smethod_37(Me, cboPrinter, 1)

        Me.cboFont.Items.Clear()
        ' The saved size goes through CDbl and then Int, so a stored "10.5" shows as 10. Missing
        ' keys fall back to the form's font name and 11.
        Me.cboFont.Items.Add(smethod_86("Setting", "PrintFontName" & short_118, Me.Font.Name) & ", " & Int(CDbl(smethod_86("Setting", "PrintFontSiez" & short_118, "11"))))
        ' The second entry in both the font and page boxes is the same resource string, so the
        ' saved choice always stays at index 0.
        Me.cboFont.Items.Add(ResourceStrings.GetString(20854))
        Me.cboFont.SelectedIndex = 0
        Me.toolTip_0.SetToolTip(Me.cboFont, Me.cboFont.Text)

        Class5.smethod_37(Me, cboFont, 1)

        Me.cboPage.Items.Clear()

        Dim defaultLandscape As Boolean
        ' This default is used only when no orientation has been saved for this short_118.
        Select Case short_118
            Case 4, 5, 6
                defaultLandscape = True

            Case Else
                defaultLandscape = False
        End Select

        ' If no paper size on the current printer has the saved RawKind, method_1 returns Nothing
        ' and the entry starts with just ", ".
        Dim strTmp1 As String = method_1(CShort(smethod_86("Setting", "PrintPage" & short_118, "9"))) & ", " 'A4
        ' CStr of the Boolean default gives "True" or "False", which CBool reads back when no
        ' value is saved.
        If CBool(smethod_86("Setting", "PrintLandscape" & short_118, CStr(defaultLandscape))) Then
            strTmp1 += ResourceStrings.GetString(20855) '橫向
            Me.PrintDocument_0.DefaultPageSettings.Landscape = True
        Else
            strTmp1 += ResourceStrings.GetString(20856) '直向
            Me.PrintDocument_0.DefaultPageSettings.Landscape = False
        End If
        Me.cboPage.Items.Add(strTmp1)
        Me.cboPage.Items.Add(ResourceStrings.GetString(20854))
        Me.cboPage.SelectedIndex = 0
        Me.toolTip_0.SetToolTip(Me.cboPage, Me.cboPage.Text)

        Class5.smethod_37(Me, cboPage, 1)
    End Sub
    ''' <summary>
    ''' Returns the name of the first paper size whose RawKind matches, and makes that size the
    ''' document's default. If nothing matches, it returns Nothing and the default paper size stays
    ''' as it was.
    ''' </summary>
    Private Function method_1(ByVal paperKind As Integer) As String
        Dim ps As System.Drawing.Printing.PaperSize

        For Each ps In Me.PrintDocument_0.PrinterSettings.PaperSizes
            If ps.RawKind = paperKind Then
                Me.PrintDocument_0.DefaultPageSettings.PaperSize = ps
                method_1 = Me.PrintDocument_0.DefaultPageSettings.PaperSize.PaperName
                Exit For
            End If
        Next
    End Function


    ''' <summary>
    ''' ReportMode takes precedence over short_118. A set flag always picks the search window's report
    ''' list.
    ''' </summary>
    Private Function method_2() As SortableListView
        If ReportMode Then
            Return frmFinder.lvReport
        ElseIf short_118 = 12 Then
            Return frmMain.lvInfo
        Else
            Return frmMain.lvMail
        End If
    End Function


End Class
End Namespace
