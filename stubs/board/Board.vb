' Board stand-in: a plain replacement for the circuit board on the serial line, for runs and tests
' on a machine without the device. It answers the frames of shared/board-protocol.md from its own
' memories and is not the board's firmware.
'
' Usage: Board.exe <port> <eeprom|flash|nvm> [flight-recorder file]
'   eeprom: EEPROM only (NAKs FLASH and NVM commands), flash: EEPROM and FLASH, nvm: FLASH and
'   NVM, where the EEPROM commands (43, 45, 49/4A, 58, 65, 66) and the NVM-board initialize of the
'   EEPROM (4B 04) act on the NVM memory, as the program treats an NVM board's EEPROM data as NVM.
'   The flight-recorder file has one line a sub: list number, sub number, data bytes in hex, e.g.
'   "1 0 0A0B0C". Lines starting with # are skipped.
' Memories: EEPROM 4 KiB, FLASH 64 KiB, NVM 64 KiB, erased to FF.
' SUM is the 32-bit sum of the bytes; CRC is CRC-16/CCITT (polynomial 1021, initial value FFFF,
' no reflection, no final XOR). Cmd 9 gives the CRC of the whole FLASH.
' Fixed values: product name "STANDIN-BOARD", application version 0102, library version 01020304,
' ID version 5, flight-recorder format version 1.
' Every frame it gets and every answer it sends is printed as one line.
Imports System.IO.Ports
Imports System.Threading

