' Talks to a device over a serial port from a Windows Forms window. It builds command frames,
' sends them with a trailing check byte, waits for replies and validates them. On top of that it
' runs memory write, read-back, checksum, CRC, initialisation, record dump and scripted command
' jobs. While idle, a timer polls the device through a cycle of identification commands to fill
' the connection label and status fields, and steps the baud rate down when the device stays
' silent. Buttons only set bits in Oprat: the next tick stops the timer and starts
' BackgroundWorker1, which handles one bit per run, and its completion handler restarts the timer,
' so queued steps run in turn. Most jobs go MakeTx, then Serial_send, then ResultRx, and leave
' their outcome in LastMsg, which is shown only once Oprat is empty.
Imports System.IO.Ports
Imports System.ComponentModel
Imports System.Threading

Public Class MainFORM
    ''' <summary>
    ''' Outcome of one exchange. data holds the bytes read, or the transmitted frame when nothing
    ''' was read. status is 0 when no valid reply came, 1 for a valid reply of the expected length,
    ''' and 2 for a NACK frame.
    ''' </summary>
    Structure st_rcv_data
        Public data() As Byte
        Public status As Integer
    End Structure
    ''' <summary>
    ''' Result text and icon left by a job until RunWorkerCompleted shows them; an icon of None
    ''' means there is nothing to show.
    ''' </summary>
    Structure st_msg
        Public sMsg As String
        Public vIco As MessageBoxIcon
    End Structure

    Public received_data(100) As Byte
    Public data_read_No As Integer
    Public line_connecting As Boolean
    Public gs_file_data As file_read.st_file_data
    Public id_ver As String
    ''' <summary>
    ''' Between ticks the value counts polls sent without any reply, 0 to 3. A tick sets it to 4
    ''' when bytes are waiting, which sends that tick down the receive branch. The tick that finds 3
    ''' resets the connection state.
    ''' </summary>
    Public timeout_status As Byte = 0   '0:success,4:serialDischarge, other:fail 
    ''' <summary>
    ''' flash_status and nvm_status are 0 before the poll has asked, 1 after the device NACKed the
    ''' probe and 2 after it accepted it. ComboSet receives flash_status + nvm_status * 10, e.g. 2 +
    ''' 2 * 10 = 22.
    ''' </summary>
    Public flash_status As Integer = 0
    Public nvm_status As Integer = 0
    ''' <summary>
    ''' One-shot guard so Update_Check runs at most once per program run.
    ''' </summary>
    Public update_check_finish As Boolean = False

    ''' <summary>
    ''' Queue of pending work as Oprt bits. Buttons OR bits in, DoWork clears the one it handled,
    ''' and a failed step clears all of them.
    ''' </summary>
    Public Oprat As Oprt = 0
    ''' <summary>
    ''' Option bits (fCRC, fIWC, fFmt) for the current queue. RunWorkerCompleted clears them once
    ''' Oprat is empty.
    ''' </summary>
    Public fMode As Md = 0
    ''' <summary>
    ''' Which memories Init_Memory targets: 1, 2 or 3 from the init buttons, or nvm_type when set by
    ''' IWC_Click.
    ''' </summary>
    Public init_opr As Integer
    Public LastMsg As st_msg
    ''' <summary>
    ''' Title captured at load, before the timer appends a product name, so later titles are rebuilt
    ''' from it instead of growing.
    ''' </summary>
    Public apr_name As String

    ''' <summary>
    ''' The port list is filled before the saved settings are applied.
    ''' </summary>
    Private Sub MainFORM_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        port_item_renew()
        button_control.portclose()
        settings_read()
        apr_name = Me.Text
    End Sub
    ''' <summary>
    ''' If opening fails, e.g. no port is selected so SelectedItem is Nothing, the error is shown
    ''' and the button keeps its label.
    ''' </summary>
    Private Sub Port_IO_Button_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Port_IO_Button.Click
        'Port open or close control by click event
        If SerialPort.IsOpen Then
            button_control.portclose()
        Else
            Try
                SerialPort.PortName = cmbPortName.SelectedItem.ToString()

                SerialPort.Open()
            Catch ex As Exception
                MessageBox.Show(ex.Message, "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Exit Sub
            End Try
            Port_IO_Button.Text = "CLOSE"
            button_control.State_label_set()
        End If
    End Sub
    ''' <summary>
    ''' Returns a configured but unshown open dialog. FilterIndex 2 preselects the all-files filter.
    ''' </summary>
    Function filediarog(ByVal initial_filename As String, ByVal initial_directory As String) As OpenFileDialog
        Dim optional_file As New OpenFileDialog() With {
            .FileName = initial_filename,
            .InitialDirectory = initial_directory,
            .Filter = "HTMLファイル(*.html;*.htm)|*.html;*.htm|すべてのファイル(*.*)|*.*",
            .FilterIndex = 2,
            .Title = "開くファイルを選択してください",
            .RestoreDirectory = True,
            .CheckFileExists = True,
            .CheckPathExists = True
        }
        Return optional_file
    End Function
    Private Sub file_select_button_Click(sender As Object, e As EventArgs) Handles file_select_button.Click
        Dim find_filename As String
        Dim find_directory As String
        ' GetFileName and GetDirectoryName throw on paths with invalid characters; empty strings
        ' then let the dialog open with its defaults.
        Try
            find_filename = System.IO.Path.GetFileName(filename_box.Text)
            find_directory = System.IO.Path.GetDirectoryName(filename_box.Text)
        Catch ex As Exception
            find_filename = ""
            find_directory = ""
        End Try
        Dim optional_file As OpenFileDialog = filediarog(find_filename, find_directory)

        'dialog OK then 
        If optional_file.ShowDialog() = DialogResult.OK Then
            filename_box.Text = optional_file.FileName   'get choosed file
            ' The parsed file goes into gs_file_data, which the write, read, check and scenario
            ' jobs all read.
            gs_file_data = file_read.file_reader(filename_box.Text)

            button_control.renew_serial_communication_buttons(False)
        End If
    End Sub

    ''' <summary>
    ''' Only file drops get the Copy effect, so any other drag is refused before DragDrop runs.
    ''' </summary>
    Private Sub Drop_frame_DragEnter(sender As Object, e As DragEventArgs) Handles MyBase.DragEnter
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub
    Private Sub MainFORM_DragDrop(sender As Object, e As DragEventArgs) Handles MyBase.DragDrop
        Dim arr As String() = CType(e.Data.GetData(DataFormats.FileDrop, False), String())

        ' Only the first dropped path is used. It is ignored unless it names an existing file and
        ' the Baudrates button is enabled.
        If Baudrates.Enabled = True And IO.File.Exists(arr(0)) Then
            filename_box.Text = arr(0)
            gs_file_data = file_read.file_reader(filename_box.Text)

            button_control.renew_serial_communication_buttons(False)
        End If
    End Sub

    ''' <summary>
    ''' Refreshes the port list only while the port is closed. The timer calls it on every tick, so
    ''' newly plugged adapters appear without a restart.
    ''' </summary>
    Private Sub port_item_renew()
        If Not SerialPort.IsOpen Then
            button_control.portclose()

            ' COMポート名のGetPort NameコマンドでCOMポート一覧を取得する	
            Dim num_of_port As String() = SerialPort.GetPortNames()
            Dim i As String
            Dim sel_port As String
            Try
                sel_port = CStr(cmbPortName.SelectedItem)
            Catch ex As Exception
                sel_port = ""
            End Try

            '	既存のアイテムを消す
            cmbPortName.Items.Clear()
            For Each i In num_of_port
                cmbPortName.Items.Add(i)   'usb to serial port 
            Next

            ' The previous choice is kept if that port still exists; otherwise the last listed
            ' port is selected, and an empty list selects nothing.
            If cmbPortName.FindStringExact(sel_port) >= 0 Then
                cmbPortName.SelectedIndex = cmbPortName.FindStringExact(sel_port)
            ElseIf cmbPortName.Items.Count > 0 Then
                cmbPortName.SelectedIndex = cmbPortName.Items.Count - 1
            End If
        End If
    End Sub

    Private Sub Button1_Click(sender As Object, e As EventArgs)
        BackgroundWorker1.CancelAsync()
    End Sub

    ''' <summary>
    ''' Builds a command frame without its check byte. Byte 0 is the frame length, which equals the
    ''' array length (e.g. 2 for case 0, 6 + SizeTx for case 7), byte 1 is the command code, and
    ''' 16-bit parameters go low byte first. Each case also sets SizeRx, the full reply length
    ''' including header and check byte, which Serial_send and the timer require for a valid reply.
    ''' </summary>
    Public Function MakeTx(SrInfo As ComDat) As Byte()
        Dim SndDat() As Byte

        Select Case SrInfo.Cmd
            Case 0
                ReDim SndDat(1)
                SndDat(0) = &H2
                SndDat(1) = &H43
                SrInfo.SizeRx = 2
            Case 1
                ReDim SndDat(4)
                SndDat(0) = &H5
                SndDat(1) = &H45
                ' Low byte then high byte, e.g. Adr &H1234 gives &H34, &H12.
                SndDat(2) = SrInfo.Adr Mod 256
                SndDat(3) = SrInfo.Adr \ 256
                SndDat(4) = SrInfo.DatTx(0)
                SrInfo.SizeRx = 2
            Case 2
                ReDim SndDat(4)
                SndDat(0) = &H5
                SndDat(1) = &H46
                SndDat(2) = &HF1
                SndDat(3) = &HFF
                SndDat(4) = SrInfo.Opr
                SrInfo.SizeRx = 2
            Case 3
                ReDim SndDat(1)
                SndDat(0) = &H2
                SndDat(1) = &H47
                SrInfo.SizeRx = 3
            Case 4
                ReDim SndDat(3)
                SndDat(0) = &H4
                SndDat(1) = &H49
                SndDat(2) = SrInfo.Adr Mod 256
                SndDat(3) = SrInfo.Adr \ 256
                SrInfo.SizeRx = 3
            Case 5
                ReDim SndDat(3)
                SndDat(0) = &H4
                SndDat(1) = &H4A
                SndDat(2) = SrInfo.Adr Mod 256
                SndDat(3) = SrInfo.Adr \ 256
                SrInfo.SizeRx = 3

                'by cmd(RMC x) --------------------------------------------------
            Case 6
                ReDim SndDat(3)
                SndDat(0) = &H4
                SndDat(1) = &H4B
                SndDat(2) = &H0     'KOMASTER
                SndDat(3) = &H0     '
                SrInfo.SizeRx = 3
            Case 7
                ReDim SndDat(5)
                ' The address is sent divided by 4, e.g. Adr &H400 becomes &H100, sent as 00 01.
                ' The frame grows at the ReDim below to hold SizeTx data bytes.
                SndDat(0) = 6 + SrInfo.SizeTx
                SndDat(1) = &H4B
                SndDat(2) = &H1     'RMC A (NVM write)
                SndDat(3) = &H0     '
                SndDat(4) = SrInfo.Adr \ 4 Mod 256
                SndDat(5) = SrInfo.Adr \ 4 \ 256
                ReDim Preserve SndDat(5 + SrInfo.SizeTx)
                ' Opr is the offset into DatTx where this frame's data starts, as in Cmd 12.
                Array.Copy(SrInfo.DatTx, SrInfo.Opr, SndDat, 6, SrInfo.SizeTx)
                SrInfo.SizeRx = 2
            Case 8
                ReDim SndDat(6)
                SndDat(0) = &H7
                SndDat(1) = &H4B
                SndDat(2) = &H2     'RMC B (NVM read)
                SndDat(3) = &H0     '
                SndDat(4) = SrInfo.SizeTx
                SndDat(5) = SrInfo.Adr \ 4 Mod 256
                SndDat(6) = SrInfo.Adr \ 4 \ 256
                ' Reply is header, SizeTx data bytes and the check byte, e.g. SizeTx 64 expects 66
                ' bytes; ResultRx copies the data from data(1).
                SrInfo.SizeRx = 2 + SrInfo.SizeTx
            Case 9
                ReDim SndDat(3)
                SndDat(0) = 4
                SndDat(1) = &H4B
                SndDat(2) = &H3     'RMC C (CRC get)
                SndDat(3) = &H0     '
                SrInfo.SizeRx = 6
            Case 10
                ReDim SndDat(3)
                SndDat(0) = 4
                SndDat(1) = &H4B
                SndDat(2) = &H4     'RMC K (NVM Init)
                SndDat(3) = SrInfo.Opr   '
                SrInfo.SizeRx = 3
            Case 11
                ReDim SndDat(2)
                SndDat(0) = 3
                SndDat(1) = &H4B
                SndDat(2) = &H5     'RMC R (NVM config?) good check
                SrInfo.SizeRx = 5
            Case 12
                ReDim SndDat(4)
                ' Five header bytes plus data, with the address here sent undivided, unlike case
                ' 7.
                SndDat(0) = 5 + SrInfo.SizeTx
                SndDat(1) = &H4B
                SndDat(2) = &H6     'RMC U (NVM Config)
                SndDat(3) = SrInfo.Adr Mod 256
                SndDat(4) = SrInfo.Adr \ 256
                ReDim Preserve SndDat(4 + SrInfo.SizeTx)
                Array.Copy(SrInfo.DatTx, SrInfo.Opr, SndDat, 5, SrInfo.SizeTx)
                SrInfo.SizeRx = 3
            Case 13
                ReDim SndDat(5)
                SndDat(0) = 6
                SndDat(1) = &H4B
                SndDat(2) = &H7     'RMC V (NVM Config)
                SndDat(3) = SrInfo.SizeTx
                SndDat(4) = SrInfo.Adr Mod 256
                SndDat(5) = SrInfo.Adr \ 256
                ' Reply carries data from data(2), so it is one byte longer than in case 8.
                SrInfo.SizeRx = 3 + SrInfo.SizeTx
            Case 14
                ReDim SndDat(2)
                SndDat(0) = &H3
                SndDat(1) = &H4B
                SndDat(2) = &H8     'RMC W (NVM error get?)
                SrInfo.SizeRx = 3
            Case 15
                ReDim SndDat(6)
                SndDat(0) = &H7
                SndDat(1) = &H4B
                SndDat(2) = &H9     'RMC X  (CRC get)
                SndDat(3) = SrInfo.Adr_st Mod 256
                SndDat(4) = SrInfo.Adr_st \ 256
                SndDat(5) = SrInfo.Adr_en Mod 256
                SndDat(6) = SrInfo.Adr_en \ 256
                SrInfo.SizeRx = 6

                'by Optional cmd ----------------------------------------------------------------------
            Case 16, 20
                ReDim SndDat(4)
                SndDat(0) = 5
                SndDat(1) = &H4B
                ' Commands 16 and 20 differ only in this sub-code byte; Opr follows as a 16-bit
                ' value.
                SndDat(2) = IIf(SrInfo.Cmd = 16, &HB, &HF)
                SndDat(3) = SrInfo.Opr Mod 256
                SndDat(4) = SrInfo.Opr \ 256
                ' ResultRx keeps SizeRx - 5 bytes starting at data(4): Opr 2 gives 30 bytes, Opr 5
                ' gives 1 byte, and any other Opr gives 4.
                Select Case SrInfo.Opr
                    Case 2
                        SrInfo.SizeRx = 35     'Oneshot Get ID value
                    Case 5
                        SrInfo.SizeRx = 6     'Oneshot Get ID value
                    Case Else
                        SrInfo.SizeRx = 9      '
                End Select

            Case 17, 19
                ReDim SndDat(6)
                SndDat(0) = 7
                SndDat(1) = &H4B
                SndDat(2) = IIf(SrInfo.Cmd = 17, &HC, &HE)
                SndDat(3) = SrInfo.Opr
                SndDat(4) = SrInfo.Adr Mod 256
                SndDat(5) = SrInfo.Adr \ 256
                SndDat(6) = SrInfo.Adr_st
                ' A valid reply is always 68 bytes, since Serial_send gives status 1 only for
                ' exactly SizeRx bytes. It carries a count at data(2), up to 64 data bytes from
                ' data(3), and the check byte.
                SrInfo.SizeRx = 68

                'by Special cmd ----------------------------------------------------------------------            
            Case 18
                ReDim SndDat(3)
                SndDat(0) = 4
                SndDat(1) = &H4B
                SndDat(2) = &HD     'RMC M (IWC?)
                SndDat(3) = SrInfo.Opr
                SrInfo.SizeRx = 3
            Case 21
                ReDim SndDat(3)
                SndDat(0) = &H4
                SndDat(1) = &H4B
                SndDat(2) = &H11     'RMC Q
                SndDat(3) = SrInfo.Opr
                SrInfo.SizeRx = 3

                'by cmd(RMS x) --------------------------------------------------
            Case 22
                ReDim SndDat(1)
                SndDat(0) = &H2
                SndDat(1) = &H4C
                SrInfo.SizeRx = 6

            Case 23
                ReDim SndDat(1)
                SndDat(0) = &H2
                SndDat(1) = &H55
                SrInfo.SizeRx = 18

            Case 24

                ReDim SndDat(1)
                SndDat(0) = &H2
                SndDat(1) = &H56
                SrInfo.SizeRx = 4
            Case 25
                ReDim SndDat(2)
                SndDat(0) = &H3
                SndDat(1) = &H58
                ' Sends a 16-byte row number, e.g. Adr &H1A5 gives &H1A; ResultRx then takes 16
                ' bytes from data(1).
                SndDat(2) = SrInfo.Adr \ &H10
                SrInfo.SizeRx = 18
            Case 26
                ReDim SndDat(5)
                SndDat(0) = 6
                SndDat(1) = &H65
                ' Start and end addresses, both low byte first; the reply carries a 32-bit value
                ' decoded by ResultRx.
                SndDat(2) = SrInfo.Adr_st Mod 256
                SndDat(3) = SrInfo.Adr_st \ 256
                SndDat(4) = SrInfo.Adr_en Mod 256
                SndDat(5) = SrInfo.Adr_en \ 256
                SrInfo.SizeRx = 6
            Case 27
                ReDim SndDat(5)
                SndDat(0) = 6
                SndDat(1) = &H66
                SndDat(2) = SrInfo.Adr_st Mod 256
                SndDat(3) = SrInfo.Adr_st \ 256
                SndDat(4) = SrInfo.Adr_en Mod 256
                SndDat(5) = SrInfo.Adr_en \ 256
                SrInfo.SizeRx = 4
            Case Else
                ' An unknown Cmd yields a single zero byte and leaves SizeRx unchanged.
                ReDim SndDat(0)
        End Select
        Return SndDat
    End Function

    ''' <summary>
    ''' Decodes a validated reply into SrInfo according to Cmd. data(0) is the header echo, so
    ''' fields start at data(1). Indexes assume the reply has the length MakeTx set in SizeRx;
    ''' commands not listed leave SrInfo unchanged.
    ''' </summary>
    Public Sub ResultRx(RcvDat As st_rcv_data, SrInfo As ComDat)
        Select Case SrInfo.Cmd
            Case 3
                SrInfo.Fdb = RcvDat.data(1)
            Case 6
                SrInfo.Fdb = RcvDat.data(1)
            Case 9, 26
                ' 32-bit little-endian value from bytes 1 to 4, e.g. 78 56 34 12 gives &H12345678.
                SrInfo.Csum = RcvDat.data(1) + RcvDat.data(2) * 256 + RcvDat.data(3) * 65536 + RcvDat.data(4) * 16777216
            Case 4, 5
                ReDim SrInfo.DatRx(0)
                SrInfo.DatRx(0) = RcvDat.data(1)
            Case 8
                ReDim SrInfo.DatRx(SrInfo.SizeTx - 1)
                Array.Copy(RcvDat.data, 1, SrInfo.DatRx, 0, SrInfo.SizeTx)
            Case 27
                SrInfo.Csum = RcvDat.data(1) + RcvDat.data(2) * 256
            Case 11
                ' Codes are tested in the order 1, 3, 2 over both bytes, so a reply holding 2 and
                ' 1 gives 1; with none of these present, 0.
                If RcvDat.data(2) = 1 Or RcvDat.data(3) = 1 Then
                    SrInfo.Fdb = 1
                ElseIf RcvDat.data(2) = 3 Or RcvDat.data(3) = 3 Then
                    SrInfo.Fdb = 3
                ElseIf RcvDat.data(2) = 2 Or RcvDat.data(3) = 2 Then
                    SrInfo.Fdb = 2 'if error data,cmd 11 return ff                              
                Else
                    SrInfo.Fdb = 0
                End If
            Case 13
                ReDim SrInfo.DatRx(SrInfo.SizeTx - 1)
                Array.Copy(RcvDat.data, 2, SrInfo.DatRx, 0, SrInfo.SizeTx)
            Case 15
                SrInfo.Csum = RcvDat.data(3) + RcvDat.data(4) * 256
                SrInfo.Fdb = RcvDat.data(2)
            Case 16, 20
                ' ReDim to SizeRx - 6 makes SizeRx - 5 elements, e.g. 30 for SizeRx 35.
                ReDim SrInfo.DatRx(SrInfo.SizeRx - 6)
                Array.Copy(RcvDat.data, 4, SrInfo.DatRx, 0, SrInfo.SizeRx - 5)

            Case 17, 19
                SrInfo.Fdb = RcvDat.data(2)
                ' At most 64 bytes are kept: a count of 10 gives DatRx(9), 200 gives DatRx(63),
                ' and 0 gives ReDim (-1), an empty array.
                ReDim SrInfo.DatRx(Math.Min(63, SrInfo.Fdb - 1))
                Array.Copy(RcvDat.data, 3, SrInfo.DatRx, 0, SrInfo.DatRx.Length)
            Case 22
                ' Four bytes shown highest first. Hex drops leading zeros, so "00" plus Right 2
                ' pads each one, e.g. bytes 0A 02 03 04 give "0403020A".
                SrInfo.Info = Strings.Right("00" & Hex(RcvDat.data(4)), 2) & Strings.Right("00" & Hex(RcvDat.data(3)), 2) & Strings.Right("00" & Hex(RcvDat.data(2)), 2) & Strings.Right("00" & Hex(RcvDat.data(1)), 2)
            Case 23
                ' Decimal of data(7) * 256 + data(6), kept to three digits: 5 gives "_V005", 300
                ' gives "_V300", 1234 gives "_V234".
                SrInfo.Info = "_V" & Strings.Right("000" & (RcvDat.data(7) * 256 + RcvDat.data(6)), 3)
            Case 24
                SrInfo.Info = Strings.Right("00" & Hex(RcvDat.data(2)), 2) & Strings.Right("00" & Hex(RcvDat.data(1)), 2)
            Case 25
                ReDim SrInfo.DatRx(15)
                Array.Copy(RcvDat.data, 1, SrInfo.DatRx, 0, 16)
        End Select
    End Sub

    ''' <summary>
    ''' Sends inputdata with its check byte appended and collects one reply, trying up to Retry + 1
    ''' times. Each attempt waits longer than the one before. The result's status tells the caller
    ''' whether the reply was valid, a NACK or missing; SrInfo.SizeRx must already be set by MakeTx.
    ''' </summary>
    Public Function Serial_send(inputdata() As Byte, SrInfo As ComDat, Optional logdataview As Boolean = True, Optional progress_form_view As Boolean = False) As st_rcv_data
        Dim SndDat() As Byte
        Dim Buftemp() As Byte
        Dim i As Integer

        Const fifo_delay As Integer = 65
        Const loop_delay As Integer = 2

        Dim same_count As Integer = 0
        Dim br2rcv As st_rcv_data

        ' One extra slot for the check byte written two lines below.
        ReDim SndDat(inputdata.Length)
        br2rcv.status = 0

        ' data starts as the sent frame, so callers that get status 0 without any read still
        ' receive an array.
        br2rcv.data = SndDat
        Array.Copy(inputdata, 0, SndDat, 0, inputdata.Length)
        SndDat(SndDat.Length - 1) = make_BCC(inputdata, inputdata.Length)

        ' The progress window counts attempts, 0 to Retry.
        If progress_form_view Then
            progress_form.ProgressBar1.Minimum = 0
            progress_form.ProgressBar1.Maximum = SrInfo.Retry
            progress_form.Show()
        End If

        For i = 0 To SrInfo.Retry
            If progress_form_view = True Then
                progress_form.Label1.Text = i & "/" & SrInfo.Retry
                progress_form.Label1.Update()
                progress_form.ProgressBar1.Value = i
            End If
            Try
                'Transmit ---------------------------------------                
                SerialPort.Write(SndDat, 0, SndDat.Length)
                ' The input buffer is cleared after the write, so leftovers from earlier exchanges
                ' are not taken as this reply.
                SerialPort.DiscardInBuffer()
                If logdataview = True Then              'ref log data (snd)
                    write_logdata(SndDat, SndDat.Length, "snd")
                End If

                'Receive ----------------------------------------
                Const first_delay As Integer = 127

                Dim buf_count As Integer = 0
                Dim buf_count_old_rep As Integer = 0
                Dim loop_count As Integer = 0
                ' Polls to wait before giving up grow by 65 per attempt: 127 on the first, 192 on
                ' the second, 257 on the third, each poll sleeping 2 ms.
                Dim delay As Integer = first_delay + fifo_delay * i
                Dim same_count_rep As Integer = 0

                ' The loop ends only after the poll budget is spent while the buffer is empty;
                ' while bytes are waiting it keeps polling until one of the read triggers below
                ' fires.
                While Not (loop_count > delay And buf_count = 0)
                    Thread.Sleep(loop_delay)

                    buf_count = SerialPort.BytesToRead
                    If buf_count > 0 Then
                        ' same_count_rep counts consecutive polls with an unchanged nonzero byte
                        ' count, i.e. the reply has stopped growing.
                        If buf_count = buf_count_old_rep Then
                            same_count_rep += 1
                        Else
                            same_count_rep = 0
                            buf_count_old_rep = buf_count
                        End If
                    End If

                    ' Read when exactly SizeRx bytes are waiting, when 2 bytes are stable for 2
                    ' polls (the NACK size), or when any count is stable for 4 polls.
                    If buf_count = SrInfo.SizeRx Or (buf_count = 2 And same_count_rep = 2) Or same_count_rep = 4 Then
                        same_count_rep = 0
                        buf_count_old_rep = 0

                        ReDim Buftemp(buf_count - 1)
                        SerialPort.Read(Buftemp, 0, buf_count)
                        br2rcv.data = Buftemp      'ref overall data

                        If logdataview = True Then          'ref log data (rcv)
                            write_logdata(Buftemp, Buftemp.Length, "rcv")
                        End If

                        ' Status 1 needs a matching header and check byte and exactly SizeRx
                        ' bytes; a well-formed reply of another length stays at 0 and uses up
                        ' retries.
                        If Check_normaly(SndDat, Buftemp) = True AndAlso buf_count = SrInfo.SizeRx Then        'Check_normaly & NG for SizeRx sequrity
                            br2rcv.status = 1
                            Exit For
                        ElseIf Check_nack(Buftemp) = True Then
                            br2rcv.status = 2
                        End If

                        ' same_count grows on every read reply that was not a success and is never
                        ' reset. An attempt that read nothing adds nothing and moves to the next
                        ' attempt.
                        same_count = same_count + 1
                        ' Each bad reply costs more than one attempt. With Retry 3, a bad reply at
                        ' i = 0 makes same_count 1 and 0 + 1 < 3 retries; another at i = 1 makes 1
                        ' + 2 < 3 false, so sending stops.
                        If i + same_count < SrInfo.Retry Then   ' fail and then save 1 time 'Transmit ----------- until i = SrInfo.Retry 
                            Exit While
                        Else
                            Exit For
                        End If
                    End If

                    loop_count = loop_count + 1
                End While
            Catch ex As Exception
                MessageBox.Show(ex.Message, "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                Return br2rcv
            End Try
        Next

        If progress_form_view = True Then
            progress_form.Hide()
        End If
        Return br2rcv
    End Function

    ''' <summary>
    ''' Formats bytes as two-digit hex joined by ", " after a "snd -&gt; :" or "rcv &lt;- :" prefix,
    ''' e.g. 02, 43, BA. Invoke runs DisplayText on the form's thread, which lets the
    ''' BackgroundWorker jobs log through the same path as the UI thread.
    ''' </summary>
    Public Sub write_logdata(logdata() As Byte, data_length As Integer, mode As String)
        Dim nDelegate As New DisplayTextDelegate(AddressOf DisplayText)
        Dim strMsg As String = ""

        If mode = "snd" Then
            strMsg = "snd -> :"
        Else
            strMsg = "rcv <- :"
        End If

        For i As Integer = 0 To data_length - 1
            strMsg += Strings.Right("00" & Hex(logdata(i)), 2)

            If i <> data_length - 1 Then
                strMsg += ", "
            End If
        Next
        strMsg += System.Environment.NewLine
        'Invoke
        Invoke(nDelegate, strMsg)
    End Sub

    ''' <summary>
    ''' A reply is valid when its first byte echoes the command byte of the sent frame (index 1,
    ''' after the length) and its last byte equals make_BCC of the bytes before it. snddata needs at
    ''' least 2 bytes.
    ''' </summary>
    Public Function Check_normaly(snddata() As Byte, rcvdata() As Byte) As Boolean
        Dim check_result As Boolean = False
        If snddata(1) = rcvdata(0) Then     'rcv header check
            If rcvdata(rcvdata.Length - 1) = make_BCC(rcvdata, rcvdata.Length - 1) Then 'rcv BCC is same calc BCC?
                check_result = True
            End If
        End If

        Return check_result
    End Function

    ''' <summary>
    ''' NACK is exactly the two bytes &amp;H15 &amp;HEA. &amp;HEA is make_BCC of the single byte
    ''' &amp;H15, so it is a one-byte frame with its own check byte.
    ''' </summary>
    Public Function Check_nack(byte_data() As Byte) As Boolean
        Dim result As Boolean

        If byte_data.Length = 2 Then
            If byte_data(0) = &H15 And byte_data(1) = &HEA Then
                result = True
            Else
                result = False
            End If
        Else
            result = False
        End If

        Return result
    End Function
    ''' <summary>
    ''' Ones' complement of the low 8 bits of the byte sum, e.g. 02 43: sum &amp;H45, &amp;HFF Xor
    ''' &amp;H45 = &amp;HBA, so the full frame is 02 43 BA.
    ''' </summary>
    Public Function make_BCC(byte_data() As Byte, length As Integer) As Byte
        Dim BCC As UInteger = 0

        For i As Integer = 0 To length - 1
            BCC = BCC + byte_data(i)
        Next

        BCC = &HFF And BCC
        BCC = &HFF Xor BCC

        Return BCC
    End Function

    ''' <summary>
    ''' Idle poll and job launcher. With the port open, each tick either starts the queued job,
    ''' sends the poll frame for the current slot rmc, or reads the reply the previous sends
    ''' produced and advances rmc. State persists across ticks in Static locals, so the cycle
    ''' resumes where it stopped; closing the port clears it all.
    ''' </summary>
    Private Sub timeout_timer_Tick(sender As Object, e As EventArgs) Handles timeout_timer.Tick
        Static rmc_count As Byte = 0
        Static rmc As Byte = 0
        Static port_label As String = ""
        Static apl_connected_version As String
        Static timecounter As Integer

        ' The refresh only acts while the port is closed.
        port_item_renew()

        ' Baud-scan countdown. It drops on each silent reset or unreadable reply while at most 7,
        ' goes back to 7 on a valid reply or while the port is closed, and switches the baud rate
        ' at 4, 2 and 0.
        Static baud_check_point_older As Integer = 7
        Static prod_name As String

        Dim baud_reset As Boolean = False
        ' Entries are Cmd numbers for MakeTx, e.g. &H18 is case 24 and &H10 case 16. rmc indexes
        ' this array, so slots 2 and 5 both use case 23.
        Dim poll_commands() As Byte = {&H18, &H16, &H17, &H8, &HB, &H17, &H10, &H14}  'cancel, RMC C, RMC D, RMC M , RMC Q, RMC D, RMS A (temporary), RMS U
        Dim rcvdata As st_rcv_data
        ' Opr 2 makes cases 16 and 20 expect 35-byte replies holding 30 name bytes; SizeTx 4 is
        ' the read size used by case 8.
        Dim tx_com As New ComDat With {.SizeTx = 4, .Cmd = poll_commands(rmc), .Opr = 2}

        If SerialPort.IsOpen Then
            Dim buf_count As Integer = SerialPort.BytesToRead
            ' Any waiting bytes mark this tick as a receive tick, whatever the count.
            If buf_count > 0 Then
                timeout_status = 4
            End If

            Dim CommandSend As Byte() = MakeTx(tx_com)
            Dim SndDat(CommandSend.Length) As Byte
            Array.Copy(CommandSend, 0, SndDat, 0, CommandSend.Length)
            SndDat(SndDat.Length - 1) = make_BCC(CommandSend, CommandSend.Length)

            'Receive ----------------------------------------
            If Oprat > 0 Then
                ' A queued job takes priority over polling; BGW_Control also disables this timer
                ' until the job finishes.
                BGW_Control()
            ElseIf timeout_status < 4 Then
                ' The same slot's frame is resent on every silent tick; write errors are ignored
                ' so polling continues.
                Try
                    'Transmit ---------------------------------------
                    SerialPort.Write(SndDat, 0, SndDat.Length)
                Catch ex As Exception
                End Try

                If baud_reset = True And prod_name = "" Then
                    write_logdata(SndDat, SndDat.Length, "snd")
                End If

                ' Reached on the fourth consecutive silent tick (statuses 0, 1, 2, 3). The
                ' connection is treated as lost, every learned value is cleared, and the status is
                ' set back to 0 and then counted to 1.
                If timeout_status = 3 Then
                    button_control.connect_label_reset()
                    rmc_count = 0
                    apl_connected_version = ""
                    id_ver = ""
                    port_label = ""
                    prod_name = ""
                    flash_status = 0
                    nvm_status = 0
                    timeout_status = 0

                    ' A silent reset also counts one step toward the next baud switch.
                    If baud_check_point_older <= 7 Then
                        baud_check_point_older -= 1
                    End If
                ElseIf apl_connected_version = "" Then
                    button_control.connect_label_reset()
                Else
                    button_control.connect_label_set(apl_connected_version)
                End If

                timeout_status += 1
            Else
                ' Reads exactly the count seen at the start of the tick; bytes arriving later are
                ' left for the next tick.
                Dim Buftemp(buf_count - 1) As Byte
                Try
                    SerialPort.Read(Buftemp, 0, buf_count)
                Catch ex As Exception
                End Try
                rcvdata.data = Buftemp      'ref overall data

                If baud_reset = True And prod_name = "" Then
                    write_logdata(Buftemp, Buftemp.Length, "rcv")
                End If

                ' Checked against the current slot's frame; rmc changes only in this branch, so it
                ' is the same command the earlier ticks sent.
                If Check_normaly(SndDat, Buftemp) = True Then
                    If tx_com.SizeRx = Buftemp.Length Then        'Check_normaly & NG for SizeRx sequrity
                        rcvdata.status = 1
                    End If
                End If

                ' " " marks that something was received but no version text has been set yet.
                If port_label = "" Then
                    port_label = " "
                End If

                If rcvdata.status = 1 Then
                    ResultRx(rcvdata, tx_com)

                    ' Slot 0 fills the label only while it is shorter than 8 characters, so slot
                    ' 1's 8-digit text is not replaced by slot 0's 4-digit one.
                    If rmc = 0 Then     'get apl version
                        If port_label.Length < 8 Then
                            port_label = tx_com.Info
                        End If
                    ElseIf rmc = 1 Then  'get library version
                        port_label = tx_com.Info
                    ElseIf rmc = 2 Or rmc = 5 Then  'get id version
                        id_ver = tx_com.Info
                    ElseIf rmc = 3 Then
                        flash_status = 2
                    ElseIf rmc = 4 Then     'NVM Init well
                        flash_status = 2
                        nvm_status = 2
                        SupportFORM.ComboSet(flash_status + nvm_status * 10)
                    Else
                        ' The name starts with a space and collects characters up to the first
                        ' zero byte; a lone " " means no name but still stops further name polls.
                        prod_name = " "     ' this prod_name is add ascii code 32 for init 

                        For i As Integer = 0 To tx_com.DatRx.Length - 1
                            If tx_com.DatRx(i) = 0 Then
                                Exit For
                            End If
                            prod_name = prod_name & Chr(tx_com.DatRx(i))
                        Next
                        If prod_name <> " " Then
                            Me.Text = apr_name & "   -" & prod_name & " -"
                        End If
                    End If
                    ' Any valid reply restores the baud countdown, unless a finished sweep left it
                    ' at 8.
                    If baud_check_point_older < 7 Then
                        baud_check_point_older = 7
                    End If
                ElseIf Check_nack(rcvdata.data) Then
                    If rmc = 3 Then
                        flash_status = 1
                    ElseIf rmc = 4 Then     'Ng? bad judge not check
                        nvm_status = 1
                        SupportFORM.ComboSet(flash_status + nvm_status * 10)
                    ElseIf rmc = 7 Then
                        prod_name = " "
                    End If
                ElseIf port_label = " " Then
                    ' An unreadable reply before any label was set counts toward the next baud
                    ' switch, like a silent reset.
                    If baud_check_point_older <= 7 Then
                        baud_check_point_older -= 1
                    End If
                Else
                    If rmc = 7 Then
                        prod_name = " "
                    End If
                End If

                ' The connection label is the version text followed by the ID text, e.g.
                ' "0403020A_V005".
                apl_connected_version = port_label & id_ver 'version label delete
                button_control.connect_label_set(apl_connected_version)

                ' rmc_count walks 0 to 7 and wraps; rmc is the slot actually used and may be
                ' remapped below.
                rmc_count += 1
                If rmc_count > 7 Then         ' Return first process (rmc A)
                    rmc_count = 0
                End If
                rmc = rmc_count

                ' Slots whose answer is already known are remapped to 0 or 1. Once everything is
                ' known, counts 0 to 7 map to 0, 1, 0, 1, 0, 1, 0, 1, so polling keeps only the
                ' two version commands.
                If (rmc = 2 Or rmc = 5) And id_ver <> "" Then    'Not check id label
                    rmc = rmc And 1
                End If
                If rmc = 3 And flash_status <> 0 Then    'Continue if flash_status = 0
                    rmc = 1
                End If
                If rmc = 4 And nvm_status <> 0 Then    'Continue if nvm_status = 0
                    rmc = 0
                End If
                If (rmc = 6 Or rmc = 7) And prod_name <> "" Then    'Not check id label
                    rmc = rmc And 1
                End If
                ' Marks the reply as consumed, so the next tick sends a poll again.
                timeout_status = 0
            End If

            ' Counts only ticks with the port closed; an open port keeps it at 0.
            timecounter = 0
        Else

            ' Port closed: every learned value is cleared so the next connection starts the slot
            ' cycle from 0.
            button_control.connect_label_reset()

            rmc_count = 0
            apl_connected_version = ""
            id_ver = ""
            port_label = ""
            prod_name = ""
            flash_status = 0
            nvm_status = 0
            timeout_status = 0

            timecounter += 1

            baud_check_point_older = 7
        End If

        ' After 10 consecutive closed-port ticks the update check runs, once per program run.
        If timecounter = 10 Then    ' fast baudrate connecting 5 sec
            timecounter = 0

            If update_check_finish = False Then
                update_check_finish = True
                Update_Check()
            End If
        End If

        ' Traced from 7, the countdown goes 6, 5, then 4 selects baud index 4, then 3, then 2
        ' selects index 2, then 1, then 0 selects index 0. At 0 it becomes 8, which is above 7, so
        ' the sweep stops until the port is closed.
        If baud_check_point_older < 5 Then
            If baud_check_point_older Mod 2 = 0 Then
                BaudrateBox.SelectedIndex = baud_check_point_older
                SerialPort.BaudRate = BaudrateBox.Text
            End If

            If baud_check_point_older = 0 Then
                baud_check_point_older = 8         'from 9600kbps
            End If
        End If

    End Sub

    ''' <summary>
    ''' Signature used by write_logdata to hand log text to DisplayText through Invoke.
    ''' </summary>
    Public Delegate Sub DisplayTextDelegate(ByVal strDisp As String)

    ''' <summary>
    ''' Only queues the request; the next timer tick starts the worker.
    ''' </summary>
    Private Sub Start_Button_Click(sender As Object, e As EventArgs) Handles Start_Button.Click
        Oprat = Oprat Or Oprt.Start_bt
    End Sub

    Private Sub ALL_read_button_Click(sender As Object, e As EventArgs) Handles ALL_read_button.Click
        Oprat = Oprat Or Oprt.AllRe_bt
    End Sub

    ''' <summary>
    ''' Marks the UI busy and starts one worker run; the timer is disabled so no poll traffic mixes
    ''' with the job's frames.
    ''' </summary>
    Public Sub BGW_Control()
        Stop_Button.Enabled = True
        Stop_Button.BackColor = Color.Yellow
        IWC.BackColor = Color.Yellow
        button_control.renew_serial_communication_buttons(True)
        button_control.renew_port_buttons(True)

        BackgroundWorker1.WorkerReportsProgress = True
        BackgroundWorker1.WorkerSupportsCancellation = True
        BackgroundWorker1.RunWorkerAsync(0)
        timeout_timer.Enabled = False
        timeout_status = 0
    End Sub

    ''' <summary>
    ''' Handles exactly one queued bit per run, in the order Init, Start, AllRe, Chec, SelRe, and
    ''' clears it. The remaining bits are started by the next timer tick after RunWorkerCompleted
    ''' re-enables the timer. For example Init|Start|Chec runs as three consecutive worker runs.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As DoWorkEventArgs) Handles BackgroundWorker1.DoWork
        Dim bgWorker As BackgroundWorker = DirectCast(sender, BackgroundWorker)
        Dim Result As Boolean = True
        If Oprat.HasFlag(Oprt.Init_bt) Then
            Result = Init_Memory(bgWorker, e)
            Oprat = (Oprat And (Not Oprt.Init_bt))
        ElseIf Oprat.HasFlag(Oprt.Start_bt) Then
            ' Start runs different jobs depending on the group box caption; jobs without a return
            ' value leave Result True.
            If GroupBox3.Text = "No5. NVM write" Then
                Result = Nvm_Write(bgWorker, e)
            ElseIf GroupBox3.Text = "No5. NVM read" Then
                Flight_Read(bgWorker, e)
            Else
                Command_Snr(bgWorker, e)
            End If
            Oprat = (Oprat And (Not Oprt.Start_bt))
        ElseIf Oprat.HasFlag(Oprt.AllRe_bt) Then
            Result = Nvm_Read(bgWorker, e)
            Oprat = (Oprat And (Not Oprt.AllRe_bt))
        ElseIf Oprat.HasFlag(Oprt.Chec_bt) Then
            If fMode.HasFlag(Md.fCRC) Then
                Result = Crc_Check(bgWorker, e)
            Else
                Result = Sum_Check(bgWorker, e)
            End If
            Oprat = (Oprat And (Not Oprt.Chec_bt))
        ElseIf Oprat.HasFlag(Oprt.SelRe_bt) Then
            Select_read(bgWorker, e)
            Oprat = (Oprat And (Not Oprt.SelRe_bt))
        End If

        ' A failed step drops every queued step, so an init-write-check chain stops at the first
        ' failure.
        If Result = False Then
            Oprat = 0
        End If
    End Sub

    Private Sub BackgroundWorker1_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles BackgroundWorker1.ProgressChanged
        progress_form.ProgressBar1.Value = e.ProgressPercentage
        progress_form.Label1.Update()  '進捗状況をラベルに表示
    End Sub

    ''' <summary>
    ''' A cancelled run with no error overrides the job's message with "Canceled".
    ''' </summary>
    Private Sub BackgroundWorker1_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles BackgroundWorker1.RunWorkerCompleted
        If e.Error Is Nothing Then
            If e.Cancelled = True Then
                LastMsg.sMsg = "Canceled"
                LastMsg.vIco = MessageBoxIcon.Exclamation
            End If
        End If

        button_control.renew_serial_communication_buttons(False)

        ' Results are shown, and the UI is returned to idle, only when no queued step remains;
        ' intermediate steps keep the busy state.
        If Oprat = 0 Then
            ' Nothing for an enum is its zero value, MessageBoxIcon.None, so a job that set no
            ' icon shows no box.
            If LastMsg.vIco <> Nothing Then
                If fMode.HasFlag(Md.fIWC) = True Then
                    If LastMsg.vIco = MessageBoxIcon.Information Then
                        ' Indexed by nvm_type, so nvm_type 1 gives "EEPROM", 2 "FLASH" and 3
                        ' "NVM".
                        Dim memory_names() As String = {"", "EEPROM", "FLASH", "NVM"}
                        LastMsg.sMsg = "OK!!" & vbLf & file_read.model_name & memory_names(file_read.nvm_type) & vbLf & "Initialize & Write & Check is completed."
                    End If
                End If

                Select Case LastMsg.vIco
                    Case MessageBoxIcon.Error
                        Me.BackColor = Color.Tomato
                    Case MessageBoxIcon.Information
                        Me.BackColor = Color.SpringGreen
                    Case Else
                        Me.BackColor = Color.Orange
                End Select

                MessageBox.Show(LastMsg.sMsg, "Result", MessageBoxButtons.OK, LastMsg.vIco)
                Me.BackColor = SystemColors.Control
            End If
            LastMsg.sMsg = ""
            LastMsg.vIco = Nothing
            button_control.renew_port_buttons(False)
            Stop_Button.Enabled = False
            Stop_Button.BackColor = SystemColors.ControlLight

            IWC.BackColor = SystemColors.ControlLight
            Simple_Status.Text = "Status"

            fMode = Nothing
        End If
        ' Runs after every worker run, so the next tick either starts the next queued step or
        ' resumes polling.
        timeout_timer.Enabled = True
    End Sub

    ''' <summary>
    ''' Only requests cancellation; each job checks CancellationPending between frames.
    ''' </summary>
    Private Sub Stop_Button_Click(sender As Object, e As EventArgs) Handles Stop_Button.Click
        BackgroundWorker1.CancelAsync()
    End Sub

    ''' <summary>
    ''' Writes gs_file_data.read_write_data to the device. Consecutive addresses are grouped into
    ''' one frame of up to buffer_size bytes, and a NACKed block is resent in 16- or 4-byte pieces.
    ''' Returns True only when every block was accepted; a lost connection aborts the rest.
    ''' </summary>
    Private Function Nvm_Write(bgWorker As BackgroundWorker, e As DoWorkEventArgs) As Boolean
        Dim SucsFlag As Boolean = False
        Dim Retd As st_rcv_data

        Dim i As Integer
        Dim sucs As Boolean = True
        Dim rnd As New Random
        Dim com_setd As New ComDat With {.Retry = 3}

        Dim byte_data() As Byte
        Dim j As Integer
        Dim begin_addr As Integer
        Dim data_array() As Byte
        Dim buffer_size As Integer
        Dim write_continue As Boolean = False

        ' A missing write table is a failure; an empty one counts as success and ends the chain
        ' step normally.
        If IsNothing(gs_file_data.read_write_data) Then
            LastMsg.sMsg = "The selected file have no write data."
            LastMsg.vIco = MessageBoxIcon.Exclamation
            Nvm_Write = SucsFlag
            Exit Function
        ElseIf gs_file_data.read_write_data.Length = 0 Then
            LastMsg.sMsg = "NVM writting data is nothing."
            LastMsg.vIco = MessageBoxIcon.Information

            SucsFlag = True
            Nvm_Write = SucsFlag
            Exit Function
        End If
        Simple_Status.Text = "Writing..."

        ' EEPROM writes go one byte per frame, others up to 64 bytes.
        Select Case file_read.nvm_type
            Case MT.EEPROM
                com_setd.Cmd = Cmmd.WeEp    'by byte
                buffer_size = 1
            Case MT.FLASH
                com_setd.Cmd = Cmmd.WeFl    'by block (64)
                buffer_size = 64
            Case Else
                com_setd.Cmd = Cmmd.WeCa   'by block (64)
                buffer_size = 64
        End Select
        ReDim data_array(buffer_size - 1)

        progress_form.ProgressBar1.Minimum = 0
        progress_form.ProgressBar1.Maximum = gs_file_data.read_write_data.Length - 1
        progress_form.Show()

        For i = 0 To gs_file_data.read_write_data.Length - 1
            If (SerialPort.IsOpen = False) Or (bgWorker.CancellationPending = True) Then
                e.Cancel = True
                progress_form.Hide()
                Nvm_Write = SucsFlag
                Exit Function
            Else
                progress_form.Label1.Text = i + 1 & "/" & gs_file_data.read_write_data.Length
                progress_form.ProgressBar1.Value = i
                progress_form.Label1.Update()
            End If

            begin_addr = gs_file_data.read_write_data(i).addr_high * 256 + gs_file_data.read_write_data(i).addr_low
            ' Random.Next(1, 254) excludes 254, so serial entries get a random byte from 1 to 253
            ' instead of the file value.
            data_array(j) = IIf(gs_file_data.read_write_data(i).is_serial, rnd.Next(1, 254), gs_file_data.read_write_data(i).main_Data)
            j += 1

            ' A block is flushed when it is full, at the last entry, or when the next entry's
            ' address is not this one plus 1.
            If i = gs_file_data.read_write_data.Length - 1 Or j = buffer_size Then
                write_continue = True
            ElseIf begin_addr <> gs_file_data.read_write_data(i + 1).addr_high * 256 + gs_file_data.read_write_data(i + 1).addr_low - 1 Then
                write_continue = True
            End If

            If write_continue = True Then
                com_setd.Opr = 0
                Dim buf_write_loop As Boolean = False
                Dim loop_ed_addr As Integer = begin_addr
                ' begin_addr moves back from the block's last address to its first, e.g. last
                ' address &H13F with j = 64 gives &H100.
                begin_addr -= (j - 1)

                Do
                    com_setd.SizeTx = j
                    com_setd.Adr = begin_addr
                    com_setd.DatTx = data_array

                    byte_data = MakeTx(com_setd)
                    Retd = Serial_send(byte_data, com_setd, True)

                    ' Status 0 means no usable reply at all, so the whole write is abandoned.
                    If Retd.status = 0 Then     'connection fail
                        sucs = False
                        Exit For
                    ElseIf Retd.status = 2 Then
                        If j > 4 Then
                            buf_write_loop = True

                            If j > 16 Then      'temporally shift (4 or 16)
                                j = 16
                            Else
                                j = 4
                            End If
                        Else
                            buf_write_loop = False
                            sucs = False
                            Exit Do
                        End If
                    ElseIf buf_write_loop = True And Retd.status = 1 Then
                        If com_setd.Adr + j > loop_ed_addr Then
                            buf_write_loop = False
                            Exit Do
                        Else
                            begin_addr = begin_addr + j
                            com_setd.Opr = com_setd.Opr + j
                            j = loop_ed_addr - begin_addr + 1
                        End If
                    End If
                Loop While buf_write_loop = True

                ' Fresh buffer per block so DatTx offsets start at 0 again.
                ReDim data_array(buffer_size - 1)
                j = 0
                write_continue = False
            End If
        Next

        ' sucs False with a final status 0 means the connection was lost; any other failure means
        ' some blocks were NACKed.
        If sucs = True Then
            LastMsg.sMsg = "NVM writting is finished!!"
            LastMsg.vIco = MessageBoxIcon.Information
            SucsFlag = True
        ElseIf Retd.status = 0 Then
            LastMsg.sMsg = "NVM writting is faled!"
            LastMsg.vIco = MessageBoxIcon.Error
        Else
            LastMsg.sMsg = "NVM writting is finished, but it's not all correctly!"
            LastMsg.vIco = MessageBoxIcon.Warning
        End If

        progress_form.Hide()
        Nvm_Write = SucsFlag
    End Function

    ''' <summary>
    ''' Reads back every address listed in ListView, using the same grouping and NACK fallback as
    ''' Nvm_Write. Each received byte goes into column 3 and is compared with the expected value in
    ''' column 1. Returns True only if all reads succeeded and every mismatch was on a row whose
    ''' expected text starts with "S".
    ''' </summary>
    Private Function Nvm_Read(bgWorker As BackgroundWorker, e As DoWorkEventArgs) As Boolean
        Dim SucsFlag As Boolean = False
        Dim byte_data() As Byte
        Dim Retd As st_rcv_data

        Dim i As Integer
        Dim sucs As Boolean = True
        Dim com_setd As New ComDat With {.Retry = 2}
        Dim begin_addr As Integer
        Dim j As Integer
        Dim line_no As Integer
        Dim loop_ed_addr As Integer
        Dim buffer_size As Integer
        Dim fc_read_continue As Boolean = False
        Dim k As Integer
        Dim no_compare As Boolean = True

        If ListView.Items.Count = 0 Then
            LastMsg.sMsg = "The selected file have no read data."
            LastMsg.vIco = MessageBoxIcon.Exclamation
            Nvm_Read = SucsFlag
            Exit Function
        Else
            Simple_Status.Text = "Checking..."

            Select Case file_read.nvm_type
                Case MT.EEPROM
                    com_setd.Cmd = Cmmd.ReEp    'by byte
                    buffer_size = 1
                Case MT.FLASH
                    com_setd.Cmd = Cmmd.ReFl   'by block (64)
                    buffer_size = 64
                Case Else
                    com_setd.Cmd = Cmmd.ReCa   'by block (64)
                    buffer_size = 64
            End Select
            progress_form.ProgressBar1.Minimum = 0
            progress_form.ProgressBar1.Maximum = ListView.Items.Count - 1
            progress_form.Show()
            ListView.BeginUpdate()
            For i = 0 To ListView.Items.Count - 1
                If (SerialPort.IsOpen = False) Or (bgWorker.CancellationPending = True) Then
                    e.Cancel = True
                    progress_form.Hide()
                    ListView.EndUpdate()
                    Nvm_Read = SucsFlag
                    Exit Function
                Else
                    progress_form.Label1.Text = i + 1 & "/" & ListView.Items.Count
                    progress_form.ProgressBar1.Value = i
                    progress_form.Label1.Update()

                    ' ListView row i is taken to be read_write_data(i); the grouping reads
                    ' addresses from the file data while results go to the rows.
                    begin_addr = gs_file_data.read_write_data(i).addr_high * 256 + gs_file_data.read_write_data(i).addr_low
                    j += 1

                    If i = gs_file_data.read_write_data.Length - 1 Or j = buffer_size Then
                        fc_read_continue = True
                    ElseIf begin_addr <> gs_file_data.read_write_data(i + 1).addr_high * 256 + gs_file_data.read_write_data(i + 1).addr_low - 1 Then
                        fc_read_continue = True
                    End If

                    If fc_read_continue Then

                        Dim buf_read_loop As Boolean = False
                        loop_ed_addr = begin_addr
                        begin_addr -= (j - 1)

                        Do
                            com_setd.SizeTx = j
                            com_setd.Adr = begin_addr

                            byte_data = MakeTx(com_setd)

                            Retd = Serial_send(byte_data, com_setd, True)
                            If Retd.status = 0 Then     'connection fail
                                sucs = False
                                Exit For
                            ElseIf Retd.status = 2 Then
                                If j > 4 Then
                                    buf_read_loop = True

                                    If j > 16 Then      'temporally shift (4 or 16)
                                        j = 16
                                    Else
                                        j = 4
                                    End If
                                    Continue Do
                                ElseIf com_setd.Cmd = Cmmd.ReEp Then
                                    buf_read_loop = True
                                    com_setd.Cmd = 5
                                Else
                                    buf_read_loop = False
                                    sucs = False
                                    Exit Do
                                End If
                            Else        'Connection success
                                ResultRx(Retd, com_setd)
                                ' Row of the last byte in this piece, e.g. rows 10 to 25 at &H200
                                ' to &H20F with i = 25: after a NACK, j = 4 at &H200 gives 25 -
                                ' (15 - 4 + 1) = 13, so rows 10 to 13 are filled.
                                line_no = i - (loop_ed_addr - begin_addr - j + 1)

                                For k = j - 1 To 0 Step -1
                                    ListView.Items(line_no - k).SubItems(3).Text = Strings.Right("00" & Hex(com_setd.DatRx(j - k - 1)), 2)

                                    ' The comparison is text against text, so the expected column
                                    ' must hold the same two-digit uppercase hex to match.
                                    If ListView.Items(line_no - k).SubItems(3).Text <> ListView.Items(line_no - k).SubItems(1).Text Then
                                        ListView.Items(line_no - k).BackColor = Color.Red

                                        ' Mismatches on rows whose expected text starts with "S"
                                        ' are coloured red but do not fail the step.
                                        If Strings.Left(ListView.Items(line_no - k).SubItems(1).Text, 1) <> "S" Then
                                            no_compare = False
                                        End If
                                    Else
                                        ListView.Items(line_no - k).BackColor = SystemColors.InactiveCaption
                                    End If
                                Next

                                If buf_read_loop = True Then
                                    If com_setd.Adr + j > loop_ed_addr Then
                                        buf_read_loop = False
                                        Exit Do
                                    Else
                                        begin_addr = begin_addr + j
                                        j = loop_ed_addr - begin_addr + 1
                                    End If

                                End If
                            End If

                        Loop While buf_read_loop = True

                        j = 0
                        fc_read_continue = False
                    End If

                End If

            Next
            progress_form.Hide()
            ListView.EndUpdate()

            ' Even with mismatches the message is Information, but the False result stops any
            ' queued steps.
            If sucs = True Then
                LastMsg.sMsg = "All reading is finished!!"
                LastMsg.vIco = MessageBoxIcon.Information
                If no_compare = True Then
                    SucsFlag = True
                End If
            ElseIf Retd.status = 0 Then
                LastMsg.sMsg = "All reading is faled!"
                LastMsg.vIco = MessageBoxIcon.Error
            Else
                LastMsg.sMsg = "All reading is finished, but it's not all correctly!"
                LastMsg.vIco = MessageBoxIcon.Warning
            End If
        End If

        Nvm_Read = SucsFlag
    End Function

    ''' <summary>
    ''' Queues a check; without fCRC set, DoWork runs Sum_Check.
    ''' </summary>
    Private Sub sum_button_Click(sender As Object, e As EventArgs) Handles sum_button.Click
        Oprat = Oprat Or Oprt.Chec_bt
    End Sub

    ''' <summary>
    ''' Asks the device for a 32-bit sum over each range in check_sum_data (command 26) and compares
    ''' it with the file's value. OK only if every range matched and at least one range exists.
    ''' </summary>
    Private Function Sum_Check(bgWorker As BackgroundWorker, e As DoWorkEventArgs) As Boolean
        Dim SucsFlag As Boolean = False

        Dim byte_data() As Byte
        Dim Retd As st_rcv_data
        Dim com_setd As New ComDat With {.Retry = 2, .Cmd = 26}
        Dim i As Integer
        Dim filed_data As Integer
        Dim data_display As String = ""
        Dim succussed As Integer

        Simple_Status.Text = "Checking..."

        For i = 0 To gs_file_data.check_sum_data.Length - 1
            com_setd.Adr_st = gs_file_data.check_sum_data(i).addr_start
            com_setd.Adr_en = gs_file_data.check_sum_data(i).addr_end
            filed_data = gs_file_data.check_sum_data(i).main_Data
            byte_data = MakeTx(com_setd)

            Retd = Serial_send(byte_data, com_setd, True)

            ' Cancellation and port loss are checked after each exchange; returning early leaves
            ' LastMsg unchanged.
            If (SerialPort.IsOpen = False) Or (bgWorker.CancellationPending = True) Then
                Sum_Check = SucsFlag
                Exit Function
            End If

            If Retd.status = 0 Or Retd.status = 2 Then     'connection fail
                data_display += vbNewLine & "Addr " & Hex(com_setd.Adr_st) & " to " & Hex(com_setd.Adr_en) & vbNewLine & "PC could't received data correctly" & vbNewLine
            Else
                ResultRx(Retd, com_setd)
                data_display += vbNewLine & "Addr " & Hex(com_setd.Adr_st) & " to " & Hex(com_setd.Adr_en) & vbNewLine
                data_display += "file data is " & Hex(filed_data) & vbNewLine & "rcv  data is " & Hex(com_setd.Csum) & vbNewLine

                If com_setd.Csum = filed_data Then
                    succussed = succussed + 1
                End If
            End If
        Next
        ' An empty range list gives 0 = 0 but fails the second test, so it reports NG.
        If succussed = gs_file_data.check_sum_data.Length And succussed > 0 Then
            LastMsg.sMsg = "OK!!" & data_display
            LastMsg.vIco = MessageBoxIcon.Information
            SucsFlag = True
        Else
            LastMsg.sMsg = "NG!! " & data_display
            LastMsg.vIco = MessageBoxIcon.Error
        End If

        Sum_Check = SucsFlag
    End Function
    ''' <summary>
    ''' Queues a check and selects the CRC variant.
    ''' </summary>
    Private Sub crc_button_Click(sender As Object, e As EventArgs) Handles crc_button.Click
        Oprat = Oprat Or Oprt.Chec_bt
        fMode = fMode Or Md.fCRC
    End Sub

    ''' <summary>
    ''' Compares a 16-bit value per range in crc_data with the file. The command depends on
    ''' nvm_type, and for NVM the device can answer busy, which is polled. The serial number read
    ''' from the device is appended to the result.
    ''' </summary>
    Private Function Crc_Check(bgWorker As BackgroundWorker, e As DoWorkEventArgs) As Boolean
        Dim SucsFlag As Boolean = False

        Dim byte_data() As Byte
        Dim Retd As st_rcv_data
        Dim com_setd As New ComDat With {.Retry = 2}
        Dim i As Integer
        Dim filed_data As Integer
        Dim data_display As String = ""
        Dim succussed As Integer

        Dim retry_count As Integer
        Dim read_serialNo As String

        Simple_Status.Text = "Checking..."

        ' For NVM, command 14 is sent first and the board gets 800 ms before CRCs are
        ' requested.
        If file_read.nvm_type = MT.NVM Then
            com_setd.Cmd = 14                            'NVM check
            byte_data = MakeTx(com_setd)
            Retd = Serial_send(byte_data, com_setd, True)

            If Retd.status = 0 Or Retd.status = 2 Then     'connection fail
                LastMsg.sMsg = "PC could't received data correctly"
                LastMsg.vIco = MessageBoxIcon.Error
                Crc_Check = SucsFlag
                Exit Function
            End If

            Thread.Sleep(800)   'wait for CRC calcuration (800 msec)
        End If

        ' For NVM, command 14 above was sent first; only command 15's reply sets Fdb among the
        ' three, so busy and error handling applies to NVM.
        Select Case file_read.nvm_type
            Case MT.EEPROM
                com_setd.Cmd = 27 'CRC16 eeprom
            Case MT.FLASH
                com_setd.Cmd = 9 'CRC16 flash
            Case Else
                com_setd.Cmd = 15 'CRC16 nvm
        End Select

        For i = 0 To gs_file_data.crc_data.Length - 1
            com_setd.Adr_st = gs_file_data.crc_data(i).addr_start
            com_setd.Adr_en = gs_file_data.crc_data(i).addr_end
            filed_data = gs_file_data.crc_data(i).main_Data

            byte_data = MakeTx(com_setd)
            ' One range is repeated while the device answers busy (Fdb 2).
            Do
                Retd = Serial_send(byte_data, com_setd, True)

                If (SerialPort.IsOpen = False) Or (bgWorker.CancellationPending = True) Then
                    Crc_Check = SucsFlag
                    Exit Function
                End If

                If Retd.status = 0 Or Retd.status = 2 Then     'connection fail
                    data_display += vbNewLine & "Addr " & Hex(com_setd.Adr_st) & " to " & Hex(com_setd.Adr_en) & vbNewLine & "PC could't received data correctly"

                Else
                    ResultRx(Retd, com_setd)

                    ' Values are shown as 4 hex digits, e.g. &H3A gives "003A".
                    If com_setd.Fdb = 0 Then   'cmd 15 normal feedback
                        data_display += vbNewLine & "Addr " & Hex(com_setd.Adr_st) & " to " & Hex(com_setd.Adr_en) & vbNewLine
                        data_display += "file data is " & Strings.Right("000" & Hex(filed_data), 4) & vbNewLine & "rcv data is " & Strings.Right("000" & Hex(com_setd.Csum), 4) & vbNewLine

                        If com_setd.Csum = filed_data Then
                            succussed = succussed + 1
                        End If
                    ElseIf com_setd.Fdb = 1 Then  'nvm error
                        ' The error text replaces all accumulated range text.
                        data_display = "NVM error"
                        Exit Do
                    ElseIf com_setd.Fdb = 2 Then   'check busy?
                        Thread.Sleep(400)
                        ' retry_count is checked before the increment, so Time Out comes on the
                        ' 12th busy reply, after about 12 × 400 ms. It is not reset between
                        ' ranges, so busy replies add up across the whole check.
                        If retry_count > 10 Then      '400*10 = 4 sec
                            data_display = "Time Out"
                            Exit Do
                        End If
                        retry_count = retry_count + 1
                    End If
                End If
            Loop While com_setd.Fdb = 2
        Next

        ' Runs whatever the check outcome, so the serial number appears on both OK and NG.
        read_serialNo = read_serial_code()

        If succussed = gs_file_data.crc_data.Length And succussed > 0 Then
            LastMsg.sMsg = "OK!!" & data_display & vbNewLine & read_serialNo
            LastMsg.vIco = MessageBoxIcon.Information
            SucsFlag = True
        Else
            LastMsg.sMsg = "NG!! " & data_display & vbNewLine & read_serialNo
            LastMsg.vIco = MessageBoxIcon.Error
        End If

        Crc_Check = SucsFlag
    End Function

    ''' <summary>
    ''' Reads the bytes at rows labelled "Serial_0" to "Serial_3" and returns them highest slot
    ''' first, e.g. "serialNo is 12  34  56  78". Returns "" if no such row exists, and a slot stays
    ''' empty when its read fails.
    ''' </summary>
    Public Function read_serial_code() As String
        Dim final_code As String = ""
        Dim byte_data() As Byte
        Dim Retd As st_rcv_data

        Dim com_setd As New ComDat With {.Retry = 1}
        Dim i As Integer
        Dim num_d As Long
        Dim serial_code_read As Boolean = False
        Dim serial_code As String()
        Dim comp_char As String

        Select Case file_read.nvm_type
            Case MT.EEPROM
                com_setd.Cmd = Cmmd.ReEp    'by byte
                com_setd.SizeTx = 1
            Case MT.FLASH
                com_setd.Cmd = Cmmd.ReFl   'by block (64)
                com_setd.SizeTx = 4
            Case Else
                com_setd.Cmd = Cmmd.ReCa   'by block (64)
                com_setd.SizeTx = 1
        End Select
        ReDim serial_code(3)

        For i = 0 To ListView.Items.Count - 1
            comp_char = ListView.Items(i).SubItems(1).Text
            If Strings.Left(comp_char, 7) = "Serial_" Then
                serial_code_read = True

                com_setd.Adr = gs_file_data.read_write_data(i).addr_high * 256 + gs_file_data.read_write_data(i).addr_low
                byte_data = MakeTx(com_setd)

                Retd = Serial_send(byte_data, com_setd, True)

                If Retd.status = 1 Then      'connection succsess
                    ResultRx(Retd, com_setd)
                    For num_d = 0 To 3 Step 1
                        ' The row text's last character selects the slot 0 to 3.
                        If Strings.Right(comp_char, 1) = num_d Then
                            ' The reply block starts at an address that is a multiple of SizeTx,
                            ' so Adr Mod SizeTx picks the byte, e.g. SizeTx 4 and Adr &H103 give
                            ' DatRx(3); with SizeTx 1 it is always DatRx(0).
                            serial_code(num_d) = Strings.Right("00" & Hex(com_setd.DatRx(com_setd.Adr Mod com_setd.SizeTx)), 2)
                        End If
                    Next
                End If
            End If
        Next

        If serial_code_read = True Then
            final_code = "serialNo is " & serial_code(3) & "  " & serial_code(2) & "  " & serial_code(1) & "  " & serial_code(0)
        End If

        Return final_code
    End Function
    ''' <summary>
    ''' Runs on the form's thread through Invoke and appends one log line to the support window.
    ''' </summary>
    Private Sub DisplayText(ByVal strDisp As String)
        SupportFORM.SndTextBox.AppendText(strDisp)
    End Sub

    ''' <summary>
    ''' Refills the support window from saved settings and the loaded file before showing it again.
    ''' </summary>
    Private Sub support_button_Click(sender As Object, e As EventArgs) Handles support_button.Click
        Static visible_form As Boolean = False
        SupportFORM.Hide()

        SupportFORM.Combo_Disp.SelectedIndex = My.Settings.Dec_or_Hex
        ' The saved addresses are shown padded to at least 4 digits, in decimal or hex according
        ' to Dec_or_Hex.
        SupportFORM.select_read_st_addr_box.Text = CStr(IIf(My.Settings.Dec_or_Hex = 0, My.Settings.Select_Adr_Begin, Hex(My.Settings.Select_Adr_Begin))).PadLeft(4, "0"c)
        SupportFORM.select_read_en_addr_box.Text = CStr(IIf(My.Settings.Dec_or_Hex = 0, My.Settings.Select_Adr_End, Hex(My.Settings.Select_Adr_End))).PadLeft(4, "0"c)
        SupportFORM.ComboSet(My.Settings.TrgMem_G)

        ' If the file has no name list (name_data is Nothing or empty), indexing throws and the
        ' name box is disabled instead.
        Try
            SupportFORM.Idv_name_box.Text = gs_file_data.name_data(0)

            Dim acsc As New System.Windows.Forms.AutoCompleteStringCollection()
            acsc.AddRange(gs_file_data.name_data)
            SupportFORM.Idv_name_box.AutoCompleteCustomSource = acsc
        Catch ex As Exception
            SupportFORM.Idv_name_box.Enabled = False
        End Try

        SupportFORM.Show()
    End Sub

    ''' <summary>
    ''' Finds the next row whose read value (column 3) differs from the expected one (column 1),
    ''' starting after the selected row and wrapping around; e.g. 5 rows with row 2 selected checks
    ''' 3, 4, 0, 1, 2.
    ''' </summary>
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        Dim current_No As Integer
        Dim checking_No As Integer
        Dim i As Integer

        If ListView.Items.Count = 0 Then
            MsgBox("No item exist")
            Exit Sub
        End If

        If ListView.SelectedItems.Count > 0 Then
            current_No = ListView.SelectedItems.Item(0).Index + 1
        Else
            current_No = 0
        End If

        ' Starting at 0 when nothing is selected makes one full pass from the first row.
        For i = 0 To ListView.Items.Count - 1
            If current_No + i > ListView.Items.Count - 1 Then
                checking_No = current_No + i - ListView.Items.Count
            Else
                checking_No = current_No + i
            End If

            If ListView.Items(checking_No).SubItems(3).Text <> ListView.Items(checking_No).SubItems(1).Text Then
                ListView.EnsureVisible(checking_No)

                ListView.SelectedItems.Clear()
                ListView.Items(checking_No).Selected = True
                ListView.Items(checking_No).Focused = True

                ListView.Select()
                Exit Sub
            End If

        Next
        ' With no difference, the last row checked is selected again: the originally selected row,
        ' or the last row when none was selected.
        ListView.Items(checking_No).Selected = True
        ListView.Items(checking_No).Focused = True
        ListView.Select()
        MsgBox("No difference.")
    End Sub

    Private Sub ListView_SelectedIndexChanged(sender As Object, e As EventArgs) Handles ListView.SelectedIndexChanged
        If ListView.SelectedItems.Count > 0 Then
            Dim window_addr As String

            If My.Settings.Dec_or_Hex = 0 Then
                ' Row text is hex, and decimal display converts it, e.g. "01A0" gives "0416" and
                ' "2710" gives "10000".
                window_addr = Format(CInt("&H" & ListView.SelectedItems(0).Text), "0000")
            Else
                window_addr = ListView.SelectedItems(0).Text
            End If

            SupportFORM.Idv_addr_box.Text = window_addr
            SupportFORM.write_data_box.Text = ListView.SelectedItems(0).SubItems(1).Text
        End If
    End Sub
    ''' <summary>
    ''' init_opr 1 = EEPROM; the job runs on the next tick.
    ''' </summary>
    Private Sub Init_E_button_Click(sender As Object, e As EventArgs) Handles Init_E_button.Click
        init_opr = 1    'init eeprom
        Oprat = Oprat Or Oprt.Init_bt
    End Sub
    Private Sub Init_F_button_Click(sender As Object, e As EventArgs) Handles Init_F_button.Click
        init_opr = 2    'init flash and eeprom
        Oprat = Oprat Or Oprt.Init_bt
    End Sub
    Private Sub Init_A_button_Click(sender As Object, e As EventArgs) Handles Init_A_button.Click
        init_opr = 3    'init all memories
        Oprat = Oprat Or Oprt.Init_bt
    End Sub
    ''' <summary>
    ''' Sends one init request chosen by init_opr and by whether the NVM probe succeeded (nvm_status
    ''' 2). If that request is accepted with Fdb 0, it polls for completion up to 100 times, 400 ms
    ''' apart. Returns True on completion, or when the device answers NACK after enough polls.
    ''' </summary>
    Private Function Init_Memory(bgWorker As BackgroundWorker, e As DoWorkEventArgs) As Boolean
        Dim SucsFlag As Boolean = False
        Dim init_pcess As Integer = 100
        Dim Retd As st_rcv_data

        progress_form.Show()
        progress_form.ProgressBar1.Minimum = 0
        progress_form.ProgressBar1.Maximum = init_pcess
        progress_form.Label1.Text = 0 & "/" & init_pcess
        progress_form.Label1.Update()

        Dim i As Integer
        Dim sucs As Boolean = False
        Dim byte_data() As Byte
        Dim com_setd As New ComDat With {.Retry = 2}
        Dim init_wait_msec As Integer = 400
        Dim Init_retry As Integer = 8

        Dim done_init As String() = {"ALL", "EEPROM", "FLASH", "NVM"}
        Simple_Status.Text = done_init(file_read.nvm_type) & " Initializing..."

        ' init_opr 2 lowers the NACK-count threshold to 5 polls; the others use 8.
        Select Case init_opr
            Case 1
                com_setd.Cmd = IIf(nvm_status = 2, RMC.K04, RMC.C)  'init EEPROM
                com_setd.Opr = 1
            Case 2
                com_setd.Cmd = IIf(nvm_status = 2, RMC.K04, RMC.K00)  'init EEPROM and Flash
                com_setd.Opr = 2
                Init_retry = 5
            Case Else
                com_setd.Cmd = RMC.K04    'init all memory
        End Select

        byte_data = MakeTx(com_setd)
        Retd = Serial_send(byte_data, com_setd, True)

        ' Fdb is whatever ResultRx decoded for the chosen command; only Fdb 0 starts the
        ' completion poll.
        If Retd.status = 1 Then
            ResultRx(Retd, com_setd)
            If com_setd.Fdb = 0 Then
                ' Retry 0 makes each poll a single attempt, so the 400 ms sleep paces the polling.
                com_setd.Retry = 0
                Select Case init_opr
                    Case 1
                        com_setd.Cmd = IIf(nvm_status = 2, RMC.K05, RMC.G)
                    Case Else
                        com_setd.Cmd = RMC.K05
                End Select

                byte_data = MakeTx(com_setd)

                ' Cancellation and port loss are checked after each sleep; reaching 100 polls
                ' without a decision reports failure.
                For i = 1 To init_pcess
                    progress_form.Label1.Text = i & "/" & init_pcess
                    progress_form.Label1.Update()
                    progress_form.ProgressBar1.Value = i

                    Thread.Sleep(init_wait_msec)

                    If (SerialPort.IsOpen = False) Or (bgWorker.CancellationPending = True) Then
                        e.Cancel = True
                        progress_form.Hide()
                        Init_Memory = SucsFlag
                        Exit Function
                    End If

                    Retd = Serial_send(byte_data, com_setd, True)
                    ' A NACK before the threshold poll is ignored and polling continues; from that
                    ' poll on, it counts as success.
                    If Retd.status = 2 Then                                     'TimeOut
                        If i >= Init_retry Then
                            sucs = True
                            Exit For
                        End If
                    ElseIf Retd.status = 1 Then
                        ResultRx(Retd, com_setd)
                        ' Fdb 1 keeps polling, Fdb 3 ends as failed, and any other value ends as
                        ' success; a missing reply (status 0) keeps polling.
                        If com_setd.Fdb = 1 Then                                'error continue
                        ElseIf com_setd.Fdb = 3 Then                               'command Accept and end
                            sucs = False
                            Exit For
                        Else
                            sucs = True
                            Exit For
                        End If
                    End If
                Next
            End If
        Else
            sucs = False
        End If

        ' The bar is forced to full whatever the outcome.
        progress_form.Label1.Text = init_pcess & "/" & init_pcess
        progress_form.Label1.Update()
        progress_form.ProgressBar1.Value = init_pcess

        If sucs = True Then
            ' The memory name is indexed by Opr: 1 gives "EEPROM", 2 gives "FLASH".
            LastMsg.sMsg = "OK!!  " & done_init(com_setd.Opr) & " Initialization is successed!!"
            LastMsg.vIco = MessageBoxIcon.Information
            SucsFlag = True
        Else
            LastMsg.sMsg = done_init(com_setd.Opr) + "  Initialization is failed"
            LastMsg.vIco = MessageBoxIcon.Error
        End If

        progress_form.Hide()
        Init_Memory = SucsFlag
    End Function

    ''' <summary>
    ''' Runs on the UI thread, so the timer is paused to keep poll frames out of this exchange.
    ''' </summary>
    Private Sub CapaWwriteButton_Click(sender As Object, e As EventArgs) Handles CapaWwriteButton.Click
        timeout_timer.Enabled = False
        timeout_status = 0

        Dim byte_data() As Byte
        Dim Retd As st_rcv_data
        Dim com_setd As New ComDat With {.Retry = 4, .Cmd = Cmmd.WeEp, .Adr = file_read.capa_addr}

        Dim temporary_data(0) As Byte
        ' The byte written is the capa_array entry at the combo box's selected index.
        temporary_data(0) = file_read.capa_array(CapacityComboBox.SelectedIndex)
        com_setd.DatTx = temporary_data

        byte_data = MakeTx(com_setd)
        Retd = Serial_send(byte_data, com_setd, True)

        ' No result is shown if the port closed meanwhile.
        If SerialPort.IsOpen Then
            If Retd.status = 0 Or Retd.status = 2 Then
                MessageBox.Show("NG!! Capacity setting is faled!!", "message", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Else
                MessageBox.Show("OK!! Capacity setting is successed!!", "message", MessageBoxButtons.OK, MessageBoxIcon.Information)
            End If
        End If

        timeout_timer.Enabled = True
    End Sub

    ''' <summary>
    ''' Dumps record data for each ListView row to a text file. It can first ask the device for a
    ''' faster baud rate, then probes which command variants the device accepts. Then it walks
    ''' records and 64-byte sub-blocks until the device NACKs. In IWC mode, with no logging,
    ''' progress shows only every 20 records (100 with nvm_status 1).
    ''' </summary>
    Private Sub Flight_Read(bgWorker As BackgroundWorker, e As DoWorkEventArgs)
        Dim byte_data() As Byte
        Dim Retd As st_rcv_data
        ' Opr is the baud index requested later: 2 after a successful NVM probe, otherwise 4.
        Dim com_setd As New ComDat With {.Retry = 1, .Cmd = IIf(nvm_status = 2, RMC.K11, RMC.F), .Opr = IIf(nvm_status = 2, 2, 4)}

        Dim sucs As Boolean = True
        Dim counts As Integer
        Dim rest_appear_timing As Integer
        Dim scsv_data As String = ""
        Dim buf_read_loop As Boolean
        Dim i As Integer
        Dim fast_baudrate As Boolean = fMode.HasFlag(Md.fIWC)
        Dim rest_appear As Integer = IIf(fast_baudrate = True, 20, 10)

        Simple_Status.Text = "Flight Reading"

        If ListView.Items.Count = 0 Then
            LastMsg.sMsg = "The selected file have no read data."
            LastMsg.vIco = MessageBoxIcon.Exclamation
            Exit Sub
        Else

            ' The faster rate is offered only at baud index 0 and in IWC mode.
            If fast_baudrate = True And BaudrateBox.SelectedIndex = 0 Then
                If MsgBox("Changing fast baudrate, OK?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                    Do
                        byte_data = MakeTx(com_setd)
                        Retd = Serial_send(byte_data, com_setd, True)

                        If Retd.status = 1 Then      'connection succsess
                            ' The port switches to the rate the device accepted, then waits 600 ms
                            ' before the next frame.
                            BaudrateBox.SelectedIndex = com_setd.Opr
                            SerialPort.BaudRate = BaudrateBox.Text

                            Thread.Sleep(600)
                            Exit Do
                        Else
                            If com_setd.Cmd = RMC.K11 Then
                                com_setd.Cmd = 18
                            Else
                                Exit Do
                            End If
                        End If
                    Loop
                End If
            End If

            com_setd.Retry = IIf(fast_baudrate = True, 3, 2)

            ' nvm_status 1: single-byte reads at Adr through command 5, falling back to the file's
            ' read command on NACK, and only the first row is processed.
            If nvm_status = 1 Then
                rest_appear = IIf(fast_baudrate = True, 100, 50)
                com_setd.Cmd = 5
                byte_data = MakeTx(com_setd)
                Retd = Serial_send(byte_data, com_setd, True)
                If Retd.status = 2 Then
                    com_setd.Cmd = Cmmd.ReEp
                End If
            Else
                ' Probes the record-format byte with command 20, retrying once with 16; a success
                ' writes the first line of the output.
                com_setd.Cmd = 20
                com_setd.Opr = 5
                For i = 0 To 1
                    byte_data = MakeTx(com_setd)
                    Retd = Serial_send(byte_data, com_setd, True)
                    If Retd.status = 1 Then      'connection succsess
                        ResultRx(Retd, com_setd)
                        scsv_data = Strings.Right("00" & Hex(com_setd.DatRx(0)), 2) & "   #" & "FlightRecoderVersion" & vbNewLine
                        Exit For
                    Else
                        com_setd.Cmd = 16
                    End If
                Next
                ' Command 19 is probed with the first row's number, falling back to 17 on NACK.
                com_setd.Cmd = 19
                com_setd.Opr = "&H" & ListView.Items(0).Text
                byte_data = MakeTx(com_setd)
                Retd = Serial_send(byte_data, com_setd, True)
                If Retd.status = 2 Then
                    com_setd.Cmd = 17
                End If
            End If

            Dim time_start As Date = Now

            ' Row text is hex, e.g. "1A" sets Opr to 26.
            For counts = 0 To ListView.Items.Count - 1
                If counts > 0 And nvm_status = 1 Then
                    Exit For
                End If
                ListView.Items(counts).SubItems(3).Text = 0
                Simple_Status.Text = "Reading " & IIf(nvm_status = 1, "", counts & "/" & ListView.Items.Count - 1)
                Simple_Status.Invalidate()

                com_setd.Opr = "&H" & ListView.Items(counts).Text
                ' The loop runs until Adr, taken mod 65536, and Adr_st are both 0, which happens
                ' after a NACK resets them or after Adr wraps.
                Do
                    If (SerialPort.IsOpen = False) Or (bgWorker.CancellationPending = True) Then
                        e.Cancel = True
                        Exit Sub
                    End If
                    byte_data = MakeTx(com_setd)
                    Retd = Serial_send(byte_data, com_setd, Not fast_baudrate) '300bps

                    If Retd.status = 1 Then      'connection succsess
                        ResultRx(Retd, com_setd)
                        For i = 0 To com_setd.DatRx.Length - 1
                            scsv_data = scsv_data & Strings.Right("00" & Hex(com_setd.DatRx(i)), 2) & "   #"
                            If nvm_status = 1 Then
                                ' Address form, e.g. byte 5A at Adr 300 gives "5A
                                ' #00300(012Ch)".
                                scsv_data = scsv_data & Strings.Right("0000" & (com_setd.Adr), 5) & "(" & Strings.Right("000" & Hex(com_setd.Adr), 4) & "h)"
                            Else
                                ' Record form, e.g. Opr 3, Adr 12, Adr_st 1 and i 5 give "List003
                                ' Sub0012(0069)", where 69 = 1 × 64 + 5.
                                scsv_data = scsv_data & "List" & Strings.Right("00" & com_setd.Opr, 3) & " Sub" & Strings.Right("000" & com_setd.Adr, 4) & "(" & Strings.Right("000" & (com_setd.Adr_st * 64 + i), 4) & ")"
                            End If
                            scsv_data = scsv_data & vbNewLine
                        Next

                        ' A count above 64 asks for the next 64-byte sub-block of the same record;
                        ' otherwise the next record Adr is requested and counted.
                        If com_setd.Fdb > 64 Then
                            com_setd.Adr_st = com_setd.Adr_st + 1
                        Else
                            com_setd.Adr_st = 0
                            com_setd.Adr = com_setd.Adr + 1

                            buf_read_loop = True
                            rest_appear_timing = rest_appear_timing + 1
                        End If
                    ElseIf Retd.status = 2 Then
                        ' A NACK ends the current row by zeroing both indexes.
                        com_setd.Adr_st = 0
                        com_setd.Adr = 0
                    Else
                        sucs = False
                        Exit For
                    End If

                    ' The progress count is shown every rest_appear records, and also while it is
                    ' still 0.
                    If rest_appear_timing Mod rest_appear = 0 Then
                        Simple_Status.Text = "Reading " & IIf(nvm_status = 1, "", counts & "/" & ListView.Items.Count - 1) & " " & rest_appear_timing
                        Simple_Status.Invalidate()

                        ListView.Items(counts).SubItems(3).Text = rest_appear_timing
                    End If
                Loop While com_setd.Adr Mod 65536 + com_setd.Adr_st <> 0

                If buf_read_loop = True Then
                    ListView.Items(counts).SubItems(3).Text = IIf(rest_appear_timing = 0, 1, rest_appear_timing)
                End If

                ' Red marks a row for which no record was read.
                ListView.Items(counts).BackColor = IIf(buf_read_loop = True, SystemColors.InactiveCaption, Color.Red)

                buf_read_loop = False
                rest_appear_timing = 0
            Next

            If scsv_data <> "" And sucs = True Then
                Me.BackColor = Color.SpringGreen

                Dim amount_time As TimeSpan = Now - time_start

                ' Under a minute the time shows like "12.34sec", otherwise like "3min 7sec".
                If amount_time.Minutes = 0 Then
                    MessageBox.Show("Reading is finished!!" & vbLf & "ProcessingTime: " & amount_time.ToString("s\.ff\s\e\c"), "message", MessageBoxButtons.OK, MessageBoxIcon.Information)
                Else
                    MessageBox.Show("Reading is finished!!" & vbLf & "ProcessingTime: " & amount_time.ToString("m\m\i\n\ s\s\e\c"), "message", MessageBoxButtons.OK, MessageBoxIcon.Information)
                End If

                Dim filename As String = save_filedialog()
                Me.BackColor = SystemColors.Control

                If filename <> "" Then
                    ' The file is saved in Shift_JIS and overwritten if it already exists.
                    Dim sw As New System.IO.StreamWriter(filename, False, System.Text.Encoding.GetEncoding("shift_jis"))
                    sw.Write(scsv_data)
                    sw.Close()
                End If
            Else
                LastMsg.sMsg = "Reading is failed."
                LastMsg.vIco = MessageBoxIcon.Error
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the address range from the settings in the memory chosen by TrgMem_G and TrgMem_I,
    ''' block by block. Bytes are written to a text file, optionally with a header and address lines
    ''' (fFmt). NACKs shrink the block size or fall back to byte reads, and failed blocks are
    ''' skipped so the rest is still read.
    ''' </summary>
    Private Sub Select_read(bgWorker As BackgroundWorker, e As DoWorkEventArgs)
        Dim byte_data() As Byte
        Dim Retd As st_rcv_data
        Dim com_setd As New ComDat With {.Retry = 3}

        Dim i As Integer
        Dim j As Integer
        Dim sucs As Boolean = True
        Dim buffer_size As Integer
        Dim avail_expt As Integer
        Dim format_chk As Boolean = fMode.HasFlag(Md.fFmt)
        Dim scsv_data As String = ""

        com_setd.Adr_st = My.Settings.Select_Adr_Begin
        com_setd.Adr_en = My.Settings.Select_Adr_End

        ' TrgMem_G 0 and 1 select fixed memories; 2 and 3 also depend on TrgMem_I.
        If My.Settings.TrgMem_G = 0 Then
            avail_expt = MT.NVM      'write_data_file
        ElseIf My.Settings.TrgMem_G = 1 Then
            avail_expt = MT.EEPROM      'Flight_data_file
        ElseIf My.Settings.TrgMem_G = 2 Then
            avail_expt = IIf(My.Settings.TrgMem_I = 0, MT.EEPROM, MT.FLASH)
        Else
            avail_expt = IIf(My.Settings.TrgMem_I = 0, MT.NVM, IIf(My.Settings.TrgMem_I = 1, MT.EEPROM, MT.FLASH))
        End If

        If avail_expt <> MT.NVM Then
            ' The start is rounded down to a 64-byte boundary, e.g. &H155 becomes &H140. The NVM
            ' file target keeps the exact start.
            com_setd.Adr_st = (com_setd.Adr_st \ &H40) * &H40
        End If

        ' Checked after rounding, so a start rounded down is still accepted.
        If com_setd.Adr_st > com_setd.Adr_en Then
            LastMsg.sMsg = "start addr is bigger than end addr."
            LastMsg.vIco = MessageBoxIcon.Exclamation
            Exit Sub
        End If

        ' EEPROM uses command 25, which always returns a 16-byte row.
        Select Case avail_expt
            Case MT.EEPROM
                com_setd.Cmd = 25    'by adr 0x10
                buffer_size = 16
            Case MT.FLASH
                com_setd.Cmd = Cmmd.ReFl        'by block (64)
                buffer_size = 64
            Case Else                   'All memory reading
                com_setd.Cmd = Cmmd.ReCa       'expt File
                buffer_size = 64
        End Select
        com_setd.SizeTx = buffer_size
        progress_form.ProgressBar1.Minimum = com_setd.Adr_st
        progress_form.ProgressBar1.Maximum = com_setd.Adr_en
        progress_form.Show()

        ' The header lines differ only between flash and the other targets.
        If format_chk = True And avail_expt = MT.FLASH Then
            scsv_data = scsv_data & "$FORMAT,180014" & vbNewLine
            scsv_data = scsv_data & "$PROGRE,01" & vbNewLine
            scsv_data = scsv_data & "$WRT" & vbNewLine
        ElseIf format_chk = True Then
            scsv_data = scsv_data & "$FORMAT,170020" & vbNewLine
            scsv_data = scsv_data & "$PROGRE,02" & vbNewLine
            scsv_data = scsv_data & "$WRT" & vbNewLine
        End If

        j = com_setd.Adr_st
        Do While j <= com_setd.Adr_en
            If (SerialPort.IsOpen = False) Or (bgWorker.CancellationPending = True) Then
                e.Cancel = True
                progress_form.Hide()
                Exit Sub
            End If

            com_setd.Adr = j
            ' For a short tail, flash reads only whole 16-byte pieces, e.g. 38 remaining bytes
            ' read 32, while NVM reads exactly the rest. A flash tail under 16 bytes gives SizeTx
            ' 0 and ends the loop.
            If com_setd.Adr_en - j + 1 < buffer_size Then
                If avail_expt = MT.FLASH Then                  'flash_buffer special size
                    com_setd.SizeTx = ((com_setd.Adr_en - j + 1) \ 16) * 16
                ElseIf avail_expt = MT.NVM Then               'NVM order other size
                    com_setd.SizeTx = com_setd.Adr_en - j + 1
                End If
            ElseIf avail_expt = MT.NVM Then
                com_setd.SizeTx = buffer_size
            End If

            If com_setd.SizeTx = 0 Then
                Exit Do
            End If

            byte_data = MakeTx(com_setd)
            Retd = Serial_send(byte_data, com_setd, True)
            If Retd.status = 0 Then     'Connection Fail
                ' Even on a lost connection the position advances, so every block is attempted
                ' once.
                j = j + buffer_size
                sucs = False 'Stop after sending all commands
            ElseIf Retd.status = 2 Then         'TimeOut
                ' For NVM a NACK lowers the block size 64, then 16, then 4; at 4 the block is
                ' skipped and the size restored to 64.
                If avail_expt = MT.NVM Then          'All memory reading 
                    If buffer_size = 16 Then
                        buffer_size = 4
                    ElseIf buffer_size = 64 Then
                        buffer_size = 16
                    Else
                        j = j + buffer_size
                        buffer_size = 64
                        sucs = False 'Stop after sending all commands
                    End If
                ElseIf avail_expt = MT.EEPROM And buffer_size = 16 Then
                    ' EEPROM falls back from 16-byte rows to single-byte reads, then to command 5;
                    ' both changes persist for the rest of the range.
                    com_setd.Cmd = Cmmd.ReEp
                    buffer_size = 1
                    com_setd.SizeTx = 1
                ElseIf avail_expt = MT.EEPROM And com_setd.Cmd = Cmmd.ReEp Then
                    com_setd.Cmd = 5
                Else
                    j = j + buffer_size
                    sucs = False 'Stop after sending all commands
                End If
            Else                                'Connection success
                ResultRx(Retd, com_setd)
                For i = 0 To com_setd.SizeTx - 1
                    If format_chk = True Then
                        ' Formatted output per byte, e.g. address &H12C with value 5A gives
                        ' "01,2C,5A" and "#ADDR :300".
                        scsv_data = scsv_data & Strings.Right("00" & Hex((j + i) \ 256), 2) & "," & Strings.Right("00" & Hex((j + i) Mod 256), 2) & "," & Strings.Right("00" & Hex(com_setd.DatRx(i)), 2) & vbNewLine
                        scsv_data = scsv_data & "#ADDR :" & j + i & vbNewLine & vbNewLine
                    Else
                        scsv_data = scsv_data & Strings.Right("00" & Hex(com_setd.DatRx(i)), 2)
                        ' Address comments are added only when the start address is above 0.
                        If com_setd.Adr_st > 0 Then
                            scsv_data = scsv_data & "   #" & Strings.Right("0000" & (j + i), 5) & "(" & Strings.Right("000" & Hex((j + i)), 4) & "h)"
                        End If
                        scsv_data = scsv_data & vbNewLine
                    End If
                Next
                ' Success restores the NVM block size to 64 for the next block.
                j = j + buffer_size
                If avail_expt = MT.NVM Then      'NVM order other size
                    buffer_size = 64
                End If
            End If

            ' The progress value is capped at Adr_en because j can pass the end by up to one
            ' block.
            progress_form.Label1.Text = (j - com_setd.Adr_st + 1 & "/" & com_setd.Adr_en - com_setd.Adr_st + 1)
            progress_form.ProgressBar1.Value = Math.Min(j, com_setd.Adr_en)
            progress_form.Label1.Update()
        Loop
        progress_form.Hide()

        If scsv_data <> "" Then
            If sucs = True Then
                Me.BackColor = Color.SpringGreen

                MessageBox.Show("Reading is finished!!", "message", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Information)
            Else
                Me.BackColor = Color.Orange

                MessageBox.Show("Reading is finished, but it's not all successed!", "message", buttons:=MessageBoxButtons.OK, icon:=MessageBoxIcon.Warning)
            End If

            ' A partial read is still offered for saving, in Shift_JIS.
            Dim filename As String = save_filedialog()
            Me.BackColor = SystemColors.Control

            If filename <> "" Then
                Dim sw As New System.IO.StreamWriter(filename, False, System.Text.Encoding.GetEncoding("shift_jis"))
                sw.Write(scsv_data)
                sw.Close()
            End If
        Else
            LastMsg.sMsg = "Reading is failed."
            LastMsg.vIco = MessageBoxIcon.Error
        End If
    End Sub

    ''' <summary>
    ''' Returns the chosen path, or "" when the dialog is cancelled. The filter offers only .txt
    ''' files, and an existing file is overwritten after confirmation.
    ''' </summary>
    Public Function save_filedialog() As String
        Dim saveFileDialog1 As New SaveFileDialog()

        ' 上部に表示する説明テキストを指定する
        saveFileDialog1.Title = "読み込みデータ保存"
        saveFileDialog1.InitialDirectory = "C:\"

        '[ファイル名]に表示する名前を指定する
        saveFileDialog1.FileName = ""
        ' [ファイルの種類]に表示するフィルタを指定する
        ' []内がコメント [|]がセパレータ ()がフィルタ する
        saveFileDialog1.Filter = _
            "テキスト ファイル|*.txt"
        ' [ファイルの種類]ではじめに選択されるものを指定する
        saveFileDialog1.FilterIndex = 2

        ' ダイアログを閉じる前に現在のディレクトリを復元するようにする
        saveFileDialog1.RestoreDirectory = True
        ' ヘルプボタンを表示する
        saveFileDialog1.ShowHelp = True
        saveFileDialog1.CreatePrompt = False
        saveFileDialog1.OverwritePrompt = True
        ' OKボタンがクリックされたとき、選択されたファイル名を返す
        If saveFileDialog1.ShowDialog() = DialogResult.OK Then
            Return saveFileDialog1.FileName
        Else
            Return ""
        End If
    End Function

    ''' <summary>
    ''' Plays back ListView as a script. Each row sends the hex command from command_data, with
    ''' column 1 giving the reply length and column 2 a wait in units of about 86 ms. A row reading
    ''' "FFFF" jumps back to row 0, so such a script repeats until cancelled.
    ''' </summary>
    Private Sub Command_Snr(bgWorker As BackgroundWorker, e As DoWorkEventArgs)
        Dim i As Integer
        Dim num_c As Integer
        Dim ListView_No As Integer
        Dim rcv_count As Long
        Dim byte_data() As Byte
        Dim com_setd As New ComDat

        If ListView.Items.Count = 0 Then
            LastMsg.sMsg = "The selected file have no read data."
            LastMsg.vIco = MessageBoxIcon.Exclamation
            Exit Sub
        End If

        Do While ListView_No < ListView.Items.Count
            If bgWorker.CancellationPending Then
                e.Cancel = True
                Exit Sub
            End If

            ' rcv_count 0 means the current row's wait is over and its command is due.
            If rcv_count = 0 Then
                If SerialPort.IsOpen = False Then
                    e.Cancel = True
                    Exit Sub
                End If

                If ListView_No > 0 Then
                    ListView.Items(ListView_No - 1).BackColor = SystemColors.InactiveCaption
                End If

                ' Any earlier highlighting is kept; the jump to row 0 comes without sending
                ' anything.
                If ListView.Items(ListView_No).Text = "FFFF" Then
                    ListView_No = 0
                Else
                    ListView.Items(ListView_No).BackColor = Color.BlueViolet
                    Try
                        Dim command_byte_str As String
                        command_byte_str = gs_file_data.command_data(ListView_No)
                        ' Two hex digits per byte, e.g. "0243" gives 02 43; Serial_send appends
                        ' the check byte.
                        ReDim byte_data(command_byte_str.Length \ 2 - 1)

                        'byte_dataにコンバートする
                        For i = 1 To byte_data.Length
                            byte_data(i - 1) = Convert.ToByte(command_byte_str.Substring(i * 2 - 2, 2), 16)
                        Next

                        ' A row whose wait column is 0, or whose parsing throws before the wait is
                        ' set, leaves rcv_count at 0, so the same row is sent again on the next
                        ' pass.
                        com_setd.SizeRx = CInt("&H" & ListView.Items(ListView_No).SubItems(1).Text)
                        Serial_send(byte_data, com_setd)

                        rcv_count = CLng("&H" & ListView.Items(ListView_No).SubItems(2).Text)
                    Catch ex As Exception

                    End Try

                End If
            Else
                ' Sleeps cycle 15, 14, 14, 15, 14, 14 ms and rcv_count drops once per cycle, so
                ' one wait unit is 86 ms. num_c is not reset between rows.
                System.Threading.Thread.Sleep(IIf(num_c Mod 3 = 0, 15, 14))

                num_c = num_c + 1
                num_c = IIf(num_c = 6, 0, num_c)
                If num_c = 0 Then
                    rcv_count = rcv_count - 1
                End If

                ' The next row is sent on the following pass.
                If rcv_count = 0 Then
                    ListView_No = ListView_No + 1
                End If
            End If
        Loop

        ' Reached only when the last row finishes without an "FFFF" row.
        LastMsg.sMsg = "Scenario is ended!!"
        LastMsg.vIco = MessageBoxIcon.Information
    End Sub

    ''' <summary>
    ''' The setting stores visibility, the opposite of the check box state.
    ''' </summary>
    Private Sub hide_No4_CheckBox_CheckedChanged(sender As Object, e As EventArgs) Handles hide_No4_CheckBox.CheckedChanged
        My.Settings.No4_hide_setting = Not hide_No4_CheckBox.Checked
        GroupBox_No4.Visible = My.Settings.No4_hide_setting
    End Sub

    ''' <summary>
    ''' The layout is switched only when simple mode is saved; otherwise the designer layout stays.
    ''' </summary>
    Private Sub settings_read()
        '' three settings which  commomn with FORM_Setting   		
        hide_No4_CheckBox.Checked = Not My.Settings.No4_hide_setting

        SupportFORM.Combo_Disp.SelectedIndex = My.Settings.Dec_or_Hex

        If My.Settings.Ful_or_Smp Then
            Switch_Mode(My.Settings.Ful_or_Smp)
        End If
    End Sub

    ''' <summary>
    ''' Sends a hex string typed by the user as a frame with its check byte appended, waits for a
    ''' reply and logs both directions. The poll timer is paused meanwhile so its frames do not mix
    ''' with this exchange.
    ''' </summary>
    Public Sub OptinalCommandSend(input_str As String)
        timeout_timer.Enabled = False
        timeout_status = 0

        Dim byte_length As Integer
        ' Two characters per byte; an odd trailing character is dropped.
        byte_length = input_str.Length \ 2

        Dim i As Integer
        Dim j As Integer
        Dim int_32 As Int32
        Dim BCC As UInteger
        Dim SndDat() As Byte
        Dim buf_count As Long
        Dim same_count As Long


        ReDim SndDat(byte_length)
        For i = 1 To byte_length
            Try
                int_32 = Convert.ToInt32(input_str.Substring(i * 2 - 2, 2), 16)
                SndDat(i - 1) = int_32
                BCC += int_32
            Catch ex As FormatException
                MessageBox.Show("Wrong data", "error", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                timeout_timer.Enabled = True

                Exit Sub
            End Try
        Next

        BCC = &HFF And BCC
        ' For a value of 0 to 255 this equals the Xor in make_BCC, e.g. sum &H45 gives &HBA.
        BCC = &HFF - BCC
        SndDat(byte_length) = BCC

        ' The send line is logged before the frame is written.
        write_logdata(SndDat, SndDat.Length, "snd")

        Thread.Sleep(100)

        Try

            SerialPort.DiscardInBuffer()
            SerialPort.Write(SndDat, 0, SndDat.Length)

            'Receive ----------------------------------------
            For j = 0 To 100
                Thread.Sleep(40)
                ' Polled every 40 ms, up to 101 times (about 4 s). It stops once a nonzero byte
                ' count is unchanged between two polls.
                buf_count = SerialPort.BytesToRead

                If buf_count > 0 Then
                    If buf_count = same_count Then
                        Exit For
                    Else
                        same_count = buf_count
                    End If
                End If
            Next

            Dim buffer_byte() As Byte
            ' With no reply, buf_count is 0 and ReDim (-1) makes an empty array, so an empty
            ' receive line is logged.
            ReDim buffer_byte(buf_count - 1)
            SerialPort.Read(buffer_byte, 0, buf_count)

            write_logdata(buffer_byte, buffer_byte.Length, "rcv")
        Catch ex As Exception
            MessageBox.Show(ex.Message, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try

        timeout_timer.Enabled = True
    End Sub

    ''' <summary>
    ''' Changes the local baud rate. Once the device has answered the flash probe (flash_status not
    ''' 0), the user may first ask the device to switch, so both ends change together.
    ''' </summary>
    Private Sub Baudrates_Click(sender As Object, e As EventArgs) Handles Baudrates.Click
        If flash_status = 0 Then
            SerialPort.BaudRate = BaudrateBox.Text
            MsgBox("ASB Setter's baudrate changed.", MsgBoxStyle.Information)
        ElseIf MsgBox("ASB Setter's baudrate is changing." & vbLf & "Sending baudrate changing request, OK?", buttons:=MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            timeout_timer.Enabled = False
            timeout_status = 0
            ' Opr carries the selected baud index to the device.
            Dim com_setd As New ComDat With {.Retry = 1, .Opr = BaudrateBox.SelectedIndex}

            com_setd.Cmd = IIf(SupportFORM.Combo_Target.SelectedItem = "NVM", RMC.K11, RMC.F)
            Do
                Dim byte_data() As Byte
                byte_data = MakeTx(com_setd)
                Dim Retd As st_rcv_data
                Retd = Serial_send(byte_data, com_setd, True)

                If Retd.status = 1 Then
                    MsgBox("Accepted Request of change baudrate." & vbLf & "ASB Setter's baudrate changed.", MsgBoxStyle.Information)
                    Thread.Sleep(200)
                    ' Clearing id_ver makes the poll ask for the ID again at the new rate.
                    id_ver = ""

                    SerialPort.BaudRate = BaudrateBox.Text

                    Exit Do
                Else
                    If com_setd.Cmd = RMC.K11 Then
                        com_setd.Cmd = 18
                    Else
                        MsgBox("Declined Request of change baudrate." & vbLf & "ASB Setter's baudrate not changed.", MsgBoxStyle.Critical)
                        Exit Do
                    End If
                End If
            Loop

            timeout_timer.Enabled = True
        Else
            ' Declining the request changes only the local rate.
            SerialPort.BaudRate = BaudrateBox.Text
            MsgBox("ASB Setter's baudrate changed.", MsgBoxStyle.Information)
        End If
    End Sub

    Private Sub ModeChange_Click(sender As Object, e As EventArgs) Handles ModeChange.Click
        My.Settings.Ful_or_Smp = Not My.Settings.Ful_or_Smp
        Switch_Mode(My.Settings.Ful_or_Smp)
    End Sub

    ''' <summary>
    ''' True selects simple mode: list hidden, IWC button and status shown, window 592 × 340 instead
    ''' of 721 × 670.
    ''' </summary>
    Private Sub Switch_Mode(fMd As Boolean)
        ListView.Visible = IIf(fMd = True, False, True)
        IWC.Visible = IIf(fMd = True, True, False)
        Simple_Status.Visible = IIf(fMd = True, True, False)
        Me.Height = IIf(fMd = True, 340, 670)
        Me.Width = IIf(fMd = True, 592, 721)
        ModeChange.Text = IIf(fMd = True, "Full Mode", "Simple Mode")
    End Sub

    ''' <summary>
    ''' One-button job. It stops a running job after confirmation, or queues a chain of worker runs
    ''' that DoWork handles one bit at a time: optionally Init, then Start, then either the CRC/sum
    ''' check or the full read-back.
    ''' </summary>
    Private Sub IWC_Click(sender As Object, e As EventArgs) Handles IWC.Click
        init_opr = file_read.nvm_type

        fMode = fMode Or Md.fIWC

        If BackgroundWorker1.IsBusy = True Then
            If MsgBox("Stop, OK?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                BackgroundWorker1.CancelAsync()
            End If
        ElseIf IsNothing(gs_file_data.read_write_data) Then
            ' Without write data, and also in record-read mode, only Start is queued.
            Oprat = Oprat Or Oprt.Start_bt
        ElseIf GroupBox3.Text = "No5. NVM read" Then
            Oprat = Oprat Or Oprt.Start_bt
        Else
            If GroupBox3.Text <> "No5. Command Scenario" Then
                If MsgBox("Start, OK?", MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2) = MsgBoxResult.Yes Then
                    ' When a check button is usable the chain ends with a CRC or sum check;
                    ' otherwise it ends with a full read-back compare.
                    If (crc_button.Enabled = True Or sum_button.Enabled = True) Then

                        ' The button caption decides whether the chain includes initialisation.
                        If IWC.Text = "Write" & vbLf & "Check" Then
                            Oprat = Oprat Or Oprt.Start_bt Or Oprt.Chec_bt
                        Else
                            Oprat = Oprat Or Oprt.Init_bt Or Oprt.Start_bt Or Oprt.Chec_bt
                        End If

                        If crc_button.Enabled = True Then
                            fMode = fMode Or Md.fCRC
                        End If
                    Else
                        If IWC.Text = "Write" & vbLf & "Check" Then
                            Oprat = Oprat Or Oprt.Start_bt Or Oprt.AllRe_bt
                        Else
                            Oprat = Oprat Or Oprt.Init_bt Or Oprt.Start_bt Or Oprt.AllRe_bt
                        End If
                    End If
                End If
            End If
        End If
    End Sub
    ''' <summary>
    ''' Once per run, when a network with the expected domain is present, reads version text from
    ''' the shared file at UpdateInfoPath. If that text differs from the title it offers to open the
    ''' update page. Any failure is ignored silently.
    ''' </summary>
    Private Async Sub Update_Check()
        Try
            Dim strUpdateInfo As String

            If System.Net.NetworkInformation.NetworkInterface.GetIsNetworkAvailable() = True Then
                If System.Net.NetworkInformation.IPGlobalProperties.GetIPGlobalProperties().DomainName = "DOMAIN.EXAMPLE" Then
                    strUpdateInfo = ""

                    ' The file is read on a worker thread; the Await returns to the form's thread
                    ' before the title is compared.
                    Await Task.Run(Sub()
                                       Using fs As New System.IO.FileStream(My.Settings.UpdateInfoPath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.ReadWrite)
                                           Using sr As New System.IO.StreamReader(fs)
                                               strUpdateInfo = sr.ReadToEnd
                                           End Using
                                       End Using
                                   End Sub)

                    ' Titles ending in "draft" are never prompted.
                    If Me.Text <> strUpdateInfo And Strings.Right(Me.Text, 5) <> "draft" Then
                        If MessageBox.Show("Please update to the latest tool" & vbLf & strUpdateInfo, "Update Info", MessageBoxButtons.YesNo, MessageBoxIcon.Information, MessageBoxDefaultButton.Button2) = DialogResult.Yes Then
                            Process.Start("http://updates.example:80/Service/SFLaunchClient.aspx?S=1&B=15&D=23023850")
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub
End Class
