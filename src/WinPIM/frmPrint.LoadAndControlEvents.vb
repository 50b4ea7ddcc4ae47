' Sets up and runs the print dialog's controls. The layout code in short_118 picks which options
' and style entries appear, and later style or tab changes map back into short_118 through
' method_32. Margins, paper, orientation and fonts are read and written through Class5.smethod_86
' and smethod_87. Letter formats are loaded from an XML file into cboFormat. Both printing and
' preview reset mCurrentPage and int_17 before PrintDocument_0 starts, and each page is then drawn
' by method_7.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports System.Globalization
Imports Microsoft.Win32

Namespace WinPIM
Partial Friend Class frmPrint
	Inherits System.Windows.Forms.Form

    Private Structure Struct5
        Dim dateTime_0 As Date
        Dim dateTime_1 As Date
        Dim string_0 As String
        Dim short_0 As Short
        Dim short_1 As Short
        Dim bool_0 As Boolean
        Dim short_2 As Short
        Dim short_3 As Short
    End Structure
    Private Structure Struct9
        Dim string_0 As String
        Dim string_1 As String
        Dim color_0 As System.Drawing.Color
    End Structure

    ''' <summary>
    ''' On OS major versions above 5 an extra extended window style bit is ORed into the base
    ''' parameters; on older versions the base parameters are returned unchanged.
    ''' </summary>
    Protected Overrides ReadOnly Property CreateParams() As System.Windows.Forms.CreateParams
        Get
            If Environment.OSVersion.Version.Major > 5 Then
                Dim formParams As System.Windows.Forms.CreateParams = MyBase.CreateParams
                formParams.ExStyle = formParams.ExStyle Or &H2000000
                Return formParams
            End If
            Return MyBase.CreateParams
        End Get
    End Property
	
	Private Sub cboFormat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboFormat.SelectedIndexChanged
		Dim formatItems As String
		Dim aryItemID As Object
		' method_20 is expected to return a comma-separated list, or an empty string for none. For
		' example "3,7,9" adds three rows, each checked. An empty result leaves the list cleared,
		' and the columns are still refitted.
		formatItems = method_20
		lstItems.Items.Clear()
		lstItems.Columns.Item(0).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
		If formatItems <> "" Then
            aryItemID = Split(formatItems, ",")
            Dim itemIndex, firstIndex As Short
            Dim lastIndex As Short
            firstIndex = 0
            lastIndex = UBound(aryItemID)
            For itemIndex = firstIndex To lastIndex
                lstItems.Items.Add(aryItemID(itemIndex))
                lstItems.Items(lstItems.Items.Count - 1).Checked = True
            Next itemIndex
        End If
		WinPIM.Class5.FitColumns(lstItems)
	End Sub

	Private Sub method_21()
		' Keeps the current printer's hard (unprintable) margins in float_1 and float_2, so this
		' must run again whenever the printer changes.
		float_1 = PrintDocument_0.DefaultPageSettings.HardMarginX
		float_2 = PrintDocument_0.DefaultPageSettings.HardMarginY
	End Sub

	Private Sub cboPage_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboPage.SelectedIndexChanged
		Dim oldMargins As Margins
		' Index 0 is ignored, so only the other entries open page setup. Setting the combo back to
		' 0 does not reopen the dialog.
		If cboPage.SelectedIndex = 0 Then Exit Sub

		' Reloads font_0 for the current layout before the page setup dialog is shown.
		method_28()

		' The margins are kept so that a cancelled dialog can restore them exactly.
		oldMargins = PrintDocument_0.DefaultPageSettings.Margins
		With PageSetupDialog_0
			.Document = PrintDocument_0
			If RegionInfo.CurrentRegion.IsMetric Then
				' On metric systems the margins are converted from hundredths of an inch to tenths
				' of a millimetre before the dialog shows them. For example, 59 hundredths becomes
				' about 150 tenths of a millimetre.
				PrintDocument_0.DefaultPageSettings.Margins = PrinterUnitConvert.Convert(PrintDocument_0.DefaultPageSettings.Margins, PrinterUnit.Display, PrinterUnit.TenthsOfAMillimeter)

			End If
		End With
        If PageSetupDialog_0.ShowDialog = System.Windows.Forms.DialogResult.OK Then
            ' Margins are saved only when the dialog is accepted. Paper kind and orientation below
            ' are saved in either case.
            WinPIM.Class5.smethod_87("Setting", "MarginsLeft", PrintDocument_0.DefaultPageSettings.Margins.Left)
            WinPIM.Class5.smethod_87("Setting", "MarginsTop", PrintDocument_0.DefaultPageSettings.Margins.Top)
            WinPIM.Class5.smethod_87("Setting", "MarginsRight", PrintDocument_0.DefaultPageSettings.Margins.Right)
            WinPIM.Class5.smethod_87("Setting", "MarginsBottom", PrintDocument_0.DefaultPageSettings.Margins.Bottom)
        Else
            PrintDocument_0.DefaultPageSettings.Margins = oldMargins
        End If
        ' Paper and orientation are stored per layout code. With short_118 = 4 the keys are
        ' "PrintPage4" and "PrintLandscape4".
        WinPIM.Class5.smethod_87("Setting", "PrintPage" & short_118, PrintDocument_0.DefaultPageSettings.PaperSize.RawKind)
        WinPIM.Class5.smethod_87("Setting", "PrintLandscape" & short_118, PrintDocument_0.DefaultPageSettings.Landscape)

        ' method_0 runs after the new page settings are in place, and method_33 then swaps the
        ' orientation preview image.
        Call method_0()
		method_33()
	End Sub

	Private Sub cboPrinter_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboPrinter.SelectedIndexChanged
		PrintDocument_0.PrinterSettings.PrinterName = cboPrinter.Text

		' The tooltip shows the full printer name, which may be too long for the combo to display.
		toolTip_0.SetToolTip(cboPrinter, cboPrinter.Text)
		method_21()

	End Sub

	Private Sub chkGrid_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkGrid.CheckStateChanged
		' This only applies to layouts 4, 5 and 6. Checking the box forces one row and one column
		' and locks both fields. Unchecking makes them editable again but keeps their current
		' values.
		If short_118 = 4 Or short_118 = 5 Or short_118 = 6 Then
            Select Case chkGrid.CheckState
                Case System.Windows.Forms.CheckState.Unchecked
                    txtRow.ReadOnly = False
                    txtCol.ReadOnly = False
                Case Else
                    txtRow.Text = 1
                    txtCol.Text = 1
                    txtRow.ReadOnly = True
                    txtCol.ReadOnly = True
            End Select
        End If
	End Sub
    ''' <summary>
    ''' Returns False after a warning when string_2 equals, ignoring case, the defined name of any
    ''' sorted field; otherwise it returns True. Each entry of GetSortedFields is a numeric field id
    ''' passed to FieldDefineName. Lowering string_2 changes only the local copy.
    ''' </summary>
    Private Function method_22(ByVal string_2 As String) As Boolean
        Dim sortedFields As String
        Dim StringSplit() As String = Nothing
        sortedFields = dbcontact_0.GetSortedFields(True, False, False, False)
        StringSplit = Split(sortedFields, ",")
        string_2 = string_2.ToLower()

        Dim fieldIndex, firstIndex As Integer
        Dim lastIndex As Integer
        firstIndex = 0
        lastIndex = UBound(StringSplit)
        For fieldIndex = firstIndex To lastIndex
            If dbcontact_0.FieldDefineName(CShort(StringSplit(fieldIndex))).ToLower() = string_2 Then GoTo ExitFunction
        Next fieldIndex
        Return True
ExitFunction:
        MsgBox(ResourceStrings.GetString(50135), 48)
        Return False
    End Function

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
	
	Private Sub method_23(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
        frmPrintModule.string_0 = cboFormat.Text
        frmPrintModule.ShowDialog()
        frmPrintModule.Dispose()
	End Sub

    Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
        ' Checks run in this order: a printer must be chosen, layout 11 must not be blocked, and
        ' the text boxes must pass validation.
        If method_24() = False Then
            Exit Sub
        End If

        If short_118 = 11 Then
            If IsPrintBlocked() Then Exit Sub
        End If

        If method_25() = False Then Exit Sub
        ' bool_0 is False on this print path and True on the preview path, so code shared by both
        ' can tell them apart.
        bool_0 = False
        ' Notes and mails print through the browser, as their preview does.
        If short_118 = 12 Or short_118 = 13 Then method_16(True) : Exit Sub
        ' Page counters restart at 1 so that every print job begins from the first page.
        mCurrentPage = 1
        int_17 = 1
        PrintDocument_0.Print()

    End Sub

    ''' <summary>
    ''' Fails with a warning when no printer name is selected. Both print and preview check this
    ''' first.
    ''' </summary>
    Private Function method_24() As Boolean
        If cboPrinter.Text = "" Then
            MsgBox(ResourceStrings.GetString(30137), 48)
            Return False
        End If
        Return True
    End Function

	''' <summary>
	''' Returns True only when every visible text box placed directly on the form passes validation.
	''' Controls inside containers are not visited. The function result stays False when it exits
	''' early.
	''' </summary>
	Private Function method_25() As Boolean
		Dim controlIndex As Short
		For controlIndex = 0 To Me.Controls.Count - 1
			If TypeOf Me.Controls.Item(controlIndex) Is System.Windows.Forms.TextBox Then
				' Late binding through CObj lets Tag, Locked and Text be resolved at runtime.
				With CObj(Me.Controls.Item(controlIndex))
					If .Visible Then
						' A Tag containing "Empty" marks a text box that must not be blank unless
						' it is locked. The warning moves focus to the first offending box.
						If .Tag Like "*Empty*" And Not .Locked AndAlso .Text = "" Then
                            MsgBox(ResourceStrings.GetString(20820), 64)
                            .Focus()
                            Exit Function

                        End If

						If .Tag Like "*Numeric*" And Not .Locked Then
							' Boxes tagged "Numeric" are checked by smethod_105, which reports its
							' own failure.
							If Not WinPIM.Class5.smethod_105(CType(Me.Controls.Item(controlIndex), System.Windows.Forms.TextBox)) Then Exit Function
						End If
					End If
				End With
			End If
		Next controlIndex
		method_25 = True


	End Function
	
    ''' <summary>
    ''' Opens the format tab, reloads the formats and selects the entry whose text equals string_2,
    ''' then always previews. If no entry matches, the selection left by method_27 is kept.
    ''' </summary>
    Public Sub method_26(ByVal string_2 As String)
        Dim itemIndex As Integer

        ' Changing the tab fires tsTabStrip_SelectedIndexChanged, which runs method_32 and may
        ' load the formats before method_27 reloads them here.
        If tsTabStrip.SelectedIndex <> 1 Then
            tsTabStrip.SelectedIndex = 1
        End If
        method_27()

        For itemIndex = 0 To cboFormat.Items.Count - 1
            If VB6.GetItemString(cboFormat, itemIndex) = string_2 Then GoTo lab_item
        Next itemIndex
        GoTo lab_preview
