' Handles the print dialog's user actions by turning style, tab and format choices into the global
' print type, validating input, and then printing or previewing. Both print and preview set the
' preview flag before output starts. Outside print types 12 and 13, which go to StockDetailPrint,
' they reset the page counters and run the shared Document, whose PrintPage handler draws each
' page through PrinterPageEvent. Style and tab changes go through ApplyStyleSelection, which sets
' g_nPrintType and calls InitializePrintOptions before any control state is read. The format list
' is filled the first time the format tab is shown.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.Compatibility
Imports System.Xml

Namespace WinPIM
Partial Friend Class PrintForm
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Records whether the current job came from preview (True) or print (False); each handler sets
	''' it before output starts.
	''' </summary>
	Private _previewMode As Boolean
	Private _formatsXml As XmlElement
	''' <summary>
	''' Reset to 1 before each print or preview and passed to PrinterPageEvent for every page, so a
	''' second run starts again at page 1.
	''' </summary>
	Private _pageNumber As Integer

	Public WithEvents lblTip As System.Windows.Forms.Label
	Public WithEvents lblRecentBook As System.Windows.Forms.Label
	Public WithEvents Label1 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	Public WithEvents imgDemo As Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray

	Private Structure StyleEntry
		Dim Name As String
		Dim Caption As String
		Dim Color As System.Drawing.Color
	End Structure

	Private Structure IntRect
		Dim Left As Integer
		Dim Top As Integer
		Dim Right As Integer
		Dim Bottom As Integer
	End Structure

	Private Structure IntPair
		Dim First As Integer
		Dim Second As Integer
	End Structure

	Private Structure PrintMetrics
		Dim Handle As IntPtr
		Dim Reserved As IntPtr
		Dim Outer As IntRect
		Dim Inner As IntRect
		Dim Origin As IntPair
	End Structure

	Private Structure ItemSpan
		Dim StartTime As Date
		Dim EndTime As Date
		Dim Subject As String
		Dim StartHour As Short
		Dim EndHour As Short
		Dim IsAllDay As Boolean
		Dim Priority As Short
		Dim Reminder As Short
	End Structure

	Private Structure PositionInfo
		Dim Index As Integer
		Dim Flags As Short
	End Structure


''' <summary>
''' Compares case-insensitively against the display name of each field id in the comma-separated
''' sorted list; the first match shows a warning and returns False.
''' </summary>
Private Function IsUniqueFieldName(ByVal sKey As String) As Boolean
	Dim sTemp As String
	Dim sFields() As String
	Dim i As Integer
	
	sTemp = g_objLegendList.GetSortedFields(True, False, False, False)
	sFields = Split(sTemp, ",")
	
	sKey = sKey.ToLower()
	For i = 0 To UBound(sFields)
		
        If g_objLegendList.FieldDefineName(CShort(sFields(i))).ToLower() = sKey Then
            MsgBox(LoadLanguage(50135), MsgBoxStyle.Exclamation) '스타일에 이미 존재하는 항목입니다.
            Return False
        End If
	Next 
	
	Return True
End Function


Private Sub OnCloseClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    Me.Close()
End Sub

Private Sub OnFormatEditClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
    frmPrintFormat.PrintName = cboFormat.Text
    frmPrintFormat.ShowDialog()
    frmPrintFormat.Dispose()
End Sub

Private Sub OnPrintClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
	
	' The printer check runs first, so with no printer chosen nothing else is validated.
	If ValidatePrinterSelected() = False Then Exit Sub
	
	' On the print path only type 11 runs TestPrintSetting; a True result cancels printing.
	If g_nPrintType = 11 Then
		If TestPrintSetting() = True Then Exit Sub
	End If
	
	If ValidateTextBoxes() Then
		_previewMode = False
		Select Case g_nPrintType
			Case 12, 13
				Call StockDetailPrint()
		Case Else
			_pageNumber = 1
			_pageNumber2 = 1
			Document.Print()
		End Select
    End If
End Sub

Private Function ValidatePrinterSelected() As Boolean
	
	If cboPrinter.Text = "" Then
        MsgBox(LoadLanguage(30137), MsgBoxStyle.Exclamation) '출력 장치를 선택하여 주십시오.
        Return False
	End If
	
	Return True
	
End Function

