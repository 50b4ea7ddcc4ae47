Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CsvCombineDialog
    Inherits System.Windows.Forms.Form

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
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

    'Windows Form 디자이너에 필요합니다.
    Private components As System.ComponentModel.IContainer

    '참고: 다음 프로시저는 Windows Form 디자이너에 필요합니다.
    '수정하려면 Windows Form 디자이너를 사용하십시오.  
    '코드 편집기를 사용하여 수정하지 마십시오.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.HeaderLabel = New System.Windows.Forms.Label
        Me.SubtitleLabel = New System.Windows.Forms.Label
        Me.CsvTextBox = New System.Windows.Forms.TextBox
        Me.InsertLink = New System.Windows.Forms.LinkLabel
        Me.CancelBtn = New System.Windows.Forms.Button
        Me.OkButton = New System.Windows.Forms.Button
        Me.FieldsMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SuspendLayout()
        '
        'HeaderLabel
        '
        Me.HeaderLabel.Location = New System.Drawing.Point(12, 9)
        Me.HeaderLabel.Name = "Label1"
        Me.HeaderLabel.Size = New System.Drawing.Size(403, 63)
        Me.HeaderLabel.TabIndex = 0
        Me.HeaderLabel.Text = "63056"
        '
        'SubtitleLabel
        '
        Me.SubtitleLabel.AutoSize = True
        Me.SubtitleLabel.Location = New System.Drawing.Point(12, 87)
        Me.SubtitleLabel.Name = "Label2"
        Me.SubtitleLabel.Size = New System.Drawing.Size(47, 15)
        Me.SubtitleLabel.TabIndex = 15
        Me.SubtitleLabel.Text = "21368"
        '
        'CsvTextBox
        '
        Me.CsvTextBox.Location = New System.Drawing.Point(15, 114)
        Me.CsvTextBox.Multiline = True
        Me.CsvTextBox.Name = "txtCSV"
        Me.CsvTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.CsvTextBox.Size = New System.Drawing.Size(400, 86)
        Me.CsvTextBox.TabIndex = 16
        '
        'InsertLink
        '
        Me.InsertLink.Location = New System.Drawing.Point(267, 87)
        Me.InsertLink.Name = "lnkInsert"
        Me.InsertLink.Size = New System.Drawing.Size(148, 23)
        Me.InsertLink.TabIndex = 18
        Me.InsertLink.TabStop = True
        Me.InsertLink.Text = "63057"
        Me.InsertLink.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CancelBtn
        '
        Me.CancelBtn.AutoSize = True
        Me.CancelBtn.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.CancelBtn.Location = New System.Drawing.Point(315, 218)
        Me.CancelBtn.Margin = New System.Windows.Forms.Padding(4)
        Me.CancelBtn.Name = "cmdCancel"
        Me.CancelBtn.Size = New System.Drawing.Size(100, 28)
        Me.CancelBtn.TabIndex = 20
        Me.CancelBtn.Text = "20001"
        Me.CancelBtn.UseVisualStyleBackColor = True
        '
        'OkButton
        '
        Me.OkButton.AutoSize = True
        Me.OkButton.Location = New System.Drawing.Point(207, 218)
        Me.OkButton.Margin = New System.Windows.Forms.Padding(4)
        Me.OkButton.Name = "cmdOK"
        Me.OkButton.Size = New System.Drawing.Size(100, 28)
        Me.OkButton.TabIndex = 19
        Me.OkButton.Text = "20000"
        Me.OkButton.UseVisualStyleBackColor = True
        '
        'FieldsMenu
        '
        Me.FieldsMenu.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.FieldsMenu.Name = "mnuFields"
        Me.FieldsMenu.Size = New System.Drawing.Size(61, 4)
        '
        'CsvCombineDialog
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CancelBtn
        Me.ClientSize = New System.Drawing.Size(427, 263)
        Me.Controls.Add(Me.CancelBtn)
        Me.Controls.Add(Me.OkButton)
        Me.Controls.Add(Me.InsertLink)
        Me.Controls.Add(Me.CsvTextBox)
        Me.Controls.Add(Me.SubtitleLabel)
        Me.Controls.Add(Me.HeaderLabel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmCSVCombine"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "63055"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents HeaderLabel As System.Windows.Forms.Label
    Friend WithEvents SubtitleLabel As System.Windows.Forms.Label
    Friend WithEvents CsvTextBox As System.Windows.Forms.TextBox
    Friend WithEvents InsertLink As System.Windows.Forms.LinkLabel
    Friend WithEvents CancelBtn As System.Windows.Forms.Button
    Friend WithEvents OkButton As System.Windows.Forms.Button
    Friend WithEvents FieldsMenu As System.Windows.Forms.ContextMenuStrip
End Class
End Namespace
