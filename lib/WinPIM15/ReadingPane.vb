Namespace WinPIM15
    ''' <summary>
    ''' The mail and note page of the main window's reading pane: a head (sender, recipients, date,
    ''' subject) above the text. Url and File name the file the shown item was written to (the
    ''' message as received, the note as a document, or a page); a note's text may be edited.
    ''' </summary>
    Public Class ReadingPane
        Inherits Panel

        Public ReadOnly Head As New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Top, .Height = 76}
        Public ReadOnly Body As New TextBox With {.Multiline = True, .ReadOnly = True, .Dock = DockStyle.Fill, .ScrollBars = ScrollBars.Vertical}
        Public Url As New Uri("about:blank")
        Public File As String = ""
        Public Modified As Boolean
        Private loading As Boolean

        ''' <summary>Raised when the shown note's text is edited.</summary>
        Public Event Edited()

        Public Sub New()
            Dock = DockStyle.Fill
            Tag = ""
            Controls.Add(Body)
            Controls.Add(Head)
            AddHandler Body.TextChanged, Sub()
                                             If loading Then Return
                                             Modified = True
                                             RaiseEvent Edited()
                                         End Sub
        End Sub

        Public Sub ShowText(ByVal headText As String, ByVal text As String, ByVal fileName As String, ByVal editable As Boolean)
            loading = True
            Head.Text = headText
            Head.Visible = headText <> ""
            Body.Text = text
            Body.ReadOnly = Not editable
            loading = False
            Modified = False
            File = fileName
            Url = If(fileName = "", New Uri("about:blank"), New Uri(IO.Path.GetFullPath(Common.LocalPath(fileName))))
        End Sub
    End Class
End Namespace
