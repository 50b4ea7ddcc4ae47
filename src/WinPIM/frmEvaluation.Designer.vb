Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmEvaluation
	Inherits System.Windows.Forms.Form
#Region "Windows フォーム デザイナによって生成されたコード "
	<System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
		MyBase.New()
		'この呼び出しは Windows フォーム デザイナで必要です。
		InitializeComponent()
	End Sub
	'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
	<System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
		If Disposing Then
			If Not components Is Nothing Then
				components.Dispose()
			End If
		End If
		MyBase.Dispose(Disposing)
	End Sub
	'Windows フォーム デザイナで必要です。
	Private components As System.ComponentModel.IContainer
    Public WithEvents cmdCode As System.Windows.Forms.Button
    Public WithEvents Timer1 As System.Windows.Forms.Timer
    Public WithEvents cmdEvaluate As System.Windows.Forms.Button
    Public WithEvents cmdHelp As System.Windows.Forms.Button
    Public WithEvents cmdQuit As System.Windows.Forms.Button
    Public WithEvents lblUses As System.Windows.Forms.Label
    Public WithEvents lblEvaluate As System.Windows.Forms.Label
    Public WithEvents Frame2 As System.Windows.Forms.Panel
    Public WithEvents cmdOrder As System.Windows.Forms.Button
    Public WithEvents Label7 As System.Windows.Forms.Label
    Public WithEvents Image1 As System.Windows.Forms.PictureBox
    Public WithEvents Frame1 As System.Windows.Forms.Panel
    Public WithEvents Label1 As System.Windows.Forms.Label
	'メモ : 以下のプロシージャは Windows フォーム デザイナで必要です。
	'Windows フォーム デザイナを使用して変更できます。  
	'コード エディタを使って変更しないでください。
	<System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmEvaluation))
        Me.cmdCode = New System.Windows.Forms.Button
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Frame2 = New System.Windows.Forms.Panel
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdHelp = New System.Windows.Forms.Button
        Me.cmdOrder = New System.Windows.Forms.Button
        Me.lblUses = New System.Windows.Forms.Label
        Me.lblEvaluate = New System.Windows.Forms.Label
        Me.cmdEvaluate = New System.Windows.Forms.Button
        Me.cmdQuit = New System.Windows.Forms.Button
        Me.Frame1 = New System.Windows.Forms.Panel
        Me.Label7 = New System.Windows.Forms.Label
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.optFree = New System.Windows.Forms.RadioButton
        Me.optPersonal = New System.Windows.Forms.RadioButton
        Me.optBusiness = New System.Windows.Forms.RadioButton
        Me.llblCompare = New System.Windows.Forms.LinkLabel
        Me.Frame2.SuspendLayout()
        Me.Frame1.SuspendLayout()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'cmdCode
        '
        Me.cmdCode.AutoSize = True
        Me.cmdCode.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCode.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCode.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCode.Location = New System.Drawing.Point(11, 149)
        Me.cmdCode.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdCode.Name = "cmdCode"
        Me.cmdCode.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCode.Size = New System.Drawing.Size(155, 31)
        Me.cmdCode.TabIndex = 1
        Me.cmdCode.Text = "10516"
        Me.cmdCode.UseVisualStyleBackColor = False
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        Me.Timer1.Interval = 3000
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Highlight
        Me.Frame2.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Frame2.Controls.Add(Me.Label2)
        Me.Frame2.Controls.Add(Me.cmdCode)
        Me.Frame2.Controls.Add(Me.cmdHelp)
        Me.Frame2.Controls.Add(Me.cmdOrder)
        Me.Frame2.Controls.Add(Me.lblUses)
        Me.Frame2.Controls.Add(Me.lblEvaluate)
        Me.Frame2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(11, 240)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(512, 203)
        Me.Frame2.TabIndex = 10
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.Label2.Location = New System.Drawing.Point(11, 69)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(477, 26)
        Me.Label2.TabIndex = 13
        Me.Label2.Text = "22403"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmdHelp
        '
        Me.cmdHelp.AutoSize = True
        Me.cmdHelp.BackColor = System.Drawing.SystemColors.Control
        Me.cmdHelp.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdHelp.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdHelp.Location = New System.Drawing.Point(336, 149)
        Me.cmdHelp.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdHelp.Name = "cmdHelp"
        Me.cmdHelp.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdHelp.Size = New System.Drawing.Size(155, 31)
        Me.cmdHelp.TabIndex = 2
        Me.cmdHelp.Text = "20003"
        Me.cmdHelp.UseVisualStyleBackColor = False
        '
        'cmdOrder
        '
        Me.cmdOrder.AutoSize = True
        Me.cmdOrder.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOrder.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOrder.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOrder.Location = New System.Drawing.Point(173, 149)
        Me.cmdOrder.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdOrder.Name = "cmdOrder"
        Me.cmdOrder.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOrder.Size = New System.Drawing.Size(155, 31)
        Me.cmdOrder.TabIndex = 0
        Me.cmdOrder.Text = "10520"
        Me.cmdOrder.UseVisualStyleBackColor = False
        '
        'lblUses
        '
        Me.lblUses.BackColor = System.Drawing.Color.Transparent
        Me.lblUses.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblUses.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblUses.Location = New System.Drawing.Point(11, 106)
        Me.lblUses.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblUses.Name = "lblUses"
        Me.lblUses.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblUses.Size = New System.Drawing.Size(477, 26)
        Me.lblUses.TabIndex = 12
        Me.lblUses.Text = "#"
        Me.lblUses.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'lblEvaluate
        '
        Me.lblEvaluate.BackColor = System.Drawing.Color.Transparent
        Me.lblEvaluate.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEvaluate.ForeColor = System.Drawing.SystemColors.HighlightText
        Me.lblEvaluate.Location = New System.Drawing.Point(11, 20)
        Me.lblEvaluate.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEvaluate.Name = "lblEvaluate"
        Me.lblEvaluate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEvaluate.Size = New System.Drawing.Size(477, 49)
        Me.lblEvaluate.TabIndex = 11
        Me.lblEvaluate.Text = "22405"
        Me.lblEvaluate.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'cmdEvaluate
        '
        Me.cmdEvaluate.AutoSize = True
        Me.cmdEvaluate.BackColor = System.Drawing.SystemColors.Control
        Me.cmdEvaluate.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdEvaluate.Enabled = False
        Me.cmdEvaluate.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdEvaluate.Location = New System.Drawing.Point(383, 451)
        Me.cmdEvaluate.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdEvaluate.Name = "cmdEvaluate"
        Me.cmdEvaluate.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdEvaluate.Size = New System.Drawing.Size(141, 28)
        Me.cmdEvaluate.TabIndex = 3
        Me.cmdEvaluate.Text = "22404"
        Me.cmdEvaluate.UseVisualStyleBackColor = False
        '
        'cmdQuit
        '
        Me.cmdQuit.AutoSize = True
        Me.cmdQuit.BackColor = System.Drawing.SystemColors.Control
        Me.cmdQuit.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdQuit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdQuit.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdQuit.Location = New System.Drawing.Point(11, 451)
        Me.cmdQuit.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.cmdQuit.Name = "cmdQuit"
        Me.cmdQuit.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdQuit.Size = New System.Drawing.Size(141, 28)
        Me.cmdQuit.TabIndex = 4
        Me.cmdQuit.Text = "20711"
        Me.cmdQuit.UseVisualStyleBackColor = False
        '
        'Frame1
        '
        Me.Frame1.BackColor = System.Drawing.SystemColors.Window
        Me.Frame1.Controls.Add(Me.Label7)
        Me.Frame1.Controls.Add(Me.Image1)
        Me.Frame1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Frame1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame1.Location = New System.Drawing.Point(0, 0)
        Me.Frame1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Frame1.Name = "Frame1"
        Me.Frame1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame1.Size = New System.Drawing.Size(555, 71)
        Me.Frame1.TabIndex = 8
        Me.Frame1.Text = "Frame1"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.BackColor = System.Drawing.Color.Transparent
        Me.Label7.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label7.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label7.Location = New System.Drawing.Point(21, 20)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label7.Size = New System.Drawing.Size(47, 15)
        Me.Label7.TabIndex = 13
        Me.Label7.Text = "22400"
        '
        'Image1
        '
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
        Me.Image1.Location = New System.Drawing.Point(481, 15)
        Me.Image1.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(43, 40)
        Me.Image1.TabIndex = 14
        Me.Image1.TabStop = False
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.BackColor = System.Drawing.SystemColors.Control
        Me.Label1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.Location = New System.Drawing.Point(11, 90)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label1.Size = New System.Drawing.Size(47, 15)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "22408"
        '
        'optFree
        '
        Me.optFree.AutoSize = True
        Me.optFree.Location = New System.Drawing.Point(37, 120)
        Me.optFree.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.optFree.Name = "optFree"
        Me.optFree.Size = New System.Drawing.Size(68, 19)
        Me.optFree.TabIndex = 13
        Me.optFree.TabStop = True
        Me.optFree.Text = "22409"
        Me.optFree.UseVisualStyleBackColor = True
        '
        'optPersonal
        '
        Me.optPersonal.AutoSize = True
        Me.optPersonal.Location = New System.Drawing.Point(37, 148)
        Me.optPersonal.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.optPersonal.Name = "optPersonal"
        Me.optPersonal.Size = New System.Drawing.Size(68, 19)
        Me.optPersonal.TabIndex = 14
        Me.optPersonal.TabStop = True
        Me.optPersonal.Text = "22410"
        Me.optPersonal.UseVisualStyleBackColor = True
        '
        'optBusiness
        '
        Me.optBusiness.AutoSize = True
        Me.optBusiness.Location = New System.Drawing.Point(37, 175)
        Me.optBusiness.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.optBusiness.Name = "optBusiness"
        Me.optBusiness.Size = New System.Drawing.Size(68, 19)
        Me.optBusiness.TabIndex = 15
        Me.optBusiness.TabStop = True
        Me.optBusiness.Text = "22411"
        Me.optBusiness.UseVisualStyleBackColor = True
        '
        'llblCompare
        '
        Me.llblCompare.AutoSize = True
        Me.llblCompare.Location = New System.Drawing.Point(35, 210)
        Me.llblCompare.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.llblCompare.Name = "llblCompare"
        Me.llblCompare.Size = New System.Drawing.Size(47, 15)
        Me.llblCompare.TabIndex = 17
        Me.llblCompare.TabStop = True
        Me.llblCompare.Text = "22412"
        '
        'frmEvaluation
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdQuit
        Me.ClientSize = New System.Drawing.Size(537, 494)
        Me.Controls.Add(Me.cmdEvaluate)
        Me.Controls.Add(Me.llblCompare)
        Me.Controls.Add(Me.cmdQuit)
        Me.Controls.Add(Me.optBusiness)
        Me.Controls.Add(Me.optPersonal)
        Me.Controls.Add(Me.optFree)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.Frame1)
        Me.Controls.Add(Me.Label1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Margin = New System.Windows.Forms.Padding(4, 4, 4, 4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmEvaluation"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "2000"
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.Frame1.ResumeLayout(False)
        Me.Frame1.PerformLayout()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents optFree As System.Windows.Forms.RadioButton
    Friend WithEvents optPersonal As System.Windows.Forms.RadioButton
    Friend WithEvents optBusiness As System.Windows.Forms.RadioButton
    Friend WithEvents llblCompare As System.Windows.Forms.LinkLabel
    Public WithEvents Label2 As System.Windows.Forms.Label
#End Region
End Class
End Namespace
