<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits System.Windows.Forms.Form

    'Form 重写 Dispose，以清理组件列表。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Windows 窗体设计器所必需的
    Private components As System.ComponentModel.IContainer

    '注意: 以下过程是 Windows 窗体设计器所必需的
    '可以使用 Windows 窗体设计器修改它。  
    '不要使用代码编辑器修改它。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainForm))
        Me.FirmwareDialog = New System.Windows.Forms.OpenFileDialog()
        Me.ComPort = New System.IO.Ports.SerialPort(Me.components)
        Me.FilePathBox = New System.Windows.Forms.TextBox()
        Me.StatusBar = New System.Windows.Forms.StatusStrip()
        Me.TimeLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.PortStatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.StatusLabel = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ClockTimer = New System.Windows.Forms.Timer(Me.components)
        Me.PortSelector = New System.Windows.Forms.ComboBox()
        Me.LogBox = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.SendMmButton = New System.Windows.Forms.Button()
        Me.EnterButton = New System.Windows.Forms.Button()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.FlashButton = New System.Windows.Forms.Button()
        Me.BrowseButton = New System.Windows.Forms.Button()
        Me.EnterTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.MmTimer = New System.Windows.Forms.Timer(Me.components)
        Me.TimeoutTimer = New System.Windows.Forms.Timer(Me.components)
        Me.SendProgress = New System.Windows.Forms.ProgressBar()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.StatusBar.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FirmwareDialog
        '
        Me.FirmwareDialog.Filter = "二进制文件(*.bin)|*.bin"
        Me.FirmwareDialog.Title = "打开"
        '
        'ComPort
        '
        Me.ComPort.BaudRate = 115200
        '
        'FilePathBox
        '
        Me.FilePathBox.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.FilePathBox.Location = New System.Drawing.Point(14, 12)
        Me.FilePathBox.Name = "FilePathBox"
        Me.FilePathBox.ReadOnly = True
        Me.FilePathBox.Size = New System.Drawing.Size(247, 21)
        Me.FilePathBox.TabIndex = 2
        '
        'StatusBar
        '
        Me.StatusBar.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TimeLabel, Me.PortStatusLabel, Me.StatusLabel})
        Me.StatusBar.Location = New System.Drawing.Point(0, 174)
        Me.StatusBar.Name = "StatusBar"
        Me.StatusBar.Size = New System.Drawing.Size(495, 22)
        Me.StatusBar.SizingGrip = False
        Me.StatusBar.Stretch = False
        Me.StatusBar.TabIndex = 5
        '
        'TimeLabel
        '
        Me.TimeLabel.AutoSize = False
        Me.TimeLabel.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.TimeLabel.Name = "TimeLabel"
        Me.TimeLabel.Size = New System.Drawing.Size(185, 17)
        Me.TimeLabel.Text = "当前时间："
        Me.TimeLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'PortStatusLabel
        '
        Me.PortStatusLabel.AutoSize = False
        Me.PortStatusLabel.BorderSides = System.Windows.Forms.ToolStripStatusLabelBorderSides.Right
        Me.PortStatusLabel.Name = "PortStatusLabel"
        Me.PortStatusLabel.Size = New System.Drawing.Size(160, 17)
        Me.PortStatusLabel.Text = "端口状态：端口未打开"
        Me.PortStatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'StatusLabel
        '
        Me.StatusLabel.AutoSize = False
        Me.StatusLabel.Name = "StatusLabel"
        Me.StatusLabel.Size = New System.Drawing.Size(147, 17)
        Me.StatusLabel.Text = "状态：无操作"
        Me.StatusLabel.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ClockTimer
        '
        Me.ClockTimer.Enabled = True
        Me.ClockTimer.Interval = 1000
        '
        'PortSelector
        '
        Me.PortSelector.Cursor = System.Windows.Forms.Cursors.Default
        Me.PortSelector.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PortSelector.FormattingEnabled = True
        Me.PortSelector.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.PortSelector.Location = New System.Drawing.Point(342, 45)
        Me.PortSelector.MaxDropDownItems = 5
        Me.PortSelector.Name = "PortSelector"
        Me.PortSelector.Size = New System.Drawing.Size(67, 20)
        Me.PortSelector.TabIndex = 6
        '
        'LogBox
        '
        Me.LogBox.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.LogBox.Location = New System.Drawing.Point(14, 84)
        Me.LogBox.Multiline = True
        Me.LogBox.Name = "LogBox"
        Me.LogBox.ReadOnly = True
        Me.LogBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.LogBox.ShortcutsEnabled = False
        Me.LogBox.Size = New System.Drawing.Size(469, 57)
        Me.LogBox.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 69)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(53, 12)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "数据反馈"
        '
        'SendMmButton
        '
        Me.SendMmButton.Image = My.Resources.Resources.btpic
        Me.SendMmButton.Location = New System.Drawing.Point(416, 9)
        Me.SendMmButton.Name = "SendMmButton"
        Me.SendMmButton.Size = New System.Drawing.Size(67, 24)
        Me.SendMmButton.TabIndex = 13
        Me.SendMmButton.Text = "发送mm"
        Me.SendMmButton.UseVisualStyleBackColor = True
        '
        'EnterButton
        '
        Me.EnterButton.Image = My.Resources.Resources.btpic
        Me.EnterButton.Location = New System.Drawing.Point(342, 9)
        Me.EnterButton.Name = "EnterButton"
        Me.EnterButton.Size = New System.Drawing.Size(67, 24)
        Me.EnterButton.TabIndex = 12
        Me.EnterButton.Text = "发送enter"
        Me.EnterButton.UseVisualStyleBackColor = True
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Control
        Me.PictureBox1.ErrorImage = CType(resources.GetObject("PictureBox1.ErrorImage"), System.Drawing.Image)
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.InitialImage = CType(resources.GetObject("PictureBox1.InitialImage"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(14, 44)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(265, 22)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 11
        Me.PictureBox1.TabStop = False
        '
        'FlashButton
        '
        Me.FlashButton.Image = My.Resources.Resources.btpic
        Me.FlashButton.Location = New System.Drawing.Point(416, 42)
        Me.FlashButton.Name = "FlashButton"
        Me.FlashButton.Size = New System.Drawing.Size(67, 24)
        Me.FlashButton.TabIndex = 8
        Me.FlashButton.Text = "刷入文件"
        Me.FlashButton.UseVisualStyleBackColor = True
        '
        'BrowseButton
        '
        Me.BrowseButton.Image = My.Resources.Resources.btpic
        Me.BrowseButton.Location = New System.Drawing.Point(268, 9)
        Me.BrowseButton.Name = "BrowseButton"
        Me.BrowseButton.Size = New System.Drawing.Size(67, 24)
        Me.BrowseButton.TabIndex = 3
        Me.BrowseButton.Text = "浏览文件"
        Me.BrowseButton.UseVisualStyleBackColor = True
        '
        'EnterTimer
        '
        Me.EnterTimer.Interval = 10
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(286, 50)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(53, 12)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "选择端口"
        '
        'MmTimer
        '
        Me.MmTimer.Interval = 1000
        '
        'TimeoutTimer
        '
        Me.TimeoutTimer.Interval = 50000
        '
        'SendProgress
        '
        Me.SendProgress.Location = New System.Drawing.Point(71, 147)
        Me.SendProgress.Name = "SendProgress"
        Me.SendProgress.Size = New System.Drawing.Size(412, 21)
        Me.SendProgress.TabIndex = 15
        Me.SendProgress.Value = 100
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(12, 152)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(53, 12)
        Me.Label3.TabIndex = 16
        Me.Label3.Text = "发送进度"
        '
        'MainForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(495, 196)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.SendProgress)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.SendMmButton)
        Me.Controls.Add(Me.EnterButton)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.LogBox)
        Me.Controls.Add(Me.FlashButton)
        Me.Controls.Add(Me.PortSelector)
        Me.Controls.Add(Me.StatusBar)
        Me.Controls.Add(Me.BrowseButton)
        Me.Controls.Add(Me.FilePathBox)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Name = "MainForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "AVL1118升级程序"
        Me.StatusBar.ResumeLayout(False)
        Me.StatusBar.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FirmwareDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents ComPort As System.IO.Ports.SerialPort
    Friend WithEvents FilePathBox As System.Windows.Forms.TextBox
    Friend WithEvents BrowseButton As System.Windows.Forms.Button
    Friend WithEvents StatusBar As System.Windows.Forms.StatusStrip
    Friend WithEvents TimeLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ClockTimer As System.Windows.Forms.Timer
    Friend WithEvents PortStatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PortSelector As System.Windows.Forms.ComboBox
    Friend WithEvents FlashButton As System.Windows.Forms.Button
    Friend WithEvents LogBox As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents StatusLabel As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents EnterButton As System.Windows.Forms.Button
    Friend WithEvents SendMmButton As System.Windows.Forms.Button
    Friend WithEvents EnterTimer As System.Windows.Forms.Timer
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents MmTimer As System.Windows.Forms.Timer
    Friend WithEvents TimeoutTimer As System.Windows.Forms.Timer
    Friend WithEvents SendProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents Label3 As System.Windows.Forms.Label

End Class
