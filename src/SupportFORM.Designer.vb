<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SupportFORM
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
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
    'コードエディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.SndTextBox = New System.Windows.Forms.TextBox()
        Me.label_StateConnect = New System.Windows.Forms.Label()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.optional_command_Button = New System.Windows.Forms.Button()
        Me.optional_command_box = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.select_read_Button = New System.Windows.Forms.Button()
        Me.select_read_Button_s = New System.Windows.Forms.Button()
        Me.select_read_st_addr_box = New System.Windows.Forms.TextBox()
        Me.select_read_en_addr_box = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.name_read_button = New System.Windows.Forms.Button()
        Me.name_write_box = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.name_write_button = New System.Windows.Forms.Button()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.name_read_box = New System.Windows.Forms.TextBox()
        Me.Idv_name_box = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.individual_Read_button = New System.Windows.Forms.Button()
        Me.write_data_box = New System.Windows.Forms.TextBox()
        Me.Idv_addr_box = New System.Windows.Forms.TextBox()
        Me.individual_write_button = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.read_data_box = New System.Windows.Forms.TextBox()
        Me.Combo_Disp = New System.Windows.Forms.ComboBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Combo_Target = New System.Windows.Forms.ComboBox()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'SndTextBox
        '
        Me.SndTextBox.Font = New System.Drawing.Font("MS UI Gothic", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.SndTextBox.Location = New System.Drawing.Point(14, 449)
        Me.SndTextBox.Margin = New System.Windows.Forms.Padding(2)
        Me.SndTextBox.Multiline = True
        Me.SndTextBox.Name = "SndTextBox"
        Me.SndTextBox.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.SndTextBox.Size = New System.Drawing.Size(293, 173)
        Me.SndTextBox.TabIndex = 0
        '
        'label_StateConnect
        '
        Me.label_StateConnect.AutoSize = True
        Me.label_StateConnect.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.label_StateConnect.Location = New System.Drawing.Point(15, 425)
        Me.label_StateConnect.Name = "label_StateConnect"
        Me.label_StateConnect.Size = New System.Drawing.Size(73, 19)
        Me.label_StateConnect.TabIndex = 7
        Me.label_StateConnect.Text = "Log data"
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Button1.ForeColor = System.Drawing.SystemColors.InfoText
        Me.Button1.Location = New System.Drawing.Point(254, 418)
        Me.Button1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(60, 26)
        Me.Button1.TabIndex = 17
        Me.Button1.Text = "Clear"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'optional_command_Button
        '
        Me.optional_command_Button.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.optional_command_Button.ForeColor = System.Drawing.SystemColors.InfoText
        Me.optional_command_Button.Location = New System.Drawing.Point(274, 332)
        Me.optional_command_Button.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.optional_command_Button.Name = "optional_command_Button"
        Me.optional_command_Button.Size = New System.Drawing.Size(60, 26)
        Me.optional_command_Button.TabIndex = 19
        Me.optional_command_Button.Text = "Send"
        Me.optional_command_Button.UseVisualStyleBackColor = True
        '
        'optional_command_box
        '
        Me.optional_command_box.Font = New System.Drawing.Font("Consolas", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optional_command_box.Location = New System.Drawing.Point(17, 369)
        Me.optional_command_box.Margin = New System.Windows.Forms.Padding(2)
        Me.optional_command_box.MaxLength = 300
        Me.optional_command_box.Multiline = True
        Me.optional_command_box.Name = "optional_command_box"
        Me.optional_command_box.Size = New System.Drawing.Size(294, 45)
        Me.optional_command_box.TabIndex = 20
        '
        'Label8
        '
        Me.Label8.AutoSize = True
        Me.Label8.Font = New System.Drawing.Font("Meiryo UI", 7.0!)
        Me.Label8.Location = New System.Drawing.Point(189, 343)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(79, 13)
        Me.Label8.TabIndex = 18
        Me.Label8.Text = "* Without BCC"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.5!)
        Me.Label13.Location = New System.Drawing.Point(23, 357)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(281, 12)
        Me.Label13.TabIndex = 21
        Me.Label13.Text = "01 |02 |03 |04 |05 |06 |07 |08 |09 |10 |11 |12 |13 |14 |15 |16 |17 |18 |19 |20"
        '
        'Label10
        '
        Me.Label10.AutoSize = True
        Me.Label10.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Bold)
        Me.Label10.Location = New System.Drawing.Point(15, 332)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(160, 19)
        Me.Label10.TabIndex = 23
        Me.Label10.Text = "Optional Command"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.Label12.Location = New System.Drawing.Point(77, 22)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(37, 15)
        Me.Label12.TabIndex = 18
        Me.Label12.Text = "Start"
        '
        'Label11
        '
        Me.Label11.AutoSize = True
        Me.Label11.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.Label11.Location = New System.Drawing.Point(153, 22)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(28, 15)
        Me.Label11.TabIndex = 19
        Me.Label11.Text = "End"
        '
        'select_read_Button
        '
        Me.select_read_Button.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.select_read_Button.Location = New System.Drawing.Point(226, 11)
        Me.select_read_Button.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.select_read_Button.Name = "select_read_Button"
        Me.select_read_Button.Size = New System.Drawing.Size(90, 26)
        Me.select_read_Button.TabIndex = 25
        Me.select_read_Button.Text = "Save format"
        Me.select_read_Button.UseVisualStyleBackColor = True
        '
        'select_read_Button_s
        '
        Me.select_read_Button_s.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.select_read_Button_s.Location = New System.Drawing.Point(226, 41)
        Me.select_read_Button_s.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.select_read_Button_s.Name = "select_read_Button_s"
        Me.select_read_Button_s.Size = New System.Drawing.Size(90, 26)
        Me.select_read_Button_s.TabIndex = 26
        Me.select_read_Button_s.Text = "Save simple"
        Me.select_read_Button_s.UseVisualStyleBackColor = True
        '
        'select_read_st_addr_box
        '
        Me.select_read_st_addr_box.Font = New System.Drawing.Font("Meiryo UI", 10.8!, System.Drawing.FontStyle.Bold)
        Me.select_read_st_addr_box.Location = New System.Drawing.Point(61, 40)
        Me.select_read_st_addr_box.Margin = New System.Windows.Forms.Padding(2)
        Me.select_read_st_addr_box.MaxLength = 4
        Me.select_read_st_addr_box.Multiline = True
        Me.select_read_st_addr_box.Name = "select_read_st_addr_box"
        Me.select_read_st_addr_box.Size = New System.Drawing.Size(68, 26)
        Me.select_read_st_addr_box.TabIndex = 22
        Me.select_read_st_addr_box.Text = "0000"
        Me.select_read_st_addr_box.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'select_read_en_addr_box
        '
        Me.select_read_en_addr_box.Font = New System.Drawing.Font("Meiryo UI", 10.8!, System.Drawing.FontStyle.Bold)
        Me.select_read_en_addr_box.Location = New System.Drawing.Point(133, 40)
        Me.select_read_en_addr_box.Margin = New System.Windows.Forms.Padding(2)
        Me.select_read_en_addr_box.MaxLength = 4
        Me.select_read_en_addr_box.Multiline = True
        Me.select_read_en_addr_box.Name = "select_read_en_addr_box"
        Me.select_read_en_addr_box.Size = New System.Drawing.Size(68, 26)
        Me.select_read_en_addr_box.TabIndex = 23
        Me.select_read_en_addr_box.Text = "0511"
        Me.select_read_en_addr_box.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'GroupBox1
        '
        Me.GroupBox1.BackColor = System.Drawing.SystemColors.Menu
        Me.GroupBox1.Controls.Add(Me.GroupBox4)
        Me.GroupBox1.Controls.Add(Me.GroupBox3)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.Combo_Disp)
        Me.GroupBox1.Controls.Add(Me.Label14)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Combo_Target)
        Me.GroupBox1.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.GroupBox1.Location = New System.Drawing.Point(10, 11)
        Me.GroupBox1.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Padding = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.GroupBox1.Size = New System.Drawing.Size(328, 314)
        Me.GroupBox1.TabIndex = 16
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Memory Operation"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.select_read_Button)
        Me.GroupBox4.Controls.Add(Me.Label12)
        Me.GroupBox4.Controls.Add(Me.Label11)
        Me.GroupBox4.Controls.Add(Me.Label4)
        Me.GroupBox4.Controls.Add(Me.select_read_Button_s)
        Me.GroupBox4.Controls.Add(Me.select_read_st_addr_box)
        Me.GroupBox4.Controls.Add(Me.select_read_en_addr_box)
        Me.GroupBox4.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.GroupBox4.Location = New System.Drawing.Point(5, 237)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(318, 73)
        Me.GroupBox4.TabIndex = 36
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Selected data read and save"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.Label4.Location = New System.Drawing.Point(2, 40)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(41, 15)
        Me.Label4.TabIndex = 30
        Me.Label4.Text = "ADDR"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.name_read_button)
        Me.GroupBox3.Controls.Add(Me.name_write_box)
        Me.GroupBox3.Controls.Add(Me.Label16)
        Me.GroupBox3.Controls.Add(Me.name_write_button)
        Me.GroupBox3.Controls.Add(Me.Label15)
        Me.GroupBox3.Controls.Add(Me.name_read_box)
        Me.GroupBox3.Controls.Add(Me.Idv_name_box)
        Me.GroupBox3.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.GroupBox3.Location = New System.Drawing.Point(5, 152)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(318, 83)
        Me.GroupBox3.TabIndex = 35
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Individual setting by name"
        '
        'name_read_button
        '
        Me.name_read_button.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.name_read_button.Location = New System.Drawing.Point(185, 11)
        Me.name_read_button.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.name_read_button.Name = "name_read_button"
        Me.name_read_button.Size = New System.Drawing.Size(60, 26)
        Me.name_read_button.TabIndex = 20
        Me.name_read_button.Text = "Read"
        Me.name_read_button.UseVisualStyleBackColor = True
        '
        'name_write_box
        '
        Me.name_write_box.Location = New System.Drawing.Point(255, 52)
        Me.name_write_box.Margin = New System.Windows.Forms.Padding(2)
        Me.name_write_box.MaxLength = 255
        Me.name_write_box.Multiline = True
        Me.name_write_box.Name = "name_write_box"
        Me.name_write_box.Size = New System.Drawing.Size(60, 26)
        Me.name_write_box.TabIndex = 14
        Me.name_write_box.Text = "0"
        Me.name_write_box.WordWrap = False
        '
        'Label16
        '
        Me.Label16.AutoSize = True
        Me.Label16.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.Label16.Location = New System.Drawing.Point(182, 37)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(73, 15)
        Me.Label16.TabIndex = 33
        Me.Label16.Text = "Data (DEC)"
        '
        'name_write_button
        '
        Me.name_write_button.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.name_write_button.Location = New System.Drawing.Point(255, 11)
        Me.name_write_button.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.name_write_button.Name = "name_write_button"
        Me.name_write_button.Size = New System.Drawing.Size(60, 26)
        Me.name_write_button.TabIndex = 3
        Me.name_write_button.Text = "Write"
        Me.name_write_button.UseVisualStyleBackColor = True
        '
        'Label15
        '
        Me.Label15.AutoSize = True
        Me.Label15.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.Label15.Location = New System.Drawing.Point(1, 37)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(98, 15)
        Me.Label15.TabIndex = 33
        Me.Label15.Text = "Constant Name"
        '
        'name_read_box
        '
        Me.name_read_box.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.name_read_box.Location = New System.Drawing.Point(185, 52)
        Me.name_read_box.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.name_read_box.MaxLength = 255
        Me.name_read_box.Multiline = True
        Me.name_read_box.Name = "name_read_box"
        Me.name_read_box.ReadOnly = True
        Me.name_read_box.Size = New System.Drawing.Size(60, 26)
        Me.name_read_box.TabIndex = 22
        Me.name_read_box.WordWrap = False
        '
        'Idv_name_box
        '
        Me.Idv_name_box.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.Suggest
        Me.Idv_name_box.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
        Me.Idv_name_box.BackColor = System.Drawing.SystemColors.Window
        Me.Idv_name_box.Font = New System.Drawing.Font("Meiryo UI", 8.0!)
        Me.Idv_name_box.Location = New System.Drawing.Point(4, 52)
        Me.Idv_name_box.Margin = New System.Windows.Forms.Padding(2)
        Me.Idv_name_box.MaxLength = 150
        Me.Idv_name_box.Name = "Idv_name_box"
        Me.Idv_name_box.Size = New System.Drawing.Size(170, 21)
        Me.Idv_name_box.TabIndex = 24
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.individual_Read_button)
        Me.GroupBox2.Controls.Add(Me.write_data_box)
        Me.GroupBox2.Controls.Add(Me.Idv_addr_box)
        Me.GroupBox2.Controls.Add(Me.individual_write_button)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Controls.Add(Me.read_data_box)
        Me.GroupBox2.Font = New System.Drawing.Font("Meiryo UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.GroupBox2.Location = New System.Drawing.Point(5, 74)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(318, 77)
        Me.GroupBox2.TabIndex = 34
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Individual setting by addr"
        '
        'individual_Read_button
        '
        Me.individual_Read_button.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.individual_Read_button.Location = New System.Drawing.Point(186, 12)
        Me.individual_Read_button.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.individual_Read_button.Name = "individual_Read_button"
        Me.individual_Read_button.Size = New System.Drawing.Size(60, 26)
        Me.individual_Read_button.TabIndex = 20
        Me.individual_Read_button.Text = "Read"
        Me.individual_Read_button.UseVisualStyleBackColor = True
        '
        'write_data_box
        '
        Me.write_data_box.Font = New System.Drawing.Font("Meiryo UI", 10.8!, System.Drawing.FontStyle.Bold)
        Me.write_data_box.Location = New System.Drawing.Point(254, 42)
        Me.write_data_box.Margin = New System.Windows.Forms.Padding(2)
        Me.write_data_box.MaxLength = 2
        Me.write_data_box.Multiline = True
        Me.write_data_box.Name = "write_data_box"
        Me.write_data_box.Size = New System.Drawing.Size(60, 26)
        Me.write_data_box.TabIndex = 14
        Me.write_data_box.Text = "00"
        Me.write_data_box.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        Me.write_data_box.WordWrap = False
        '
        'Idv_addr_box
        '
        Me.Idv_addr_box.Font = New System.Drawing.Font("Meiryo UI", 10.8!, System.Drawing.FontStyle.Bold)
        Me.Idv_addr_box.Location = New System.Drawing.Point(63, 42)
        Me.Idv_addr_box.Margin = New System.Windows.Forms.Padding(2)
        Me.Idv_addr_box.MaxLength = 4
        Me.Idv_addr_box.Multiline = True
        Me.Idv_addr_box.Name = "Idv_addr_box"
        Me.Idv_addr_box.Size = New System.Drawing.Size(68, 26)
        Me.Idv_addr_box.TabIndex = 12
        Me.Idv_addr_box.Text = "0000"
        Me.Idv_addr_box.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'individual_write_button
        '
        Me.individual_write_button.Font = New System.Drawing.Font("Meiryo UI", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.individual_write_button.Location = New System.Drawing.Point(254, 12)
        Me.individual_write_button.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.individual_write_button.Name = "individual_write_button"
        Me.individual_write_button.Size = New System.Drawing.Size(60, 26)
        Me.individual_write_button.TabIndex = 3
        Me.individual_write_button.Text = "Write"
        Me.individual_write_button.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.Label1.Location = New System.Drawing.Point(2, 42)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(41, 15)
        Me.Label1.TabIndex = 18
        Me.Label1.Text = "ADDR"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.Label5.Location = New System.Drawing.Point(137, 58)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(41, 15)
        Me.Label5.TabIndex = 31
        Me.Label5.Text = "(HEX)"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.Label2.Location = New System.Drawing.Point(136, 42)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(35, 15)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "Data"
        '
        'read_data_box
        '
        Me.read_data_box.Font = New System.Drawing.Font("Meiryo UI", 10.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.read_data_box.Location = New System.Drawing.Point(186, 42)
        Me.read_data_box.Margin = New System.Windows.Forms.Padding(3, 2, 3, 2)
        Me.read_data_box.Multiline = True
        Me.read_data_box.Name = "read_data_box"
        Me.read_data_box.ReadOnly = True
        Me.read_data_box.Size = New System.Drawing.Size(60, 26)
        Me.read_data_box.TabIndex = 22
        Me.read_data_box.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Combo_Disp
        '
        Me.Combo_Disp.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.Combo_Disp.FormattingEnabled = True
        Me.Combo_Disp.Items.AddRange(New Object() {"DEC", "HEX"})
        Me.Combo_Disp.Location = New System.Drawing.Point(245, 50)
        Me.Combo_Disp.Name = "Combo_Disp"
        Me.Combo_Disp.Size = New System.Drawing.Size(71, 23)
        Me.Combo_Disp.TabIndex = 29
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Font = New System.Drawing.Font("Meiryo UI", 10.0!)
        Me.Label14.Location = New System.Drawing.Point(30, 50)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(197, 18)
        Me.Label14.TabIndex = 28
        Me.Label14.Text = "Address display Dec or Hex"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Font = New System.Drawing.Font("Meiryo UI", 10.0!)
        Me.Label3.Location = New System.Drawing.Point(30, 24)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(110, 18)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Target Memory"
        '
        'Combo_Target
        '
        Me.Combo_Target.Font = New System.Drawing.Font("Meiryo UI", 9.0!)
        Me.Combo_Target.FormattingEnabled = True
        Me.Combo_Target.Location = New System.Drawing.Point(245, 22)
        Me.Combo_Target.Name = "Combo_Target"
        Me.Combo_Target.Size = New System.Drawing.Size(71, 23)
        Me.Combo_Target.TabIndex = 27
        '
        'SupportFORM
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(347, 631)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label13)
        Me.Controls.Add(Me.optional_command_box)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.label_StateConnect)
        Me.Controls.Add(Me.SndTextBox)
        Me.Controls.Add(Me.Label8)
        Me.Controls.Add(Me.optional_command_Button)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.Name = "SupportFORM"
        Me.Text = "support"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents SndTextBox As TextBox
    Friend WithEvents label_StateConnect As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents optional_command_Button As Button
    Friend WithEvents optional_command_box As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Label13 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents Label12 As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents select_read_Button As Button
    Friend WithEvents select_read_Button_s As Button
    Friend WithEvents select_read_st_addr_box As TextBox
    Friend WithEvents select_read_en_addr_box As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label16 As Label
    Friend WithEvents Label15 As Label
    Friend WithEvents Idv_name_box As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label14 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Combo_Target As ComboBox
    Friend WithEvents name_read_box As TextBox
    Friend WithEvents read_data_box As TextBox
    Friend WithEvents name_read_button As Button
    Friend WithEvents individual_Read_button As Button
    Friend WithEvents Label2 As Label
    Friend WithEvents name_write_button As Button
    Friend WithEvents Label1 As Label
    Friend WithEvents individual_write_button As Button
    Friend WithEvents Idv_addr_box As TextBox
    Friend WithEvents name_write_box As TextBox
    Friend WithEvents write_data_box As TextBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents Combo_Disp As ComboBox
End Class
