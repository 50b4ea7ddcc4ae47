Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FolderSearchForm
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.FindButton = New System.Windows.Forms.Button()
        Me.FolderTextBox = New System.Windows.Forms.TextBox()
        Me.FolderLabel = New System.Windows.Forms.Label()
        Me.OkButton = New System.Windows.Forms.Button()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.FolderContextMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.OpenMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FolderListView = New SortableListView()
        Me.NameColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.SizeColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.DateColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.StatusColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.FolderContextMenu.SuspendLayout()
        Me.SuspendLayout()
        '
        'FindButton
        '
        Me.FindButton.Location = New System.Drawing.Point(512, 39)
        Me.FindButton.Name = "cmdFind"
        Me.FindButton.Size = New System.Drawing.Size(112, 30)
        Me.FindButton.TabIndex = 0
        Me.FindButton.Text = "21902"
        Me.FindButton.UseVisualStyleBackColor = True
        '
        'FolderTextBox
        '
        Me.FolderTextBox.Location = New System.Drawing.Point(12, 39)
        Me.FolderTextBox.Name = "txtFolder"
        Me.FolderTextBox.Size = New System.Drawing.Size(376, 25)
        Me.FolderTextBox.TabIndex = 2
        '
        'FolderLabel
        '
        Me.FolderLabel.AutoSize = True
        Me.FolderLabel.Location = New System.Drawing.Point(12, 9)
        Me.FolderLabel.Name = "Label1"
        Me.FolderLabel.Size = New System.Drawing.Size(47, 15)
        Me.FolderLabel.TabIndex = 3
        Me.FolderLabel.Text = "63036"
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(502, 418)
        Me.OkButton.Name = "cmdOK"
        Me.OkButton.Size = New System.Drawing.Size(122, 30)
        Me.OkButton.TabIndex = 4
        Me.OkButton.Text = "10419"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'BrowseButton
        '
        Me.BrowseButton.Location = New System.Drawing.Point(394, 39)
        Me.BrowseButton.Name = "cmdBrowse"
        Me.BrowseButton.Size = New System.Drawing.Size(112, 30)
        Me.BrowseButton.TabIndex = 5
        Me.BrowseButton.Text = "21300"
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'FolderContextMenu
        '
        Me.FolderContextMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.FolderContextMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.OpenMenuItem})
        Me.FolderContextMenu.Name = "ContextMenuStrip1"
        Me.FolderContextMenu.Size = New System.Drawing.Size(182, 58)
        '
        'OpenMenuItem
        '
        Me.OpenMenuItem.Name = "mOpen"
        Me.OpenMenuItem.Size = New System.Drawing.Size(181, 26)
        Me.OpenMenuItem.Text = "63050"
        '
        'FolderListView
        '
        Me.FolderListView.Activation = System.Windows.Forms.ItemActivation.OneClick
        Me.FolderListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.NameColumn, Me.SizeColumn, Me.DateColumn, Me.StatusColumn})
        Me.FolderListView.ContextMenuStrip = Me.FolderContextMenu
        Me.FolderListView.FullRowSelect = True
        Me.FolderListView.Location = New System.Drawing.Point(12, 77)
        Me.FolderListView.Name = "lvFolder"
        Me.FolderListView.OwnerDraw = True
        Me.FolderListView.Size = New System.Drawing.Size(612, 331)
        Me.FolderListView.TabIndex = 1
        Me.FolderListView.UseCompatibleStateImageBehavior = False
        Me.FolderListView.View = System.Windows.Forms.View.Details
        '
        'NameColumn
        '
        Me.NameColumn.Text = "20724"
        Me.NameColumn.Width = 239
        '
        'SizeColumn
        '
        Me.SizeColumn.Text = "32001"
        Me.SizeColumn.Width = 115
        '
        'DateColumn
        '
        Me.DateColumn.Text = "10752"
        Me.DateColumn.Width = 96
        '
        'StatusColumn
        '
        Me.StatusColumn.Text = "33025"
        Me.StatusColumn.Width = 135
        '
        'FolderSearchForm
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.None
        Me.ClientSize = New System.Drawing.Size(636, 460)
        Me.Controls.Add(Me.BrowseButton)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.FolderLabel)
        Me.Controls.Add(Me.FolderTextBox)
        Me.Controls.Add(Me.FolderListView)
        Me.Controls.Add(Me.FindButton)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSearchDataFolder"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "63037"
        Me.FolderContextMenu.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FindButton As System.Windows.Forms.Button
    Friend WithEvents FolderListView As SortableListView
    Friend WithEvents FolderTextBox As System.Windows.Forms.TextBox
    Friend WithEvents FolderLabel As System.Windows.Forms.Label
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents NameColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents SizeColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents DateColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents StatusColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents FolderContextMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents OpenMenuItem As System.Windows.Forms.ToolStripMenuItem
End Class
End Namespace
