''' <summary>
''' Reads and writes single device memory locations over MainFORM's serial link, either by raw
''' address or by a constant name from the loaded name list. Each transfer builds a ComDat request,
''' turns it into bytes with MainFORM.MakeTx and sends it with MainFORM.Serial_send, and
''' MainFORM.ResultRx unpacks the reply into cData.DatRx. The shared MainFORM.timeout_timer is
''' switched off when a transfer starts and switched back on before its returns. Writes finish by
''' reading the location back and comparing the shown texts. Address boxes follow the DEC/HEX choice
''' in Combo_Disp, and the memory target list comes from ComboSet, with both choices kept in
''' My.Settings.
''' </summary>
Public Class SupportFORM
    Private Sub Button1_Click_1(sender As Object, e As EventArgs) Handles Button1.Click
        SndTextBox.Text = ""
    End Sub

    ''' <summary>
    ''' The button runs the same write as Enter in the data box, but without the line_connecting
    ''' check.
    ''' </summary>
    Private Sub individual_write_button_Click(sender As Object, e As EventArgs) Handles individual_write_button.Click
        Write_Memory_Address()
    End Sub
    ''' <summary>
    ''' Enter rewrites the data text as two upper-case hex digits before writing, so "5" becomes
    ''' "05" and "1a3" keeps only "A3".
    ''' </summary>
    Private Sub WDB_Enter(sender As Object, e As KeyPressEventArgs) Handles write_data_box.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.KeyChar = Chr(0) 'デフォルトのビープ音を消す
            write_data_box.Text = Microsoft.VisualBasic.Right("00" & write_data_box.Text, 2).ToUpper
            If MainFORM.line_connecting = True Then
                Write_Memory_Address()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Writes one byte at the address in Idv_addr_box. FLASH requests carry four bytes, so the
    ''' current four bytes are read first and only the addressed byte is replaced. Other targets
    ''' send a single byte. Success is checked by calling Read_Memory_Addr and comparing its text.
    ''' </summary>
    Private Sub Write_Memory_Address()
        ' The timer is paused and its status cleared for the whole exchange, and every early
        ' return below turns it back on.
        MainFORM.timeout_timer.Enabled = False
        MainFORM.timeout_status = 0
        Dim tx As Byte()
        Dim st_rcv As MainFORM.st_rcv_data

        Dim cData As New ComDat With {.Retry = 2} 'cData.Cmd , .Adr , .Retry , .SizeTx , .DatTx (Write.Status = 0)
        ' In DEC mode the text is converted as decimal. Hex letters are allowed by
        ' Hex_box_KeyPress, so the conversion can fail, and then the write is abandoned.
        If Combo_Disp.SelectedItem = "DEC" Then
            Try
                cData.Adr = Idv_addr_box.Text
            Catch ex As Exception
                MsgBox("Including HEX Number", MsgBoxStyle.Critical)
                MainFORM.timeout_timer.Enabled = True
                Return
            End Try
        Else
            ' The "&H" prefix makes the conversion read the text as hexadecimal, so "0012" gives
            ' address 18.
            cData.Adr = "&H" & Idv_addr_box.Text
        End If

        ' The FLASH word is read first so that cData.DatRx holds its current four bytes after
        ' ResultRx, which the copy into tmp_data below depends on.
        If Combo_Target.SelectedItem = "FLASH" Then
            cData.Cmd = Cmmd.ReFl
            cData.SizeTx = 4
            '送信ﾃﾞｰﾀへの変換
            tx = MainFORM.MakeTx(cData)

            '読み込み
            st_rcv = MainFORM.Serial_send(tx, cData, True, False)
            ' A status of 0 or 2 from Serial_send is treated as a failed exchange here and in
            ' every other transfer on this form.
            If st_rcv.status = 0 Or st_rcv.status = 2 Then
                MsgBox("PC could't received data correctly", MsgBoxStyle.Critical)
                MainFORM.timeout_timer.Enabled = True
                Return
            End If
            MainFORM.ResultRx(st_rcv, cData)
        End If

        ' Any target other than EEPROM or FLASH, such as NVM from ComboSet, uses WeCa with one
        ' byte.
        Select Case Combo_Target.SelectedItem
            Case "EEPROM"
                cData.Cmd = Cmmd.WeEp
                cData.SizeTx = 1
            Case "FLASH"
                cData.Cmd = Cmmd.WeFl
                cData.SizeTx = 4
            Case Else
                cData.Cmd = Cmmd.WeCa
                cData.SizeTx = 1
        End Select


        '書込ﾃﾞｰﾀ作成
        Dim tmp_data() As Byte = New Byte(cData.SizeTx - 1) {}
        ' Only FLASH starts from the word just read. For one-byte targets the buffer is a single
        ' byte that gets fully overwritten.
        If Combo_Target.SelectedItem = "FLASH" Then
            Array.Copy(cData.DatRx, 0, tmp_data, 0, cData.SizeTx)
        End If
        Try
            ' The byte goes to index Adr Mod SizeTx, which is always 0 for one-byte targets. For
            ' FLASH address 0x0013 the index is 19 Mod 4 = 3, the last byte of the word. Empty
            ' text, or a value above FF, makes the conversion throw.
            tmp_data(cData.Adr Mod cData.SizeTx) = CByte(CInt("&H" & write_data_box.Text))
        Catch ex As Exception
            MsgBox("Input value is wrong", MsgBoxStyle.Critical)
            MainFORM.timeout_timer.Enabled = True
            Return
        End Try
        cData.DatTx = tmp_data

        '送信ﾃﾞｰﾀへの変換
        tx = MainFORM.MakeTx(cData)

        '書き込み
        st_rcv = MainFORM.Serial_send(tx, cData, True, False)
        ' After a good exchange the location is read back. The texts are compared as two
        ' upper-case hex digits, the form that the Enter and Leave handlers give write_data_box.
        If st_rcv.status = 0 Or st_rcv.status = 2 Then
            MsgBox("PC could't received data correctly", MsgBoxStyle.Critical)
        Else
            ' If the read-back fails, only the error box from Read_Memory_Addr is shown.
            If Read_Memory_Addr() = True Then
                If write_data_box.Text = read_data_box.Text Then
                    MsgBox("Data Writing is finished correctly", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                Else
                    MsgBox("Data Writing is faled", MsgBoxStyle.Critical)
                End If
            End If
        End If
        MainFORM.timeout_timer.Enabled = True

    End Sub

    Private Sub individual_Read_button_Click(sender As Object, e As EventArgs) Handles individual_Read_button.Click
        Read_Memory_Addr()
    End Sub

    ''' <summary>
    ''' Unlike Enter in the data box, this read also requires the serial port to be open.
    ''' </summary>
    Private Sub Addr_Enter(sender As Object, e As KeyPressEventArgs) Handles Idv_addr_box.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.KeyChar = Chr(0) 'デフォルトのビープ音を消す
            ' Pads to four digits, so 12 becomes 0012; a longer decimal address stays whole.
            Idv_addr_box.Text = Idv_addr_box.Text.PadLeft(4, "0"c).ToUpper
            If MainFORM.SerialPort.IsOpen = True And MainFORM.line_connecting = True Then
                Read_Memory_Addr()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Reads the unit that holds the address and shows the addressed byte in read_data_box. It also
    ''' updates the matching row of MainFORM.ListView. It returns True only after a good exchange,
    ''' and Write_Memory_Address checks this before it compares values.
    ''' </summary>
    Private Function Read_Memory_Addr() As Boolean
        MainFORM.timeout_timer.Enabled = False
        MainFORM.timeout_status = 0
        Dim Serial_Result As Boolean = False

        Dim cData As New ComDat With {.Retry = 2} 'cData.Cmd , .Adr , .Retry , .SizeTx , .DatTx (Write.Status = 0)
        If Combo_Disp.SelectedItem = "DEC" Then
            Try
                cData.Adr = Idv_addr_box.Text
            Catch ex As Exception
                MsgBox("Including HEX Number", MsgBoxStyle.Critical)
                MainFORM.timeout_timer.Enabled = True
                Return Serial_Result
            End Try
        Else
            cData.Adr = "&H" & Idv_addr_box.Text
        End If

        ' FLASH is read four bytes at a time. EEPROM and any other target are read one byte at a
        ' time.
        Select Case Combo_Target.SelectedItem
            Case "EEPROM"
                cData.Cmd = Cmmd.ReEp
                cData.SizeTx = 1
            Case "FLASH"
                cData.Cmd = Cmmd.ReFl
                cData.SizeTx = 4
            Case Else
                cData.Cmd = Cmmd.ReCa
                cData.SizeTx = 1
        End Select

        '送信ﾃﾞｰﾀへの変換
        Dim tx As Byte() = MainFORM.MakeTx(cData)

        '書き込み
        Dim st_rcv As MainFORM.st_rcv_data = MainFORM.Serial_send(tx, cData, True, False)

        '読み込み
        If st_rcv.status = 0 Or st_rcv.status = 2 Then
            MsgBox("PC could't received data correctly", MsgBoxStyle.Critical)
        Else
            MainFORM.ResultRx(st_rcv, cData)
            ' The byte shown is taken at Adr Mod SizeTx and padded to two hex digits. For FLASH,
            ' Adr 0x21 takes DatRx(1), and a value of 7 shows as "07".
            read_data_box.Text = Microsoft.VisualBasic.Right("00" & Hex(cData.DatRx(cData.Adr Mod cData.SizeTx)), 2)
            ''''アドレスに対応するリストを表示
            Dim i As Integer
            ' Rows are matched on their text holding the address as four hex digits, whatever the
            ' DEC/HEX display. Adr 18 gives Right("00012", 4) = "0012".
            For i = 0 To MainFORM.ListView.Items.Count - 1
                If MainFORM.ListView.Items.Item(i).Text = Microsoft.VisualBasic.Right("000" & Hex(cData.Adr), 4) Then
                    MainFORM.ListView.Items.Item(i).SubItems(3).Text = read_data_box.Text '現在値
                    ' The value just read goes into column 3, and the row turns red when it
                    ' differs from column 1.
                    If MainFORM.ListView.Items.Item(i).SubItems(3).Text <> MainFORM.ListView.Items.Item(i).SubItems(1).Text Then
                        MainFORM.ListView.Items.Item(i).BackColor = Color.Red
                    Else
                        MainFORM.ListView.Items.Item(i).BackColor = SystemColors.InactiveCaption
                    End If
                End If
            Next
            ''''アドレスに対応するリストを表示
            Serial_Result = True
        End If
        MainFORM.timeout_timer.Enabled = True
        Return Serial_Result

    End Function
    ''' <summary>
    ''' Selecting all text on click lets a typed value replace the old one.
    ''' </summary>
    Private Sub write_addr_box_MouseDown(sender As Object, e As EventArgs) Handles Idv_addr_box.MouseDown
        Idv_addr_box.SelectAll()
    End Sub
    Private Sub write_data_box_MouseDown(sender As Object, e As EventArgs) Handles write_data_box.MouseDown
        write_data_box.SelectAll()
    End Sub
    Private Sub select_read_st_addr_box_MouseDown(sender As Object, e As MouseEventArgs)
        select_read_st_addr_box.SelectAll()
    End Sub
    Private Sub select_read_en_addr_box_MouseDown(sender As Object, e As MouseEventArgs)
        select_read_en_addr_box.SelectAll()
    End Sub


    ''' <summary>
    ''' Leaving only pads to four digits and does not convert or check, so longer text stays as it
    ''' is.
    ''' </summary>
    Private Sub Idv_addr_box_Leave(sender As Object, e As EventArgs) Handles Idv_addr_box.Leave
        Idv_addr_box.Text = Idv_addr_box.Text.PadLeft(4, "0"c).ToUpper
    End Sub
    ''' <summary>
    ''' Each wheel event moves the address by one, whatever the Delta size. Wheel up lowers it and
    ''' wheel down raises it.
    ''' </summary>
    Private Sub Idv_addr_box_MouseWheel(sender As Object, e As MouseEventArgs) Handles Idv_addr_box.MouseWheel
        Dim ed As Integer
        If Combo_Disp.SelectedItem = "DEC" Then
            Try
                ed = Idv_addr_box.Text
            Catch ex As Exception
                Return
            End Try
        Else
            ed = "&H" & Idv_addr_box.Text
        End If

        ' DEC text that cannot be converted leaves the box unchanged because of the early return
        ' above.
        ed += IIf(e.Delta > 0, -1, 1)
        If ed < 0 Then ed = 0
        ' The limits match four display digits: 9999 in decimal and FFFF in hex.
        Dim max As Integer = IIf(Combo_Disp.SelectedItem = "DEC", 9999, 65535)
        If ed > max Then ed = max

        ' Right 4 keeps four digits, so decimal 42 becomes "0042" and hex 256 becomes "0100".
        Idv_addr_box.Text = Microsoft.VisualBasic.Right("0000" & IIf(Combo_Disp.SelectedItem = "DEC", ed, Hex(ed)), 4).ToUpper
    End Sub
    Private Sub write_data_box_Leave(sender As Object, e As EventArgs) Handles write_data_box.Leave
        write_data_box.Text = Microsoft.VisualBasic.Right("00" & write_data_box.Text, 2).ToUpper
    End Sub
    ''' <summary>
    ''' The data byte steps the same way, clamped to 00..FF, so "0F" with the wheel down becomes
    ''' "10".
    ''' </summary>
    Private Sub write_data_box_MouseWheel(sender As Object, e As MouseEventArgs) Handles write_data_box.MouseWheel
        Dim ed As Integer = "&H" & write_data_box.Text
        ed += IIf(e.Delta > 0, -1, 1)
        If ed < 0 Then ed = 0
        If ed > 255 Then ed = 255

        write_data_box.Text = Microsoft.VisualBasic.Right("0" & Hex(ed), 2).ToUpper
    End Sub
    ''' <summary>
    ''' The start address is stored in settings as a number. With Dec_or_Hex 0 the text counts as
    ''' decimal, and otherwise it is parsed as hex. The box is padded only after storing.
    ''' </summary>
    Private Sub select_read_st_addr_box_Leave(sender As Object, e As EventArgs) Handles select_read_st_addr_box.Leave
        My.Settings.Select_Adr_Begin = IIf(My.Settings.Dec_or_Hex = 0, select_read_st_addr_box.Text, CInt("&H" & select_read_st_addr_box.Text))
        select_read_st_addr_box.Text = select_read_st_addr_box.Text.PadLeft(4, "0"c).ToUpper
    End Sub
    ''' <summary>
    ''' Same handling as the start box, stored as Select_Adr_End.
    ''' </summary>
    Private Sub select_read_en_addr_box_Leave(sender As Object, e As EventArgs) Handles select_read_en_addr_box.Leave
        My.Settings.Select_Adr_End = IIf(My.Settings.Dec_or_Hex = 0, select_read_en_addr_box.Text, CInt("&H" & select_read_en_addr_box.Text))
        select_read_en_addr_box.Text = select_read_en_addr_box.Text.PadLeft(4, "0"c).ToUpper
    End Sub

    ''' <summary>
    ''' Typing in the address and data boxes is limited to 0-9, A-F, a-f and backspace. Any other
    ''' key, Enter included, is suppressed through Handled. Lower case is made upper by the Enter
    ''' and Leave handlers.
    ''' </summary>
    Private Sub Hex_box_KeyPress(sender As Object, e As KeyPressEventArgs) Handles Idv_addr_box.KeyPress, write_data_box.KeyPress
        '数字とホワイトスペースondown　以外の時は、イベントをキャンセルする
        If "0" <= e.KeyChar And e.KeyChar <= "9" Then
            e.Handled = False
        ElseIf e.KeyChar = Chr(8) Then '＊バックキーは有効にする
            e.Handled = False
        ElseIf "A" <= e.KeyChar And e.KeyChar <= "F" Then
            e.Handled = False
        ElseIf "a" <= e.KeyChar And e.KeyChar <= "f" Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Digits, backspace, minus and point are allowed so signed and fractional values can be typed.
    ''' Where "-" or "." appears is not checked here but by the parse in Write_Memory_Name.
    ''' </summary>
    Private Sub Val_box_KeyPress(sender As Object, e As KeyPressEventArgs) Handles name_write_box.KeyPress
        '数字とホワイトスペースondown　以外の時は、イベントをキャンセルする
        If "0" <= e.KeyChar And e.KeyChar <= "9" Then
            e.Handled = False
        ElseIf e.KeyChar = Chr(8) Then '＊バックキーは有効にする
            e.Handled = False
        ElseIf e.KeyChar = "-" Or e.KeyChar = "." Then
            e.Handled = False
        Else
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Request bits are added with Or, so flags already pending in Oprat and fMode stay set. The
    ''' two select buttons differ only in whether Md.fFmt is added.
    ''' </summary>
    Private Sub select_read_Button_Click(sender As Object, e As EventArgs) Handles select_read_Button.Click
        MainFORM.Oprat = MainFORM.Oprat Or Oprt.SelRe_bt
        MainFORM.fMode = MainFORM.fMode Or Md.fFmt
    End Sub

    Private Sub select_read_Button_s_Click(sender As Object, e As EventArgs) Handles select_read_Button_s.Click
        MainFORM.Oprat = MainFORM.Oprat Or Oprt.SelRe_bt
    End Sub

    ''' <summary>
    ''' Spaces and commas are removed and the text is upper-cased, so "a1, b2 c3" becomes "A1B2C3"
    ''' in the box and in what OptinalCommandSend receives.
    ''' </summary>
    Private Sub optional_command_Button_Click(sender As Object, e As EventArgs) Handles optional_command_Button.Click
        Dim optional_command As String = optional_command_box.Text.Replace(" ", "")
        optional_command = optional_command.Replace(",", "")
        optional_command_box.Text = optional_command.ToUpper
        If MainFORM.line_connecting Then
            MainFORM.OptinalCommandSend(optional_command_box.Text)
        End If
    End Sub
    ''' <summary>
    ''' Enter does the same clean-up, but it sends without checking line_connecting.
    ''' </summary>
    Private Sub Optional_Enter(sender As Object, e As KeyPressEventArgs) Handles optional_command_box.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.KeyChar = Chr(0) 'デフォルトのビープ音を消す
            Dim optional_command As String = optional_command_box.Text.Replace(" ", "")
            optional_command = optional_command.Replace(",", "")
            optional_command_box.Text = optional_command.ToUpper
            MainFORM.OptinalCommandSend(optional_command_box.Text)
        End If
    End Sub
    ''' <summary>
    ''' Fills Combo_Target from a target code. Codes 0 and unknown codes give NVM, 1 and 11 give
    ''' EEPROM, and 2 and 12 give EEPROM plus FLASH. Codes 11, 12 and unknown codes also store 1, 2
    ''' or 0 in TrgMem_G, while 0, 1 and 2 leave it alone.
    ''' </summary>
    Public Sub ComboSet(ByVal TrgMem As Integer)
        Dim cmb_string() As String
        Select Case TrgMem
            Case 0
                cmb_string = {"NVM"}
            Case 1
                cmb_string = {"EEPROM"}
            Case 2
                cmb_string = {"EEPROM", "FLASH"}
            Case 11
                cmb_string = {"EEPROM"}
                My.Settings.TrgMem_G = 1
            Case 12
                cmb_string = {"EEPROM", "FLASH"}
                My.Settings.TrgMem_G = 2
            Case Else
                cmb_string = {"NVM"}
                My.Settings.TrgMem_G = 0
        End Select

        Combo_Target.Items.Clear()
        Combo_Target.Items.AddRange(cmb_string)

        ' A saved index past the new list falls back to 0. For example, FLASH at index 1 becomes
        ' EEPROM when code 1 gives a one-item list.
        If My.Settings.TrgMem_I >= Combo_Target.Items.Count Then
            My.Settings.TrgMem_I = 0
        End If

        ' Setting SelectedIndex raises Combo_Target_SelectedIndexChanged, which stores the index
        ' back into TrgMem_I.
        Combo_Target.SelectedIndex = My.Settings.TrgMem_I

    End Sub

    Private Sub Combo_Disp_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles Combo_Disp.SelectionChangeCommitted
        ' The index is stored as Dec_or_Hex, and the range boxes' Leave handlers use it to parse
        ' their text, with 0 meaning decimal.
        My.Settings.Dec_or_Hex = Combo_Disp.SelectedIndex
        If Combo_Disp.SelectedItem = "DEC" Then
            ' The boxes hold hex text here and are rewritten as at least four decimal digits, so
            ' an address above 270F hex keeps its fifth digit.
            Idv_addr_box.Text = Format(CInt("&H" & Idv_addr_box.Text), "0000")
            select_read_st_addr_box.Text = Format(CInt("&H" & select_read_st_addr_box.Text), "0000")
            select_read_en_addr_box.Text = Format(CInt("&H" & select_read_en_addr_box.Text), "0000")
        Else
            ' For HEX, each box is read as decimal and rewritten as four hex digits, so "0255"
            ' becomes "00FF". A failed conversion stops at that box and leaves the boxes after it
            ' unchanged.
            Try
                Idv_addr_box.Text = Microsoft.VisualBasic.Right("0000" & Hex(Idv_addr_box.Text), 4).ToUpper
                select_read_st_addr_box.Text = Microsoft.VisualBasic.Right("0000" & Hex(select_read_st_addr_box.Text), 4).ToUpper
                select_read_en_addr_box.Text = Microsoft.VisualBasic.Right("0000" & Hex(select_read_en_addr_box.Text), 4).ToUpper
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub Combo_Target_SelectedIndexChanged(sender As Object, e As EventArgs) Handles Combo_Target.SelectedIndexChanged
        ' Remembers the target so ComboSet can select it again.
        My.Settings.TrgMem_I = Combo_Target.SelectedIndex
    End Sub

    ''' <summary>
    ''' Works out vstep, vlog and the value range of a name entry from its mag text and mold, and
    ''' stores the entry back at the end. Callers run it only while vstep is still 0, so a non-zero
    ''' vstep marks the entry as already worked out.
    ''' </summary>
    Private Sub Make_name_calc_info(index As Integer)
        Dim i, lst_unity, lst_unity_max As Integer
        Dim bin1 As String
        Dim vb_step As Integer
        Dim dot_flag As Boolean = False
        Dim link_data As file_read.st_name_link_data = MainFORM.gs_file_data.name_link_data(index)

        With link_data
            ' A mag starting with "&" is a hex bit mask. The lowest set bit gives vstep, and the
            ' mask divided by it gives vmax. For "&30" the bits are 110000 and the last 1 is four
            ' places from the right, so vstep is 16 and vmax is 48 / 16 = 3.
            If Microsoft.VisualBasic.Left(.mag, 1) = "&" Then
                bin1 = Convert.ToString(Convert.ToInt32(Mid(.mag, 2), 16), 2) '倍率の2進数表現
                For i = 0 To bin1.Length - 1 '2進数の中でlastの１を探す
                    If Mid(bin1, bin1.Length - i, 1) = 1 Then Exit For
                Next
                vb_step = 2 ^ i  '倍率の2進数の中でのlast1が単位
                .vmax = CInt("&H" & Mid(.mag, 2)) / vb_step
                .vstep = vb_step
            Else
                If .mold <> Enmold.D06 Then
                    ' The reciprocal of the divisor is scanned as text. For /4 it is "0.25",
                    ' giving step 25 and two decimals, so a raw count is shown as raw * 25 / 100.
                    ' Without a divisor it is "1", giving step 1 and no decimals.
                    bin1 = 1 / If(Microsoft.VisualBasic.Left(.mag, 1) = "/", CDbl(Mid(.mag, 2)), 1)
                    ' lst_unity counts the characters read after the point and becomes vlog.
                    ' lst_unity_max counts a non-zero digit plus the zeros after it, so the scan
                    ' stops once two zeros follow a non-zero digit after the point. It never reads
                    ' more than nine characters, so /3 keeps "0.3333333", which gives step 3333333
                    ' and seven decimals.
                    For i = 1 To Math.Min(bin1.Length, 9)
                        If dot_flag Then lst_unity += 1
                        If Mid(bin1, i, 1) = "." Then
                            dot_flag = True
                        ElseIf Mid(bin1, i, 1) <> "0" Then
                            lst_unity_max = 1
                        ElseIf lst_unity_max > 0 Then
                            lst_unity_max += 1
                        End If
                        If dot_flag And lst_unity_max > 2 Then Exit For
                    Next
                    ' The scanned digits are kept without the point, so "0.1" for /10 gives step 1
                    ' with one decimal place. A loop that ran to its end leaves i one past the
                    ' ninth character.
                    vb_step = Microsoft.VisualBasic.Left(bin1, Math.Min(i, 9)).Replace(".", "")
                    .vstep = vb_step
                    .vlog = lst_unity
                    ' Each range is the raw integer range of the type as Read_Memory_Name decodes
                    ' it: D00 and D01 are one byte, D02 and D03 are 16 bits, and D04 and D05 are
                    ' 32 bits. vmin is left as it was for the unsigned types.
                    Select Case .mold
                        Case Enmold.D00
                            .vmax = 255
                        Case Enmold.D01
                            .vmax = 127
                            .vmin = -128
                        Case Enmold.D02
                            .vmax = 65535
                        Case Enmold.D03
                            .vmax = 32767
                            .vmin = -32768
                        Case Enmold.D04
                            .vmax = 4294967295
                        Case Enmold.D05
                            .vmax = 2147483647
                            .vmin = -2147483648
                    End Select
                Else
                    ' Single values keep a step of 1 and no computed range.
                    .vstep = 1
                End If
            End If
        End With
        ' Storing the entry back lets later calls see a non-zero vstep and skip this work.
        MainFORM.gs_file_data.name_link_data(index) = link_data
    End Sub

    ''' <summary>
    ''' Steps through name_data in list order, with wheel up going to the previous name, and clamps
    ''' at both ends. A name not in the list leaves the box unchanged.
    ''' </summary>
    Private Sub Idv_name_box_MouseWheel(sender As Object, e As MouseEventArgs) Handles Idv_name_box.MouseWheel
        Dim ed As Integer
        ed = Array.IndexOf(MainFORM.gs_file_data.name_data, Idv_name_box.Text)
        If ed >= 0 Then
            ed += IIf(e.Delta > 0, -1, 1)
            If ed < 0 Then ed = 0
            If ed >= MainFORM.gs_file_data.name_data.Length Then ed = MainFORM.gs_file_data.name_data.Length - 1
            Idv_name_box.Text = MainFORM.gs_file_data.name_data(ed)
        End If
    End Sub

    Private Sub Idv_name_box_KeyDown(sender As Object, e As KeyEventArgs) Handles Idv_name_box.KeyDown
        ' Enter reads only while the line is connected, but the read button does not check this.
        If e.KeyCode = Keys.Enter And MainFORM.line_connecting Then
            Read_Memory_Name()
        End If
    End Sub
    Private Sub Name_Read_button_Click(sender As Object, e As EventArgs) Handles name_read_button.Click
        Read_Memory_Name()
    End Sub

    ''' <summary>
    ''' Looks up the typed name, reads its bytes from its address, and shows the decoded, scaled
    ''' value in name_read_box. It returns True only when every request succeeded, and
    ''' Write_Memory_Name relies on this for its check.
    ''' </summary>
    Private Function Read_Memory_Name() As Boolean
        MainFORM.timeout_timer.Enabled = False
        MainFORM.timeout_status = 0
        Dim Serial_Result As Boolean = False

        Dim st_name_data As file_read.st_name_link_data
        ' With no constant list loaded the name is not found either.
        Dim ix As Integer = If(MainFORM.gs_file_data.name_data Is Nothing, -1, Array.IndexOf(MainFORM.gs_file_data.name_data, Idv_name_box.Text))
        If ix >= 0 Then
            ' Scaling is worked out on first use of the entry.
            If MainFORM.gs_file_data.name_link_data(ix).vstep = 0 Then Call Make_name_calc_info(ix)
            st_name_data = MainFORM.gs_file_data.name_link_data(ix)
            Dim cData As New ComDat With {.Retry = 2} 'cData.Cmd , .Adr , .Retry , .SizeTx , .DatTx (Write.Status = 0)
            ' rx_size is the last loop index. EEPROM makes size requests, one byte each, while
            ' FLASH and other targets make one request.
            Dim rx_size As Integer = st_name_data.size - 1
            Select Case Combo_Target.SelectedItem
                Case "EEPROM"
                    cData.Cmd = Cmmd.ReEp
                    cData.SizeTx = 1
                Case "FLASH"
                    cData.Cmd = Cmmd.ReFl
                    cData.SizeTx = 4
                    rx_size = 0
                Case Else
                    cData.Cmd = Cmmd.ReCa
                    ' Other targets ask for the whole value in one request by using size as
                    ' SizeTx.
                    cData.SizeTx = st_name_data.size
                    rx_size = 0
            End Select

            ' The buffer length is size for EEPROM and other targets, and 4 for a FLASH word. Each
            ' reply's bytes are stored starting at offset i.
            Dim read_data_temp(Math.Max(cData.SizeTx - 1, rx_size)) As Byte
            Dim read_data_whole(st_name_data.size - 1) As Byte
            For i = 0 To rx_size
                ' For EEPROM each pass addresses the next byte. The other targets make a single
                ' pass at addr.
                cData.Adr = st_name_data.addr + i
                '送信ﾃﾞｰﾀへの変換
                Dim tx As Byte() = MainFORM.MakeTx(cData)

                '受信
                Dim st_rcv As MainFORM.st_rcv_data = MainFORM.Serial_send(tx, cData, True, False)

                '読み込み
                If st_rcv.status = 0 Or st_rcv.status = 2 Then
                    MsgBox("PC could't received data correctly", MsgBoxStyle.Critical)
                    MainFORM.timeout_timer.Enabled = True

                    Return Serial_Result
                Else
                    MainFORM.ResultRx(st_rcv, cData)
                    For j = 0 To cData.DatRx.Length - 1
                        read_data_temp(i + j) = cData.DatRx(j)
                    Next
                End If
            Next
            ' When the lengths match, the buffer is the value. Otherwise the value is cut out of
            ' the FLASH word from addr Mod 4, so a 2-byte value at 0x0106 takes bytes 2 and 3.
            If read_data_temp.Length = read_data_whole.Length Then
                read_data_whole = read_data_temp
            Else
                Array.Copy(read_data_temp, st_name_data.addr Mod 4, read_data_whole, 0, read_data_whole.Length)
            End If

            ' Multi-byte values are decoded by BitConverter in the PC's byte order. D01 is a
            ' signed byte, so 200 shows as -56, and D00 and unlisted types show the first byte
            ' unsigned.
            Select Case st_name_data.mold
                Case Enmold.D01
                    name_read_box.Text = IIf(read_data_whole(0) > 127,
                                                        read_data_whole(0) - 256,
                                                        read_data_whole(0))
                Case Enmold.D02
                    name_read_box.Text = BitConverter.ToUInt16(read_data_whole, 0).ToString
                Case Enmold.D03
                    name_read_box.Text = BitConverter.ToInt16(read_data_whole, 0).ToString
                Case Enmold.D04
                    name_read_box.Text = BitConverter.ToUInt32(read_data_whole, 0).ToString
                Case Enmold.D05
                    name_read_box.Text = BitConverter.ToInt32(read_data_whole, 0).ToString
                Case Enmold.D06
                    name_read_box.Text = BitConverter.ToSingle(read_data_whole, 0).ToString
                Case Else
                    name_read_box.Text = read_data_whole(0).ToString
            End Select
            ' Bit-mask entries keep only the masked bits and divide by vstep to shift them down.
            ' With mask &30 and byte 0x25, 0x25 And 0x30 = 32, and 32 / 16 = 2.
            If Microsoft.VisualBasic.Left(st_name_data.mag, 1) = "&" Then
                name_read_box.Text = (CLng(name_read_box.Text) And CInt("&H" & Mid(st_name_data.mag, 2))) / st_name_data.vstep
            Else
                ' Other entries are scaled as raw * vstep / 10^vlog, so /4 with raw 10 gives 10 *
                ' 25 / 100 = 2.5.
                name_read_box.Text = (CDbl(name_read_box.Text) * st_name_data.vstep) / 10 ^ st_name_data.vlog
            End If
            Serial_Result = True
        Else
            MsgBox("Constant name is disavailable", MsgBoxStyle.Critical)
        End If
        MainFORM.timeout_timer.Enabled = True
        Return Serial_Result
    End Function

    ''' <summary>
    ''' Each wheel event moves the value by one display step, vstep / 10^vlog, which is 0.25 for /4.
    ''' Bit-mask entries set vstep to 1 in st_name_data first, and wheel up lowers the value.
    ''' Singles skip the range and step checks below.
    ''' </summary>
    Private Sub Name_write_box_MouseWheel(sender As Object, e As MouseEventArgs) Handles name_write_box.MouseWheel
        Try
            Dim ix As Integer = Array.IndexOf(MainFORM.gs_file_data.name_data, Idv_name_box.Text)
            If ix >= 0 Then
                If MainFORM.gs_file_data.name_link_data(ix).vstep = 0 Then Call Make_name_calc_info(ix)
                Dim st_name_data As file_read.st_name_link_data = MainFORM.gs_file_data.name_link_data(ix)
                If Microsoft.VisualBasic.Left(st_name_data.mag, 1) = "&" Then st_name_data.vstep = 1
                ' Adding a number to the text makes VB convert the text to a number, so this is a
                ' numeric sum written back as text.
                name_write_box.Text = name_write_box.Text + IIf(e.Delta > 0, -1, 1) * st_name_data.vstep / 10 ^ st_name_data.vlog
                If st_name_data.mold = Enmold.D06 Then '単精度は丸めない
                    Return
                End If
                ' Limits are the raw range scaled for display, so for /4 on D00 the top is 255 *
                ' 25 / 100 = 63.75.
                If CDbl(name_write_box.Text) < st_name_data.vmin * st_name_data.vstep / 10 ^ st_name_data.vlog Then
                    name_write_box.Text = st_name_data.vmin * st_name_data.vstep / 10 ^ st_name_data.vlog
                ElseIf CDbl(name_write_box.Text) > st_name_data.vmax * st_name_data.vstep / 10 ^ st_name_data.vlog Then
                    name_write_box.Text = st_name_data.vmax * st_name_data.vstep / 10 ^ st_name_data.vlog
                ElseIf CDbl(name_write_box.Text) * 10 ^ st_name_data.vlog Mod st_name_data.vstep <> 0 Then
                    name_write_box.Text = (CDbl(name_write_box.Text) * 10 ^ st_name_data.vlog \ st_name_data.vstep) / 10 ^ st_name_data.vlog * st_name_data.vstep
                End If
            Else
                ' Without a name match the text simply moves by one. The catch below does the same
                ' when the lookup throws, for example when no name list is loaded.
                name_write_box.Text = name_write_box.Text + IIf(e.Delta > 0, -1, 1)
            End If
        Catch ex As Exception
            name_write_box.Text = name_write_box.Text + IIf(e.Delta > 0, -1, 1)
        End Try
    End Sub

    Private Sub Name_write_button_Click(sender As Object, e As EventArgs) Handles name_write_button.Click
        Write_Memory_Name()
    End Sub
    Private Sub NWB_Enter(sender As Object, e As KeyPressEventArgs) Handles name_write_box.KeyPress
        If e.KeyChar = ChrW(Keys.Enter) Then
            e.KeyChar = Chr(0) 'デフォルトのビープ音を消す
            If MainFORM.line_connecting = True Then
                Write_Memory_Name()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Checks name_write_box against the entry's scaling and turns it into the raw bytes of the
    ''' entry's type. It writes them at the entry's address and then compares the texts after
    ''' Read_Memory_Name. Bit-mask entries and FLASH values shorter than a word are read first, so
    ''' bits and bytes outside the value are written back unchanged.
    ''' </summary>
    Private Sub Write_Memory_Name()
        MainFORM.timeout_timer.Enabled = False
        MainFORM.timeout_status = 0
        Dim intvar, loop1 As Integer

        Dim ix As Integer
        Try
            ' IndexOf throws when no name list is loaded, and that case is reported the same way
            ' as an unknown name.
            ix = Array.IndexOf(MainFORM.gs_file_data.name_data, Idv_name_box.Text)
        Catch ex As Exception
            MsgBox("Constant name is disavailable", MsgBoxStyle.Critical)
            MainFORM.timeout_timer.Enabled = True
            Return
        End Try
        If ix >= 0 Then

            Dim name_write_data(3) As String
            Dim tmp_lng As Long
            Dim tmp_res As Single
            '検証
            Try
                ' A leading zero is added so ".5" and "-.5" match the "0.5" and "-0.5" text that
                ' name_read_box shows for the final comparison.
                If Microsoft.VisualBasic.Left(name_write_box.Text, 1) = "." Then name_write_box.Text = "0" & name_write_box.Text
                If Microsoft.VisualBasic.Left(name_write_box.Text, 2) = "-." Then name_write_box.Text = "-0" & Mid(name_write_box.Text, 2)
                tmp_res = CSng(name_write_box.Text)
            Catch ex As Exception
                MsgBox("Input value is wrong", MsgBoxStyle.Critical)
                MainFORM.timeout_timer.Enabled = True
                Return
            End Try

            If MainFORM.gs_file_data.name_link_data(ix).vstep = 0 Then Call Make_name_calc_info(ix)
            With MainFORM.gs_file_data.name_link_data(ix)
                If Microsoft.VisualBasic.Left(.mag, 1) = "/" And .mold <> Enmold.D06 Then
                    ' The value must be an exact multiple of the step. With /4, 2.6 gives 10.4
                    ' steps and is refused. Decimal keeps 1.1 with /100 at exactly 110 steps.
                    If CDec(name_write_box.Text) * CDec(10 ^ .vlog) / .vstep <> Int(CDec(name_write_box.Text) * CDec(10 ^ .vlog) / .vstep) Then
                        MsgBox("Input value must be " & .vstep / 10 ^ .vlog & " step", MsgBoxStyle.Critical)
                        MainFORM.timeout_timer.Enabled = True
                        Return
                    End If
                ElseIf Microsoft.VisualBasic.Left(.mag, 1) = "&" Then
                    ' Bit-mask values must be whole numbers. The text is compared with its Int
                    ' value, so 2.5 is refused and "2.0" is accepted.
                    If name_write_box.Text <> Int(name_write_box.Text) Then
                        MsgBox("Input value must be integer", MsgBoxStyle.Critical)
                        MainFORM.timeout_timer.Enabled = True
                        Return
                    End If
                End If

                If Microsoft.VisualBasic.Left(.mag, 1) = "&" Then '＊＊＊2進数使用
                    ' The range is 0 to vmax, the largest value the mask holds. With &30 that is
                    ' 0..3, and 2 becomes raw 2 * 16 = 32, already shifted into the mask's bits.
                    If CDbl(name_write_box.Text) < 0 Or CDbl(name_write_box.Text) > .vmax Then
                        MsgBox("Input value must be " & 0 & " ～ " & .vmax, MsgBoxStyle.Critical)
                        MainFORM.timeout_timer.Enabled = True
                        Return
                    End If
                    tmp_lng = CDbl(name_write_box.Text) * .vstep

                Else '＊＊＊2進数未使用
                    ' Make_name_calc_info gives vmax a positive value for integer types. When it
                    ' stays zero the value is handled as a single.
                    If .vmax > 0 Then '＊＊＊除算使用
                        ' The input is turned into raw counts by * 10^vlog / vstep and checked
                        ' against the type's raw range. For /4 on D00, 63.75 gives 255 and is
                        ' accepted, while 64 gives 256 and is refused.
                        If CDbl(name_write_box.Text) * 10 ^ .vlog / .vstep < .vmin Or CDbl(name_write_box.Text) * 10 ^ .vlog / .vstep > .vmax Then
                            MsgBox("Input value must be " & .vmin * .vstep / 10 ^ .vlog & " ～ " & .vmax * .vstep / 10 ^ .vlog, MsgBoxStyle.Critical)
                            MainFORM.timeout_timer.Enabled = True
                            Return
                        End If
                        tmp_lng = CDbl(name_write_box.Text) * 10 ^ .vlog / .vstep
                    Else '＊＊＊単精度浮動小数点
                        tmp_res = CSng(name_write_box.Text)
                    End If
                End If

                '送信ﾃﾞｰﾀセット
                Dim write_data(.size - 1) As Byte
                ' The multi-byte cases replace write_data with BitConverter's array, whose length
                ' comes from the type rather than from size. D01 stores a negative value as two's
                ' complement, so -56 becomes 200.
                Select Case .mold
                    Case Enmold.D00
                        write_data(0) = tmp_lng
                    Case Enmold.D01
                        write_data(0) = IIf(tmp_lng < 0, tmp_lng + 256, tmp_lng)
                    Case Enmold.D02
                        write_data = BitConverter.GetBytes(CType(tmp_lng, System.UInt16))
                    Case Enmold.D03
                        write_data = BitConverter.GetBytes(CType(tmp_lng, System.Int16))
                    Case Enmold.D04
                        write_data = BitConverter.GetBytes(CType(tmp_lng, System.UInt32))
                    Case Enmold.D05
                        write_data = BitConverter.GetBytes(CType(tmp_lng, System.Int32))
                    Case Else 'Enmold.D06  
                        write_data = BitConverter.GetBytes(tmp_res)
                End Select

                Dim cData As New ComDat With {.Retry = 2} 'cData.Cmd , .Adr , .Retry , .SizeTx , .DatTx (Write.Status = 0)
                cData.Adr = .addr
                ' A read comes first for bit-mask entries, which overwrite only the masked bits,
                ' and for FLASH values shorter than four bytes, which are merged into the current
                ' word.
                If Microsoft.VisualBasic.Left(.mag, 1) = "&" Or (Combo_Target.SelectedItem = "FLASH" And write_data.Length < 4) Then
                    Select Case Combo_Target.SelectedItem
                        Case "EEPROM"
                            cData.Cmd = Cmmd.ReEp
                            cData.SizeTx = 1
                        Case "FLASH"
                            cData.Cmd = Cmmd.ReFl
                            cData.SizeTx = 4
                        Case Else
                            cData.Cmd = Cmmd.ReCa
                            cData.SizeTx = 1
                    End Select
                    '送信ﾃﾞｰﾀへの変換
                    Dim tx As Byte() = MainFORM.MakeTx(cData)

                    '書き込み
                    Dim st_rcv As MainFORM.st_rcv_data = MainFORM.Serial_send(tx, cData, True, False)

                    '読み込み
                    If st_rcv.status = 0 Or st_rcv.status = 2 Then
                        MsgBox("PC could't received data correctly", MsgBoxStyle.Critical)
                        MainFORM.timeout_timer.Enabled = True
                        Return
                    Else
                        MainFORM.ResultRx(st_rcv, cData)
                        ' The bits are merged as 8-character binary strings, taking the new bit
                        ' where the mask has 1 and the old bit elsewhere. With mask 00110000, new
                        ' 00100000 and old 11001111, the result is 11101111. The old byte is
                        ' DatRx(0), or DatRx(Adr Mod 4) for FLASH.
                        If Microsoft.VisualBasic.Left(.mag, 1) = "&" Then
                            Dim write_byte As Byte
                            write_byte = tmp_lng
                            name_write_data(0) = Microsoft.VisualBasic.Right("0000000" & Convert.ToString(CByte("&H" & Mid(.mag, 2)), 2), 8)
                            name_write_data(1) = Microsoft.VisualBasic.Right("0000000" & Convert.ToString(write_byte, 2), 8)
                            name_write_data(2) = Microsoft.VisualBasic.Right("0000000" & Convert.ToString(cData.DatRx(IIf(Combo_Target.SelectedItem = "FLASH", cData.Adr Mod 4, 0)), 2), 8)
                            For i = 1 To 8
                                name_write_data(3) &= IIf(Mid(name_write_data(0), i, 1) = "1", Mid(name_write_data(1), i, 1), Mid(name_write_data(2), i, 1))
                            Next
                            write_data(0) = Convert.ToInt32(name_write_data(3), 2)
                        End If

                    End If
                End If

                '書き込み
                Select Case Combo_Target.SelectedItem
                    Case "EEPROM"
                        cData.Cmd = Cmmd.WeEp
                        cData.SizeTx = 1
                        ' EEPROM writes one byte per request across size addresses, with intvar as
                        ' the last loop index. FLASH sends one word and other targets send the
                        ' whole value at once.
                        intvar = .size - 1
                    Case "FLASH"
                        cData.Cmd = Cmmd.WeFl
                        cData.SizeTx = 4
                        intvar = 0
                    Case Else
                        cData.Cmd = Cmmd.WeCa
                        cData.SizeTx = .size
                        intvar = 0
                End Select
                ' A short FLASH value is placed into the word read earlier at addr Mod 4, and the
                ' whole word is sent, so a 2-byte value at 0x0106 fills bytes 2 and 3.
                If Combo_Target.SelectedItem = "FLASH" And write_data.Length < 4 Then
                    Array.Copy(write_data, 0, cData.DatRx, cData.Adr Mod cData.SizeTx, write_data.Length)
                    write_data = cData.DatRx
                End If
                cData.DatTx = write_data
                For loop1 = 0 To intvar
                    cData.Adr = .addr + loop1
                    ' EEPROM sends byte loop1 of write_data to address addr + loop1, so the order
                    ' of the bytes in write_data becomes their address order.
                    If Combo_Target.SelectedItem = "EEPROM" Then
                        cData.DatTx(0) = write_data(loop1)
                    End If
                    '送信ﾃﾞｰﾀへの変換
                    Dim tx As Byte() = MainFORM.MakeTx(cData)

                    '書き込み
                    Dim st_rcv As MainFORM.st_rcv_data = MainFORM.Serial_send(tx, cData, True, False)
                    If st_rcv.status = 0 Or st_rcv.status = 2 Then
                        MsgBox("PC could't received data correctly", MsgBoxStyle.Critical)
                        MainFORM.timeout_timer.Enabled = True
                        Return
                    End If
                Next
                ' Read_Memory_Name refreshes name_read_box and turns the timer back on. The write
                ' counts as correct only when the two texts match exactly.
                If Read_Memory_Name() = True Then
                    If name_write_box.Text = name_read_box.Text Then
                        MsgBox("Data Writing is finished correctly", MsgBoxStyle.OkOnly + MsgBoxStyle.Information)
                    Else
                        MsgBox("Data Writing is faled", MsgBoxStyle.Critical)
                    End If
                End If
            End With
        Else
            MsgBox("Constant name is disavailable", MsgBoxStyle.Critical)
        End If
        MainFORM.timeout_timer.Enabled = True
    End Sub
End Class
