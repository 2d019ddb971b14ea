Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Form1))
        Me.SerialPort1 = New System.IO.Ports.SerialPort(Me.components)
        Me.ChangeComPort_Button = New System.Windows.Forms.Button()
        Me.ClosePort_Button = New System.Windows.Forms.Button()
        Me.RS232Sent_TextBox = New System.Windows.Forms.TextBox()
        Me.Timer2 = New System.Windows.Forms.Timer(Me.components)
        Me.Connect_Button = New System.Windows.Forms.Button()
        Me.ListBox1 = New System.Windows.Forms.ListBox()
        Me.SearchComsTimer = New System.Windows.Forms.Timer(Me.components)
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label_UsedPort = New System.Windows.Forms.Label()
        Me.TextBox_Info = New System.Windows.Forms.TextBox()
        Me.SendInitSeqTimer = New System.Windows.Forms.Timer(Me.components)
        Me.BootInfo_Label = New System.Windows.Forms.Label()
        Me.FlashInfo_Label = New System.Windows.Forms.Label()
        Me.TimeOut_Timer = New System.Windows.Forms.Timer(Me.components)
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Click_Timer = New System.Windows.Forms.Timer(Me.components)
        Me.Status_Label = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.Abort_Button = New System.Windows.Forms.Button()
        Me.ECUProgram_Button = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Boot_UUID_Label = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Alive_Label = New System.Windows.Forms.Label()
        Me.File_ID_Label = New System.Windows.Forms.Label()
        Me.EchoErrCnt_Label = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.File_CRC_Label = New System.Windows.Forms.Label()
        Me.Boot_Info_Label = New System.Windows.Forms.Label()
        Me.File_Version_Label = New System.Windows.Forms.Label()
        Me.Flash_Info_Label = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Boot_CRC_Label = New System.Windows.Forms.Label()
        Me.File_Info_Label = New System.Windows.Forms.Label()
        Me.Flash_Version_Label = New System.Windows.Forms.Label()
        Me.Flash_Valid_Label = New System.Windows.Forms.Label()
        Me.Boot_Version_Label = New System.Windows.Forms.Label()
        Me.Boot_Valid_Label = New System.Windows.Forms.Label()
        Me.Flash_CRC_Label = New System.Windows.Forms.Label()
        Me.Flash_ID_Label = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Boot_ID_Label = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Percent_Label = New System.Windows.Forms.Label()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.FileFound_Label = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.LockUp_Timer = New System.Windows.Forms.Timer(Me.components)
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.StartupRS232Timer = New System.Windows.Forms.Timer(Me.components)
        Me.RS232Timer = New System.Windows.Forms.Timer(Me.components)
        Me.GeneralTimer = New System.Windows.Forms.Timer(Me.components)
        Me.AutoRestoreStats = New System.Windows.Forms.CheckBox()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.GeneralTimer2 = New System.Windows.Forms.Timer(Me.components)
        Me.AutoRestoreLimits = New System.Windows.Forms.CheckBox()
        Me.LoadFile2Box = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.CodeBox = New System.Windows.Forms.TextBox()
        Me.ControlFile = New System.Windows.Forms.Label()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.SaveBasicPump = New System.Windows.Forms.CheckBox()
        Me.DoDelayTimer = New System.Windows.Forms.Timer(Me.components)
        Me.ReadLineTimer = New System.Windows.Forms.Timer(Me.components)
        Me.EmailAdress = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.AutoRestart = New System.Windows.Forms.CheckBox()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SerialPort1
        '
        Me.SerialPort1.BaudRate = 57600
        Me.SerialPort1.WriteBufferSize = 4096
        '
        'ChangeComPort_Button
        '
        Me.ChangeComPort_Button.Location = New System.Drawing.Point(1045, 995)
        Me.ChangeComPort_Button.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.ChangeComPort_Button.Name = "ChangeComPort_Button"
        Me.ChangeComPort_Button.Size = New System.Drawing.Size(194, 52)
        Me.ChangeComPort_Button.TabIndex = 1
        Me.ChangeComPort_Button.Text = "Change COM port"
        Me.ChangeComPort_Button.UseVisualStyleBackColor = True
        '
        'ClosePort_Button
        '
        Me.ClosePort_Button.Location = New System.Drawing.Point(823, 519)
        Me.ClosePort_Button.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.ClosePort_Button.Name = "ClosePort_Button"
        Me.ClosePort_Button.Size = New System.Drawing.Size(215, 59)
        Me.ClosePort_Button.TabIndex = 6
        Me.ClosePort_Button.Text = "Close Com Port"
        Me.ClosePort_Button.UseVisualStyleBackColor = True
        '
        'RS232Sent_TextBox
        '
        Me.RS232Sent_TextBox.Location = New System.Drawing.Point(1076, 17)
        Me.RS232Sent_TextBox.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.RS232Sent_TextBox.Multiline = True
        Me.RS232Sent_TextBox.Name = "RS232Sent_TextBox"
        Me.RS232Sent_TextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.RS232Sent_TextBox.Size = New System.Drawing.Size(488, 552)
        Me.RS232Sent_TextBox.TabIndex = 13
        Me.RS232Sent_TextBox.Text = "Send"
        '
        'Timer2
        '
        Me.Timer2.Interval = 500
        '
        'Connect_Button
        '
        Me.Connect_Button.Location = New System.Drawing.Point(821, 294)
        Me.Connect_Button.Margin = New System.Windows.Forms.Padding(4)
        Me.Connect_Button.Name = "Connect_Button"
        Me.Connect_Button.Size = New System.Drawing.Size(216, 59)
        Me.Connect_Button.TabIndex = 23
        Me.Connect_Button.Text = "(Re-) Connect Device"
        Me.Connect_Button.UseVisualStyleBackColor = True
        '
        'ListBox1
        '
        Me.ListBox1.FormattingEnabled = True
        Me.ListBox1.ItemHeight = 24
        Me.ListBox1.Location = New System.Drawing.Point(50, 116)
        Me.ListBox1.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.ListBox1.Name = "ListBox1"
        Me.ListBox1.Size = New System.Drawing.Size(147, 124)
        Me.ListBox1.TabIndex = 24
        '
        'SearchComsTimer
        '
        Me.SearchComsTimer.Enabled = True
        Me.SearchComsTimer.Interval = 2000
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(44, 85)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(185, 25)
        Me.Label3.TabIndex = 25
        Me.Label3.Text = "ComPorts availiable"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(211, 192)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(104, 32)
        Me.Label4.TabIndex = 26
        Me.Label4.Text = "Status:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(44, 249)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(104, 25)
        Me.Label5.TabIndex = 28
        Me.Label5.Text = "Used Port:"
        '
        'Label_UsedPort
        '
        Me.Label_UsedPort.AutoSize = True
        Me.Label_UsedPort.Location = New System.Drawing.Point(143, 249)
        Me.Label_UsedPort.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label_UsedPort.Name = "Label_UsedPort"
        Me.Label_UsedPort.Size = New System.Drawing.Size(33, 25)
        Me.Label_UsedPort.TabIndex = 29
        Me.Label_UsedPort.Text = "---"
        '
        'TextBox_Info
        '
        Me.TextBox_Info.Font = New System.Drawing.Font("Courier New", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBox_Info.Location = New System.Drawing.Point(9, 589)
        Me.TextBox_Info.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.TextBox_Info.Multiline = True
        Me.TextBox_Info.Name = "TextBox_Info"
        Me.TextBox_Info.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TextBox_Info.Size = New System.Drawing.Size(1333, 262)
        Me.TextBox_Info.TabIndex = 30
        Me.TextBox_Info.Text = "Info"
        '
        'BootInfo_Label
        '
        Me.BootInfo_Label.AutoSize = True
        Me.BootInfo_Label.Location = New System.Drawing.Point(46, 519)
        Me.BootInfo_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.BootInfo_Label.Name = "BootInfo_Label"
        Me.BootInfo_Label.Size = New System.Drawing.Size(84, 25)
        Me.BootInfo_Label.TabIndex = 33
        Me.BootInfo_Label.Text = "BootInfo"
        '
        'FlashInfo_Label
        '
        Me.FlashInfo_Label.AutoSize = True
        Me.FlashInfo_Label.Location = New System.Drawing.Point(46, 545)
        Me.FlashInfo_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.FlashInfo_Label.Name = "FlashInfo_Label"
        Me.FlashInfo_Label.Size = New System.Drawing.Size(92, 25)
        Me.FlashInfo_Label.TabIndex = 34
        Me.FlashInfo_Label.Text = "FlashInfo"
        '
        'TimeOut_Timer
        '
        Me.TimeOut_Timer.Enabled = True
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Location = New System.Drawing.Point(62, 353)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(50, 25)
        Me.Label8.TabIndex = 35
        Me.Label8.Text = "Info:"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(62, 377)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(85, 25)
        Me.Label9.TabIndex = 36
        Me.Label9.Text = "Version:"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Location = New System.Drawing.Point(62, 425)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(55, 25)
        Me.Label10.TabIndex = 37
        Me.Label10.Text = "CRC"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Location = New System.Drawing.Point(62, 401)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(37, 25)
        Me.Label11.TabIndex = 38
        Me.Label11.Text = "ID:"
        '
        'Click_Timer
        '
        Me.Click_Timer.Enabled = True
        Me.Click_Timer.Interval = 1000
        '
        'Status_Label
        '
        Me.Status_Label.AutoSize = True
        Me.Status_Label.Font = New System.Drawing.Font("Calibri", 15.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Status_Label.ForeColor = System.Drawing.SystemColors.MenuHighlight
        Me.Status_Label.Location = New System.Drawing.Point(326, 185)
        Me.Status_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Status_Label.Name = "Status_Label"
        Me.Status_Label.Size = New System.Drawing.Size(102, 45)
        Me.Status_Label.TabIndex = 40
        Me.Status_Label.Text = "-- -- --"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(218, 236)
        Me.ProgressBar1.Margin = New System.Windows.Forms.Padding(6)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(660, 37)
        Me.ProgressBar1.Step = 5
        Me.ProgressBar1.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar1.TabIndex = 43
        Me.ProgressBar1.Value = 50
        Me.ProgressBar1.Visible = False
        '
        'Abort_Button
        '
        Me.Abort_Button.Location = New System.Drawing.Point(821, 447)
        Me.Abort_Button.Margin = New System.Windows.Forms.Padding(6)
        Me.Abort_Button.Name = "Abort_Button"
        Me.Abort_Button.Size = New System.Drawing.Size(215, 61)
        Me.Abort_Button.TabIndex = 45
        Me.Abort_Button.Text = "Abort"
        Me.Abort_Button.UseVisualStyleBackColor = True
        '
        'ECUProgram_Button
        '
        Me.ECUProgram_Button.Enabled = False
        Me.ECUProgram_Button.Location = New System.Drawing.Point(823, 367)
        Me.ECUProgram_Button.Margin = New System.Windows.Forms.Padding(4)
        Me.ECUProgram_Button.Name = "ECUProgram_Button"
        Me.ECUProgram_Button.Size = New System.Drawing.Size(215, 59)
        Me.ECUProgram_Button.TabIndex = 46
        Me.ECUProgram_Button.Text = "Program Device"
        Me.ECUProgram_Button.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Boot_UUID_Label)
        Me.GroupBox1.Controls.Add(Me.Label13)
        Me.GroupBox1.Controls.Add(Me.Alive_Label)
        Me.GroupBox1.Controls.Add(Me.File_ID_Label)
        Me.GroupBox1.Controls.Add(Me.EchoErrCnt_Label)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.File_CRC_Label)
        Me.GroupBox1.Controls.Add(Me.Boot_Info_Label)
        Me.GroupBox1.Controls.Add(Me.File_Version_Label)
        Me.GroupBox1.Controls.Add(Me.Flash_Info_Label)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Boot_CRC_Label)
        Me.GroupBox1.Controls.Add(Me.File_Info_Label)
        Me.GroupBox1.Controls.Add(Me.Flash_Version_Label)
        Me.GroupBox1.Controls.Add(Me.Flash_Valid_Label)
        Me.GroupBox1.Controls.Add(Me.Boot_Version_Label)
        Me.GroupBox1.Controls.Add(Me.Boot_Valid_Label)
        Me.GroupBox1.Controls.Add(Me.Flash_CRC_Label)
        Me.GroupBox1.Controls.Add(Me.Flash_ID_Label)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Boot_ID_Label)
        Me.GroupBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(20, 282)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(6)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(6)
        Me.GroupBox1.Size = New System.Drawing.Size(792, 231)
        Me.GroupBox1.TabIndex = 47
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Info"
        '
        'Boot_UUID_Label
        '
        Me.Boot_UUID_Label.AutoSize = True
        Me.Boot_UUID_Label.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Boot_UUID_Label.Location = New System.Drawing.Point(125, 192)
        Me.Boot_UUID_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Boot_UUID_Label.Name = "Boot_UUID_Label"
        Me.Boot_UUID_Label.Size = New System.Drawing.Size(43, 21)
        Me.Boot_UUID_Label.TabIndex = 80
        Me.Boot_UUID_Label.Text = "---"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.142858!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label13.Location = New System.Drawing.Point(40, 192)
        Me.Label13.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(59, 25)
        Me.Label13.TabIndex = 80
        Me.Label13.Text = "UUID"
        '
        'Alive_Label
        '
        Me.Alive_Label.AutoSize = True
        Me.Alive_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Alive_Label.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Alive_Label.Location = New System.Drawing.Point(22, 31)
        Me.Alive_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Alive_Label.Name = "Alive_Label"
        Me.Alive_Label.Size = New System.Drawing.Size(22, 29)
        Me.Alive_Label.TabIndex = 49
        Me.Alive_Label.Text = "-"
        '
        'File_ID_Label
        '
        Me.File_ID_Label.AutoSize = True
        Me.File_ID_Label.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.File_ID_Label.Location = New System.Drawing.Point(534, 118)
        Me.File_ID_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.File_ID_Label.Name = "File_ID_Label"
        Me.File_ID_Label.Size = New System.Drawing.Size(43, 21)
        Me.File_ID_Label.TabIndex = 68
        Me.File_ID_Label.Text = "ID:"
        '
        'EchoErrCnt_Label
        '
        Me.EchoErrCnt_Label.AutoSize = True
        Me.EchoErrCnt_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.EchoErrCnt_Label.Location = New System.Drawing.Point(55, 33)
        Me.EchoErrCnt_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.EchoErrCnt_Label.Name = "EchoErrCnt_Label"
        Me.EchoErrCnt_Label.Size = New System.Drawing.Size(42, 29)
        Me.EchoErrCnt_Label.TabIndex = 67
        Me.EchoErrCnt_Label.Text = "-0-"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label7.Location = New System.Drawing.Point(328, 31)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(78, 29)
        Me.Label7.TabIndex = 53
        Me.Label7.Text = "Flash:"
        '
        'File_CRC_Label
        '
        Me.File_CRC_Label.AutoSize = True
        Me.File_CRC_Label.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.File_CRC_Label.Location = New System.Drawing.Point(534, 142)
        Me.File_CRC_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.File_CRC_Label.Name = "File_CRC_Label"
        Me.File_CRC_Label.Size = New System.Drawing.Size(43, 21)
        Me.File_CRC_Label.TabIndex = 67
        Me.File_CRC_Label.Text = "CRC"
        '
        'Boot_Info_Label
        '
        Me.Boot_Info_Label.AutoSize = True
        Me.Boot_Info_Label.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Boot_Info_Label.Location = New System.Drawing.Point(127, 70)
        Me.Boot_Info_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Boot_Info_Label.Name = "Boot_Info_Label"
        Me.Boot_Info_Label.Size = New System.Drawing.Size(65, 21)
        Me.Boot_Info_Label.TabIndex = 54
        Me.Boot_Info_Label.Text = "Info:"
        '
        'File_Version_Label
        '
        Me.File_Version_Label.AutoSize = True
        Me.File_Version_Label.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.File_Version_Label.Location = New System.Drawing.Point(534, 94)
        Me.File_Version_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.File_Version_Label.Name = "File_Version_Label"
        Me.File_Version_Label.Size = New System.Drawing.Size(98, 21)
        Me.File_Version_Label.TabIndex = 66
        Me.File_Version_Label.Text = "Version:"
        '
        'Flash_Info_Label
        '
        Me.Flash_Info_Label.AutoSize = True
        Me.Flash_Info_Label.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Flash_Info_Label.Location = New System.Drawing.Point(332, 70)
        Me.Flash_Info_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Flash_Info_Label.Name = "Flash_Info_Label"
        Me.Flash_Info_Label.Size = New System.Drawing.Size(65, 21)
        Me.Flash_Info_Label.TabIndex = 55
        Me.Flash_Info_Label.Text = "Info:"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label14.Location = New System.Drawing.Point(530, 31)
        Me.Label14.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(60, 29)
        Me.Label14.TabIndex = 64
        Me.Label14.Text = "File:"
        '
        'Boot_CRC_Label
        '
        Me.Boot_CRC_Label.AutoSize = True
        Me.Boot_CRC_Label.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Boot_CRC_Label.Location = New System.Drawing.Point(127, 144)
        Me.Boot_CRC_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Boot_CRC_Label.Name = "Boot_CRC_Label"
        Me.Boot_CRC_Label.Size = New System.Drawing.Size(43, 21)
        Me.Boot_CRC_Label.TabIndex = 58
        Me.Boot_CRC_Label.Text = "CRC"
        '
        'File_Info_Label
        '
        Me.File_Info_Label.AutoSize = True
        Me.File_Info_Label.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.File_Info_Label.Location = New System.Drawing.Point(534, 70)
        Me.File_Info_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.File_Info_Label.Name = "File_Info_Label"
        Me.File_Info_Label.Size = New System.Drawing.Size(65, 21)
        Me.File_Info_Label.TabIndex = 65
        Me.File_Info_Label.Text = "Info:"
        '
        'Flash_Version_Label
        '
        Me.Flash_Version_Label.AutoSize = True
        Me.Flash_Version_Label.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Flash_Version_Label.Location = New System.Drawing.Point(332, 94)
        Me.Flash_Version_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Flash_Version_Label.Name = "Flash_Version_Label"
        Me.Flash_Version_Label.Size = New System.Drawing.Size(98, 21)
        Me.Flash_Version_Label.TabIndex = 56
        Me.Flash_Version_Label.Text = "Version:"
        '
        'Flash_Valid_Label
        '
        Me.Flash_Valid_Label.AutoSize = True
        Me.Flash_Valid_Label.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Flash_Valid_Label.Location = New System.Drawing.Point(332, 166)
        Me.Flash_Valid_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Flash_Valid_Label.Name = "Flash_Valid_Label"
        Me.Flash_Valid_Label.Size = New System.Drawing.Size(21, 21)
        Me.Flash_Valid_Label.TabIndex = 62
        Me.Flash_Valid_Label.Text = "-"
        '
        'Boot_Version_Label
        '
        Me.Boot_Version_Label.AutoSize = True
        Me.Boot_Version_Label.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Boot_Version_Label.Location = New System.Drawing.Point(127, 96)
        Me.Boot_Version_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Boot_Version_Label.Name = "Boot_Version_Label"
        Me.Boot_Version_Label.Size = New System.Drawing.Size(98, 21)
        Me.Boot_Version_Label.TabIndex = 57
        Me.Boot_Version_Label.Text = "Version:"
        '
        'Boot_Valid_Label
        '
        Me.Boot_Valid_Label.AutoSize = True
        Me.Boot_Valid_Label.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Boot_Valid_Label.Location = New System.Drawing.Point(127, 166)
        Me.Boot_Valid_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Boot_Valid_Label.Name = "Boot_Valid_Label"
        Me.Boot_Valid_Label.Size = New System.Drawing.Size(21, 21)
        Me.Boot_Valid_Label.TabIndex = 63
        Me.Boot_Valid_Label.Text = "-"
        '
        'Flash_CRC_Label
        '
        Me.Flash_CRC_Label.AutoSize = True
        Me.Flash_CRC_Label.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Flash_CRC_Label.Location = New System.Drawing.Point(332, 142)
        Me.Flash_CRC_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Flash_CRC_Label.Name = "Flash_CRC_Label"
        Me.Flash_CRC_Label.Size = New System.Drawing.Size(43, 21)
        Me.Flash_CRC_Label.TabIndex = 59
        Me.Flash_CRC_Label.Text = "CRC"
        '
        'Flash_ID_Label
        '
        Me.Flash_ID_Label.AutoSize = True
        Me.Flash_ID_Label.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Flash_ID_Label.Location = New System.Drawing.Point(332, 118)
        Me.Flash_ID_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Flash_ID_Label.Name = "Flash_ID_Label"
        Me.Flash_ID_Label.Size = New System.Drawing.Size(43, 21)
        Me.Flash_ID_Label.TabIndex = 61
        Me.Flash_ID_Label.Text = "ID:"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label6.Location = New System.Drawing.Point(127, 31)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(69, 29)
        Me.Label6.TabIndex = 52
        Me.Label6.Text = "Boot:"
        '
        'Boot_ID_Label
        '
        Me.Boot_ID_Label.AutoSize = True
        Me.Boot_ID_Label.Font = New System.Drawing.Font("Courier New", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Boot_ID_Label.Location = New System.Drawing.Point(127, 120)
        Me.Boot_ID_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Boot_ID_Label.Name = "Boot_ID_Label"
        Me.Boot_ID_Label.Size = New System.Drawing.Size(43, 21)
        Me.Boot_ID_Label.TabIndex = 60
        Me.Boot_ID_Label.Text = "ID:"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(62, 449)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(52, 25)
        Me.Label12.TabIndex = 48
        Me.Label12.Text = "valid"
        '
        'Percent_Label
        '
        Me.Percent_Label.AutoSize = True
        Me.Percent_Label.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Percent_Label.Location = New System.Drawing.Point(887, 233)
        Me.Percent_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Percent_Label.Name = "Percent_Label"
        Me.Percent_Label.Size = New System.Drawing.Size(85, 39)
        Me.Percent_Label.TabIndex = 49
        Me.Percent_Label.Text = "50%"
        Me.Percent_Label.Visible = False
        '
        'CheckBox1
        '
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Checked = True
        Me.CheckBox1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBox1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.142858!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CheckBox1.Location = New System.Drawing.Point(350, 18)
        Me.CheckBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(179, 29)
        Me.CheckBox1.TabIndex = 50
        Me.CheckBox1.Text = "AutoFileSelect"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = My.Resources.Resources.Intersection
        Me.PictureBox2.Location = New System.Drawing.Point(568, 183)
        Me.PictureBox2.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(88, 79)
        Me.PictureBox2.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox2.TabIndex = 51
        Me.PictureBox2.TabStop = False
        Me.PictureBox2.Visible = False
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(554, 65)
        Me.PictureBox1.Margin = New System.Windows.Forms.Padding(4)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(347, 118)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PictureBox1.TabIndex = 42
        Me.PictureBox1.TabStop = False
        '
        'FileFound_Label
        '
        Me.FileFound_Label.AutoSize = True
        Me.FileFound_Label.Location = New System.Drawing.Point(385, 55)
        Me.FileFound_Label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.FileFound_Label.Name = "FileFound_Label"
        Me.FileFound_Label.Size = New System.Drawing.Size(19, 25)
        Me.FileFound_Label.TabIndex = 52
        Me.FileFound_Label.Text = "-"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(1320, 908)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(231, 70)
        Me.Button1.TabIndex = 53
        Me.Button1.Text = "Transfer BinFile to Web"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(908, 65)
        Me.Button2.Margin = New System.Windows.Forms.Padding(4)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(147, 118)
        Me.Button2.TabIndex = 54
        Me.Button2.Text = "-"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(447, 65)
        Me.Button3.Margin = New System.Windows.Forms.Padding(4)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(99, 118)
        Me.Button3.TabIndex = 55
        Me.Button3.Text = "-"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'LockUp_Timer
        '
        Me.LockUp_Timer.Enabled = True
        Me.LockUp_Timer.Interval = 4000
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(20, 990)
        Me.Button4.Margin = New System.Windows.Forms.Padding(4)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(237, 59)
        Me.Button4.TabIndex = 56
        Me.Button4.Text = "Transfer FlashLoader 2 Network"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(9, 914)
        Me.Button5.Margin = New System.Windows.Forms.Padding(4)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(129, 61)
        Me.Button5.TabIndex = 57
        Me.Button5.Text = "ECU2File"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'StartupRS232Timer
        '
        Me.StartupRS232Timer.Enabled = True
        Me.StartupRS232Timer.Interval = 1000
        '
        'RS232Timer
        '
        Me.RS232Timer.Enabled = True
        Me.RS232Timer.Interval = 1000
        '
        'GeneralTimer
        '
        Me.GeneralTimer.Enabled = True
        Me.GeneralTimer.Interval = 20000
        '
        'AutoRestoreStats
        '
        Me.AutoRestoreStats.AutoSize = True
        Me.AutoRestoreStats.Checked = True
        Me.AutoRestoreStats.CheckState = System.Windows.Forms.CheckState.Checked
        Me.AutoRestoreStats.Location = New System.Drawing.Point(50, 20)
        Me.AutoRestoreStats.Margin = New System.Windows.Forms.Padding(4)
        Me.AutoRestoreStats.Name = "AutoRestoreStats"
        Me.AutoRestoreStats.Size = New System.Drawing.Size(229, 29)
        Me.AutoRestoreStats.TabIndex = 58
        Me.AutoRestoreStats.Text = "AutoRestore Statistics"
        Me.AutoRestoreStats.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(154, 916)
        Me.Button6.Margin = New System.Windows.Forms.Padding(4)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(161, 61)
        Me.Button6.TabIndex = 59
        Me.Button6.Text = "WriteFile2ECU"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'GeneralTimer2
        '
        Me.GeneralTimer2.Enabled = True
        Me.GeneralTimer2.Interval = 20000
        '
        'AutoRestoreLimits
        '
        Me.AutoRestoreLimits.AutoSize = True
        Me.AutoRestoreLimits.Location = New System.Drawing.Point(50, 52)
        Me.AutoRestoreLimits.Margin = New System.Windows.Forms.Padding(4)
        Me.AutoRestoreLimits.Name = "AutoRestoreLimits"
        Me.AutoRestoreLimits.Size = New System.Drawing.Size(201, 29)
        Me.AutoRestoreLimits.TabIndex = 60
        Me.AutoRestoreLimits.Text = "AutoRestore Limits"
        Me.AutoRestoreLimits.UseVisualStyleBackColor = True
        '
        'LoadFile2Box
        '
        Me.LoadFile2Box.Location = New System.Drawing.Point(332, 916)
        Me.LoadFile2Box.Margin = New System.Windows.Forms.Padding(4)
        Me.LoadFile2Box.Name = "LoadFile2Box"
        Me.LoadFile2Box.Size = New System.Drawing.Size(183, 61)
        Me.LoadFile2Box.TabIndex = 61
        Me.LoadFile2Box.Text = "LoadBackup2Box"
        Me.LoadFile2Box.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(523, 916)
        Me.Button7.Margin = New System.Windows.Forms.Padding(4)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(176, 61)
        Me.Button7.TabIndex = 62
        Me.Button7.Text = "SaveTextBox"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'CodeBox
        '
        Me.CodeBox.Enabled = False
        Me.CodeBox.Location = New System.Drawing.Point(568, 17)
        Me.CodeBox.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.CodeBox.Name = "CodeBox"
        Me.CodeBox.Size = New System.Drawing.Size(307, 29)
        Me.CodeBox.TabIndex = 64
        '
        'ControlFile
        '
        Me.ControlFile.AutoSize = True
        Me.ControlFile.Location = New System.Drawing.Point(902, 18)
        Me.ControlFile.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ControlFile.Name = "ControlFile"
        Me.ControlFile.Size = New System.Drawing.Size(19, 25)
        Me.ControlFile.TabIndex = 65
        Me.ControlFile.Text = "-"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(862, 919)
        Me.Button8.Margin = New System.Windows.Forms.Padding(4)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(87, 59)
        Me.Button8.TabIndex = 66
        Me.Button8.Text = "Upload"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'SaveBasicPump
        '
        Me.SaveBasicPump.AutoSize = True
        Me.SaveBasicPump.Checked = True
        Me.SaveBasicPump.CheckState = System.Windows.Forms.CheckState.Checked
        Me.SaveBasicPump.Location = New System.Drawing.Point(1353, 589)
        Me.SaveBasicPump.Margin = New System.Windows.Forms.Padding(4)
        Me.SaveBasicPump.Name = "SaveBasicPump"
        Me.SaveBasicPump.Size = New System.Drawing.Size(194, 29)
        Me.SaveBasicPump.TabIndex = 68
        Me.SaveBasicPump.Text = "Save Basic/Pump"
        Me.SaveBasicPump.UseVisualStyleBackColor = True
        '
        'DoDelayTimer
        '
        Me.DoDelayTimer.Interval = 500
        '
        'ReadLineTimer
        '
        Me.ReadLineTimer.Interval = 500
        '
        'EmailAdress
        '
        Me.EmailAdress.Location = New System.Drawing.Point(128, 862)
        Me.EmailAdress.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.EmailAdress.Name = "EmailAdress"
        Me.EmailAdress.Size = New System.Drawing.Size(473, 29)
        Me.EmailAdress.TabIndex = 69
        Me.EmailAdress.Text = "service.user@mail.example"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 862)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(122, 25)
        Me.Label1.TabIndex = 70
        Me.Label1.Text = "email adress"
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(612, 864)
        Me.Button9.Margin = New System.Windows.Forms.Padding(4)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(134, 35)
        Me.Button9.TabIndex = 71
        Me.Button9.Text = "Testmail"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(707, 917)
        Me.Button10.Margin = New System.Windows.Forms.Padding(4)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(147, 61)
        Me.Button10.TabIndex = 72
        Me.Button10.Text = "ShwRs232"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(1349, 846)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(88, 25)
        Me.Label2.TabIndex = 73
        Me.Label2.Text = "27.07.23"
        '
        'AutoRestart
        '
        Me.AutoRestart.AutoSize = True
        Me.AutoRestart.Location = New System.Drawing.Point(1349, 626)
        Me.AutoRestart.Margin = New System.Windows.Forms.Padding(4)
        Me.AutoRestart.Name = "AutoRestart"
        Me.AutoRestart.Size = New System.Drawing.Size(140, 29)
        Me.AutoRestart.TabIndex = 74
        Me.AutoRestart.Text = "AutoRestart"
        Me.AutoRestart.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(1351, 665)
        Me.RadioButton1.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(74, 29)
        Me.RadioButton1.TabIndex = 75
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "9,6k"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(1351, 729)
        Me.RadioButton2.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(85, 29)
        Me.RadioButton2.TabIndex = 76
        Me.RadioButton2.Text = "38,4k"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(1349, 798)
        Me.RadioButton4.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(96, 29)
        Me.RadioButton4.TabIndex = 77
        Me.RadioButton4.Text = "115,2k"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Location = New System.Drawing.Point(1349, 762)
        Me.RadioButton3.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(75, 29)
        Me.RadioButton3.TabIndex = 78
        Me.RadioButton3.Text = "57,6"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Location = New System.Drawing.Point(1349, 698)
        Me.RadioButton5.Margin = New System.Windows.Forms.Padding(4)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(85, 29)
        Me.RadioButton5.TabIndex = 79
        Me.RadioButton5.Text = "19,2k"
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(957, 914)
        Me.Button11.Margin = New System.Windows.Forms.Padding(4)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(213, 61)
        Me.Button11.TabIndex = 80
        Me.Button11.Text = "VersionDefCheck"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Form1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(11.0!, 24.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1582, 1062)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.RadioButton5)
        Me.Controls.Add(Me.RadioButton3)
        Me.Controls.Add(Me.RadioButton4)
        Me.Controls.Add(Me.RadioButton2)
        Me.Controls.Add(Me.RadioButton1)
        Me.Controls.Add(Me.AutoRestart)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.EmailAdress)
        Me.Controls.Add(Me.SaveBasicPump)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.ControlFile)
        Me.Controls.Add(Me.CodeBox)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.LoadFile2Box)
        Me.Controls.Add(Me.AutoRestoreLimits)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.AutoRestoreStats)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.FileFound_Label)
        Me.Controls.Add(Me.PictureBox2)
        Me.Controls.Add(Me.CheckBox1)
        Me.Controls.Add(Me.Percent_Label)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.ECUProgram_Button)
        Me.Controls.Add(Me.Abort_Button)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.Status_Label)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.FlashInfo_Label)
        Me.Controls.Add(Me.BootInfo_Label)
        Me.Controls.Add(Me.ChangeComPort_Button)
        Me.Controls.Add(Me.TextBox_Info)
        Me.Controls.Add(Me.Label_UsedPort)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.ListBox1)
        Me.Controls.Add(Me.Connect_Button)
        Me.Controls.Add(Me.RS232Sent_TextBox)
        Me.Controls.Add(Me.ClosePort_Button)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedToolWindow
        Me.Margin = New System.Windows.Forms.Padding(4, 6, 4, 6)
        Me.Name = "Form1"
        Me.Text = "LanveVan ECU Updater"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents ChangeComPort_Button As Button
    Friend WithEvents ClosePort_Button As Button
    Friend WithEvents RS232Sent_TextBox As TextBox
    Friend WithEvents Timer2 As Timer
    Friend WithEvents Connect_Button As Button
    Friend WithEvents ListBox1 As ListBox
    Friend WithEvents SearchComsTimer As Timer
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Label_UsedPort As Label
    Friend WithEvents TextBox_Info As TextBox
    Friend WithEvents Button15 As Button
    Friend WithEvents SendInitSeqTimer As Timer
    Friend WithEvents BootInfo_Label As Label
    Friend WithEvents FlashInfo_Label As Label
    Friend WithEvents TimeOut_Timer As Timer
    Friend WithEvents Label8 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents Click_Timer As Timer
    Friend WithEvents Status_Label As Label
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents ProgressBar1 As ProgressBar
    Friend WithEvents Abort_Button As Button
    Public WithEvents SerialPort1 As IO.Ports.SerialPort
    Friend WithEvents ECUProgram_Button As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label12 As Label
    Friend WithEvents Alive_Label As Label
    Friend WithEvents File_ID_Label As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents File_CRC_Label As Label
    Friend WithEvents Boot_Info_Label As Label
    Friend WithEvents File_Version_Label As Label
    Friend WithEvents Flash_Info_Label As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Boot_CRC_Label As Label
    Friend WithEvents File_Info_Label As Label
    Friend WithEvents Flash_Version_Label As Label
    Friend WithEvents Flash_Valid_Label As Label
    Friend WithEvents Boot_Version_Label As Label
    Friend WithEvents Boot_Valid_Label As Label
    Friend WithEvents Flash_CRC_Label As Label
    Friend WithEvents Flash_ID_Label As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Boot_ID_Label As Label
    Friend WithEvents Percent_Label As Label
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents PictureBox2 As PictureBox
    Friend WithEvents FileFound_Label As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents LockUp_Timer As Timer
    Friend WithEvents Button4 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents StartupRS232Timer As Timer
    Friend WithEvents RS232Timer As Timer
    Friend WithEvents GeneralTimer As Timer
    Friend WithEvents AutoRestoreStats As CheckBox
    Friend WithEvents Button6 As Button
    Friend WithEvents GeneralTimer2 As Timer
    Friend WithEvents AutoRestoreLimits As CheckBox
    Friend WithEvents LoadFile2Box As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents CodeBox As TextBox
    Friend WithEvents ControlFile As Label
    Friend WithEvents Button8 As Button
    Friend WithEvents EchoErrCnt_Label As Label
    Friend WithEvents SaveBasicPump As CheckBox
    Friend WithEvents DoDelayTimer As Timer
    Friend WithEvents ReadLineTimer As Timer
    Friend WithEvents EmailAdress As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents Button9 As Button
    Friend WithEvents Button10 As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents AutoRestart As CheckBox
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents Label13 As Label
    Friend WithEvents Boot_UUID_Label As Label
    Friend WithEvents Button11 As Button
End Class
