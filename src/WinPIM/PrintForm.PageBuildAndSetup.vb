' Builds the printed calendar and task pages and handles the form's print setup options. RunTime
' recursively loads an item's undeleted children into the aaa array, and Print_PageBuild draws the
' date line and the table header for each page. Print_Document blanks the browser page-setup
' footer in the current user's registry before printing or previewing, and Print_Done puts the
' saved value back; bOK records that a value is being held. Font, paper, margin and orientation
' choices are saved to the registry per print mode, then InitializePrintOptions is run again.
Option Strict Off
Option Explicit On

Imports Microsoft.Win32
Imports System.Drawing.Printing
Imports WinPIM16
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Friend Class PrintForm
	Inherits System.Windows.Forms.Form
	
	#Region "Print"
	''' <summary>
	''' Appends every undeleted child of xLink to aaa, depth first. z is the last index when the
	''' call starts (the parent's slot), so each row read here stores z in EndHour as its parent
	''' link. Index 0 ends the chain walk.
	''' </summary>
	Private Sub RunTime(ByVal xLink As Integer)
		Dim z As Short
		z = UBound(aaa)
		' Rows come back separated by null characters and fields by Chr(1); an empty result means
		' no children and ends this branch of the recursion.
		Dim s As String = CType(AppState.Dbs, DBDirect).Query("select Start,End,Complete,Subject,Body,ROWID from main where Parent=" & xLink & " and length(DeletedTime)=0")
		If s = "" Then Exit Sub
		Dim sArr As Object = Split(s, vbNullChar)
		Dim x As Short
		Dim xFields As Object
		For x = 0 To UBound(sArr)
			xFields = Split(sArr(x), Chr(1))
			ReDim Preserve aaa(UBound(aaa) + 1)
			With aaa(UBound(aaa))
				.EndTime = AppState.String2Date(xFields(1))
				If dtx < .EndTime Then
					dtx = .EndTime
				End If
				.StartTime = AppState.String2Date(xFields(0))
				' An unset Date equals Nothing, so rows without a start time never lower the
				' earliest start.
				If dty > .StartTime And .StartTime <> Nothing Then
					dty = .StartTime
				End If

				.Subject = AppState.StrC2V(xFields(3), xFields(4))
				' StartHour holds the Complete column here, and EndHour holds the parent index.
				.StartHour = xFields(2)
				.EndHour = z
				Dim k2 As Short = z
				' Walks parent links up to index 0, widening each ancestor's start and end so that
				' it covers this child's span.
				Do While Not k2 = 0
					If aaa(k2).EndTime < .EndTime Then
						aaa(k2).EndTime = .EndTime
					End If
					If aaa(k2).StartTime > .StartTime And .StartTime <> Nothing Then
						aaa(k2).StartTime = .StartTime
					End If
					k2 = aaa(k2).EndHour
				Loop
			End With
			' Marks the parent entry as having at least one child.
			aaa(z).IsAllDay = True
			' The recursion runs right after the row is appended, so a row's descendants follow it
			' directly in aaa.
			RunTime(CInt(xFields(5)))
		Next
	End Sub
	Private Function MillimetersToPixels(ByVal Y As Integer) As Integer
		' 3.78 is about 96 pixels per inch divided by 25.4 mm, so 10 mm gives 37.8, which rounds
		' to 38.
		Return Convert.ToInt32(Y * 3.78)
	End Function
	''' <summary>
	''' Builds tooltip text for one item, with tiper late-bound. When chkSubject is checked, the
	''' subject and the UTF-8-decoded item field are merged by StrC2V; otherwise the non-empty ones
	''' are joined with a line break.
	''' </summary>
	Private Function fGetTipField(ByVal tiper As Object, ByVal ItemIndex As Short, ByVal FieldIndex As Short, ByVal xTipItem As Short) As String
		Dim ss As String
		Dim tmp() As String
		Dim x As Short
		If chkSubject.CheckState Then
			ss = AppState.StrC2V(tiper.GetField(xTipItem), AppState.UTF82String(tiper.GetField(ItemIndex)))
		Else
			If tiper.GetField(xTipItem) <> "" Then ss = tiper.GetField(xTipItem)
			If tiper.GetField(ItemIndex) <> "" Then
				If ss = "" Then Else ss = ss & vbCrLf
				ss = ss & tiper.GetField(ItemIndex)
			End If
		End If

		If chkIndex.CheckState Then
			If tiper.GetField(FieldIndex) <> "" Then
				' FieldIndex holds comma-separated contact pointers; empty entries such as the
				' middle of "a,,b" are skipped. Each contact adds a blank line, its field 39 and
				' its tips.
				tmp = Split(tiper.GetField(FieldIndex), ",")
				Dim a As New WinPIM16.DBContact.Item
				For x = 0 To UBound(tmp)
					If tmp(x) = "" Then Continue For
					a.SetPointer(tmp(x))
					ss = ss & vbCrLf & vbCrLf & a.GetField(CType(39, DBContact.ContactFields))
					ss &= vbCrLf & AppState.DbContact.Tips(a, False, True, False, "")
				Next
			End If
		End If
		Return ss
	End Function
	Private Sub Print_Document(ByVal xSender As Object, ByVal xe As System.Windows.Forms.WebBrowserDocumentCompletedEventArgs)
		' The footer is saved and blanked only once per print run, so a second completed event
		' does not overwrite the saved value with the blank. bOK stays False if the key could not
		' be opened.
		If bOK = True Then
		Else
			Const Key As String = "Software\Microsoft\Internet Explorer\PageSetup"
			Using Keys As RegistryKey = Registry.CurrentUser.OpenSubKey(Key, True)
				If Keys Is Nothing = False Then
					xFooter = Keys.GetValue("footer")
					Keys.SetValue("footer", "")
					bOK = True
				End If
			End Using
		End If
		If _previewMode = False Then
			xSender.Print()
		Else
			xSender.ShowPrintPreviewDialog()
		End If
	End Sub
	Private Sub Print_Done()
		' Restores the footer only if Print_Document saved it, then clears bOK for the next run.
		If bOK Then
			Const Key As String = "Software\Microsoft\Internet Explorer\PageSetup"
			Using Keys As RegistryKey = Registry.CurrentUser.OpenSubKey(Key, True)
				If Keys Is Nothing = False Then
					Keys.SetValue("footer", xFooter)
				End If
			End Using
			bOK = False
		End If
		' In modes 12 and 13, choosing a printer also changes the system default, so the earlier
		' default is restored here unless it is already current.
		If AppState.PrintMod = 12 Or AppState.PrintMod = 13 Then
			Dim oPrinter As New System.Drawing.Printing.PrinterSettings
			If _defaultPrinter = oPrinter.PrinterName Then Exit Sub
			SetDefaultPrinter(_defaultPrinter)
		End If
	End Sub
	Private Sub Print_PageBuild(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByVal b As Short, ByVal xTask As Boolean, Optional ByVal i As Short = 0, Optional ByVal xFlag As Boolean = False)
		Dim P1 As Point
		Dim X0 As Date
		Dim xR As String
		If AppState.ReportMode Then
			X0 = Today
			xR = My.Forms.MainForm.BuildDayTooltip(X0.Date)
		Else
			xR = My.Forms.MainForm.BuildDayTooltip(My.Forms.MainForm.SelectedDate)
		End If
		If xTask = False Then
			e.Graphics.DrawImage(My.Resources.Calendar32, TableLeft, TableTop)
		Else
			e.Graphics.DrawImage(My.Resources.Task32, TableLeft, TableTop)
		End If
		e.Graphics.DrawString(xR, _printFont, Brushes.Black, TableLeft + 36, TableTop)
		' The header row starts three footer offsets below the top, leaving room for the icon and
		' date line. ww reaches down to the bottom margin.
		Y = TableTop + 3 * FooterOffset
		Dim w1 As Integer = _columnEdges(UBound(_columnEdges)) - _columnEdges(1) + 4
		Dim w0 As Short
		Dim ww As Integer = PageHeight - Y - BottomMargin
		' Without xFlag only a rule above the header is drawn; with it, gray column separators, an
		' outer black box and a line under the header row are drawn.
		If xFlag = False Then
			e.Graphics.DrawLine(Pens.Black, _columnEdges(1), Y - CInt(FooterOffset / 2), _columnEdges(1) + w1, Y - CInt(FooterOffset / 2))
		Else
			For w0 = 2 To UBound(_columnEdges) - 1
				e.Graphics.DrawLine(Pens.Gray, _columnEdges(w0), Y, _columnEdges(w0), Y + ww)
			Next
			e.Graphics.DrawLine(Pens.Black, _columnEdges(1), Y + RowHeight, _columnEdges(1) + w1, Y + RowHeight)
			e.Graphics.DrawLine(Pens.Black, _columnEdges(1), Y, _columnEdges(1), Y + ww)
			e.Graphics.DrawLine(Pens.Black, _columnEdges(1), Y, _columnEdges(1) + w1, Y)
			e.Graphics.DrawLine(Pens.Black, _columnEdges(1) + w1, Y, _columnEdges(1) + w1, Y + ww)
			e.Graphics.DrawLine(Pens.Black, _columnEdges(1), Y + ww, _columnEdges(1) + w1 + 1, Y + ww)
		End If
		' Titles are drawn in bold, and the font is set back afterwards.
		Dim oldFont As Font = _printFont
		_printFont = VB6.FontChangeBold(_printFont, True)

		P1.Y = Y + CellPadding
		For w0 = 1 To b
			' With the grid drawn, titles move 2 pixels right so they clear the vertical line.
			P1.X = _columnEdges(w0) + (IIf(xFlag, 2, 0))
			' Mode 9 uses three fixed titles. Other modes give the last column (w0 = b) its own
			' title, and report mode gives column 1 a different one.
			If AppState.PrintMod <> 9 Then
				If w0 <> b Then
					If Not AppState.ReportMode Then
						xR = ResourceStrings.L(30333)
					Else
						Select Case w0
							Case 1
								xR = ResourceStrings.L(20300)
							Case 2
								xR = ResourceStrings.L(30333)
						End Select
					End If
				Else
					xR = ResourceStrings.L(30114)
				End If
			Else
				Select Case w0
					Case 1
						xR = ResourceStrings.L(21905)
					Case 2
						xR = ResourceStrings.L(21906)
					Case 3
						xR = ResourceStrings.L(30115)
				End Select
			End If
			' A width of zero converts to False, so titles of collapsed columns are not drawn.
			If _columnEdges(w0 + 1) - _columnEdges(w0) Then e.Graphics.DrawString(xR, _printFont, Brushes.Black, P1)
		Next
		' The bold copy made by FontChangeBold is disposed after the original font is put back.
		Dim boldFont As Font = _printFont
		_printFont = oldFont
		boldFont.Dispose()
	End Sub
	Private Sub SelFont_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		' Any error, including one from the dialog, jumps to the end and leaves the settings
		' unchanged.
		On Error GoTo errx
		If cboFont.SelectedIndex = 0 Then Exit Sub
		LoadPrintFont()
		FontChooser.Font = _printFont
		If FontChooser.ShowDialog() = Windows.Forms.DialogResult.OK Then
			_printFont = FontChooser.Font
			Call AppState.PutReg("Setting", "PrintFontName" & AppState.PrintMod, _printFont.Name)
			' Size is stored in whole points; CShort rounds, so 10.5 becomes 10.
			Call AppState.PutReg("Setting", "PrintFontSiez" & AppState.PrintMod, CShort(_printFont.SizeInPoints))
			InitializePrintOptions()
		End If
