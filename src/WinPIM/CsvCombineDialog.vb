' Lets the user build a combined column template out of the field names it is given. The caller
' fills _fieldNames with tab-separated names before showing the dialog. After the dialog closes,
' the caller reads _resultAccepted and _insertText. Clicking the link opens a menu of those names,
' and each name picked is added to the text box as "[name]".
Imports Microsoft.VisualBasic
Imports System
Imports System.Windows.Forms


Namespace WinPIM
Public Class CsvCombineDialog
    Public _fieldNames As String
    Public _resultAccepted As Boolean
    Public _insertText As String

    Private Sub CsvCombineDialog_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Class5.common_0.ResourceLoadFormStrings(Me)
    End Sub
    Private Sub OnCancelClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CancelBtn.Click
        Me.Close()
    End Sub
    Private Sub InsertLink_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles InsertLink.MouseDown
        Dim i As Integer

        If e.Button = Windows.Forms.MouseButtons.Left Then
            ' The menu is filled only on the first left click, so later changes to _fieldNames are
            ' not shown. Blank entries are skipped, so "A" & vbTab & vbTab & "B" gives the two
            ' items A and B.
            If FieldsMenu.Items.Count = 0 Then
                Dim larg() As String
                larg = Split(_fieldNames, vbTab)

                For i = 0 To larg.Length - 1
                    If larg(i).Trim = "" Then Continue For
                    Dim itm As ToolStripItem
                    itm = FieldsMenu.Items.Add(larg(i))

                    AddHandler itm.Click, AddressOf Me.FieldMenuItem_Click
                Next
            End If
            FieldsMenu.Show(InsertLink, e.X, e.Y)
        End If
    End Sub
    Private Sub FieldMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' The name is appended only when that exact bracketed token is not already in the text, so
        ' picking the same field twice adds it once.
        If CsvTextBox.Text.IndexOf("[" & sender.Text & "]") < 0 Then CsvTextBox.Text += "[" & sender.Text & "]"
    End Sub
    Private Sub OnOkClick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OkButton.Click
        ' At least one "[" and one "]" must appear somewhere in the text, in any order; otherwise
        ' OK keeps the dialog open.
        If CsvTextBox.Text.IndexOf("[") < 0 Or CsvTextBox.Text.IndexOf("]") < 0 Then
            MsgBox(ResourceStrings.GetString(63058), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly)   '유효한 열을 선택해 주십시오.
            Exit Sub
        End If
        Me._resultAccepted = True
        ' Tabs become spaces and CRLF becomes a literal backslash-n, giving a single-line value:
        ' "a" & vbTab & "b" & vbCrLf & "c" becomes "a b\nc".
        Me._insertText = CsvTextBox.Text.Replace(vbTab, " ").Replace(vbCrLf, "\n")
        Me.Close()
    End Sub
End Class
End Namespace
