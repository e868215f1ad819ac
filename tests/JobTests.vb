''' <summary>The main window's jobs against the board stand-in, clicked as a user would.</summary>
Public Class JobTests
    ''' <summary>
    ''' The six write rows sit at 0100-0103, 0105 and 0108, with the serial row fifth. List indexes
    ''' 0-3 are the fixed bytes, 4 is the serial row and 5 is the byte at 0108, and several tests
    ''' below rely on this order.
    ''' </summary>
    Private Shared Function WriteFile(name As String, format As String, progre As String) As String
        Return DataFile(name, "$FORMAT," & format, "$PROGRE," & progre, "$WRT",
                        "01,00,11", "01,01,22", "01,02,33", "01,03,44", "01,05,Serial_0", "01,08,66")
    End Function

    ''' <summary>
    ''' Each board kind gets a format it accepts: 170020 with PROGRE 02 for the EEPROM and NVM
    ''' boards, and 180014 with PROGRE 01 for the FLASH board.
    ''' </summary>
    <Theory>
    <InlineData("eeprom", "170020", "02")>
    <InlineData("flash", "180014", "01")>
    <InlineData("nvm", "170020", "02")>
    Public Sub Write_then_all_read_gives_the_files_bytes(kind As String, format As String, progre As String)
        Dim f As String = WriteFile("write-" & kind & ".txt", format, progre)
        Run(Sub()
                Connect(kind)
                Load(f)
                TakeMessages()
                RunJob(Main.Start_Button)
                ' The finished message names NVM for every board kind here.
                Assert.Contains(TakeMessages(), Function(m) m.Contains("NVM writting is finished!!"))
                RunJob(Main.ALL_read_button)
                Assert.Contains(TakeMessages(), Function(m) m.Contains("All reading is finished!!"))
                ' Column 3 holds the bytes read back from the board.
                Dim pcb = Main.ListView.Items.Cast(Of ListViewItem).Select(Function(i) i.SubItems(3).Text).ToArray()
                Assert.Equal({"11", "22", "33", "44"}, pcb.Take(4))
                Assert.Equal("66", pcb(5))
                ' The serial row is written with a serial byte rather than left erased, so it
                ' differs from the file's token and turns red, while matching rows keep
                ' InactiveCaption.
                Assert.NotEqual("FF", pcb(4))
                Assert.Equal(Color.Red, Main.ListView.Items(4).BackColor)
                Assert.Equal(SystemColors.InactiveCaption, Main.ListView.Items(0).BackColor)
            End Sub)
    End Sub

    <Fact>
    Public Sub File_dialog_and_drop_load_the_file()
        Dim f As String = WriteFile("dialog.txt", "170020", "02")
        Dim dropped As String = DataFile("drop.txt", "$FORMAT,170020", "$PROGRE,02", "$WRT", "02,00,01")
        Run(Sub()
                If Not Main.Visible Then Main.Show()
                Main.ListView.Items.Clear()
                ' The harness's dialog answerer types this name into the open dialog.
                FileName = f
                Main.file_select_button.PerformClick()
                Assert.Equal(f, Main.filename_box.Text)
                ' The six rows come from WriteFile.
                Assert.Equal(6, Main.ListView.Items.Count)
                Dim data As New DataObject(DataFormats.FileDrop, {dropped})
                Dim drop As New DragEventArgs(data, 0, 0, 0, DragDropEffects.Copy, DragDropEffects.Copy)
                ' OnDragDrop is protected, so it is invoked through reflection on the main form
                ' with a FileDrop data object holding the path.
                GetType(Form).GetMethod("OnDragDrop", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Main, {drop})
                Assert.Equal(dropped, Main.filename_box.Text)
                ' Row 02,00,01 is listed as 0200.
                Assert.Equal("0200", Main.ListView.Items(0).Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub Line_follows_the_board_kind_and_its_loss()
        Run(Sub()
                Connect("eeprom")
                Assert.Equal("Line is connecting", Main.connect_label.Text)
                Assert.Equal("ID:01020304_V005", Main.ID.Text.Replace(" ", ""))
                ' The product name may reach the title after Connect returns, hence the wait.
                Assert.True(WaitFor(Function() Main.Text.EndsWith("- STANDIN-BOARD -")))
                Assert.True(Main.Init_E_button.Enabled)
                Assert.False(Main.Init_F_button.Enabled)
                ' An EEPROM board offers only EEPROM in the support window.
                Assert.Equal({"EEPROM"}, Support.Combo_Target.Items.Cast(Of String))
                Connect("flash")
                Assert.True(Main.Init_F_button.Enabled)
                Assert.False(Main.Init_A_button.Enabled)
                Assert.Equal({"EEPROM", "FLASH"}, Support.Combo_Target.Items.Cast(Of String))
                ' An NVM board enables the all-initialize button and lists only NVM as its target.
                Connect("nvm")
                Assert.True(Main.Init_A_button.Enabled AndAlso Main.ALL_read_button.Enabled)
                Assert.Equal({"NVM"}, Support.Combo_Target.Items.Cast(Of String))
                Board("stop")
                Assert.True(WaitFor(Function() Main.connect_label.Text = "Line is not connecting", 10))
                Assert.False(Main.Start_Button.Enabled)
                ' The port list keeps its first entry selected while the port is closed.
                button_control.portclose()
                Main.cmbPortName.SelectedIndex = 0
                WaitFor(Function() False, 1)
                Assert.Equal(0, Main.cmbPortName.SelectedIndex)
            End Sub)
    End Sub

    <Fact>
    Public Sub Initialize_buttons_erase_the_memories()
        Dim f As String = WriteFile("init.txt", "170020", "02")
        Run(Sub()
                Connect("nvm")
                Load(f)
                RunJob(Main.Start_Button)
                TakeMessages()
                RunJob(Main.Init_E_button)
                ' An NVM board keeps its EEPROM data in the NVM.
                RunJob(Main.ALL_read_button)
                ' Row 0, at 0100, was written as 11; after the EEPROM initialize it reads as
                ' erased FF.
                Assert.Equal("FF", Main.ListView.Items(0).SubItems(3).Text)
                RunJob(Main.Init_F_button)
                RunJob(Main.Init_A_button)
                Dim msgs As String() = TakeMessages()
                ' All three initialize jobs report success, and the all-initialize job has its own
                ' text.
                Assert.Equal(3, msgs.Count(Function(m) m.Contains("Initialization is successed")))
                Assert.Contains("OK!!  ALL Initialization is successed!!", msgs)
                ' The byte after 4B 04 picks the initialize: 01 for the EEPROM (the NVM), 02 for
                ' EEPROM and FLASH, 00 for all. The leading 04 counts the bytes that follow, BCC
                ' included.
                Assert.Contains("rx: 04 4B 04 01", BoardLog())
                Assert.Contains("rx: 04 4B 04 02", BoardLog())
                Assert.Contains("rx: 04 4B 04 00", BoardLog())
            End Sub)
    End Sub

    <Fact>
    Public Sub Next_difference_button_selects_the_next_red_row()
        Dim f As String = WriteFile("diff.txt", "170020", "02")
        Run(Sub()
                Connect("eeprom")
                Load(f)
                RunJob(Main.Start_Button)
                RunJob(Main.ALL_read_button)
                Main.ListView.SelectedItems.Clear()
                ' Button1 selects the next red row; with nothing selected it finds row 4, the
                ' serial row.
                Main.Button1.PerformClick()
                Assert.Equal(4, Main.ListView.SelectedItems(0).Index)
                Main.ListView.Items(4).Selected = False
                Main.ListView.Items(5).Selected = True
                Main.Button1.PerformClick()
                ' From row 5, the last row, the search comes back to row 4, the only red row.
                Assert.Equal(4, Main.ListView.SelectedItems(0).Index)
            End Sub)
    End Sub

    <Theory>
    <InlineData("eeprom", "170020")>
    <InlineData("flash", "180014")>
    <InlineData("nvm", "170020")>
    Public Sub Sum_and_crc_checks_compare_with_the_file(kind As String, format As String)
        ' Bytes 11 22 33 44 at 0100-0103: sum AA, CRC-16/CCITT (initial FFFF) 59F3. Cmd 9 sends no
        ' range: on the flash board the file's value is the CRC of the whole FLASH, 6834 with these
        ' bytes alone, so that file has no random serial byte.
        Dim good As String = DataFile("sum-" & kind & ".txt", "$FORMAT," & format, "$PROGRE,02", "$WRT",
            "01,00,11", "01,01,22", "01,02,33", "01,03,44", If(kind = "flash", "#", "01,04,Serial_0"),
            "$SUM,0100,0103,00AA", "$CRC,0100,0103," & If(kind = "flash", "6834", "59F3"))
        ' The bad file writes one row and expects SUM AB, one more than the written bytes' sum,
        ' and CRC 0001, which matches neither expected CRC.
        Dim bad As String = DataFile("sumng-" & kind & ".txt", "$FORMAT," & format, "$PROGRE,02", "$WRT",
            "01,00,11", "$SUM,0100,0103,00AB", "$CRC,0100,0103,0001")
        Run(Sub()
                Connect(kind)
                Load(good)
                RunJob(Main.Start_Button)
                TakeMessages()
                RunJob(Main.sum_button)
                ' SUM always sums the EEPROM, which a FLASH write leaves erased.
                If kind <> "flash" Then Assert.StartsWith("OK!!", TakeMessages().Last())
                RunJob(Main.crc_button)
                ' The last message is the CRC result, and on EEPROM and NVM boards it also reports
                ' the serial number.
                Dim msg As String = TakeMessages().Last()
                Assert.StartsWith("OK!!", msg)
                If kind <> "flash" Then Assert.Contains("serialNo is ", msg)
                ' The bad file is loaded without writing, so the board still holds the good file's
                ' bytes and both checks must fail.
                Load(bad)
                RunJob(Main.sum_button)
                Assert.StartsWith("NG!!", TakeMessages().Last())
                RunJob(Main.crc_button)
                Assert.StartsWith("NG!!", TakeMessages().Last())
            End Sub)
    End Sub

    <Fact>
    Public Sub Iwc_initializes_writes_and_checks_in_one_go()
        ' 5A + A5 = FF, so the $SUM value 00FF matches the two bytes.
        Dim f As String = DataFile("iwc.txt", "#MODEL M1", "$FORMAT,170020", "$PROGRE,02", "$WRT", "00,10,5A", "00,11,A5", "$SUM,0010,0011,00FF")
        Run(Sub()
                Connect("eeprom")
                Load(f)
                ' ModeChange switches the main window to the mode that shows the IWC button.
                If Not Main.IWC.Visible Then Main.ModeChange.PerformClick()
                TakeMessages()
                RunJob(Main.IWC, 90)
                Dim msgs As String() = TakeMessages()
                ' Exactly two messages are expected: the start confirmation, answered Yes by
                ' default, and a result naming the #MODEL text and the memory.
                Assert.Equal({"Start, OK?", "OK!!" & vbLf & "M1 EEPROM" & vbLf & "Initialize & Write & Check is completed."}, msgs)
                ' Frame 02 43 is the EEPROM initialize start that the IWC run sends.
                Assert.Contains("rx: 02 43", BoardLog())
            End Sub)
    End Sub

    ''' <summary>Starts writing 600 bytes to an EEPROM board, some 10 s of frames, and returns once it runs.</summary>
    Private Shared Sub StartLongWrite()
        ' Addresses 0 to 599 split into hex high and low bytes, so 300 gives 01,2C; each row
        ' writes 01.
        Dim rows = Enumerable.Range(0, 600).Select(Function(a) (a \ 256).ToString("X2") & "," & (a Mod 256).ToString("X2") & ",01")
        Dim f As String = DataFile("long.txt", {"$FORMAT,170020", "$PROGRE,02", "$WRT"}.Concat(rows).ToArray())
        Connect("eeprom")
        Load(f)
        TakeMessages()
        Click(Main.Start_Button)
        ' The sub returns as soon as the worker runs, leaving the write in progress.
        Assert.True(WaitFor(Function() Main.BackgroundWorker1.IsBusy, 10))
    End Sub

    ''' <summary>Clicks Stop and checks that the running job ends with the Canceled message.</summary>
    Private Shared Sub StopAndExpectCanceled()
        Click(Main.Stop_Button)
        ' Stop_Button turns disabled once the job is over; the messages since StartLongWrite
        ' cleared them must be exactly Canceled.
        Assert.True(WaitFor(Function() Not Main.Stop_Button.Enabled, 20))
        Assert.Equal({"Canceled"}, TakeMessages())
    End Sub

    <Fact>
    Public Sub Stop_cancels_a_running_write()
        Run(Sub()
                StartLongWrite()
                ' A second of writing lets the stop land mid-run.
                WaitFor(Function() False, 1)
                StopAndExpectCanceled()
            End Sub)
    End Sub

    <Fact>
    Public Sub Naks_outside_the_memory_end_in_the_partial_warnings()
        Dim f As String = DataFile("outside.txt", "$FORMAT,170020", "$PROGRE,02", "$WRT", "0F,FF,01", "10,00,02")
        Run(Sub()
                Connect("eeprom")
                Load(f)
                TakeMessages()
                RunJob(Main.Start_Button)
                ' One refused byte turns both the write and the read into their partial-warning
                ' messages.
                Assert.Equal({"NVM writting is finished, but it's not all correctly!"}, TakeMessages())
                RunJob(Main.ALL_read_button)
                Assert.Equal({"All reading is finished, but it's not all correctly!"}, TakeMessages())
                ' The byte at 0FFF still reads back as 01.
                Assert.Equal("01", Main.ListView.Items(0).SubItems(3).Text)
                ' A NAK to the byte read (49) is asked again as 4A.
                Assert.Contains("rx: 04 4A 00 10", BoardLog())
            End Sub)
    End Sub

    <Fact>
    Public Sub Write_to_a_lost_board_fails_after_its_retries()
        Run(Sub()
                StartLongWrite()
                Board("stop")
                Assert.True(WaitFor(Function() Not Main.Stop_Button.Enabled, 30))
                Assert.Equal({"NVM writting is faled!"}, TakeMessages())
            End Sub)
    End Sub

    <Fact>
    Public Sub Flight_recorder_read_saves_the_lists()
        ' List 1 has sub 0 with two bytes and sub 1 with 70 bytes, longer than one 64-byte page,
        ' and list 2 has one byte. List 3, asked for by the third row, has no entry.
        Dim lists As String = DataFile("flights.txt", "1 0 0A0B", "1 1 " & String.Concat(Enumerable.Repeat("C3", 70)), "2 0 7F")
        Dim f As String = DataFile("flightread.txt", "$FORMAT,FlightRead", "$PROGRE,01", "$CMP", "00,01,00", "00,02,00", "00,03,00")
        Dim saved As String = IO.Path.Combine(Work, "flight-out.txt")
        Run(Sub()
                Connect("nvm", lists)
                Load(f)
                IO.File.Delete(saved)
                ' The save dialog gets this path.
                FileName = saved
                TakeMessages()
                RunJob(Main.Start_Button)
                Assert.StartsWith("Reading is finished!!", TakeMessages().Single())
                Dim text As String() = IO.File.ReadAllLines(saved)
                Assert.Equal("01   #FlightRecoderVersion", text(0))
                Assert.Equal("0A   #List001 Sub0000(0000)", text(1))
                ' The file has one version line plus one line per byte: 2 + 70 + 1.
                Assert.Equal(1 + 2 + 70 + 1, text.Length)
                ' Index 67 is sub 1's byte 64, the first byte of its second page: it comes 3 lines
                ' after the version line and sub 0's two bytes. The offset is shown in decimal as
                ' 0064.
                Assert.Equal("C3   #List001 Sub0001(0064)", text(3 + 64))
                Assert.Equal("7F   #List002 Sub0000(0000)", text.Last())
                Assert.Equal(Color.Red, Main.ListView.Items(2).BackColor)
            End Sub)
    End Sub

    <Fact>
    Public Sub Command_scenario_repeats_until_stopped()
        ' The second row's last field, 024C, matches the first two bytes of the frame counted
        ' below.
        Dim f As String = DataFile("scenario.txt", "$FORMAT,Command", "$PROGRE,01", "$CMP", "00,01,04,01,0256", "00,02,06,01,024C", "$LOOP")
        Run(Sub()
                Connect("nvm")
                Load(f)
                TakeMessages()
                Click(Main.Start_Button)
                Assert.True(WaitFor(Function() Main.BackgroundWorker1.IsBusy, 10))
                ' BCC B1 = FF xor (02 + 4C = 4E), so this pattern counts whole 4C frames in the
                ' log.
                Dim sent = Function() System.Text.RegularExpressions.Regex.Matches(BoardLog(), "rx: 02 4C B1").Count
                Dim before As Integer = sent()
                ' Three more frames after the first count show the scenario looping.
                Assert.True(WaitFor(Function() sent() >= before + 3, 20))
                StopAndExpectCanceled()
            End Sub)
    End Sub

    <Fact>
    Public Sub Capacity_set_writes_the_chosen_byte()
        Dim f As String = DataFile("capa.txt", "$FORMAT,170020", "$PROGRE,02", "$WRT", "00,10,01",
                                   "#ADDR_OF_CAPACITY:0200", "#Regist Capa List;1F;64K", "#Regist Capa List;3F;128K")
        Run(Sub()
                ASB_Setter.My.MySettings.Default.Ful_or_Smp = False
                Connect("eeprom")
                Load(f)
                ' Index 1 is the 128K entry, with byte 3F.
                Main.CapacityComboBox.SelectedIndex = 1
                TakeMessages()
                Main.CapaWwriteButton.PerformClick()
                Assert.Equal({"OK!! Capacity setting is successed!!"}, TakeMessages())
                ' Frame 05 45 00 02 3F is count 05, single EEPROM write 45, address low 00 and
                ' high 02 for 0200, then data 3F.
                Assert.Contains("rx: 05 45 00 02 3F", BoardLog())
            End Sub)
    End Sub

    <Fact>
    Public Sub Baud_rate_fix_asks_the_board_once_its_status_is_known()
        Run(Sub()
                ' With the port closed only the program's own rate changes, and index 2 gives
                ' 38400.
                button_control.portclose()
                If Not Main.Visible Then Main.Show()
                Main.BaudrateBox.SelectedIndex = 2
                TakeMessages()
                Main.Baudrates.PerformClick()
                Assert.Equal({"ASB Setter's baudrate changed."}, TakeMessages())
                Assert.Equal(38400, Main.SerialPort.BaudRate)
                Connect("nvm")
                Main.BaudrateBox.SelectedIndex = 4
                ' Connected to an NVM board, the change reaches the board as a 4B 11 frame, and
                ' the port ends at 115200.
                Main.Baudrates.PerformClick()
                Assert.Contains("Accepted Request of change baudrate.", TakeMessages().Last())
                Assert.Equal(115200, Main.SerialPort.BaudRate)
                Assert.Contains("rx: 04 4B 11 04", BoardLog())
            End Sub)
    End Sub

    <Fact>
    Public Sub Update_notice_asks_once_when_the_published_text_differs()
        ' The version text in this file differs from the running tool's.
        Dim ver As String = DataFile("version.txt", "ASB_Setter   Ver099_00_00")
        Run(Sub()
                ' The domain test reads the UTS namespace of the calling thread: the UI thread gets
                ' its own, with the company's domain name.
                Assert.Equal(0, unshare(&H4000000))
                Dim name As Byte() = Text.Encoding.ASCII.GetBytes("DOMAIN.EXAMPLE")
                Assert.Equal(0, setdomainname(name, name.Length))
                ' UpdateInfoPath points at the local version file.
                ASB_Setter.My.MySettings.Default("UpdateInfoPath") = ver
                button_control.portclose()
                If Not Main.Visible Then Main.Show()
                TakeMessages()
                ' No declines the update question.
                Answers.Enqueue("No")
                ' Clearing update_check_finish comes before the wait for the notice.
                Main.update_check_finish = False
                Assert.True(WaitFor(Function() Messages.Count > 0, 10))
                Assert.StartsWith("Please update to the latest tool", TakeMessages().Single())
                ' Two more seconds without another box show that the notice is asked only once.
                WaitFor(Function() False, 2)
                Assert.Empty(TakeMessages())
            End Sub)
    End Sub

    ''' <summary>
    ''' These are Linux libc calls, used here only for the namespace and domain name set in the
    ''' update test.
    ''' </summary>
    Private Declare Function unshare Lib "libc" (flags As Integer) As Integer
    ''' <summary>
    ''' setdomainname takes the name bytes and their count, with no terminator.
    ''' </summary>
    Private Declare Function setdomainname Lib "libc" (name As Byte(), len As Integer) As Integer
End Class
