Namespace WinPIM15
    ''' <summary>The lists of the info books, as the options dialog shows them.</summary>
    Partial Public Class DBNote
        ''' <summary>
        ''' Fills combo with the first value of each record of the info list named code: its
        ''' element in the data folder's WinPIMInfo.xml or in an info book (info_*.xml), Fields
        ''' the comma list of its columns, Items the values of all its records in one comma list.
        ''' </summary>
        Public Sub LoadInfo(ByVal code As String, ByVal combo As ComboBox)
            If code = "" Then Exit Sub
            Dim books As New List(Of String) From {""}
            Dim folder As String = DataFolder.Replace("\"c, IO.Path.DirectorySeparatorChar)
            If folder <> "" AndAlso IO.Directory.Exists(folder) Then books.AddRange(IO.Directory.GetFiles(folder, "info_*.xml"))
            For Each book As String In books
                Dim items As String = GetInfo(code, "Items", book)
                If items = "" Then Continue For
                Dim fields As Integer = Math.Max(1, Split(GetInfo(code, "Fields", book), ",").Length)
                Dim values() As String = Split(items, ",")
                For i As Integer = 0 To values.Length - 1 Step fields
                    If values(i).Trim() <> "" Then combo.Items.Add(values(i).Trim())
                Next
                Exit Sub
            Next
        End Sub
    End Class
End Namespace
