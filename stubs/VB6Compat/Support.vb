' Stand-in for Microsoft.VisualBasic.Compatibility.VB6.Support: VB6's Format, ItemData and ItemString
' of list and combo boxes, font style changes, twips and pixels, and Eqv.
Imports System.Text

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public Module Support

        Private dpi As SizeF

        ' VB6 Format: named "long date", number patterns, and date patterns where letters are case-blind,
        ' m/mm after h/hh and n/nn are minutes, and m/mm elsewhere is the month.
        Public Function Format(ByVal Expression As Object, Optional ByVal Style As String = "") As String
            If Expression Is Nothing OrElse IsDBNull(Expression) Then Return ""
            If Style = "" Then Return CStr(Expression)
            ' Only the named style "long date" is recognised here. VB6's other named styles, such
            ' as "Short Date" or "Currency", are passed on as literal date or number patterns,
            ' whereas the real Format converts them by name.
            If TypeOf Expression Is Date OrElse (Not IsNumeric(Expression) AndAlso IsDate(Expression)) Then
                If String.Equals(Style, "long date", StringComparison.OrdinalIgnoreCase) Then Return CDate(Expression).ToLongDateString()
                Return CDate(Expression).ToString(DateStyle(Style))
            End If
            If IsNumeric(Expression) Then Return CDbl(Expression).ToString(Style)
            Return CStr(Expression)
        End Function

        Private Function DateStyle(ByVal style As String) As String
            Dim sb As New StringBuilder()
            Dim afterHour As Boolean = False
            Dim i As Integer = 0
            Do While i < style.Length
                Dim c As Char = Char.ToLowerInvariant(style(i))
                Dim n As Integer = 1
                Do While i + n < style.Length AndAlso Char.ToLowerInvariant(style(i + n)) = c
                    n += 1
                Loop
                Select Case c
                    Case "y"c : sb.Append(If(n >= 3, "yyyy", "yy"))
                    Case "m"c
                        If afterHour AndAlso n <= 2 Then sb.Append("m"c, n) Else sb.Append("M"c, Math.Min(n, 4))
                    Case "n"c : sb.Append("m"c, Math.Min(n, 2))
                    Case "d"c : sb.Append("d"c, Math.Min(n, 4))
                    Case "h"c : sb.Append("H"c, Math.Min(n, 2))
                    Case "s"c : sb.Append("s"c, Math.Min(n, 2))
                    Case "/"c, ":"c : sb.Append(c, n)
                    ' In this stub, q, w and ww come out as literal text, and h always gives
                    ' 24-hour time even beside AM/PM. VB6's Format reads them as quarter, weekday,
                    ' week and 12-hour time.
                    Case Else
                        For k As Integer = 1 To n
                            sb.Append("\"c).Append(style(i + k - 1))
                        Next
                End Select
                If "ymndhs".IndexOf(c) >= 0 Then afterHour = (c = "h"c)
                i += n
            Loop
            Return sb.ToString()
        End Function

        Private Function Items(ByVal ctl As Control) As IList
            If TypeOf ctl Is ComboBox Then Return DirectCast(ctl, ComboBox).Items
            Return DirectCast(ctl, ListBox).Items
        End Function

        Public Function GetItemData(ByVal ctl As Control, ByVal Index As Integer) As Integer
            Dim item As ListBoxItem = TryCast(Items(ctl)(Index), ListBoxItem)
            If item Is Nothing Then Return 0
            Return item.ItemData
        End Function

        Public Sub SetItemData(ByVal ctl As Control, ByVal Index As Integer, ByVal ItemData As Integer)
            Dim list As IList = Items(ctl)
            Dim item As ListBoxItem = TryCast(list(Index), ListBoxItem)
            If item Is Nothing Then list(Index) = New ListBoxItem(Convert.ToString(list(Index)), ItemData) Else item.ItemData = ItemData
        End Sub

        Public Function GetItemString(ByVal ctl As Control, ByVal Index As Integer) As String
            Return Convert.ToString(Items(ctl)(Index))
        End Function

        Public Sub SetItemString(ByVal ctl As Control, ByVal Index As Integer, ByVal ItemString As String)
            Dim list As IList = Items(ctl)
            Dim item As ListBoxItem = TryCast(list(Index), ListBoxItem)
            If item Is Nothing Then list(Index) = ItemString Else list(Index) = New ListBoxItem(ItemString, item.ItemData)
        End Sub

        Public Function FontChangeBold(ByVal CurrentFont As Font, ByVal Bold As Boolean) As Font
            Return FontChangeStyle(CurrentFont, FontStyle.Bold, Bold)
        End Function

        Public Function FontChangeStrikeout(ByVal CurrentFont As Font, ByVal Strikeout As Boolean) As Font
            Return FontChangeStyle(CurrentFont, FontStyle.Strikeout, Strikeout)
        End Function

        Public Function FontChangeUnderline(ByVal CurrentFont As Font, ByVal Underline As Boolean) As Font
            Return FontChangeStyle(CurrentFont, FontStyle.Underline, Underline)
        End Function

        Public Function FontChangeSize(ByVal CurrentFont As Font, ByVal Size As Single) As Font
            Return New Font(CurrentFont.FontFamily, Size, CurrentFont.Style, CurrentFont.Unit)
        End Function

        Private Function FontChangeStyle(ByVal f As Font, ByVal style As FontStyle, ByVal value As Boolean) As Font
            Return New Font(f, If(value, f.Style Or style, f.Style And Not style))
        End Function

        ' A twip is 1/1440 inch: pixels follow the screen's dots per inch.
        Private Function ScreenDpi() As SizeF
            If dpi.IsEmpty Then
                Using g As Graphics = Graphics.FromHwnd(IntPtr.Zero)
                    dpi = New SizeF(g.DpiX, g.DpiY)
                End Using
            End If
            Return dpi
        End Function

        Public Function PixelsToTwipsX(ByVal X As Double) As Double
            Return X * 1440 / ScreenDpi().Width
        End Function

        Public Function PixelsToTwipsY(ByVal Y As Double) As Double
            Return Y * 1440 / ScreenDpi().Height
        End Function

        Public Function TwipsToPixelsX(ByVal X As Double) As Double
            Return X * ScreenDpi().Width / 1440
        End Function

        Public Function TwipsToPixelsY(ByVal Y As Double) As Double
            Return Y * ScreenDpi().Height / 1440
        End Function

        Public Function Eqv(ByVal a As Boolean, ByVal b As Boolean) As Boolean
            Return a = b
        End Function

    End Module

End Namespace
