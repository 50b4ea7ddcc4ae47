' Lets the user edit the tab-separated item list stored under the "Fields" setting for the chosen
' ItemSet, shown one item per line, and saves it back sorted with blank and duplicate lines
' dropped.
Namespace WinPIM
Public Class PreDefineForm

#Region "Variables"

    ''' <summary>
    ''' Selects the setting key "Items_" &amp; ItemSet, so it must be set before the form loads.
    ''' </summary>
    Public ItemSet As Integer

#End Region

#Region "Events"

    Private Sub PreDefineForm_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyDown
        If e.KeyCode = Keys.Escape Then Me.Close()
    End Sub

    Private Sub PreDefineForm_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        Dim S As String

        'Common procedures
        MhtBuilder.ResourceLoadFormStrings(Me)

        S = xGetInf("Fields", "Items_" & ItemSet, "")
        ItemsTextBox.Text = Replace(S, vbTab, vbCrLf)

    End Sub

    Private Sub cmdOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdOK.Click

        Dim M As String
        Dim L() As String
        Dim C As New Collection
        Dim I As Integer

        L = Split(ItemsTextBox.Text, vbCrLf)
        ' Sorting first makes the collection hold the items in ascending order.
        Array.Sort(L)
        For I = 0 To UBound(L)
            If L(I) = "" Then GoTo NextI
            ' Collection keys match case-insensitively, so "apple" after "Apple" is dropped.
            If C.Contains(L(I)) Then GoTo NextI
            C.Add(L(I), L(I))
NextI:
        Next I
        ' Collection indexes start at 1.
        For I = 1 To C.Count
            xAddItemWithSeparator(M, C.Item(I), vbTab, False)
        Next I
        xPutInf("Fields", "Items_" & ItemSet, M)
        Me.Close()

    End Sub

#End Region

End Class
End Namespace
