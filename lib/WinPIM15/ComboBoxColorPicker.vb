Namespace WinPIM15
    ''' <summary>
    ''' A drop-down list of colours: the first entry stands for DefaultColor, then the standard
    ''' colours, and the last opens the colour dialog for any other. SelectedColor is the chosen
    ''' colour (Color.Empty for the default entry); SelectionChanged is raised when the user picks.
    ''' The highlighted entry is painted with a gradient and its name in TextHoverColor.
    ''' </summary>
    Public Class ComboBoxColorPicker
        Inherits ComboBox

        Public Event SelectionChanged()

        ''' <summary>
        ''' Standard colours shown after the default entry at index 0 and before "...", in this
        ''' order.
        ''' </summary>
        Private Shared ReadOnly Standard() As Color = {Color.Black, Color.White, Color.Maroon, Color.Red, Color.Orange, Color.Yellow,
            Color.Olive, Color.Green, Color.Lime, Color.Teal, Color.Aqua, Color.Navy, Color.Blue, Color.Purple, Color.Fuchsia, Color.Gray, Color.Silver}
        Private selected As Color = Color.Empty
        Private defaultValue As Color = SystemColors.Window
        ''' <summary>
        ''' Set while ShowSelection changes SelectedIndex, so OnSelectedIndexChanged ignores that
        ''' change and raises no SelectionChanged; setting SelectedColor from code therefore raises
        ''' no event.
        ''' </summary>
        Private updating As Boolean

        Public Property GradientStartColor As Color = Color.White
        Public Property GradientEndColor As Color = Color.White
        Public Property TextHoverColor As Color = Color.Blue

        Public Sub New()
            DropDownStyle = ComboBoxStyle.DropDownList
            DrawMode = DrawMode.OwnerDrawFixed
            Items.Add(Color.Empty)
            For Each c As Color In Standard
                Items.Add(c)
            Next
            Items.Add("...")
            ShowSelection()
        End Sub

        Public Property DefaultColor() As Color
            Get
                Return defaultValue
            End Get
            Set(ByVal value As Color)
                defaultValue = value
                ' Repaints so the swatch of the default entry shows the new colour.
                Invalidate()
            End Set
        End Property

        Public Property SelectedColor() As Color
            Get
                Return selected
            End Get
            Set(ByVal value As Color)
                selected = value
                ShowSelection()
            End Set
        End Property

        ' Selects the entry of the colour, adding it before "..." when it is not listed.
        Private Sub ShowSelection()
            updating = True
            Dim index As Integer = -1
            ' Stops before the last item, which is always the "..." string.
            For i As Integer = 0 To Items.Count - 2
                ' ARGB alone would match Color.Empty with transparent black (both 0), so IsEmpty
                ' must also agree; a custom Color.FromArgb(255, 0, 0) still selects the Red entry
                ' instead of adding a duplicate.
                If TypeOf Items(i) Is Color AndAlso DirectCast(Items(i), Color).ToArgb() = selected.ToArgb() AndAlso DirectCast(Items(i), Color).IsEmpty = selected.IsEmpty Then index = i : Exit For
            Next
            If index < 0 Then
                index = Items.Count - 1
                ' Inserting at Count - 1 keeps "..." last; each unlisted colour adds one entry
                ' that stays in the list.
                Items.Insert(index, selected)
            End If
            SelectedIndex = index
            updating = False
        End Sub

        Protected Overrides Sub OnSelectedIndexChanged(ByVal e As EventArgs)
            MyBase.OnSelectedIndexChanged(e)
            ' Index -1 means no entry is chosen, so there is nothing to read.
            If updating OrElse SelectedIndex < 0 Then Return
            If TypeOf SelectedItem Is Color Then
                selected = DirectCast(SelectedItem, Color)
            Else
                ' The "..." entry: the dialog opens on the current colour, or on DefaultColor for
                ' the default entry.
                Using dialog As New ColorDialog
                    dialog.Color = If(selected.IsEmpty, defaultValue, selected)
                    If dialog.ShowDialog(Me) = DialogResult.OK Then selected = dialog.Color
                End Using
                ' Moves the selection off "..." to the colour's entry; after Cancel that is the
                ' previous colour.
                ShowSelection()
            End If
            RaiseEvent SelectionChanged()
        End Sub

        Protected Overrides Sub OnDrawItem(ByVal e As DrawItemEventArgs)
            If e.Index < 0 Then Return
            ' Selected marks the highlighted entry of the open list and the closed box when it has
            ' the focus.
            Dim hot As Boolean = (e.State And DrawItemState.Selected) <> 0
            If hot Then
                Using brush As New Drawing2D.LinearGradientBrush(e.Bounds, GradientStartColor, GradientEndColor, Drawing2D.LinearGradientMode.Vertical)
                    e.Graphics.FillRectangle(brush, e.Bounds)
                End Using
            Else
                e.DrawBackground()
            End If
            Dim item As Object = Items(e.Index)
            Dim textLeft As Integer = e.Bounds.Left + 2
            If TypeOf item Is Color Then
                Dim c As Color = DirectCast(item, Color)
                ' The default entry is painted and named after DefaultColor, for example "Window"
                ' for the initial value.
                If c.IsEmpty Then c = defaultValue
                ' A 24-pixel-wide swatch inset by 2; the extra pixel taken off the height leaves
                ' room for the outline, which DrawRectangle draws one pixel past the box.
                Dim box As New Rectangle(e.Bounds.Left + 2, e.Bounds.Top + 2, 24, e.Bounds.Height - 5)
                Using brush As New SolidBrush(c)
                    e.Graphics.FillRectangle(brush, box)
                End Using
                e.Graphics.DrawRectangle(Pens.Gray, box)
                textLeft = box.Right + 4
                ' Unnamed colours from the dialog have a hex ARGB string as their Name, such as
                ' "ff123456".
                item = c.Name
            End If
            TextRenderer.DrawText(e.Graphics, CStr(item), Font, New Point(textLeft, e.Bounds.Top + 1), If(hot, TextHoverColor, ForeColor))
        End Sub
    End Class
End Namespace
