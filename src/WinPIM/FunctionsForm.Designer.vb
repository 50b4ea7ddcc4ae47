Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FunctionsForm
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
        Me.CaptionLabel = New System.Windows.Forms.Label
        Me.FunctionList = New System.Windows.Forms.ListView
        Me.HideCheckBox = New System.Windows.Forms.CheckBox
        Me.RefreshButton = New System.Windows.Forms.Button
        Me.CloseButton = New System.Windows.Forms.Button
        Me.NameColumn = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.DetailColumn = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.SuspendLayout()
        '
        'CaptionLabel
        '
        Me.CaptionLabel.AutoSize = True
        Me.CaptionLabel.Location = New System.Drawing.Point(12, 9)
        Me.CaptionLabel.Name = "Label1"
        Me.CaptionLabel.Size = New System.Drawing.Size(35, 12)
        Me.CaptionLabel.TabIndex = 0
        Me.CaptionLabel.Text = "33704"
        '
        'FunctionList
        '
        Me.FunctionList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.NameColumn, Me.DetailColumn})
        Me.FunctionList.FullRowSelect = True
        Me.FunctionList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.FunctionList.Location = New System.Drawing.Point(12, 57)
        Me.FunctionList.Name = "lvFunctions"
        Me.FunctionList.Size = New System.Drawing.Size(629, 229)
        Me.FunctionList.TabIndex = 1
        Me.FunctionList.UseCompatibleStateImageBehavior = False
        Me.FunctionList.View = System.Windows.Forms.View.Details
        '
        'HideCheckBox
        '
        Me.HideCheckBox.AutoSize = True
        Me.HideCheckBox.Location = New System.Drawing.Point(12, 35)
        Me.HideCheckBox.Name = "chkHide"
        Me.HideCheckBox.Size = New System.Drawing.Size(54, 16)
        Me.HideCheckBox.TabIndex = 2
        Me.HideCheckBox.Text = "33705"
        Me.HideCheckBox.UseVisualStyleBackColor = True
        '
        'RefreshButton
        '
        Me.RefreshButton.Location = New System.Drawing.Point(12, 301)
        Me.RefreshButton.Name = "cmdRefresh"
        Me.RefreshButton.Size = New System.Drawing.Size(75, 23)
        Me.RefreshButton.TabIndex = 3
        Me.RefreshButton.Text = "10341"
        Me.RefreshButton.UseVisualStyleBackColor = True
        '
        'CloseButton
        '
        Me.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CloseButton.Location = New System.Drawing.Point(566, 301)
        Me.CloseButton.Name = "cmdClose"
        Me.CloseButton.Size = New System.Drawing.Size(75, 23)
        Me.CloseButton.TabIndex = 4
        Me.CloseButton.Text = "20000"
        Me.CloseButton.UseVisualStyleBackColor = True
        '
        'NameColumn
        '
        Me.NameColumn.Text = "33700"
        Me.NameColumn.Width = 200
        '
        'DetailColumn
        '
        Me.DetailColumn.Text = "33703"
        Me.DetailColumn.Width = 418
        '
        'FunctionsForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseButton
        Me.ClientSize = New System.Drawing.Size(653, 338)
        Me.Controls.Add(Me.CloseButton)
        Me.Controls.Add(Me.RefreshButton)
        Me.Controls.Add(Me.HideCheckBox)
        Me.Controls.Add(Me.FunctionList)
        Me.Controls.Add(Me.CaptionLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmNotEnable"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "33700"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents CaptionLabel As System.Windows.Forms.Label
    Friend WithEvents FunctionList As System.Windows.Forms.ListView
    Friend WithEvents HideCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents RefreshButton As System.Windows.Forms.Button
    Friend WithEvents CloseButton As System.Windows.Forms.Button
    Friend WithEvents NameColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents DetailColumn As System.Windows.Forms.ColumnHeader
End Class
End Namespace
