' Stand-in for the ribbon library Divelements.SandRibbon, which cannot be had here: the elements
' that hold others (menus, popups, chunks, strips, the gallery combo box).
Namespace Divelements.SandRibbon

    ''' <summary>A list of menu items inside a popup or a menu item.</summary>
    Public Class Menu
        Inherits WidgetBase

        Protected Overrides ReadOnly Property IsGroup As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    ''' <summary>A row or column of small buttons inside a chunk.</summary>
    Public Class StripLayout
        Inherits WidgetBase

        Public Property LayoutDirection As LayoutDirection

        Protected Overrides ReadOnly Property IsGroup As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    Public Class ButtonGroup
        Inherits WidgetBase

        Protected Overrides ReadOnly Property IsGroup As Boolean
            Get
                Return True
            End Get
        End Property
    End Class

    ''' <summary>
    ''' A drop-down opened by a button. BeforePopup is raised just before it opens, so handlers can
    ''' set Checked, Visible and Text of its items; it is then filled again from its items.
    ''' </summary>
    Public Class Popup
        Inherits WidgetBase

        Friend ReadOnly DropDown As New ToolStripDropDownMenu()

        Public Event BeforePopup As EventHandler(Of BeforePopupEventArgs)

        Public Sub New()
            DropDown.Renderer = Rendering.RibbonRenderer.Strips
        End Sub

        ''' <summary>Raised by the opening button before its drop-down checks for items, so an empty popup can fill itself.</summary>
        Friend Sub Opening()
            RaiseEvent BeforePopup(Me, New BeforePopupEventArgs())
            ItemsChanged()
        End Sub

        Friend Overrides Sub ItemsChanged()
            FillMenu(DropDown.Items, Items)
        End Sub
    End Class

    ''' <summary>A popup shown on its own, for example as a context menu.</summary>
    Public Class ContextPopup
        Inherits Popup

        Public Property Manager As RibbonManager

        ''' <summary>Opens the popup at location, given in control's client coordinates.</summary>
        Public Sub ShowStandalone(ByVal control As Control, ByVal location As Point, ByVal extra As Boolean)
            Opening()
            DropDown.Show(control, location)
        End Sub
    End Class

    ''' <summary>
    ''' A search box with a gallery of earlier entries: a text box and an arrow that opens the
    ''' gallery. Picking an entry puts its text in the box and raises SelectedItemChanged.
    ''' </summary>
    Public Class ComboBox
        Inherits WidgetBase

        Private ReadOnly _box As New ToolStripTextBox()
        Private ReadOnly _arrow As New ToolStripDropDownButton()
        Private _selected As GalleryButton

        Public Event BeforeDropDown As EventHandler
        Public Event SelectedItemChanged As EventHandler
        Public Event TextBoxKeyUp As KeyEventHandler

        Public Sub New()
            _box.Tag = Me
            _box.AutoSize = False
            _box.Width = 120
            _arrow.Tag = Me
            _arrow.DropDown.Renderer = Rendering.RibbonRenderer.Strips
            AddHandler _box.KeyUp, Sub(sender, e) RaiseEvent TextBoxKeyUp(Me, e)
            AddHandler _arrow.DropDownOpening, Sub(sender, e) RaiseEvent BeforeDropDown(Me, EventArgs.Empty)
            AddHandler _arrow.DropDownItemClicked, Sub(sender, e) SelectedItem = TryCast(e.ClickedItem.Tag, GalleryButton)
        End Sub

        Public ReadOnly Property TextBox As TextBox
            Get
                Return _box.TextBox
            End Get
        End Property

        Public Property SelectedItem As GalleryButton
            Get
                Return _selected
            End Get
            Set(ByVal value As GalleryButton)
                _selected = value
                If value IsNot Nothing Then _box.Text = value.Text
                RaiseEvent SelectedItemChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Friend Overrides Function ToolItems() As IEnumerable(Of ToolStripItem)
            _box.Available = Visible
            _arrow.Available = Visible
            Return New ToolStripItem() {_box, _arrow}
        End Function

        Friend Overrides Sub Refresh()
            _box.Available = Visible
            _arrow.Available = Visible
            _box.Enabled = Enabled
            _arrow.Enabled = Enabled
        End Sub

        Friend Overrides Sub ItemsChanged()
            FillMenu(_arrow.DropDownItems, Items)
        End Sub
    End Class

    ''' <summary>The small buttons shown beside the ribbon's tabs.</summary>
    Public Class QuickAccessToolBar
        Inherits WidgetBase

        Friend Owner As Ribbon

        Protected Overrides ReadOnly Property IsGroup As Boolean
            Get
                Return True
            End Get
        End Property

        Friend Overrides Sub ItemsChanged()
            If Owner IsNot Nothing Then Owner.FillHeader()
        End Sub
    End Class

    ''' <summary>One part of a status bar: its main (left) or extended (right) strip.</summary>
    Public Class StatusBarStrip
        Inherits WidgetBase

        Private _drawSeparators As Boolean = True
        Friend Owner As StatusBar

        Protected Overrides ReadOnly Property IsGroup As Boolean
            Get
                Return True
            End Get
        End Property

        Public Property DrawSeparators As Boolean
            Get
                Return _drawSeparators
            End Get
            Set(ByVal value As Boolean)
                _drawSeparators = value
                ItemsChanged()
            End Set
        End Property

        ''' <summary>The main strip also spans the free space up to the extended strip.</summary>
        Public Overrides ReadOnly Property Bounds As Rectangle
            Get
                Dim r As Rectangle = MyBase.Bounds
                If Owner Is Nothing OrElse Owner.MainStrip IsNot Me OrElse Owner.Filler.Owner Is Nothing Then Return r
                Return If(r.IsEmpty, Owner.Filler.Bounds, Rectangle.Union(r, Owner.Filler.Bounds))
            End Get
        End Property

        Friend Overrides Function ToolItems() As IEnumerable(Of ToolStripItem)
            Dim shown As List(Of ToolStripItem) = MyBase.ToolItems().ToList()
            If Not _drawSeparators Then Return shown
            Dim withLines As New List(Of ToolStripItem)
            For Each t As ToolStripItem In shown
                If withLines.Count > 0 Then withLines.Add(New ToolStripSeparator())
                withLines.Add(t)
            Next
            Return withLines
        End Function

        Friend Overrides Sub ItemsChanged()
            If Owner IsNot Nothing Then Owner.Fill()
        End Sub
    End Class

    ''' <summary>A captioned group of buttons on a ribbon tab.</summary>
    Public Class RibbonChunk
        Inherits WidgetBase

        Private _furtherOptions As Boolean = True
        Friend ReadOnly Panel As ChunkPanel

        Public Event ShowFurtherOptions As EventHandler

        Public Sub New()
            Panel = New ChunkPanel(Me)
        End Sub

        ''' <summary>Shows the small button at the caption's right that raises ShowFurtherOptions.</summary>
        Public Property FurtherOptions As Boolean
            Get
                Return _furtherOptions
            End Get
            Set(ByVal value As Boolean)
                _furtherOptions = value
                Panel.Invalidate()
            End Set
        End Property

        Friend Overrides Sub Refresh()
            Panel.Visible = Visible
            Panel.Fit()
            Panel.Invalidate()
        End Sub

        Friend Overrides Sub ItemsChanged()
            Panel.Fill()
        End Sub

        Friend Sub RaiseShowFurtherOptions()
            RaiseEvent ShowFurtherOptions(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>The control that shows a chunk: its items on a strip, its caption below.</summary>
    Friend Class ChunkPanel
        Inherits Panel

        Private Const CaptionHeight As Integer = 17
        Private ReadOnly _chunk As RibbonChunk
        Private ReadOnly _strip As New ToolStrip()

        Public Sub New(ByVal chunk As RibbonChunk)
            _chunk = chunk
            DoubleBuffered = True
            Padding = New System.Windows.Forms.Padding(1, 1, 1, CaptionHeight)
            _strip.Dock = DockStyle.Fill
            _strip.GripStyle = ToolStripGripStyle.Hidden
            _strip.CanOverflow = False
            _strip.Renderer = Rendering.RibbonRenderer.Strips
            AddHandler _strip.Layout, Sub(sender, e) Fit()
            Controls.Add(_strip)
        End Sub

        Public Sub Fill()
            _strip.SuspendLayout()
            _strip.Items.Clear()
            For Each w As WidgetBase In _chunk.Items
                For Each t As ToolStripItem In w.ToolItems()
                    _strip.Items.Add(t)
                Next
            Next
            _strip.ResumeLayout()
            Fit()
        End Sub

        ''' <summary>Makes the panel as wide as its visible items or its caption.</summary>
        Public Sub Fit()
            Dim w As Integer = _strip.Padding.Horizontal
            For Each t As ToolStripItem In _strip.Items
                If t.Available Then w += t.GetPreferredSize(Size.Empty).Width + t.Margin.Horizontal
            Next
            w = Math.Max(w, TextRenderer.MeasureText(_chunk.Text, Font).Width + 20) + Padding.Horizontal
            If Width <> w Then Width = w
        End Sub

        Private ReadOnly Property MoreBox As Rectangle
            Get
                Return New Rectangle(Width - 15, Height - CaptionHeight + 3, 11, 11)
            End Get
        End Property

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            Dim colours As Rendering.RibbonColorTable = Rendering.RibbonRenderer.Current.ColorTable
            Dim caption As New Rectangle(1, Height - CaptionHeight, Math.Max(Width - 2, 1), CaptionHeight - 1)
            Using b As New Drawing2D.LinearGradientBrush(caption, colours.RibbonChunkTextArea1, colours.RibbonChunkTextArea2, 90.0F)
                e.Graphics.FillRectangle(b, caption)
            End Using
            TextRenderer.DrawText(e.Graphics, _chunk.Text, Font, caption, colours.RibbonText,
                TextFormatFlags.HorizontalCenter Or TextFormatFlags.VerticalCenter Or TextFormatFlags.SingleLine)
            Using p As New Pen(colours.ButtonGroupEdge2)
                e.Graphics.DrawRectangle(p, 0, 0, Width - 1, Height - 1)
                If _chunk.FurtherOptions Then
                    Dim r As Rectangle = MoreBox
                    e.Graphics.DrawLine(p, r.Left, r.Top, r.Right, r.Top)
                    e.Graphics.DrawLine(p, r.Left, r.Top, r.Left, r.Bottom)
                    e.Graphics.DrawLine(p, r.Left + 3, r.Top + 3, r.Right, r.Bottom)
                    e.Graphics.DrawLine(p, r.Right - 4, r.Bottom, r.Right, r.Bottom)
                    e.Graphics.DrawLine(p, r.Right, r.Bottom - 4, r.Right, r.Bottom)
                End If
            End Using
        End Sub

        Protected Overrides Sub OnMouseClick(ByVal e As MouseEventArgs)
            MyBase.OnMouseClick(e)
            If _chunk.FurtherOptions AndAlso MoreBox.Contains(e.Location) Then _chunk.RaiseShowFurtherOptions()
        End Sub

        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            Using b As New SolidBrush(Rendering.RibbonRenderer.Current.ColorTable.Background)
                e.Graphics.FillRectangle(b, ClientRectangle)
            End Using
        End Sub
    End Class

End Namespace