''' <summary>
''' Walks only the form's direct Controls and uses late binding on each TextBox. It returns False by
''' default through Exit Function and returns True only when every visible box passes. Locked boxes
''' are skipped.
''' </summary>
Private Function ValidateTextBoxes() As Boolean
	
	Dim b As Short
	
	For b = 0 To Controls.Count - 1
        If TypeOf Controls(CInt(b)) Is TextBox Then
            With CObj(Controls(CInt(b)))
                If .Visible = True Then
                    ' Tag is matched with Like wildcards, so a Tag holding both "Empty" and
                    ' "Numeric" gets both checks.
                    If .Tag Like "*Empty*" And Not .Locked Then
                        If .Text = "" Then
                            MsgBox(LoadLanguage(20820), MsgBoxStyle.Information) ' 빈 칸에 내용을 입력해 주세요.
                            .Focus()
                            Exit Function
                        End If
                    End If
                    If .Tag Like "*Numeric*" And Not .Locked Then
                        If CheckValidNumber(CType(Controls(CInt(b)), TextBox)) = False Then Exit Function
                    End If
                End If
            End With
        End If
	Next 
	
	ValidateTextBoxes = True
	
End Function

''' <summary>
''' Switching to tab 1 raises OnTabChanged. The formats are then reloaded and the first item whose
''' text matches exactly is selected. Preview runs even if no item matches, leaving the earlier
''' selection in place.
''' </summary>
Public Sub SelectFormat(ByVal sPrintFormat As String)
	
	If tsTabStrip.SelectedIndex <> 1 Then
		tsTabStrip.SelectedIndex = 1
	End If
	
    Call GetCommPrintFormat()
	
	Dim i As Integer
	For i = 0 To cboFormat.Items.Count - 1
		If VB6.GetItemString(cboFormat, i) = sPrintFormat Then
			cboFormat.SelectedIndex = i
			Exit For
		End If
	Next 
	
	OnPreviewClick(Nothing, Nothing)
	
End Sub

Private Sub OnPreviewClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)
	
	If ValidatePrinterSelected() = False Then Exit Sub
	
	' Unlike printing, preview runs TestPrintSetting for every print type.
	If TestPrintSetting() = True Then Exit Sub
	
	If ValidateTextBoxes() Then
		_previewMode = True
		Select Case g_nPrintType
			Case 12, 13
				Call StockDetailPrint()
			Case Else
				_pageNumber = 1
				_pageNumber2 = 1
				PreviewDialog.Document = Document
				PreviewDialog.ShowDialog()
		End Select
    End If
End Sub

Private Sub LoadPrintFont()
	' Keys are suffixed with the print type; for type 9 it reads "PrintFontName9" and
	' "PrintFontSiez9", falling back to the form's font name and size 11.
	_printFont = New System.Drawing.Font(GetUserSettings("Setting", "PrintFontName" & CStr(g_nPrintType), Me.Font.Name), CSng(GetUserSettings("Setting", "PrintFontSiez" & CStr(g_nPrintType), 11)))
End Sub

Private Sub ShowTip(ByVal lTip As Integer)
	
    lblTip.Text = " (" & LoadLanguage(lTip) & ")"
    ' Places the tip directly to the right of lblRecentBook.
    lblTip.Left = lblRecentBook.Left + lblRecentBook.Width
    lblTip.Visible = True
End Sub

