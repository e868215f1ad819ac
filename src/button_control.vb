''' <summary>
''' Keeps the port and line-connection indicators on MainFORM and SupportFORM in step with the
''' serial port and link state, and enables or disables the command buttons to match. portclose
''' closes the port, refreshes the port label and then clears the connection state.
''' connect_label_reset and connect_label_set set MainFORM.line_connecting first and then call
''' renew_serial_communication_buttons, which reads that flag, so the flag must change before the
''' refresh. When no line is connected, the refresh also zeroes flash_status, nvm_status and
''' nvm_type, and later refreshes read those values.
''' </summary>
Module button_control
    Public Sub portclose()
        MainFORM.Port_IO_Button.Text = "OPEN"
        ' State_label_set reads SerialPort.IsOpen, so it must run after Close for the label to
        ' show the closed state.
        MainFORM.SerialPort.Close()
        State_label_set()
        connect_label_reset()
    End Sub

    Public Sub connect_label_reset()
        MainFORM.line_connecting = False
        MainFORM.connect_label.Text = "Line is not connecting"
        MainFORM.connect_label.BackColor = Color.Red
        MainFORM.ID.Text = "ID:"
        MainFORM.ID.Visible = False
        ' The window title is restored only when apr_name is non-empty; otherwise the current
        ' title stays.
        If MainFORM.apr_name <> "" Then
            MainFORM.Text = MainFORM.apr_name
        End If
        ' Runs after line_connecting is set to False, so the refresh takes the disconnected branch
        ' and disables every listed button.
        renew_serial_communication_buttons()
    End Sub

    Public Sub connect_label_set(ByVal id As String)
        ' Set before the refresh at the end so that renew_serial_communication_buttons takes the
        ' enabling branch.
        MainFORM.line_connecting = True
        MainFORM.connect_label.Text = "Line is connecting"
        MainFORM.connect_label.BackColor = Color.GreenYellow
        MainFORM.ID.Text = "ID:" & id
        MainFORM.ID.Visible = True
        renew_serial_communication_buttons()
    End Sub

    Public Sub State_label_set()
        If MainFORM.SerialPort.IsOpen Then
            MainFORM.label_StateConnect.Text = MainFORM.SerialPort.PortName & " is opening"
            MainFORM.label_StateConnect.BackColor = Color.GreenYellow
        Else
            MainFORM.label_StateConnect.Text = "Port is closing"
            MainFORM.label_StateConnect.BackColor = Color.Red
        End If
    End Sub

    ''' <summary>
    ''' With no line connected, buttons are disabled whatever nonactive_fix is; with a live line,
    ''' passing True skips the enabling branch, so buttons keep their current state.
    ''' </summary>
    Public Sub renew_serial_communication_buttons(Optional nonactive_fix As Boolean = False)
        If Not MainFORM.line_connecting Then
            ' Because these statuses are zeroed, a later connected refresh enables only the
            ' select-read and optional-command controls until flash_status or nvm_status become
            ' nonzero again.
            file_read.nvm_type = 0
            MainFORM.flash_status = 0
            MainFORM.nvm_status = 0
            MainFORM.Init_E_button.Enabled = False
            MainFORM.Init_F_button.Enabled = False
            MainFORM.Init_A_button.Enabled = False
            MainFORM.Start_Button.Enabled = False
            MainFORM.Stop_Button.Enabled = False
            MainFORM.IWC.Enabled = False
            MainFORM.ALL_read_button.Enabled = False
            MainFORM.sum_button.Enabled = False
            MainFORM.crc_button.Enabled = False
            SupportFORM.individual_write_button.Enabled = False
            SupportFORM.individual_Read_button.Enabled = False
            SupportFORM.name_write_button.Enabled = False
            SupportFORM.name_read_button.Enabled = False
            SupportFORM.select_read_Button.Enabled = False
            SupportFORM.select_read_Button_s.Enabled = False
            SupportFORM.optional_command_box.Enabled = False
            SupportFORM.optional_command_Button.Enabled = False
        End If
        If Not nonactive_fix AndAlso MainFORM.line_connecting Then
            If SupportFORM.Idv_name_box.Enabled Then
                SupportFORM.name_write_button.Enabled = True
            End If
            If SupportFORM.Idv_name_box.Enabled Then
                SupportFORM.name_read_button.Enabled = True
            End If
            ' For example, flash_status 1 enables only Init_E, while 2 enables both Init_E and
            ' Init_F.
            If MainFORM.flash_status <> 0 Then
                MainFORM.Init_E_button.Enabled = True
                file_read.nvm_type = file_read.file_type
            End If
            If MainFORM.flash_status = 2 Then
                MainFORM.Init_F_button.Enabled = True
            End If
            If MainFORM.nvm_status = 2 Then
                MainFORM.Init_A_button.Enabled = True
                ' Runs after the file_type assignment above, so nvm_status 2 wins and nvm_type
                ' ends as NVM even when flash_status is nonzero.
                file_read.nvm_type = MT.NVM
            End If
            ' Any nonzero nvm_status, whether 1 or 2, enables start, read-all and the individual
            ' read and write controls.
            If MainFORM.nvm_status <> 0 Then
                MainFORM.Start_Button.Enabled = True
                MainFORM.ALL_read_button.Enabled = True
                MainFORM.IWC.Enabled = True
                SupportFORM.individual_write_button.Enabled = True
                SupportFORM.individual_Read_button.Enabled = True
            End If
            SupportFORM.select_read_Button.Enabled = True
            SupportFORM.select_read_Button_s.Enabled = True
            SupportFORM.optional_command_box.Enabled = True
            SupportFORM.optional_command_Button.Enabled = True
            ' The checksum and CRC buttons need a non-null, non-empty array; otherwise this branch
            ' leaves their state as it was.
            If MainFORM.gs_file_data.check_sum_data IsNot Nothing AndAlso MainFORM.gs_file_data.check_sum_data.Length > 0 Then
                MainFORM.sum_button.Enabled = True
            End If
            If MainFORM.gs_file_data.crc_data IsNot Nothing AndAlso MainFORM.gs_file_data.crc_data.Length > 0 Then
                MainFORM.crc_button.Enabled = True
            End If
        End If
    End Sub


    Public Sub renew_port_buttons(Optional nonactive_fix As Boolean = False)
        ' True disables port open and close, baud-rate choice and file selection together; False
        ' re-enables all three.
        MainFORM.Port_IO_Button.Enabled = Not nonactive_fix
        MainFORM.Baudrates.Enabled = Not nonactive_fix
        MainFORM.file_select_button.Enabled = Not nonactive_fix
    End Sub
End Module
