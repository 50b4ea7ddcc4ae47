Namespace WinPIM15
    ''' <summary>
    ''' The options table of a data folder (info.wpx), reached through Common.InfoDB. Record 1:
    ''' CompanyName counts the days the program has been used (LastDay is the last day counted),
    ''' BusinessAddressCountry the machines it ran on; record 4: field 1 the trusted and field 2
    ''' the blocked mail senders, each a comma list.
    ''' </summary>
    Public Class InfoTable
        Inherits DBDirect

        Protected Overrides ReadOnly Property Layout As String
            Get
                Return "WhiteList BlackList CompanyName BusinessAddressCountry LastDay"
            End Get
        End Property

        Protected Friend Overrides ReadOnly Property DataFile As String
            Get
                Return "info.wpx"
            End Get
        End Property

        Protected Overrides Sub CreateDefaults()
            For id As Integer = 1 To 4
                Execute("insert into main (ROWID) values (" & id & ")")
            Next
        End Sub

        ''' <summary>Saves the current record.</summary>
        Public Sub EditRecord(ByVal notify As Boolean, ByVal id As Integer, ByVal extra As String, ByVal data As Object)
            Update(notify, id)
        End Sub

        ''' <summary>Counts today as a day of use, once.</summary>
        Friend Sub CountDay()
            Dim today As String = Date.Today.ToString("yyyy-MM-dd")
            SetPointer(1)
            If CStr(GetField(5)) >= today Then Return
            SetField(3, CInt(Val(GetField(3))) + 1)
            SetField(5, today)
            Update()
        End Sub
    End Class
End Namespace
