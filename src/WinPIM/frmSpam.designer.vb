Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSpam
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
	Public WithEvents _optFilter_3 As System.Windows.Forms.RadioButton
	Public WithEvents _optFilter_2 As System.Windows.Forms.RadioButton
	Public WithEvents _optFilter_1 As System.Windows.Forms.RadioButton
	Public WithEvents _optFilter_0 As System.Windows.Forms.RadioButton
	Public WithEvents chkUseFilter As System.Windows.Forms.CheckBox
	Public WithEvents Label1 As System.Windows.Forms.Label
	Public WithEvents cmdAdd2 As System.Windows.Forms.Button
	Public WithEvents cmdDel2 As System.Windows.Forms.Button
	Public WithEvents cmdEdit2 As System.Windows.Forms.Button
	Public WithEvents lstBlack As System.Windows.Forms.ListBox
	Public WithEvents Label3 As System.Windows.Forms.Label
	Public WithEvents cmdEdit As System.Windows.Forms.Button
	Public WithEvents cmdDel As System.Windows.Forms.Button
	Public WithEvents cmdNew As System.Windows.Forms.Button
	Public WithEvents chkSent As System.Windows.Forms.CheckBox
	Public WithEvents chkContacts As System.Windows.Forms.CheckBox
	Public WithEvents lstWhite As System.Windows.Forms.ListBox
	Public WithEvents Label2 As System.Windows.Forms.Label
	Public WithEvents Close_Renamed As System.Windows.Forms.Button
	Public WithEvents OK As System.Windows.Forms.Button
	Public WithEvents TabStrip1 As System.Windows.Forms.TabControl
	Public WithEvents optFilter As Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray
	'NOTE: The following procedure is required by the Windows Form Designer
	'It can be modified using the Windows Form Designer.
	'Do not modify it using the code editor.
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me._optFilter_3 = New System.Windows.Forms.RadioButton
        Me._optFilter_2 = New System.Windows.Forms.RadioButton
        Me._optFilter_1 = New System.Windows.Forms.RadioButton
        Me._optFilter_0 = New System.Windows.Forms.RadioButton
        Me.chkUseFilter = New System.Windows.Forms.CheckBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.cmdAdd2 = New System.Windows.Forms.Button
        Me.cmdDel2 = New System.Windows.Forms.Button
        Me.cmdEdit2 = New System.Windows.Forms.Button
        Me.lstBlack = New System.Windows.Forms.ListBox
        Me.Label3 = New System.Windows.Forms.Label
        Me.cmdEdit = New System.Windows.Forms.Button
        Me.cmdDel = New System.Windows.Forms.Button
        Me.cmdNew = New System.Windows.Forms.Button
        Me.chkSent = New System.Windows.Forms.CheckBox
        Me.chkContacts = New System.Windows.Forms.CheckBox
        Me.lstWhite = New System.Windows.Forms.ListBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.Close_Renamed = New System.Windows.Forms.Button
        Me.OK = New System.Windows.Forms.Button
        Me.TabStrip1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.Label4 = New System.Windows.Forms.Label
        Me.NumericDelete = New System.Windows.Forms.NumericUpDown
        Me.chkDelete = New System.Windows.Forms.CheckBox
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TabPage3 = New System.Windows.Forms.TabPage
        Me.optFilter = New Microsoft.VisualBasic.Compatibility.VB6.RadioButtonArray(Me.components)
        Me.cmdStudy = New System.Windows.Forms.Button
        Me.TabStrip1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        CType(Me.NumericDelete, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        CType(Me.optFilter, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        '_optFilter_3
        '
        Me._optFilter_3.BackColor = System.Drawing.Color.Transparent
        Me._optFilter_3.Cursor = System.Windows.Forms.Cursors.Default
        Me._optFilter_3.Enabled = False
        Me._optFilter_3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optFilter.SetIndex(Me._optFilter_3, CType(3, Short))
        Me._optFilter_3.Location = New System.Drawing.Point(40, 255)
        Me._optFilter_3.Margin = New System.Windows.Forms.Padding(4)
        Me._optFilter_3.Name = "_optFilter_3"
        Me._optFilter_3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optFilter_3.Size = New System.Drawing.Size(503, 56)
        Me._optFilter_3.TabIndex = 5
        Me._optFilter_3.TabStop = True
        Me._optFilter_3.Text = "33308"
        Me._optFilter_3.UseVisualStyleBackColor = False
        '
        '_optFilter_2
        '
        Me._optFilter_2.BackColor = System.Drawing.Color.Transparent
        Me._optFilter_2.Cursor = System.Windows.Forms.Cursors.Default
        Me._optFilter_2.Enabled = False
        Me._optFilter_2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optFilter.SetIndex(Me._optFilter_2, CType(2, Short))
        Me._optFilter_2.Location = New System.Drawing.Point(40, 204)
        Me._optFilter_2.Margin = New System.Windows.Forms.Padding(4)
        Me._optFilter_2.Name = "_optFilter_2"
        Me._optFilter_2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optFilter_2.Size = New System.Drawing.Size(503, 56)
        Me._optFilter_2.TabIndex = 4
        Me._optFilter_2.TabStop = True
        Me._optFilter_2.Text = "33307"
        Me._optFilter_2.UseVisualStyleBackColor = False
        '
        '_optFilter_1
        '
        Me._optFilter_1.BackColor = System.Drawing.Color.Transparent
        Me._optFilter_1.Checked = True
        Me._optFilter_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._optFilter_1.Enabled = False
        Me._optFilter_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optFilter.SetIndex(Me._optFilter_1, CType(1, Short))
        Me._optFilter_1.Location = New System.Drawing.Point(40, 151)
        Me._optFilter_1.Margin = New System.Windows.Forms.Padding(4)
        Me._optFilter_1.Name = "_optFilter_1"
        Me._optFilter_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optFilter_1.Size = New System.Drawing.Size(503, 56)
        Me._optFilter_1.TabIndex = 3
        Me._optFilter_1.TabStop = True
        Me._optFilter_1.Text = "33306"
        Me._optFilter_1.UseVisualStyleBackColor = False
        '
        '_optFilter_0
        '
        Me._optFilter_0.BackColor = System.Drawing.Color.Transparent
        Me._optFilter_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._optFilter_0.Enabled = False
        Me._optFilter_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optFilter.SetIndex(Me._optFilter_0, CType(0, Short))
        Me._optFilter_0.Location = New System.Drawing.Point(40, 99)
        Me._optFilter_0.Margin = New System.Windows.Forms.Padding(4)
        Me._optFilter_0.Name = "_optFilter_0"
        Me._optFilter_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._optFilter_0.Size = New System.Drawing.Size(503, 56)
        Me._optFilter_0.TabIndex = 2
        Me._optFilter_0.TabStop = True
        Me._optFilter_0.Text = "33305"
        Me._optFilter_0.UseVisualStyleBackColor = False
        '
        'chkUseFilter
        '
        Me.chkUseFilter.AutoSize = True
        Me.chkUseFilter.BackColor = System.Drawing.Color.Transparent
        Me.chkUseFilter.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkUseFilter.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkUseFilter.Location = New System.Drawing.Point(8, 71)
        Me.chkUseFilter.Margin = New System.Windows.Forms.Padding(4)
        Me.chkUseFilter.Name = "chkUseFilter"
        Me.chkUseFilter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkUseFilter.Size = New System.Drawing.Size(69, 19)
        Me.chkUseFilter.TabIndex = 1
        Me.chkUseFilter.Text = "33304"
        Me.chkUseFilter.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(8, 15)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(535, 48)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "33303"
        '
        'cmdAdd2
        '
        Me.cmdAdd2.AutoSize = True
        Me.cmdAdd2.BackColor = System.Drawing.SystemColors.Control
        Me.cmdAdd2.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdAdd2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdAdd2.Location = New System.Drawing.Point(443, 69)
        Me.cmdAdd2.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdAdd2.Name = "cmdAdd2"
        Me.cmdAdd2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdAdd2.Size = New System.Drawing.Size(119, 31)
        Me.cmdAdd2.TabIndex = 17
        Me.cmdAdd2.Text = "20208"
        Me.cmdAdd2.UseVisualStyleBackColor = False
        '
        'cmdDel2
        '
        Me.cmdDel2.AutoSize = True
        Me.cmdDel2.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDel2.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDel2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDel2.Location = New System.Drawing.Point(443, 139)
        Me.cmdDel2.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdDel2.Name = "cmdDel2"
        Me.cmdDel2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDel2.Size = New System.Drawing.Size(119, 31)
        Me.cmdDel2.TabIndex = 19
        Me.cmdDel2.Text = "20305"
        Me.cmdDel2.UseVisualStyleBackColor = False
        '
        'cmdEdit2
        '
        Me.cmdEdit2.AutoSize = True
        Me.cmdEdit2.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEdit2.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEdit2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEdit2.Location = New System.Drawing.Point(443, 104)
        Me.cmdEdit2.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdEdit2.Name = "cmdEdit2"
        Me.cmdEdit2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEdit2.Size = New System.Drawing.Size(119, 31)
        Me.cmdEdit2.TabIndex = 18
        Me.cmdEdit2.Text = "20304"
        Me.cmdEdit2.UseVisualStyleBackColor = False
        '
        'lstBlack
        '
        Me.lstBlack.BackColor = System.Drawing.SystemColors.Window
        Me.lstBlack.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstBlack.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstBlack.IntegralHeight = False
        Me.lstBlack.ItemHeight = 15
        Me.lstBlack.Location = New System.Drawing.Point(16, 69)
        Me.lstBlack.Margin = New System.Windows.Forms.Padding(4)
        Me.lstBlack.Name = "lstBlack"
        Me.lstBlack.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstBlack.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstBlack.Size = New System.Drawing.Size(405, 294)
        Me.lstBlack.TabIndex = 16
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.Transparent
        Me.Label3.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label3.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label3.Location = New System.Drawing.Point(16, 14)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label3.Size = New System.Drawing.Size(545, 48)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "33312"
        '
        'cmdEdit
        '
        Me.cmdEdit.AutoSize = True
        Me.cmdEdit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEdit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEdit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEdit.Location = New System.Drawing.Point(443, 105)
        Me.cmdEdit.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdEdit.Name = "cmdEdit"
        Me.cmdEdit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEdit.Size = New System.Drawing.Size(119, 31)
        Me.cmdEdit.TabIndex = 11
        Me.cmdEdit.Text = "20304"
        Me.cmdEdit.UseVisualStyleBackColor = False
        '
        'cmdDel
        '
        Me.cmdDel.AutoSize = True
        Me.cmdDel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdDel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdDel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdDel.Location = New System.Drawing.Point(443, 140)
        Me.cmdDel.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdDel.Name = "cmdDel"
        Me.cmdDel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdDel.Size = New System.Drawing.Size(119, 31)
        Me.cmdDel.TabIndex = 12
        Me.cmdDel.Text = "20305"
        Me.cmdDel.UseVisualStyleBackColor = False
        '
        'cmdNew
        '
        Me.cmdNew.AutoSize = True
        Me.cmdNew.BackColor = System.Drawing.SystemColors.Control
        Me.cmdNew.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdNew.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdNew.Location = New System.Drawing.Point(443, 70)
        Me.cmdNew.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdNew.Name = "cmdNew"
        Me.cmdNew.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdNew.Size = New System.Drawing.Size(119, 31)
        Me.cmdNew.TabIndex = 10
        Me.cmdNew.Text = "20208"
        Me.cmdNew.UseVisualStyleBackColor = False
        '
        'chkSent
        '
        Me.chkSent.AutoSize = True
        Me.chkSent.BackColor = System.Drawing.Color.Transparent
        Me.chkSent.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSent.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSent.Location = New System.Drawing.Point(16, 348)
        Me.chkSent.Margin = New System.Windows.Forms.Padding(4)
        Me.chkSent.Name = "chkSent"
        Me.chkSent.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSent.Size = New System.Drawing.Size(69, 19)
        Me.chkSent.TabIndex = 14
        Me.chkSent.Text = "33311"
        Me.chkSent.UseVisualStyleBackColor = False
        '
        'chkContacts
        '
        Me.chkContacts.AutoSize = True
        Me.chkContacts.BackColor = System.Drawing.Color.Transparent
        Me.chkContacts.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkContacts.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkContacts.Location = New System.Drawing.Point(16, 319)
        Me.chkContacts.Margin = New System.Windows.Forms.Padding(4)
        Me.chkContacts.Name = "chkContacts"
        Me.chkContacts.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkContacts.Size = New System.Drawing.Size(69, 19)
        Me.chkContacts.TabIndex = 13
        Me.chkContacts.Text = "33310"
        Me.chkContacts.UseVisualStyleBackColor = False
        '
        'lstWhite
        '
        Me.lstWhite.BackColor = System.Drawing.SystemColors.Window
        Me.lstWhite.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstWhite.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstWhite.IntegralHeight = False
        Me.lstWhite.ItemHeight = 15
        Me.lstWhite.Location = New System.Drawing.Point(16, 70)
        Me.lstWhite.Margin = New System.Windows.Forms.Padding(4)
        Me.lstWhite.Name = "lstWhite"
        Me.lstWhite.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstWhite.SelectionMode = System.Windows.Forms.SelectionMode.MultiExtended
        Me.lstWhite.Size = New System.Drawing.Size(405, 238)
        Me.lstWhite.Sorted = True
        Me.lstWhite.TabIndex = 9
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(16, 15)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(541, 52)
        Me.Label2.TabIndex = 8
        Me.Label2.Text = "33309"
        '
        'Close_Renamed
        '
        Me.Close_Renamed.AutoSize = True
        Me.Close_Renamed.BackColor = System.Drawing.SystemColors.Control
        Me.Close_Renamed.Cursor = System.Windows.Forms.Cursors.Default
        Me.Close_Renamed.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Close_Renamed.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Close_Renamed.Location = New System.Drawing.Point(491, 442)
        Me.Close_Renamed.Margin = New System.Windows.Forms.Padding(4)
        Me.Close_Renamed.Name = "Close_Renamed"
        Me.Close_Renamed.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Close_Renamed.Size = New System.Drawing.Size(108, 28)
        Me.Close_Renamed.TabIndex = 21
        Me.Close_Renamed.Tag = "no"
        Me.Close_Renamed.Text = "20001"
        Me.Close_Renamed.UseVisualStyleBackColor = False
        '
        'OK
        '
        Me.OK.AutoSize = True
        Me.OK.BackColor = System.Drawing.SystemColors.Control
        Me.OK.Cursor = System.Windows.Forms.Cursors.Default
        Me.OK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.OK.Location = New System.Drawing.Point(363, 442)
        Me.OK.Margin = New System.Windows.Forms.Padding(4)
        Me.OK.Name = "OK"
        Me.OK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.OK.Size = New System.Drawing.Size(108, 28)
        Me.OK.TabIndex = 20
        Me.OK.Tag = "no"
        Me.OK.Text = "20000"
        Me.OK.UseVisualStyleBackColor = False
        '
        'TabStrip1
        '
        Me.TabStrip1.Controls.Add(Me.TabPage1)
        Me.TabStrip1.Controls.Add(Me.TabPage2)
        Me.TabStrip1.Controls.Add(Me.TabPage3)
        Me.TabStrip1.Location = New System.Drawing.Point(11, 9)
        Me.TabStrip1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabStrip1.Name = "TabStrip1"
        Me.TabStrip1.SelectedIndex = 0
        Me.TabStrip1.Size = New System.Drawing.Size(588, 416)
        Me.TabStrip1.TabIndex = 22
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Controls.Add(Me.NumericDelete)
        Me.TabPage1.Controls.Add(Me.chkDelete)
        Me.TabPage1.Controls.Add(Me._optFilter_3)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me._optFilter_2)
        Me.TabPage1.Controls.Add(Me._optFilter_1)
        Me.TabPage1.Controls.Add(Me.chkUseFilter)
        Me.TabPage1.Controls.Add(Me._optFilter_0)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Size = New System.Drawing.Size(580, 387)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "21600"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(193, 332)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(47, 15)
        Me.Label4.TabIndex = 8
        Me.Label4.Text = "33318"
        '
        'NumericDelete
        '
        Me.NumericDelete.Location = New System.Drawing.Point(139, 332)
        Me.NumericDelete.Margin = New System.Windows.Forms.Padding(4)
        Me.NumericDelete.Name = "NumericDelete"
        Me.NumericDelete.Size = New System.Drawing.Size(47, 25)
        Me.NumericDelete.TabIndex = 7
        '
        'chkDelete
        '
        Me.chkDelete.AutoSize = True
        Me.chkDelete.Location = New System.Drawing.Point(11, 331)
        Me.chkDelete.Margin = New System.Windows.Forms.Padding(4)
        Me.chkDelete.Name = "chkDelete"
        Me.chkDelete.Size = New System.Drawing.Size(69, 19)
        Me.chkDelete.TabIndex = 6
        Me.chkDelete.Text = "33317"
        Me.chkDelete.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.cmdEdit)
        Me.TabPage2.Controls.Add(Me.cmdDel)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.cmdNew)
        Me.TabPage2.Controls.Add(Me.lstWhite)
        Me.TabPage2.Controls.Add(Me.chkSent)
        Me.TabPage2.Controls.Add(Me.chkContacts)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(580, 387)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "33301"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.cmdAdd2)
        Me.TabPage3.Controls.Add(Me.cmdDel2)
        Me.TabPage3.Controls.Add(Me.Label3)
        Me.TabPage3.Controls.Add(Me.cmdEdit2)
        Me.TabPage3.Controls.Add(Me.lstBlack)
        Me.TabPage3.Location = New System.Drawing.Point(4, 25)
        Me.TabPage3.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(580, 387)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "33302"
        Me.TabPage3.UseVisualStyleBackColor = True
        '
        'cmdStudy
        '
        Me.cmdStudy.Location = New System.Drawing.Point(11, 442)
        Me.cmdStudy.Name = "cmdStudy"
        Me.cmdStudy.Size = New System.Drawing.Size(140, 28)
        Me.cmdStudy.TabIndex = 23
        Me.cmdStudy.Text = "33315"
        Me.cmdStudy.UseVisualStyleBackColor = True
        '
        'frmSpam
        '
        Me.AcceptButton = Me.OK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.Close_Renamed
        Me.ClientSize = New System.Drawing.Size(613, 482)
        Me.Controls.Add(Me.cmdStudy)
        Me.Controls.Add(Me.Close_Renamed)
        Me.Controls.Add(Me.OK)
        Me.Controls.Add(Me.TabStrip1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 23)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmSpam"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "33300"
        Me.TabStrip1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        CType(Me.NumericDelete, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        CType(Me.optFilter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents NumericDelete As System.Windows.Forms.NumericUpDown
    Friend WithEvents chkDelete As System.Windows.Forms.CheckBox
    Friend WithEvents cmdStudy As System.Windows.Forms.Button
#End Region
End Class
End Namespace
