' Drives a search-criteria panel whose controls are created elsewhere and handed in through
' BindControls. LoadFieldList fills the field combo for one record kind, each entry carrying a
' numeric field code as item data. Choosing a field runs cboFields_SelectedIndexChanged, which
' calls LoadLogic to pick the comparison list and may fill the value combo. Choosing a comparison
' then shows or hides the value inputs and the operator combo. The recordType set by LoadFieldList
' is read by every handler, so BindControls must come first and LoadFieldList second.
Namespace WinPIM
Public Class SearchDialog
    ''' <summary>
    ''' Declared WithEvents so the Handles clauses below attach as soon as BindControls assigns each
    ''' control; cboOperator, txtValue and cboValue are only read or written, never listened to.
    ''' </summary>
    Private WithEvents txtGroup As TextBox
    Private WithEvents cmdGroup As Button
    Private WithEvents cboFields As ComboBox
    Private cboOperator As ComboBox
    Private WithEvents cboLogic As ComboBox
    Private txtValue As TextBox
    Private cboValue As ComboBox
    ''' <summary>
    ''' Record kind from the last LoadFieldList call; the code branches on 7, 9, 11, 13 and anything
    ''' below 7, and any other value gets only the placeholder field.
    ''' </summary>
    Private recordType As Integer
    ''' <summary>
    ''' Only stores references; every other method dereferences these fields, so this must run
    ''' before LoadFieldList or any event can fire.
    ''' </summary>
    Public Sub BindControls(ByVal groupText As TextBox, ByVal groupButton As Button, ByVal fieldsCombo As ComboBox, ByVal operatorCombo As ComboBox, ByVal logicCombo As ComboBox, ByVal valueText As TextBox, ByVal valueCombo As ComboBox)
        txtGroup = groupText
        cmdGroup = groupButton
        cboFields = fieldsCombo
        cboOperator = operatorCombo
        cboLogic = logicCombo
        txtValue = valueText
        cboValue = valueCombo
    End Sub
    Public Sub LoadFieldList(ByVal recordKind As Integer)
        cboFields.Items.Clear()
        recordType = recordKind
        ' Resets the group id that cmdGroup_Click reads back through Val as the folder browser's
        ' starting id.
        txtGroup.Tag = 0
        ' The placeholder with code -99 always lands at index 0; LoadLogic uses SelectedIndex > 0
        ' to tell it apart from a real field, so it must stay first.
        AddField(ResourceStrings.GetString(21912), -99)

        ' The codes given here are the ones cboFields_SelectedIndexChanged and
        ' cboLogic_SelectedIndexChanged branch on for the same kind, so a code changed here must
        ' change there too; the same code can mean a different field in another kind, e.g. 12 in
        ' kind 7 versus kind 9.
        Select Case recordType
            Case (9)
                AddField(ResourceStrings.GetString(21921), 3)
                AddField(ResourceStrings.GetString(30115), 4)
                AddField(ResourceStrings.GetString(21917), 11)
                AddField(ResourceStrings.GetString(21905), 1)
                AddField(ResourceStrings.GetString(21906), 2)
                AddField(ResourceStrings.GetString(30207), 12)
                AddField(ResourceStrings.GetString(30110), 8)
                AddField(ResourceStrings.GetString(21913), 5)
                AddField(ResourceStrings.GetString(22002), 9)
                AddField("%", 10)
                AddField(ResourceStrings.GetString(21243), 6)
                AddField(ResourceStrings.GetString(21950), 22)
                AddField(ResourceStrings.GetString(21929), 25)
                ' The caption comes from the contact database's field definition 80; if it is
                ' blank, AddField leaves the entry out.
                AddField(Class5.dbcontact_0.FieldDefineName(80), 24)
                AddField(ResourceStrings.GetString(30074), 26)
                AddField(ResourceStrings.GetString(30077), 27)
                AddField(ResourceStrings.GetString(33405), 28)
                AddField(ResourceStrings.GetString(33406), 29)
            Case (7)
                AddField(ResourceStrings.GetString(21921), 3)
                AddField(ResourceStrings.GetString(21259), 4)
                AddField(ResourceStrings.GetString(30114), 5)
                AddField(ResourceStrings.GetString(21903), 1)
                AddField(ResourceStrings.GetString(21904), 2)
                AddField(ResourceStrings.GetString(21255), 12)
                AddField(ResourceStrings.GetString(30110), 9)
                AddField(ResourceStrings.GetString(21913), 6)
                AddField(ResourceStrings.GetString(21243), 7)
                AddField(ResourceStrings.GetString(21950), 18)
                AddField(ResourceStrings.GetString(21929), 21)
                AddField(ResourceStrings.GetString(30037), 20)
                AddField(ResourceStrings.GetString(30074), 22)
                AddField(ResourceStrings.GetString(30077), 23)
                AddField(ResourceStrings.GetString(33405), 24)
                AddField(ResourceStrings.GetString(33406), 25)
            Case (11)
                ' Default group caption, replaced when the user picks a folder through cmdGroup.
                txtGroup.Text = ResourceStrings.GetString(30089)
                AddField(ResourceStrings.GetString(21921), 1)
                AddField(ResourceStrings.GetString(30117), 2)
                AddField(ResourceStrings.GetString(21243), 3)
                AddField(ResourceStrings.GetString(33028), 21)
                AddField(ResourceStrings.GetString(33033), 20)
                AddField(ResourceStrings.GetString(30110), 22)
                AddField(ResourceStrings.GetString(21929), 14)
                AddField(Class5.dbcontact_0.FieldDefineName(80), 13)
                AddField(ResourceStrings.GetString(30074), 15)
                AddField(ResourceStrings.GetString(30077), 16)
                AddField(ResourceStrings.GetString(33405), 17)
                AddField(ResourceStrings.GetString(33406), 18)
            Case (13)
                txtGroup.Text = ResourceStrings.GetString(33101)
                AddField(ResourceStrings.GetString(33007), 1)
                AddField(ResourceStrings.GetString(22205), 2)
                AddField(ResourceStrings.GetString(21921), 5)
                AddField(ResourceStrings.GetString(10414), 7)
                AddField(ResourceStrings.GetString(21243), 8)
                AddField(ResourceStrings.GetString(33010), 10)
                AddField(ResourceStrings.GetString(21929), 23)
                AddField(ResourceStrings.GetString(21950), 20)
                AddField(ResourceStrings.GetString(33025), 6)
                AddField(ResourceStrings.GetString(30074), 24)
                AddField(ResourceStrings.GetString(30077), 25)
                AddField(ResourceStrings.GetString(33405), 26)
                AddField(ResourceStrings.GetString(33406), 27)
            Case Is < 7
                txtGroup.Text = ResourceStrings.GetString(30214)
                ' The contact field list arrives as one comma-separated string of numeric codes,
                ' which doubles as the item data.
                Dim fieldList As String = Class5.dbcontact_0.GetSortedFields(False, True, False, False)
                Dim fields As String() = Split(fieldList, ",")
                Dim current As Integer
                Dim field As String
                For current = 0 To UBound(fields)
                    field = fields(current)
                    If field = CStr(201) Then
                        ' Code 201 is listed only when the Zodiac setting converts to True; its
                        ' default "0" makes CBool return False, so it stays hidden unless set.
                        If CBool(Class5.smethod_86("Setting", "Zodiac", CStr(0))) Then
                            AddField(ResourceStrings.GetString(21914), 201)
                        End If
                    Else
                        ' The code string is passed to a Short parameter, so every entry in the
                        ' list has to convert to a number.
                        AddField(Class5.dbcontact_0.FieldDefineName(fields(current)), fields(current))
                    End If
                Next

        End Select

        ' Selecting the placeholder raises cboFields_SelectedIndexChanged whenever the index
        ' actually changes, which loads the first comparison list.
        cboFields.SelectedIndex = 0

        'Operator combo box
        With cboOperator
            .Items.Add(ResourceStrings.GetString(10700))
            .Items.Add(ResourceStrings.GetString(21723))
            .Items.Add(ResourceStrings.GetString(21724))
            .Items.Add(ResourceStrings.GetString(21725))
            ' The fourth operator is the default; the logic handler puts this index back whenever
            ' it hides the combo, so a hidden operator still holds it.
            .SelectedIndex = 3
        End With
    End Sub
    ''' <summary>
    ''' Blank captions are dropped, so a field without a name never appears; the ListBoxItem pairs
    ''' the caption with the code that GetItemData later returns.
    ''' </summary>
    Private Sub AddField(ByVal caption As String, ByRef itemData As Short)
        If caption <> "" Then
            With cboFields
                .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(caption, itemData))
            End With
        End If
    End Sub
    ''' <summary>
    ''' Picks a browser title per record kind, with everything that is not 13 or 11 using the
    ''' contact title.
    ''' </summary>
    Private Sub cmdGroup_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdGroup.Click
        Dim groupName As String
        Dim groupId As Integer = Val(txtGroup.Tag)
        Dim title As String
        Select Case recordType
            Case 13
                title = ResourceStrings.GetString(10414)
            Case 11
                title = ResourceStrings.GetString(30089)
            Case Else
                title = ResourceStrings.GetString(30214)
        End Select
        ' The group name and id are used only after a True return; otherwise the box keeps its
        ' current text and Tag.
        If Class5.common_0.BrowseFolder(title, groupName, groupId) Then
            txtGroup.Text = groupName
            txtGroup.Tag = groupId
        End If

    End Sub
    ''' <summary>
    ''' Kind 0 is the text list, 1 the date list and 2 the pick-list; item data 1–7 and 8–9 are what
    ''' cboLogic_SelectedIndexChanged tests, with 8 and 9 switching to the value combo.
    ''' </summary>
    Private Sub LoadLogic(ByVal logicKind As Short)
        With cboLogic
            .Items.Clear()
            Select Case logicKind
                Case 0
                    .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceStrings.GetString(21932), 0))
                    'text
                    If cboFields.SelectedIndex > 0 Then
                        .Items.Add(ResourceStrings.GetString(21930))
                        .Items.Add(ResourceStrings.GetString(21931))
                        .Items.Add("=")
                        .Items.Add(">")
                        .Items.Add(">=")
                        .Items.Add("<")
                        .Items.Add("<=")
                        .Items.Add(ResourceStrings.GetString(21933))
                    End If
                Case 1
                    'dates
                    .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem("=", 1))
                    .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(">", 2))
                    .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(">=", 3))
                    .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem("<", 4))
                    .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem("<=", 5))
                    .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceStrings.GetString(21933), 6))
                    .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceStrings.GetString(21726), 7))
                Case 2
                    .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem("=", 8))
                    .Items.Add(New Microsoft.VisualBasic.Compatibility.VB6.ListBoxItem(ResourceStrings.GetString(21933), 9))
            End Select
            ' Setting the index after the clear raises cboLogic_SelectedIndexChanged, so input
            ' visibility always follows the list just loaded.
            .SelectedIndex = 0
        End With
    End Sub
    ''' <summary>
    ''' Starts from the text list, then lets the field code switch to the date or pick-list and fill
    ''' the value combo; the caption checks at the end run last and so override the code-based
    ''' choice in every record kind.
    ''' </summary>
    Private Sub cboFields_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboFields.SelectedIndexChanged
        LoadLogic(0)
        With cboValue
            Select Case recordType
                Case 7 'Calendar
                    Select Case Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(cboFields, cboFields.SelectedIndex)
                        Case 12
                            LoadLogic(2)
                            .Items.Clear()
                            .Items.Add(ResourceStrings.GetString(40041))
                            .Items.Add(ResourceStrings.GetString(21252))
                            .Items.Add(ResourceStrings.GetString(21253))
                            Dim current As Short
                            ' Nine saved calendar names, keys NT_3 to NT_11, each defaulting to
                            ' the base caption plus current - 2, so current = 3 gives number 1 and
                            ' current = 11 gives 9; with the three fixed entries the list holds
                            ' twelve.
                            For current = 3 To 11
                                .Items.Add(Class5.smethod_86("Calendar", "NT" & "_" & current, ResourceStrings.GetString(21254) & " " & current - 2))
                            Next
                        Case 1, 2, 20, 21
                            LoadLogic(1)
                    End Select
                Case 9
                    Select Case Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(cboFields, cboFields.SelectedIndex)
                        Case 1, 2, 12, 24, 25, 10
                            LoadLogic(1)
                        Case 11, 9
                            LoadLogic(2)
                        Case Else
                            ' Any other code above 100 is treated as a pick-list field.
                            If Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(cboFields, cboFields.SelectedIndex) > 100 Then
                                LoadLogic(2)
                            End If
                    End Select
                    ' The value list is cleared for every field of this kind and refilled only for
                    ' codes 9 and 11.
                    .Items.Clear()
                    Select Case Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(cboFields, cboFields.SelectedIndex)
                        Case 9
                            .Items.Add(ResourceStrings.GetString(22003))
                            .Items.Add(ResourceStrings.GetString(22005))
                            .Items.Add(ResourceStrings.GetString(22004))
                            .Items.Add(ResourceStrings.GetString(22008))
                            .Items.Add(ResourceStrings.GetString(22009))
                        Case 11
                            .Items.Add(ResourceStrings.GetString(21235))
                            .Items.Add(ResourceStrings.GetString(21236))
                            .Items.Add(ResourceStrings.GetString(21237))
                    End Select
                Case 11
                    Select Case Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(cboFields, cboFields.SelectedIndex)
                        Case 13, 14, 20
                            LoadLogic(1)
                    End Select
                    .Items.Clear()
                Case 13
                    Select Case Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(cboFields, cboFields.SelectedIndex)
                        Case 10, 22, 23
                            LoadLogic(1)
                    End Select
                    .Items.Clear()
                Case Is < 7
                    Select Case Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(cboFields, cboFields.SelectedIndex)
                        Case 51, 80, 81
                            LoadLogic(1)
                        ' Is >= 200 covers both 201 and 202, which get fixed value lists below.
                        Case 40, 53, 73, Is >= 200
                            LoadLogic(2)
                    End Select
                    .Items.Clear()
                    Select Case Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(cboFields, cboFields.SelectedIndex)
                        Case 40
                            .Items.Add("")
                            .Items.Add(ResourceStrings.GetString(30318))
                            .Items.Add(ResourceStrings.GetString(30319))
                        Case 201
                            .Items.Add(ResourceStrings.GetString(21729))
                            .Items.Add(ResourceStrings.GetString(21730))
                            .Items.Add(ResourceStrings.GetString(21731))
                            .Items.Add(ResourceStrings.GetString(21732))
                            .Items.Add(ResourceStrings.GetString(21733))
                            .Items.Add(ResourceStrings.GetString(21734))
                            .Items.Add(ResourceStrings.GetString(21735))
                            .Items.Add(ResourceStrings.GetString(21736))
                            .Items.Add(ResourceStrings.GetString(21737))
                            .Items.Add(ResourceStrings.GetString(21738))
                            .Items.Add(ResourceStrings.GetString(21727))
                            .Items.Add(ResourceStrings.GetString(21728))
                        Case 202
                            ' The resource is read as twelve single characters, one entry per
                            ' position; if it is shorter, Mid yields empty strings for the missing
                            ' positions.
                            Dim letters As String = ResourceStrings.GetString(42008)
                            Dim current As Short
                            For current = 1 To 12
                                .Items.Add(Mid(letters, current, 1))
                            Next
                        Case 53, 73
                            .Items.Add(ResourceStrings.GetString(21710))
                            .Items.Add(ResourceStrings.GetString(21711))
                    End Select
                    ' Preselects the first value so the combo never shows an empty choice when
                    ' values exist.
                    If .Items.Count <> 0 Then
                        .SelectedIndex = 0
                    End If
            End Select
            ' Matched by caption rather than code, so these fields behave the same in every record
            ' kind that lists them.
            Select Case cboFields.Text
                Case ResourceStrings.GetString(21950)
                    LoadLogic(2)
                    PopulateCategory()
                Case ResourceStrings.GetString(30074), ResourceStrings.GetString(30077), ResourceStrings.GetString(33406), ResourceStrings.GetString(33405)
                    LoadLogic(2)
                    ' The Boolean is True only for the captions 33406 and 33405, and it is
                    ' inverted when passed to GetUserList.
                    PopulateStatuses(cboFields.Text = ResourceStrings.GetString(33406) Or cboFields.Text = ResourceStrings.GetString(33405))
            End Select
            If .Items.Count <> 0 Then
                .SelectedIndex = 0
            End If
        End With

    End Sub
    ''' <summary>
    ''' The value combo is shown only for logic codes 8 and 9 and the text box otherwise; the
    ''' operator is hidden for code 0 or whenever the value combo shows.
    ''' </summary>
    Private Sub cboLogic_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cboLogic.SelectedIndexChanged
        cboValue.Visible = (Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(cboLogic, cboLogic.SelectedIndex) = 8) Or (Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(cboLogic, cboLogic.SelectedIndex) = 9)
        txtValue.Visible = Not cboValue.Visible
        ' Not binds tighter than And, so this reads as (not code 0) and (value combo hidden).
        cboOperator.Visible = Not (Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(cboLogic, cboLogic.SelectedIndex) = 0) And Not cboValue.Visible
        Select Case recordType
            ' For calendar and kind 9, the field code alone decides the operator, overriding the
            ' rule above, so only date-type fields get an operator.
            Case 7
                'Calendar
                Select Case Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(cboFields, cboFields.SelectedIndex)
                    Case 1, 2, 20, 21
                        cboOperator.Visible = True
                    Case Else
                        cboOperator.Visible = False
                End Select
                If cboOperator.Visible = False Then
                    cboOperator.SelectedIndex = 3
                End If
            Case 9
                Select Case Microsoft.VisualBasic.Compatibility.VB6.Support.GetItemData(cboFields, cboFields.SelectedIndex)
                    Case 1, 2, 12, 24, 25
                        cboOperator.Visible = True
                    Case Else

                        cboOperator.Visible = False
                End Select
                If cboOperator.Visible = False Then
                    cboOperator.SelectedIndex = 3
                End If

        End Select
    End Sub
    ''' <summary>
    ''' Takes the category list from the note database for kind 11, mail for 13 and contacts
    ''' otherwise, then trims, drops blanks and sorts it.
    ''' </summary>
    Private Sub PopulateCategory()
        Dim categoryList As String
        Select Case recordType
            Case 11
                categoryList = CType(Class5.dbnote_0, WinPIM15.DBDirect).Categories
            Case 13
                categoryList = CType(Class5.dbmail_0, WinPIM15.DBDirect).Categories
            Case Else
                categoryList = CType(Class5.dbcontact_0, WinPIM15.DBDirect).Categories
        End Select
        Dim categories As String() = Split(categoryList, ",")
        Dim current As Short
        Dim next_cat As Short
        ' Rebuilds the list from trimmed non-blank entries, e.g. " Work,,Home " becomes
        ' "Work,Home" and then sorts to Home, Work.
        categoryList = "" 'strip blanks for sort order & display
        For next_cat = 0 To UBound(categories)
            If Trim(categories(next_cat)) = "" Then
            ElseIf categoryList = "" Then
                categoryList = Trim(categories(next_cat))
            Else
                categoryList = categoryList & "," & Trim(categories(next_cat))
            End If
        Next
        cboValue.Items.Clear()
        ' If every entry was blank, Split on the empty string gives one empty element, so the
        ' combo then holds the header and one blank line.
        categories = Split(categoryList, ",")
        Array.Sort(categories)
        For current = 0 To UBound(categories)
            cboValue.Items.Add(categories(current))
        Next
        ' The header goes in after sorting so it always stays at the top.
        cboValue.Items.Insert(0, ResourceStrings.GetString(30703))
    End Sub
    Private Sub PopulateStatuses(ByVal isCallField As Boolean)
        ' The result is late-bound and must be an array, since UBound and indexing are applied to
        ' it directly.
        Dim status As Object = Class5.GetUserList(Not isCallField, False)
        cboValue.Items.Clear()
        ' With three users UBound is 2, giving "{null}" followed by three names; a one-element
        ' result skips the "{null}" entry.
        If UBound(status) <> 0 Then cboValue.Items.Add("{null}") 'no (null) for selection creates issues in WHERE clause
        Dim current As Short
        For current = 0 To UBound(status)
            cboValue.Items.Add(status(current))
        Next
    End Sub
End Class
End Namespace
