Namespace WinPIM
Partial Class frmPrint
    Inherits System.Windows.Forms.Form
#Region "Windows 窗体设计器生成的代码 "
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPrint))
        Me.toolTip_0 = New System.Windows.Forms.ToolTip
        Me.fraRange = New System.Windows.Forms.GroupBox
        Me.cboEnd = New WinPIM15.DatePicker
        Me.cboStart = New WinPIM15.DatePicker
        Me.lblEnd = New System.Windows.Forms.Label
        Me.lblStart = New System.Windows.Forms.Label
        Me.cmdPreView = New System.Windows.Forms.Button
        Me.Frame2 = New System.Windows.Forms.GroupBox
        Me.cboPage = New System.Windows.Forms.ComboBox
        Me.cboFont = New System.Windows.Forms.ComboBox
        Me.cboPrinter = New System.Windows.Forms.ComboBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblFont = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdCancel = New System.Windows.Forms.Button
        Me.cmdOK = New System.Windows.Forms.Button
        Me.fraOption = New System.Windows.Forms.GroupBox
        Me.optAll = New System.Windows.Forms.RadioButton
        Me.optSelection = New System.Windows.Forms.RadioButton
        Me.cmdEditModule = New System.Windows.Forms.Button
        Me.lblTip = New System.Windows.Forms.Label
        Me.lblRecentBook = New System.Windows.Forms.Label
        Me.Label1 = New Microsoft.VisualBasic.Compatibility.VB6.LabelArray()
        Me._Label1_0 = New System.Windows.Forms.Label
        Me._Label1_1 = New System.Windows.Forms.Label
        Me._Label1_4 = New System.Windows.Forms.Label
        Me._Label1_5 = New System.Windows.Forms.Label
        Me._Label1_6 = New System.Windows.Forms.Label
        Me.imgDemo = New Microsoft.VisualBasic.Compatibility.VB6.PictureBoxArray()
        Me._imgDemo_1 = New System.Windows.Forms.PictureBox
        Me._imgDemo_2 = New System.Windows.Forms.PictureBox
        Me.PrintDocument_0 = New System.Drawing.Printing.PrintDocument
        Me.PageSetupDialog_0 = New System.Windows.Forms.PageSetupDialog
        Me.PrintPreviewDialog1 = New System.Windows.Forms.PrintPreviewDialog
        Me.FontDialog_0 = New System.Windows.Forms.FontDialog
        Me.gbCopies = New System.Windows.Forms.GroupBox
        Me.txtCopies = New System.Windows.Forms.NumericUpDown
        Me.Label6 = New System.Windows.Forms.Label
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.cmdFrom = New System.Windows.Forms.Button
        Me.txtFrom = New System.Windows.Forms.TextBox
        Me.lstItems = New System.Windows.Forms.ListView
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader
        Me.txtStart = New System.Windows.Forms.NumericUpDown
        Me.cboFormat = New System.Windows.Forms.ComboBox
        Me.Image1 = New System.Windows.Forms.PictureBox
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.chkSubject = New System.Windows.Forms.CheckBox
        Me.optAllFields = New System.Windows.Forms.RadioButton
        Me.lstStyle = New System.Windows.Forms.ListBox
        Me.chkIndex = New System.Windows.Forms.CheckBox
        Me.optList = New System.Windows.Forms.RadioButton
        Me.optPhone = New System.Windows.Forms.RadioButton
        Me.txtRow = New System.Windows.Forms.TextBox
        Me.txtCol = New System.Windows.Forms.TextBox
        Me.chkGrid = New System.Windows.Forms.CheckBox
        Me.chkEmpty = New System.Windows.Forms.CheckBox
        Me.chkPage = New System.Windows.Forms.CheckBox
        Me.tsTabStrip = New System.Windows.Forms.TabControl
        Me.rtxtTmp = New System.Windows.Forms.RichTextBox
        Me.fraRange.SuspendLayout()
        Me.Frame2.SuspendLayout()
        Me.fraOption.SuspendLayout()
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imgDemo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._imgDemo_1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me._imgDemo_2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbCopies.SuspendLayout()
        CType(Me.txtCopies, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        CType(Me.txtStart, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage1.SuspendLayout()
        Me.tsTabStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraRange
        '
        Me.fraRange.BackColor = System.Drawing.SystemColors.Control
        Me.fraRange.Controls.Add(Me.cboEnd)
        Me.fraRange.Controls.Add(Me.cboStart)
        Me.fraRange.Controls.Add(Me.lblEnd)
        Me.fraRange.Controls.Add(Me.lblStart)
        Me.fraRange.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraRange.Location = New System.Drawing.Point(11, 215)
        Me.fraRange.Margin = New System.Windows.Forms.Padding(4)
        Me.fraRange.Name = "fraRange"
        Me.fraRange.Padding = New System.Windows.Forms.Padding(0)
        Me.fraRange.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraRange.Size = New System.Drawing.Size(289, 101)
        Me.fraRange.TabIndex = 42
        Me.fraRange.TabStop = False
        Me.fraRange.Text = "20804"
        Me.fraRange.Visible = False
        '
        'cboEnd
        '
        Me.cboEnd.CanBeEmpty = True
        Me.cboEnd.DateValue = New Date(CType(0, Long))
        Me.cboEnd.Location = New System.Drawing.Point(124, 58)
        Me.cboEnd.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.cboEnd.Name = "cboEnd"
        Me.cboEnd.SelectedDate = New Date(2010, 3, 11, 0, 0, 0, 0)
        Me.cboEnd.Size = New System.Drawing.Size(151, 23)
        Me.cboEnd.TabIndex = 37
        '
        'cboStart
        '
        Me.cboStart.CanBeEmpty = True
        Me.cboStart.DateValue = New Date(CType(0, Long))
        Me.cboStart.Location = New System.Drawing.Point(124, 21)
        Me.cboStart.Margin = New System.Windows.Forms.Padding(5, 4, 5, 4)
        Me.cboStart.Name = "cboStart"
        Me.cboStart.SelectedDate = New Date(2010, 3, 11, 0, 0, 0, 0)
        Me.cboStart.Size = New System.Drawing.Size(151, 23)
        Me.cboStart.TabIndex = 35
        '
        'lblEnd
        '
        Me.lblEnd.AutoSize = True
        Me.lblEnd.BackColor = System.Drawing.SystemColors.Control
        Me.lblEnd.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblEnd.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblEnd.Location = New System.Drawing.Point(11, 58)
        Me.lblEnd.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblEnd.Name = "lblEnd"
        Me.lblEnd.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblEnd.Size = New System.Drawing.Size(47, 15)
        Me.lblEnd.TabIndex = 36
        Me.lblEnd.Text = "21220"
        '
        'lblStart
        '
        Me.lblStart.AutoSize = True
        Me.lblStart.BackColor = System.Drawing.SystemColors.Control
        Me.lblStart.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblStart.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblStart.Location = New System.Drawing.Point(11, 21)
        Me.lblStart.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStart.Size = New System.Drawing.Size(47, 15)
        Me.lblStart.TabIndex = 34
        Me.lblStart.Text = "21219"
        '
        'cmdPreView
        '
        Me.cmdPreView.AllowDrop = True
        Me.cmdPreView.AutoSize = True
        Me.cmdPreView.BackColor = System.Drawing.SystemColors.Control
        Me.cmdPreView.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdPreView.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdPreView.Location = New System.Drawing.Point(11, 406)
        Me.cmdPreView.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdPreView.Name = "cmdPreView"
        Me.cmdPreView.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdPreView.Size = New System.Drawing.Size(140, 28)
        Me.cmdPreView.TabIndex = 25
        Me.cmdPreView.Text = "20805"
        Me.cmdPreView.UseVisualStyleBackColor = False
        '
        'Frame2
        '
        Me.Frame2.BackColor = System.Drawing.SystemColors.Control
        Me.Frame2.Controls.Add(Me.cboPage)
        Me.Frame2.Controls.Add(Me.cboFont)
        Me.Frame2.Controls.Add(Me.cboPrinter)
        Me.Frame2.Controls.Add(Me.Label5)
        Me.Frame2.Controls.Add(Me.lblFont)
        Me.Frame2.Controls.Add(Me.Label2)
        Me.Frame2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Frame2.Location = New System.Drawing.Point(11, 46)
        Me.Frame2.Margin = New System.Windows.Forms.Padding(4)
        Me.Frame2.Name = "Frame2"
        Me.Frame2.Padding = New System.Windows.Forms.Padding(0)
        Me.Frame2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Frame2.Size = New System.Drawing.Size(289, 161)
        Me.Frame2.TabIndex = 37
        Me.Frame2.TabStop = False
        Me.Frame2.Text = "20801"
        '
        'cboPage
        '
        Me.cboPage.BackColor = System.Drawing.SystemColors.Window
        Me.cboPage.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboPage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPage.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboPage.Location = New System.Drawing.Point(96, 116)
        Me.cboPage.Margin = New System.Windows.Forms.Padding(4)
        Me.cboPage.Name = "cboPage"
        Me.cboPage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboPage.Size = New System.Drawing.Size(181, 23)
        Me.cboPage.TabIndex = 33
        '
        'cboFont
        '
        Me.cboFont.BackColor = System.Drawing.SystemColors.Window
        Me.cboFont.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboFont.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFont.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboFont.Location = New System.Drawing.Point(96, 79)
        Me.cboFont.Margin = New System.Windows.Forms.Padding(4)
        Me.cboFont.Name = "cboFont"
        Me.cboFont.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboFont.Size = New System.Drawing.Size(181, 23)
        Me.cboFont.TabIndex = 31
        '
        'cboPrinter
        '
        Me.cboPrinter.BackColor = System.Drawing.SystemColors.Window
        Me.cboPrinter.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboPrinter.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPrinter.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboPrinter.Location = New System.Drawing.Point(96, 28)
        Me.cboPrinter.Margin = New System.Windows.Forms.Padding(4)
        Me.cboPrinter.Name = "cboPrinter"
        Me.cboPrinter.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboPrinter.Size = New System.Drawing.Size(181, 23)
        Me.cboPrinter.TabIndex = 29
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.BackColor = System.Drawing.SystemColors.Control
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label5.Location = New System.Drawing.Point(11, 116)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label5.Size = New System.Drawing.Size(47, 15)
        Me.Label5.TabIndex = 32
        Me.Label5.Text = "20810"
        '
        'lblFont
        '
        Me.lblFont.AutoSize = True
        Me.lblFont.BackColor = System.Drawing.SystemColors.Control
        Me.lblFont.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblFont.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblFont.Location = New System.Drawing.Point(11, 79)
        Me.lblFont.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblFont.Name = "lblFont"
        Me.lblFont.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblFont.Size = New System.Drawing.Size(47, 15)
        Me.lblFont.TabIndex = 30
        Me.lblFont.Text = "20809"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.BackColor = System.Drawing.SystemColors.Control
        Me.Label2.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label2.Location = New System.Drawing.Point(11, 28)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label2.Size = New System.Drawing.Size(47, 15)
        Me.Label2.TabIndex = 28
        Me.Label2.Text = "20802"
        '
        'cmdCancel
        '
        Me.cmdCancel.AllowDrop = True
        Me.cmdCancel.AutoSize = True
        Me.cmdCancel.BackColor = System.Drawing.SystemColors.Control
        Me.cmdCancel.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.cmdCancel.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdCancel.Location = New System.Drawing.Point(685, 406)
        Me.cmdCancel.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdCancel.Name = "cmdCancel"
        Me.cmdCancel.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdCancel.Size = New System.Drawing.Size(105, 28)
        Me.cmdCancel.TabIndex = 27
        Me.cmdCancel.Text = "20001"
        Me.cmdCancel.UseVisualStyleBackColor = False
        '
        'cmdOK
        '
        Me.cmdOK.AllowDrop = True
        Me.cmdOK.AutoSize = True
        Me.cmdOK.BackColor = System.Drawing.SystemColors.Control
        Me.cmdOK.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdOK.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdOK.Location = New System.Drawing.Point(572, 406)
        Me.cmdOK.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdOK.Name = "cmdOK"
        Me.cmdOK.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdOK.Size = New System.Drawing.Size(105, 28)
        Me.cmdOK.TabIndex = 26
        Me.cmdOK.Text = "20800"
        Me.cmdOK.UseVisualStyleBackColor = False
        '
        'fraOption
        '
        Me.fraOption.BackColor = System.Drawing.SystemColors.Control
        Me.fraOption.Controls.Add(Me.optAll)
        Me.fraOption.Controls.Add(Me.optSelection)
        Me.fraOption.ForeColor = System.Drawing.SystemColors.ControlText
        Me.fraOption.Location = New System.Drawing.Point(11, 215)
        Me.fraOption.Margin = New System.Windows.Forms.Padding(4)
        Me.fraOption.Name = "fraOption"
        Me.fraOption.Padding = New System.Windows.Forms.Padding(0)
        Me.fraOption.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.fraOption.Size = New System.Drawing.Size(289, 101)
        Me.fraOption.TabIndex = 36
        Me.fraOption.TabStop = False
        Me.fraOption.Text = "20804"
        '
        'optAll
        '
        Me.optAll.BackColor = System.Drawing.SystemColors.Control
        Me.optAll.Checked = True
        Me.optAll.Cursor = System.Windows.Forms.Cursors.Default
        Me.optAll.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAll.Location = New System.Drawing.Point(13, 25)
        Me.optAll.Margin = New System.Windows.Forms.Padding(4)
        Me.optAll.Name = "optAll"
        Me.optAll.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optAll.Size = New System.Drawing.Size(257, 22)
        Me.optAll.TabIndex = 32
        Me.optAll.TabStop = True
        Me.optAll.Text = "20811"
        Me.optAll.UseVisualStyleBackColor = False
        '
        'optSelection
        '
        Me.optSelection.BackColor = System.Drawing.SystemColors.Control
        Me.optSelection.Cursor = System.Windows.Forms.Cursors.Default
        Me.optSelection.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optSelection.Location = New System.Drawing.Point(13, 58)
        Me.optSelection.Margin = New System.Windows.Forms.Padding(4)
        Me.optSelection.Name = "optSelection"
        Me.optSelection.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optSelection.Size = New System.Drawing.Size(257, 22)
        Me.optSelection.TabIndex = 33
        Me.optSelection.TabStop = True
        Me.optSelection.Text = "20812"
        Me.optSelection.UseVisualStyleBackColor = False
        '
        'cmdEditModule
        '
        Me.cmdEditModule.AutoSize = True
        Me.cmdEditModule.Location = New System.Drawing.Point(320, 405)
        Me.cmdEditModule.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdEditModule.Name = "cmdEditModule"
        Me.cmdEditModule.Size = New System.Drawing.Size(204, 29)
        Me.cmdEditModule.TabIndex = 22
        Me.cmdEditModule.Text = "50139"
        Me.cmdEditModule.UseVisualStyleBackColor = True
        '
        'lblTip
        '
        Me.lblTip.AutoSize = True
        Me.lblTip.BackColor = System.Drawing.SystemColors.Control
        Me.lblTip.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblTip.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblTip.Location = New System.Drawing.Point(747, 19)
        Me.lblTip.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblTip.Name = "lblTip"
        Me.lblTip.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblTip.Size = New System.Drawing.Size(47, 15)
        Me.lblTip.TabIndex = 53
        Me.lblTip.Text = "20842"
        Me.lblTip.Visible = False
        '
        'lblRecentBook
        '
        Me.lblRecentBook.AutoSize = True
        Me.lblRecentBook.BackColor = System.Drawing.SystemColors.Control
        Me.lblRecentBook.Cursor = System.Windows.Forms.Cursors.Default
        Me.lblRecentBook.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblRecentBook.Location = New System.Drawing.Point(11, 19)
        Me.lblRecentBook.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.lblRecentBook.Name = "lblRecentBook"
        Me.lblRecentBook.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblRecentBook.Size = New System.Drawing.Size(15, 15)
        Me.lblRecentBook.TabIndex = 35
        Me.lblRecentBook.Text = "#"
        '
        '_Label1_0
        '
        Me._Label1_0.AutoSize = True
        Me._Label1_0.BackColor = System.Drawing.Color.Transparent
        Me._Label1_0.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_0, CType(0, Short))
        Me._Label1_0.Location = New System.Drawing.Point(21, 11)
        Me._Label1_0.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._Label1_0.Name = "_Label1_0"
        Me._Label1_0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_0.Size = New System.Drawing.Size(47, 15)
        Me._Label1_0.TabIndex = 13
        Me._Label1_0.Text = "20832"
        '
        '_Label1_1
        '
        Me._Label1_1.AutoSize = True
        Me._Label1_1.BackColor = System.Drawing.Color.Transparent
        Me._Label1_1.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_1, CType(1, Short))
        Me._Label1_1.Location = New System.Drawing.Point(21, 49)
        Me._Label1_1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._Label1_1.Name = "_Label1_1"
        Me._Label1_1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_1.Size = New System.Drawing.Size(47, 15)
        Me._Label1_1.TabIndex = 15
        Me._Label1_1.Text = "20831"
        '
        '_Label1_4
        '
        Me._Label1_4.AutoSize = True
        Me._Label1_4.BackColor = System.Drawing.Color.Transparent
        Me._Label1_4.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_4.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_4, CType(4, Short))
        Me._Label1_4.Location = New System.Drawing.Point(23, 264)
        Me._Label1_4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._Label1_4.Name = "_Label1_4"
        Me._Label1_4.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_4.Size = New System.Drawing.Size(47, 15)
        Me._Label1_4.TabIndex = 17
        Me._Label1_4.Text = "20848"
        '
        '_Label1_5
        '
        Me._Label1_5.AutoSize = True
        Me._Label1_5.BackColor = System.Drawing.Color.Transparent
        Me._Label1_5.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_5.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_5, CType(5, Short))
        Me._Label1_5.Location = New System.Drawing.Point(12, 199)
        Me._Label1_5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._Label1_5.Name = "_Label1_5"
        Me._Label1_5.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_5.Size = New System.Drawing.Size(47, 15)
        Me._Label1_5.TabIndex = 5
        Me._Label1_5.Text = "20807"
        '
        '_Label1_6
        '
        Me._Label1_6.AutoSize = True
        Me._Label1_6.BackColor = System.Drawing.Color.Transparent
        Me._Label1_6.Cursor = System.Windows.Forms.Cursors.Default
        Me._Label1_6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label1.SetIndex(Me._Label1_6, CType(6, Short))
        Me._Label1_6.Location = New System.Drawing.Point(257, 199)
        Me._Label1_6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me._Label1_6.Name = "_Label1_6"
        Me._Label1_6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me._Label1_6.Size = New System.Drawing.Size(47, 15)
        Me._Label1_6.TabIndex = 7
        Me._Label1_6.Text = "20808"
        '
        '_imgDemo_1
        '
        Me._imgDemo_1.Image = CType(resources.GetObject("_imgDemo_1.Image"), System.Drawing.Image)
        Me.imgDemo.SetIndex(Me._imgDemo_1, CType(1, Short))
        Me._imgDemo_1.Location = New System.Drawing.Point(404, 49)
        Me._imgDemo_1.Margin = New System.Windows.Forms.Padding(4)
        Me._imgDemo_1.Name = "_imgDemo_1"
        Me._imgDemo_1.Size = New System.Drawing.Size(35, 44)
        Me._imgDemo_1.TabIndex = 19
        Me._imgDemo_1.TabStop = False
        '
        '_imgDemo_2
        '
        Me._imgDemo_2.Image = CType(resources.GetObject("_imgDemo_2.Image"), System.Drawing.Image)
        Me.imgDemo.SetIndex(Me._imgDemo_2, CType(2, Short))
        Me._imgDemo_2.Location = New System.Drawing.Point(405, 49)
        Me._imgDemo_2.Margin = New System.Windows.Forms.Padding(4)
        Me._imgDemo_2.Name = "_imgDemo_2"
        Me._imgDemo_2.Size = New System.Drawing.Size(35, 44)
        Me._imgDemo_2.TabIndex = 17
        Me._imgDemo_2.TabStop = False
        '
        'PrintPreviewDialog1
        '
        Me.PrintPreviewDialog1.AutoScrollMargin = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.AutoScrollMinSize = New System.Drawing.Size(0, 0)
        Me.PrintPreviewDialog1.ClientSize = New System.Drawing.Size(400, 300)
        Me.PrintPreviewDialog1.Enabled = True
        Me.PrintPreviewDialog1.Icon = CType(resources.GetObject("PrintPreview.Icon"), System.Drawing.Icon)
        Me.PrintPreviewDialog1.Name = "PrintPreviewDialog1"
        Me.PrintPreviewDialog1.Visible = False
        '
        'gbCopies
        '
        Me.gbCopies.Controls.Add(Me.txtCopies)
        Me.gbCopies.Controls.Add(Me.Label6)
        Me.gbCopies.Location = New System.Drawing.Point(11, 325)
        Me.gbCopies.Margin = New System.Windows.Forms.Padding(4)
        Me.gbCopies.Name = "gbCopies"
        Me.gbCopies.Padding = New System.Windows.Forms.Padding(4)
        Me.gbCopies.Size = New System.Drawing.Size(289, 56)
        Me.gbCopies.TabIndex = 55
        Me.gbCopies.TabStop = False
        Me.gbCopies.Text = "20859"
        '
        'txtCopies
        '
        Me.txtCopies.Location = New System.Drawing.Point(124, 19)
        Me.txtCopies.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCopies.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtCopies.Name = "txtCopies"
        Me.txtCopies.Size = New System.Drawing.Size(147, 25)
        Me.txtCopies.TabIndex = 39
        Me.txtCopies.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.BackColor = System.Drawing.SystemColors.Control
        Me.Label6.Cursor = System.Windows.Forms.Cursors.Default
        Me.Label6.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label6.Location = New System.Drawing.Point(11, 21)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Label6.Size = New System.Drawing.Size(47, 15)
        Me.Label6.TabIndex = 37
        Me.Label6.Text = "20860"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.cmdFrom)
        Me.TabPage2.Controls.Add(Me.txtFrom)
        Me.TabPage2.Controls.Add(Me.lstItems)
        Me.TabPage2.Controls.Add(Me.txtStart)
        Me.TabPage2.Controls.Add(Me._imgDemo_1)
        Me.TabPage2.Controls.Add(Me.cboFormat)
        Me.TabPage2.Controls.Add(Me._Label1_0)
        Me.TabPage2.Controls.Add(Me._Label1_1)
        Me.TabPage2.Controls.Add(Me._imgDemo_2)
        Me.TabPage2.Controls.Add(Me.Image1)
        Me.TabPage2.Controls.Add(Me._Label1_4)
        Me.TabPage2.Location = New System.Drawing.Point(4, 25)
        Me.TabPage2.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(463, 306)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "10045"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'cmdFrom
        '
        Me.cmdFrom.AutoSize = True
        Me.cmdFrom.BackColor = System.Drawing.SystemColors.Control
        Me.cmdFrom.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdFrom.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdFrom.Location = New System.Drawing.Point(24, 226)
        Me.cmdFrom.Margin = New System.Windows.Forms.Padding(4)
        Me.cmdFrom.Name = "cmdFrom"
        Me.cmdFrom.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdFrom.Size = New System.Drawing.Size(129, 31)
        Me.cmdFrom.TabIndex = 23
        Me.cmdFrom.Text = "33004"
        Me.cmdFrom.UseVisualStyleBackColor = False
        '
        'txtFrom
        '
        Me.txtFrom.Location = New System.Drawing.Point(171, 229)
        Me.txtFrom.Margin = New System.Windows.Forms.Padding(4)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.ReadOnly = True
        Me.txtFrom.Size = New System.Drawing.Size(224, 25)
        Me.txtFrom.TabIndex = 22
        '
        'lstItems
        '
        Me.lstItems.CheckBoxes = True
        Me.lstItems.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.lstItems.FullRowSelect = True
        Me.lstItems.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None
        Me.lstItems.Location = New System.Drawing.Point(171, 49)
        Me.lstItems.Margin = New System.Windows.Forms.Padding(4)
        Me.lstItems.MultiSelect = False
        Me.lstItems.Name = "lstItems"
        Me.lstItems.Size = New System.Drawing.Size(224, 172)
        Me.lstItems.TabIndex = 21
        Me.lstItems.UseCompatibleStateImageBehavior = False
        Me.lstItems.View = System.Windows.Forms.View.Details
        '
        'txtStart
        '
        Me.txtStart.Location = New System.Drawing.Point(172, 265)
        Me.txtStart.Margin = New System.Windows.Forms.Padding(4)
        Me.txtStart.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.txtStart.Name = "txtStart"
        Me.txtStart.Size = New System.Drawing.Size(69, 25)
        Me.txtStart.TabIndex = 20
        Me.txtStart.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'cboFormat
        '
        Me.cboFormat.BackColor = System.Drawing.SystemColors.Window
        Me.cboFormat.Cursor = System.Windows.Forms.Cursors.Default
        Me.cboFormat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFormat.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cboFormat.Location = New System.Drawing.Point(171, 11)
        Me.cboFormat.Margin = New System.Windows.Forms.Padding(4)
        Me.cboFormat.Name = "cboFormat"
        Me.cboFormat.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cboFormat.Size = New System.Drawing.Size(224, 23)
        Me.cboFormat.Sorted = True
        Me.cboFormat.TabIndex = 14
        '
        'Image1
        '
        Me.Image1.Cursor = System.Windows.Forms.Cursors.Default
        Me.Image1.Image = CType(resources.GetObject("Image1.Image"), System.Drawing.Image)
        Me.Image1.Location = New System.Drawing.Point(405, 265)
        Me.Image1.Margin = New System.Windows.Forms.Padding(4)
        Me.Image1.Name = "Image1"
        Me.Image1.Size = New System.Drawing.Size(36, 31)
        Me.Image1.TabIndex = 16
        Me.Image1.TabStop = False
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.chkSubject)
        Me.TabPage1.Controls.Add(Me.optAllFields)
        Me.TabPage1.Controls.Add(Me.lstStyle)
        Me.TabPage1.Controls.Add(Me.chkIndex)
        Me.TabPage1.Controls.Add(Me._Label1_5)
        Me.TabPage1.Controls.Add(Me.optList)
        Me.TabPage1.Controls.Add(Me._Label1_6)
        Me.TabPage1.Controls.Add(Me.optPhone)
        Me.TabPage1.Controls.Add(Me.txtRow)
        Me.TabPage1.Controls.Add(Me.txtCol)
        Me.TabPage1.Controls.Add(Me.chkGrid)
        Me.TabPage1.Controls.Add(Me.chkEmpty)
        Me.TabPage1.Controls.Add(Me.chkPage)
        Me.TabPage1.Location = New System.Drawing.Point(4, 25)
        Me.TabPage1.Margin = New System.Windows.Forms.Padding(4)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(463, 306)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "TabPage1"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'chkSubject
        '
        Me.chkSubject.AutoSize = True
        Me.chkSubject.BackColor = System.Drawing.Color.Transparent
        Me.chkSubject.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkSubject.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkSubject.Location = New System.Drawing.Point(16, 124)
        Me.chkSubject.Margin = New System.Windows.Forms.Padding(4)
        Me.chkSubject.Name = "chkSubject"
        Me.chkSubject.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkSubject.Size = New System.Drawing.Size(69, 19)
        Me.chkSubject.TabIndex = 4
        Me.chkSubject.Text = "20857"
        Me.chkSubject.UseVisualStyleBackColor = False
        Me.chkSubject.Visible = False
        '
        'optAllFields
        '
        Me.optAllFields.AutoSize = True
        Me.optAllFields.BackColor = System.Drawing.Color.Transparent
        Me.optAllFields.Cursor = System.Windows.Forms.Cursors.Default
        Me.optAllFields.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optAllFields.Location = New System.Drawing.Point(16, 139)
        Me.optAllFields.Margin = New System.Windows.Forms.Padding(4)
        Me.optAllFields.Name = "optAllFields"
        Me.optAllFields.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optAllFields.Size = New System.Drawing.Size(68, 19)
        Me.optAllFields.TabIndex = 3
        Me.optAllFields.TabStop = True
        Me.optAllFields.Text = "22628"
        Me.optAllFields.UseVisualStyleBackColor = False
        '
        'lstStyle
        '
        Me.lstStyle.BackColor = System.Drawing.SystemColors.Window
        Me.lstStyle.Cursor = System.Windows.Forms.Cursors.Default
        Me.lstStyle.ForeColor = System.Drawing.SystemColors.WindowText
        Me.lstStyle.IntegralHeight = False
        Me.lstStyle.ItemHeight = 15
        Me.lstStyle.Location = New System.Drawing.Point(16, 20)
        Me.lstStyle.Margin = New System.Windows.Forms.Padding(4)
        Me.lstStyle.Name = "lstStyle"
        Me.lstStyle.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lstStyle.Size = New System.Drawing.Size(427, 49)
        Me.lstStyle.TabIndex = 0
        '
        'chkIndex
        '
        Me.chkIndex.AutoSize = True
        Me.chkIndex.BackColor = System.Drawing.Color.Transparent
        Me.chkIndex.Checked = True
        Me.chkIndex.CheckState = System.Windows.Forms.CheckState.Checked
        Me.chkIndex.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkIndex.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkIndex.Location = New System.Drawing.Point(260, 240)
        Me.chkIndex.Margin = New System.Windows.Forms.Padding(4)
        Me.chkIndex.Name = "chkIndex"
        Me.chkIndex.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkIndex.Size = New System.Drawing.Size(69, 19)
        Me.chkIndex.TabIndex = 10
        Me.chkIndex.Text = "20838"
        Me.chkIndex.UseVisualStyleBackColor = False
        '
        'optList
        '
        Me.optList.AutoSize = True
        Me.optList.BackColor = System.Drawing.Color.Transparent
        Me.optList.Checked = True
        Me.optList.Cursor = System.Windows.Forms.Cursors.Default
        Me.optList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optList.Location = New System.Drawing.Point(16, 94)
        Me.optList.Margin = New System.Windows.Forms.Padding(4)
        Me.optList.Name = "optList"
        Me.optList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optList.Size = New System.Drawing.Size(68, 19)
        Me.optList.TabIndex = 1
        Me.optList.TabStop = True
        Me.optList.Text = "20839"
        Me.optList.UseVisualStyleBackColor = False
        '
        'optPhone
        '
        Me.optPhone.AutoSize = True
        Me.optPhone.BackColor = System.Drawing.Color.Transparent
        Me.optPhone.Cursor = System.Windows.Forms.Cursors.Default
        Me.optPhone.ForeColor = System.Drawing.SystemColors.ControlText
        Me.optPhone.Location = New System.Drawing.Point(16, 116)
        Me.optPhone.Margin = New System.Windows.Forms.Padding(4)
        Me.optPhone.Name = "optPhone"
        Me.optPhone.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.optPhone.Size = New System.Drawing.Size(68, 19)
        Me.optPhone.TabIndex = 2
        Me.optPhone.TabStop = True
        Me.optPhone.Text = "20840"
        Me.optPhone.UseVisualStyleBackColor = False
        '
        'txtRow
        '
        Me.txtRow.AcceptsReturn = True
        Me.txtRow.BackColor = System.Drawing.SystemColors.Window
        Me.txtRow.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtRow.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtRow.Location = New System.Drawing.Point(165, 199)
        Me.txtRow.Margin = New System.Windows.Forms.Padding(4)
        Me.txtRow.MaxLength = 0
        Me.txtRow.Name = "txtRow"
        Me.txtRow.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtRow.Size = New System.Drawing.Size(32, 25)
        Me.txtRow.TabIndex = 6
        Me.txtRow.Tag = "Empty_Numeric"
        '
        'txtCol
        '
        Me.txtCol.AcceptsReturn = True
        Me.txtCol.BackColor = System.Drawing.SystemColors.Window
        Me.txtCol.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtCol.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtCol.Location = New System.Drawing.Point(357, 199)
        Me.txtCol.Margin = New System.Windows.Forms.Padding(4)
        Me.txtCol.MaxLength = 0
        Me.txtCol.Name = "txtCol"
        Me.txtCol.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtCol.Size = New System.Drawing.Size(32, 25)
        Me.txtCol.TabIndex = 8
        Me.txtCol.Tag = "Empty_Numeric"
        '
        'chkGrid
        '
        Me.chkGrid.AutoSize = True
        Me.chkGrid.BackColor = System.Drawing.Color.Transparent
        Me.chkGrid.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkGrid.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkGrid.Location = New System.Drawing.Point(260, 268)
        Me.chkGrid.Margin = New System.Windows.Forms.Padding(4)
        Me.chkGrid.Name = "chkGrid"
        Me.chkGrid.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkGrid.Size = New System.Drawing.Size(69, 19)
        Me.chkGrid.TabIndex = 12
        Me.chkGrid.Text = "20814"
        Me.chkGrid.UseVisualStyleBackColor = False
        '
        'chkEmpty
        '
        Me.chkEmpty.AutoSize = True
        Me.chkEmpty.BackColor = System.Drawing.Color.Transparent
        Me.chkEmpty.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkEmpty.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkEmpty.Location = New System.Drawing.Point(15, 240)
        Me.chkEmpty.Margin = New System.Windows.Forms.Padding(4)
        Me.chkEmpty.Name = "chkEmpty"
        Me.chkEmpty.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkEmpty.Size = New System.Drawing.Size(69, 19)
        Me.chkEmpty.TabIndex = 9
        Me.chkEmpty.Text = "20815"
        Me.chkEmpty.UseVisualStyleBackColor = False
        '
        'chkPage
        '
        Me.chkPage.AutoSize = True
        Me.chkPage.BackColor = System.Drawing.Color.Transparent
        Me.chkPage.Cursor = System.Windows.Forms.Cursors.Default
        Me.chkPage.ForeColor = System.Drawing.SystemColors.ControlText
        Me.chkPage.Location = New System.Drawing.Point(15, 268)
        Me.chkPage.Margin = New System.Windows.Forms.Padding(4)
        Me.chkPage.Name = "chkPage"
        Me.chkPage.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.chkPage.Size = New System.Drawing.Size(69, 19)
        Me.chkPage.TabIndex = 11
        Me.chkPage.Text = "20813"
        Me.chkPage.UseVisualStyleBackColor = False
        '
        'tsTabStrip
        '
        Me.tsTabStrip.Controls.Add(Me.TabPage1)
        Me.tsTabStrip.Controls.Add(Me.TabPage2)
        Me.tsTabStrip.Location = New System.Drawing.Point(320, 46)
        Me.tsTabStrip.Margin = New System.Windows.Forms.Padding(4)
        Me.tsTabStrip.Name = "tsTabStrip"
        Me.tsTabStrip.SelectedIndex = 0
        Me.tsTabStrip.Size = New System.Drawing.Size(471, 335)
        Me.tsTabStrip.TabIndex = 38
        '
        'rtxtTmp
        '
        Me.rtxtTmp.Location = New System.Drawing.Point(173, 389)
        Me.rtxtTmp.Margin = New System.Windows.Forms.Padding(4)
        Me.rtxtTmp.Name = "rtxtTmp"
        Me.rtxtTmp.Size = New System.Drawing.Size(75, 38)
        Me.rtxtTmp.TabIndex = 54
        Me.rtxtTmp.Text = ""
        Me.rtxtTmp.Visible = False
        '
        'frmPrint
        '
        Me.AcceptButton = Me.cmdOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.CancelButton = Me.cmdCancel
        Me.ClientSize = New System.Drawing.Size(807, 449)
        Me.Controls.Add(Me.cmdEditModule)
        Me.Controls.Add(Me.gbCopies)
        Me.Controls.Add(Me.rtxtTmp)
        Me.Controls.Add(Me.fraRange)
        Me.Controls.Add(Me.cmdPreView)
        Me.Controls.Add(Me.Frame2)
        Me.Controls.Add(Me.cmdCancel)
        Me.Controls.Add(Me.cmdOK)
        Me.Controls.Add(Me.fraOption)
        Me.Controls.Add(Me.tsTabStrip)
        Me.Controls.Add(Me.lblTip)
        Me.Controls.Add(Me.lblRecentBook)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Location = New System.Drawing.Point(3, 22)
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPrint"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "20800"
        Me.fraRange.ResumeLayout(False)
        Me.fraRange.PerformLayout()
        Me.Frame2.ResumeLayout(False)
        Me.Frame2.PerformLayout()
        Me.fraOption.ResumeLayout(False)
        CType(Me.Label1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imgDemo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._imgDemo_1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me._imgDemo_2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbCopies.ResumeLayout(False)
        Me.gbCopies.PerformLayout()
        CType(Me.txtCopies, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        CType(Me.txtStart, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Image1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.tsTabStrip.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
#End Region 
End Class
End Namespace
