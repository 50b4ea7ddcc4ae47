' Prepares the print dialog's choices from installed printers and saved per-module settings, and
' picks which list view supplies the rows. InitializePrintOptions fills three combo boxes in turn:
' printers, a font summary and a page summary. Each settings key is suffixed with
' AppState.CurrentModule, so each module keeps its own font, paper and orientation. Building the
' page summary also writes paper size and orientation into Document.DefaultPageSettings, so
' Document must exist before it runs. GetActiveListView chooses the source list from the report
' mode and module.
Imports VB = Microsoft.VisualBasic
Imports System.Drawing.Printing

Namespace WinPIM
Partial Friend Class PrintForm
    Inherits System.Windows.Forms.Form

#Region "Windows 窗体设计器生成的代码 "
    Public PageTips As System.Windows.Forms.ToolTip
    Public WithEvents cboPage As System.Windows.Forms.ComboBox
    Public WithEvents cboFont As System.Windows.Forms.ComboBox
    Public WithEvents cboPrinter As System.Windows.Forms.ComboBox
    Friend WithEvents Document As System.Drawing.Printing.PrintDocument
    Friend WithEvents PageSetup As System.Windows.Forms.PageSetupDialog
    Friend WithEvents PreviewDialog As System.Windows.Forms.PrintPreviewDialog
    Friend WithEvents FontChooser As System.Windows.Forms.FontDialog
    Friend WithEvents EndDate As WinPIM16.DatePicker
    Friend WithEvents StartDate As WinPIM16.DatePicker
    Friend WithEvents CopiesGroup As System.Windows.Forms.GroupBox
    Friend WithEvents CopiesInput As System.Windows.Forms.NumericUpDown
    Public WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents EditModuleButton As System.Windows.Forms.Button
    Friend WithEvents SecondTab As System.Windows.Forms.TabPage
    Friend WithEvents FromInput As System.Windows.Forms.TextBox
    Friend WithEvents ItemsList As System.Windows.Forms.ListView
    Friend WithEvents ItemsColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents StartInput As System.Windows.Forms.NumericUpDown
    Public WithEvents _imgDemo_1 As System.Windows.Forms.PictureBox
    Public WithEvents cboFormat As System.Windows.Forms.ComboBox
    Public WithEvents _Label1_0 As System.Windows.Forms.Label
    Public WithEvents _Label1_1 As System.Windows.Forms.Label
    Public WithEvents _imgDemo_2 As System.Windows.Forms.PictureBox
    Public WithEvents Image1 As System.Windows.Forms.PictureBox
    Public WithEvents _Label1_4 As System.Windows.Forms.Label
    Friend WithEvents FirstTab As System.Windows.Forms.TabPage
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
#End Region

    ''' <summary>
    ''' A freshly constructed PrinterSettings reports the system default printer, so this holds that
    ''' name for matching against the installed list.
    ''' </summary>
    Dim _defaultPrinter As String

    Private Sub InitializePrintOptions()
        Dim settings As New System.Drawing.Printing.PrinterSettings
        Dim sPrn As String
        Dim bLand As Boolean

        '获取默认打印机 
        _defaultPrinter = settings.PrinterName

        '获取可用打印机
        cboPrinter.Items.Clear()
        For Each sPrn In System.Drawing.Printing.PrinterSettings.InstalledPrinters
            cboPrinter.Items.Add(sPrn)

            ' Only an exact name match selects an entry; if none matches, the list stays
            ' unselected after the Clear.
            If _defaultPrinter = sPrn Then
                cboPrinter.SelectedIndex = cboPrinter.Items.Count - 1
            End If
        Next sPrn
        subFormSmallLimit(Me, cboPrinter, 1)

        '获取字体
        cboFont.Items.Clear()
        ' Builds "name, size" from saved values, defaulting to the form's font and 11. Int
        ' truncates a fractional size, so a stored 10.5 shows as 10.
        cboFont.Items.Add(GetIni("Setting", "PrintFontName" & AppState.CurrentModule, Me.Font.Name) & ", " & Int(CDbl(GetIni("Setting", "PrintFontSiez" & AppState.CurrentModule, 11))))

        ' Index 0 is always the saved summary and index 1 this resource text, so code reading
        ' these lists can rely on that order.
        cboFont.Items.Add(ResourceStrings.GetText(20854))
        cboFont.SelectedIndex = 0

        ' The tooltip is set once from the initial text and is not refreshed here if the selection
        ' later changes.
        PageTips.SetToolTip(cboFont, cboFont.Text)
        subFormSmallLimit(Me, cboFont, 1)

        '获取页面大小
        cboPage.Items.Clear()

        ' Modules 4, 5 and 6 default to landscape, but only when no orientation has been saved for
        ' the module.
        Select Case AppState.CurrentModule
            Case 4, 5, 6
                bLand = True
        End Select
        ' FindPaperName also sets the document's paper size. If no size matches, it returns
        ' Nothing and the summary starts with ", ", leaving the paper size unchanged.
        sPrn = FindPaperName(CShort(GetIni("Setting", "PrintPage" & AppState.CurrentModule, 9))) & ", "

        ' The stored value is used directly as a Boolean test, falling back to bLand when the key
        ' is absent.
        If GetIni("Setting", "PrintLandscape" & AppState.CurrentModule, bLand) Then
            sPrn = sPrn & ResourceStrings.GetText(20855)
            ' Orientation is applied to the print document here, not just shown in the summary, so
            ' printing and preview use it.
            Document.DefaultPageSettings.Landscape = True
        Else
            sPrn = sPrn & ResourceStrings.GetText(20856)
            Document.DefaultPageSettings.Landscape = False
        End If
        cboPage.Items.Add(sPrn)
        cboPage.Items.Add(ResourceStrings.GetText(20854))
        cboPage.SelectedIndex = 0

        PageTips.SetToolTip(cboPage, cboPage.Text)
        subFormSmallLimit(Me, cboPage, 1)
    End Sub

    ''' <summary>
    ''' Scans the current printer's sizes by RawKind. The first match becomes the default page size
    ''' and its name is returned. With no match, the loop ends and the function returns Nothing.
    ''' </summary>
    Private Function FindPaperName(ByVal p_PaperSize As Integer) As String
        Dim pkSize As PaperSize
        For Each pkSize In Document.PrinterSettings.PaperSizes
            If pkSize.RawKind = p_PaperSize Then
                Document.DefaultPageSettings.PaperSize = pkSize
                FindPaperName = Document.DefaultPageSettings.PaperSize.PaperName
                Exit Function
            End If
        Next
    End Function

    ''' <summary>
    ''' Report mode takes precedence. Otherwise module 12 prints lvInfo and every other module
    ''' prints lvMail.
    ''' </summary>
    Private Function GetActiveListView() As SortableListView
        If AppState.ReportMode Then
            GetActiveListView = ReportViews.lvReport
        ElseIf AppState.CurrentModule <> 12 Then
            GetActiveListView = MainForm.lvMail
        Else
            GetActiveListView = MainForm.lvInfo
        End If
    End Function

End Class
End Namespace
