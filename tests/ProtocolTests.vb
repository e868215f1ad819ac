''' <summary>Frame building and checking on the frames of shared/board-protocol.md.</summary>
Public Class ProtocolTests
    <Fact>
    Public Sub MakeTx_builds_frames_and_reply_lengths()
        Run(Sub()
                ' Each expected frame begins with its own byte count (here 5), then a command
                ' byte, then the address 0x1234 low byte first as 0x34, 0x12; the expected arrays
                ' hold no checksum byte.
                Dim c As New ComDat With {.Cmd = 1, .Adr = &H1234, .DatTx = {&H5A}}
                Assert.Equal(New Byte() {5, &H45, &H34, &H12, &H5A}, Main.MakeTx(c))
                Assert.Equal(2, c.SizeRx)
                ' For Cmd 7 the address is sent divided by four, low byte first: 0x104 / 4 = 0x41,
                ' giving 0x41, 0x00 before the SizeTx data bytes.
                c = New ComDat With {.Cmd = 7, .Adr = &H104, .SizeTx = 2, .DatTx = {1, 2}}
                Assert.Equal(New Byte() {8, &H4B, 1, 0, &H41, 0, 1, 2}, Main.MakeTx(c))
                ' Opr sets where in DatTx the SizeTx bytes start: Opr 2 sends DatTx(2) and
                ' DatTx(3), that is 3 and 4, and 0x108 / 4 = 0x42.
                c = New ComDat With {.Cmd = 7, .Adr = &H108, .SizeTx = 2, .Opr = 2, .DatTx = {1, 2, 3, 4}}
                Assert.Equal(New Byte() {8, &H4B, 1, 0, &H42, 0, 3, 4}, Main.MakeTx(c))
                ' Cmd 12 keeps the whole address 0x0300 as 0x00, 0x03, and Opr 1 sends 8 and 7
                ' from DatTx(1).
                c = New ComDat With {.Cmd = 12, .Adr = &H300, .SizeTx = 2, .Opr = 1, .DatTx = {9, 8, 7}}
                Assert.Equal(New Byte() {7, &H4B, 6, 0, 3, 8, 7}, Main.MakeTx(c))
                ' Cmd 13 puts the requested size (16) ahead of the address, and the expected reply
                ' is three bytes longer than that size.
                c = New ComDat With {.Cmd = 13, .Adr = &H300, .SizeTx = 16}
                Assert.Equal(New Byte() {6, &H4B, 7, 16, 0, 3}, Main.MakeTx(c))
                Assert.Equal(19, c.SizeRx)
                c = New ComDat With {.Cmd = 16, .Opr = 2}
                Main.MakeTx(c)
                Assert.Equal(35, c.SizeRx)
                ' Cmd 25 sends one address byte, the address shifted right four bits: 0x230
                ' becomes 0x23.
                c = New ComDat With {.Cmd = 25, .Adr = &H230}
                Assert.Equal(New Byte() {3, &H58, &H23}, Main.MakeTx(c))
                ' An unknown command yields only a zero count byte.
                Assert.Equal(New Byte() {0}, Main.MakeTx(New ComDat With {.Cmd = 99}))
            End Sub)
    End Sub

    <Fact>
    Public Sub Checksum_reply_and_nak_checks()
        Run(Sub()
                ' The expected checksums equal 0xFF minus the byte sum: 0x02 + 0x43 = 0x45 and
                ' 0xFF - 0x45 = 0xBA, so an empty input gives 0xFF.
                Assert.Equal(&HBA, CInt(Main.make_BCC({2, &H43}, 2)))
                Assert.Equal(&HFF, CInt(Main.make_BCC({}, 0)))
                Dim snd As Byte() = {2, &H43, &HBA}
                ' A reply passes only when its first byte echoes the sent command byte 0x43 and
                ' its last is that byte's checksum, 0xBC; the 0x44 reply has a correct checksum
                ' but the wrong echo.
                Assert.True(Main.Check_normaly(snd, {&H43, &HBC}))
                Assert.False(Main.Check_normaly(snd, {&H43, &HBD}))
                Assert.False(Main.Check_normaly(snd, {&H44, &HBB}))
                ' A NAK must be exactly the two bytes 0x15 and 0xFF - 0x15 = 0xEA, so a trailing
                ' byte or a wrong checksum fails.
                Assert.True(Main.Check_nack({&H15, &HEA}))
                Assert.False(Main.Check_nack({&H15, &HEA, 0}))
                Assert.False(Main.Check_nack({&H15, &HEB}))
            End Sub)
    End Sub

    <Fact>
    Public Sub ResultRx_takes_the_payloads()
        Run(Sub()
                Dim c As New ComDat With {.Cmd = 9}
                ' Cmd 9 reads the four bytes after 0x4B as a little-endian 32-bit value.
                Main.ResultRx(Rx(&H4B, &H78, &H56, &H34, &H12), c)
                Assert.Equal(&H12345678, c.Csum)
                c = New ComDat With {.Cmd = 11}
                ' For Cmd 11 the flag comes from the fourth payload byte, and the second call
                ' overwrites the first result.
                Main.ResultRx(Rx(&H4B, 0, 3, 1), c)
                Assert.Equal(1, c.Fdb)
                Main.ResultRx(Rx(&H4B, 0, 2, 3), c)
                Assert.Equal(3, c.Fdb)
                c = New ComDat With {.Cmd = 13, .SizeTx = 2}
                Main.ResultRx(Rx(&H4B, 0, &HA1, &HA2), c)
                Assert.Equal(New Byte() {&HA1, &HA2}, c.DatRx)
                c = New ComDat With {.Cmd = 15}
                ' Cmd 15 gives the third byte as Fdb and the next two, low byte first, as Csum.
                Main.ResultRx(Rx(&H4B, 0, 2, &H34, &H12), c)
                Assert.Equal({2, &H1234}, {c.Fdb, c.Csum})
                c = New ComDat With {.Cmd = 17}
                ' The 67-byte page holds a count in byte 2 and data from byte 3, so count 3 yields
                ' three bytes starting with 7, and count 0 an empty array.
                Dim page(66) As Byte
                page(2) = 3 : page(3) = 7
                Main.ResultRx(Rx(page), c)
                Assert.Equal(3, c.DatRx.Length)
                Assert.Equal(7, CInt(c.DatRx(0)))
                page(2) = 0
                Main.ResultRx(Rx(page), c)
                Assert.Empty(c.DatRx)
                c = New ComDat With {.Cmd = 22}
                Main.ResultRx(Rx(&H4C, &H78, &H56, &H34, &H12), c)
                Assert.Equal("12345678", c.Info)
                c = New ComDat With {.Cmd = 23}
                Dim id(16) As Byte
                id(6) = 5
                Main.ResultRx(Rx(id), c)
                Assert.Equal("_V005", c.Info)
            End Sub)
    End Sub

    Private Function Rx(ParamArray payload() As Byte) As MainFORM.st_rcv_data
        ' Appends the payload's own checksum so each built reply passes the checksum test.
        Return New MainFORM.st_rcv_data With {.data = payload.Concat({Main.make_BCC(payload, payload.Length)}).ToArray(), .status = 1}
    End Function
End Class
