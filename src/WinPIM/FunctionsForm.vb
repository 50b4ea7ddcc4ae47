' Lists the integrations that the global availability flags mark as missing, lets the user
' re-probe two of them, and stores a preference to hide this form. Load reads the saved preference
' and builds the list. Refresh updates the shared flags and rebuilds the list through ShowList.
' Close saves the checkbox and sets gbUpdateMenu from it. When fmWinPIM16 is set, the checkbox is
' forced off and an extra row is listed.
Namespace WinPIM
Public Class FunctionsForm

    Private Sub FunctionsForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        MhtBuilder.ResourceLoadFormStrings(Me)

        ' With no stored value the default "1" converts to True, so the box starts checked.
        Me.HideCheckBox.Checked = CBool(ReadSetting("Setting", "HideFunctions", CStr(1)))
        If fmWinPIM16 Then Me.HideCheckBox.Checked = False
        ShowList()
        ResourceLoadListView(Me.FunctionList)

    End Sub

    Private Sub ShowList()

        ' A failing resource lookup skips only that step, so the rest of the list is still built.
        On Error Resume Next
        Me.FunctionList.Items.Clear()

        Dim lvi As ListViewItem
        ' A row is added only while its flag is False.
        If Not setOutlookExist Then
            lvi = Me.FunctionList.Items.Add(ResourceStrings.ReadResourceString(10473))
            lvi.SubItems.Add(ResourceStrings.ReadResourceString(33706))
        End If
        If Not setWordExist Then
            lvi = Me.FunctionList.Items.Add(ResourceStrings.ReadResourceString(10465))
            lvi.SubItems.Add(ResourceStrings.ReadResourceString(33707))
        End If
        If Not setExchangeExist Then
            lvi = Me.FunctionList.Items.Add(ResourceStrings.ReadResourceString(10408))
            lvi.SubItems.Add(ResourceStrings.ReadResourceString(33709))
        End If
        If Not setLotusNotesExit Then
            lvi = Me.FunctionList.Items.Add(ResourceStrings.ReadResourceString(22706))
            lvi.SubItems.Add(ResourceStrings.ReadResourceString(33710))
        End If
        If Not setQQExit Then
            ' These two rows share one pair of resource templates, with the name substituted into
            ' each.
            lvi = Me.FunctionList.Items.Add(ResourceStrings.LanguageReplaceString(33712, "QQ", "", ""))
            lvi.SubItems.Add(ResourceStrings.LanguageReplaceString(33713, "QQ", "", ""))
        End If
        If Not setICQExit Then
            lvi = Me.FunctionList.Items.Add(ResourceStrings.LanguageReplaceString(33712, "ICQ", "", ""))
            lvi.SubItems.Add(ResourceStrings.LanguageReplaceString(33713, "ICQ", "", ""))
        End If
        If fmWinPIM16 Then
            lvi = Me.FunctionList.Items.Add(ResourceStrings.ReadResourceString(33714))
            lvi.SubItems.Add(ResourceStrings.ReadResourceString(33715))
        End If

    End Sub

    Private Sub CloseButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CloseButton.Click

        If fmWinPIM16 Then Me.HideCheckBox.Checked = False
        WriteSetting("Setting", "HideFunctions", Me.HideCheckBox.Checked)
        ' The menu update is requested only when the box is left unchecked.
        gbUpdateMenu = Not Me.HideCheckBox.Checked
        Me.Close()

    End Sub

    Private Sub RefreshButton_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RefreshButton.Click

        ' The flags are only ever set to True here. sBarNumber grows on every failed probe, so
        ' repeated clicks keep adding to it.
        If IsOutlookInstall("Outlook.Application") Then
            SaveSetting("WinPIM", "Setting", "OutlookInstalled", "YES")
            setOutlookExist = True
        Else
            SaveSetting("WinPIM", "Setting", "OutlookInstalled", "NO")
            sBarNumber += 1
        End If

        If Not IsOutlookInstall("Word.Application") Then
            SaveSetting("WinPIM", "Setting", "WordInstalled", "NO")
            sBarNumber += 1
        Else
            SaveSetting("WinPIM", "Setting", "WordInstalled", "YES")
            setWordExist = True
        End If

        ShowList()

    End Sub

    Private Sub HideCheckBox_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles HideCheckBox.CheckedChanged
        ' The Focused test limits this to the user's own clicks, so the programmatic assignments
        ' in Load and Close skip the check.
        If Me.HideCheckBox.Checked And Me.HideCheckBox.Focused Then
            If UserAdminCheck() Then Me.HideCheckBox.Checked = False
        End If
    End Sub

End Class
End Namespace
