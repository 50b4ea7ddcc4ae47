Imports System.Xml

Namespace WinPIM
''' <summary>
''' The print format editor of the print dialog's format tab (frmPrint: string_0 = the format
''' name, then ShowDialog). PrintMod2.xml holds one element a format: its Format/Name is the name,
''' its other child elements are the items the dialog lists. The editor changes the name and the
''' items (one a line; an item kept keeps what it holds) of the named format, or adds a format when
''' no format has that name, and saves to the data folder, whose copy frmPrint reads first.
''' </summary>
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Friend Class frmPrintModule
    Inherits System.Windows.Forms.Form

    ' The name of the format to edit.
    Public string_0 As String
    ''' <summary>
    ''' Holds the whole loaded file, so the save in cmdOK_Click writes every other format back
    ''' unchanged.
    ''' </summary>
    Private xmlDoc As New XmlDocument
    ''' <summary>
    ''' The element whose Format/Name matched string_0; Nothing means that OK appends a new Module
    ''' element instead.
    ''' </summary>
    Private xmlFormat As XmlNode

    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents txtName As System.Windows.Forms.TextBox
    Friend WithEvents lblItems As System.Windows.Forms.Label
    Friend WithEvents txtItems As System.Windows.Forms.TextBox
    Friend WithEvents cmdOK As System.Windows.Forms.Button
    Friend WithEvents cmdCancel As System.Windows.Forms.Button

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lblName = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.lblItems = New System.Windows.Forms.Label
        Me.txtItems = New System.Windows.Forms.TextBox
        Me.cmdOK = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        Me.lblName.Location = New System.Drawing.Point(12, 15)
        Me.lblName.Size = New System.Drawing.Size(100, 20)
        Me.lblName.Text = "20832"
        Me.txtName.Location = New System.Drawing.Point(120, 12)
        Me.txtName.Size = New System.Drawing.Size(224, 25)
        Me.lblItems.Location = New System.Drawing.Point(12, 49)
        Me.lblItems.Size = New System.Drawing.Size(100, 20)
        Me.lblItems.Text = "20831"
        Me.txtItems.Location = New System.Drawing.Point(120, 46)
        Me.txtItems.Multiline = True
        Me.txtItems.AcceptsReturn = True
        Me.txtItems.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.txtItems.Size = New System.Drawing.Size(224, 172)
        Me.cmdOK.Location = New System.Drawing.Point(120, 230)
        Me.cmdOK.Size = New System.Drawing.Size(107, 29)
        Me.cmdOK.Text = "20000"
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.Location = New System.Drawing.Point(237, 230)
        Me.cmdCancel.Size = New System.Drawing.Size(107, 29)
        Me.cmdCancel.Text = "20001"
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(358, 271)
        Me.Controls.AddRange(New System.Windows.Forms.Control() {Me.lblName, Me.txtName, Me.lblItems, Me.txtItems, Me.cmdOK, Me.cmdCancel})
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Name = "frmPrintModule"
        Me.Text = "50139"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Private Sub frmPrintModule_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Class5.common_0.ResourceLoadFormStrings(Me)
        Dim moduleFile As String = Class5.DataFolder & "PrintMod2.xml"
        If Not Class5.FileExists(moduleFile) Then moduleFile = Class5.string_29 & "PrintMod2.xml"
        ' Loading does not fetch DTDs or other external resources.
        xmlDoc.XmlResolver = Nothing
        Try
            xmlDoc.Load(moduleFile)
        Catch
            ' A missing or unreadable file starts an empty root, so saving then writes a file
            ' holding only this format.
            xmlDoc.LoadXml("<PrintMod/>")
        End Try
        txtName.Text = string_0
        For Each node As XmlNode In xmlDoc.DocumentElement.ChildNodes
            Dim nameNode As XmlNode = node.SelectSingleNode("Format/Name")
            ' The first match wins. An empty string_0 never matches, so that case always adds a
            ' new format.
            If nameNode IsNot Nothing AndAlso string_0 <> "" AndAlso nameNode.InnerText = string_0 Then
                xmlFormat = node
                Exit For
            End If
        Next
        If xmlFormat Is Nothing Then Return
        For Each item As XmlNode In xmlFormat.ChildNodes
            ' Only element names are shown. Their content stays in the document and is reused on
            ' OK.
            If item.Name <> "Format" Then txtItems.AppendText(item.Name & vbCrLf)
        Next
    End Sub

    Private Sub cmdOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdOK.Click
        Dim items As New List(Of XmlNode), oldItems As New List(Of XmlNode)
        Dim known As New Dictionary(Of String, XmlNode)
        If xmlFormat IsNot Nothing Then
            For Each node As XmlNode In xmlFormat.ChildNodes
                If node.Name = "Format" Then Continue For
                oldItems.Add(node)
                ' For duplicate names, the first element is the one kept. For example, with A, B,
                ' A and the single line "A", all three are removed and only the first A is put
                ' back.
                If Not known.ContainsKey(node.Name) Then known(node.Name) = node
            Next
        End If
        Try
            For Each line As String In txtItems.Lines
                Dim itemName As String = line.Trim()
                If itemName = "" Then Continue For
                ' An item is an element name; a name XML cannot take stops here with its message.
                If Not known.ContainsKey(itemName) Then known(itemName) = xmlDoc.CreateElement(itemName)
                items.Add(known(itemName))
            Next
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Exclamation)
            ' Returning here leaves the document unchanged and the dialog open.
            Return
        End Try
        If xmlFormat Is Nothing Then
            xmlFormat = xmlDoc.DocumentElement.AppendChild(xmlDoc.CreateElement("Module"))
            xmlFormat.AppendChild(xmlDoc.CreateElement("Format")).AppendChild(xmlDoc.CreateElement("Name"))
        End If
        ' The name is stored trimmed, even when it is empty.
        xmlFormat.SelectSingleNode("Format/Name").InnerText = txtName.Text.Trim()
        For Each node As XmlNode In oldItems
            xmlFormat.RemoveChild(node)
        Next
        ' Items are appended in line order, so they are reordered. A name listed twice ends up
        ' once, because appending an existing child moves it.
        For Each node As XmlNode In items
            xmlFormat.AppendChild(node)
        Next
        ' The file is always saved to the data folder, even if it was loaded from string_29.
        xmlDoc.Save(Class5.DataFolder & "PrintMod2.xml")
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
    End Sub
End Class
End Namespace
