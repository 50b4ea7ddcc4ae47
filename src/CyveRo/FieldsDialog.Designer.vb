Namespace CyveRo
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FieldsDialog
    Inherits System.Windows.Forms.Form
#Region "Windows Form Designer generated code "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'This call is required by the Windows Form Designer.
		InitializeComponent()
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
	Public ButtonTips As System.Windows.Forms.ToolTip
	Public WithEvents _cmdRemove_1 As System.Windows.Forms.Button
	Public WithEvents _cmdAdd_1 As System.Windows.Forms.Button
	Public WithEvents cmdDown As System.Windows.Forms.Button
	Public WithEvents cmdUP As System.Windows.Forms.Button
	Public WithEvents cmdCancel As System.Windows.Forms.Button
	Public WithEvents cmdOK As System.Windows.Forms.Button
	Public WithEvents _cmdAdd_0 As System.Windows.Forms.Button
	Public WithEvents _cmdRemove_0 As System.Windows.Forms.Button
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents cmdAdd As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	Public WithEvents cmdRemove As Microsoft.VisualBasic.Compatibility.VB6.ButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ButtonTips = New System.Windows.Forms.ToolTip(Me.components)
        Me._cmdRemove_1 = New System.Windows.Forms.Button
        Me._cmdAdd_1 = New System.Windows.Forms.Button
        Me._cmdAdd_0 = New System.Windows.Forms.Button
        Me._cmdRemove_0 = New System.Windows.Forms.Button
        Me.cmdDown = New System.Windows.Forms.Button
        Me.cmdUP = New System.Windows.Forms.Button
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdAdd = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.cmdRemove = New Microsoft.VisualBasic.Compatibility.VB6.ButtonArray(Me.components)
        Me.SourceList = New System.Windows.Forms.ListView
        Me.SourceColumn = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.TargetList = New System.Windows.Forms.ListView
        Me.TargetColumn = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        CType(Me.cmdAdd, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.cmdRemove, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_cmdRemove_1
        '
        Me._cmdRemove_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdRemove_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdRemove_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRemove.SetIndex(Me._cmdRemove_1, CType(1, Short))
        Me._cmdRemove_1.Location = New System.Drawing.Point(208, 126)
        Me._cmdRemove_1.Name = "_cmdRemove_1"
        Me._cmdRemove_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdRemove_1.Size = New System.Drawing.Size(41, 21)
        Me._cmdRemove_1.TabIndex = 5
        Me._cmdRemove_1.Text = "<<"
        Me.ButtonTips.SetToolTip(Me._cmdRemove_1, "21408")
        Me._cmdRemove_1.UseVisualStyleBackColor = False
        '
        '_cmdAdd_1
        '
        Me._cmdAdd_1.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAdd_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAdd_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.SetIndex(Me._cmdAdd_1, CType(1, Short))
        Me._cmdAdd_1.Location = New System.Drawing.Point(208, 63)
        Me._cmdAdd_1.Name = "_cmdAdd_1"
        Me._cmdAdd_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAdd_1.Size = New System.Drawing.Size(41, 21)
        Me._cmdAdd_1.TabIndex = 3
        Me._cmdAdd_1.Text = ">>"
        Me.ButtonTips.SetToolTip(Me._cmdAdd_1, "21406")
        Me._cmdAdd_1.UseVisualStyleBackColor = False
        '
        '_cmdAdd_0
        '
        Me._cmdAdd_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdAdd_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdAdd_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd.SetIndex(Me._cmdAdd_0, CType(0, Short))
        Me._cmdAdd_0.Location = New System.Drawing.Point(208, 36)
        Me._cmdAdd_0.Name = "_cmdAdd_0"
        Me._cmdAdd_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdAdd_0.Size = New System.Drawing.Size(41, 21)
        Me._cmdAdd_0.TabIndex = 2
        Me._cmdAdd_0.Text = ">"
        Me.ButtonTips.SetToolTip(Me._cmdAdd_0, "21405")
        Me._cmdAdd_0.UseVisualStyleBackColor = False
        '
        '_cmdRemove_0
        '
        Me._cmdRemove_0.BackColor = System.Drawing.SystemColors.Control
        Me._cmdRemove_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._cmdRemove_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdRemove.SetIndex(Me._cmdRemove_0, CType(0, Short))
        Me._cmdRemove_0.Location = New System.Drawing.Point(208, 99)
        Me._cmdRemove_0.Name = "_cmdRemove_0"
        Me._cmdRemove_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._cmdRemove_0.Size = New System.Drawing.Size(41, 21)
        Me._cmdRemove_0.TabIndex = 4
        Me._cmdRemove_0.Text = "<"
        Me.ButtonTips.SetToolTip(Me._cmdRemove_0, "21407")
        Me._cmdRemove_0.UseVisualStyleBackColor = False
        '
        'cmdDown
        '
        Me.cmdDown.AutoSize = True
        Me.cmdDown.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDown.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDown.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDown.Location = New System.Drawing.Point(351, 219)
        Me.cmdDown.Name = "cmdDown"
        Me.cmdDown.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDown.Size = New System.Drawing.Size(90, 22)
        Me.cmdDown.TabIndex = 9
        Me.cmdDown.Text = "30802"
        Me.cmdDown.UseVisualStyleBackColor = False
        '
        'cmdUP
        '
        Me.cmdUP.AutoSize = True
        Me.cmdUP.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUP.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUP.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUP.Location = New System.Drawing.Point(255, 219)
        Me.cmdUP.Name = "cmdUP"
        Me.cmdUP.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUP.Size = New System.Drawing.Size(90, 22)
        Me.cmdUP.TabIndex = 8
        Me.cmdUP.Text = "30801"
        Me.cmdUP.UseVisualStyleBackColor = False
        '
        'cmdCancel
        '
        Me.cmdCancel.AutoSize = True
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(456, 64)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(81, 22)
        Me.cmdCancel.TabIndex = 11
        Me.cmdCancel.Text = "20001"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.AutoSize = True
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(456, 36)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(81, 22)
        Me.cmdOK.TabIndex = 10
        Me.cmdOK.Text = "20000"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(253, 16)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(35, 12)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "21608"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(16, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(35, 12)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "21607"
        '
        'SourceList
        '
        Me.SourceList.CheckBoxes = True
        Me.SourceList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.SourceColumn})
        Me.SourceList.FullRowSelect = True
        Me.SourceList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.SourceList.HideSelection = False
        Me.SourceList.Location = New System.Drawing.Point(18, 36)
        Me.SourceList.MultiSelect = False
        Me.SourceList.Name = "lstSource"
        Me.SourceList.Size = New System.Drawing.Size(184, 177)
        Me.SourceList.TabIndex = 12
        Me.SourceList.UseCompatibleStateImageBehavior = False
        Me.SourceList.View = System.Windows.Forms.View.Details
        '
        'TargetList
        '
        Me.TargetList.CheckBoxes = True
        Me.TargetList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.TargetColumn})
        Me.TargetList.FullRowSelect = True
        Me.TargetList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.TargetList.HideSelection = False
        Me.TargetList.Location = New System.Drawing.Point(255, 36)
        Me.TargetList.MultiSelect = False
        Me.TargetList.Name = "lstDesc"
        Me.TargetList.Size = New System.Drawing.Size(184, 177)
        Me.TargetList.TabIndex = 13
        Me.TargetList.UseCompatibleStateImageBehavior = False
        Me.TargetList.View = System.Windows.Forms.View.Details
        '
        'frmFields
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(550, 254)
        Me.Controls.Add(Me.TargetList)
        Me.Controls.Add(Me.SourceList)
        Me.Controls.Add(Me._cmdRemove_1)
        Me.Controls.Add(Me._cmdAdd_1)
        Me.Controls.Add(Me.cmdDown)
        Me.Controls.Add(Me.cmdUP)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me._cmdAdd_0)
        Me.Controls.Add(Me._cmdRemove_0)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 29)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmFields"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "30800"
        CType(Me.cmdAdd, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.cmdRemove, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SourceList As System.Windows.Forms.ListView
    Friend WithEvents SourceColumn As System.Windows.Forms.ColumnHeader
    Friend WithEvents TargetList As System.Windows.Forms.ListView
    Friend WithEvents TargetColumn As System.Windows.Forms.ColumnHeader
#End Region 
End Class
End Namespace
