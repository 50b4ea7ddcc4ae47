Imports System.Windows.Forms
Imports WinPIM
Imports WinPIM15
Imports Xunit

''' <summary>The contact jobs through the main window: contacts, folders, the recycle bin, relations, columns and views.</summary>
Public Class ContactJobsTests

    ' The main window on the contacts module, its root folder selected.
    Private Shared Function Contacts() As frmMain
        Dim main As frmMain = ProgramSession.Main()
        ProgramSession.Invoke(main, "method_15", CShort(1))
        main.tvTreeView.SelectedNode = main.tvTreeView.Nodes("C_0")
        ' The window is not shown, so selecting the node raised no AfterSelect: the list is filled as it does.
        ProgramSession.Invoke(main, "RefreshContactList")
        Return main
    End Function

    ' The item window the main window opened last.
    Private Shared Function LastWindow() As ItemWindow
        Return Application.OpenForms.OfType(Of ItemWindow)().Last()
    End Function

    <Fact>
    Public Sub ContactIsCreatedOpenedEditedInPlaceAndShownOnItsTabs()
        Dim main As frmMain = Contacts()
        ProgramSession.Invoke(main, "Button_0_Activate", main.Button_0, EventArgs.Empty)
        Dim w As ItemWindow = LastWindow()
        w.Box(DBContact.ContactFields.FullName).Text = "Ann Lee"
        Dim id As Integer = w.Save()
        w.Close()
        Dim item As ListViewItem = main.lvListView.Items("C_" & id)
        Assert.Equal("Ann Lee", item.Text)

        ' A double click on the row opens the contact.
        Dim p As Drawing.Point = item.Bounds.Location + New Drawing.Size(3, 3)
        ProgramSession.Invoke(main, "lvListView_MouseDown", main.lvListView, New MouseEventArgs(MouseButtons.Left, 2, p.X, p.Y, 0))
        Assert.Equal(id, LastWindow().ID)
        LastWindow().Close()

        ' A click shows it in the reading pane; an edit there shows Save, which writes it.
        ProgramSession.Invoke(main, "ShowItemPreview", item)
        Dim pane As ItemWindow = Class5.dbcontact_0.BindPanel
        pane.Box(DBContact.ContactFields.FullName).Text = "Ann Stone"
        Assert.True(main.RibbonChunk_4.Visible)
        ProgramSession.Invoke(main, "Button_5_Activate", main.Button_5, EventArgs.Empty)
        Assert.False(main.RibbonChunk_4.Visible)
        Assert.Equal("Ann Stone", Class5.dbcontact_0.Query("select FullName from main where ROWID=" & id))
        Assert.Equal("Ann Stone", item.Text)

        ' The details tab of the pane.
        ProgramSession.Invoke(main, "Button_3_Activate", main.Button_3, EventArgs.Empty)
        Assert.True(main.Button_3.Checked)
        Assert.Equal(1, pane.Controls.OfType(Of TabControl)().Single().SelectedIndex)
    End Sub
End Class
