' Prints the active list view as a paginated table, one page for each PrintPage event. The list
' comes from the report view, the task list (when ViewIndex is 9) or the main list. Column edges
' are scaled to TableWidth in display order. A header and optional grid are drawn, then items from
' _nextItemIndex until the page fills. Progress is kept in _nextItemIndex, and copies are counted
' through _pageNumber2 against CopiesInput.
Option Strict Off
Option Explicit On

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Partial Class PrintForm
	Inherits System.Windows.Forms.Form
	
	''' <summary>
	''' When checked, items that are not selected are skipped.
	''' </summary>
	Public WithEvents optSelection As System.Windows.Forms.RadioButton
	
	Private _printFont As Drawing.Font
	
	Public CellPadding As Integer
	Public TableTop As Integer
	Private BottomMargin As Integer
	Public TableLeft As Integer
	Private FooterOffset As Integer
	
	Private RowHeight As Integer
	Private PageHeight As Integer
	Public TableWidth As Integer
	
	''' <summary>
	''' Indexed from 1: element 1 is TableLeft, and element n+1 is the right edge of the column
	''' shown at display position n.
	''' </summary>
	Private _columnEdges() As Integer
	''' <summary>
	''' Current row, counted in RowHeight steps down from TableTop.
	''' </summary>
	Private _rowIndex As Short
	''' <summary>
	''' Copy counter compared with CopiesInput.Value once all items are printed.
	''' </summary>
	Private _pageNumber2 As Integer
	''' <summary>
	''' Index of the first item to print on the next page; it is set back to 0 after the final item.
	''' </summary>
	Private _nextItemIndex As Integer
	
	Private Sub DrawListPage(ByRef e As System.Drawing.Printing.PrintPageEventArgs, ByRef lPage As Short)
		Dim g As System.Drawing.Graphics
		Dim x As Integer
		Dim zzz As Integer
		Dim zz As Short
		Dim tempStr As String
		Dim dpbrush As System.Drawing.SolidBrush
		Dim oldFont As Drawing.Font
		Dim CellRect As Drawing.Rectangle
		Dim li As SortableListView
		
		g = e.Graphics
		On Error Resume Next
		
		If AppState.ReportMode Then
			li = My.Forms.ReportViews.lvReport
		ElseIf AppState.ViewIndex = 9 Then
			li = My.Forms.MainForm.lvTask
		Else
			li = My.Forms.MainForm.lvListView
		End If
		
		Dim intMax As Short = li.Columns.Count
		
		Dim colcolumn As New Collection
		
		Dim i As Integer
		' Maps the key "D" plus a display position to the column index, so columns are drawn in
		' on-screen order rather than creation order.
		For i = 0 To (li.Columns.Count - 1)
			colcolumn.Add(i, "D" & CStr(li.Columns.Item(i).DisplayIndex))
		Next 
		
		Dim rs As SortableListView
		rs = li
		
		ReDim _columnEdges(intMax + 1)
		_columnEdges(1) = TableLeft
		x = 0
		' zzz is the sum of all column widths, used to scale each edge.
		For i = 1 To intMax
			zzz = zzz + li.Columns.Item(i - 1).Width
		Next i
		
		' Example: with display widths 100 and 300, TableLeft 50 and TableWidth 800, the edges are
		' 50, 250 and 850.
		For i = 1 To intMax
			x = x + li.Columns.Item(colcolumn.Item("D" & CStr(i - 1))).Width
			_columnEdges(i + 1) = CInt(TableLeft + x / zzz * TableWidth)
		Next 
		
		Dim yyy As Short
		Dim zIsHeader As Boolean
		
		' zIsHeader is always True, so only the Case True branches run.
		zIsHeader = True
		
		Select Case zIsHeader
			
			Case True
				If chkGrid.CheckState = 0 Then
					g.DrawLine(Drawing.Pens.Black, TableLeft, TableTop + CInt(1.5 * RowHeight), TableLeft + TableWidth, TableTop + CInt(1.5 * RowHeight))
				Else
					_rowIndex = 0
					' With the grid on, horizontal lines are drawn until the next row would cross
					' the bottom margin, which leaves _rowIndex holding the row count.
					Do
						g.DrawLine(Drawing.Pens.Gray, TableLeft, TableTop + _rowIndex * RowHeight, TableLeft + TableWidth, TableTop + _rowIndex * RowHeight)
						_rowIndex = _rowIndex + 1
					Loop Until TableTop + (_rowIndex + 1) * RowHeight > PageHeight - BottomMargin
					
					_rowIndex = _rowIndex + 1
					For i = 2 To intMax
						' Vertical lines and the frame stop one row short when page numbers are
						' on, leaving room for the footer.
						g.DrawLine(Drawing.Pens.Gray, _columnEdges(i), TableTop, _columnEdges(i), TableTop + (_rowIndex - 1 - IIf(chkPage.CheckState <> 0, 1, 0)) * RowHeight)
					Next i
					
					g.DrawLine(Drawing.Pens.Black, TableLeft, TableTop + 1 * RowHeight, TableLeft + TableWidth, TableTop + 1 * RowHeight)
					g.DrawRectangle(Drawing.Pens.Black, TableLeft, TableTop, TableWidth, (_rowIndex - 1 - IIf(chkPage.CheckState <> 0, 1, 0)) * RowHeight)
				End If
				
				If chkPage.CheckState <> 0 Then
					Dim sizeTemp As SizeF
					Dim iTemp As Integer
					sizeTemp = e.Graphics.MeasureString(ResourceStrings.GetString(20817, CStr(lPage), "", ""), _printFont)
					iTemp = sizeTemp.Width
					' The page number is centred under the table at FooterOffset above the bottom
					' margin.
					g.DrawString(ResourceStrings.GetString(20817, CStr(lPage), "", ""), _printFont, Drawing.Brushes.Black, (TableWidth / 2) - (iTemp / 2) + TableLeft, PageHeight - BottomMargin - FooterOffset)
				End If
				
				_printFont = VB6.FontChangeBold(_printFont, True)
				For i = 1 To intMax
					If li.Columns.Item(colcolumn.Item("D" & CStr(i - 1))).Text.Trim() = "" Then
						' A header with blank text prints the column's image instead.
						g.DrawImage(My.Forms.MainForm.ImageList1.Images.Item(li.Columns.Item(colcolumn.Item("D" & CStr(i - 1))).ImageKey), _columnEdges(i) + IIf(chkGrid.CheckState <> 0, 2, 0) + 3, TableTop + CellPadding + 2)
					Else
						tempStr = li.Columns.Item(colcolumn.Item("D" & CStr(i - 1))).Text
						g.DrawString(tempStr, _printFont, Drawing.Brushes.Black, New System.Drawing.Rectangle(_columnEdges(i) + IIf(chkGrid.CheckState <> 0, 2, 0), TableTop + CellPadding, _columnEdges(i + 1) - _columnEdges(i), RowHeight))
					End If
					
				Next 
		End Select
		
		' Data starts at row 1 under the grid header, or at row 2 below the single rule drawn at
		' 1.5 rows.
		If chkGrid.CheckState <> 0 Then
			_rowIndex = 1
		Else
			_rowIndex = 2
		End If
		
		_printFont = VB6.FontChangeBold(_printFont, False)
		
		For i = _nextItemIndex To rs.Items.Count - 1
			
			If optSelection.Checked And rs.Items.Item(i).Selected = False Then
				'If not selected or doesn't want to print unselected, don't print this item
			Else
				
				Select Case zIsHeader
					
					Case True
						
						' Each item's bold and strikeout are applied in turn, and the previous
						' font is disposed only when a new one was returned.
						oldFont = _printFont
						_printFont = VB6.FontChangeBold(_printFont, rs.Items.Item(i).Font.Bold)
						If Not oldFont Is _printFont Then oldFont.Dispose()
						oldFont = _printFont
						_printFont = VB6.FontChangeStrikeout(_printFont, rs.Items.Item(i).Font.Strikeout)
						If Not oldFont Is _printFont Then oldFont.Dispose()
						dpbrush = New System.Drawing.SolidBrush(rs.Items.Item(i).ForeColor)
						
						
						For zz = 0 To rs.Columns.Count - 1
							tempStr = li.Items.Item(i).SubItems.Item(colcolumn.Item("D" & zz)).text
							If li.Columns.Item(colcolumn.Item("D" & zz)).Text.Trim() = "" Then
								' In image columns the cell text, minus its first character, is
								' the image key.
								g.DrawImage(My.Forms.MainForm.ImageList1.Images.Item(Mid(tempStr, 2)), _columnEdges(zz + 1) + IIf(chkGrid.CheckState <> 0, 2, 0), _rowIndex * RowHeight + TableTop + CellPadding + 2)
							Else
								CellRect.X = _columnEdges(zz + 1) + IIf(chkGrid.CheckState <> 0, 2, 0)
								CellRect.Y = _rowIndex * RowHeight + TableTop + CellPadding
								If zz = intMax Then
									CellRect.Width = TableWidth - _columnEdges(zz + 1)
								Else
									CellRect.Width = _columnEdges(zz + 2) - _columnEdges(zz + 1)
								End If
								CellRect.Height = RowHeight
								' The cell at display position 1 is indented 20 units for each
								' unit of SubItems(1).Tag.
								If zz = 1 Then
									CellRect.X = CellRect.X + (rs.Items.Item(i).SubItems(1).Tag * 20)
									CellRect.Width = CellRect.Width - (rs.Items.Item(i).SubItems(1).Tag * 20)
								End If
								g.DrawString(tempStr, _printFont, dpbrush, CellRect)
							End If
							
						Next zz
						dpbrush.Dispose()
					Case False
				End Select
				
				_rowIndex = _rowIndex + 1
				' A new page starts when the next row, plus a footer row if page numbers are on,
				' would cross the bottom margin.
				If TableTop + (_rowIndex + 1 + IIf(chkPage.CheckState <> 0, 1, 0)) * RowHeight > PageHeight - BottomMargin Then GoTo ContinuePrint
			End If
		Next i
		
		' The list restarts from the first item while copies remain.
		e.HasMorePages = (_pageNumber2 <> CopiesInput.Value)
		If e.HasMorePages Then
			_pageNumber2 = _pageNumber2 + 1
		Else
			_pageNumber2 = 1
		End If
		lPage = 1
		_nextItemIndex = 0
		
		Exit Sub
		
ContinuePrint: 
		e.HasMorePages = True
		lPage = lPage + 1
		' Item i is already printed, so the next page resumes at i + 1.
		yyy = i + 1
		_nextItemIndex = yyy
	End Sub
End Class
End Namespace
