' Takes a user name and a serial key, normalizes them into Class5.NameU and Class5.SNU, and passes
' them to Class5.smethod_2 under "CyveRo"/"Register6" before confirming and closing. The order
' link is shown only when the language code is "chs".
Imports VB = Microsoft.VisualBasic
Namespace WinPIM
Friend Class frmRegist
    Inherits System.Windows.Forms.Form
    Private Sub cmdHelp_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdHelp.Click
        WinPIM.Class5.smethod_15(Me, 260)
    End Sub

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Dim temp As String


        ' If the name or the key is blank, the form stays open and shows nothing.
        If VB.Len(Trim(name1.Text)) = 0 Then
            Exit Sub
        End If
        temp = Trim(sn.Text)
        temp = temp.ToUpper
        If temp.Length = 0 Then Exit Sub

        temp = VB.Replace(temp, vbCr, "")
        temp = VB.Replace(temp, vbLf, "")
        temp = VB.Replace(temp, vbTab, "")

        ' If the key's first character sorts after "F", the key carries its own name: "GABC12345"
        ' gives NameU "GABC" and SNU "12345". Otherwise the typed name is used and the whole key
        ' becomes SNU.
        If StrComp(VB.Left(temp, 1), "F") > 0 Then
            WinPIM.Class5.NameU = VB.Mid(temp, 1, 4)
            WinPIM.Class5.SNU = VB.Mid(temp, 5)
            ' This runs before the empty check below, so a four-character key such as "GABC" still
            ' passes the typed name here, even though the method then exits.
            WinPIM.Class5.smethod_2("CyveRo", "Register6", "NameX", Trim(name1.Text))
        Else
            WinPIM.Class5.NameU = Trim(name1.Text)
            WinPIM.Class5.NameU = VB.Replace(WinPIM.Class5.NameU, vbCr, "")
            WinPIM.Class5.NameU = VB.Replace(WinPIM.Class5.NameU, vbLf, "")
            WinPIM.Class5.NameU = VB.Replace(WinPIM.Class5.NameU, vbTab, "")
            WinPIM.Class5.SNU = temp
        End If

        ' The letter O becomes the digit zero, so "12O45" is stored as "12045".
        WinPIM.Class5.SNU = VB.Replace(WinPIM.Class5.SNU, "O", "0", , , CompareMethod.Text)

        If WinPIM.Class5.NameU = "" Or WinPIM.Class5.SNU = "" Then Exit Sub

        WinPIM.Class5.smethod_2("CyveRo", "Register6", "Name71", WinPIM.Class5.NameU)
        WinPIM.Class5.smethod_2("CyveRo", "Register6", "SN11", UCase(WinPIM.Class5.SNU))

        MsgBox(ResourceStrings.GetString(20908), MsgBoxStyle.Information Or MsgBoxStyle.OKOnly)
        Me.Close()
    End Sub
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Me.Close()
    End Sub
    Private Sub frmRegist_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        WinPIM15.Common.ResourceLoadFormStrings(Me)
        If WinPIM.Class5.LanguageCode = "chs" Then
            lblOrder.Visible = True
        End If
    End Sub
    Private Sub lblOrder_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles lblOrder.LinkClicked
        WinPIM.Class5.smethod_17("http://www.order-desk.example/QueryOrder.aspx", AppWinStyle.Hide)
    End Sub
End Class
End Namespace
