Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SearchGroupForm
#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        Try
            If Disposing Then
                If Not components Is Nothing Then
                    components.Dispose()
                End If
            End If
        Finally
            MyBase.Dispose(Disposing)
        End Try
    End Sub
    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer
    Friend WithEvents TitleLabel As System.Windows.Forms.Label
    Public WithEvents txtName As System.Windows.Forms.TextBox
    Public WithEvents Label2 As System.Windows.Forms.Label
    Public WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents SaveButton As System.Windows.Forms.Button
    Public WithEvents cmdGroup As System.Windows.Forms.Button
    Public WithEvents chkGroup As System.Windows.Forms.CheckBox
    Public WithEvents txtGroup As System.Windows.Forms.TextBox
    Public WithEvents cboType As System.Windows.Forms.ComboBox
    Public WithEvents cboValue As System.Windows.Forms.ComboBox
    Public WithEvents cboLogic As System.Windows.Forms.ComboBox
    Public WithEvents cboFields As System.Windows.Forms.ComboBox
    Public WithEvents txtFind As System.Windows.Forms.TextBox
    Public WithEvents Label4 As System.Windows.Forms.Label
    Public WithEvents Label5 As System.Windows.Forms.Label
    Public WithEvents lblCondition As System.Windows.Forms.Label
    Friend WithEvents RemoveButton As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents LineLabel As System.Windows.Forms.Label
    Friend WithEvents CloseLink As System.Windows.Forms.LinkLabel
    Friend WithEvents RuleList As System.Windows.Forms.ListView
    Friend WithEvents RuleColumn As System.Windows.Forms.ColumnHeader
