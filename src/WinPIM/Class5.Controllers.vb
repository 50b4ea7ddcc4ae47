Option Strict Off
Option Explicit On

Namespace WinPIM
    ' Conditions of the contact search that ContactManager.BuildCondition hands on.
    Partial Friend Module Class5
        ''' <summary>
        ''' A condition on a date field: its date (subField 0), year (1), month (2) or day (3)
        ''' compared with the value by op; " between " takes two values split by a comma.
        ''' </summary>
        Public Function BuildFieldCondition(ByVal db As Object, ByVal fieldId As Integer, ByVal subField As Integer, ByVal op As String, ByVal value As String) As String
            Dim column As String = db.FieldName(fieldId)
            Dim part As String
            Select Case subField
                Case 1 : part = "strftime('%Y'," & column & ")"
                Case 2 : part = "strftime('%m'," & column & ")"
                Case 3 : part = "strftime('%d'," & column & ")"
                Case Else : part = "substr(" & column & ",1,10)"
            End Select
            Dim values() As String = Split(value & "", ",")
            For i As Integer = 0 To UBound(values)
                If subField = 0 AndAlso IsDate(values(i)) Then values(i) = FormatDbDate(CDate(values(i)), True)
                If subField > 0 Then values(i) = Format(CInt(Val(values(i))), IIf(subField = 1, "0000", "00"))
                values(i) = "'" & Replace(values(i), "'", "''") & "'"
            Next
            If op = " between " And UBound(values) >= 1 Then Return part & " between " & values(0) & " and " & values(1)
            Return part & op & values(0)
        End Function

        ''' <summary>
        ''' A condition on the categories: with option 0 the list is empty (op "=") or not ("&lt;&gt;"),
        ''' else the category named value is in it (found "&gt;0") or not ("=0").
        ''' </summary>
        Public Function BuildTextCondition(ByVal db As Object, ByVal op As String, ByVal found As String, ByVal value As String, ByVal optionValue As Integer) As String
            If optionValue = 0 Then Return "Categories" & op & "''"
            Dim categoryId As String = db.Query("select ROWID from categories where name='" & Replace(value & "", "'", "''") & "'")
            Return "instr(Categories,'," & categoryId & ",')" & found
        End Function
    End Module
End Namespace
