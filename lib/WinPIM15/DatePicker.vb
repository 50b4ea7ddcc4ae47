Namespace WinPIM15
    ''' <summary>
    ''' A date box that may be left empty: with CanBeEmpty it shows a check box, and unchecked it
    ''' holds no date, which DateValue gives as New Date(0). SelectedDate is the date shown.
    ''' </summary>
    Public Class DatePicker
        Inherits DateTimePicker

        Public Sub New()
            Format = DateTimePickerFormat.Short
        End Sub

        Public Property CanBeEmpty() As Boolean
            Get
                Return ShowCheckBox
            End Get
            Set(ByVal value As Boolean)
                ShowCheckBox = value
                If Not value Then Checked = True
            End Set
        End Property

        Public Property DateValue() As Date
            Get
                If ShowCheckBox AndAlso Not Checked Then Return New Date(0)
                Return Value.Date
            End Get
            Set(ByVal value As Date)
                If value = New Date(0) Then
                    If ShowCheckBox Then Checked = False
                Else
                    Me.Value = value
                    Checked = True
                End If
            End Set
        End Property

        Public Property SelectedDate() As Date
            Get
                Return Value
            End Get
            Set(ByVal value As Date)
                Me.Value = value
            End Set
        End Property
    End Class
End Namespace
