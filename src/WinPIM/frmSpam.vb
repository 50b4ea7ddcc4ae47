' Edits the mail spam settings: a filter switch with four modes, deletion after a day count,
' whether contacts and sent mail count as white, and a white and a black list of entries. Load
' reads the values with GetSetting and fills both lists from fields 1 and 2 of InfoDB after
' SetPointer. OK writes everything back in the same shape and closes the form. Each list is kept
' as one comma-wrapped string per field, so ListToString and StringToList must stay mirror images.
' cmdStudy separately rebuilds the Bayes.dat word-statistics database.
Imports Microsoft.VisualBasic.Compatibility.VB6

Namespace WinPIM
Friend Class frmSpam
    Inherits System.Windows.Forms.Form

    Private Sub chkUseFilter_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkUseFilter.CheckStateChanged
       Dim Index As Short

        For Index = 0 To 3
            ' Unchecked is 0, so CBool gives False; Checked or Indeterminate enables all four mode
            ' options.
            optFilter(Index).Enabled = CBool(chkUseFilter.CheckState)
        Next Index

    End Sub
    Private Sub Close_Renamed_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Close_Renamed.Click
        Me.Close()
    End Sub
    Private Sub cmdAdd2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdAdd2.Click
       Dim Entry As String
        If Class5.common_0.InputBoxEx(ResourceStrings.GetString(33316), Entry, "", "") Then
            ' InStr returns 0 when there is no dot, so only entries containing a dot are added; a
            ' cancelled or dotless input changes nothing.
            If InStr(Entry, ".") Then
              lstBlack.Items.Add(Entry)
            End If
        End If
    End Sub
    Private Sub DelItems(ByVal listBox As System.Windows.Forms.ListBox)
      Dim n As Integer

        ' Nothing for an Integer is 0, so this leaves when no item is selected.
        If listBox.SelectedItems.Count = Nothing Then Exit Sub

        ' Removing from the end backwards keeps the indexes of the items still to be checked
        ' valid.
        For n = listBox.Items.Count - 1 To 0 Step -1
            If listBox.GetSelected(n) = True Then
                listBox.Items.RemoveAt(n)
            End If
        Next

    End Sub
    Private Sub cmdDel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDel.Click
        DelItems(lstWhite)
    End Sub
    Private Sub cmdDel2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDel2.Click
        DelItems(lstBlack)
    End Sub
    Private Sub cmdEdit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit.Click
       Dim Entry As String

        ' Nothing compares as 0 here, so a SelectedIndex of -1 (no selection) leaves before the
        ' selected item is read.
        If lstWhite.SelectedIndex < Nothing Then Exit Sub
        ' The current text is passed as the default, and the item is replaced in place only if the
        ' new entry contains a dot.
        If Class5.common_0.InputBoxEx(ResourceStrings.GetString(33316), Entry, "", GetItemString(lstWhite, lstWhite.SelectedIndex)) Then
            If InStr(Entry, ".") Then
                SetItemString(lstWhite, lstWhite.SelectedIndex, Entry)
            End If
        End If


    End Sub
    Private Sub cmdEdit2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdEdit2.Click
        Dim Entry As String

        If lstBlack.SelectedIndex < Nothing Then Exit Sub
        If Class5.common_0.InputBoxEx(ResourceStrings.GetString(33316), Entry, "", GetItemString(lstBlack, lstBlack.SelectedIndex)) Then
            If InStr(Entry, ".") Then
                SetItemString(lstBlack, lstBlack.SelectedIndex, Entry)
            End If
        End If

    End Sub
    Private Sub cmdNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdNew.Click
        Dim Entry As String
        If Class5.common_0.InputBoxEx(ResourceStrings.GetString(33316), Entry, "", "") Then
            If InStr(Entry, ".") Then
             lstWhite.Items.Add(Entry)
            End If
        End If
    End Sub
    Private Sub frmSpam_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim DeleteDays As Short

        Me.Icon = Nothing
        Class5.common_0.ResourceLoadFormStrings(Me)
        ' The stored value is 0 when the filter is off, or the chosen mode plus one; for example,
        ' 3 checks optFilter(2).
        If GetSetting("Mail", "Spam", CStr(2)) <> 0 Then
            chkUseFilter.CheckState = System.Windows.Forms.CheckState.Checked
            optFilter(CShort(GetSetting("Mail", "Spam", CStr(2)) - 1)).Checked = True
        Else
            chkUseFilter.CheckState = System.Windows.Forms.CheckState.Unchecked
        End If
        ' DeleteSpam holds 0 when deletion is off, or otherwise the number of days.
        chkDelete.Checked = Val(GetSetting("Mail", "DeleteSpam", CStr(0))) <> 0
        NumericDelete.Minimum = 3
        NumericDelete.Maximum = 30
        DeleteDays = CShort(GetSetting("Mail", "DeleteSpam", CStr(0)))
        ' Stored values below the minimum of 3, including 0 for off, show 7 days instead.
        If DeleteDays < NumericDelete.Minimum Then DeleteDays = 7
        NumericDelete.Value = DeleteDays
        chkContacts.CheckState = CShort(GetSetting("Mail", "ContactsIsWhite", CStr(1)))
        chkSent.CheckState = CShort(GetSetting("Mail", "SentIsWhite", CStr(1)))

        ' The same SetPointer argument is used in OK_Click, so the lists are read and written
        ' through the same fields.
        Class5.common_0.InfoDB.SetPointer(CStr(4))
        StringToList(lstWhite, 1)
        StringToList(lstBlack, 2)
    End Sub
    Private Sub OK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK.Click
        If chkUseFilter.CheckState Then
            ' Switch returns the value paired with the first checked option, giving 1 to 4 to
            ' match the decoding in Load.
            SaveSetting("Mail", "Spam", Interaction.Switch(optFilter(0).Checked, 1, optFilter(1).Checked, 2, optFilter(2).Checked, 3, optFilter(3).Checked, 4))
        Else
            SaveSetting("Mail", "Spam", 0)
        End If
        ' When deletion is off, 0 is stored in place of the day count.
        SaveSetting("Mail", "DeleteSpam", IIf(chkDelete.Checked, NumericDelete.Value, 0))
        SaveSetting("Mail", "ContactsIsWhite", chkContacts.CheckState)
        SaveSetting("Mail", "SentIsWhite", chkSent.CheckState)

        Class5.common_0.InfoDB.SetPointer(CStr(4))
        ListToString(lstWhite, 1)
        ListToString(lstBlack, 2)
        ' EditRecord runs only after both list fields have been set.
        Class5.common_0.InfoDB.EditRecord(False, 0, "", Nothing)

        Me.Close()
    End Sub
    Private Sub ListToString(ByRef listBox As System.Windows.Forms.ListBox, ByRef Field As Short)
      Dim n As Short
      Dim Str As String

        For n = 0 To listBox.Items.Count - 1
            Class5.AppendDelimited(Str, GetItemString(listBox, n), ",", False)
        Next n
        ' The extra commas wrap the list; for example, a.com and b.org become ",a.com,b.org," when
        ' joined by single commas.
        Class5.common_0.InfoDB.SetField(Field, "," & Str & ",")

    End Sub
    Private Sub StringToList(ByRef listBox As System.Windows.Forms.ListBox, ByRef Field As Short)
      Dim Str As String
      Dim Names() As String
      Dim n As Short

        Str = Class5.common_0.InfoDB.GetField(Field)
        If Str = "" Then
                Exit Sub
        End If

        Names = Split(Str, ",")

        ' Splitting ",a.com,b.org," gives "", "a.com", "b.org", "", so the first and last pieces
        ' are skipped, and blank pieces are skipped as well.
        For n = 1 To UBound(Names) - 1
            If Names(n).Trim() = "" Then Continue For
            listBox.Items.Add(Names(n))
        Next n

    End Sub
    Private Sub cmdStudy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdStudy.Click
      Dim SQL As String
      ' The word statistics of the spam filter, which opens the file at each check.
      Dim BayesDB As New WinPIM15.DBDirect

      SQL = "CREATE TABLE Main (ROWID INTEGER PRIMARY KEY, Token TEXT, RATE TEXT)"

        ' Closing first means the file at that path is not held open by this object before
        ' smethod_126 and CreateDB run on it.
        BayesDB.CloseDB()
        Class5.smethod_126(Class5.DataFolder & "Bayes.dat")
        BayesDB.CreateDB(Class5.DataFolder & "Bayes.dat", SQL)
        ' IF NOT EXISTS keeps this from failing if the index already exists; it speeds lookups by
        ' Token.
        BayesDB.Execute("create index IF NOT EXISTS idxT1 on Main(Token)", (False))

        BayesDB.CreateUser("Bayes", 1287, "", False, "")
        BayesDB.Login("Bayes", "", "")

        BayesDB.CloseDB()
        ' The message is shown only after the new database has been closed again.
        MsgBox(ResourceStrings.GetString(33319), MsgBoxStyle.Information)

    End Sub
End Class
End Namespace
