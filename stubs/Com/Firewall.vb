' Stand-ins for the Windows firewall reached by CreateObject("HNetCfg.FwMgr") and
' CreateObject("HNetCfg.FwAuthorizedApplication") (the network server dialog lets the program and
' its alerts through the firewall). There is no such firewall here: the profile records the
' applications it was asked to let through.
Imports System.Runtime.InteropServices

Namespace HNetCfg

    <ProgId("HNetCfg.FwMgr")>
    Public Class FwMgr

        Public ReadOnly Property LocalPolicy As New FwPolicy

    End Class

    Public Class FwPolicy

        Public ReadOnly Property CurrentProfile As New FwProfile

    End Class

    Public Class FwProfile

        ' The machine's one profile, whichever manager is asked.
        Private Shared ReadOnly _authorized As New FwAuthorizedApplications

        Public ReadOnly Property AuthorizedApplications As FwAuthorizedApplications
            Get
                Return _authorized
            End Get
        End Property

    End Class

    Public Class FwAuthorizedApplications

        Public ReadOnly List As New List(Of FwAuthorizedApplication)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ' An application already let through is replaced, as its path is its key.
        Public Sub Add(ByVal app As FwAuthorizedApplication)
            List.RemoveAll(Function(a) String.Equals(a.ProcessImageFileName, app.ProcessImageFileName, StringComparison.OrdinalIgnoreCase))
            List.Add(app)
        End Sub

    End Class

    <ProgId("HNetCfg.FwAuthorizedApplication")>
    Public Class FwAuthorizedApplication

        Public Property Name As String
        Public Property ProcessImageFileName As String
        Public Property Enabled As Boolean

    End Class

End Namespace
