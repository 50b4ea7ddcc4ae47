Namespace WinPIM
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MapForm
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
        Me.MapBrowser = New System.Windows.Forms.WebBrowser()
        Me.StatusBar = New System.Windows.Forms.StatusStrip()
        Me.InfoLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.CloseLink = New System.Windows.Forms.LinkLabel()
        Me.StatusBar.SuspendLayout()
        Me.SuspendLayout()
        '
        'MapBrowser
        '
        Me.MapBrowser.Dock = System.Windows.Forms.DockStyle.Fill
        Me.MapBrowser.IsWebBrowserContextMenuEnabled = False
        Me.MapBrowser.Location = New System.Drawing.Point(0, 0)
        Me.MapBrowser.MinimumSize = New System.Drawing.Size(20, 20)
        Me.MapBrowser.Name = "wbMap"
        Me.MapBrowser.ScriptErrorsSuppressed = True
        Me.MapBrowser.Size = New System.Drawing.Size(862, 673)
        Me.MapBrowser.TabIndex = 0
        Me.MapBrowser.WebBrowserShortcutsEnabled = False
        '
        'StatusBar
        '
        Me.StatusBar.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.InfoLabel})
        Me.StatusBar.Location = New System.Drawing.Point(0, 649)
        Me.StatusBar.Name = "StatusStrip1"
        Me.StatusBar.Size = New System.Drawing.Size(862, 24)
        Me.StatusBar.TabIndex = 1
        Me.StatusBar.Text = "StatusStrip1"
        '
        'InfoLabel
        '
        Me.InfoLabel.Name = "lblInfo"
        Me.InfoLabel.Size = New System.Drawing.Size(0, 19)
        '
        'CloseLink
        '
        Me.CloseLink.AutoSize = True
        Me.CloseLink.Location = New System.Drawing.Point(408, 329)
        Me.CloseLink.Name = "lnkClose"
        Me.CloseLink.Size = New System.Drawing.Size(47, 15)
        Me.CloseLink.TabIndex = 4
        Me.CloseLink.TabStop = True
        Me.CloseLink.Text = "close"
        Me.CloseLink.Visible = False
        '
        'MapForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.CloseLink
        Me.ClientSize = New System.Drawing.Size(862, 673)
        Me.Controls.Add(Me.CloseLink)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.MapBrowser)
        Me.Name = "frmMap"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "60021"
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MapBrowser As System.Windows.Forms.WebBrowser
    Friend WithEvents StatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents InfoLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents CloseLink As System.Windows.Forms.LinkLabel
End Class
End Namespace
