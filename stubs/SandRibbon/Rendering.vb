' Stand-in for the ribbon library Divelements.SandRibbon, which cannot be had here: the renderer,
' its colour schemes and colour table. The colours are this stand-in's own.
Namespace Divelements.SandRibbon.Rendering

    Public Enum Office2007ColorScheme
        Blue = 0
        Silver = 1
        Black = 2
        Olive = 3
    End Enum

    ''' <summary>
    ''' Holds the colour scheme. All ribbon strips draw through one ToolStrip renderer that reads
    ''' the colours of the renderer given to the last RibbonManager, so a new scheme shows at once.
    ''' </summary>
    Public Class RibbonRenderer
        Private _scheme As Office2007ColorScheme
        Private _colorTable As New RibbonColorTable(Office2007ColorScheme.Blue)

        Friend Shared Current As New RibbonRenderer()
        Friend Shared ReadOnly Strips As ToolStripRenderer = New StripRenderer()

        Public Property ColorScheme As Office2007ColorScheme
            Get
                Return _scheme
            End Get
            Set(ByVal value As Office2007ColorScheme)
                _scheme = value
                _colorTable = New RibbonColorTable(value)
                For Each f As Form In Application.OpenForms
                    f.Invalidate(True)
                Next
            End Set
        End Property

        Public ReadOnly Property ColorTable As RibbonColorTable
            Get
                Return _colorTable
            End Get
        End Property
    End Class

    Public Class RibbonColorTable
        Friend Sub New(ByVal scheme As Office2007ColorScheme)
            ' Background, RibbonText, RibbonDisabledText, HighlightColor, HighlightBorderColor,
            ' RibbonChunkPushed, RibbonChunkTextArea1, RibbonChunkTextArea2, ButtonGroupBackground,
            ' ButtonGroupEdge2, PopupText, StatusBarText, ScrollButtonDisabledBackground
            Dim c() As Integer
            Select Case scheme
                Case Office2007ColorScheme.Silver
                    c = {&HEEF0F4, &H4C535C, &H8D8D8D, &HFFE08C, &HDBB350, &HFBB862, &HDDE0E6, &HCACED6, &HE6E8EC, &HAAB0BA, &H0, &H4C535C, &HE4E6EA}
                Case Office2007ColorScheme.Black
                    c = {&H535353, &HF0F0F0, &H969696, &HFFE08C, &HDBB350, &HFBB862, &H5A5A5A, &H3C3C3C, &H555555, &H282828, &H0, &HE6E6E6, &H505050}
                Case Office2007ColorScheme.Olive
                    c = {&HE8EEDC, &H3E541E, &H8D8D8D, &HFFE08C, &HDBB350, &HFBB862, &HD2DEBE, &HBECDA5, &HDDE6CC, &H9AAF7A, &H0, &H3E541E, &HDCE4CE}
                Case Else
                    c = {&HDFECF7, &H15428B, &H8D8D8D, &HFFE08C, &HDBB350, &HFBB862, &HC1D9F1, &HACC9E9, &HD0E1F5, &H9AB7DE, &H0, &H15428B, &HD4E4F5}
            End Select
            Background = Opaque(c(0))
            RibbonText = Opaque(c(1))
            RibbonDisabledText = Opaque(c(2))
            HighlightColor = Opaque(c(3))
            HighlightBorderColor = Opaque(c(4))
            RibbonChunkPushed = Opaque(c(5))
            RibbonChunkTextArea1 = Opaque(c(6))
            RibbonChunkTextArea2 = Opaque(c(7))
            ButtonGroupBackground = Opaque(c(8))
            ButtonGroupEdge2 = Opaque(c(9))
            PopupText = Opaque(c(10))
            StatusBarText = Opaque(c(11))
            ScrollButtonDisabledBackground = Opaque(c(12))
        End Sub

        Private Shared Function Opaque(ByVal rgb As Integer) As Color
            Return Color.FromArgb(255, Color.FromArgb(rgb))
        End Function

        Friend ReadOnly Property Background As Color
        Public ReadOnly Property RibbonText As Color
        Public ReadOnly Property RibbonDisabledText As Color
        Public ReadOnly Property HighlightColor As Color
        Public ReadOnly Property HighlightBorderColor As Color
        Public ReadOnly Property RibbonChunkPushed As Color
        Public ReadOnly Property RibbonChunkTextArea1 As Color
        Public ReadOnly Property RibbonChunkTextArea2 As Color
        Public ReadOnly Property ButtonGroupBackground As Color
        Public ReadOnly Property ButtonGroupEdge2 As Color
        Public ReadOnly Property PopupText As Color
        Public ReadOnly Property StatusBarText As Color
        Public ReadOnly Property ScrollButtonDisabledBackground As Color
    End Class

    ''' <summary>Draws the ribbon strips in the current renderer's colours.</summary>
    Friend Class StripRenderer
        Inherits ToolStripProfessionalRenderer

        Public Sub New()
            MyBase.New(New StripColors())
            RoundedEdges = False
        End Sub

        Private Shared ReadOnly Property Colours As RibbonColorTable
            Get
                Return RibbonRenderer.Current.ColorTable
            End Get
        End Property

        Protected Overrides Sub OnRenderItemText(ByVal e As ToolStripItemTextRenderEventArgs)
            Dim b As SandRibbon.Button = TryCast(e.Item.Tag, SandRibbon.Button)
            Dim link As ToolStripLabel = TryCast(e.Item, ToolStripLabel)
            If Not e.Item.Enabled Then
                e.TextColor = Colours.RibbonDisabledText
            ElseIf (b IsNot Nothing AndAlso b.UseForeColor) OrElse (link IsNot Nothing AndAlso link.IsLink) Then
                ' keeps the item's own colour
            ElseIf TypeOf e.ToolStrip Is ToolStripDropDown Then
                e.TextColor = Colours.PopupText
            ElseIf TypeOf e.ToolStrip Is StatusStrip Then
                e.TextColor = Colours.StatusBarText
            Else
                e.TextColor = Colours.RibbonText
            End If
            MyBase.OnRenderItemText(e)
        End Sub

        Protected Overrides Sub OnRenderToolStripBackground(ByVal e As ToolStripRenderEventArgs)
            If Not TypeOf e.ToolStrip Is StatusStrip Then
                MyBase.OnRenderToolStripBackground(e)
                Return
            End If
            Dim r As New Rectangle(Point.Empty, e.ToolStrip.Size)
            If r.Width <= 0 OrElse r.Height <= 0 Then Return
            Using b As New Drawing2D.LinearGradientBrush(r, Colours.RibbonChunkTextArea1, Colours.RibbonChunkTextArea2, 90.0F)
                e.Graphics.FillRectangle(b, r)
            End Using
        End Sub

        ' Split and drop-down buttons have no Checked of their own: a checked one is drawn pushed.
        Protected Overrides Sub OnRenderSplitButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
            FillChecked(e)
            MyBase.OnRenderSplitButtonBackground(e)
        End Sub

        Protected Overrides Sub OnRenderDropDownButtonBackground(ByVal e As ToolStripItemRenderEventArgs)
            FillChecked(e)
            MyBase.OnRenderDropDownButtonBackground(e)
        End Sub

        Private Shared Sub FillChecked(ByVal e As ToolStripItemRenderEventArgs)
            Dim b As SandRibbon.Button = TryCast(e.Item.Tag, SandRibbon.Button)
            If b Is Nothing OrElse Not b.Checked Then Return
            Using brush As New SolidBrush(Colours.RibbonChunkPushed)
                e.Graphics.FillRectangle(brush, New Rectangle(Point.Empty, e.Item.Size))
            End Using
        End Sub
    End Class

    Friend Class StripColors
        Inherits ProfessionalColorTable

        Public Sub New()
            UseSystemColors = False
        End Sub

        Private Shared ReadOnly Property T As RibbonColorTable
            Get
                Return RibbonRenderer.Current.ColorTable
            End Get
        End Property

        Public Overrides ReadOnly Property ToolStripGradientBegin As Color
            Get
                Return T.Background
            End Get
        End Property
        Public Overrides ReadOnly Property ToolStripGradientMiddle As Color
            Get
                Return T.Background
            End Get
        End Property
        Public Overrides ReadOnly Property ToolStripGradientEnd As Color
            Get
                Return T.Background
            End Get
        End Property
        Public Overrides ReadOnly Property ToolStripBorder As Color
            Get
                Return T.Background
            End Get
        End Property
        Public Overrides ReadOnly Property StatusStripGradientBegin As Color
            Get
                Return T.RibbonChunkTextArea1
            End Get
        End Property
        Public Overrides ReadOnly Property StatusStripGradientEnd As Color
            Get
                Return T.RibbonChunkTextArea2
            End Get
        End Property
        Public Overrides ReadOnly Property ButtonSelectedHighlight As Color
            Get
                Return T.HighlightColor
            End Get
        End Property
        Public Overrides ReadOnly Property ButtonSelectedGradientBegin As Color
            Get
                Return T.HighlightColor
            End Get
        End Property
        Public Overrides ReadOnly Property ButtonSelectedGradientMiddle As Color
            Get
                Return T.HighlightColor
            End Get
        End Property
        Public Overrides ReadOnly Property ButtonSelectedGradientEnd As Color
            Get
                Return T.HighlightColor
            End Get
        End Property
        Public Overrides ReadOnly Property ButtonSelectedBorder As Color
            Get
                Return T.HighlightBorderColor
            End Get
        End Property
        Public Overrides ReadOnly Property ButtonPressedGradientBegin As Color
            Get
                Return T.RibbonChunkPushed
            End Get
        End Property
        Public Overrides ReadOnly Property ButtonPressedGradientMiddle As Color
            Get
                Return T.RibbonChunkPushed
            End Get
        End Property
        Public Overrides ReadOnly Property ButtonPressedGradientEnd As Color
            Get
                Return T.RibbonChunkPushed
            End Get
        End Property
        Public Overrides ReadOnly Property ButtonCheckedGradientBegin As Color
            Get
                Return T.RibbonChunkPushed
            End Get
        End Property
        Public Overrides ReadOnly Property ButtonCheckedGradientMiddle As Color
            Get
                Return T.RibbonChunkPushed
            End Get
        End Property
        Public Overrides ReadOnly Property ButtonCheckedGradientEnd As Color
            Get
                Return T.RibbonChunkPushed
            End Get
        End Property
        Public Overrides ReadOnly Property MenuItemSelected As Color
            Get
                Return T.HighlightColor
            End Get
        End Property
        Public Overrides ReadOnly Property MenuItemSelectedGradientBegin As Color
            Get
                Return T.HighlightColor
            End Get
        End Property
        Public Overrides ReadOnly Property MenuItemSelectedGradientEnd As Color
            Get
                Return T.HighlightColor
            End Get
        End Property
        Public Overrides ReadOnly Property MenuItemBorder As Color
            Get
                Return T.HighlightBorderColor
            End Get
        End Property
        Public Overrides ReadOnly Property MenuBorder As Color
            Get
                Return T.ButtonGroupEdge2
            End Get
        End Property
        Public Overrides ReadOnly Property SeparatorDark As Color
            Get
                Return T.ButtonGroupEdge2
            End Get
        End Property
        Public Overrides ReadOnly Property ImageMarginGradientBegin As Color
            Get
                Return T.ButtonGroupBackground
            End Get
        End Property
        Public Overrides ReadOnly Property ImageMarginGradientMiddle As Color
            Get
                Return T.ButtonGroupBackground
            End Get
        End Property
        Public Overrides ReadOnly Property ImageMarginGradientEnd As Color
            Get
                Return T.ButtonGroupBackground
            End Get
        End Property
    End Class

End Namespace
