Namespace WinPIM
Partial Public Class frmNotEnable

    Private Sub frmNotEnable_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Class5.common_0.ResourceLoadFormStrings(Me)
        ' Default 1 leaves the box checked when no setting exists.
        chkHide.Checked = CBool(Class5.smethod_86("Setting", "HideFunctions", 1))
        ' In the free edition the box is forced off here and again before saving, so the stored
        ' value is then False.
        If Class5.gEdition = 0 Then chkHide.Checked = False
        LoadList()
        Class5.FitColumns(lvFunctions)
    End Sub

    Private Sub cmdClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdClose.Click
        If Class5.gEdition = 0 Then chkHide.Checked = False
        Class5.smethod_87("Setting", "HideFunctions", chkHide.Checked)
        Class5.bool_12 = Not chkHide.Checked
        Me.Close()
    End Sub


    Private Sub cmdRefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRefresh.Click
        If Class5.CanCreateObject("Outlook.Application") Then
            SaveSetting("WinPIM", "Setting", "OutlookInstalled", "YES")
            ' These flags are only set True; a failed check keeps an earlier True.
            Class5.bOutlookInstalled = True
        Else
            SaveSetting("WinPIM", "Setting", "OutlookInstalled", "NO")
            Class5.iMissingComponents += 1
        End If

        If Class5.CanCreateObject("Word.Application") = False Then
            SaveSetting("WinPIM", "Setting", "WordInstalled", "NO")
            Class5.iMissingComponents += 1
        Else
            SaveSetting("WinPIM", "Setting", "WordInstalled", "YES")
            Class5.bWordInstalled = True
        End If
        LoadList()
    End Sub

    Private Sub chkHide_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkHide.CheckedChanged
        ' Only an administrator hides functions. Focused limits the check to user clicks; the
        ' assignments in Load and below raise this event unfocused, and setting False never
        ' re-enters this branch.
        If chkHide.Checked And chkHide.Focused Then
            If Not Class5.gIsAdmin Then
                chkHide.Checked = False
                Exit Sub
            End If
        End If
    End Sub

    ''' <summary>Lists the functions that are off because their component is missing.</summary>
    Private Sub LoadList()
        ' A failing resource read skips to the next statement, so the list fills partly.
        On Error Resume Next
        lvFunctions.Items.Clear()
        Dim lvi As ListViewItem
        If Not Class5.bOutlookInstalled Then
            lvi = lvFunctions.Items.Add(ResourceStrings.GetString(10473))
            lvi.SubItems.Add(ResourceStrings.GetString(33706))
        End If
        If Not Class5.bWordInstalled Then
            lvi = lvFunctions.Items.Add(ResourceStrings.GetString(10465))
            lvi.SubItems.Add(ResourceStrings.GetString(33707))
        End If
        If Not Class5.bool_11 Then
            lvi = lvFunctions.Items.Add(ResourceStrings.FormatString(33712, "QQ", "", ""))
            lvi.SubItems.Add(ResourceStrings.FormatString(33713, "QQ", "", ""))
        End If
        If Class5.gEdition = 0 Then
            lvi = lvFunctions.Items.Add(ResourceStrings.GetString(33714))
            lvi.SubItems.Add(ResourceStrings.GetString(33715))
        End If
    End Sub
End Class
End Namespace