errx:
	End Sub
	Private Sub cboFormat_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboFormat.SelectedIndexChanged
		Dim s As String = GetColumns()
		' Every column of the chosen format is listed and checked by default.
		ItemsList.Items.Clear()
		ItemsList.Columns(0).AutoResize(ColumnHeaderAutoResizeStyle.ColumnContent)
		If s = "" Then
		Else
			Dim [aS]() As String = Split(s, ",")
			Dim x As Short
			For x = 0 To UBound([aS])
				ItemsList.Items.Add([aS](x))
				ItemsList.Items.Item(ItemsList.Items.Count - 1).Checked = True
			Next
		End If
		AppState.FixLists(ItemsList)
	End Sub
	Private Function GetColumns() As String
		' Errors are ignored, so a bad index or missing XML returns whatever s holds, possibly
		' Nothing, which the caller treats like "".
		On Error Resume Next
		Dim s As String
		Dim n, ni As System.Xml.XmlNode
		' The combo item's data is the index of the format's node in _formatsXml. Child names
		' other than "Format" are collected as comma-separated column names.
		ni = _formatsXml.ChildNodes.Item(VB6.GetItemData(cboFormat, cboFormat.SelectedIndex))
		If ni Is Nothing = False Then
			n = ni.FirstChild
			Do Until n Is Nothing
				If n.Name = "Format" Then
				Else
					AppState.FirstDynamic(s, n.Name, ",", False)
				End If
				n = n.NextSibling
			Loop
		End If
		Return s
	End Function
	Private Sub ReadMarginSet()
		' Hard margins are the printer's unprintable area, so they must be read again whenever the
		' printer changes.
		PrintMarginX = Document.DefaultPageSettings.HardMarginX
		PrintMarginY = Document.DefaultPageSettings.HardMarginY
	End Sub
	Private Sub SelPage_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		If cboPage.SelectedIndex = 0 Then Exit Sub
		LoadPrintFont()
		' Kept so that cancelling the dialog undoes the unit conversion below.
		Dim oldMargins As Margins = Document.DefaultPageSettings.Margins
		With PageSetup
			.Document = Document
			' In metric regions the margins are converted from display units (hundredths of an
			' inch) to tenths of a millimetre before the dialog reads them.
			If Globalization.RegionInfo.CurrentRegion.IsMetric Then Document.DefaultPageSettings.Margins = PrinterUnitConvert.Convert(Document.DefaultPageSettings.Margins, PrinterUnit.Display, PrinterUnit.TenthsOfAMillimeter)
		End With
		If PageSetup.ShowDialog() <> Windows.Forms.DialogResult.OK Then
			Document.DefaultPageSettings.Margins = oldMargins
		Else
			Call AppState.PutReg("Setting", "MarginsLeft", Document.DefaultPageSettings.Margins.Left)
			Call AppState.PutReg("Setting", "MarginsTop", Document.DefaultPageSettings.Margins.Top)
			Call AppState.PutReg("Setting", "MarginsRight", Document.DefaultPageSettings.Margins.Right)
			Call AppState.PutReg("Setting", "MarginsBottom", Document.DefaultPageSettings.Margins.Bottom)
		End If
		' Paper kind and orientation are saved per print mode even when the dialog is cancelled.
		Call AppState.PutReg("Setting", "PrintPage" & AppState.PrintMod, Document.DefaultPageSettings.PaperSize.RawKind)
		Call AppState.PutReg("Setting", "PrintLandscape" & AppState.PrintMod, Document.DefaultPageSettings.Landscape)
		InitializePrintOptions()
		UpdateOrientationImage()
	End Sub
	Private Sub cboPrinter_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
		Document.PrinterSettings.PrinterName = cboPrinter.Text
		PageTips.SetToolTip(cboPrinter, cboPrinter.Text)
		Call ReadMarginSet()
		If AppState.PrintMod = 12 Or AppState.PrintMod = 13 Then SetDefaultPrinter(cboPrinter.Text)
	End Sub
	Private Sub chkGrid_CheckStateChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles chkGrid.CheckStateChanged
		' Only modes 4, 5 and 6 use row and column counts; checking the grid fixes them at 1 by 1
		' and locks both boxes.
		If AppState.PrintMod <> 4 And AppState.PrintMod <> 5 And AppState.PrintMod <> 6 Then Exit Sub
		If chkGrid.CheckState <> 0 Then
			txtRow.Text = 1
			txtCol.Text = 1
			txtRow.ReadOnly = True
			txtCol.ReadOnly = True
		Else
			txtRow.ReadOnly = False
			txtCol.ReadOnly = False
		End If
	End Sub
#End Region
	
End Class
End Namespace