''' <summary>
''' Each child of _formatsXml must have a Format/Name node.
''' </summary>
Private Sub LoadFormats()
	
	Dim xmlItem As XmlNode
	Dim Index As Short
	Dim sName As String
	
	
	cboFormat.Items.Clear()
	
	Index = 0
	xmlItem = _formatsXml.FirstChild
	Do While Not xmlItem Is Nothing
		sName = xmlItem.SelectSingleNode("Format").SelectSingleNode("Name").InnerText
		If sName = "" Then
		Else
			cboFormat.Items.Add(New VB6.ListBoxItem(sName, Index))
		End If
		xmlItem = xmlItem.NextSibling
		' Index counts every child, including blank-named ones that are not listed, so item data
		' keeps the XML position; names "A", "", "B" give A→0 and B→2.
		Index = Index + 1
	Loop 
	
End Sub

Private Sub ApplyStyleSelection()

	
	If tsTabStrip.SelectedIndex = 0 Then
		' Defaults to the first style so the mapping below always has an index.
		If lstStyle.SelectedIndex = -1 Then
			lstStyle.SelectedIndex = 0
		End If
		
		Select Case g_nPrintType
			' Outside report mode the list index is offset by 8, so index 2 gives type 10. In
			' report mode type 8 stays as it is, and otherwise index 0 gives 9 and any other index
			' gives 11.
			Case 8, 9, 10, 11
				If Not ReportMode Then
					g_nPrintType = (lstStyle.SelectedIndex + 8)
				Else
					If g_nPrintType = 8 Then
					Else
                        g_nPrintType = CShort(IIf(lstStyle.SelectedIndex <> 0, 11S, 9S))
					End If
				End If
			' Index 0 gives 4, 1 or 2 gives 5, 3 gives 6; any other index leaves the type
			' unchanged.
			Case 4, 5, 6
				Select Case lstStyle.SelectedIndex
					Case 0 : g_nPrintType = 4
					Case 1, 2 : g_nPrintType = 5
					Case 3 : g_nPrintType = 6
				End Select
			Case Is < 4
				If Not ReportMode Then
					g_nPrintType = lstStyle.SelectedIndex
				Else
					g_nPrintType = lstStyle.SelectedIndex
				End If
		End Select
		
	Else
		' Any tab other than 0 forces type 3.
		g_nPrintType = 3
	End If
	
	Call InitializePrintOptions()
End Sub

Private Sub UpdateOrientationImage()
	
    ' Image 1 is shown for landscape, image 2 for portrait.
    If Document.DefaultPageSettings.Landscape = True Then
        imgDemo.Item(1).Visible = True
        imgDemo.Item(2).Visible = False
    Else
        imgDemo.Item(1).Visible = False
        imgDemo.Item(2).Visible = True
    End If
End Sub

Private Sub OnSelectPageClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs)

	cboPage.SelectedIndex = 1
End Sub

Private Sub OnDemoImageMouseDown(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.MouseEventArgs)
	Dim Button As Short = eventArgs.Button \ &H100000
	Dim Shift As Short = System.Windows.Forms.Control.ModifierKeys \ &H10000
	Dim X As Single = VB6.PixelsToTwipsX(eventArgs.X)
	Dim Y As Single = VB6.PixelsToTwipsY(eventArgs.Y)
	Dim Index As Short = imgDemo.GetIndex(eventSender)
End Sub

Private Sub OnStyleChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles lstStyle.SelectedIndexChanged
    Call ApplyStyleSelection()

    ' With source 7 outside report mode, these two boxes are visible only for type 6.
    If g_nPrintSource = 7 And Not ReportMode Then
        chkEmpty.Visible = (g_nPrintType = 6)
        chkIndex.Visible = (g_nPrintType = 6)
    End If
	
	Select Case g_nPrintType
		Case Is < 4
			Dim bMode As Boolean
			' Any style but the first disables the column, phone and all-fields options and
			' enables the grid option. When the phone option is disabled, the list option is
			' forced on.
			bMode = (lstStyle.SelectedIndex <> 0)
			chkIndex.Enabled = Not bMode
			chkEmpty.Enabled = Not bMode
			chkGrid.Enabled = bMode
			Label1(6).Enabled = Not bMode
			With txtCol
				.Enabled = Not bMode
                ' The background switches between two OLE system colour values to match the
                ' enabled state.
                .BackColor = System.Drawing.ColorTranslator.FromOle(CInt(IIf(bMode, &H80000004, &H80000005)))
			End With
			optPhone.Enabled = Not bMode
			optAllFields.Enabled = Not bMode
			If optPhone.Enabled = False Then optList.Checked = True
	End Select
	
End Sub

Private Sub OnPrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles Document.PrintPage
    PrinterPageEvent(e, _pageNumber, False)
End Sub

Private Sub OnTabChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles tsTabStrip.SelectedIndexChanged
    
	Call ApplyStyleSelection()
    
	Select Case tsTabStrip.SelectedIndex
		Case 1
			
			' Loading happens only while the list is empty, so the saved From contacts are read on
			' the first visit only.
			If cboFormat.Items.Count = 0 Then
				Call GetCommPrintFormat()
				
                FromInput.Tag = GetUserSettings("Letter", "From", "")
				' Tag keeps the saved contact ids, and Text shows their names joined by ", ".
				FromInput.Text = g_objLegendList.GetContactsFromID(FromInput.Tag, ", ", False, False)
			End If

		Case Else
	End Select
	
End Sub

Private Sub OnFormatEditDone(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFormat.Click
    frmPrintFormat.PrintName = cboFormat.Text
    frmPrintFormat.ShowDialog()
    frmPrintFormat.Dispose()
	' Reloads the formats so edits made in the format dialog appear in the list.
	Call GetCommPrintFormat()
End Sub

Private Sub OnSelectContacts(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFrom.Click
	
	Dim xFromID As String
	
	Call MhtBuilder.SelectContacts(xFromID, False, False, True, False, False)
	' An empty id string means no selection, and the existing From value is kept.
	If xFromID = "" Then Exit Sub
	
	FromInput.Tag = xFromID
    FromInput.Text = g_objLegendList.GetContactsFromID(xFromID, ", ", False, False)
End Sub


    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim baseParams As CreateParams = MyBase.CreateParams

            ' Adds an extended style bit to the base parameters only when the OS major version is
            ' above 5.
            If System.Environment.OSVersion.Version.Major > 5 Then
                baseParams.ExStyle = baseParams.ExStyle Or &H2000000
            End If

            Return baseParams
        End Get
    End Property

End Class
End Namespace
