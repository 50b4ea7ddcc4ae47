' Handles the search form's context-menu commands and the tooltips shown over the lvReport list.
' Each menu handler reads fields from the shared _contact record and passes them to an AppState
' helper, such as send, launch, map or module management. OnToolTipPopup uses the currently
' selected tab to build a preview for the list item under the stored popup point. On the contacts
' tab it also moves _contact's pointer, so later menu commands act on the last contact hovered.
' Option Compare Text makes every string comparison here case-insensitive, including the Tag check
' and the Like pattern in the tooltip handler.
Option Compare Text
Imports Rebex
Imports Rebex.Mail

Imports System.xml
Imports System.Text
Imports System.Net.Mail
Imports System.Runtime.InteropServices.Marshal
Imports System.Diagnostics.FileVersionInfo
Imports System.Security.Cryptography
Imports LumenWorks.Framework.IO.Csv
Imports Microsoft.Win32
Imports Divelements.SandRibbon
Imports CyveRo16
Imports System.Windows.Forms.Control
Namespace CyveRo
Partial Friend Class SearchForm
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' _helpRequestCount is passed unchanged to ShowHelp. _popupX and _popupY are the point
    ''' hit-tested against lvReport, which ListView.HitTest reads as client coordinates.
    ''' </summary>
    Dim _helpRequestCount, _popupX, _popupY As Integer
    ''' <summary>
    ''' Record that every contact menu command reads its fields from. OnToolTipPopup repositions it
    ''' with SetPointer, so its target changes as the user hovers.
    ''' </summary>
    Public _contact As DBContact.Item

    ''' <summary>
    ''' Its Tag holds the Name of the last item a tip was built for, so the tip is rebuilt only when
    ''' the hovered item changes.
    ''' </summary>
    Public WithEvents ToolTipControl As System.Windows.Forms.ToolTip

    Private Sub OnSendEmailClick(sender As Object, e As EventArgs) Handles faxSMenuItem.Click
        ' The sender's Tag, cast to a ContactFields value, picks which contact field becomes the
        ' third argument. One handler can serve several menu items this way.
        AppState.SendToContact(_contact.GetField(DBContact.ContactFields.ContactName), _contact.GetField(DBContact.ContactFields.Contact_ENGLISH_NAME),
                               _contact.GetField(CType(sender.Tag, DBContact.ContactFields)))
    End Sub

    Private Sub OnSendEmailCopyClick(sender As Object, e As EventArgs) Handles faxHMenuItem.Click
        AppState.SendToContact(_contact.GetField(DBContact.ContactFields.ContactName), _contact.GetField(DBContact.ContactFields.Contact_ENGLISH_NAME),
                               _contact.GetField(CType(sender.Tag, DBContact.ContactFields)))
    End Sub

    Private Sub OnSendSmsClick(sender As Object, e As EventArgs) Handles gsmMessageMenuItem.Click
        ' Takes the target from the focused list item's Tag, not from _contact, so an item must
        ' have focus when this runs.
        AppState.SmsManager.NewSMS(CStr(lvReport.FocusedItem.Tag), False)
    End Sub

    Private Sub OnSettingsClick(sender As Object, e As EventArgs) Handles smsSelectMenuItem.Click
        My.Forms.MainForm.ShowSettings()
    End Sub

    Private Sub OnCopyNameEmailClick(sender As Object, e As EventArgs) Handles mailEmptyMenuItem.Click
        ' Builds "Name <Email>" from two fields, for example name A and email E give "A <E>". It
        ' is passed with mode 1, while the two URL handlers below pass 2.
        AppState.LaunchTarget(_contact.GetField(DBContact.ContactFields.ContactName) & " <" & _contact.GetField(DBContact.ContactFields.Contact_EMAIL) & ">", 1)
    End Sub

    Private Sub OnHideClick(sender As Object, e As EventArgs) Handles mailSelectMenuItem.Click
        AppState.SetMainWindowVisible(False)
    End Sub

    Private Sub OnRefreshClick(sender As Object, e As EventArgs) Handles copyMailMenuItem.Click
        AppState.RefreshAll()
    End Sub

    Private Sub OnCopyPhoneClick(sender As Object, e As EventArgs) Handles wwwSMenuItem.Click
        ' Launches the contact's URL field with mode 2, despite the handler's name.
        AppState.LaunchTarget(_contact.GetField(DBContact.ContactFields.Contact_URL), 2)
    End Sub

    Private Sub OnCopyMobileClick(sender As Object, e As EventArgs) Handles wwwPersonalMenuItem.Click
        AppState.LaunchTarget(_contact.GetField(DBContact.ContactFields.Contact_PERSONAL_URL), 2)
    End Sub

    Private Sub OnOpenQqClick(sender As Object, e As EventArgs) Handles sendQqMenuItem.Click
        ' Joins a fixed URI prefix with the WebQQ field and passes mode 0, as the ICQ handler
        ' does.
        AppState.LaunchTarget("tencent://message/?uin=" & _contact.GetField(DBContact.ContactFields.WebQQ), 0)
    End Sub

    Private Sub OnOpenIcqClick(sender As Object, e As EventArgs) Handles sendIcqMenuItem.Click
        AppState.LaunchTarget("icq:" & _contact.GetField(DBContact.ContactFields.ICQ), 0)
    End Sub

    Private Sub OnModuleManagementClick(sender As Object, e As EventArgs) Handles mailModuleNewMenuItem.Click
        AppState.ModuleManager.ModuleManagement(_contact)
    End Sub

    Private Sub OnHelpRequested(sender As Object, hlpevent As HelpEventArgs)
        AppState.ShowHelp(Me, _helpRequestCount)
    End Sub

    Private Sub OnToolTipPopup(sender As Object, e As PopupEventArgs)
        Dim shortKey As Integer
        ' A hit test that finds no item cancels the popup at the end of this method.
        Dim hitItem As ListViewItem = lvReport.HitTest(_popupX, _popupY).Item
        If hitItem IsNot Nothing Then
            ' If the same item is hovered again, nothing is rebuilt and Cancel stays False, so the
            ' tip set last time is shown again.
            If ToolTipControl.Tag <> hitItem.Name Then
                ToolTipControl.Tag = hitItem.Name
                ' shortKey goes to ParseItemKey along with the item's Name. The later cases use it
                ' as the record key whenever they do not use the item's Tag.
                AppState.ParseItemKey(hitItem.Name, shortKey)
                Dim tipText As String
                ' Tab indexes start at 0, so adding 1 maps the first tab to Case 1. Tab 5 and any
                ' tab past 7 never show a tip.
                Select Case TabStrip.SelectedIndex + 1
                    Case 1
                        ' Moves the shared _contact record to the hovered contact. SetPointer is
                        ' called only when the pointer differs, to avoid needless repositioning.
                        If _contact.GetPointer <> shortKey Then _contact.SetPointer(shortKey)
                        tipText = AppState.ContactDb.Tips(_contact, True, False, False, "")
                        ToolTipControl.ToolTipTitle = hitItem.Text
                        ToolTipControl.SetToolTip(lvReport, tipText)
                    Case 2
                        ' The appointment tab stores the record number in the item's Tag. An empty
                        ' preview cancels the popup instead of showing a blank tip.
                        tipText = AppState.AppointmentIndex.GetPreview(CInt(hitItem.Tag))
                        If tipText <> "" Then
                            ToolTipControl.ToolTipTitle = ResourceStrings.GetString(30166)
                            ToolTipControl.SetToolTip(lvReport, tipText)
                        Else
                            e.Cancel = True
                        End If
                    Case 3
                        tipText = AppState.TaskDb.GetPreview(CInt(hitItem.Tag), False)
                        If tipText <> "" Then
                            ToolTipControl.ToolTipTitle = CStr(AppState.TaskDb.GetFieldCaption(DBTask.TaskFields.Description))
                            ToolTipControl.SetToolTip(lvReport, tipText)
                        Else
                            e.Cancel = True
                        End If
                    Case 4
                        ' On the notes tab the Tag is read as a string key to construct the note
                        ' item.
                        Dim noteItem = New DBNote.Item(hitItem.Tag.ToString())
                        tipText = AppState.NoteDb.Tips(noteItem, True)
                        ToolTipControl.ToolTipTitle = ""
                        ToolTipControl.SetToolTip(lvReport, tipText)
                    Case 5
                        e.Cancel = True
                    Case 6, 7
                        ' On tabs 6 and 7 the list mixes record kinds. The Short code in each
                        ' item's Tag picks the kind, and shortKey replaces the Tag as the record
                        ' key.
                        Select Case hitItem.Tag
                            Case 30110S
                                Dim tipContact = New DBContact.Item(CStr(shortKey))
                                tipText = AppState.ContactDb.Tips(tipContact, True, False, False, "")
                                ToolTipControl.ToolTipTitle = hitItem.Text
                                ToolTipControl.SetToolTip(lvReport, tipText)
                            Case 30114S
                                tipText = AppState.AppointmentIndex.GetPreview(shortKey)
                                ' Items whose Name starts with E (or e, under text comparison) get
                                ' an empty text here, so their tip is cancelled.
                                If hitItem.Name Like "E*" Then tipText = ""
                                If tipText = "" Then
                                    e.Cancel = True
                                Else
                                    ToolTipControl.ToolTipTitle = ResourceStrings.GetString(30166)
                                    ToolTipControl.SetToolTip(lvReport, tipText)
                                End If
                            Case 30115S
                                tipText = AppState.TaskDb.GetPreview(shortKey, False)
                                If tipText <> "" Then
                                    ToolTipControl.ToolTipTitle = CStr(AppState.TaskDb.GetFieldCaption(DBTask.TaskFields.Description))
                                    ToolTipControl.SetToolTip(lvReport, tipText)
                                Else
                                    e.Cancel = True
                                End If
                            Case 30117S
                                Dim noteItem = New DBNote.Item(CStr(shortKey))
                                tipText = AppState.NoteDb.Tips(noteItem, True)
                                ToolTipControl.ToolTipTitle = ""
                                ToolTipControl.SetToolTip(lvReport, tipText)
                            Case Else
                                e.Cancel = True
                        End Select
                    Case Else
                        e.Cancel = True
                End Select
            End If
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub OnOpenMapHomeClick(sender As Object, e As EventArgs) Handles mapHomeMenuItem.Click
        ' Passes city, street, district, state and postcode in this order. The work and other
        ' handlers below keep the same order with their own field sets.
        AppState.ContactDb.OpenMap(_contact.GetField(DBContact.ContactFields.ContactCity), _contact.GetField(DBContact.ContactFields.ContactStreet),
                                   _contact.GetField(DBContact.ContactFields.ContactDistrict), _contact.GetField(DBContact.ContactFields.ContactState),
                                   _contact.GetField(DBContact.ContactFields.ContactPost))

    End Sub

    Private Sub OnOpenMapWorkClick(sender As Object, e As EventArgs) Handles mapCompanyMenuItem.Click
        AppState.ContactDb.OpenMap(_contact.GetField(DBContact.ContactFields.ContactWorkCity),
                                   _contact.GetField(DBContact.ContactFields.ContactWorkStreet),
                                   _contact.GetField(DBContact.ContactFields.ContactWorkDistrict),
                                   _contact.GetField(DBContact.ContactFields.ContactWorkState),
                                   _contact.GetField(DBContact.ContactFields.ContactWorkPost))

    End Sub

    Private Sub OnOpenMapOtherClick(sender As Object, e As EventArgs) Handles mapOtherMenuItem.Click
        AppState.ContactDb.OpenMap(_contact.GetField(DBContact.ContactFields.ContactOtherCity),
                                   _contact.GetField(DBContact.ContactFields.ContactOtherStreet),
                                   _contact.GetField(DBContact.ContactFields.ContactOtherDistrict),
                                   _contact.GetField(DBContact.ContactFields.ContactOtherState),
                                   _contact.GetField(DBContact.ContactFields.ContactOtherPost))

    End Sub

    Private Sub InitializeComponent()
        UpdateStatusText()
    End Sub

    Private Sub OnOptionsClick(sender As Object, e As EventArgs) Handles exportButton.Click
        ' My.Forms returns one shared default instance, so both values are reset to 0 on every
        ' call before the modal dialog opens.
        My.Forms.SettingsForm.key = 0
        My.Forms.SettingsForm.PageIndex = 0
        My.Forms.SettingsForm.ShowDialog()
    End Sub

    Protected Overrides ReadOnly Property CreateParams() As CreateParams
        Get
            ' Only when the OS major version is above 5 is an extra extended-style bit ORed into
            ' ExStyle. At 5 or below the base parameters are returned untouched. WinForms reads
            ' CreateParams when the window handle is created, so the bit takes effect only at that
            ' point.
            If Environment.OSVersion.Version.Major > 5 Then
                Dim styleParams As CreateParams
                styleParams = MyBase.CreateParams
                styleParams.ExStyle = styleParams.ExStyle Or 33554432
                Return styleParams
            Else
                Return MyBase.CreateParams
            End If
        End Get
    End Property

    Private Sub OnOpenFocusedItemClick(sender As Object, e As EventArgs) Handles openMenuItem.Click
        ' Passes FocusedItem as it is; if no item has focus, OpenItem receives Nothing.
        OpenItem(lvReport.FocusedItem)
    End Sub

    ''' <summary>
    ''' Callback signature that takes two Short codes and a list string.
    ''' </summary>
    Private Delegate Sub StyleActionCallback(ByVal iStyle As Short, ByVal iAction As Short, ByVal sList As String)
End Class
End Namespace
