' Stand-in for the ribbon library Divelements.SandRibbon, which cannot be had here: the controls
' (ribbon form, ribbon, tabs, status bar) and the manager that holds the renderer.
Namespace Divelements.SandRibbon

    ''' <summary>A form that holds a ribbon. Keys matching a ribbon element's Shortcut activate it.</summary>
    Public Class RibbonForm
        Inherits Form

        Public Property ApplicationText As String = ""

        Protected Overrides Function ProcessCmdKey(ByRef msg As Message, ByVal keyData As Keys) As Boolean
            Dim found As WidgetBase = FindShortcut(Me, keyData)
            If found IsNot Nothing Then
                found.PerformActivate()
                Return True
            End If
            Return MyBase.ProcessCmdKey(msg, keyData)
        End Function

        Private Shared Function FindShortcut(ByVal parent As Control, ByVal key As Keys) As WidgetBase
            For Each c As Control In parent.Controls
                Dim roots As IEnumerable(Of WidgetBase) = Nothing
                If TypeOf c Is Ribbon Then roots = DirectCast(c, Ribbon).Widgets()
                If TypeOf c Is StatusBar Then roots = DirectCast(c, StatusBar).Widgets()
                Dim found As WidgetBase = Nothing
                If roots Is Nothing Then
                    found = FindShortcut(c, key)
                Else
                    For Each w As WidgetBase In roots
                        found = w.FindShortcut(key)
                        If found IsNot Nothing Then Exit For
                    Next
                End If
                If found IsNot Nothing Then Return found
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>
    ''' The ribbon: a header strip with the quick access buttons and one button per tab, and below
    ''' it the selected tab's chunks. Tabs enter through Controls.Add. Minimized hides the chunks.
    ''' </summary>
    Public Class Ribbon
        Inherits Control

        Private Const ContentHeight As Integer = 96
        Private ReadOnly _header As New ToolStrip()
        Private ReadOnly _captionItems As New StripLayout()
        Private _selected As RibbonTab
        Private _minimized As Boolean
        Private _toolBar As QuickAccessToolBar
        Private _helpText As String = ""

        Public Event SelectedTabChanged As EventHandler

        Public Sub New()
            _header.GripStyle = ToolStripGripStyle.Hidden
            _header.Renderer = Rendering.RibbonRenderer.Strips
            _header.Dock = DockStyle.None
            _captionItems.Items.Add(HelpButton)
            HelpButton.Text = "?"
            Controls.Add(_header)
            Dock = DockStyle.Top
            FillHeader()
        End Sub

        Public ReadOnly Property EditingContexts As New List(Of EditingContext)
        Public Property ApplicationImage As Image
        Public Property ApplicationToolTip As SuperToolTip
        Public Property Manager As RibbonManager
        Public Property ToolBarPosition As ToolBarPosition

        ''' <summary>The renderer the ribbon is drawn with (its manager's).</summary>
        Public ReadOnly Property Renderer As Rendering.RibbonRenderer
            Get
                Return Rendering.RibbonRenderer.Current
            End Get
        End Property
        Public ReadOnly Property HelpButton As New Button()

        Public Property HelpText As String
            Get
                Return _helpText
            End Get
            Set(ByVal value As String)
                _helpText = If(value, "")
                HelpButton.ToolTip = New SuperToolTip(_helpText)
            End Set
        End Property

        Public Property HelpVisible As Boolean
            Get
                Return HelpButton.Visible
            End Get
            Set(ByVal value As Boolean)
                HelpButton.Visible = value
            End Set
        End Property

        Public Property ToolBar As QuickAccessToolBar
            Get
                Return _toolBar
            End Get
            Set(ByVal value As QuickAccessToolBar)
                If _toolBar IsNot Nothing Then _toolBar.Owner = Nothing
                _toolBar = value
                If value IsNot Nothing Then value.Owner = Me
                FillHeader()
            End Set
        End Property

        ''' <summary>The tabs in the order they were added.</summary>
        Public ReadOnly Property Tabs As List(Of RibbonTab)
            Get
                Return Controls.OfType(Of RibbonTab)().ToList()
            End Get
        End Property

        Public Property SelectedTab As RibbonTab
            Get
                Return _selected
            End Get
            Set(ByVal value As RibbonTab)
                If value Is _selected Then Return
                _selected = value
                ShowSelected()
                FillHeader()
                RaiseEvent SelectedTabChanged(Me, EventArgs.Empty)
            End Set
        End Property

        Public Property Minimized As Boolean
            Get
                Return _minimized
            End Get
            Set(ByVal value As Boolean)
                If value = _minimized Then Return
                _minimized = value
                ShowSelected()
                Height = DesiredHeight
            End Set
        End Property

        Private ReadOnly Property DesiredHeight As Integer
            Get
                Return _header.Height + If(_minimized, 0, ContentHeight)
            End Get
        End Property

        Friend Function Widgets() As IEnumerable(Of WidgetBase)
            Dim all As New List(Of WidgetBase)
            If _toolBar IsNot Nothing Then all.Add(_toolBar)
            For Each t As RibbonTab In Tabs
                all.AddRange(t.Chunks)
            Next
            Return all
        End Function

        Friend Sub FillHeader()
            _header.SuspendLayout()
            _header.Items.Clear()
            If _toolBar IsNot Nothing Then
                For Each t As ToolStripItem In _toolBar.ToolItems()
                    _header.Items.Add(t)
                Next
                _header.Items.Add(New ToolStripSeparator())
            End If
            For Each tab As RibbonTab In Tabs
                Dim b As New ToolStripButton(tab.Text) With {.Tag = tab, .Checked = tab Is _selected}
                AddHandler b.Click, Sub(sender, e) SelectedTab = DirectCast(DirectCast(sender, ToolStripItem).Tag, RibbonTab)
                _header.Items.Add(b)
            Next
            Dim help As ToolStripItem = HelpButton.ToolItem()
            help.Alignment = ToolStripItemAlignment.Right
            _header.Items.Add(help)
            _header.ResumeLayout()
        End Sub

        Private Sub ShowSelected()
            For Each t As RibbonTab In Tabs
                t.Visible = t Is _selected AndAlso Not _minimized
            Next
            PerformLayout()
        End Sub

        Protected Overrides Sub OnControlAdded(ByVal e As ControlEventArgs)
            MyBase.OnControlAdded(e)
            Dim tab As RibbonTab = TryCast(e.Control, RibbonTab)
            If tab Is Nothing Then Return
            ' The first tab is selected without an event, as the form is still being built.
            If _selected Is Nothing Then _selected = tab
            tab.Visible = tab Is _selected AndAlso Not _minimized
            FillHeader()
        End Sub

        Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As BoundsSpecified)
            If _header IsNot Nothing Then height = DesiredHeight
            MyBase.SetBoundsCore(x, y, width, height, specified)
        End Sub

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            _header.SetBounds(0, 0, Width, _header.Height)
            For Each t As RibbonTab In Tabs
                t.SetBounds(0, _header.Height, Width, ContentHeight)
            Next
            If Height <> DesiredHeight Then Height = DesiredHeight
            MyBase.OnLayout(e)
        End Sub

        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            Using b As New SolidBrush(Rendering.RibbonRenderer.Current.ColorTable.Background)
                e.Graphics.FillRectangle(b, ClientRectangle)
            End Using
        End Sub
    End Class

    ''' <summary>A ribbon tab: its chunks side by side.</summary>
    Public Class RibbonTab
        Inherits Control

        Private ReadOnly _chunks As WidgetCollection

        Public Sub New()
            _chunks = New WidgetCollection(Nothing, AddressOf ChunksChanged)
            DoubleBuffered = True
        End Sub

        Public ReadOnly Property Chunks As WidgetCollection
            Get
                Return _chunks
            End Get
        End Property

        Public Property Manager As RibbonManager

        Private Sub ChunksChanged()
            ' A chunk belongs to one tab: put in this one, it leaves the tab that showed it.
            For Each c As RibbonChunk In _chunks.OfType(Of RibbonChunk)().ToList()
                Dim other As RibbonTab = TryCast(c.Panel.Parent, RibbonTab)
                If other IsNot Nothing AndAlso other IsNot Me Then other.Chunks.Remove(c)
            Next
            SuspendLayout()
            Controls.Clear()
            For Each c As RibbonChunk In _chunks.OfType(Of RibbonChunk)()
                c.Panel.Visible = c.Visible
                Controls.Add(c.Panel)
            Next
            ResumeLayout()
        End Sub

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            Dim x As Integer = 2
            For Each c As RibbonChunk In _chunks.OfType(Of RibbonChunk)()
                If c.Visible Then
                    c.Panel.SetBounds(x, 2, c.Panel.Width, Height - 4)
                    x += c.Panel.Width + 2
                End If
            Next
            MyBase.OnLayout(e)
        End Sub

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            Dim owner As Ribbon = TryCast(Parent, Ribbon)
            If owner IsNot Nothing Then owner.FillHeader()
        End Sub

        Protected Overrides Sub OnPaintBackground(ByVal e As PaintEventArgs)
            Using b As New SolidBrush(Rendering.RibbonRenderer.Current.ColorTable.Background)
                e.Graphics.FillRectangle(b, ClientRectangle)
            End Using
        End Sub
    End Class

    ''' <summary>The status bar: the main strip's items at the left, the extended strip's at the right.</summary>
    Public Class StatusBar
        Inherits StatusStrip

        Private _main As StatusBarStrip
        Private _extended As StatusBarStrip
        Friend ReadOnly Filler As New ToolStripStatusLabel() With {.Spring = True}

        Public Sub New()
            SizingGrip = False
            ShowItemToolTips = True
            Renderer = Rendering.RibbonRenderer.Strips
        End Sub

        Public Property Manager As RibbonManager

        Public Property MainStrip As StatusBarStrip
            Get
                Return _main
            End Get
            Set(ByVal value As StatusBarStrip)
                _main = value
                If value IsNot Nothing Then value.Owner = Me
                Fill()
            End Set
        End Property

        Public Property ExtendedStrip As StatusBarStrip
            Get
                Return _extended
            End Get
            Set(ByVal value As StatusBarStrip)
                _extended = value
                If value IsNot Nothing Then value.Owner = Me
                Fill()
            End Set
        End Property

        Friend Function Widgets() As IEnumerable(Of WidgetBase)
            Return New WidgetBase() {_main, _extended}.Where(Function(w) w IsNot Nothing)
        End Function

        Friend Sub Fill()
            SuspendLayout()
            Items.Clear()
            If _main IsNot Nothing Then Items.AddRange(_main.ToolItems().ToArray())
            Items.Add(Filler)
            If _extended IsNot Nothing Then Items.AddRange(_extended.ToolItems().ToArray())
            ResumeLayout()
        End Sub
    End Class

    ''' <summary>Ties the ribbon controls of a form to one renderer.</summary>
    Public Class RibbonManager
        Inherits System.ComponentModel.Component

        Private _renderer As Rendering.RibbonRenderer = Rendering.RibbonRenderer.Current

        Public Sub New()
        End Sub

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            container.Add(Me)
        End Sub

        Public Property OwnerForm As Form

        Public Property Renderer As Rendering.RibbonRenderer
            Get
                Return _renderer
            End Get
            Set(ByVal value As Rendering.RibbonRenderer)
                _renderer = value
                Rendering.RibbonRenderer.Current = value
                If OwnerForm IsNot Nothing Then OwnerForm.Invalidate(True)
            End Set
        End Property
    End Class

End Namespace