lab_item:
        cboFormat.SelectedIndex = itemIndex
lab_preview:
        Me.cmdPreView_Click(Nothing, Nothing)

    End Sub

	Private Sub cmdPreView_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdPreView.Click

        If method_24() = False Then
            Exit Sub
        End If

        ' Unlike cmdOK_Click, preview checks IsPrintBlocked for every layout, not just layout 11.
        If IsPrintBlocked() Then Exit Sub
        If method_25() = False Then Exit Sub

        Select Case short_118
            Case 12, 13
                ' Layouts 12 and 13 preview through method_16. All other layouts use
                ' PrintPreviewDialog1 bound to PrintDocument_0.
                method_16()
            Case Else
                bool_0 = True
                mCurrentPage = 1
                int_17 = 1
                PrintPreviewDialog1.Document = PrintDocument_0
                PrintPreviewDialog1.ShowDialog()
        End Select

    End Sub

	
    Private Sub frmPrint_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load


        ' Any failing line below is skipped and setup continues with the next line.
        On Error Resume Next
        common_0.ResourceLoadFormStrings(Me)

        If bool_15 Then
            frmMain.method_43()
        End If

        If short_118 > 3 Then
            ' Tab 2 is removed before tab 1 because removing 1 first would shift the old tab 2
            ' down to index 1.
            tsTabStrip.TabPages.RemoveAt(2)
            tsTabStrip.TabPages.RemoveAt(1)
        End If

        ' Layouts 0 to 3 show the list, phone and all-fields options. Layouts 12 and 13 show only
        ' list and phone.
        optList.Visible = short_118 <= 3 Or short_118 = 12 Or short_118 = 13
        optPhone.Visible = short_118 <= 3 Or short_118 = 12 Or short_118 = 13
        optAllFields.Visible = short_118 <= 3
        chkIndex.Visible = short_118 <= 3
        cmdEditModule.Visible = short_118 <= 3

        Select Case short_118
            Case 4, 5, 6
                lstStyle.Height = 90
                tsTabStrip.TabPages.Item(0).Text = ResourceStrings.GetString(30111)
                lblRecentBook.Text = ResourceStrings.GetString(30111)
                With Me.lstStyle
                    .Items.Add(ResourceStrings.GetString(10047))
                    .Items.Add(ResourceStrings.GetString(20861))
                    .Items.Add(ResourceStrings.GetString(20862))
                    .Items.Add(ResourceStrings.GetString(20847))
                End With
                Me.Label1.Item(5).Text = ResourceStrings.GetString(20823)
                txtRow.Text = 1
                txtCol.Text = 1
                chkPage.Text = ResourceStrings.GetString(20824)
                chkPage.CheckState = System.Windows.Forms.CheckState.Checked
                chkGrid.Visible = False
                chkIndex.Text = ResourceStrings.GetString(20843)
                chkEmpty.Text = ResourceStrings.GetString(20841)
                chkIndex.CheckState = System.Windows.Forms.CheckState.Unchecked
                chkEmpty.CheckState = System.Windows.Forms.CheckState.Checked
                chkEmpty.Visible = False
                fraOption.Visible = False
                fraRange.Visible = True
                Dim dateFrom, dateTo As Date
                If Not frmMain.bool_8 Then
                    ' When frmMain.bool_8 is off, the range comes from DateInSameMonth with
                    ' offsets 1 and -1, and the first style is selected.
                    dateFrom = common_0.DateInSameMonth(frmMain.DateTime_0, 1)
                    dateTo = common_0.DateInSameMonth(frmMain.DateTime_0, -1)
                    '############# calcualte month from,to date.
                    lstStyle.SelectedIndex = 0
                Else
                    ' The range starts on the first day of the week: short_4 when frmMain.bool_13
                    ' is set, otherwise Monday. For example, with Monday as first day and a
                    ' Wednesday date, Weekday returns 3, so 2 days are subtracted to reach Monday,
                    ' and dateTo is 6 days later on Sunday.
                    dateFrom = frmMain.DateTime_0.AddDays(-1 * CInt(VB.Weekday(frmMain.DateTime_0, IIf(frmMain.bool_13, short_4, FirstDayOfWeek.Monday)) - 1))
                    dateTo = dateFrom.AddDays(6)
                    lstStyle.SelectedIndex = 1
                End If
                cboStart.DateValue = dateFrom
                cboEnd.DateValue = dateTo
                ' Both date pickers must always hold a value for the range.
                cboStart.CanBeEmpty = False
                cboEnd.CanBeEmpty = False

            Case 8, 9, 10, 11
                chkSubject.Visible = True
                lstStyle.Height = 90
                tsTabStrip.TabPages.Item(0).Text = ResourceStrings.GetString(30113)
                lblRecentBook.Text = ResourceStrings.GetString(30113)
                With Me.lstStyle
                    ' And binds tighter than Or, so this reads (Not ReportMode) Or (ReportMode And
                    ' short_118 = 8). Without ReportMode all four styles are added; with it only the
                    ' entries matching the current layout are added.
                    If Not ReportMode Or ReportMode And short_118 = 8 Then
                        .Items.Add(ResourceStrings.GetString(30114))
                    End If
                    If Not ReportMode Or ReportMode And (short_118 = 9 Or short_118 = 11) Then
                        .Items.Add(ResourceStrings.GetString(30115))
                    End If
                    If Not ReportMode Or ReportMode And short_118 = 10 Then
                        .Items.Add(ResourceStrings.GetString(20844))
                    End If
                    If Not ReportMode Or ReportMode And (short_118 = 9 Or short_118 = 11) Then
                        .Items.Add(ResourceStrings.GetString(20858))
                    End If
                    If ReportMode Then
                        .SelectedIndex = 0
                    Else
                        ' Layout 11 maps to index 3, which is the same as short_118 - 8. With
                        ' ReportMode there are only one or two entries, so index 0 is used, and
                        ' method_32 then turns a non-8 layout into 9 or 11.
                        If short_118 = 11 Then
                            .SelectedIndex = 3
                        Else
                            .SelectedIndex = short_118 - 8
                        End If
                        ' The "all" option text shows the current main date in long form.
                        optAll.Text = ResourceStrings.FormatString(20827, VB6.Format(frmMain.DateTime_0, "long date"), "", "")
                        method_29(20846)
                    End If
                End With
                Me.Label1.Item(6).Visible = False
                txtCol.Visible = False
                chkIndex.Text = ResourceStrings.GetString(20843)
                chkIndex.Visible = True
                chkIndex.CheckState = System.Windows.Forms.CheckState.Unchecked
                chkEmpty.Text = ResourceStrings.GetString(20841)
                chkEmpty.CheckState = System.Windows.Forms.CheckState.Checked
                chkGrid.CheckState = System.Windows.Forms.CheckState.Checked
                txtRow.Text = "1"

            Case 12, 13
                Dim titleText As String
                If short_118 = 12 Then
                    titleText = ResourceStrings.GetString(30117)
                Else
                    titleText = ResourceStrings.GetString(10414)
                End If
                lblRecentBook.Text = titleText
                tsTabStrip.TabPages.Item(0).Text = titleText
                optList.Text = ResourceStrings.GetString(20863)
                optPhone.Text = ResourceStrings.GetString(20864)
                With Me.lstStyle
                    .Items.Add(titleText)
                    .SelectedIndex = 0
                End With
                Me.Label1.Item(5).Visible = False
                txtRow.Visible = False
                Me.Label1.Item(6).Visible = False
                txtCol.Visible = False
                chkEmpty.Visible = False
                chkGrid.Visible = False
                gbCopies.Visible = False
                ' The selection option shows the number returned by
                ' method_2().GetNativeMessageResult().
                optSelection.Text = ResourceStrings.FormatString(20865, CStr(method_2().GetNativeMessageResult()), "", "")
                optSelection.Checked = True
                chkPage.Visible = False
                ' The frame and the list and phone options appear only when int_18 is 0.
                fraOption.Visible = int_18 = 0
                optList.Visible = int_18 = 0
                optPhone.Visible = int_18 = 0
                lblFont.Visible = False
                cboFont.Visible = False

            Case Else
                tsTabStrip.TabPages.Item(0).Text = ResourceStrings.GetString(30110)
                If ReportMode Then
                    lblRecentBook.Text = ""
                Else
                    lblRecentBook.Text = ResourceStrings.GetString(20826) & " " & Class5.smethod_100(frmMain.tvTreeView.SelectedNode.Text)
                End If
                With lstStyle

                    .Items.Add(ResourceStrings.GetString(10039))
                    .Items.Add(ResourceStrings.GetString(10041))

                    ' Only two entries exist, so only short_118 values 0 and 1 select a row. Any
                    ' other value raises an error, which On Error Resume Next passes over.
                    ' Selecting a row runs lstStyle_SelectedIndexChanged, which remaps short_118
                    ' through method_32.
                    .SelectedIndex = short_118
                End With


                txtRow.Text = "1"
                txtCol.Text = "1"
                optSelection.Checked = True
                chkPage.CheckState = System.Windows.Forms.CheckState.Checked
                ' The grid option follows the saved list view GridLines setting, which defaults to
                ' off.
                chkGrid.CheckState = IIf(Class5.smethod_86("ListView", "GridLines", False), System.Windows.Forms.CheckState.Checked, System.Windows.Forms.CheckState.Unchecked)

                If short_118 = 3 Then
                    ' Moving to tab 1 makes method_32 set short_118 to 3.
                    tsTabStrip.SelectedIndex = 1
                End If

                Call method_29(20842)

                method_33()

        End Select


        Dim printMargins As Margins
        printMargins = New Margins
        ' Saved margins are in hundredths of an inch and default to 59 on each side when no value
        ' is stored.
        printMargins.Left = WinPIM.Class5.smethod_86("Setting", "MarginsLeft", 59)
        printMargins.Top = WinPIM.Class5.smethod_86("Setting", "MarginsTop", 59)
        printMargins.Right = WinPIM.Class5.smethod_86("Setting", "MarginsRight", 59)
        printMargins.Bottom = WinPIM.Class5.smethod_86("Setting", "MarginsBottom", 59)
        PrintDocument_0.DefaultPageSettings.Margins = printMargins

        ' Assigning 2 before 1 makes the final assignment a real change of value, so a change
        ' notification for 1 is raised even when the control already held 1.
        txtCopies.Value = 2
        txtCopies.Value = 1
        txtStart.Value = 2
        txtStart.Value = 1
        ' bool_1 is set only after all of the setup above has run.
        bool_1 = True

    End Sub
	
    Private Sub method_27()
        On Error Resume Next
        Dim moduleFile As String

        ' When Class5.bool_0 is set the file comes from the server. Otherwise the copy in
        ' DataFolder is used if it exists, and Class5.string_29 is the fallback location.
        If WinPIM.Class5.bool_0 Then
            moduleFile = common_0.GetFileFromServer("PrintMod2.xml", 2, "")
        Else
            If WinPIM.Class5.FileExists(DataFolder & "PrintMod2.xml") Then
                moduleFile = DataFolder & "PrintMod2.xml"
            End If

        End If

        If moduleFile = "" Then moduleFile = Class5.string_29 & "PrintMod2.xml"

        ' With no resolver, external DTDs and entities referenced by the file are not fetched
        ' while loading.
        mXmlDoc.XmlResolver = Nothing
        mXmlDoc.Load(moduleFile)
        mXmlRoot = mXmlDoc.DocumentElement
        method_30()

        ' After the list is rebuilt, the saved format index is restored, with 0 as the default.
        ' This also runs cboFormat_SelectedIndexChanged, which refills lstItems.
        cboFormat.SelectedIndex = WinPIM.Class5.smethod_86("Letter", "Format", 0)
    End Sub

    Private Structure Struct6
        Dim intptr_0 As IntPtr
        Dim intptr_1 As IntPtr
        Dim struct7_0 As Struct7
        Dim struct7_1 As Struct7
        Dim struct8_0 As Struct8
    End Structure

    Private Structure Struct7
        Dim int_0 As Integer
        Dim int_1 As Integer
        Dim int_2 As Integer
        Dim int_3 As Integer
    End Structure

    Private Structure Struct10
        Dim int_0 As Integer
        Dim short_0 As Short

    End Structure

    Private Structure Struct8
        Dim int_0 As Integer
        Dim int_1 As Integer
    End Structure

    Private Sub method_28()
        ' Font name and size are stored per layout code and default to the form's font name and
        ' size 11. The size key is read as "PrintFontSiez", spelled exactly as here.
        font_0 = New Font(WinPIM.Class5.smethod_86("Setting", "PrintFontName" & short_118, Me.Font.Name), WinPIM.Class5.smethod_86("Setting", "PrintFontSiez" & short_118, 11))
    End Sub

    Private Sub method_29(ByVal int_19 As Integer)
        lblTip.Text = " (" & ResourceStrings.GetString(int_19) & ")"
        ' The tip label sits immediately to the right of lblRecentBook, so it must be placed after
        ' that label's text is set.
        lblTip.Left = lblRecentBook.Left + lblRecentBook.Width
        lblTip.Visible = True
    End Sub

    Private Sub method_30()
        Dim formatNode As Xml.XmlNode
        Dim formatName As String
        Dim itemIndex As Short
        cboFormat.Items.Clear()

        ' Each child of the root becomes one format, named by its Format/Name text.
        formatNode = mXmlRoot.FirstChild
        Do While formatNode IsNot Nothing
            formatName = formatNode.SelectSingleNode("Format").SelectSingleNode("Name").InnerText
            If formatName <> "" Then
                ' The item data is the node's position among all its siblings, counted even when a
                ' name is empty. For example, names "A", "" and "B" give A with 0 and B with 2,
                ' keeping item data aligned with node order.
                cboFormat.Items.Add(New VB6.ListBoxItem(formatName, itemIndex))
            End If
            formatNode = formatNode.NextSibling
            itemIndex = itemIndex + 1
        Loop
    End Sub

    Private Sub method_32()
        ' Only tab 0 maps the style list to a layout. Any other tab forces layout 3.
        If tsTabStrip.SelectedIndex = 0 Then
            ' A missing selection is treated as the first style, so the mapping below always sees
            ' an index of 0 or more.
            If lstStyle.SelectedIndex = -1 Then lstStyle.SelectedIndex = 0
            Select Case short_118
                Case 4, 5, 6

                    ' Style 0 gives layout 4, styles 1 and 2 give layout 5, and style 3 gives
                    ' layout 6.
                    Select Case lstStyle.SelectedIndex
                        Case 0
                            short_118 = 4
                        Case 1, 2
                            short_118 = 5
                        Case 3
                            short_118 = 6

                    End Select

                Case 8, 9, 10, 11
                    If ReportMode Then
                        If short_118 <> 8 Then
                            ' Layout 8 is kept as it is. Otherwise style 0 gives layout 9 and any
                            ' other style gives layout 11.
                            short_118 = IIf(lstStyle.SelectedIndex <> 0, 11S, 9S)
                        End If
                    Else
                        ' Without ReportMode the style index maps straight to layouts 8 to 11.
                        short_118 = lstStyle.SelectedIndex + 8
                    End If

                Case Is < 4
                    If ReportMode Then
                        ' For layouts below 4 the style index becomes the layout code itself.
                        short_118 = lstStyle.SelectedIndex
                    Else
                        short_118 = lstStyle.SelectedIndex

                    End If
            End Select
        Else
            short_118 = 3
        End If

        ' method_0 runs after every remap so that it sees the final short_118.
        method_0()

    End Sub

    Private Sub method_33()
        ' Exactly one of the two demo images is visible: image 1 for landscape, image 2 for
        ' portrait.
        If PrintDocument_0.DefaultPageSettings.Landscape Then
            imgDemo.Item(1).Visible = True
            imgDemo.Item(2).Visible = False
        Else
            imgDemo.Item(1).Visible = False
            imgDemo.Item(2).Visible = True
        End If
    End Sub

    Private Sub method_34(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles imgDemo.Click
        ' Clicking the demo image selects page entry 1, which opens page setup through
        ' cboPage_SelectedIndexChanged.
        cboPage.SelectedIndex = 1

    End Sub

    Private Sub method_35(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs) Handles imgDemo.MouseMove

        Dim buttonCode, shiftCode As Short
        buttonCode = eventArgs.Button \ &H100000
        shiftCode = ModifierKeys \ &H10000
        Dim xTwips, yTwips As Single
        xTwips = VB6.PixelsToTwipsX(eventArgs.X)
        yTwips = VB6.PixelsToTwipsY(eventArgs.Y)
        imgDemo.GetIndex(eventSender)

    End Sub


    Private Sub lstStyle_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstStyle.SelectedIndexChanged

        ' method_32 runs first so that the checks below see the layout code for the newly chosen
        ' style.
        method_32()
        ' Empty and index options are shown only for layout 6 when CurrentView is 7 and ReportMode is
        ' off.
        If CurrentView = 7 And Not ReportMode Then
            chkEmpty.Visible = (short_118 = 6)
            chkIndex.Visible = (short_118 = 6)
        End If

        Select Case short_118
            Case Is < 4
                Dim notFirstStyle As Boolean
                ' For layouts below 4, the first style enables the index, empty, column, phone and
                ' all-fields options and disables the grid option. Every other style reverses
                ' this.
                notFirstStyle = (lstStyle.SelectedIndex <> 0)
                chkIndex.Enabled = Not notFirstStyle
                chkEmpty.Enabled = Not notFirstStyle
                chkGrid.Enabled = notFirstStyle

                Me.Label1.Item(6).Enabled = Not notFirstStyle
                With Me.txtCol
                    .Enabled = Not notFirstStyle
                    ' The column box's back color switches between two OLE system colors: the
                    ' first when disabled, the second when enabled.
                    .BackColor = ColorTranslator.FromOle(IIf(notFirstStyle, &H80000004, &H80000005))
                End With

                optPhone.Enabled = Not notFirstStyle
                optAllFields.Enabled = Not notFirstStyle
                ' When the phone option is disabled, the list option is checked so that a disabled
                ' choice never stays selected.
                If Not optPhone.Enabled Then
                    optList.Checked = True
                End If
        End Select

    End Sub
	
	Private Sub PrintDocument_0_PrintPage(ByVal eventSender As System.Object, ByVal eventArgs As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument_0.PrintPage
        ' Each page is drawn by method_7 starting from mCurrentPage, which print and preview both
        ' reset to 1 before starting.
        method_7(eventArgs, mCurrentPage, False)

    End Sub
	
	Private Sub tsTabStrip_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tsTabStrip.SelectedIndexChanged

        ' The layout is remapped first because changing the tab alone can change short_118.
        method_32()
        If tsTabStrip.SelectedIndex = 1 Then
            ' Formats and the saved sender load only on the first visit to tab 1, while cboFormat
            ' is still empty.
            If cboFormat.Items.Count = 0 Then
                method_27()
                ' The Tag holds the saved contact ids, and the Text shows those contacts' names
                ' separated by commas.
                txtFrom.Tag = WinPIM.Class5.smethod_86("Letter", "From", "")
                txtFrom.Text = dbcontact_0.GetContactsFromID(txtFrom.Tag, ", ", False, False)
            End If
        End If


	End Sub

	Private Sub cmdEditModule_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdEditModule.Click
        frmPrintModule.string_0 = cboFormat.Text
        frmPrintModule.ShowDialog()
        frmPrintModule.Dispose()

		' Reloading after the editor closes picks up edits to the format file and restores the
		' saved format selection.
		method_27()
		
	End Sub
	 Private Sub cmdFrom_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFrom.Click
        Dim contactIds As String
        common_0.SelectContacts(contactIds, False, False, True, False, False)
        ' If no contacts come back, the previous sender is kept. Otherwise the ids go in the Tag
        ' and their names in the Text, the same way as when loading the tab.
        If contactIds = "" Then Exit Sub
        txtFrom.Tag = contactIds
        txtFrom.Text = dbcontact_0.GetContactsFromID(contactIds, ", ", False, False)
    End Sub

End Class
End Namespace
