' Loads a Shift-JIS data file into an st_file_data, clearing, filling and reconfiguring controls
' on MainFORM and SupportFORM along the way. file_reader first calls get_fledy_progre, which scans
' the file once to pick a numeric format code and may set nvm_type, file_type and the status text.
' file_reader then reads the file again from the top, and that code decides how each data line is
' parsed. Lines starting with '#' supply the model name, date, capacity list and named values. '$'
' lines switch modes or record SUM and CRC ranges, and the remaining lines become address-and-byte
' records plus ListView rows.
Imports System.IO
Imports System.Text

Public Module file_read
    ''' <summary>
    ''' One byte to write: the 16-bit address split into high and low bytes, plus the value. When
    ''' the data field contains Serial_, is_serial is set and main_Data holds 254 instead of file
    ''' data.
    ''' </summary>
    Public Structure st_Read_Write_data
        Public addr_high As Byte
        Public addr_low As Byte
        Public main_Data As Byte
        Public is_serial As Boolean
    End Structure
    Public Structure st_Read_Expect_data
        Public addr_high As Byte
        Public addr_low As Byte
        Public main_Data As Byte
        Public mask_Data As Byte
    End Structure
    Public Structure st_check_codedata
        Public addr_start As UInt16
        Public addr_end As UInt16
        Public main_Data As UInt32
    End Structure
    ''' <summary>
    ''' file_reader trims each array it fills to the number of entries read. command_data is indexed
    ''' by ListView row, not by read_write_data position.
    ''' </summary>
    Public Structure st_file_data
        Public read_write_data() As st_Read_Write_data
        Public read_expect_data() As st_Read_Expect_data
        Public crc_data() As st_check_codedata
        Public check_sum_data() As st_check_codedata
        Public name_data() As String
        Public name_link_data() As st_name_link_data
        Public command_data() As String

    End Structure

    ''' <summary>
    ''' Built from '#' lines containing '&gt; :'. addr is the most recent #Address number, mold
    ''' indexes mold_type, size is 1, 2 or 4 bytes according to that type, and mag is the text
    ''' between the type name and '&gt;'.
    ''' </summary>
    Public Structure st_name_link_data
        Public addr As Integer
        Public mold As Byte
        Public size As Byte
        Public mag As String
        Public vmin As Int64
        Public vmax As Int64
        Public vstep As Integer
        Public vlog As Integer
    End Structure

    ''' <summary>
    ''' Capacity entries are added to capa_array and CapacityComboBox at this same index, so
    ''' capa_array(n) belongs to combo item n. capa_array has 101 slots.
    ''' </summary>
    Public capa_index As Integer = 0
    Public capa_array(100) As Int16
    Public nvm_type As Integer = 0
    Public file_type As Integer = 0
    ''' <summary>
    ''' Order matters: the matching index is stored as mold, and indexes 0-1, 2-3 and 4-6 map to
    ''' sizes of 1, 2 and 4 bytes.
    ''' </summary>
    Public mold_type() As String = {"UINT8", "INT8", "UINT16", "INT16", "UINT32", "INT32", "FLOAT32"}
    Public capa_addr As Integer
    Public model_name As String

    ''' <summary>
    ''' Data lines are buffered in 65536-slot arrays and SUM and CRC entries in 101 slots each, all
    ''' trimmed at the end. More entries than that raise an index error.
    ''' </summary>
    Public Function file_reader(ByVal filename As String) As st_file_data
        Dim dat As New st_file_data
        Dim st_data(65535) As st_Read_Write_data
        Dim name_data(65535) As String
        Dim name_link(65535) As st_name_link_data
        Dim command_data(65535) As String
        Dim name_index As Integer
        Dim stAdr As Integer
        ' Mode for data lines, switched by $WRT and $CMP lines. It starts as WRT, so data before
        ' either marker counts as writes.
        Dim rwc As String = "WRT"

        Dim st_index As Integer = 0
        Dim list_index As Integer = 0
        Dim line_index As Integer = 0
        Dim st_crcdata(100) As st_check_codedata
        Dim crc_indx As Integer = 0
        Dim st_sumdata(100) As st_check_codedata
        Dim sum_indx As Integer = 0
        ' The name controls are re-enabled below only when names are found. The SUM and CRC
        ' buttons are not re-enabled in this function.
        MainFORM.sum_button.Enabled = False
        MainFORM.crc_button.Enabled = False
        MainFORM.UPdates.Text = ""
        model_name = ""
        SupportFORM.Idv_name_box.Enabled = False
        SupportFORM.Idv_name_box.Text = ""
        SupportFORM.name_write_button.Enabled = False
        SupportFORM.name_read_button.Enabled = False

        Dim narr() As String
        Dim sFle As Integer
        Dim msg As String = ""
        Dim made_from_found As Boolean
        Dim capa_addr_found As Boolean
        ' $TIMER state: 1 after an opening $TIMER, 2 or 3 once the next $TIMER carries the word
        ' expected for code 1001 or 1002, and 0 on a mismatch. Data lines for codes above 1000 are
        ' stored only while it is 2 or 3.
        Dim timer_cycle As Integer

        sFle = get_fledy_progre(filename)
        ' An early return leaves every array in dat as Nothing and the reset controls as they are.
        If sFle = 0 Then
            msg = msg & "本データはサポートしていません。" & vbCrLf & vbCrLf
            msg = msg & "$FORMAT,$PROGREの記載順序に問題がある可能性もあります。" & vbCrLf & vbCrLf

            msg = msg & "対応ファイル①:(FORMAT = 170020) And (PROGRE = 01)" & vbCrLf
            msg = msg & "対応ファイル②:(FORMAT = 170020) And (PROGRE = 02)" & vbCrLf
            msg = msg & "対応ファイル③:(FORMAT = 180014) And (PROGRE = 01)" & vbCrLf
            MsgBox(msg)
            Return dat
        End If
        ' Codes up to 100 mean EEPROM and 101-199 mean FLASH, e.g. FORMAT 180014 with PROGRE 02
        ' gives 102. An NVM nvm_type is left unchanged, and nvm_status 2 forces NVM.
        If sFle < 200 Then
            If nvm_type <> MT.NVM Then
                nvm_type = IIf(MainFORM.nvm_status = 2, MT.NVM, IIf(sFle > 100, MT.FLASH, MT.EEPROM))
            End If
            file_type = IIf(sFle > 100, MT.FLASH, MT.EEPROM)
        End If

        ' The file is reopened and read from its start. $FORMAT and $PROGRE were already consumed
        ' by get_fledy_progre, so they are skipped below.
        Dim sr As New StreamReader(filename, Encoding.GetEncoding("shift_jis"))
        Dim buff As String = String.Empty

        'MainForm初期化
        MainFORM.ListView.Items.Clear()

        MainFORM.CapacityComboBox.Items.Clear()
        capa_index = 0

        '最後まで読み込む
        While sr.Peek() >= 0
            ' Counts every physical line, blank ones included, so error messages name the real
            ' line and code 1000 can use the count as an address.
            line_index = line_index + 1

            Dim line_buff As String = sr.ReadLine()
            ' bufBK keeps the original spacing for tags that need it, such as '#MODEL ' and '> :'.
            ' The other tests use the stripped line_buff.
            Dim bufBK As String = line_buff
            Dim tmp As String

            '空白文字を取り除く
            line_buff = line_buff.Replace("　", "")
            line_buff = line_buff.Replace(" ", "")
            line_buff = line_buff.Replace(vbTab, "") 'タブ文字除去

            If line_buff <> "" Then
                ' Start 0 with count 1 tests only the first character, so a line is a comment only
                ' when its first non-blank character is '#'.
                If line_buff.IndexOfAny("#", 0, 1) >= 0 Then
                    If bufBK.IndexOf("#MODEL ") >= 0 Then
                        tmp = bufBK.Replace("#MODEL ", "")
                        model_name = tmp & " "
                    End If
                    If bufBK.IndexOf("#Made from") >= 0 Then
                        made_from_found = True
                    End If
                    '日付を読み込む
                    If bufBK.IndexOf("#DATE:") >= 0 Then
                        tmp = bufBK.Replace("#DATE:", "")
                        ' Replaces any EEPROM or FLASH text that get_fledy_progre put in UPdates.
                        MainFORM.UPdates.Text = tmp
                    End If

                    If line_buff.IndexOf("ADDR_OF_CAPACITY") >= 0 Then
                        tmp = line_buff.Replace("ADDR_OF_CAPACITY:", "")
                        tmp = tmp.Replace("#", "")
                        ' Works on the stripped line, so '# ADDR_OF_CAPACITY: 0100' leaves '0100',
                        ' which is read as hex 256.
                        capa_addr = CInt("&H" & tmp)
                        capa_addr_found = True
                    End If

                    If line_buff.IndexOf("RegistCapaList") >= 0 Then
                        ' The test uses the stripped line, but the removal needs the exact text
                        ' 'Regist Capa List;' in the original. For '#Regist Capa List;10;Small',
                        ' '10;Small' remains: hex 10 (16) goes to capa_array and 'Small' to the
                        ' combo.
                        tmp = bufBK.Replace("Regist Capa List;", "")
                        tmp = tmp.Replace("#", "")

                        '容量を取り出し
                        Dim narC() As String
                        narC = tmp.Split(";")
                        MainFORM.CapacityComboBox.Items.Insert(capa_index, narC(1))
                        capa_array(capa_index) = CInt("&H" & narC(0))
                        capa_index = capa_index + 1
                    End If

                    If Left(line_buff, 8) = "#Address" Then
                        Try
                            ' Reads the decimal number between '#Address' and the first colon, so
                            ' '#Address12:' gives 12. A missing colon or a non-number is ignored,
                            ' and stAdr keeps its previous value, which later names inherit.
                            stAdr = CInt(Mid(line_buff, 9, line_buff.IndexOf(":") - 8))
                        Catch ex As Exception
                        End Try
                    End If

                    If bufBK.IndexOf("> :") >= 0 Then
                        ' IndexOf is 0-based and Mid is 1-based, so adding 4 starts just past the
                        ' colon. In '#<UINT16 x10> :Speed', '>' is at index 12 and the name is
                        ' 'Speed'.
                        name_data(name_index) = Mid(bufBK, bufBK.IndexOf("> :") + 4)
                        name_link(name_index).addr = stAdr
                        ' The first type found as '<TYPE ' wins. If none matches, mold and size
                        ' stay 0, but the name is still kept.
                        For loop1 = 0 To mold_type.Length - 1
                            If bufBK.IndexOf("<" & mold_type(loop1) & " ") >= 0 Then
                                name_link(name_index).mold = CByte(loop1)
                                Select Case (loop1)
                                    Case 0, 1
                                        name_link(name_index).size = 1
                                    Case 2, 3
                                        name_link(name_index).size = 2
                                    Case Else
                                        name_link(name_index).size = 4
                                End Select

                                ' start lands just past '<TYPE ' and the length runs up to just
                                ' before '>'. In the example, start is 10 and the length is 12 -
                                ' 10 + 1 = 3, giving 'x10'.
                                Dim start As Integer = bufBK.IndexOf("<" & mold_type(loop1) & " ") + Len(mold_type(loop1)) + 3
                                name_link(name_index).mag = Mid(bufBK, start, bufBK.IndexOf("> :") - start + 1)
                                Exit For
                            End If
                        Next
                        ' Counted for every '> :' line, which keeps name_data and name_link
                        ' index-aligned.
                        name_index = name_index + 1

                    End If
                ElseIf line_buff.IndexOf("$FORMAT") >= 0 Then

                ElseIf line_buff.IndexOf("$PROGRE") >= 0 Then
                Else
                    If line_buff.IndexOf("$WRT") >= 0 Then
                        rwc = "WRT"

                    ElseIf line_buff.IndexOf("$CMP") >= 0 Then
                        rwc = "CMP"

                    ElseIf line_buff.IndexOf("$BANK") >= 0 Then

                    ElseIf line_buff.IndexOf("$LINE") >= 0 Then

                    ElseIf line_buff.IndexOf("$LOOP") >= 0 Then
                        ' A placeholder row with no read_write_data entry, so from here on
                        ' ListView rows run ahead of st_index.
                        MainFORM.ListView.Items.Add("FFFF", 0)
                        MainFORM.ListView.Items(list_index).SubItems.Add("FF")
                        MainFORM.ListView.Items(list_index).SubItems.Add("FF")
                        list_index = list_index + 1
                    ElseIf line_buff.IndexOf("$TIMER") >= 0 Then
                        If timer_cycle = 1 Then   'サイクルは１回固定
                            If sFle = 1001 And line_buff.IndexOf("OFF") >= 0 Then    'スタート待ちをスキップするためOFF待ち
                                timer_cycle = 2
                            ElseIf sFle = 1002 And line_buff.IndexOf("ON") >= 0 Then
                                timer_cycle = 3
                            Else
                                timer_cycle = 0  'エラーならば初期化
                            End If
                        Else
                            ' From 0, 2 or 3, another $TIMER restarts the pair, so a matched block
                            ' ends at the next $TIMER.
                            timer_cycle = 1  'サイクルは１回固定
                        End If

                    ElseIf line_buff.IndexOf("$SUM") >= 0 Then
                        ' Skipped for code 1. Example '$SUM,0000,0FFF,1234'; start and end must
                        ' fit in 16 bits and the value in 32, or the assignment throws.
                        If sFle > 1 Then
                            narr = line_buff.Split(",")
                            If narr.Length = 4 Then
                                st_sumdata(sum_indx).addr_start = CInt("&H" & narr(1))
                                st_sumdata(sum_indx).addr_end = CInt("&H" & narr(2))
                                st_sumdata(sum_indx).main_Data = CUInt("&H" & narr(3))
                                sum_indx = sum_indx + 1
                            Else
                                MsgBox("Format of the $SUM line in file data is invalid.")
                            End If
                        End If

                    ElseIf line_buff.IndexOf("$CRC") >= 0 Then
                        ' Unlike $SUM, this is read for every code, with the same field layout and
                        ' limits.
                        narr = line_buff.Split(",")
                        If narr.Length = 4 Then
                            st_crcdata(crc_indx).addr_start = CInt("&H" & narr(1))
                            st_crcdata(crc_indx).addr_end = CInt("&H" & narr(2))
                            st_crcdata(crc_indx).main_Data = CUInt("&H" & narr(3))
                            crc_indx = crc_indx + 1
                        Else
                            MsgBox("Format of the $CRC line in file data is invalid.")
                        End If
                    Else	'データの読み書き
                        narr = line_buff.Split(",")
                        Dim addr As Integer
                        Dim top As Integer	'データの先頭

                        '1000を下回る場合（ある程度割り切って、1000以降は$TIMEOFFまで書き込みのみの関数を使う）
                        If rwc = "WRT" Then	' state WRITE
                            ' Codes below 1000 need at least three fields, while codes from 1000
                            ' accept any field count.
                            If narr.Length > 2 Or sFle >= 1000 Then
                                Dim MAX_1 As Integer

                                ' MAX_1 and top have no initialisers, so they start at 0 and keep
                                ' their values across passes. Codes up to 1000 therefore store one
                                ' byte per line.
                                Select Case sFle
                                    Case Is < 1000
                                        ' For example, '01,2A,FF' gives address 1*256 + 42 = 298
                                        ' and byte FF.
                                        addr = CInt("&H" & narr(0)) * 256 + CInt("&H" & narr(1))
                                        top = 2
                                    Case 1000	'write only
                                        ' The address is the line's position, with the first line
                                        ' at 0. If the field is longer than two characters, five
                                        ' decimal digits starting 12 characters from its end give
                                        ' the address instead. The byte is the field's first two
                                        ' hex digits.
                                        addr = line_index - 1
                                        If narr(0).Length > 2 Then
                                            addr = CInt(Mid(narr(0), narr(0).Length - 11, 5))
                                        End If
                                    Case Else	'verify
                                        ' The last 16 fields are data, and the field before them
                                        ' is a hex address in 16-byte units. With 18 fields, field
                                        ' 1 '01F' gives 31*16 = 496 and the bytes go to 496-511.
                                        ' Outside a matched $TIMER block MAX_1 is -1, so nothing
                                        ' is added.
                                        addr = CInt("&H" & narr(narr.Length - 17)) * 16
                                        MAX_1 = IIf(timer_cycle > 1, 15, -1)
                                        top = narr.Length - 16
                                End Select

                                For i = 0 To MAX_1
                                    If sFle > 1000 Then
                                        ' Checked at i = 0, so such a line adds nothing. The test
                                        ' uses the line's base addr, so 4080 matches only a line
                                        ' that starts there.
                                        If narr(0) = "75" Or (nvm_type = MT.EEPROM And addr = 4080) Then Exit For
                                    End If

                                    ' The Byte assignment requires addr + i to be below 65536, and
                                    ' larger addresses raise an overflow.
                                    st_data(st_index).addr_high = (addr + i) \ 256
                                    st_data(st_index).addr_low = (addr + i) Mod 256

                                    ' Only field top is tested for every i, so a Serial_ field
                                    ' marks all bytes of the line as 254 and serial, and the list
                                    ' shows the field text.
                                    If 0 <= narr(top).IndexOf("Serial_") Then
                                        st_data(st_index).main_Data = 254
                                        st_data(st_index).is_serial = True
                                    Else
                                        st_data(st_index).main_Data = CInt("&H" & Left(narr(top + i), 2))
                                        st_data(st_index).is_serial = False
                                    End If


                                    ' Four upper-case hex digits, so 298 becomes '012A'.
                                    MainFORM.ListView.Items.Add(Right("000" & Hex(addr + i), 4), 0)

                                    If 0 <= narr(top).IndexOf("Serial_") Then
                                        MainFORM.ListView.Items(list_index).SubItems.Add(narr(top + i))
                                    Else
                                        MainFORM.ListView.Items(list_index).SubItems.Add(Left(narr(top + i), 2))
                                    End If

                                    ' Field 3 fills the third column only for codes below 1000,
                                    ' and the fourth column starts empty.
                                    If narr.Length > 3 And sFle < 1000 Then
                                        MainFORM.ListView.Items(list_index).SubItems.Add(narr(3))
                                    Else
                                        MainFORM.ListView.Items(list_index).SubItems.Add("00")
                                    End If
                                    MainFORM.ListView.Items(list_index).SubItems.Add("")
                                    list_index = list_index + 1
                                    st_index = st_index + 1
                                Next
                            Else
                                MsgBox("There is an error in datafile on " & line_index & "th line")
                            End If
                        ElseIf rwc = "CMP" AndAlso sFle < 1000 Then

                            If narr.Length > 2 Then
                                ' Compare rows go only to the ListView, with fields 0 and 1 joined
                                ' as the address text. CMP lines are skipped for codes from 1000.
                                MainFORM.ListView.Items.Add(narr(0) & narr(1), 0)
                                MainFORM.ListView.Items(list_index).SubItems.Add(narr(2))


                                If narr.Length > 3 Then
                                    MainFORM.ListView.Items(list_index).SubItems.Add(narr(3))
                                Else
                                    MainFORM.ListView.Items(list_index).SubItems.Add("00")
                                End If

                                MainFORM.ListView.Items(list_index).SubItems.Add("")

                                If narr.Length > 4 Then
                                    ' Indexed by ListView row, and rows without a fifth field stay
                                    ' Nothing.
                                    command_data(list_index) = narr(4)

                                End If

                                list_index = list_index + 1

                            Else
                                MsgBox("There is an error in datafile on " & line_index & "th line")
                            End If

                        End If
                    End If
                End If
            End If
        End While
        sr.Close()

        ' ReDim to count - 1 yields a zero-length array when nothing was read, so callers get an
        ' empty array rather than Nothing.
        ReDim Preserve st_data(st_index - 1)
        dat.read_write_data = st_data

        ReDim Preserve st_sumdata(sum_indx - 1)
        dat.check_sum_data = st_sumdata

        ReDim Preserve st_crcdata(crc_indx - 1)
        dat.crc_data = st_crcdata

        ReDim Preserve name_data(name_index - 1)
        dat.name_data = name_data
        If name_index > 0 Then
            SupportFORM.Idv_name_box.Enabled = True
            SupportFORM.Idv_name_box.Text = name_data(0)
            ' Name write and read are offered only while MainFORM reports line_connecting.
            If MainFORM.line_connecting Then
                SupportFORM.name_write_button.Enabled = True
            End If

            If MainFORM.line_connecting Then
                SupportFORM.name_read_button.Enabled = True
            End If
        End If

        ReDim Preserve name_link(name_index - 1)
        dat.name_link_data = name_link
        ReDim Preserve command_data(list_index - 1)
        dat.command_data = command_data


        Dim auto As New System.Windows.Forms.AutoCompleteStringCollection()
        auto.AddRange(name_data)
        SupportFORM.Idv_name_box.AutoCompleteCustomSource = auto

        If Not My.Settings.Ful_or_Smp Then
            ' The capacity group needs both an ADDR_OF_CAPACITY line and at least one capacity
            ' entry. Index 0 selects the first entry.
            If capa_addr_found = True And capa_index > 0 Then	'容量設定あり記載ある場合

                '容量グループ表示
                MainFORM.CapacityGroupBox.Show()
                MainFORM.CapacityComboBox.SelectedIndex = 0
                MainFORM.Height = 750
            Else
                '容量グループ非表示
                MainFORM.CapacityGroupBox.Hide()
                MainFORM.Height = 670
            End If
        End If

        ' Codes 201-299 come from FlightRead files and 300-399 from Command files. Both hide the
        ' write groups.
        If sFle > 200 And sFle < 400 Then
            MainFORM.GroupBox3.Text = IIf(sFle < 300, "No5. NVM read", "No5. Command Scenario")
            MainFORM.IWC.Text = IIf(sFle < 300, "Flight" & vbLf & "Recorder" & vbLf & "Read", "")
            MainFORM.GroupBox_No4.Visible = False
            MainFORM.GroupBox4.Visible = False
        Else
            MainFORM.GroupBox3.Text = "No5. NVM write"
            ' 'Initialize' is dropped from the label when a '#Made from' line was seen.
            MainFORM.IWC.Text = IIf(made_from_found, "", "Initialize" & vbLf) & "Write" & vbLf & "Check"
            MainFORM.GroupBox_No4.Visible = My.Settings.No4_hide_setting
            MainFORM.GroupBox4.Visible = True
        End If

        ' file_type is set only for codes below 200 or in get_fledy_progre, so other codes reuse
        ' an earlier value. Combo_Target changes only when connected and the index exists.
        My.Settings.TrgMem_I = IIf(file_type = MT.FLASH, 1, 0)
        If MainFORM.line_connecting = True And My.Settings.TrgMem_I < SupportFORM.Combo_Target.Items.Count Then
            SupportFORM.Combo_Target.SelectedIndex = My.Settings.TrgMem_I
        End If
        Return dat
    End Function

    ''' <summary>
    ''' Returns 1000 when the first line starts with two hex digits. When $PROGRE follows $FORMAT
    ''' 170020, 180014, FlightRead or Command, it returns PROGRE plus 0, 100, 200 or 300. $TIMER
    ''' lines give 1001 or 1002, and a bare $WRT before any $TIMER, or no match at all, gives 0.
    ''' </summary>
    Function get_fledy_progre(ByVal filename As String) As Integer
        Dim sr As New StreamReader(filename, Encoding.GetEncoding("shift_jis"))
        Dim format_type As Integer
        Dim timer_count As Integer
        Dim timer_code As Integer
        Const isFMT_170020 As Integer = 1
        Const isFMT_180014 As Integer = 2
        Const isFLIGHT_READ As Integer = 3
        Const isCOMMAND As Integer = 4
        Dim top_line As Boolean = True

        '最後まで読み込む
        While sr.Peek() >= 0
            Dim buff As String = sr.ReadLine()
            buff = buff.Replace("　", "")
            buff = buff.Replace(" ", "")
            buff = buff.Replace(vbTab, "") 'タブ文字除去

            If top_line Then
                Try
                    ' Only the first physical line is tried, and a blank, '#' or '$' line fails
                    ' the parse and ends the test. Unless nvm_status is 2, the user chooses EEPROM
                    ' or FLASH.
                    buff = CStr(CInt("&H" & Left(buff, 2)))
                    sr.Close()
                    If MainFORM.nvm_status <> 2 Then    'unknown
                        nvm_type = IIf(MsgBox("This file format may be EEPROM or FLASH. Is this file EEPROM?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes, MT.EEPROM, MT.FLASH)
                        MainFORM.UPdates.Text = IIf(nvm_type = MT.EEPROM, "EEPROM", "FLASH")
                        file_type = nvm_type
                    End If
                    Return 1000
                Catch ex As Exception
                    top_line = False
                End Try
            End If

            If buff <> "" Then
                '先頭に#がある行を読み飛ばす
                If buff.IndexOfAny("#", 0, 1) < 0 Then
                    If buff.IndexOf("$FORMAT,170020") >= 0 Then
                        format_type = isFMT_170020

                    ElseIf buff.IndexOf("$FORMAT,180014") >= 0 Then
                        format_type = isFMT_180014
                    ElseIf buff.IndexOf("$FORMAT,FlightRead") >= 0 Then
                        format_type = isFLIGHT_READ
                    ElseIf buff.IndexOf("$FORMAT,Command") >= 0 Then
                        format_type = isCOMMAND
                    Else
                        ' A $PROGRE before any $FORMAT matches none of these branches and is
                        ' ignored. '$FORMAT,180014' then '$PROGRE,02' returns 2 + 100 = 102.
                        If format_type = isFMT_170020 And buff.IndexOf("$PROGRE") >= 0 Then
                            sr.Close()
                            Return Integer.Parse(buff.Replace("$PROGRE,", ""))

                        ElseIf format_type = isFMT_180014 And buff.IndexOf("$PROGRE") >= 0 Then
                            sr.Close()
                            Return Integer.Parse(buff.Replace("$PROGRE,", "")) + 100

                        ElseIf format_type = isFLIGHT_READ And buff.IndexOf("$PROGRE") >= 0 Then
                            sr.Close()
                            Return Integer.Parse(buff.Replace("$PROGRE,", "")) + 200

                        ElseIf format_type = isCOMMAND And buff.IndexOf("$PROGRE") >= 0 Then
                            sr.Close()
                            Return Integer.Parse(buff.Replace("$PROGRE,", "")) + 300

                        ElseIf buff.IndexOf("$TIMER,") >= 0 Then
                            ' The first $TIMER only counts. The second gives 1001 if it contains
                            ' OFF and 1002 otherwise, and a third gives 1003. A file with a single
                            ' $TIMER ends with 0.
                            If timer_count = 1 Then
                                timer_code = 1000 + (IIf(buff.IndexOf("OFF") >= 0, 1, 2))
                            End If
                            If timer_count = 2 Then
                                timer_code = 1003
                            End If
                            timer_count = timer_count + 1

                        ElseIf buff = "$WRT" And timer_count = 0 Then
                            sr.Close()
                            Return 0  '現状はサポート外
                        End If
                    End If

                End If
            End If
        End While

        sr.Close()
        ' The user's answer turns 1003 into 1002 (EEPROM) or 1001 (FLASH), the codes file_reader
        ' expects. Unless nvm_status is 2, nvm_type and file_type follow.
        If timer_code > 1000 Then
            If timer_code = 1003 Then
                timer_code = IIf(MsgBox("This file includes EEPROM and FLASH. Would you reflect EEPROM side?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes, 1002, 1001)
            End If
            If MainFORM.nvm_status <> 2 Then
                nvm_type = IIf(timer_code = 1002, MT.EEPROM, MT.FLASH)
                MainFORM.UPdates.Text = IIf(nvm_type = MT.EEPROM, "EEPROM", "FLASH")
                file_type = nvm_type
            End If
        End If
        Return timer_code

    End Function


End Module
