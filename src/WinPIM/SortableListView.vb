' Hosts a ListView that keeps its rows in its own list, serves them in virtual mode, sorts them by
' a chosen column, and draws items itself. Rows enter through AddItem or AddItems, which fill
' itemList and the name-keyed itemKeys together. ApplySortAndSelection sorts itemList, brings
' VirtualListSize up to date and reselects the remembered row by name, while RetrieveVirtualItem
' hands rows to the control by index. Column clicks set SortColumn and SortDirection before
' resorting. Owner drawing caches image variants per view size and cut state, and uses the tracked
' mouse position to highlight navigation letters.
Namespace WinPIM
Partial Public Class SortableListView
  Inherits System.Windows.Forms.ListView

  ''' <summary>
  ''' A value of -1 means the mouse is outside the control, and DrawNavItem then highlights nothing;
  ''' mouseY is only read while mouseX is 0 or more.
  ''' </summary>
  Private mouseX As Integer                     ' Save X and Y position of the mouse. Needed when drawing items
  Private mouseY As Integer

  Private isSorting As Boolean                              ' To avoid sort routine being called twice

  ''' <summary>
  ''' Zero means not yet measured: UpdateGroupTop fills it once and ClearGroup resets it.
  ''' </summary>
  Private groupTop As Integer                       ' "Width" of an item row, when showing item images.

  ''' <summary>
  ''' Raised after the Ctrl+A key handler has run.
  ''' </summary>
  Public Event SelectAllRequested As SelectAllHandler                                  ' Users edits the list (i.e. by ctrl+a)

  ''' <summary>
  ''' Keys are an optional "CUT_", then "B_" for large icons or "S_" otherwise, then the image key,
  ''' so each faded or overlaid variant is built only once per size.
  ''' </summary>
  Private imageCache As Collection = New Microsoft.VisualBasic.Collection
  ''' <summary>
  ''' A value of -1 means no column has been chosen yet; ApplySortAndSelection resets any
  ''' out-of-range value to 0 before sorting.
  ''' </summary>
  Public SortColumn As Integer = -1
  ''' <summary>
  ''' Starts as None; the comparer treats every value except Descending as ascending.
  ''' </summary>
  Public SortDirection As System.Windows.Forms.SortOrder
  ''' <summary>
  ''' Backing store for virtual mode: entry i is displayed as row i.
  ''' </summary>
  Private itemList As New ArrayList
  ''' <summary>
  ''' Values are empty strings and the keys are item Names; only membership matters here. Item names
  ''' must be unique, because Collection.Add raises an error on a repeated key.
  ''' </summary>
  Private itemKeys As New Collection

  Public Sub New()
    Me.OwnerDraw = True
    Me.Activation = ItemActivation.OneClick
    Me.DoubleBuffered = True
    ' Marks the mouse as outside, so no navigation letter is highlighted before the first
    ' MouseMove.
    Me.mouseX = -1
  End Sub

  ''' <summary>
  ''' Orders ListViewItems by one column. CompareMode 0 compares text, 1 compares sub-item Tags as
  ''' dates, and 2 compares Tags by their difference. Descending order negates the result or swaps
  ''' the operands.
  ''' </summary>
  Private Class ItemComparer
    Implements System.Collections.IComparer

    Public SortColumnIndex As Integer
    Public CompareMode As Integer
    Public Direction As System.Windows.Forms.SortOrder

    ''' <summary>
    ''' A non-empty tooltip takes precedence over the column text.
    ''' </summary>
    Private Function SortText(ByVal item As System.Windows.Forms.ListViewItem) As String
      If item.ToolTipText.Length > 0 Then Return item.ToolTipText
      Return item.SubItems(Me.SortColumnIndex).Text
    End Function

    Public Overridable Function Compare(ByVal x As Object, ByVal y As Object) As Integer Implements System.Collections.IComparer.Compare
      ' Return figure:   1 = x > y,  0 = x = y, -1 = x < y

      Dim l1 = CType(x, System.Windows.Forms.ListViewItem)
      Dim l2 = CType(y, System.Windows.Forms.ListViewItem)

      ' Both Ascending and None take this branch.
      If Me.Direction <> System.Windows.Forms.SortOrder.Descending Then
        Select Case Me.CompareMode
          Case 0
            ' On column 0 each item sorts on its tooltip, or on its text when it has no tooltip.
            If Me.SortColumnIndex = 0 Then
              Return String.Compare(Me.SortText(l1), Me.SortText(l2))
            Else
              Return String.Compare(l1.SubItems(Me.SortColumnIndex).Text, l2.SubItems(Me.SortColumnIndex).Text)
            End If

          Case 1
            ' Date mode reads each sub-item's Tag, not its text, so every row's Tag must hold a
            ' value CDate accepts.
            Return Date.Compare(CDate(l1.SubItems(Me.SortColumnIndex).Tag), CDate(l2.SubItems(Me.SortColumnIndex).Tag))

          Case 2
            ' Only the sign of the difference matters: Tags 5 and 12 give -7, so 5 sorts first.
            Return l1.SubItems(Me.SortColumnIndex).Tag - l2.SubItems(Me.SortColumnIndex).Tag

        End Select

      Else
        Select Case Me.CompareMode
          Case 0
            If Me.SortColumnIndex = 0 Then
              Return -(String.Compare(Me.SortText(l1), Me.SortText(l2)))
            Else
              Return -(String.Compare(l1.SubItems(Me.SortColumnIndex).Text, l2.SubItems(Me.SortColumnIndex).Text))
            End If

          Case 1
            Return -(Date.Compare(CDate(l1.SubItems(Me.SortColumnIndex).Tag), CDate(l2.SubItems(Me.SortColumnIndex).Tag)))

          Case 2
            ' The operands are swapped rather than the result negated: Tags 5 and 12 give 7, so 12
            ' sorts first.
            Return l2.SubItems(Me.SortColumnIndex).Tag - l1.SubItems(Me.SortColumnIndex).Tag

        End Select
      End If
    End Function
  End Class

  ''' <summary>
  ''' Must be paired with EndBatchUpdate, which unlocks redrawing and turns owner drawing back on.
  ''' </summary>
  Public Sub BeginBatchUpdate()   ' Lock redraws
    Me.BeginUpdate()
    Me.OwnerDraw = False   ' To see the progressbar it is required to turn of owner drawing.
  End Sub

  Public Sub EndBatchUpdate()   ' Unlock redraws
    Me.EndUpdate()
    Me.OwnerDraw = True
  End Sub

  Private Sub SortableListView_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
    ' Mono draws the header of columns added while the list was hidden only after a redraw.
    If Me.Visible Then Me.BeginUpdate() : Me.EndUpdate()
  End Sub

  ''' <summary>
  ''' Only virtual lists are sorted here. A second click on the same column flips Ascending to
  ''' Descending and any other direction to Ascending. A new column keeps the current direction,
  ''' with None becoming Ascending. For example, while sorted ascending on column 0, a click on
  ''' column 2 sorts column 2 ascending, and a second click on it sorts descending.
  ''' </summary>
  Private Sub SortableListView_ColumnClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ColumnClickEventArgs) Handles Me.ColumnClick
    If Not Me.VirtualMode Then
      Exit Sub
    End If

    If e.Column = Me.SortColumn Then
      If Me.SortDirection <> SortOrder.Ascending Then
        Me.SortDirection = SortOrder.Ascending
      Else
        Me.SortDirection = SortOrder.Descending
      End If
    Else
      Me.SortColumn = e.Column
      If Me.SortDirection = SortOrder.None Then Me.SortDirection = SortOrder.Ascending
    End If

    If Me.SortColumn < 0 Then Me.SortColumn = 0
    Me.ApplySortAndSelection()
  End Sub

  Private Sub SortableListView_DrawColumnHeader(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewColumnHeaderEventArgs) Handles Me.DrawColumnHeader
    ' Headers keep the system look; only items are owner drawn.
    e.DrawDefault = True
  End Sub

  Private Sub SortableListView_DrawItem(ByVal sender As Object, ByVal e As System.Windows.Forms.DrawListViewItemEventArgs) Handles Me.DrawItem
    ' The control named "lvNav" draws navigation letters, and every other name draws ordinary
    ' rows.
    If Me.Name = "lvNav" Then
      Me.DrawNavItem(e)
    Else
      Me.DrawListItem(e)
    End If
  End Sub

  Private Sub SortableListView_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
    ' Ctrl-A select all items
    If (e.Control And e.KeyCode = Keys.A) Then
      Class5.SelectAllItems(CType(Me, System.Windows.Forms.Control))
      RaiseEvent SelectAllRequested()
    End If
  End Sub

  Private Sub SortableListView_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.MouseLeave
    Me.mouseX = -1
  End Sub

  Private Sub SortableListView_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
    Me.mouseX = e.X
    Me.mouseY = e.Y
  End Sub

  ''' <summary>
  ''' Scans Items in index order and returns Nothing when no item is selected; in virtual mode each
  ''' Items(i) is supplied by RetrieveVirtualItem.
  ''' </summary>
  Public Function GetFirstSelectedItem() As System.Windows.Forms.ListViewItem
    Dim i As Integer
    For i = 0 To Me.Items.Count - 1
      If Me.Items(i).Selected Then Return Me.Items(i)
    Next
    Return Nothing
  End Function

  ''' <summary>
  ''' Builds the cached bitmap for this key, view size and cut state on first use, then draws it
  ''' unscaled at x, y. Keys starting with "GHOSTED_" fetch the image named by the rest of the key
  ''' and stamp the shortcut overlay on it. Images of cut items are passed through
  ''' Class5.BMPisTransparent with 128 before being cached under a "CUT_" key.
  ''' </summary>
  Private Sub DrawItemImage(ByVal e As DrawListViewItemEventArgs, ByVal imageKey As String, ByVal x As Integer, ByVal y As Integer)
    Dim sizePrefix As String
    Dim cutPrefix As String

    If Me.View = View.LargeIcon Then
      sizePrefix = "B_"
    Else
      sizePrefix = "S_"
    End If

    ' Only the item's own image key counts as cut. Otherwise cutPrefix stays Nothing, which
    ' concatenates as an empty string, so the lookup at the end uses the plain key.
    If Me.IsCutItem(e.Item) And imageKey = e.Item.ImageKey Then
      cutPrefix = "CUT_"

      If Me.imageCache.Contains(cutPrefix & sizePrefix & imageKey) = False Then
        Dim image As Bitmap

        If Not imageKey Like "GHOSTED_*" Then
          If sizePrefix <> "B_" Then
            image = CType(Me.SmallImageList.Images(imageKey), Bitmap)
          Else
            image = CType(Me.LargeImageList.Images(imageKey), Bitmap)
          End If
        Else
          If sizePrefix <> "B_" Then
            ' Mid from position 9 drops the eight characters of "GHOSTED_", so "GHOSTED_doc"
            ' fetches "doc".
            image = CType(Me.SmallImageList.Images(Mid(imageKey, 9)), Bitmap)
          Else
            image = CType(Me.LargeImageList.Images(Mid(imageKey, 9)), Bitmap)
          End If

          Me.AddShortcutOverlay(image, (sizePrefix <> "B_"))
        End If

        Class5.BMPisTransparent(image, 128)
        Me.imageCache.Add(image, cutPrefix & sizePrefix & imageKey)
      End If

    Else
      If Me.imageCache.Contains(sizePrefix & imageKey) = False Then
        If imageKey Like "GHOSTED_*" Then
          Dim bmp As Bitmap

          If sizePrefix <> "B_" Then
            bmp = CType(Me.SmallImageList.Images(Mid(imageKey, 9)), Bitmap)
          Else
            bmp = CType(Me.LargeImageList.Images(Mid(imageKey, 9)), Bitmap)
          End If

          Me.AddShortcutOverlay(bmp, (sizePrefix <> "B_"))
          Me.imageCache.Add(bmp, sizePrefix & imageKey)
        ElseIf sizePrefix <> "B_" Then
          Me.imageCache.Add(Me.SmallImageList.Images(imageKey), sizePrefix & imageKey)
        Else
          Me.imageCache.Add(Me.LargeImageList.Images(imageKey), sizePrefix & imageKey)
        End If
      End If
    End If

    ' The same key that the branches above filled, so the entry exists by this point.
    e.Graphics.DrawImageUnscaled(DirectCast(Me.imageCache.Item(cutPrefix & sizePrefix & imageKey), System.Drawing.Image), x, y)
  End Sub

  ''' <summary>
  ''' lvListView reads clipboard slot 1 and lvInfo reads slot 4. Any other name leaves clipboardId
  ''' at 0 and is never cut. An item counts as cut when its Name is in the stored entry and that
  ''' entry's Mode is 2.
  ''' </summary>
  Private Function IsCutItem(ByVal item As ListViewItem) As Boolean
    Dim clipboardId As Integer
    ' Compare itema with preserved clipboard content

    Select Case Me.Name
      Case "lvListView" : clipboardId = 1
      Case "lvInfo" : clipboardId = 4
    End Select

    ' The Integer converts to True when it is non-zero, so slot 0 skips the lookup.
    If clipboardId AndAlso Class5.collection_0.Contains("Clipboard_" & clipboardId) Then
      Dim entry As Class5.FolderType_Info = CType(Class5.collection_0("Clipboard_" & clipboardId), Class5.FolderType_Info)
      If entry.collection_0.Contains(item.Name) And entry.Mode = 2 Then Return True
    End If

    Return False
  End Function

  ''' <summary>
  ''' Draws the "Shortcut" image of the matching list unscaled at the top-left corner, directly onto
  ''' the given bitmap.
  ''' </summary>
  Private Sub AddShortcutOverlay(ByRef image As Bitmap, ByVal small As Boolean)
    ' Puts Microsofts shortcut icon on an Image

    Dim overlay As Bitmap
    If small Then
      overlay = CType(Me.SmallImageList.Images("Shortcut"), Bitmap)
    Else
      overlay = CType(Me.LargeImageList.Images("Shortcut"), Bitmap)
    End If

    Using g As Graphics = Graphics.FromImage(image)
      g.DrawImageUnscaled(overlay, 0, 0)
    End Using

  End Sub

  ''' <summary>
  ''' Records the smallest Y position among the items of the first group that has any; for example,
  ''' Y values 40, 24 and 56 give 24. A value of 0 in n means unset, so the first item always seeds
  ''' it.
  ''' </summary>
  Public Sub UpdateGroupTop()
    If Me.groupTop > 0 Then Exit Sub   ' Image height is known.

    ' Find first group with items
    Dim i As Integer
    For i = 0 To Me.Groups.Count - 1
      If Me.Groups(i).Items.Count Then Exit For
    Next

    ' The loop leaves i equal to Groups.Count only when it finds no non-empty group.
    If i = Me.Groups.Count Then Exit Sub   ' No groups contains items; i.e. no items.

    With Me.Groups(i).Items
      Dim n As Integer = 0

      ' Reuses i, which is safe because the group has already been taken by the With block.
      For i = 0 To .Count - 1
        If n = 0 Or n > .Item(i).Position.Y Then n = .Item(i).Position.Y
      Next

      Me.groupTop = n
    End With
  End Sub

  Public Function GetNativeMessageResult() As Integer
    ' The count that message 4146 (LVM_GETSELECTEDCOUNT) returns, read from the control itself.
    Return Me.SelectedIndices.Count
  End Function

  ''' <summary>
  ''' Needed after a change of view or group layout, since UpdateGroupTop returns early while the
  ''' value is non-zero.
  ''' </summary>
  Public Sub ClearGroup()
    ' The group top is measured again by the next UpdateGroupTop, as after a change of view.
    Me.groupTop = 0
  End Sub

  Public Sub ApplySort()
    ' Rows held in itemList are sorted by ApplySortAndSelection; rows added to Items by the
    ' ListViewItemSorter that the column click set.
    If Me.VirtualMode Then
      Me.ApplySortAndSelection()
    ElseIf Me.ListViewItemSorter IsNot Nothing Then
      Me.Sort()
    End If
  End Sub

  Public Sub TranslateIDFind(ByVal text As String)
    ' Selects and shows the first item whose text starts with the given text (a letter of lvNav).
    If Me.Items.Count = 0 Then Exit Sub
    ' Searches by prefix, from index 0, including sub-items; in virtual mode this raises
    ' SearchForVirtualItem.
    Dim item As ListViewItem = Me.FindItemWithText(text, False, 0, True)
    If item Is Nothing Then Exit Sub
    Me.SelectedIndices.Clear()
    item.Selected = True
    Me.FocusedItem = item
    item.EnsureVisible()
  End Sub

  Private Sub DrawNavItem(ByVal e As DrawListViewItemEventArgs)
    ' A letter of the navigation bar, centred; the one under the mouse is highlighted.
    Dim textColor As Color = Me.ForeColor
    If Me.mouseX >= 0 AndAlso e.Bounds.Contains(Me.mouseX, Me.mouseY) Then
      e.Graphics.FillRectangle(SystemBrushes.Highlight, e.Bounds)
      textColor = SystemColors.HighlightText
    Else
      e.DrawBackground()
    End If
    TextRenderer.DrawText(e.Graphics, e.Item.Text, Me.Font, e.Bounds, textColor, TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine Or TextFormatFlags.NoPrefix)
  End Sub

  Private Sub DrawListItem(ByVal e As DrawListViewItemEventArgs)
    ' The row background (highlighted when selected), the item's image through the image cache, so
    ' cut items show faded, and its texts: in Details view each sub-item in its column.
    Dim textColor As Color = e.Item.ForeColor
    If e.Item.Selected Then
      e.Graphics.FillRectangle(SystemBrushes.Highlight, e.Bounds)
      textColor = SystemColors.HighlightText
    Else
      e.DrawBackground()
    End If

    Dim images As ImageList = Me.SmallImageList
    If Me.View = View.LargeIcon Then images = Me.LargeImageList
    Dim icon As Rectangle = e.Item.GetBounds(ItemBoundsPortion.Icon)
    If images IsNot Nothing Then
      ' Centres the image in the icon area; for example, an icon width of 20 and an image width of
      ' 16 give an offset of 2.
      Dim x As Integer = icon.X + (icon.Width - images.ImageSize.Width) \ 2
      Dim y As Integer = icon.Y + (icon.Height - images.ImageSize.Height) \ 2
      ' Only images named by key go through the cache and can appear faded; index-based images are
      ' drawn as they are.
      If e.Item.ImageKey <> "" Then
        Me.DrawItemImage(e, e.Item.ImageKey, x, y)
      ElseIf e.Item.ImageIndex >= 0 Then
        images.Draw(e.Graphics, x, y, e.Item.ImageIndex)
      End If
    End If

    Dim flags As TextFormatFlags = TextFormatFlags.NoPrefix Or TextFormatFlags.EndEllipsis
    If Me.View = View.LargeIcon Then
      TextRenderer.DrawText(e.Graphics, e.Item.Text, e.Item.Font, e.Item.GetBounds(ItemBoundsPortion.Label), textColor, flags Or TextFormatFlags.HorizontalCenter Or TextFormatFlags.WordBreak)
    ElseIf Me.View <> View.Details Then
      TextRenderer.DrawText(e.Graphics, e.Item.Text, e.Item.Font, e.Item.GetBounds(ItemBoundsPortion.Label), textColor, flags Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine)
    Else
      Dim i As Integer
      ' Draws only the columns that both the row and the view have: 5 sub-items under 3 columns
      ' draws 3 cells.
      For i = 0 To Math.Min(e.Item.SubItems.Count, Me.Columns.Count) - 1
        Dim cell As Rectangle = e.Item.SubItems(i).Bounds
        ' Column 0 uses the label bounds so its text starts after the icon.
        If i = 0 Then cell = e.Item.GetBounds(ItemBoundsPortion.Label)
        Dim align As TextFormatFlags = TextFormatFlags.Left
        If Me.Columns(i).TextAlign = HorizontalAlignment.Right Then align = TextFormatFlags.Right
        If Me.Columns(i).TextAlign = HorizontalAlignment.Center Then align = TextFormatFlags.HorizontalCenter
        Dim cellColor As Color = textColor
        Dim cellFont As Font = e.Item.Font
        ' Per-cell fonts and colours apply only when the item allows them, and a selected row
        ' keeps the highlight text colour in every cell.
        If Not e.Item.UseItemStyleForSubItems Then
          cellFont = e.Item.SubItems(i).Font
          If Not e.Item.Selected Then cellColor = e.Item.SubItems(i).ForeColor
        End If
        TextRenderer.DrawText(e.Graphics, e.Item.SubItems(i).Text, cellFont, cell, cellColor, flags Or align Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine)
      Next
    End If
  End Sub

  ''' <summary>
  ''' Does not change VirtualListSize; the new row appears after the next ApplySortAndSelection.
  ''' </summary>
  Public Sub AddItem(ByVal item As ListViewItem)
    Me.itemList.Add(item)
    Me.itemKeys.Add("", item.Name)
  End Sub

  ''' <summary>
  ''' A key lookup, not a scan of itemList.
  ''' </summary>
  Public Function ContainsItem(ByVal name As String) As Boolean
    Return Me.itemKeys.Contains(name)
  End Function

  Public Sub AddItems(ByVal items() As ListViewItem)
    Me.itemList.AddRange(items)
    Dim i As Integer
    For i = 0 To items.Length - 1
      Me.itemKeys.Add("", items(i).Name)
    Next

  End Sub

  ''' <summary>
  ''' Finds the row by a linear scan of itemList and returns Nothing when no Name matches.
  ''' </summary>
  Public Function GetItemByName(ByVal name As String) As ListViewItem
    ' Name must be part 2 from the Tag field

    Dim n As Integer = Me.IndexOfItem(name)

    If n < 0 Then Return Nothing
    Return CType(Me.itemList(n), ListViewItem)
  End Function

  Private Function IndexOfItem(ByVal name As String) As Integer
    Dim i As Integer
    For i = 0 To Me.itemList.Count - 1
      With CType(Me.itemList(i), ListViewItem)
        If .Name = name Then Return i
      End With
    Next

    Return -1
  End Function

  ''' <summary>
  ''' Removes the key before the list entry and leaves VirtualListSize unchanged.
  ''' </summary>
  Public Sub RemoveItemAt(ByVal index As Integer)
    Dim t As ListViewItem = CType(Me.itemList(index), ListViewItem)
    Me.itemKeys.Remove(t.Name)
    Me.itemList.RemoveAt(index)

  End Sub

  Public Delegate Sub SelectAllHandler()

  ''' <summary>
  ''' Each item's Name is matched without its first two characters, so every Name must be at least
  ''' two characters long. Wrapping the list in commas matches whole tokens: keys "12,7" become
  ''' ",12,7,", so "X_7" matches ",7," and "X_17" does not.
  ''' </summary>
  Public Sub RemoveItemsByKeys(ByVal keys As String)
    ' keys: Comma delimeted list of names to be removed

    keys = "," & keys & ","

    Dim i As Integer
    Dim removedCount As Integer
    Dim removedBefore As Integer

    Dim n As Integer = -1
    If Not Me.FocusedItem Is Nothing Then n = Me.FocusedItem.Index

    With Me.itemList
      ' Walks backwards so that RemoveAt does not shift the entries still to be checked.
      For i = .Count - 1 To 0 Step -1
        If keys.IndexOf("," & CType(.Item(i), ListViewItem).Name.Substring(2) & ",") >= 0 Then
          Me.itemKeys.Remove(CType(.Item(i), ListViewItem).Name)
          .RemoveAt(i)

          removedCount += 1
          ' Counts removed rows above the focused one; for example, with focus on row 5 and rows 1
          ' and 3 removed, focus later moves to row 3.
          If i < n Then removedBefore += 1
        End If
      Next
    End With

    If removedCount = 0 Then Exit Sub   ' Nothing to remove

    ' Shrinks the virtual size by exactly the number of rows removed, keeping it equal to
    ' itemList.Count when the two matched before.
    Me.VirtualListSize -= removedCount
    Me.SelectedIndices.Clear()

    If Me.FocusedItem Is Nothing Then
      ' With no focused row, focus goes to the last remaining row.
      If Me.itemList.Count > 0 Then Me.FocusedItem = Me.Items(Me.itemList.Count - 1)
    Else
      If removedBefore > 0 AndAlso Me.itemList.Count > 0 Then
        Me.FocusedItem = Me.Items(Math.Min(n - removedBefore, Me.itemList.Count - 1))
      End If
    End If
  End Sub

  ''' <summary>
  ''' Returns False when no item has this Name and leaves the list untouched.
  ''' </summary>
  Public Function RemoveItemByName(ByVal name As String) As Boolean
    ' Name must be part 2 from the Tag field

    Dim n As Integer = Me.IndexOfItem(name)
    If n < 0 Then Return False

    Me.RemoveItemAt(n)
    Return True

  End Function


  ''' <summary>
  ''' Empties both stores and the virtual size together, so the three stay in step.
  ''' </summary>
  Public Sub ClearItems()
    Me.itemList.Clear()
    Me.itemKeys.Clear()
    Me.VirtualListSize = 0
  End Sub

  Public Sub ApplySortAndSelection()
    ' Sort and display items

    Dim selectedName As String

    ' The row is remembered by name because its index changes during the sort.
    If Not Me.FocusedItem Is Nothing Then
      selectedName = Me.FocusedItem.Name
    ElseIf Me.SelectedIndices.Count Then
      selectedName = CType(Me.itemList(Me.SelectedIndices.Item(0)), ListViewItem).Name
    End If

    If Me.itemList.Count Then
      Dim comp As New ItemComparer

      ' An out-of-range column, including the initial -1, falls back to column 0.
      If Me.SortColumn >= Me.Columns.Count Or Me.SortColumn < 0 Then Me.SortColumn = 0
      comp.SortColumnIndex = Me.SortColumn
      comp.Direction = Me.SortDirection

      ' The column header's Tag picks the compare mode: "Date" gives 1, "Number" gives 2, and
      ' anything else, including no Tag, compares text.
      If Me.Columns.Item(Me.SortColumn).Tag = "Date" Then
        comp.CompareMode = 1

      ElseIf Me.Columns.Item(Me.SortColumn).Tag = "Number" Then
        comp.CompareMode = 2

      Else
        comp.CompareMode = 0
      End If

      Me.itemList.Sort(comp)
      Me.Refresh()   ' Used to show the new sortorder
    End If

    ' No change if the items have not changed
    If Me.VirtualListSize <> Me.itemList.Count Then Me.VirtualListSize = Me.itemList.Count

    If selectedName <> "" Then     ' No selected item otherwise
      Me.SelectedIndices.Clear()     ' To avoid calling ItemSelectionChanged() twice

      ' The position after sorting; it is looked up by name because the index stored before the
      ' sort is no longer valid.
      Dim index As Integer = Me.IndexOfItem(selectedName)
      Me.SelectedIndices.Add(index)
      Me.FocusedItem = CType(Me.itemList(index), ListViewItem)
      Me.itemList(index).EnsureVisible()
    End If

  End Sub

  ''' <summary>
  ''' Each index below VirtualListSize must have an entry in itemList.
  ''' </summary>
  Private Sub SortableListView_RetrieveVirtualItem(ByVal sender As Object, ByVal e As System.Windows.Forms.RetrieveVirtualItemEventArgs) Handles Me.RetrieveVirtualItem
    e.Item = CType(Me.itemList(e.ItemIndex), ListViewItem)
  End Sub

  ''' <summary>
  ''' Matches the first row in list order whose text starts with the search text, ignoring case.
  ''' When no row matches, e.Index is left as the control set it.
  ''' </summary>
  Private Sub SortableListView_SearchForVirtualItem(ByVal sender As Object, ByVal e As System.Windows.Forms.SearchForVirtualItemEventArgs) Handles Me.SearchForVirtualItem
    Dim searchText As String = e.Text.ToLower()
    Dim i As Integer
    For i = 0 To Me.itemList.Count - 1
      With CType(Me.itemList(i), ListViewItem)
        If .Text.ToLower().StartsWith(searchText) Then Exit For
      End With
    Next

    If i < Me.itemList.Count Then
      e.Index = i
    End If
  End Sub

End Class
End Namespace
