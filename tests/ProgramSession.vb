Imports System.IO
Imports System.Reflection
Imports WinPIM

''' <summary>
''' The program as the job tests use it: a new data folder with its first user, logged in through
''' the login dialog's own code, and the main window set up by its own start (method_9), not shown.
''' One session serves all job tests, as one program serves all jobs.
''' </summary>
Friend Module ProgramSession
    Private window As frmMain
    Public Folder As String

    Public Const User As String = "admin"
    Public Const Password As String = "pw"

    ''' <summary>The main window after a login to a new data folder (made at the first call).</summary>
    Public Function Main() As frmMain
        If window IsNot Nothing Then
            ' Other tests log users on and open data files in folders of their own (the library keeps
            ' one session user and goes by the files opened last): the session's user and files are
            ' taken up again, as the login does it.
            Class5.user_0.Login(User, Password, "")
            Dim files() As String = {"contacts.wpx", "calendar.wpx", "tasks.wpx", "note2_index.wpx", "mail_index.wpx", "sms.wpx"}
            Dim dbs() As WinPIM15.DBDirect = {Class5.dbcontact_0, Class5.dbappointment_0, Class5.dbtask_0, Class5.dbnote_0, Class5.dbmail_0, Class5.dbsms}
            For i As Integer = 0 To files.Length - 1
                dbs(i).OpenDB(Class5.DataFolder & files(i))
            Next
            Return window
        End If
        Folder = Path.Combine(Path.GetTempPath(), "pim" & Guid.NewGuid().ToString("N")) & "/"
        Directory.CreateDirectory(Folder)
        ' The first user of a new folder, an administrator (level 5), as frmUser makes it.
        Dim users As New WinPIM15.DBDirect
        users.DataFolder = Folder
        users.CreateUser(User, 5 * 256 + 255, Password, False, "")
        users.CloseDB()

        Dim login As New frmLogin
        login.Retrieve_DataFolder(Folder)
        login.cboUser.Text = User
        login.txtPassword.Text = Password
        Invoke(login, "cmdOK_Click", login.cmdOK, EventArgs.Empty)
        If Not login.isLogin Then Throw New InvalidOperationException("login refused")

        window = My.Forms.frmMain
        Invoke(window, "method_9", False)
        Return window
    End Function

    ''' <summary>Calls a member of the program that only its own form or its event calls (a button's
    ''' PerformClick does nothing on a form that is not shown).</summary>
    Public Function Invoke(ByVal target As Object, ByVal name As String, ByVal ParamArray args() As Object) As Object
        Dim m As MethodInfo = target.GetType().GetMethod(name, BindingFlags.Instance Or BindingFlags.Static Or BindingFlags.Public Or BindingFlags.NonPublic)
        Return m.Invoke(target, args)
    End Function

    ''' <summary>A contact of the session's data folder, made current as a click in the list makes it.</summary>
    Public Function AddContact(ByVal ParamArray fields() As Object) As Integer
        With Class5.dbcontact_0
            .NewContact()
            For i As Integer = 0 To fields.Length - 1 Step 2
                .SetField(fields(i), fields(i + 1))
            Next
            Dim id As Integer = .AddContact()
            .SetPointer(id)
            Return id
        End With
    End Function

    ''' <summary>A setting of the session's user, as the options write it.</summary>
    Public Function UserSetting(ByVal section As String, ByVal key As String, ByVal value As String) As String
        Class5.smethod_87(section, key, value)
        Return value
    End Function

    ''' <summary>The item window opened last (item windows are shown, not modal).</summary>
    Public Function LastWindow() As WinPIM15.ItemWindow
        Return LastWindow(Of WinPIM15.ItemWindow)()
    End Function

    ''' <summary>The window of this kind opened last.</summary>
    Public Function LastWindow(Of T As Windows.Forms.Form)() As T
        Return Windows.Forms.Application.OpenForms.OfType(Of T)().Last()
    End Function

    ''' <summary>Runs what opens a modal dialog; reply answers the dialog (and closes it) once it shows.</summary>
    Public Sub Answer(ByVal run As Action, ByVal reply As Action(Of Windows.Forms.Form))
        Dim before As New List(Of Windows.Forms.Form)(Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)())
        Dim timer As New Windows.Forms.Timer With {.Interval = 50}
        AddHandler timer.Tick, Sub()
                                   Dim dialog As Windows.Forms.Form = Windows.Forms.Application.OpenForms.Cast(Of Windows.Forms.Form)().FirstOrDefault(Function(f) f.Modal AndAlso Not before.Contains(f))
                                   If dialog Is Nothing Then Return
                                   timer.Stop()
                                   reply(dialog)
                               End Sub
        timer.Start()
        Try
            run()
        Finally
            timer.Dispose()
        End Try
    End Sub

    ''' <summary>Clicks the button with this text id in a window or its parts.</summary>
    Public Sub ClickButton(ByVal window As Windows.Forms.Control, ByVal textId As Integer)
        For Each c As Windows.Forms.Control In window.Controls
            If TypeOf c Is Windows.Forms.Button AndAlso c.Text = WinPIM15.Language.GetString(textId) Then
                CType(c, Windows.Forms.Button).PerformClick()
                Return
            End If
            ClickButton(c, textId)
        Next
    End Sub
End Module
