Namespace WinPIM15
    Partial Public Class DBDirect
        ''' <summary>Raised by the print button of an item window, with the ROWID of its item.</summary>
        Public Event OnPrint(ByVal ID As Integer)

        Protected Friend Sub RaisePrint(ByVal id As Integer)
            RaiseEvent OnPrint(id)
        End Sub

        ''' <summary>The open window of an item of this file, brought to the front (Nothing when none is open).</summary>
        Protected Function OpenWindow(ByVal id As Integer) As ItemWindow
            For Each f As Form In Application.OpenForms
                Dim w As ItemWindow = TryCast(f, ItemWindow)
                If w IsNot Nothing AndAlso w.DB Is Me AndAlso w.ID = id AndAlso id > 0 AndAlso w.TopLevel Then
                    w.Activate()
                    Return w
                End If
            Next
            Return Nothing
        End Function
    End Class
End Namespace
