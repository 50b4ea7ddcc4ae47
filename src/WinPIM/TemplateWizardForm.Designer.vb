Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TemplateWizardForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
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

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TitleLabel = New System.Windows.Forms.Label()
        Me.ExportOption = New System.Windows.Forms.RadioButton()
        Me.ImportOption = New System.Windows.Forms.RadioButton()
        Me.cmdNext = New System.Windows.Forms.Button()
        Me.cmdBack = New System.Windows.Forms.Button()
        Me.StartPanel = New System.Windows.Forms.Panel()
        Me.TreePanel = New System.Windows.Forms.Panel()
        Me.ItemsList = New System.Windows.Forms.ListView()
        Me.ItemColumn = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.InfoLabel = New System.Windows.Forms.Label()
        Me.StartPanel.SuspendLayout()
        Me.TreePanel.SuspendLayout()
        Me.SuspendLayout()
        '
        'TitleLabel
        '
        Me.TitleLabel.Location = New System.Drawing.Point(3, 0)
        Me.TitleLabel.Name = "Label1"
        Me.TitleLabel.Size = New System.Drawing.Size(412, 124)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = "50602"
        '
        'ExportOption
        '
        Me.ExportOption.AutoSize = True
        Me.ExportOption.Checked = True
        Me.ExportOption.Location = New System.Drawing.Point(21, 127)
        Me.ExportOption.Name = "optExport"
        Me.ExportOption.Size = New System.Drawing.Size(68, 19)
        Me.ExportOption.TabIndex = 1
        Me.ExportOption.TabStop = True
        Me.ExportOption.Text = "50603"
        Me.ExportOption.UseVisualStyleBackColor = True
        '
        'ImportOption
        '
        Me.ImportOption.AutoSize = True
        Me.ImportOption.Location = New System.Drawing.Point(21, 163)
        Me.ImportOption.Name = "optImport"
        Me.ImportOption.Size = New System.Drawing.Size(68, 19)
        Me.ImportOption.TabIndex = 2
        Me.ImportOption.TabStop = True
        Me.ImportOption.Text = "50604"
        Me.ImportOption.UseVisualStyleBackColor = True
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
        'StartPanel
        '
        Me.StartPanel.Controls.Add(Me.ExportOption)
        Me.StartPanel.Controls.Add(Me.TitleLabel)
        Me.StartPanel.Controls.Add(Me.ImportOption)
        Me.StartPanel.Location = New System.Drawing.Point(12, 12)
        Me.StartPanel.Name = "PanelStart"
        Me.StartPanel.Size = New System.Drawing.Size(423, 294)
        Me.StartPanel.TabIndex = 29
        '
        'TreePanel
        '
        Me.TreePanel.Controls.Add(Me.ItemsList)
        Me.TreePanel.Controls.Add(Me.InfoLabel)
        Me.TreePanel.Location = New System.Drawing.Point(12, 12)
        Me.TreePanel.Name = "PanelTree"
        Me.TreePanel.Size = New System.Drawing.Size(415, 310)
        Me.TreePanel.TabIndex = 30
        Me.TreePanel.Visible = False
        '
        'ItemsList
        '
        Me.ItemsList.CheckBoxes = True
        Me.ItemsList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ItemColumn})
        Me.ItemsList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.ItemsList.Location = New System.Drawing.Point(6, 60)
        Me.ItemsList.Name = "lvItems"
        Me.ItemsList.Size = New System.Drawing.Size(406, 234)
        Me.ItemsList.TabIndex = 1
        Me.ItemsList.UseCompatibleStateImageBehavior = False
        Me.ItemsList.View = System.Windows.Forms.View.Details
        '
        'InfoLabel
        '
        Me.InfoLabel.Location = New System.Drawing.Point(3, 0)
        Me.InfoLabel.Name = "lblInfo"
        Me.InfoLabel.Size = New System.Drawing.Size(409, 53)
        Me.InfoLabel.TabIndex = 0
        Me.InfoLabel.Text = "*"
        '
        'TemplateWizardForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(441, 371)
        Me.Controls.Add(Me.StartPanel)
        Me.Controls.Add(Me.TreePanel)
        Me.Controls.Add(Me.cmdNext)
        Me.Controls.Add(Me.cmdBack)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmTemplate"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "50601"
        Me.StartPanel.ResumeLayout(False)
        Me.StartPanel.PerformLayout()
        Me.TreePanel.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Friend WithEvents ExportOption As System.Windows.Forms.RadioButton
    Friend WithEvents ImportOption As System.Windows.Forms.RadioButton
    Public WithEvents cmdNext As System.Windows.Forms.Button
    Public WithEvents cmdBack As System.Windows.Forms.Button
    Friend WithEvents StartPanel As System.Windows.Forms.Panel
    Friend WithEvents TreePanel As System.Windows.Forms.Panel
    Friend WithEvents ItemsList As System.Windows.Forms.ListView
    Friend WithEvents InfoLabel As System.Windows.Forms.Label
    Friend WithEvents ItemColumn As System.Windows.Forms.ColumnHeader
End Class
End Namespace
