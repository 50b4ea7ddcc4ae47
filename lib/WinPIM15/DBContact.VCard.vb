Imports System.Text

Namespace WinPIM15
    ''' <summary>The vCard of one contact row.</summary>
    Partial Public Class DBContact
        ''' <summary>The columns ExportvCard(record, sb, charset) reads, in its order (the select of the export callers).</summary>
        Private Const VCardFields As String = "FullName,Gender,Birthday,NickName,CompanyName,Department,JobTitle,BusinessTelephoneNumber," &
            "BusinessTelephone2Number,HomeTelephoneNumber,HomeTelephone2Number,MobileTelephoneNumber,MobileTelephone2Number,PagerNumber,BusinessFaxNumber,HomeFaxNumber," &
            "OfficeLocation,BusinessAddress,BusinessAddressPostalCode,DefaultAddress,BusinessAddressCity,BusinessAddressState,BusinessAddressCountry," &
            "HomeAddress,HomeAddressPostalCode,HomeAddressCity,HomeAddressState,HomeAddressCountry," &
            "OtherAddress,OtherAddressPostalCode,OtherAddressCity,OtherAddressState,OtherAddressCountry," &
            "WebPage,BusinessHomePage,ICQ,EmailAddress,Email2Address,Spouse,Messenger,Categories,QQ,Note,UID"

        ''' <summary>The vCard text of the contact with this ROWID ("" when there is none); fields, when given, is the select list in place of the standard one.</summary>
        Public Function ExportvCard(ByVal rowId As Integer, ByVal fields As String, ByVal charset As String) As String
            If fields = "" Then fields = VCardFields
            Dim row As String = Query("select " & fields & " from main where ROWID=" & rowId)
            If row = "" Then Return ""
            Dim sb As New StringBuilder
            ExportvCard(Split(row, ChrW(1)), sb, charset)
            Return sb.ToString()
        End Function
    End Class
End Namespace
