Imports Settings = ASB_Setter.My.MySettings

''' <summary>Loading data files through file_read.file_reader, as the "..." dialog does.</summary>
Public Class FileReadTests
    <Fact>
    Public Sub Format170020_rows_checks_names_and_capacity()
        ' The file mixes write rows, two $SUM and two $CRC lines, name-link comment lines and a
        ' capacity list, so one load checks every kind of line that file_reader handles for format
        ' 170020.
        Dim f As String = DataFile("f170020.txt",
            "#MODEL TestModel", "#DATE:2026/12/01", "$FORMAT,170020", "$PROGRE,02", "$WRT",
            "01,00,AA", "01,01,Serial_0", "01,02,BB,0F",
            "$SUM,0100,0102,1234", "$CRC,0100,0102,ABCD", "$SUM,0100,0102,80000001", "$CRC,0100,0102,8000ABCD",
            "#Address16:", "#<UINT16 x10> :Speed", "#Address18:", "#<INT8 &H30> :Mode",
            "#ADDR_OF_CAPACITY:0200", "#Regist Capa List;1F;64K", "#Regist Capa List;3F;128K")
        Run(Sub()
                ' This is set before loading, as Capacity_set_writes_the_chosen_byte also does, so
                ' the capacity assertions below run under this setting.
                Settings.Default.Ful_or_Smp = False
                Load(f)
                Dim d = Main.gs_file_data
                Assert.Equal(3, d.read_write_data.Length)
                ' Row "01,00,AA" splits into address high 01, address low 00 and data AA.
                Assert.Equal({1, 0, &HAA}, {d.read_write_data(0).addr_high, d.read_write_data(0).addr_low, d.read_write_data(0).main_Data})
                ' A Serial_ token in the data field marks the row as serial, and the list view
                ' shows the token instead of a byte.
                Assert.True(d.read_write_data(1).is_serial)
                Assert.Equal("Serial_0", Main.ListView.Items(1).SubItems(1).Text)
                ' The optional fourth field of "01,02,BB,0F" lands in the third list column.
                Assert.Equal("0F", Main.ListView.Items(2).SubItems(2).Text)
                ' $SUM fields are parsed as hex: 0100 and 0102 become the range ends, and 1234
                ' becomes the expected value.
                Assert.Equal({&H100US, &H102US}, {d.check_sum_data(0).addr_start, d.check_sum_data(0).addr_end})
                Assert.Equal(&H1234UI, d.check_sum_data(0).main_Data)
                Assert.Equal(&HABCDUI, d.crc_data(0).main_Data)
                ' The second SUM and CRC values have the top bit set, 80000001 and 8000ABCD, so
                ' they must come back whole as UInteger.
                Assert.Equal({&H80000001UI, &H8000ABCDUI}, {d.check_sum_data(1).main_Data, d.crc_data(1).main_Data})
                Assert.Equal({"Speed", "Mode"}, d.name_data)
                ' The number in "#Address16:" is taken as it stands, 16 and 18, and each address
                ' links to the name line after it.
                Assert.Equal({16, 18}, d.name_link_data.Select(Function(n) n.addr))
                Assert.Equal({"x10", "&H30"}, d.name_link_data.Select(Function(n) n.mag))
                ' The type word indexes Enmold in the order UINT8, INT8, UINT16 and so on, so
                ' UINT16 gives D02 and INT8 gives D01.
                Assert.Equal({CByte(Enmold.D02), CByte(Enmold.D01)}, d.name_link_data.Select(Function(n) n.mold))
                Assert.Equal("2026/12/01", Main.UPdates.Text)
                ' The model name keeps a trailing space after the #MODEL text.
                Assert.Equal("TestModel ", file_read.model_name)
                ' The capacity address 0200 is read as hex, which is 512.
                Assert.Equal(&H200, file_read.capa_addr)
                Assert.Equal({"64K", "128K"}, Main.CapacityComboBox.Items.Cast(Of String))
                ' capa_array holds the middle fields of the capacity lines in order, so index 1 is
                ' 3F from the 128K line.
                Assert.Equal(CShort(&H3F), file_read.capa_array(1))
                Assert.True(Main.CapacityGroupBox.Visible)
                ' This file gives the NVM write title to the job box and an EEPROM file type.
                Assert.Equal("No5. NVM write", Main.GroupBox3.Text)
                Assert.Equal(MT.EEPROM, CType(file_read.file_type, MT))
            End Sub)
    End Sub

    <Fact>
    Public Sub Progre01_skips_sum_lines_and_180014_is_flash()
        ' PROGRE 01 drops the $SUM line, so no checksum data remains while the single write row is
        ' kept.
        Dim f1 As String = DataFile("p01.txt", "$FORMAT,170020", "$PROGRE,01", "00,10,01", "$SUM,0000,0010,0001")
        ' Format 180014 loads as a FLASH file, and its $CRC line is kept under PROGRE 01.
        Dim f2 As String = DataFile("p180014.txt", "$FORMAT,180014", "$PROGRE,01", "00,10,01", "$CRC,0000,0010,0001")
        Run(Sub()
                Load(f1)
                Assert.Empty(Main.gs_file_data.check_sum_data)
                Assert.Single(Main.gs_file_data.read_write_data)
                Load(f2)
                Assert.Equal(MT.FLASH, CType(file_read.file_type, MT))
                Assert.Single(Main.gs_file_data.crc_data)
            End Sub)
    End Sub

    <Fact>
    Public Sub FlightRead_and_Command_files_set_the_start_job()
        ' FlightRead rows after $CMP are listed by their first two fields joined, so 00 and 01
        ' give 0001.
        Dim fl As String = DataFile("flight.txt", "$FORMAT,FlightRead", "$PROGRE,01", "$CMP", "00,01,00", "00,02,00")
        ' In a Command row the last field, 0256, becomes command_data, and $LOOP adds a row listed
        ' as FFFF.
        Dim cm As String = DataFile("command.txt", "$FORMAT,Command", "$PROGRE,01", "$CMP", "00,01,02,01,0256", "$LOOP")
        Run(Sub()
                Load(fl)
                Assert.Equal("No5. NVM read", Main.GroupBox3.Text)
                Assert.Equal({"0001", "0002"}, Main.ListView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                Load(cm)
                Assert.Equal("No5. Command Scenario", Main.GroupBox3.Text)
                Assert.Equal("0256", Main.gs_file_data.command_data(0))
                Assert.Equal({"0001", "FFFF"}, Main.ListView.Items.Cast(Of ListViewItem).Select(Function(i) i.Text))
                ' With No4_hide_setting on, loading an ordinary 170020 file afterwards must still
                ' leave GroupBox_No4 visible.
                Settings.Default.No4_hide_setting = True
                Load(DataFile("after.txt", "$FORMAT,170020", "$PROGRE,01", "00,10,01"))
                Assert.True(Main.GroupBox_No4.Visible)
            End Sub)
    End Sub

    <Fact>
    Public Sub Raw_hex_dump_asks_for_the_memory_and_numbers_rows_by_line()
        ' These lines carry no $FORMAT header, and the test expects them to be taken one byte per
        ' line.
        Dim f As String = DataFile("raw.txt", "A1", "B2", "C3")
        Run(Sub()
                ' The port is closed and old messages are cleared, so only the memory question is
                ' collected.
                button_control.portclose()
                TakeMessages()
                ' Answering No to the memory question gives a FLASH file.
                Answers.Enqueue("No")
                Load(f)
                Assert.Contains(TakeMessages(), Function(m) m.Contains("EEPROM or FLASH"))
                Assert.Equal(MT.FLASH, CType(file_read.file_type, MT))
                Assert.Equal({&HA1, &HB2, &HC3}, Main.gs_file_data.read_write_data.Select(Function(r) CInt(r.main_Data)))
                ' Addresses follow line order: the first line is at 0 and the third at 2.
                Assert.Equal({0, 1, 2}, Main.gs_file_data.read_write_data.Select(Function(r) CInt(r.addr_low)))
            End Sub)
    End Sub

    <Fact>
    Public Sub Timer_file_keeps_only_the_chosen_section()
        ' Verify rows: a line number, then 16 data fields. Three $TIMER lines ask for the side; No
        ' takes the FLASH side, the section after OFF.
        Dim row1 As String = "0001," & String.Join(",", Enumerable.Repeat("11", 16))
        ' row2 sits in the section after the second ON, so choosing the FLASH side drops it.
        Dim row2 As String = "0002," & String.Join(",", Enumerable.Repeat("22", 16))
        Dim f As String = DataFile("timer.txt", "$TIMER,ON", "$TIMER,OFF", row1, "$TIMER,ON", row2)
        Run(Sub()
                button_control.portclose()
                TakeMessages()
                Answers.Enqueue("No")
                Load(f)
                Assert.Contains(TakeMessages(), Function(m) m.Contains("EEPROM and FLASH"))
                Dim rows = Main.gs_file_data.read_write_data
                ' Only row1's 16 data fields survive.
                Assert.Equal(16, rows.Length)
                Assert.All(rows, Sub(r) Assert.Equal(&H11, CInt(r.main_Data)))
                ' Line number 0001 puts its first byte at 10 hex, one 16-byte row past address 0.
                Assert.Equal(&H10, CInt(rows(0).addr_low))
                Assert.Equal(MT.FLASH, CType(file_read.file_type, MT))
            End Sub)
    End Sub

    <Fact>
    Public Sub Unsupported_file_gives_its_message_and_no_data()
        ' Format 999999 is not one the reader knows.
        Dim f As String = DataFile("bad.txt", "$FORMAT,999999", "$PROGRE,01", "00,01,02")
        Run(Sub()
                TakeMessages()
                ' This calls file_reader directly, without Load, so only the returned data and the
                ' message are checked.
                Dim d = file_read.file_reader(f)
                ' No write rows are read, so read_write_data stays Nothing, and the message names
                ' the supported format 170020.
                Assert.Null(d.read_write_data)
                Assert.Contains(TakeMessages(), Function(m) m.Contains("170020"))
            End Sub)
    End Sub
End Class