#End Region
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TitleLabel = New System.Windows.Forms.Label
        Me.txtName = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.SaveButton = New System.Windows.Forms.Button
        Me.cmdGroup = New System.Windows.Forms.Button
        Me.chkGroup = New System.Windows.Forms.CheckBox
        Me.txtGroup = New System.Windows.Forms.TextBox
        Me.cboType = New System.Windows.Forms.ComboBox
        Me.cboValue = New System.Windows.Forms.ComboBox
        Me.cboLogic = New System.Windows.Forms.ComboBox
        Me.cboFields = New System.Windows.Forms.ComboBox
        Me.txtFind = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblCondition = New System.Windows.Forms.Label
        Me.RemoveButton = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.LineLabel = New System.Windows.Forms.Label
        Me.CloseLink = New System.Windows.Forms.LinkLabel
        Me.RuleList = New System.Windows.Forms.ListView
        Me.RuleColumn = CType(New System.Windows.Forms.ColumnHeader, System.Windows.Forms.ColumnHeader)
        Me.SuspendLayout()
        '
        'TitleLabel
        '
        Me.TitleLabel.AutoSize = True
        Me.TitleLabel.Location = New System.Drawing.Point(12, 9)
        Me.TitleLabel.Name = "Label1"
        Me.TitleLabel.Size = New System.Drawing.Size(47, 15)
        Me.TitleLabel.TabIndex = 0
        Me.TitleLabel.Text = "60010"
        '
        'txtName
        '
        Me.txtName.AcceptsReturn = True
        Me.txtName.BackColor = System.Drawing.SystemColors.Window
        Me.txtName.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtName.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtName.Location = New System.Drawing.Point(205, 70)
        Me.txtName.Margin = New System.Windows.Forms.Padding(4)
        Me.txtName.MaxLength = 0
        Me.txtName.Name = "txtName"
        Me.txtName.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtName.Size = New System.Drawing.Size(290, 25)
        Me.txtName.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(12, 70)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(47, 15)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "20802"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.BackColor = System.Drawing.SystemColors.Control
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(13, 176)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(47, 15)
        Me.Label3.TabIndex = 6
        Me.Label3.Text = "60011"
        '
        'SaveButton
        '
        Me.SaveButton.Location = New System.Drawing.Point(511, 348)
        Me.SaveButton.Name = "cmdSave"
        Me.SaveButton.Size = New System.Drawing.Size(112, 28)
        Me.SaveButton.TabIndex = 15
        Me.SaveButton.Text = "60015"
        Me.SaveButton.UseVisualStyleBackColor = True
        '
        'cmdGroup
        '
        Me.cmdGroup.BackColor = System.Drawing.SystemColors.Control
        Me.cmdGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdGroup.Location = New System.Drawing.Point(511, 112)
        Me.cmdGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdGroup.Name = "cmdGroup"
        Me.cmdGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdGroup.Size = New System.Drawing.Size(112, 28)
        Me.cmdGroup.TabIndex = 4
        Me.cmdGroup.Text = "21300"
        Me.cmdGroup.UseVisualStyleBackColor = False
        '
        'chkGroup
        '
        Me.chkGroup.AutoSize = True
        Me.chkGroup.BackColor = System.Drawing.Color.Transparent
        Me.chkGroup.Checked = True
        Me.chkGroup.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkGroup.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkGroup.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkGroup.Location = New System.Drawing.Point(204, 146)
        Me.chkGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.chkGroup.Name = "chkGroup"
        Me.chkGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkGroup.Size = New System.Drawing.Size(69, 19)
        Me.chkGroup.TabIndex = 5
        Me.chkGroup.Text = "20505"
        Me.chkGroup.UseVisualStyleBackColor = False
        '
        'txtGroup
        '
        Me.txtGroup.AcceptsReturn = True
        Me.txtGroup.BackColor = System.Drawing.SystemColors.Control
        Me.txtGroup.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtGroup.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtGroup.Location = New System.Drawing.Point(204, 112)
        Me.txtGroup.Margin = New System.Windows.Forms.Padding(4)
        Me.txtGroup.MaxLength = 0
        Me.txtGroup.Name = "txtGroup"
        Me.txtGroup.ReadOnly = True
        Me.txtGroup.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtGroup.Size = New System.Drawing.Size(290, 25)
        Me.txtGroup.TabIndex = 3
        '
        'cboType
        '
        Me.cboType.BackColor = System.Drawing.SystemColors.Window
        Me.cboType.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboType.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboType.Location = New System.Drawing.Point(13, 381)
        Me.cboType.Margin = New System.Windows.Forms.Padding(4)
        Me.cboType.Name = "cboType"
        Me.cboType.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboType.Size = New System.Drawing.Size(181, 23)
        Me.cboType.TabIndex = 11
        Me.cboType.Visible = False
        '
        'cboValue
        '
        Me.cboValue.BackColor = System.Drawing.SystemColors.Window
        Me.cboValue.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboValue.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboValue.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboValue.Location = New System.Drawing.Point(320, 381)
        Me.cboValue.Margin = New System.Windows.Forms.Padding(4)
        Me.cboValue.Name = "cboValue"
        Me.cboValue.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboValue.Size = New System.Drawing.Size(174, 23)
        Me.cboValue.TabIndex = 14
        Me.cboValue.Visible = False
        '
        'cboLogic
        '
        Me.cboLogic.BackColor = System.Drawing.SystemColors.Window
        Me.cboLogic.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboLogic.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboLogic.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboLogic.Location = New System.Drawing.Point(204, 381)
        Me.cboLogic.Margin = New System.Windows.Forms.Padding(4)
        Me.cboLogic.Name = "cboLogic"
        Me.cboLogic.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboLogic.Size = New System.Drawing.Size(107, 23)
        Me.cboLogic.TabIndex = 12
        '
        'cboFields
        '
        Me.cboFields.BackColor = System.Drawing.SystemColors.Window
        Me.cboFields.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboFields.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFields.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboFields.Location = New System.Drawing.Point(204, 348)
        Me.cboFields.Margin = New System.Windows.Forms.Padding(4)
        Me.cboFields.Name = "cboFields"
        Me.cboFields.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboFields.Size = New System.Drawing.Size(290, 23)
        Me.cboFields.TabIndex = 10
        '
        'txtFind
        '
        Me.txtFind.AcceptsReturn = True
        Me.txtFind.BackColor = System.Drawing.SystemColors.Window
        Me.txtFind.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtFind.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtFind.Location = New System.Drawing.Point(320, 381)
        Me.txtFind.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFind.MaxLength = 0
        Me.txtFind.Name = "txtFind"
        Me.txtFind.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtFind.Size = New System.Drawing.Size(174, 25)
        Me.txtFind.TabIndex = 13
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label4.Location = New System.Drawing.Point(11, 107)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label4.Size = New System.Drawing.Size(47, 15)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "20803"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(11, 348)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(47, 15)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "21910"
        '
        'lblCondition
        '
        Me.lblCondition.AutoSize = True
        Me.lblCondition.BackColor = System.Drawing.SystemColors.Control
        Me.lblCondition.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblCondition.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblCondition.Location = New System.Drawing.Point(12, 319)
        Me.lblCondition.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblCondition.Name = "lblCondition"
        Me.lblCondition.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblCondition.Size = New System.Drawing.Size(47, 15)
        Me.lblCondition.TabIndex = 25
        Me.lblCondition.Text = "60012"
        '
        'RemoveButton
        '
        Me.RemoveButton.Location = New System.Drawing.Point(511, 205)
        Me.RemoveButton.Name = "cmdRemove"
        Me.RemoveButton.Size = New System.Drawing.Size(112, 28)
        Me.RemoveButton.TabIndex = 8
        Me.RemoveButton.Text = "30384"
        Me.RemoveButton.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.Location = New System.Drawing.Point(511, 69)
        Me.OkButton.Name = "cmdOK"
        Me.OkButton.Size = New System.Drawing.Size(112, 28)
        Me.OkButton.TabIndex = 16
        Me.OkButton.Text = "20000"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'LineLabel
        '
        Me.LineLabel.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
        Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LineLabel.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.LineLabel.Location = New System.Drawing.Point(77, 328)
        Me.LineLabel.Name = "lblLine"
        Me.LineLabel.Size = New System.Drawing.Size(546, 1)
        Me.LineLabel.TabIndex = 28
        '
        'CloseLink
        '
        Me.CloseLink.AutoSize = True
        Me.CloseLink.Location = New System.Drawing.Point(562, 23)
        Me.CloseLink.Name = "lnkClose"
        Me.CloseLink.Size = New System.Drawing.Size(47, 15)
        Me.CloseLink.TabIndex = 114
        Me.CloseLink.TabStop = True
        Me.CloseLink.Text = "Close"
        Me.CloseLink.Visible = False
        '
        'RuleList
        '
        Me.RuleList.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.RuleColumn})
        Me.RuleList.FullRowSelect = True
        Me.RuleList.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.RuleList.Location = New System.Drawing.Point(12, 205)
        Me.RuleList.Name = "lvRule"
        Me.RuleList.Size = New System.Drawing.Size(482, 97)
        Me.RuleList.TabIndex = 7
        Me.RuleList.UseCompatibleStateImageBehavior = False
        Me.RuleList.View = System.Windows.Forms.View.Details
        '
        'SearchGroupForm
        '
        Me.AcceptButton = Me.OkButton
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseLink
        Me.ClientSize = New System.Drawing.Size(639, 431)
        Me.Controls.Add(Me.RuleList)
        Me.Controls.Add(Me.CloseLink)
        Me.Controls.Add(Me.LineLabel)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.RemoveButton)
        Me.Controls.Add(Me.lblCondition)
        Me.Controls.Add(Me.SaveButton)
        Me.Controls.Add(Me.cmdGroup)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.chkGroup)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.txtGroup)
        Me.Controls.Add(Me.txtName)
        Me.Controls.Add(Me.txtFind)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.cboType)
        Me.Controls.Add(Me.TitleLabel)
        Me.Controls.Add(Me.cboFields)
        Me.Controls.Add(Me.cboLogic)
        Me.Controls.Add(Me.cboValue)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSearchGroup"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "60009"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
End Class
End Namespace
