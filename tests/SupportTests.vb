Imports Settings = ASB_Setter.My.MySettings

''' <summary>The support window's jobs and the settings the main window keeps, against the board stand-in.</summary>
Public Class SupportTests
    ''' <summary>
    ''' Every support test loads this file: two $WRT records (0x20 = 01, 0x21 = 02) and named
    ''' constants whose #Address numbers are decimal, so Volt at 32 is 0x0020, Mode 0x0022, Offset
    ''' 0x0023, Speed 0x0028 and Cent 0x002A.
    ''' </summary>
    Private Shared Function NamesFile() As String
        Return DataFile("names.txt", "$FORMAT,170020", "$PROGRE,02", "$WRT", "00,20,01", "00,21,02",
            "#Address32:", "#<UINT16 /4> :Volt", "#Address34:", "#<UINT8 &30> :Mode",
            "#Address35:", "#<INT8 /1> :Offset", "#Address36:", "#<FLOAT32 x1> :Gain",
            "#Address40:", "#<UINT16 x10> :Speed", "#Address42:", "#<UINT16 /100> :Cent", "#Address44:", "#<UINT8 /3> :Third")
    End Function

    ''' <summary>Connects, loads the file and opens the support window on the first target.</summary>
    Private Shared Sub Open(kind As String, Optional target As String = Nothing)
        Connect(kind)
        Load(NamesFile())
        Main.support_button.PerformClick()
        ' Index 1 with Dec_or_Hex = 1 makes the typed addresses such as "0106" hex; without a
        ' target, the Combo_Target choice made on opening stays.
        Support.Combo_Disp.SelectedIndex = 1
        Settings.Default.Dec_or_Hex = 1
        If target IsNot Nothing Then Support.Combo_Target.SelectedItem = target
    End Sub

    ''' <summary>Reads one address with the support window's Read button and returns the byte shown.</summary>
    Private Shared Function ReadAddress(addr As String) As String
        Support.Idv_addr_box.Text = addr
        Support.individual_Read_button.PerformClick()
        Return Support.read_data_box.Text
    End Function

    <Theory>
    <InlineData("eeprom", "EEPROM")>
    <InlineData("flash", "FLASH")>
    <InlineData("nvm", "NVM")>
    Public Sub Address_write_reads_back_the_byte(kind As String, target As String)
        Run(Sub()
                Open(kind, target)
                Support.Idv_addr_box.Text = "0106"
                Support.write_data_box.Text = "5A"
                ' Drains earlier messages so the assertion below sees only the write's own.
                TakeMessages()
                Support.individual_write_button.PerformClick()
                Assert.Equal({"Data Writing is finished correctly"}, TakeMessages())
                ' Blanked so the read-back has to refill the box instead of leaving the typed
                ' text.
                Support.read_data_box.Text = ""
                Support.individual_Read_button.PerformClick()
                Assert.Equal("5A", Support.read_data_box.Text)
                ' The neighbouring address still holds the erased value FF, so the write changed a
                ' single byte.
                Assert.Equal("FF", ReadAddress("0105"))
            End Sub)
    End Sub

    <Fact>
    Public Sub Address_read_outside_the_memory_reports_the_nak()
        Run(Sub()
                Open("eeprom")
                ' 0x2000 lies outside the EEPROM range, so the board answers with a NAK.
                Support.Idv_addr_box.Text = "2000"
                TakeMessages()
                Support.individual_Read_button.PerformClick()
                Assert.Equal({"PC could't received data correctly"}, TakeMessages())
            End Sub)
    End Sub

    <Fact>
    Public Sub Display_switch_converts_the_addresses()
        Run(Sub()
                Open("eeprom")
                Support.Idv_addr_box.Text = "0100"
                Support.select_read_st_addr_box.Text = "0010"
                Support.select_read_en_addr_box.Text = "2710"
                Support.Combo_Disp.SelectedIndex = 0
                ' Setting SelectedIndex in code does not raise SelectionChangeCommitted, which
                ' WinForms fires only on a user choice, so the handler is invoked through
                ' reflection.
                Support.GetType().GetMethod("Combo_Disp_SelectionChangeCommitted", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Support, {Support.Combo_Disp, EventArgs.Empty})
                Assert.Equal(0, Settings.Default.Dec_or_Hex)
                ' Hex to decimal: 0x0100 = 256, 0x0010 = 16, 0x2710 = 10000, padded to four digits
                ' and widened when longer.
                Assert.Equal({"0256", "0016", "10000"}, {Support.Idv_addr_box.Text, Support.select_read_st_addr_box.Text, Support.select_read_en_addr_box.Text})
                Support.individual_Read_button.PerformClick()
                ' The read of decimal 0256 goes out as 04 49 00 01, address 0x0100 low byte first.
                Assert.Contains("rx: 04 49 00 01", BoardLog())
            End Sub)
    End Sub

    <Theory>
    <InlineData("eeprom", "EEPROM")>
    <InlineData("flash", "FLASH")>
    <InlineData("nvm", "NVM")>
    Public Sub Named_constants_write_and_read_back(kind As String, target As String)
        Run(Sub()
                Open(kind, target)
                For Each c In {("Volt", "2.5"), ("Mode", "1"), ("Offset", "-56"), ("Gain", "1.5"), ("Speed", "300"), ("Cent", "1.1")}
                    Support.Idv_name_box.Text = c.Item1
                    Support.name_write_box.Text = c.Item2
                    TakeMessages()
                    Support.name_write_button.PerformClick()
                    Assert.Equal({"Data Writing is finished correctly"}, TakeMessages())
                    ' The write is followed by a read-back, so name_read_box must show the text
                    ' just written.
                    Assert.Equal(c.Item2, Support.name_read_box.Text)
                Next
                ' Volt is 10 (2.5 * 100 / 25) at 0020; Mode sets bits 5-4 to 01 and keeps the erased rest.
                Assert.Equal("0A", ReadAddress("0020"))
                ' Mode 1 under mask 0x30 over an erased byte: 0xFF with bits 5-4 cleared is 0xCF,
                ' OR 0x10 gives 0xDF.
                Assert.Equal("DF", ReadAddress("0022"))
                ' Offset -56 is stored as its two's complement byte, 256 - 56 = 200 = 0xC8.
                Assert.Equal("C8", ReadAddress("0023"))
                ' Both UINT16 values go low byte first: 0x2C is the low byte of 300 (0x012C), and
                ' Cent 1.1 × 100 = 110 = 0x6E.
                Assert.Equal({"2C", "6E"}, {ReadAddress("0028"), ReadAddress("002A")})
            End Sub)
    End Sub

    <Fact>
    Public Sub Named_constant_range_and_step_are_refused()
        Run(Sub()
                Open("nvm")
                TakeMessages()
                ' Each refused write adds one message, in the order asserted below: /4 means a
                ' 0.25 step so 2.6 fails, mask 0x30 holds 0 to 3, and a masked field takes
                ' integers only.
                Support.Idv_name_box.Text = "Volt"
                Support.name_write_box.Text = "2.6"
                Support.name_write_button.PerformClick()
                Support.Idv_name_box.Text = "Mode"
                Support.name_write_box.Text = "4"
                Support.name_write_button.PerformClick()
                Support.name_write_box.Text = "1.5"
                Support.name_write_button.PerformClick()
                Support.Idv_name_box.Text = "Third"
                Support.name_write_box.Text = "1"
                Support.name_write_button.PerformClick()
                ' A name absent from the file is refused.
                Support.Idv_name_box.Text = "Nothing"
                Support.name_write_button.PerformClick()
                ' As at the start, before any file gives a constant list.
                Main.gs_file_data = Nothing
                ' With no file data both the write and the read report the name as unavailable.
                Support.name_write_button.PerformClick()
                Support.name_read_button.PerformClick()
                Assert.Equal({"Input value must be 0.25 step", "Input value must be 0 ～ 3", "Input value must be integer",
                              "Input value must be 0.3333333 step", "Constant name is disavailable", "Constant name is disavailable",
                              "Constant name is disavailable"}, TakeMessages())
            End Sub)
    End Sub

    <Theory>
    <InlineData("nvm", False)>
    <InlineData("nvm", True)>
    <InlineData("eeprom", False)>
    Public Sub Select_read_saves_the_range(kind As String, formatted As Boolean)
        ' One file per case, so the theory rows never read each other's output.
        Dim saved As String = IO.Path.Combine(Work, "select-" & kind & formatted & ".txt")
        Run(Sub()
                Open(kind)
                ' Seeds the range: for NVM, 07 4B 06 42 00 01 02 writes 01 and 02 at 0x0042 in the
                ' Cmd 12 frame layout; for EEPROM, 05 45 42 00 AB writes AB at 0x0042 in the Cmd 1
                ' layout.
                Support.optional_command_box.Text = If(kind = "nvm", "074B0642000102", "05454200AB")
                Support.optional_command_Button.PerformClick()
                Settings.Default.Select_Adr_Begin = &H42
                Settings.Default.Select_Adr_End = &H44
                ' Deleted first so the lines read below can only come from this run's save.
                IO.File.Delete(saved)
                FileName = saved
                TakeMessages()
                RunJob(If(formatted, Support.select_read_Button, Support.select_read_Button_s))
                Assert.Equal({"Reading is finished!!"}, TakeMessages())
                Dim text As String() = IO.File.ReadAllLines(saved)
                If formatted Then
                    ' The formatted save repeats the file's header lines and writes each byte as a
                    ' $WRT record, so reloading it gives three entries for 0x42 to 0x44.
                    Assert.Equal({"$FORMAT,170020", "$PROGRE,02", "$WRT", "00,42,01", "#ADDR :66", ""}, text.Take(6))
                    Load(saved)
                    Assert.Equal(3, Main.gs_file_data.read_write_data.Length)
                ElseIf kind = "nvm" Then
                    ' The plain save lists each byte with its decimal and hex address; 0x44 was
                    ' never written and reads FF.
                    Assert.Equal({"01   #00066(0042h)", "02   #00067(0043h)", "FF   #00068(0044h)"}, text)
                Else
                    ' EEPROM reads whole 16-byte lines from 0040.
                    Assert.Equal(16, text.Length)
                    ' Index 2 of the block starting at 0x40 is address 0x42.
                    Assert.Equal("AB   #00066(0042h)", text(2))
                End If
            End Sub)
    End Sub

    <Fact>
    Public Sub Optional_command_logs_the_reply_and_clear_empties_the_log()
        Run(Sub()
                Open("nvm")
                Support.optional_command_box.Text = "02 56"
                Support.optional_command_Button.PerformClick()
                ' Spaces between bytes are accepted; the checksum A7 is 0xFF - (0x02 + 0x56), and
                ' the reply's A6 is 0xFF - (0x56 + 0x02 + 0x01).
                Assert.Contains("snd -> :02, 56, A7" & Environment.NewLine & "rcv <- :56, 02, 01, A6", Support.SndTextBox.Text)
                Support.Button1.PerformClick()
                Assert.Equal("", Support.SndTextBox.Text)
            End Sub)
    End Sub

    <Fact>
    Public Sub List_selection_fills_the_address_and_data()
        Run(Sub()
                Open("eeprom")
                Settings.Default.Dec_or_Hex = 0
                ' With decimal display the second list item, the $WRT record 00,21,02, shows
                ' address 0x21 as 0033 and data 02.
                Main.ListView.Items(1).Selected = True
                Assert.Equal({"0033", "02"}, {Support.Idv_addr_box.Text, Support.write_data_box.Text})
            End Sub)
    End Sub

    <Fact>
    Public Sub Mode_and_hide_No4_are_kept_as_settings()
        Run(Sub()
                ' Child controls report Visible as False while their form is hidden, so the window
                ' is shown first.
                If Not Main.Visible Then Main.Show()
                Dim before As Boolean = Settings.Default.Ful_or_Smp
                Main.ModeChange.PerformClick()
                Assert.Equal(Not before, Settings.Default.Ful_or_Smp)
                ' After the toggle the list's visibility equals the old flag, so the list shows
                ' only when Ful_or_Smp is False.
                Assert.Equal(before, Main.ListView.Visible)
                ' The second click restores the starting mode so later tests see it unchanged.
                Main.ModeChange.PerformClick()
                Main.hide_No4_CheckBox.Checked = True
                ' No4_hide_setting stores the inverse of the checkbox: checking it saves False and
                ' hides GroupBox_No4.
                Assert.False(Settings.Default.No4_hide_setting)
                Assert.False(Main.GroupBox_No4.Visible)
                Main.hide_No4_CheckBox.Checked = False
                Assert.True(Settings.Default.No4_hide_setting)
            End Sub)
    End Sub
End Class
