' Stand-in for the ribbon library Divelements.SandRibbon, which cannot be had here: the
' elements that show as one item each (buttons, menu items, labels, links, progress bars).
Namespace Divelements.SandRibbon

    ''' <summary>
    ''' A ribbon button. Clicking it raises Activate. With a PopupWidget it becomes a split button
    ''' (DropDownStyle Menu: the arrow opens the popup) or a drop-down button (Expand: the whole
    ''' button opens it).
    ''' </summary>
    Public Class Button
        Inherits WidgetBase

        Private _checked As Boolean
        Private _popup As Popup
        Private _dropDownStyle As DropDownStyle = DropDownStyle.Menu
        Private _relation As TextContentRelation

        Public Event CheckedChanged As EventHandler

        Public Property GroupName As String
        ''' <summary>Draws the text in the item's own ForeColor instead of the renderer's.</summary>
        Public Property UseForeColor As Boolean

        Public Property Checked As Boolean
            Get
                Return _checked
            End Get
            Set(ByVal value As Boolean)
                If value = _checked Then Return
                _checked = value
                Refresh()
                RaiseEvent CheckedChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property PopupWidget As Popup
            Get
                Return _popup
            End Get
            Set(ByVal value As Popup)
                _popup = value
                ResetToolItem()
            End Set
        End Property

        Public Property DropDownStyle As DropDownStyle
            Get
                Return _dropDownStyle
            End Get
            Set(ByVal value As DropDownStyle)
                _dropDownStyle = value
                ResetToolItem()
            End Set
        End Property

        Public Property TextContentRelation As TextContentRelation
            Get
                Return _relation
            End Get
            Set(ByVal value As TextContentRelation)
                _relation = value
                Refresh()
            End Set
        End Property

        Protected Overrides Function CreateToolItem() As ToolStripItem
            If _popup Is Nothing OrElse _dropDownStyle = DropDownStyle.None Then
                Dim b As New ToolStripButton()
                AddHandler b.Click, AddressOf OnItemClick
                Return b
            End If
            Dim d As ToolStripDropDownItem
            If _dropDownStyle = DropDownStyle.Expand Then
                d = New ToolStripDropDownButton()
            Else
                d = New ToolStripSplitButton()
                AddHandler DirectCast(d, ToolStripSplitButton).ButtonClick, AddressOf OnItemClick
            End If
            d.DropDown = _popup.DropDown
            AddHandler d.DropDownOpening, Sub(sender, e) _popup.Opening()
            Return d
        End Function

        Protected Overrides Sub Apply(ByVal item As ToolStripItem)
            MyBase.Apply(item)
            Dim b As ToolStripButton = TryCast(item, ToolStripButton)
            If b IsNot Nothing Then b.Checked = _checked
            If _relation = TextContentRelation.Underneath Then
                item.TextImageRelation = TextImageRelation.ImageAboveText
                item.ImageScaling = ToolStripItemImageScaling.None
            Else
                item.TextImageRelation = TextImageRelation.ImageBeforeText
            End If
            item.Invalidate()
        End Sub
    End Class

    ''' <summary>An item of a menu. Its Items hold sub-menus, shown as its drop-down.</summary>
    Public Class MenuItem
        Inherits Button

        Protected Overrides Function CreateToolItem() As ToolStripItem
            Dim m As New ToolStripMenuItem()
            AddHandler m.Click, AddressOf OnItemClick
            FillMenu(m.DropDownItems, Items)
            Return m
        End Function

        Protected Overrides Sub Apply(ByVal item As ToolStripItem)
            MyBase.Apply(item)
            Dim m As ToolStripMenuItem = DirectCast(item, ToolStripMenuItem)
            m.Checked = Checked
            m.ShortcutKeyDisplayString = If(Shortcut = Keys.None, Nothing, New KeysConverter().ConvertToString(Shortcut))
        End Sub

        Friend Overrides Sub ItemsChanged()
            If HasToolItem Then FillMenu(DirectCast(ToolItem(), ToolStripMenuItem).DropDownItems, Items)
        End Sub

        Friend Overrides Sub PerformActivate()
            ' An item that opens a sub-menu does not act itself.
            If Items.Count = 0 Then MyBase.PerformActivate()
        End Sub
    End Class

    ''' <summary>An entry of a ComboBox's gallery.</summary>
    Public Class GalleryButton
        Inherits Button

        Private _font As Font = Control.DefaultFont

        Public Property MinimumSize As Size
        Public Property Padding As WidgetEdges

        Public Property Font As Font
            Get
                Return _font
            End Get
            Set(ByVal value As Font)
                _font = value
                Refresh()
            End Set
        End Property

        Protected Overrides Function CreateToolItem() As ToolStripItem
            Return New ToolStripMenuItem()
        End Function

        Protected Overrides Sub Apply(ByVal item As ToolStripItem)
            MyBase.Apply(item)
            item.Font = _font
            item.Padding = New System.Windows.Forms.Padding(Padding.Left, Padding.Top, Padding.Right, Padding.Bottom)
        End Sub
    End Class

    Public Class Separator
        Inherits WidgetBase

        Protected Overrides Function CreateToolItem() As ToolStripItem
            Return New ToolStripSeparator()
        End Function
    End Class

    Public Class Label
        Inherits WidgetBase

        Private _alignment As Alignment

        Public Property LabelAlignment As Alignment
            Get
                Return _alignment
            End Get
            Set(ByVal value As Alignment)
                _alignment = value
                Refresh()
            End Set
        End Property

        Protected Overrides Function CreateToolItem() As ToolStripItem
            Return New ToolStripStatusLabel()
        End Function

        Protected Overrides Sub Apply(ByVal item As ToolStripItem)
            MyBase.Apply(item)
            Select Case _alignment
                Case Alignment.Near
                    item.TextAlign = ContentAlignment.MiddleLeft
                Case Alignment.Center
                    item.TextAlign = ContentAlignment.MiddleCenter
                Case Else
                    item.TextAlign = ContentAlignment.MiddleRight
            End Select
        End Sub
    End Class

    ''' <summary>The bold title line of a popup.</summary>
    Public Class PopupHeading
        Inherits WidgetBase

        Protected Overrides Function CreateToolItem() As ToolStripItem
            Dim l As New ToolStripLabel()
            l.Font = New Font(l.Font, FontStyle.Bold)
            Return l
        End Function
    End Class

    ''' <summary>A link; clicking it raises Activate.</summary>
    Public Class Hyperlink
        Inherits WidgetBase

        Private _underline As Boolean = True
        Private _foreColor As Color = Color.Empty

        Public Property Underline As Boolean
            Get
                Return _underline
            End Get
            Set(ByVal value As Boolean)
                _underline = value
                Refresh()
            End Set
        End Property

        Public Property ForeColor As Color
            Get
                Return _foreColor
            End Get
            Set(ByVal value As Color)
                _foreColor = value
                Refresh()
            End Set
        End Property

        Protected Overrides Function CreateToolItem() As ToolStripItem
            Dim l As New ToolStripStatusLabel() With {.IsLink = True}
            AddHandler l.Click, AddressOf OnItemClick
            Return l
        End Function

        Protected Overrides Sub Apply(ByVal item As ToolStripItem)
            MyBase.Apply(item)
            Dim l As ToolStripLabel = DirectCast(item, ToolStripLabel)
            l.LinkBehavior = If(_underline, LinkBehavior.AlwaysUnderline, LinkBehavior.HoverUnderline)
            If Not _foreColor.IsEmpty Then
                l.LinkColor = _foreColor
                l.ActiveLinkColor = _foreColor
            End If
        End Sub
    End Class

    Public Class ProgressBar
        Inherits WidgetBase

        Private _value As Integer

        Public Property Value As Integer
            Get
                Return _value
            End Get
            Set(ByVal value As Integer)
                _value = value
                Refresh()
            End Set
        End Property

        Protected Overrides Function CreateToolItem() As ToolStripItem
            Return New ToolStripProgressBar()
        End Function

        Protected Overrides Sub Apply(ByVal item As ToolStripItem)
            MyBase.Apply(item)
            DirectCast(item, ToolStripProgressBar).Value = _value
        End Sub
    End Class

End Namespace