Module Board
    Const ProductName As String = "STANDIN-BOARD"
    Const FlightVersion As Byte = 1
    Const IdVersion As Integer = 5

    Dim eeprom(4095) As Byte
    Dim flash(65535) As Byte
    Dim nvm(65535) As Byte
    Dim kind As String
    Dim initBusy As Boolean
    Dim flights As New Dictionary(Of String, Byte())

    Function Main(args() As String) As Integer
        If args.Length < 2 Then
            Console.WriteLine("usage: Board.exe <port> <eeprom|flash|nvm> [flight-recorder file]")
            Return 2
        End If
        kind = args(1).ToLower()
        Erase_Memory(eeprom) : Erase_Memory(flash) : Erase_Memory(nvm)
        If kind = "nvm" Then eeprom = nvm
        If args.Length > 2 Then Load_Flights(args(2))

        Dim port As New SerialPort(args(0), 9600, Parity.Even, 8, StopBits.One)
        port.Open()
        Console.WriteLine("board " & kind & " on " & args(0))
        Dim buf As New List(Of Byte)
        Dim idle As Integer = 0
        Do
            Dim n As Integer = port.BytesToRead
            If n > 0 Then
                Dim tmp(n - 1) As Byte
                port.Read(tmp, 0, n)
                buf.AddRange(tmp)
                idle = 0
            Else
                Thread.Sleep(2)
                idle += 1
                ' A frame that stays incomplete for 100 ms is dropped, so the next one starts clean.
                If idle > 50 AndAlso buf.Count > 0 Then
                    Console.WriteLine("rx (incomplete, dropped): " & HexStr(buf.ToArray()))
                    buf.Clear()
                End If
            End If
            While buf.Count > 0 AndAlso buf.Count >= buf(0) + 1
                Dim frame() As Byte = buf.GetRange(0, buf(0) + 1).ToArray()
                buf.RemoveRange(0, frame.Length)
                Console.WriteLine("rx: " & HexStr(frame))
                Dim reply() As Byte = Answer(frame)
                Thread.Sleep(10)
                port.Write(reply, 0, reply.Length)
                Console.WriteLine("tx: " & HexStr(reply))
            End While
        Loop
    End Function

    Sub Erase_Memory(mem() As Byte)
        For i As Integer = 0 To mem.Length - 1
            mem(i) = &HFF
        Next
    End Sub

    Sub Load_Flights(path As String)
        For Each line As String In IO.File.ReadAllLines(path)
            Dim f() As String = line.Trim().Split(New Char() {" "c, ","c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            If f.Length < 2 OrElse f(0).StartsWith("#") Then Continue For
            Dim hex As String = If(f.Length > 2, String.Join("", f.Skip(2)), "")
            Dim data(hex.Length \ 2 - 1) As Byte
            For i As Integer = 0 To data.Length - 1
                data(i) = Convert.ToByte(hex.Substring(i * 2, 2), 16)
            Next
            flights(CInt(f(0)) & "/" & CInt(f(1))) = data
        Next
    End Sub

    Function Bcc(data() As Byte, length As Integer) As Byte
        Dim sum As Integer = 0
        For i As Integer = 0 To length - 1
            sum += data(i)
        Next
        Return CByte(&HFF Xor (sum And &HFF))
    End Function

    Function HexStr(data() As Byte) As String
        Return String.Join(" ", data.Select(Function(b) b.ToString("X2")))
    End Function

    ' Frames the payload with its BCC.
    Function Reply(ParamArray payload() As Byte) As Byte()
        Dim r(payload.Length) As Byte
        Array.Copy(payload, r, payload.Length)
        r(payload.Length) = Bcc(payload, payload.Length)
        Return r
    End Function

    Function Nak() As Byte()
        Return New Byte() {&H15, &HEA}
    End Function

    Function Crc16(mem() As Byte, st As Integer, en As Integer) As Integer
        Dim crc As Integer = &HFFFF
        For i As Integer = st To en
            crc = crc Xor (CInt(mem(i)) << 8)
            For b As Integer = 0 To 7
                crc = If((crc And &H8000) <> 0, ((crc << 1) Xor &H1021) And &HFFFF, (crc << 1) And &HFFFF)
            Next
        Next
        Return crc
    End Function

    Function Sum32(mem() As Byte, st As Integer, en As Integer) As Long
        Dim sum As Long = 0
        For i As Integer = st To en
            sum += mem(i)
        Next
        Return sum And &HFFFFFFFFL
    End Function

    Function Le(value As Long, count As Integer) As Byte()
        Dim r(count - 1) As Byte
        For i As Integer = 0 To count - 1
            r(i) = CByte((value >> (8 * i)) And &HFF)
        Next
        Return r
    End Function

    Function Cat(head() As Byte, tail() As Byte) As Byte()
        Return head.Concat(tail).ToArray()
    End Function

    Function InRange(mem() As Byte, st As Integer, en As Integer) As Boolean
        Return st >= 0 AndAlso en < mem.Length AndAlso st <= en
    End Function

    Function Answer(f() As Byte) As Byte()
        If f.Length < 3 OrElse f(f.Length - 1) <> Bcc(f, f.Length - 1) Then Return Nak()
        Dim hasFlash As Boolean = kind <> "eeprom"
        Dim hasNvm As Boolean = kind = "nvm"
        Dim a As Integer
        Select Case f(1)
            Case &H43   ' start EEPROM initialize
                Erase_Memory(eeprom) : initBusy = True
                Return Reply(&H43)
            Case &H45   ' write one EEPROM byte
                If f.Length <> 6 Then Return Nak()
                a = f(2) + f(3) * 256
                If a >= eeprom.Length Then Return Nak()
                eeprom(a) = f(4)
                Return Reply(&H45)
            Case &H46   ' baud rate change
                Return Reply(&H46)
            Case &H47   ' EEPROM initialize progress: busy once after a start, then done
                Dim st As Byte = If(initBusy, CByte(1), CByte(0))
                initBusy = False
                Return Reply(&H47, st)
            Case &H49, &H4A
                If f.Length <> 5 Then Return Nak()
                a = f(2) + f(3) * 256
                If a >= eeprom.Length Then Return Nak()
                Return Reply(f(1), eeprom(a))
            Case &H4B
                Return Answer_K(f, hasFlash, hasNvm)
            Case &H4C
                Return Reply(&H4C, &H4, &H3, &H2, &H1)
            Case &H55
                Dim id(16) As Byte
                id(0) = &H55
                id(6) = IdVersion Mod 256
                id(7) = IdVersion \ 256
                Return Reply(id)
            Case &H56
                Return Reply(&H56, &H2, &H1)
            Case &H58
                a = f(2) * 16
                If a + 15 >= eeprom.Length Then Return Nak()
                Return Reply(Cat({&H58}, eeprom.Skip(a).Take(16).ToArray()))
            Case &H65, &H66
                If f.Length <> 7 Then Return Nak()
                Dim st As Integer = f(2) + f(3) * 256, en As Integer = f(4) + f(5) * 256
                If Not InRange(eeprom, st, en) Then Return Nak()
                If f(1) = &H65 Then Return Reply(Cat({&H65}, Le(Sum32(eeprom, st, en), 4)))
                Return Reply(Cat({&H66}, Le(Crc16(eeprom, st, en), 2)))
        End Select
        Return Nak()
    End Function

    ' The 4B commands, chosen by the sub-code in byte 2.
    Function Answer_K(f() As Byte, hasFlash As Boolean, hasNvm As Boolean) As Byte()
        Dim a, n As Integer
        Select Case f(2)
            Case &H0    ' start EEPROM and FLASH initialize
                If Not hasFlash Then Return Nak()
                Erase_Memory(eeprom) : Erase_Memory(flash) : initBusy = True
                Return Reply(&H4B, 0)
            Case &H1    ' write FLASH bytes at word w
                If Not hasFlash OrElse f.Length < 8 Then Return Nak()
                a = (f(4) + f(5) * 256) * 4
                n = f.Length - 7
                If a + n > flash.Length Then Return Nak()
                Array.Copy(f, 6, flash, a, n)
                Return Reply(&H4B)
            Case &H2    ' read n FLASH bytes from word w
                If Not hasFlash OrElse f.Length <> 8 Then Return Nak()
                n = f(4)
                a = (f(5) + f(6) * 256) * 4
                If a + n > flash.Length Then Return Nak()
                Return Reply(Cat({&H4B}, flash.Skip(a).Take(n).ToArray()))
            Case &H3    ' CRC of the whole FLASH
                If Not hasFlash Then Return Nak()
                Return Reply(Cat({&H4B}, Le(Crc16(flash, 0, flash.Length - 1), 4)))
            Case &H4    ' NVM-board initialize: 1 EEPROM (the NVM), 2 EEPROM and FLASH, else all
                If Not hasNvm OrElse f.Length <> 5 Then Return Nak()
                Erase_Memory(eeprom)
                If f(3) <> 1 Then Erase_Memory(flash)
                If f(3) <> 1 AndAlso f(3) <> 2 Then Erase_Memory(nvm)
                initBusy = True
                Return Reply(&H4B, 0)
            Case &H5    ' NVM status / initialize progress: busy once after a start, then done
                If Not hasNvm Then Return Nak()
                Dim st As Byte = If(initBusy, CByte(1), CByte(0))
                initBusy = False
                Return Reply(&H4B, 0, st, 0)
            Case &H6    ' write NVM bytes at address a
                If Not hasNvm OrElse f.Length < 7 Then Return Nak()
                a = f(3) + f(4) * 256
                n = f.Length - 6
                If a + n > nvm.Length Then Return Nak()
                Array.Copy(f, 5, nvm, a, n)
                Return Reply(&H4B, 0)
            Case &H7    ' read n NVM bytes at address a
                If Not hasNvm OrElse f.Length <> 7 Then Return Nak()
                n = f(3)
                a = f(4) + f(5) * 256
                If a + n > nvm.Length Then Return Nak()
                Return Reply(Cat({&H4B, 0}, nvm.Skip(a).Take(n).ToArray()))
            Case &H8    ' start NVM check
                If Not hasNvm Then Return Nak()
                Return Reply(&H4B, 0)
            Case &H9    ' NVM CRC of s..e
                If Not hasNvm OrElse f.Length <> 8 Then Return Nak()
                Dim st As Integer = f(3) + f(4) * 256, en As Integer = f(5) + f(6) * 256
                If Not InRange(nvm, st, en) Then Return Nak()
                Return Reply(Cat({&H4B, 0, 0}, Le(Crc16(nvm, st, en), 2)))
            Case &HB, &HF   ' information: 2 product name, 5 flight-recorder format version
                If f.Length <> 6 Then Return Nak()
                Dim o As Integer = f(3) + f(4) * 256
                Dim info(If(o = 2, 33, If(o = 5, 4, 7))) As Byte
                info(0) = &H4B
                If o = 2 Then
                    Dim name() As Byte = Text.Encoding.ASCII.GetBytes(ProductName)
                    Array.Copy(name, 0, info, 4, Math.Min(name.Length, info.Length - 4))
                ElseIf o = 5 Then
                    info(4) = FlightVersion
                End If
                Return Reply(info)
            Case &HC, &HE   ' flight-recorder list L, sub s, 64-byte page p
                If f.Length <> 8 Then Return Nak()
                Dim key As String = f(3) & "/" & (f(4) + f(5) * 256)
                If Not flights.ContainsKey(key) Then Return Nak()
                Dim data() As Byte = flights(key)
                Dim from As Integer = f(6) * 64
                Dim page(66) As Byte
                page(0) = &H4B
                page(2) = CByte(Math.Min(255, Math.Max(0, data.Length - from)))
                If from < data.Length Then Array.Copy(data, from, page, 3, Math.Min(64, data.Length - from))
                Return Reply(page)
            Case &HD, &H11  ' baud rate change
                If f.Length <> 5 Then Return Nak()
                Return Reply(&H4B, 0)
        End Select
        Return Nak()
    End Function
End Module
