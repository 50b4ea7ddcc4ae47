' Sets up the main ribbon form: its field initializers create the sync helpers, collections and a
' background worker with each new form, and Dispose releases the component container before the
' base form's own cleanup.
Option Explicit On
Option Strict On

Imports WinPIM15
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Web
Imports RE = Rebex
Imports SSQLITE = System.Data.SQLite

Namespace WinPIM
Partial Friend Class frmMain
    Inherits Divelements.SandRibbon.RibbonForm
    Implements IMessageFilter

    ''' <summary>
    ''' Dispose frees this container only on an explicit dispose and only if it has been created.
    ''' </summary>
    Private icontainer_0 As System.ComponentModel.IContainer

#Region "Group 1"

    Private WithEvents CSyncNet_0 As New cSyncNet
    Private WithEvents GClass2_0 As New CloudCalendarSync

    '3/19/2016'
    Private WithEvents Class14_0 As New OutlookSyncer
    Private WithEvents CFolderSync_0 As New cFolderSync
#End Region

    '10/25/2018'
    Dim cPinYin_0 As New cPinYin

    '10/8/2018'
    Private string_4(0 To 42) As String

    '12/25/2021'
    '1/23/2021 move from notetabrow3'
    Dim collection_0 As New Collection

    '12/25/2021'
    '11/28/2019'
    Dim short_6 As Int16 = -1
    '11/29/2019'
    Dim collection_1 As New Collection

    Private WithEvents BackgroundWorker_0 As BackgroundWorker = New BackgroundWorker

    ''' <summary>
    ''' Field initializers above run before this body.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally ensures the base form is disposed even if disposing the container throws.
        Try
            If disposing AndAlso icontainer_0 IsNot Nothing Then
                icontainer_0.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
End Namespace
