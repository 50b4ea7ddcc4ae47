Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOutlookSync
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
		AddHandler Me.Load, AddressOf frmOutlookSync_Load
	End Sub
	'Form overrides dispose to clean up the component list.
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
	Public WithEvents Frame3 As System.Windows.Forms.GroupBox
	Public WithEvents cboOutlook As System.Windows.Forms.ComboBox
	Public WithEvents _Label2_1 As System.Windows.Forms.Label
	Public WithEvents Frame2 As System.Windows.Forms.GroupBox
    Public WithEvents cmdStart As System.Windows.Forms.Button
	Public WithEvents Label2 As Microsoft.VisualBasic.Compatibility.VB6.LabelArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Frame3 = New System.Windows.Forms.GroupBox()
        Me.cboSync = New System.Windows.Forms.ComboBox()
        Me.lstItem = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Picture3 = New System.Windows.Forms.Panel()
        Me.optCyveRo2Outlook = New System.Windows.Forms.RadioButton()
        Me.optOutlook2CyveRo = New System.Windows.Forms.RadioButton()
        Me.optSync = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.optAll = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.optLast = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Frame2 = New System.Windows.Forms.GroupBox()
        Me.cboOutlook = New System.Windows.Forms.ComboBox()
        Me._Label2_1 = New System.Windows.Forms.Label()
        Me.cmdStart = New System.Windows.Forms.Button()
        Me.Label2 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray(Me.components)
        Me.cmdHelp = New System.Windows.Forms.Button()
        Me.Frame3.SuspendLayout()
        Me.Picture3.SuspendLayout()
        Me.Frame2.SuspendLayout()
        CType(Me.Label2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Frame3
        '
        Me.Frame3.BackColor = System.Drawing.SystemColors.Control
        Me.Frame3.Controls.Add(Me.cboSync)
        Me.Frame3.Controls.Add(Me.lstItem)
        Me.Frame3.Controls.Add(Me.Picture3)
        Me.Frame3.Controls.Add(Me.Label1)
        Me.Frame3.Controls.Add(Me.optAll)
        Me.Frame3.Controls.Add(Me.Label4)
        Me.Frame3.Controls.Add(Me.optLast)
        Me.Frame3.Controls.Add(Me.Label3)
        Me.Frame3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame3.Location = New System.Drawing.Point(21, 99)
        Me.Frame3.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame3.Name = "Frame3"
        Me.Frame3.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame3.Size = New System.Drawing.Size(407, 345)
        Me.Frame3.TabIndex = 15
        Me.Frame3.TabStop = False
        Me.Frame3.Text = "45008"
        '
        'cboSync
        '
        Me.cboSync.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboSync.FormattingEnabled = True
        Me.cboSync.Location = New System.Drawing.Point(139, 305)
        Me.cboSync.Name = "cboSync"
        Me.cboSync.Size = New System.Drawing.Size(256, 23)
        Me.cboSync.TabIndex = 30
        '
        'lstItem
        '
        Me.lstItem.CheckBoxes = True
        Me.lstItem.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lstItem.FullRowSelect = True
        Me.lstItem.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstItem.Location = New System.Drawing.Point(139, 28)
        Me.lstItem.Margin = New System.Windows.Forms.Padding(4)
        Me.lstItem.MultiSelect = False
        Me.lstItem.Name = "lstItem"
        Me.lstItem.Size = New System.Drawing.Size(256, 103)
        Me.lstItem.TabIndex = 29
        Me.lstItem.UseCompatibleStateImageBehavior = False
        Me.lstItem.View = System.Windows.Forms.View.Details
        '
        'Picture3
        '
        Me.Picture3.BackColor = System.Drawing.SystemColors.Control
        Me.Picture3.Controls.Add(Me.optCyveRo2Outlook)
        Me.Picture3.Controls.Add(Me.optOutlook2CyveRo)
        Me.Picture3.Controls.Add(Me.optSync)
        Me.Picture3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Picture3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Picture3.Location = New System.Drawing.Point(139, 155)
        Me.Picture3.Margin = New System.Windows.Forms.Padding(4)
        Me.Picture3.Name = "Picture3"
        Me.Picture3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Picture3.Size = New System.Drawing.Size(257, 81)
        Me.Picture3.TabIndex = 22
        Me.Picture3.TabStop = True
        '
        'optCyveRo2Outlook
        '
        Me.optCyveRo2Outlook.AutoSize = True
        Me.optCyveRo2Outlook.BackColor = System.Drawing.SystemColors.Control
        Me.optCyveRo2Outlook.Cursor = System.Windows.Forms.Cursors.Default
        Me.optCyveRo2Outlook.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optCyveRo2Outlook.Location = New System.Drawing.Point(0, 50)
        Me.optCyveRo2Outlook.Margin = New System.Windows.Forms.Padding(4)
        Me.optCyveRo2Outlook.Name = "optCyveRo2Outlook"
        Me.optCyveRo2Outlook.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optCyveRo2Outlook.Size = New System.Drawing.Size(204, 19)
        Me.optCyveRo2Outlook.TabIndex = 25
        Me.optCyveRo2Outlook.TabStop = True
        Me.optCyveRo2Outlook.Text = "CyveRo to Outlook only"
        Me.optCyveRo2Outlook.UseVisualStyleBackColor = False
        '
        'optOutlook2CyveRo
        '
        Me.optOutlook2CyveRo.AutoSize = True
        Me.optOutlook2CyveRo.BackColor = System.Drawing.SystemColors.Control
        Me.optOutlook2CyveRo.Cursor = System.Windows.Forms.Cursors.Default
        Me.optOutlook2CyveRo.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optOutlook2CyveRo.Location = New System.Drawing.Point(0, 25)
        Me.optOutlook2CyveRo.Margin = New System.Windows.Forms.Padding(4)
        Me.optOutlook2CyveRo.Name = "optOutlook2CyveRo"
        Me.optOutlook2CyveRo.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optOutlook2CyveRo.Size = New System.Drawing.Size(204, 19)
        Me.optOutlook2CyveRo.TabIndex = 24
        Me.optOutlook2CyveRo.TabStop = True
        Me.optOutlook2CyveRo.Text = "Outlook to CyveRo only"
        Me.optOutlook2CyveRo.UseVisualStyleBackColor = False
        '
        'optSync
        '
        Me.optSync.AutoSize = True
        Me.optSync.BackColor = System.Drawing.SystemColors.Control
        Me.optSync.Checked = True
        Me.optSync.Cursor = System.Windows.Forms.Cursors.Default
        Me.optSync.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSync.Location = New System.Drawing.Point(0, 0)
        Me.optSync.Margin = New System.Windows.Forms.Padding(4)
        Me.optSync.Name = "optSync"
        Me.optSync.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optSync.Size = New System.Drawing.Size(212, 19)
        Me.optSync.TabIndex = 23
        Me.optSync.TabStop = True
        Me.optSync.Text = "Sync CyveRo and Outlook"
        Me.optSync.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(21, 28)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(47, 15)
        Me.Label1.TabIndex = 27
        Me.Label1.Text = "45009"
        '
        'optAll
        '
        Me.optAll.AutoSize = True
        Me.optAll.BackColor = System.Drawing.SystemColors.Control
        Me.optAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.optAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAll.Location = New System.Drawing.Point(139, 269)
        Me.optAll.Margin = New System.Windows.Forms.Padding(4)
        Me.optAll.Name = "optAll"
        Me.optAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optAll.Size = New System.Drawing.Size(68, 19)
        Me.optAll.TabIndex = 20
        Me.optAll.TabStop = True
        Me.optAll.Text = "45018"
        Me.optAll.UseVisualStyleBackColor = False
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.SystemColors.Control
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(21, 244)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(47, 15)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "45012"
        '
        'optLast
        '
        Me.optLast.AutoSize = True
        Me.optLast.BackColor = System.Drawing.SystemColors.Control
        Me.optLast.Checked = True
        Me.optLast.Cursor = System.Windows.Forms.Cursors.Default
        Me.optLast.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optLast.Location = New System.Drawing.Point(139, 244)
        Me.optLast.Margin = New System.Windows.Forms.Padding(4)
        Me.optLast.Name = "optLast"
        Me.optLast.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optLast.Size = New System.Drawing.Size(68, 19)
        Me.optLast.TabIndex = 19
        Me.optLast.TabStop = True
        Me.optLast.Text = "45017"
        Me.optLast.UseVisualStyleBackColor = False
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(21, 155)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(47, 15)
        Me.Label3.TabIndex = 28
        Me.Label3.Text = "45011"
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.cboOutlook)
        Me.Frame2.Controls.Add(Me._Label2_1)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(21, 23)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(407, 56)
        Me.Frame2.TabIndex = 14
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "Outlook"
        '
        'cboOutlook
        '
        Me.cboOutlook.BackColor = System.Drawing.SystemColors.Window
        Me.cboOutlook.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboOutlook.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboOutlook.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboOutlook.Location = New System.Drawing.Point(139, 19)
        Me.cboOutlook.Margin = New System.Windows.Forms.Padding(4)
        Me.cboOutlook.Name = "cboOutlook"
        Me.cboOutlook.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboOutlook.Size = New System.Drawing.Size(251, 23)
        Me.cboOutlook.TabIndex = 16
        '
        '_Label2_1
        '
        Me._Label2_1.AutoSize = True
        Me._Label2_1.BackColor = System.Drawing.SystemColors.Control
        Me._Label2_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label2_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.SetIndex(Me._Label2_1, CType(1, Short))
        Me._Label2_1.Location = New System.Drawing.Point(21, 19)
        Me._Label2_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._Label2_1.Name = "_Label2_1"
        Me._Label2_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label2_1.Size = New System.Drawing.Size(47, 15)
        Me._Label2_1.TabIndex = 17
        Me._Label2_1.Text = "45010"
        '
        'cmdStart
        '
        Me.cmdStart.AutoSize = True
        Me.cmdStart.BackColor = System.Drawing.SystemColors.Control
        Me.cmdStart.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdStart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdStart.Location = New System.Drawing.Point(320, 461)
        Me.cmdStart.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdStart.Name = "cmdStart"
        Me.cmdStart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdStart.Size = New System.Drawing.Size(108, 28)
        Me.cmdStart.TabIndex = 5
        Me.cmdStart.Text = "45002"
        Me.cmdStart.UseVisualStyleBackColor = False
        '
        'cmdHelp
        '
        Me.cmdHelp.AutoSize = True
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(21, 461)
        Me.cmdHelp.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(108, 28)
        Me.cmdHelp.TabIndex = 34
        Me.cmdHelp.Text = "20003"
        Me.cmdHelp.UseVisualStyleBackColor = False
        '
        'frmOutlookSync
        '
        Me.AcceptButton = Me.cmdStart
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(448, 506)
        Me.Controls.Add(Me.cmdHelp)
        Me.Controls.Add(Me.Frame3)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.cmdStart)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 29)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmOutlookSync"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "10473"
        Me.Frame3.ResumeLayout(False)
        Me.Frame3.PerformLayout()
        Me.Picture3.ResumeLayout(False)
        Me.Picture3.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        CType(Me.Label2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
	Public WithEvents Picture3 As System.Windows.Forms.Panel
	Public WithEvents optCyveRo2Outlook As System.Windows.Forms.RadioButton
	Public WithEvents optOutlook2CyveRo As System.Windows.Forms.RadioButton
	Public WithEvents optSync As System.Windows.Forms.RadioButton
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents optAll As System.Windows.Forms.RadioButton
	Public WithEvents Label4 As System.Windows.Forms.Label
	Public WithEvents optLast As System.Windows.Forms.RadioButton
	Public WithEvents Label3 As System.Windows.Forms.Label
	Friend WithEvents lstItem As System.Windows.Forms.ListView
	Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
	Friend WithEvents cboSync As System.Windows.Forms.ComboBox
    Public WithEvents cmdHelp As System.Windows.Forms.Button
#End Region 
End Class
End Namespace
