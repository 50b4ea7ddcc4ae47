Namespace WinPIM
Partial Public Class frmNotEnable

    Private Sub frmNotEnable_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Class5.common_0.ResourceLoadFormStrings(Me)
        ' Default 1 leaves the box checked when no setting exists.
        chkHide.Checked = CBool(Class5.smethod_86("Setting", "HideFunctions", 1))
        ' When bm115 is True the box is forced off here and again before saving, so the stored
        ' value is then False.
        If bm115 = True Then chkHide.Checked = False
        LoadList()
        AutoSizeLVColumn(lvFunctions)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        If bm115 = True Then chkHide.Checked = False
        Class5.smethod_87("Setting", "HideFunctions", chkHide.Checked)
        HideFunctionsChecked = Not chkHide.Checked
        Me.Close()
    End Sub


    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click
        If CheckAvailability("Outlook.Application") Then
            SaveSetting("WinPIM", "Setting", "OutlookInstalled", "YES")
            ' These flags are only set True; a failed check keeps an earlier True.
            Class5.bOutlookInstalled = True
        Else
            SaveSetting("WinPIM", "Setting", "OutlookInstalled", "NO")
            num211 = CShort(num211 + 1)
        End If

        If CheckAvailability("Word.Application") = False Then
            SaveSetting("WinPIM", "Setting", "WordInstalled", "NO")
            num211 = CShort(num211 + 1)
        Else
            SaveSetting("WinPIM", "Setting", "WordInstalled", "YES")
            Class5.bWordInstalled = True
        End If
        LoadList()
    End Sub

    Private Sub chkHide_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHide.CheckedChanged
        ' Focused limits the prompt to user clicks; the assignments in Load and below raise this
        ' event unfocused, and setting False never re-enters this branch.
        If chkHide.Checked And chkHide.Focused Then
            If RequestPwd() Then
                chkHide.Checked = False
                Exit Sub
            End If
        End If
    End Sub


End Class
End Namespace
