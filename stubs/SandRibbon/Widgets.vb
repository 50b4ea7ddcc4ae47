' Stand-in for the ribbon library Divelements.SandRibbon, which cannot be had here. A small
' working replacement on Windows Forms ToolStrips, with only the members the program uses.
Namespace Divelements.SandRibbon

    ''' <summary>
    ''' Base of every ribbon element that is not a control. An element keeps its own state and
    ''' shows it through one ToolStripItem, made when a strip first asks for it. Groups (menus,
    ''' strip layouts, status bar strips) have no item of their own: they hand on their children's.
    ''' </summary>
    Public MustInherit Class WidgetBase
        Private _text As String = ""
        Private _visible As Boolean = True
        Private _enabled As Boolean = True
        Private _image As Image
        Private _toolTip As SuperToolTip
        Private _item As ToolStripItem
        Private _parent As WidgetBase
        Private ReadOnly _items As WidgetCollection

        Public Event Activate As EventHandler

        Protected Sub New()
            _items = New WidgetCollection(Me, AddressOf ItemsChanged)
        End Sub

        Public Property Tag As Object
        Public Property Shortcut As Keys

        Public ReadOnly Property Items As WidgetCollection
            Get
                Return _items
            End Get
        End Property

        Public Property ParentItem As WidgetBase
            Get
                Return _parent
            End Get
            Friend Set(ByVal value As WidgetBase)
                _parent = value
            End Set
        End Property

        Public Property Text As String
            Get
                Return _text
            End Get
            Set(ByVal value As String)
                _text = If(value, "")
                Refresh()
            End Set
        End Property

        Public Property Visible As Boolean
            Get
                Return _visible
            End Get
            Set(ByVal value As Boolean)
                _visible = value
                Refresh()
            End Set
        End Property

        Public Property Enabled As Boolean
            Get
                Return _enabled
            End Get
            Set(ByVal value As Boolean)
                _enabled = value
                Refresh()
            End Set
        End Property

        Public Property Image As Image
            Get
                Return _image
            End Get
            Set(ByVal value As Image)
                _image = value
                Refresh()
            End Set
        End Property

        Public Property ToolTip As SuperToolTip
            Get
                Return _toolTip
            End Get
            Set(ByVal value As SuperToolTip)
                _toolTip = value
                Refresh()
            End Set
        End Property

        ''' <summary>Where the element is drawn, in its strip's coordinates; a group spans its children.</summary>
        Public Overridable ReadOnly Property Bounds As Rectangle
            Get
                If _item IsNot Nothing Then
                    If _item.Owner Is Nothing Then Return Rectangle.Empty
                    Return _item.Bounds
                End If
                Dim all As Rectangle = Rectangle.Empty
                For Each w As WidgetBase In _items
                    Dim r As Rectangle = w.Bounds
                    If Not r.IsEmpty Then all = If(all.IsEmpty, r, Rectangle.Union(all, r))
                Next
                Return all
            End Get
        End Property

        ''' <summary>True for elements that only gather others and show their children's items.</summary>
        Protected Overridable ReadOnly Property IsGroup As Boolean
            Get
                Return False
            End Get
        End Property

        Protected Overridable Function CreateToolItem() As ToolStripItem
            Return New ToolStripLabel()
        End Function

        ''' <summary>Puts the element's state on its item; a group makes its holder rebuild instead.</summary>
        Protected Overridable Sub Apply(ByVal item As ToolStripItem)
            item.Text = _text
            If _image IsNot Nothing OrElse item.Image IsNot Nothing Then item.Image = _image
            ' A strip shown already lays out again when an item comes or goes (Mono's does not by itself).
            If item.Available <> _visible Then
                item.Available = _visible
                If item.Owner IsNot Nothing Then item.Owner.PerformLayout()
            End If
            item.Enabled = _enabled
            item.ToolTipText = If(_toolTip Is Nothing, Nothing, _toolTip.ToString())
        End Sub

        Friend Overridable Sub Refresh()
            If IsGroup Then
                ItemsChanged()
            ElseIf _item IsNot Nothing Then
                Apply(_item)
            End If
        End Sub

        ''' <summary>Called when the children change; elements that hold a strip refill it.</summary>
        Friend Overridable Sub ItemsChanged()
            If _parent IsNot Nothing Then _parent.ItemsChanged()
        End Sub

        Friend ReadOnly Property HasToolItem As Boolean
            Get
                Return _item IsNot Nothing
            End Get
        End Property

        Friend Function ToolItem() As ToolStripItem
            If _item Is Nothing Then
                _item = CreateToolItem()
                _item.Tag = Me
                Apply(_item)
            End If
            Return _item
        End Function

        ''' <summary>Drops the item when its kind must change; the holder makes a new one.</summary>
        Friend Sub ResetToolItem()
            If _item Is Nothing Then Return
            _item = Nothing
            If _parent IsNot Nothing Then _parent.ItemsChanged()
        End Sub

        ''' <summary>The items a strip shows for this element: its own, or a visible group's children's.</summary>
        Friend Overridable Function ToolItems() As IEnumerable(Of ToolStripItem)
            If Not IsGroup Then Return New ToolStripItem() {ToolItem()}
            If Not _visible Then Return New ToolStripItem() {}
            Return _items.SelectMany(Function(w) w.ToolItems()).ToList()
        End Function

        Protected Sub OnItemClick(ByVal sender As Object, ByVal e As EventArgs)
            PerformActivate()
        End Sub

        Friend Overridable Sub PerformActivate()
            RaiseEvent Activate(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The visible, enabled element below this one whose Shortcut is key.</summary>
        Friend Function FindShortcut(ByVal key As Keys) As WidgetBase
            If Not _visible OrElse Not _enabled Then Return Nothing
            If Shortcut = key Then Return Me
            Dim found As WidgetBase = Nothing
            Dim b As Button = TryCast(Me, Button)
            If b IsNot Nothing AndAlso b.PopupWidget IsNot Nothing Then found = b.PopupWidget.FindShortcut(key)
            For Each w As WidgetBase In _items
                If found IsNot Nothing Then Exit For
                found = w.FindShortcut(key)
            Next
            Return found
        End Function

        ''' <summary>
        ''' Fills a drop-down from menu elements. A separator goes between visible items whose
        ''' GroupName differs, so each group of a menu stands apart.
        ''' </summary>
        Friend Shared Sub FillMenu(ByVal target As ToolStripItemCollection, ByVal source As IEnumerable(Of WidgetBase))
            target.Clear()
            Dim lastGroup As String = Nothing
            For Each w As WidgetBase In source
                For Each t As ToolStripItem In w.ToolItems()
                    Dim b As Button = TryCast(t.Tag, Button)
                    If b Is Nothing Then
                        lastGroup = Nothing
                    ElseIf b.Visible Then
                        Dim group As String = If(b.GroupName, "")
                        If lastGroup IsNot Nothing AndAlso group <> lastGroup Then target.Add(New ToolStripSeparator())
                        lastGroup = group
                    End If
                    target.Add(t)
                Next
            Next
        End Sub
    End Class

    ''' <summary>The children of an element. Each change tells the holder, once for AddRange.</summary>
    Public Class WidgetCollection
        Inherits System.Collections.ObjectModel.Collection(Of WidgetBase)

        Private ReadOnly _owner As WidgetBase
        Private ReadOnly _changed As Action
        Private _quiet As Boolean

        Friend Sub New(ByVal owner As WidgetBase, ByVal changed As Action)
            _owner = owner
            _changed = changed
        End Sub

        Public Sub AddRange(ByVal widgets() As WidgetBase)
            _quiet = True
            Try
                For Each w As WidgetBase In widgets
                    Add(w)
                Next
            Finally
                _quiet = False
            End Try
            _changed()
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As WidgetBase)
            MyBase.InsertItem(index, item)
            item.ParentItem = _owner
            Changed()
        End Sub

        Protected Overrides Sub SetItem(ByVal index As Integer, ByVal item As WidgetBase)
            Me(index).ParentItem = Nothing
            MyBase.SetItem(index, item)
            item.ParentItem = _owner
            Changed()
        End Sub

        Protected Overrides Sub RemoveItem(ByVal index As Integer)
            Me(index).ParentItem = Nothing
            MyBase.RemoveItem(index)
            Changed()
        End Sub

        Protected Overrides Sub ClearItems()
            For Each w As WidgetBase In Me
                w.ParentItem = Nothing
            Next
            MyBase.ClearItems()
            Changed()
        End Sub

        Private Sub Changed()
            If Not _quiet Then _changed()
        End Sub
    End Class

    Public Enum TextContentRelation
        Beside = 0
        Underneath = 1
    End Enum

    ''' <summary>How a button with a popup opens it: None not at all, Menu from its arrow, Expand from the whole button.</summary>
    Public Enum DropDownStyle
        None = 0
        Menu = 1
        Expand = 2
    End Enum

    Public Enum Alignment
        Near = 0
        Center = 1
        Far = 2
    End Enum

    Public Enum LayoutDirection
        Horizontal = 0
        Vertical = 1
    End Enum

    Public Enum ToolBarPosition
        AboveRibbon = 0
        BelowRibbon = 1
    End Enum

    ''' <summary>A tooltip with a title and body; shown as plain tooltip text.</summary>
    Public Class SuperToolTip
        Private ReadOnly _title As String
        Private ReadOnly _text As String

        Public Sub New(ByVal text As String)
            _text = text
        End Sub

        Public Sub New(ByVal title As String, ByVal text As String, ByVal image As Image, ByVal extra As Boolean)
            _title = title
            _text = text
        End Sub

        Public Overrides Function ToString() As String
            If String.IsNullOrEmpty(_title) Then Return _text
            If String.IsNullOrEmpty(_text) Then Return _title
            Return _title & vbCrLf & _text
        End Function
    End Class

    ''' <summary>A named context (with its colour) that tabs can belong to.</summary>
    Public Class EditingContext
        Public Sub New(ByVal reference As String, ByVal text As String, ByVal color As Color)
            Me.Reference = reference
            Me.Text = text
            Me.Color = color
        End Sub

        Public ReadOnly Property Reference As String
        Public ReadOnly Property Text As String
        Public ReadOnly Property Color As Color
    End Class

    Public Structure WidgetEdges
        Public Sub New(ByVal left As Integer, ByVal top As Integer, ByVal right As Integer, ByVal bottom As Integer)
            Me.Left = left
            Me.Top = top
            Me.Right = right
            Me.Bottom = bottom
        End Sub

        Public ReadOnly Property Left As Integer
        Public ReadOnly Property Top As Integer
        Public ReadOnly Property Right As Integer
        Public ReadOnly Property Bottom As Integer
    End Structure

    Public Class BeforePopupEventArgs
        Inherits EventArgs
    End Class

End Namespace
