<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainFORM
    Inherits System.Windows.Forms.Form

    'Form はコンポーネント一覧をクリーンアップするために dispose をオーバーライドします。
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainFORM))
        Me.SerialPort = New System.IO.Ports.SerialPort(Me.components)
        Me.Port_IO_Button = New System.Windows.Forms.Button()
        Me.cmbPortName = New System.Windows.Forms.ComboBox()
        Me.label_StateConnect = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.select_file_frame = New System.Windows.Forms.GroupBox()
        Me.file_select_button = New System.Windows.Forms.Button()
        Me.Modelname_label = New System.Windows.Forms.Label()
        Me.UPdates = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.filename_box = New System.Windows.Forms.TextBox()
        Me.Start_Button = New System.Windows.Forms.Button()
        Me.timeout_timer = New System.Windows.Forms.Timer(Me.components)
        Me.connect_label = New System.Windows.Forms.Label()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ID = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Stop_Button = New System.Windows.Forms.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.crc_button = New System.Windows.Forms.Button()
        Me.sum_button = New System.Windows.Forms.Button()
        Me.ALL_read_button = New System.Windows.Forms.Button()
        Me.support_button = New System.Windows.Forms.Button()
        Me.ListView = New System.Windows.Forms.ListView()
        Me.ADDR = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.File_data = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.File_mask = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.PCB_data = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.GroupBox_No4 = New System.Windows.Forms.GroupBox()
        Me.Init_A_button = New System.Windows.Forms.Button()
        Me.Init_F_button = New System.Windows.Forms.Button()
        Me.Init_E_button = New System.Windows.Forms.Button()
        Me.CapacityGroupBox = New System.Windows.Forms.GroupBox()
        Me.CapacityComboBox = New System.Windows.Forms.ComboBox()
        Me.CapaWwriteButton = New System.Windows.Forms.Button()
        Me.hide_No4_CheckBox = New System.Windows.Forms.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.ModeChange = New System.Windows.Forms.Button()
        Me.BaudrateBox = New System.Windows.Forms.ComboBox()
        Me.Baudrates = New System.Windows.Forms.Button()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.IWC = New System.Windows.Forms.Button()
        Me.Simple_Status = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.select_file_frame.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox_No4.SuspendLayout()
        Me.CapacityGroupBox.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.SuspendLayout()
        '
        'SerialPort
        '
        Me.SerialPort.Parity = System.IO.Ports.Parity.Even
        '
        'Port_IO_Button
        '
        Me.Port_IO_Button.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Port_IO_Button.Location = New System.Drawing.Point(246, 30)
        Me.Port_IO_Button.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Port_IO_Button.Name = "Port_IO_Button"
        Me.Port_IO_Button.Size = New System.Drawing.Size(80, 59)
        Me.Port_IO_Button.TabIndex = 1
        Me.Port_IO_Button.Text = "OPEN"
        Me.Port_IO_Button.UseVisualStyleBackColor = True
        '
        'cmbPortName
        '
        Me.cmbPortName.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.cmbPortName.FormattingEnabled = True
        Me.cmbPortName.Location = New System.Drawing.Point(8, 30)
        Me.cmbPortName.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.cmbPortName.Name = "cmbPortName"
        Me.cmbPortName.Size = New System.Drawing.Size(217, 27)
        Me.cmbPortName.TabIndex = 5
        '
        'label_StateConnect
        '
        Me.label_StateConnect.AutoSize = True
        Me.label_StateConnect.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.label_StateConnect.Location = New System.Drawing.Point(24, 70)
        Me.label_StateConnect.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.label_StateConnect.Name = "label_StateConnect"
        Me.label_StateConnect.Size = New System.Drawing.Size(110, 19)
        Me.label_StateConnect.TabIndex = 6
        Me.label_StateConnect.Text = "Port is closing"
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox1.Controls.Add(Me.Port_IO_Button)
        Me.GroupBox1.Controls.Add(Me.cmbPortName)
        Me.GroupBox1.Controls.Add(Me.label_StateConnect)
        Me.GroupBox1.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(14, 116)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox1.Size = New System.Drawing.Size(342, 110)
        Me.GroupBox1.TabIndex = 10
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "No2. COMPort Setup"
        '
        'select_file_frame
        '
        Me.select_file_frame.Controls.Add(Me.file_select_button)
        Me.select_file_frame.Controls.Add(Me.Modelname_label)
        Me.select_file_frame.Controls.Add(Me.UPdates)
        Me.select_file_frame.Controls.Add(Me.Label2)
        Me.select_file_frame.Controls.Add(Me.filename_box)
        Me.select_file_frame.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.select_file_frame.Location = New System.Drawing.Point(14, 13)
        Me.select_file_frame.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.select_file_frame.Name = "select_file_frame"
        Me.select_file_frame.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.select_file_frame.Size = New System.Drawing.Size(560, 97)
        Me.select_file_frame.TabIndex = 12
        Me.select_file_frame.TabStop = False
        Me.select_file_frame.Text = "No1. Select File"
        '
        'file_select_button
        '
        Me.file_select_button.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.file_select_button.Location = New System.Drawing.Point(500, 48)
        Me.file_select_button.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.file_select_button.Name = "file_select_button"
        Me.file_select_button.Size = New System.Drawing.Size(46, 22)
        Me.file_select_button.TabIndex = 14
        Me.file_select_button.Text = "..."
        Me.file_select_button.UseVisualStyleBackColor = True
        '
        'Modelname_label
        '
        Me.Modelname_label.AutoSize = True
        Me.Modelname_label.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Modelname_label.Location = New System.Drawing.Point(12, 74)
        Me.Modelname_label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Modelname_label.Name = "Modelname_label"
        Me.Modelname_label.Size = New System.Drawing.Size(0, 19)
        Me.Modelname_label.TabIndex = 12
        '
        'UPdates
        '
        Me.UPdates.AutoSize = True
        Me.UPdates.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.UPdates.Location = New System.Drawing.Point(12, 74)
        Me.UPdates.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.UPdates.Name = "UPdates"
        Me.UPdates.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.UPdates.Size = New System.Drawing.Size(0, 19)
        Me.UPdates.TabIndex = 12
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 21)
        Me.Label2.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(156, 19)
        Me.Label2.TabIndex = 12
        Me.Label2.Text = "You can drop a file !"
        '
        'filename_box
        '
        Me.filename_box.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.filename_box.Location = New System.Drawing.Point(10, 48)
        Me.filename_box.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.filename_box.Name = "filename_box"
        Me.filename_box.ReadOnly = True
        Me.filename_box.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.filename_box.Size = New System.Drawing.Size(475, 23)
        Me.filename_box.TabIndex = 11
        Me.filename_box.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Start_Button
        '
        Me.Start_Button.Enabled = False
        Me.Start_Button.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Start_Button.Location = New System.Drawing.Point(48, 25)
        Me.Start_Button.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Start_Button.Name = "Start_Button"
        Me.Start_Button.Size = New System.Drawing.Size(178, 33)
        Me.Start_Button.TabIndex = 3
        Me.Start_Button.Text = "Start"
        Me.Start_Button.UseVisualStyleBackColor = True
        '
        'timeout_timer
        '
        Me.timeout_timer.Enabled = True
        Me.timeout_timer.Interval = 500
        '
        'connect_label
        '
        Me.connect_label.AutoSize = True
        Me.connect_label.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.connect_label.Location = New System.Drawing.Point(13, 27)
        Me.connect_label.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.connect_label.Name = "connect_label"
        Me.connect_label.Size = New System.Drawing.Size(169, 19)
        Me.connect_label.TabIndex = 7
        Me.connect_label.Text = "Line is not connecting"
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerSupportsCancellation = True
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox2.Controls.Add(Me.ID)
        Me.GroupBox2.Controls.Add(Me.connect_label)
        Me.GroupBox2.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(13, 232)
        Me.GroupBox2.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox2.Size = New System.Drawing.Size(342, 60)
        Me.GroupBox2.TabIndex = 11
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "No3. PCB ON and Line connect"
        '
        'ID
        '
        Me.ID.AutoSize = True
        Me.ID.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ID.Location = New System.Drawing.Point(181, 27)
        Me.ID.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.ID.Name = "ID"
        Me.ID.Size = New System.Drawing.Size(26, 19)
        Me.ID.TabIndex = 7
        Me.ID.Text = "ID"
        Me.ID.Visible = False
        '
        'GroupBox3
        '
        Me.GroupBox3.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox3.Controls.Add(Me.Stop_Button)
        Me.GroupBox3.Controls.Add(Me.Start_Button)
        Me.GroupBox3.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(14, 423)
        Me.GroupBox3.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox3.Size = New System.Drawing.Size(342, 64)
        Me.GroupBox3.TabIndex = 12
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "No5. NVM write"
        '
        'Stop_Button
        '
        Me.Stop_Button.Enabled = False
        Me.Stop_Button.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Stop_Button.Location = New System.Drawing.Point(245, 25)
        Me.Stop_Button.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Stop_Button.Name = "Stop_Button"
        Me.Stop_Button.Size = New System.Drawing.Size(79, 33)
        Me.Stop_Button.TabIndex = 30
        Me.Stop_Button.Text = "Stop"
        Me.Stop_Button.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.Controls.Add(Me.Label9)
        Me.GroupBox4.Controls.Add(Me.Label8)
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Controls.Add(Me.Label6)
        Me.GroupBox4.Controls.Add(Me.Label5)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.Label3)
        Me.GroupBox4.Controls.Add(Me.crc_button)
        Me.GroupBox4.Controls.Add(Me.sum_button)
        Me.GroupBox4.Controls.Add(Me.ALL_read_button)
        Me.GroupBox4.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(14, 495)
        Me.GroupBox4.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox4.Size = New System.Drawing.Size(342, 124)
        Me.GroupBox4.TabIndex = 17
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "No6. Check"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Meiryo UI", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label10.Location = New System.Drawing.Point(275, 97)
        Me.Label10.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(46, 19)
        Me.Label10.TabIndex = 25
        Me.Label10.Text = "High"
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label9.Location = New System.Drawing.Point(278, 70)
        Me.Label9.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(38, 19)
        Me.Label9.TabIndex = 24
        Me.Label9.Text = "Low"
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label8.Location = New System.Drawing.Point(113, 97)
        Me.Label8.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(38, 19)
        Me.Label8.TabIndex = 23
        Me.Label8.Text = "Low"
        '
        'Label7
        '
        Me.Label7.AutoSize = True
        Me.Label7.Font = New System.Drawing.Font("Meiryo UI", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label7.Location = New System.Drawing.Point(205, 97)
        Me.Label7.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(46, 19)
        Me.Label7.TabIndex = 22
        Me.Label7.Text = "High"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Font = New System.Drawing.Font("Meiryo UI", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label6.Location = New System.Drawing.Point(205, 70)
        Me.Label6.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(46, 19)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "High"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Meiryo UI", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label5.Location = New System.Drawing.Point(110, 70)
        Me.Label5.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(46, 19)
        Me.Label5.TabIndex = 21
        Me.Label5.Text = "High"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label4.Location = New System.Drawing.Point(5, 97)
        Me.Label4.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(55, 19)
        Me.Label4.TabIndex = 20
        Me.Label4.Text = "Speed"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label3.Location = New System.Drawing.Point(5, 70)
        Me.Label3.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(60, 19)
        Me.Label3.TabIndex = 8
        Me.Label3.Text = "Quality"
        '
        'crc_button
        '
        Me.crc_button.Enabled = False
        Me.crc_button.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.crc_button.Location = New System.Drawing.Point(197, 30)
        Me.crc_button.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.crc_button.Name = "crc_button"
        Me.crc_button.Size = New System.Drawing.Size(61, 36)
        Me.crc_button.TabIndex = 19
        Me.crc_button.Text = "CRC"
        Me.crc_button.UseVisualStyleBackColor = True
        '
        'sum_button
        '
        Me.sum_button.Enabled = False
        Me.sum_button.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.sum_button.Location = New System.Drawing.Point(268, 30)
        Me.sum_button.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.sum_button.Name = "sum_button"
        Me.sum_button.Size = New System.Drawing.Size(60, 36)
        Me.sum_button.TabIndex = 18
        Me.sum_button.Text = "SUM"
        Me.sum_button.UseVisualStyleBackColor = True
        '
        'ALL_read_button
        '
        Me.ALL_read_button.Enabled = False
        Me.ALL_read_button.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ALL_read_button.Location = New System.Drawing.Point(82, 30)
        Me.ALL_read_button.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.ALL_read_button.Name = "ALL_read_button"
        Me.ALL_read_button.Size = New System.Drawing.Size(106, 36)
        Me.ALL_read_button.TabIndex = 17
        Me.ALL_read_button.Text = "ALL read"
        Me.ALL_read_button.UseVisualStyleBackColor = True
        '
        'support_button
        '
        Me.support_button.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.support_button.Location = New System.Drawing.Point(586, 131)
        Me.support_button.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.support_button.Name = "support_button"
        Me.support_button.Size = New System.Drawing.Size(102, 33)
        Me.support_button.TabIndex = 18
        Me.support_button.Text = "Support"
        Me.support_button.UseVisualStyleBackColor = True
        '
        'ListView
        '
        Me.ListView.BackColor = System.Drawing.SystemColors.InactiveCaption
        Me.ListView.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ADDR, Me.File_data, Me.File_mask, Me.PCB_data})
        Me.ListView.Font = New System.Drawing.Font("MS UI Gothic", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.ListView.FullRowSelect = True
        Me.ListView.GridLines = True
        Me.ListView.HideSelection = False
        Me.ListView.Location = New System.Drawing.Point(397, 170)
        Me.ListView.Name = "ListView"
        Me.ListView.Size = New System.Drawing.Size(291, 391)
        Me.ListView.TabIndex = 19
        Me.ListView.UseCompatibleStateImageBehavior = False
        Me.ListView.View = System.Windows.Forms.View.Details
        '
        'ADDR
        '
        Me.ADDR.Text = "ADDR"
        Me.ADDR.Width = 52
        '
        'File_data
        '
        Me.File_data.Text = "File data"
        Me.File_data.Width = 67
        '
        'File_mask
        '
        Me.File_mask.Text = "File mask"
        Me.File_mask.Width = 74
        '
        'PCB_data
        '
        Me.PCB_data.Text = "PCB data"
        Me.PCB_data.Width = 77
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button1.Location = New System.Drawing.Point(394, 571)
        Me.Button1.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(34, 48)
        Me.Button1.TabIndex = 20
        Me.Button1.Text = "V V"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(432, 571)
        Me.Label1.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(203, 19)
        Me.Label1.TabIndex = 26
        Me.Label1.Text = "Scroll next difference data"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label11.Location = New System.Drawing.Point(432, 607)
        Me.Label11.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(136, 19)
        Me.Label11.TabIndex = 27
        Me.Label11.Text = "to all read check."
        '
        'GroupBox_No4
        '
        Me.GroupBox_No4.BackColor = System.Drawing.Color.Transparent
        Me.GroupBox_No4.Controls.Add(Me.Init_A_button)
        Me.GroupBox_No4.Controls.Add(Me.Init_F_button)
        Me.GroupBox_No4.Controls.Add(Me.Init_E_button)
        Me.GroupBox_No4.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox_No4.Location = New System.Drawing.Point(14, 350)
        Me.GroupBox_No4.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox_No4.Name = "GroupBox_No4"
        Me.GroupBox_No4.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.GroupBox_No4.Size = New System.Drawing.Size(342, 67)
        Me.GroupBox_No4.TabIndex = 12
        Me.GroupBox_No4.TabStop = False
        Me.GroupBox_No4.Text = "No4. NVM initialize"
        '
        'Init_A_button
        '
        Me.Init_A_button.Enabled = False
        Me.Init_A_button.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Init_A_button.Location = New System.Drawing.Point(245, 26)
        Me.Init_A_button.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Init_A_button.Name = "Init_A_button"
        Me.Init_A_button.Size = New System.Drawing.Size(79, 33)
        Me.Init_A_button.TabIndex = 29
        Me.Init_A_button.Text = "ALL"
        Me.Init_A_button.UseVisualStyleBackColor = True
        '
        'Init_F_button
        '
        Me.Init_F_button.Enabled = False
        Me.Init_F_button.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Init_F_button.Location = New System.Drawing.Point(147, 26)
        Me.Init_F_button.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Init_F_button.Name = "Init_F_button"
        Me.Init_F_button.Size = New System.Drawing.Size(79, 33)
        Me.Init_F_button.TabIndex = 4
        Me.Init_F_button.Text = "FLASH"
        Me.Init_F_button.UseVisualStyleBackColor = True
        '
        'Init_E_button
        '
        Me.Init_E_button.Enabled = False
        Me.Init_E_button.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Init_E_button.Location = New System.Drawing.Point(48, 26)
        Me.Init_E_button.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.Init_E_button.Name = "Init_E_button"
        Me.Init_E_button.Size = New System.Drawing.Size(79, 33)
        Me.Init_E_button.TabIndex = 4
        Me.Init_E_button.Text = "EEPROM"
        Me.Init_E_button.UseVisualStyleBackColor = True
        '
        'CapacityGroupBox
        '
        Me.CapacityGroupBox.BackColor = System.Drawing.SystemColors.Menu
        Me.CapacityGroupBox.Controls.Add(Me.CapacityComboBox)
        Me.CapacityGroupBox.Controls.Add(Me.CapaWwriteButton)
        Me.CapacityGroupBox.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CapacityGroupBox.Location = New System.Drawing.Point(14, 639)
        Me.CapacityGroupBox.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CapacityGroupBox.Name = "CapacityGroupBox"
        Me.CapacityGroupBox.Padding = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CapacityGroupBox.Size = New System.Drawing.Size(674, 68)
        Me.CapacityGroupBox.TabIndex = 26
        Me.CapacityGroupBox.TabStop = False
        Me.CapacityGroupBox.Text = "No7. Capacity set"
        Me.CapacityGroupBox.Visible = False
        '
        'CapacityComboBox
        '
        Me.CapacityComboBox.FormattingEnabled = True
        Me.CapacityComboBox.Location = New System.Drawing.Point(7, 26)
        Me.CapacityComboBox.Name = "CapacityComboBox"
        Me.CapacityComboBox.Size = New System.Drawing.Size(563, 27)
        Me.CapacityComboBox.TabIndex = 29
        '
        'CapaWwriteButton
        '
        Me.CapaWwriteButton.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.CapaWwriteButton.Location = New System.Drawing.Point(577, 20)
        Me.CapaWwriteButton.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.CapaWwriteButton.Name = "CapaWwriteButton"
        Me.CapaWwriteButton.Size = New System.Drawing.Size(60, 36)
        Me.CapaWwriteButton.TabIndex = 18
        Me.CapaWwriteButton.Text = "Write"
        Me.CapaWwriteButton.UseVisualStyleBackColor = True
        '
        'hide_No4_CheckBox
        '
        Me.hide_No4_CheckBox.AutoSize = True
        Me.hide_No4_CheckBox.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.hide_No4_CheckBox.Location = New System.Drawing.Point(12, 307)
        Me.hide_No4_CheckBox.Name = "hide_No4_CheckBox"
        Me.hide_No4_CheckBox.Size = New System.Drawing.Size(311, 19)
        Me.hide_No4_CheckBox.TabIndex = 15
        Me.hide_No4_CheckBox.Text = "Hide ""No4. NVM initialize"" to change partial data."
        Me.hide_No4_CheckBox.UseVisualStyleBackColor = True
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("メイリオ", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label13.ForeColor = System.Drawing.Color.Red
        Me.Label13.Location = New System.Drawing.Point(12, 329)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(141, 18)
        Me.Label13.TabIndex = 28
        Me.Label13.Text = "Normally Not checked."
        '
        'ModeChange
        '
        Me.ModeChange.Font = New System.Drawing.Font("Meiryo UI", 11.25!)
        Me.ModeChange.Location = New System.Drawing.Point(397, 131)
        Me.ModeChange.Name = "ModeChange"
        Me.ModeChange.Size = New System.Drawing.Size(120, 33)
        Me.ModeChange.TabIndex = 29
        Me.ModeChange.Text = "Simple Mode"
        Me.ModeChange.UseVisualStyleBackColor = True
        '
        'BaudrateBox
        '
        Me.BaudrateBox.Font = New System.Drawing.Font("Meiryo UI", 10.0!)
        Me.BaudrateBox.FormattingEnabled = True
        Me.BaudrateBox.Items.AddRange(New Object() {"9600", "19200", "38400", "57600", "115200"})
        Me.BaudrateBox.Location = New System.Drawing.Point(6, 31)
        Me.BaudrateBox.Name = "BaudrateBox"
        Me.BaudrateBox.Size = New System.Drawing.Size(72, 25)
        Me.BaudrateBox.TabIndex = 0
        Me.BaudrateBox.Text = "9600"
        '
        'Baudrates
        '
        Me.Baudrates.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.Baudrates.Location = New System.Drawing.Point(6, 65)
        Me.Baudrates.Name = "Baudrates"
        Me.Baudrates.Size = New System.Drawing.Size(101, 23)
        Me.Baudrates.TabIndex = 30
        Me.Baudrates.Text = "FIX"
        Me.Baudrates.UseVisualStyleBackColor = True
        '
        'GroupBox5
        '
        Me.GroupBox5.Controls.Add(Me.Baudrates)
        Me.GroupBox5.Controls.Add(Me.BaudrateBox)
        Me.GroupBox5.Controls.Add(Me.Label12)
        Me.GroupBox5.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Bold)
        Me.GroupBox5.Location = New System.Drawing.Point(581, 13)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(112, 97)
        Me.GroupBox5.TabIndex = 31
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Baudrate"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.Label12.Location = New System.Drawing.Point(78, 36)
        Me.Label12.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(27, 15)
        Me.Label12.TabIndex = 12
        Me.Label12.Text = "bps"
        '
        'IWC
        '
        Me.IWC.Enabled = False
        Me.IWC.Font = New System.Drawing.Font("Meiryo UI", 11.25!)
        Me.IWC.Location = New System.Drawing.Point(397, 186)
        Me.IWC.Name = "IWC"
        Me.IWC.Size = New System.Drawing.Size(120, 71)
        Me.IWC.TabIndex = 32
        Me.IWC.Text = "Initialize" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Write" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Check"
        Me.IWC.UseVisualStyleBackColor = True
        Me.IWC.Visible = False
        '
        'Simple_Status
        '
        Me.Simple_Status.BackColor = System.Drawing.SystemColors.ButtonHighlight
        Me.Simple_Status.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Simple_Status.ForeColor = System.Drawing.SystemColors.GrayText
        Me.Simple_Status.Location = New System.Drawing.Point(397, 273)
        Me.Simple_Status.Margin = New System.Windows.Forms.Padding(4, 0, 4, 0)
        Me.Simple_Status.Name = "Simple_Status"
        Me.Simple_Status.Size = New System.Drawing.Size(163, 19)
        Me.Simple_Status.TabIndex = 15
        Me.Simple_Status.Text = "Status"
        Me.Simple_Status.Visible = False
        '
        'MainFORM
        '
        Me.AllowDrop = True
        Me.AutoScaleDimensions = New System.Drawing.SizeF(5.0!, 10.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(705, 631)
        Me.Controls.Add(Me.Simple_Status)
        Me.Controls.Add(Me.IWC)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.ModeChange)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.hide_No4_CheckBox)
        Me.Controls.Add(Me.CapacityGroupBox)
        Me.Controls.Add(Me.GroupBox_No4)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.ListView)
        Me.Controls.Add(Me.support_button)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.select_file_frame)
        Me.Controls.Add(Me.GroupBox1)
        Me.Font = New System.Drawing.Font("MS UI Gothic", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Margin = New System.Windows.Forms.Padding(4, 3, 4, 3)
        Me.MaximizeBox = False
        Me.Name = "MainFORM"
        Me.ShowIcon = False
        Me.Text = "ASB_Setter   Ver010_00_00"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.select_file_frame.ResumeLayout(False)
        Me.select_file_frame.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox_No4.ResumeLayout(False)
        Me.CapacityGroupBox.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Port_IO_Button As Button
    Friend WithEvents cmbPortName As ComboBox
    Friend WithEvents label_StateConnect As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents select_file_frame As GroupBox
    Friend WithEvents Label2 As Label
    Friend WithEvents Start_Button As Button
    Friend WithEvents filename_box As TextBox
    Friend WithEvents file_select_button As Button
    Friend WithEvents timeout_timer As Timer
    Public WithEvents SerialPort As IO.Ports.SerialPort
    Friend WithEvents connect_label As Label
    Public WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents sum_button As Button
    Friend WithEvents ALL_read_button As Button
    Friend WithEvents crc_button As Button
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label9 As Label
    Friend WithEvents Label8 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents support_button As Button
    Friend WithEvents ListView As ListView
    Friend WithEvents ADDR As ColumnHeader
    Friend WithEvents File_data As ColumnHeader
    Friend WithEvents PCB_data As ColumnHeader
    Friend WithEvents File_mask As ColumnHeader
    Friend WithEvents Button1 As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents ID As Label
    Friend WithEvents GroupBox_No4 As GroupBox
    Friend WithEvents Init_E_button As Button
    Friend WithEvents CapacityGroupBox As GroupBox
    Friend WithEvents CapaWwriteButton As Button
    Friend WithEvents CapacityComboBox As ComboBox
    Friend WithEvents UPdates As Label
    Friend WithEvents Modelname_label As Label
    Friend WithEvents hide_No4_CheckBox As CheckBox
    Friend WithEvents Label13 As Label
    Friend WithEvents Init_F_button As Button
    Friend WithEvents Init_A_button As Button
    Friend WithEvents ModeChange As Button
    Friend WithEvents BaudrateBox As ComboBox
    Friend WithEvents Baudrates As Button
    Friend WithEvents GroupBox5 As GroupBox
    Friend WithEvents Label12 As Label
    Friend WithEvents IWC As Button
    Friend WithEvents Simple_Status As Label
    Friend WithEvents Stop_Button As Button
End Class
