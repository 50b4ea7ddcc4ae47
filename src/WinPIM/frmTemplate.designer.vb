Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmTemplate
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
        Me.Label1 = New System.Windows.Forms.Label
        Me.optExport = New System.Windows.Forms.RadioButton
        Me.optImport = New System.Windows.Forms.RadioButton
        Me.cmdNext = New System.Windows.Forms.Button
        Me.cmdBack = New System.Windows.Forms.Button
        Me.PanelStart = New System.Windows.Forms.Panel
        Me.PanelTree = New System.Windows.Forms.Panel
        Me.lvItems = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.lblInfo = New System.Windows.Forms.Label
        Me.PanelStart.SuspendLayout()
        Me.PanelTree.SuspendLayout()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(3, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(412, 124)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "50602"
        '
        'optExport
        '
        Me.optExport.AutoSize = True
        Me.optExport.Checked = True
        Me.optExport.Location = New System.Drawing.Point(21, 127)
        Me.optExport.Name = "optExport"
        Me.optExport.Size = New System.Drawing.Size(68, 19)
        Me.optExport.TabIndex = 1
        Me.optExport.TabStop = True
        Me.optExport.Text = "50603"
        Me.optExport.UseVisualStyleBackColor = True
        '
        'optImport
        '
        Me.optImport.AutoSize = True
        Me.optImport.Location = New System.Drawing.Point(21, 163)
        Me.optImport.Name = "optImport"
        Me.optImport.Size = New System.Drawing.Size(68, 19)
        Me.optImport.TabIndex = 2
        Me.optImport.TabStop = True
        Me.optImport.Text = "50604"
        Me.optImport.UseVisualStyleBackColor = True
        '
        'cmdNext
        '
        Me.cmdNext.AutoSize = True
        Me.cmdNext.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNext.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNext.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNext.Location = New System.Drawing.Point(291, 329)
        Me.cmdNext.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdNext.Name = "cmdNext"
        Me.cmdNext.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNext.Size = New System.Drawing.Size(133, 28)
        Me.cmdNext.TabIndex = 27
        Me.cmdNext.Text = "21320"
        Me.cmdNext.UseVisualStyleBackColor = True
        '
        'cmdBack
        '
        Me.cmdBack.AutoSize = True
        Me.cmdBack.BackColor = System.Drawing.SystemColors.Control
        Me.cmdBack.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdBack.Enabled = False
        Me.cmdBack.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdBack.Location = New System.Drawing.Point(152, 329)
        Me.cmdBack.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdBack.Name = "cmdBack"
        Me.cmdBack.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdBack.Size = New System.Drawing.Size(133, 28)
        Me.cmdBack.TabIndex = 26
        Me.cmdBack.Text = "21321"
        Me.cmdBack.UseVisualStyleBackColor = True
        '
        'PanelStart
        '
        Me.PanelStart.Controls.Add(Me.optExport)
        Me.PanelStart.Controls.Add(Me.Label1)
        Me.PanelStart.Controls.Add(Me.optImport)
        Me.PanelStart.Location = New System.Drawing.Point(12, 12)
        Me.PanelStart.Name = "PanelStart"
        Me.PanelStart.Size = New System.Drawing.Size(423, 294)
        Me.PanelStart.TabIndex = 29
        '
        'PanelTree
        '
        Me.PanelTree.Controls.Add(Me.lvItems)
        Me.PanelTree.Controls.Add(Me.lblInfo)
        Me.PanelTree.Location = New System.Drawing.Point(12, 12)
        Me.PanelTree.Name = "PanelTree"
        Me.PanelTree.Size = New System.Drawing.Size(415, 310)
        Me.PanelTree.TabIndex = 30
        Me.PanelTree.Visible = False
        '
        'lvItems
        '
        Me.lvItems.CheckBoxes = True
        Me.lvItems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lvItems.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lvItems.Location = New System.Drawing.Point(6, 60)
        Me.lvItems.Name = "lvItems"
        Me.lvItems.Size = New System.Drawing.Size(406, 234)
        Me.lvItems.TabIndex = 1
        Me.lvItems.UseCompatibleStateImageBehavior = False
        Me.lvItems.View = System.Windows.Forms.View.Details
        '
        'lblInfo
        '
        Me.lblInfo.Location = New System.Drawing.Point(3, 0)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(409, 53)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "*"
        '
        'frmTemplate
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(441, 371)
        Me.Controls.Add(Me.PanelStart)
        Me.Controls.Add(Me.PanelTree)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdBack)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTemplate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "50601"
        Me.PanelStart.ResumeLayout(False)
        Me.PanelStart.PerformLayout()
        Me.PanelTree.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents optExport As System.Windows.Forms.RadioButton
    Friend WithEvents optImport As System.Windows.Forms.RadioButton
    Public WithEvents cmdNext As System.Windows.Forms.Button
    Public WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents PanelStart As System.Windows.Forms.Panel
    Friend WithEvents PanelTree As System.Windows.Forms.Panel
    Friend WithEvents lvItems As System.Windows.Forms.ListView
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
End Class
End Namespace
