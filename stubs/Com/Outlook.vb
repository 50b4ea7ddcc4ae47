' Stand-in for Microsoft Outlook, reached by CreateObject("Outlook.Application") (the Outlook sync,
' OutlookSyncer, and the folder list of the Outlook sync dialog). A plain host: one store whose
' default folders (calendar, contacts, tasks, notes) keep the items saved in them and hand them back
' by folder, by position and by EntryID. The store is kept in OutlookStandIn.xml in the user's
' application data folder, so what one sync puts there is there for the next.
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Xml.Serialization

Namespace Outlook

    <ProgId("Outlook.Application")>
    Public Class Application

        Public Function GetNamespace(ByVal Type As String) As [NameSpace]
            ' The Type argument is ignored here, while Outlook accepts only "MAPI".
            Return [NameSpace].Store
        End Function

    End Class

    Public Class [NameSpace]

        Private Shared _store As [NameSpace]
        Private ReadOnly _file As String
        Public ReadOnly Property Folders As New Folders

        Friend Shared ReadOnly Property Store As [NameSpace]
            Get
                If _store Is Nothing Then _store = New [NameSpace]
                Return _store
            End Get
        End Property

        Private Sub New()
            Dim root As New MAPIFolder("Personal Folders", 0)
            root.Folders.List.AddRange({New MAPIFolder("Calendar", 1), New MAPIFolder("Contacts", 2), New MAPIFolder("Tasks", 3), New MAPIFolder("Notes", 5)})
            Folders.List.Add(root)

            _file = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), "OutlookStandIn.xml")
            If File.Exists(_file) Then
                Using s As Stream = File.OpenRead(_file)
                    For Each saved As Item In CType(New XmlSerializer(GetType(List(Of Item))).Deserialize(s), List(Of Item))
                        saved.Parent = DefaultFolder(saved.ItemType)
                        saved.Parent.Items.List.Add(saved)
                    Next
                End Using
            End If
        End Sub

        Private Function DefaultFolder(ByVal itemType As Integer) As MAPIFolder
            Return Folders(1).Folders.List.Find(Function(f) f.DefaultItemType = itemType)
        End Function

        ' Outlook raises an error for an EntryID that is not in the store.
        Public Function GetItemFromID(ByVal EntryIDItem As String, Optional ByVal EntryIDStore As Object = Nothing) As Object
            ' The EntryIDStore argument is ignored, and only the default folders directly under
            ' the root are searched, while Outlook uses the store ID to find the item in that
            ' store.
            For Each folder In Folders(1).Folders.List
                Dim found = folder.Items.List.Find(Function(i) i.EntryID = EntryIDItem)
                If found IsNot Nothing Then Return found
            Next
            Throw New COMException("The item " & EntryIDItem & " is not in the store.")
        End Function

        Friend Sub Write()
            Dim all As New List(Of Item)
            For Each folder In Folders(1).Folders.List
                all.AddRange(folder.Items.List)
            Next
            Directory.CreateDirectory(Path.GetDirectoryName(_file))
            Dim serializer As New XmlSerializer(GetType(List(Of Item)))
            Using s As Stream = File.Create(_file)
                serializer.Serialize(s, all)
            End Using
        End Sub

    End Class

    ' Outlook's collections count from 1.
    Public Class Folders

        Friend ReadOnly List As New List(Of MAPIFolder)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As MAPIFolder
            Get
                ' An index outside 1 to Count throws ArgumentOutOfRangeException here, as it does
                ' in Items, while Outlook raises a COM error.
                Return List(Index - 1)
            End Get
        End Property

    End Class

    Public Class MAPIFolder

        Public ReadOnly Property Name As String
        ' Outlook's OlItemType: 0 mail, 1 appointment, 2 contact, 3 task, 5 note.
        Public ReadOnly Property DefaultItemType As Integer
        Public ReadOnly Property Folders As New Folders
        Public ReadOnly Property Items As Items

        Friend Sub New(ByVal name As String, ByVal defaultItemType As Integer)
            Me.Name = name
            Me.DefaultItemType = defaultItemType
            Items = New Items(Me)
        End Sub

    End Class

    Public Class Items

        Friend ReadOnly List As New List(Of Item)
        Private ReadOnly _folder As MAPIFolder

        Friend Sub New(ByVal folder As MAPIFolder)
            _folder = folder
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal Index As Integer) As Object
            Get
                Return List(Index - 1)
            End Get
        End Property

        ' A new item of the folder's own type; it joins the folder when it is saved.
        Public Function Add(Optional ByVal Type As Object = Nothing) As Object
            ' The Type argument is ignored, so the item is always of the folder's default type,
            ' while Outlook makes an item of the type that Type names.
            Dim created As Item
            Select Case _folder.DefaultItemType
                Case 1
                    created = New AppointmentItem
                Case 2
                    created = New ContactItem
                Case 3
                    created = New TaskItem
                Case 5
                    created = New NoteItem
                Case Else
                    Throw New COMException("Items of this folder cannot be added.")
            End Select
            created.Parent = _folder
            Return created
        End Function

    End Class

    <XmlInclude(GetType(ContactItem)), XmlInclude(GetType(AppointmentItem)), XmlInclude(GetType(TaskItem)), XmlInclude(GetType(NoteItem))>
    Public MustInherit Class Item

        ' Outlook shows a date that is not set as 1/1/4501.
        Friend Const NoDate As Date = #1/1/4501#

        Friend Parent As MAPIFolder
        Friend ReadOnly ItemType As Integer
        Public ReadOnly Property MessageClass As String
        Public Property EntryID As String = ""
        Public Property Body As String = ""
        Public Property Categories As String = ""

        Protected Sub New(ByVal messageClass As String, ByVal itemType As Integer)
            Me.MessageClass = messageClass
            Me.ItemType = itemType
        End Sub

        ' The first save gives the item its EntryID and puts it in its folder.
        Public Sub Save()
            If EntryID = "" Then
                EntryID = Guid.NewGuid().ToString("N").ToUpperInvariant()
                Parent.Items.List.Add(Me)
            End If
            [NameSpace].Store.Write()
        End Sub

        Public Sub Delete()
            ' The item is dropped from the store outright here, while Outlook moves a deleted item
            ' to the Deleted Items folder.
            Parent.Items.List.Remove(Me)
            [NameSpace].Store.Write()
        End Sub

    End Class

    Public Class ContactItem
        Inherits Item

        Public Sub New()
            MyBase.New("IPM.Contact", 2)
        End Sub

        Public Property FirstName As String = ""
        Public Property LastName As String = ""
        Public Property FileAs As String = ""
        Public Property NickName As String = ""
        Public Property Spouse As String = ""
        Public Property Children As String = ""
        Public Property Birthday As Date = NoDate
        Public Property Email1Address As String = ""
        Public Property Email2Address As String = ""
        Public Property WebPage As String = ""
        Public Property PagerNumber As String = ""
        Public Property MobileTelephoneNumber As String = ""
        Public Property RadioTelephoneNumber As String = ""
        Public Property HomeTelephoneNumber As String = ""
        Public Property Home2TelephoneNumber As String = ""
        Public Property HomeFaxNumber As String = ""
        Public Property HomeAddressCountry As String = ""
        Public Property HomeAddressState As String = ""
        Public Property HomeAddressCity As String = ""
        Public Property HomeAddressPostalCode As String = ""
        Public Property HomeAddressStreet As String = ""
        Public Property CompanyName As String = ""
        Public Property Department As String = ""
        Public Property OfficeLocation As String = ""
        Public Property JobTitle As String = ""
        Public Property BusinessTelephoneNumber As String = ""
        Public Property Business2TelephoneNumber As String = ""
        Public Property BusinessFaxNumber As String = ""
        Public Property BusinessAddressCountry As String = ""
        Public Property BusinessAddressState As String = ""
        Public Property BusinessAddressCity As String = ""
        Public Property BusinessAddressPostalCode As String = ""
        Public Property BusinessAddressStreet As String = ""
        Public Property OtherAddressCountry As String = ""
        Public Property OtherAddressState As String = ""
        Public Property OtherAddressCity As String = ""
        Public Property OtherAddressPostalCode As String = ""
        Public Property OtherAddressStreet As String = ""
        Public Property User1 As String = ""
        Public Property User2 As String = ""
        Public Property User3 As String = ""
        Public Property User4 As String = ""

    End Class

    ' What appointments and tasks share: a subject, a reminder and a recurrence.
    Public MustInherit Class RecurringItem
        Inherits Item

        Protected Sub New(ByVal messageClass As String, ByVal itemType As Integer)
            MyBase.New(messageClass, itemType)
        End Sub

        Public Property Subject As String = ""
        Public Property ReminderSet As Boolean
        ' Kept with the item in the store; Nothing while the item does not recur.
        Public Property Recurrence As RecurrencePattern

        Public ReadOnly Property IsRecurring As Boolean
            Get
                Return Recurrence IsNot Nothing
            End Get
        End Property

        ' Asking for the pattern makes the item recurring, as in Outlook.
        Public Function GetRecurrencePattern() As RecurrencePattern
            If Recurrence Is Nothing Then Recurrence = New RecurrencePattern
            Return Recurrence
        End Function

        Public Sub ClearRecurrencePattern()
            Recurrence = Nothing
        End Sub

    End Class

    Public Class AppointmentItem
        Inherits RecurringItem

        Public Sub New()
            MyBase.New("IPM.Appointment", 1)
        End Sub

        Public Property Start As Date = NoDate
        Public Property [End] As Date = NoDate
        Public Property Location As String = ""
        Public Property AllDayEvent As Boolean
        Public Property ReminderMinutesBeforeStart As Integer

    End Class

    Public Class TaskItem
        Inherits RecurringItem

        Public Sub New()
            MyBase.New("IPM.Task", 3)
        End Sub

        Public Property StartDate As Date = NoDate
        Public Property DueDate As Date = NoDate
        Public Property DateCompleted As Date = NoDate
        Public Property Complete As Boolean
        ' Outlook's OlImportance: 0 low, 1 normal, 2 high.
        Public Property Importance As Integer = 1
        Public Property ReminderTime As Date = NoDate

    End Class

    Public Class NoteItem
        Inherits Item

        Public Sub New()
            MyBase.New("IPM.StickyNote", 5)
        End Sub

    End Class

    Public Class RecurrencePattern

        ' Outlook's OlRecurrenceType: 0 daily, 1 weekly, 2 monthly, 3 month-nth, 5 yearly, 6 year-nth.
        Public Property RecurrenceType As Integer
        ' Outlook's OlDaysOfWeek bits: 1 Sunday, 2 Monday ... 64 Saturday.
        Public Property DayOfWeekMask As Integer
        Public Property Interval As Integer = 1
        Public Property PatternStartDate As Date = Item.NoDate
        Public Property PatternEndDate As Date = Item.NoDate

    End Class

End Namespace
