Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm

    ''' <summary>Calendar grid measures (struct1_0): Minor is the height of one row.</summary>
    Public Structure LayoutMetrics
        Dim Major As Integer
        Dim Minor As Integer
        Dim Build As Integer
    End Structure

    ''' <summary>A window's edges as GetWindowRect gives them: Width and Height hold the right and
    ''' bottom edges.</summary>
    Public Structure WindowPlacement
        Dim Left As Integer
        Dim Top As Integer
        Dim Width As Integer
        Dim Height As Integer
    End Structure

    ''' <summary>A screen point as GetCursorPos gives it: Columns is X, Rows is Y.</summary>
    Public Structure CursorPosition
        Dim Columns As Integer
        Dim Rows As Integer
    End Structure

    ''' <summary>A span of time, compared by RangesOverlap.</summary>
    Private Structure DateRange
        Dim StartDate As Date
        Dim EndDate As Date
    End Structure

    ''' <summary>Month-view day cell rows (typSpots): the gap between rows and the height of one.</summary>
    Private Structure SpotLayout
        Dim iSpotGap As Integer
        Dim iDaySpotHeight As Integer
    End Structure

    ' The types of m_Invoker, m_Blocks and m_ViewState (frmMain.vb), which nothing reads.
    Private Delegate Sub InvokeDelegate()
    Private Class ItemBlock
    End Class
    Private Class ViewState
    End Class

End Class
End Namespace
