' Self-test of the stand-in therapy device (../run-device.sh). It stands in for the program's
' side of the serial line: it opens the port with System.IO.Ports.SerialPort under Mono (with the
' pty shim) and sends the requests the way src/devicecom/DeviceCommunicator.vb builds them
' (RCI.getRequestHeader, ReadSequence, ReadData, WriteData, ReadMemoryData, the pipelined memory
' reader, the CI commands), checking the answers.
'
' Usage: mono StandInSelfTest.exe PORT rci PARAMETER_SIZE WRITE_BLOCKS PROTOCOL_VERSION
'        mono StandInSelfTest.exe PORT ci
Imports System.IO.Ports

Module SelfTest
    Dim port As SerialPort
    Dim fails As Integer = 0
    Dim passes As Integer = 0

    Sub Check(ok As Boolean, what As String)
        Console.WriteLine(If(ok, "PASS ", "FAIL ") & what)
        If ok Then passes += 1 Else fails += 1
    End Sub

    Function Header(cmd As Byte, size As Integer, read As Boolean, seq As Integer) As Byte()
        ' as RCI.getRequestHeader
        Dim data() As Byte
        If read Then data = New Byte(4) {} Else data = New Byte(4 + size) {}
        data(0) = 1
        data(1) = cmd
        If seq > 0 Then data(1) = cmd + 1
        data(2) = CByte(seq Mod 256)
        If read Then
            data(3) = 0
            data(4) = CByte((1 + data(1) + data(2)) Mod 256)
        Else
            data(3) = CByte(size)
        End If
        Return data
    End Function

    Function Sum(a As Byte(), start As Integer, count As Integer) As Byte
        Dim s As Integer = 0
        For i = start To start + count - 1 : s += a(i) : Next
        Return CByte(s Mod 256)
    End Function

    Function ReadByte1() As Integer
        Try
            Return port.ReadByte()
        Catch ex As TimeoutException
            Return -1
        End Try
    End Function

    ' as DeviceCommunicator.ReadSequence: returns status code; appends data
    Function ReadSequence(seq As Integer, cmd As Byte, data As List(Of Byte), Optional subEcho As Integer = -1) As Integer
        Dim hdr As New List(Of Byte)
        Dim idx = 0, skipped = 0
        Dim datasize As Integer
        While idx <= 4 And skipped < 10
            Dim b = ReadByte1()
            If b < 0 Then Return 2222
            If idx = 0 And b = 1 Then
                hdr.Add(b) : idx += 1
            ElseIf idx = 1 And (b = cmd Or b = cmd + 1) Then
                hdr.Add(b) : idx += 1
            ElseIf idx = 2 And b = seq Mod 256 Then
                hdr.Add(b) : idx += 1
            ElseIf idx = 3 And b <= 129 Then
                hdr.Add(b) : idx += 1 : datasize = b
            ElseIf idx = 4 Then
                hdr.Add(b) : idx += 1
                If b <> 0 Then ReadByte1() : Return b
            Else
                skipped += 1
            End If
        End While
        If skipped >= 10 Then Return 1070
        If datasize = 0 Then Return 1040
        Dim chk As Integer = hdr.Sum(Function(x) CInt(x))
        Dim got As New List(Of Byte)
        For i = 0 To datasize - 2
            Dim b = ReadByte1()
            If b < 0 Then Return 1040
            got.Add(b) : chk += b
        Next
        Dim c = ReadByte1()
        If c < 0 Then Return 1040
        If c <> chk Mod 256 Then Return 1050
        If subEcho >= 0 Then
            If got.Count = 0 OrElse got(0) <> subEcho Then Return 64
            got.RemoveAt(0)
        End If
        data.AddRange(got)
        Return 0
    End Function

    ' as DeviceCommunicator.ReadData(cmd, subCommand)
    Function ReadData(cmd As Byte, data As List(Of Byte), Optional subBytes As Byte() = Nothing, Optional echo As Boolean = False) As Integer
        Dim seq = 0, result = -1, ret = 0, retry = 0
        data.Clear()
        While result <> 1 And retry <= 4
            port.DiscardInBuffer()
            Dim req As Byte()
            If subBytes IsNot Nothing Then
                req = Header(cmd, subBytes.Length, False, seq)
                subBytes.CopyTo(req, 4)
                req(req.Length - 1) = Sum(req, 0, req.Length - 1)
            Else
                req = Header(cmd, 0, True, seq)
            End If
            port.Write(req, 0, req.Length)
            result = ReadSequence(seq, cmd, data, If(echo, CInt(subBytes(0)), -1))
            If result = 0 Then
                seq += 1 : retry = 0
            ElseIf result <> 1 Then
                retry += 1 : ret = result
            End If
        End While
        If result = 1 Then Return 0
        Return ret
    End Function

    ' as DeviceCommunicator.WriteData(cmd, paraSend, dataSizes)
    Function WriteData(cmd As Byte, para As Byte(), sizes As Byte()) As Integer
        Dim seq = 0, offset = 0, retry = 0, code = 1040
        While seq < sizes.Length And retry < 3
            port.DiscardInBuffer()
            Dim req = Header(cmd, sizes(seq), False, seq)
            Array.Copy(para, offset, req, 4, sizes(seq))
            req(req.Length - 1) = Sum(req, 0, req.Length - 1)
            port.Write(req, 0, req.Length)
            Dim r = ReadSequence(seq, cmd, New List(Of Byte))
            If r = 0 Then
                offset += sizes(seq) : seq += 1 : retry = 0 : code = 0
            Else
                retry += 1 : code = r
            End If
        End While
        Return code
    End Function

    ' as DeviceCommunicator.ReadMemoryData(start)
    Function ReadMemoryData(start As Integer, data As List(Of Byte)) As Integer
        Dim seq = 0, result = -1
        data.Clear()
        While result <> 1
            port.DiscardInBuffer()
            Dim req As Byte()
            If seq = 0 Then
                req = Header(&H20, 2, False, 0)
                req(4) = CByte(start And 255) : req(5) = CByte(start >> 8)
                req(6) = Sum(req, 0, 6)
            Else
                req = Header(&H20, 0, True, seq)
            End If
            port.Write(req, 0, req.Length)
            result = ReadSequence(seq, &H20, data)
            If result = 0 Then seq += 1 Else If result <> 1 Then Return result
        End While
        Return 0
    End Function

    ' pipelined Uni III read (MemoryReadingWorker + readNextGuiltyPackage): count packages from start
    Function UniIII(start As Integer, count As Integer, packages As List(Of Byte())) As Integer
        port.DiscardInBuffer()
        Dim sender As New Threading.Thread(Sub()
                                               For s = 0 To count - 1
                                                   Dim req As Byte()
                                                   If s = 0 And start <> 0 Then
                                                       req = Header(&H20, 2, False, 0)
                                                       req(4) = CByte(start And 255) : req(5) = CByte(start >> 8)
                                                       req(6) = Sum(req, 0, 6)
                                                   Else
                                                       req = Header(&H20, 0, True, s)
                                                   End If
                                                   port.Write(req, 0, req.Length)
                                                   Threading.Thread.Sleep(1)
                                               Next
                                           End Sub)
        sender.Start()
        For expected = 0 To count - 1
            Dim frame As New List(Of Byte)
            For i = 0 To 4
                Dim b = ReadByte1() : If b < 0 Then Return expected
                frame.Add(b)
            Next
            If frame(0) <> 1 Or (frame(1) <> &H20 And frame(1) <> &H21) Or frame(2) <> expected Mod 256 Or frame(3) > &H41 Or frame(4) <> 0 Then Return -expected - 1
            Dim pkg(frame(3) - 2) As Byte
            For i = 0 To pkg.Length - 1
                Dim b = ReadByte1() : If b < 0 Then Return expected
                pkg(i) = b : frame.Add(b)
            Next
            Dim c = ReadByte1()
            If c <> Sum(frame.ToArray(), 0, frame.Count) Then Return -expected - 1
            packages.Add(pkg)
        Next
        sender.Join()
        Return count
    End Function

    Function CiRead(cmd As Char, waitMs As Integer) As List(Of Byte)
        port.DiscardInBuffer()
        port.Write(cmd)
        Threading.Thread.Sleep(waitMs)
        Dim got As New List(Of Byte)
        Dim b = ReadByte1()
        While b >= 0
            got.Add(b) : b = ReadByte1()
        End While
        Return got
    End Function

    Sub Main(args As String())
        Dim names = SerialPort.GetPortNames()
        Console.WriteLine("GetPortNames: " & String.Join(", ", names))
        Check(names.Contains(args(0)), "GetPortNames lists " & args(0))
        port = New SerialPort(args(0), 115200, Parity.None, 8, StopBits.One)
        port.ReadBufferSize = 1000000
        port.Open()
        port.ReadTimeout = 500
        port.BaudRate = 9600 : port.BaudRate = 115200
        Check(port.IsOpen, "port opened")
        Dim mode = args(1)
        If mode = "rci" Then RciTests(args) Else CiTests(args)
        port.Close()
        Console.WriteLine(passes & " passed, " & fails & " failed")
        Environment.Exit(If(fails = 0, 0, 1))
    End Sub

    Sub RciTests(args As String())
        Dim d As New List(Of Byte)
        ' silence on the pressure meter check and the CI probes
        Threading.Thread.Sleep(300)
        Check(port.BytesToRead = 0, "nothing unsolicited")
        Dim ci = CiRead("?"c, 200)
        Check(ci.Count = 0, "silent on '?'")
        ci = CiRead(ChrW(13), 300)
        Check(ci.Count = 0, "silent on CR")
        ci = CiRead("a"c, 300)
        Check(ci.Count = 0, "silent on 'a'")
        ' identify as in the search, SEQ 0 only
        port.DiscardInBuffer()
        Dim req = Header(&H50, 0, True, 0)
        port.Write(req, 0, req.Length)
        Dim r = ReadSequence(0, &H50, d)
        Dim id = Text.Encoding.ASCII.GetString(d.ToArray(), 0, 29).TrimEnd(ChrW(0))
        Dim sw = (d(29) Or (CInt(d(30)) << 8) Or (CInt(d(31)) << 16)) / 1000.0
        Dim serial = Text.Encoding.ASCII.GetString(d.ToArray(), 32, 32).Trim()
        Check(r = 0 And d.Count = 64, "identify 01 50 00 00 51 -> 64 bytes: " & id & " " & sw & " " & serial)
        ' identify with baud negotiation payload 384
        d.Clear() : req = Header(&H50, 2, False, 0) : req(4) = &H80 : req(5) = 1 : req(6) = Sum(req, 0, 6)
        port.DiscardInBuffer() : port.Write(req, 0, req.Length)
        Check(ReadSequence(0, &H50, d) = 0 And d.Count = 64, "identify with baud request 01 50 00 02 80 01 D4")
        ' identify via ReadData (seq 0, seq 1 -> status 1)
        Check(ReadData(&H50, d) = 0 And d.Count = 64, "identify via ReadData")
        ' other identify commands -> error
        Check(ReadData(&H58, d) <> 0, "PDB identify 0x58 refused")
        ' parameters
        Check(ReadData(&H0, d) = 0, "parameter read 0x00 ok, " & d.Count & " bytes")
        Dim paraSize = Integer.Parse(args(2))
        Check(d.Count = paraSize, "parameter block size " & paraSize)
        Dim para = d.ToArray()
        Check(para(5) = Now.Day And para(6) = Now.Month And para(7) = Now.Year - 2000, "device clock in bytes 1..7")
        Dim serialPara = Text.Encoding.ASCII.GetString(para, 113, 32).Trim()
        Check(serialPara = serial, "serial in parameter block: " & serialPara)
        Dim sizes = args(3).Split(","c).Select(Function(x) CByte(x)).ToArray()
        ' write parameters: change pressureSetPointCpap (25..26) and deviceTurbineOn (15)
        para(25) = &HE8 : para(26) = 3 ' 1000 Pa
        para(15) = 1
        Check(WriteData(&H10, para, sizes) = 0, "parameter write 0x10 blocks " & args(3))
        Check(ReadData(&H0, d) = 0 AndAlso d(25) = &HE8 AndAlso d(26) = 3 AndAlso d(15) = 1, "parameter read-back shows the written values")
        ' a write as DeviceParameters.prepareChangedDevicePara makes it: unchanged fields marked
        Dim marked(para.Length - 1) As Byte
        For i = 0 To marked.Length - 1 : marked(i) = &HFF : Next
        For Each i32 In New Integer() {45, 49, 53, 57, 61, 65, 69, 73, 77, 145, 149, 153, 202}
            If i32 + 3 < marked.Length Then marked(i32 + 3) = &H7F
        Next
        marked(25) = &H4C : marked(26) = 4 ' 1100 Pa
        Check(WriteData(&H10, marked, sizes) = 0, "parameter write with 'not changed' markers")
        Check(ReadData(&H0, d) = 0 AndAlso d(25) = &H4C AndAlso d(26) = 4 AndAlso d(15) = 1 AndAlso
              Text.Encoding.ASCII.GetString(d.ToArray(), 113, 32).Trim() = serial AndAlso d(45) = para(45) AndAlso d(48) = para(48),
              "only the changed field was taken, marked fields kept")
        para(25) = &HE8 : para(26) = 3
        ' realtime with blower on
        Check(ReadData(&H40, d) = 0 And d.Count = 22, "realtime 0x40 22 bytes")
        Dim state = d(2) Or (CInt(d(3)) << 8)
        Check(state = 16 And (d(4) Or (CInt(d(5)) << 8)) > 0, "realtime: therapy state 16, display pressure " & (d(4) Or (CInt(d(5)) << 8)))
        ' switch off again
        para(15) = 0
        Check(WriteData(&H10, para, sizes) = 0, "parameter write (blower off)")
        Check(ReadData(&H40, d) = 0 AndAlso d(2) = 2, "realtime: standby (byte 2 = 0x02, CheckDevicePower 0)")
        ' patient
        Check(ReadData(&H70, d) = 0 And d.Count = 2604, "patient read 0x70 2604 bytes (" & d.Count & ")")
        Dim pat = d.ToArray()
        Dim name = Text.Encoding.ASCII.GetBytes("Doe^John")
        name.CopyTo(pat, 0)
        Dim psizes(40) As Byte
        For i = 0 To 40 : psizes(i) = 64 : Next
        psizes(5) = 44
        Check(WriteData(&H80, pat, psizes) = 0, "patient write 0x80 41 blocks")
        Check(ReadData(&H70, d) = 0 AndAlso Text.Encoding.ASCII.GetString(d.ToArray(), 0, 8) = "Doe^John", "patient read-back")
        ' memory
        Dim sw2 = sw >= 2
        If Not sw2 Then
            Dim t0 = Now
            Check(ReadData(&H20, d) = 0 And d.Count = 131072, "therapy read 0x20 sequential: " & d.Count & " bytes in " & CInt((Now - t0).TotalMilliseconds) & " ms")
        Else
            Dim pk As New List(Of Byte())
            Dim t0 = Now
            Dim n = UniIII(0, 1920, pk)
            Check(n = 1920, "Uni III pipelined therapy read 1920 packages: " & n & " in " & CInt((Now - t0).TotalMilliseconds) & " ms")
            Threading.Thread.Sleep(300)
            Dim pk2 As New List(Of Byte())
            n = UniIII(1920, 128, pk2)
            Check(n = 128, "Uni III compliance read from package 1920: " & n)
            d.Clear()
            For Each p In pk : d.AddRange(p) : Next
            For Each p In pk2 : d.AddRange(p) : Next
        End If
        Dim mem = d.ToArray()
        Check(mem(0) = 0 And mem(10) = 0, "therapy ring starts with headers at 0 and 10")
        Dim cm As New List(Of Byte)
        Check(ReadMemoryData(1920, cm) = 0 And cm.Count >= 8192, "ReadMemoryData(1920) -> compliance (and EDS) bytes: " & cm.Count)
        Check(cm.Count >= 8192 AndAlso cm(0) = 0 AndAlso cm.Take(8192).SequenceEqual(mem.Skip(122880).Take(8192)), "compliance equals the memory from 0x1E000")
        ' subcommands
        Dim echo = Integer.Parse(args(4)) > 0
        Check(ReadData(&HD0, d, New Byte() {5}, echo) = 0 And d.Count >= 9, "baro test 0xD0/05 -> " & d.Count & " bytes")
        Check(ReadData(&HD0, d, New Byte() {4}, echo) = 0 And d.Count = 2 AndAlso d(0) = 6, "overpressure read -> Ready")
        Check(ReadData(&HD0, d, New Byte() {3}, echo) = 0, "overpressure start")
        Threading.Thread.Sleep(1200)
        ReadData(&HD0, d, New Byte() {4}, echo)
        Check(d(0) >= 1 And d(0) <= 5, "overpressure running, state " & d(0))
        Threading.Thread.Sleep(5500)
        ReadData(&HD0, d, New Byte() {4}, echo)
        Check(d(0) = 6 And d(1) = 1, "overpressure finished: Ready/Successful")
        Check(ReadData(&HD0, d, New Byte() {7}, echo) = 0 AndAlso d(0) = 0, "mic test idle")
        Check(ReadData(&HD0, d, New Byte() {6}, echo) = 0, "mic test start")
        Threading.Thread.Sleep(6500)
        ReadData(&HD0, d, New Byte() {7}, echo)
        Check(d(0) = 6, "mic test complete")
        Check(ReadData(&HD0, d, New Byte() {0, 1}, echo) = 0 AndAlso d.Count = 5 AndAlso d(0) = 0, "motor calibration read -> running(0)")
        Check(WriteData(&HD0, New Byte() {1, 1}, New Byte() {2}) = 0, "motor calibration start 0x0101")
        Threading.Thread.Sleep(1000)
        ReadData(&HD0, d, New Byte() {0, 1}, echo)
        Check(d(0) = 1, "motor calibration ramping: state 1, actual " & (d(1) Or (CInt(d(2)) << 8)))
        Threading.Thread.Sleep(2500)
        ReadData(&HD0, d, New Byte() {0, 1}, echo)
        Dim actual = d(1) Or (CInt(d(2)) << 8), demand = d(3) Or (CInt(d(4)) << 8)
        Check(d(0) = 0 And Math.Abs(actual - demand) < 30, "motor at demand: " & actual & "/" & demand)
        Check(WriteData(&HD0, New Byte() {0, 2}, New Byte() {2}) = 0, "motor calibration OK 0x0200")
        Check(ReadData(&HD0, d, New Byte() {9}, echo) = 32, "unknown subcommand -> 32")
        ' debug stream
        port.DiscardInBuffer()
        req = Header(&H60, 1, False, 0) : req(4) = 136 : req(5) = Sum(req, 0, 5)
        port.Write(req, 0, req.Length)
        Threading.Thread.Sleep(300)
        Dim buf(35) As Byte
        Dim got = 0
        While got < 36
            Dim b = ReadByte1() : If b < 0 Then Exit While
            buf(got) = b : got += 1
        End While
        Dim okPacket = False
        For s = 0 To 17
            If Sum(buf, s, 17) = buf(s + 17) Then okPacket = True
        Next
        Check(got = 36 And okPacket, "debug stream 18-byte packets with checksum")
        Check(ReadData(&H50, d) = 0 And d.Count = 64, "identify ends the debug stream")
        Threading.Thread.Sleep(200) : port.DiscardInBuffer() : Threading.Thread.Sleep(200)
        Check(port.BytesToRead = 0, "stream stopped")
        ' checksum error
        req = Header(&H40, 0, True, 0) : req(4) = req(4) + 1
        port.DiscardInBuffer() : port.Write(req, 0, req.Length)
        Check(ReadSequence(0, &H40, d) = 2, "bad checksum -> status 2")
    End Sub

    Sub CiTests(args As String())
        Threading.Thread.Sleep(300)
        Check(port.BytesToRead = 0, "nothing unsolicited")
        port.BaudRate = 9600
        Dim q = CiRead("?"c, 100)
        Check(q.Count = 0, "no answer to '?'")
        Dim t = CiRead(ChrW(13), 1000)
        Check(t.Count = 3 AndAlso t(0) = AscW("M"c) AndAlso t(1) = AscW("L"c) AndAlso t(2) = 13, "CR -> ML CR")
        Dim a = CiRead("a"c, 1000)
        Check(a.Count = 97 AndAlso Sum(a.ToArray(), 0, 96) = a(96), "'a' -> 96 bytes + checksum")
        Dim serial = Text.Encoding.ASCII.GetString(a.ToArray(), 56, 8)
        Check(a(8) = 45 And a(23) < 128 And a(42) < 128 And (a(28) And 1) = 0, "identity bytes: SW 4.5, monolevel, Motorola, serial " & serial)
        Check(a(34) = CInt("&H" & Now.Day.ToString()) , "clock BCD day")
        Dim p = CiRead("p"c, 300)
        Check(p.Count = 5 AndAlso Sum(p.ToArray(), 0, 4) = p(4), "'p' -> 4 bytes + checksum")
        ' 't' with ACKs, as ReadData(116, 2048)
        port.DiscardInBuffer()
        port.Write("t")
        Dim mem As New List(Of Byte)
        Dim ok = True
        For blk = 0 To 15
            Dim b(128) As Byte
            For i = 0 To 128
                Dim x = ReadByte1()
                If x < 0 Then ok = False : Exit For
                b(i) = x
            Next
            If Not ok OrElse Sum(b, 0, 128) <> b(128) Then ok = False : Exit For
            mem.AddRange(b.Take(128))
            port.Write(New Byte() {6}, 0, 1)
        Next
        Check(ok And mem.Count = 2048, "'t' -> 16 blocks of 128 + checksum with ACK")
        Dim ringStart = (mem(237) * 256 + mem(238)) - &H8180
        Dim starts = 0
        For r = 0 To 191
            Dim o = 384 + r * 8
            If mem(o + 6) > 0 And mem(o + 7) > 0 And (mem(o) And &H10) <> 0 Then starts += 1
        Next
        Check(ringStart >= 0 And ringStart < 1536 And starts >= 5, "CI ring: start " & ringStart & ", " & starts & " sessions")
        ' 'A' write as WriteData(65, ParaSend(0..79))
        Dim para = a.Take(80).ToArray()
        para(17) = 20
        port.DiscardInBuffer()
        port.Write("A")
        Dim first = ReadByte1()
        Check(first = 1, "'A' -> 0x01")
        Dim outb(80) As Byte
        para.CopyTo(outb, 0) : outb(80) = Sum(para, 0, 80)
        port.Write(outb, 0, 81)
        Threading.Thread.Sleep(300)
        Check(ReadByte1() = 6, "'A' payload -> ACK")
        a = CiRead("a"c, 1000)
        Check(a.Count = 97 AndAlso a(17) = 20, "'a' read-back shows the written byte")
        ' 'P' write
        port.DiscardInBuffer()
        port.Write("P")
        Check(ReadByte1() = 1, "'P' -> 0x01")
        Dim pp As Byte() = {10, 0, 0, 0, 10}
        port.Write(pp, 0, 5)
        Threading.Thread.Sleep(300)
        Check(ReadByte1() = 6, "'P' payload -> ACK")
        p = CiRead("p"c, 300)
        Check(p.Count = 5 AndAlso p(0) = 10, "'p' read-back")
        ' '!' blower toggle
        port.Write("!")
        Threading.Thread.Sleep(200)
        a = CiRead("a"c, 1000)
        Check((a(16) And &H10) <> 0, "'!' blower on (byte 16 bit 4)")
        port.Write("!")
        Threading.Thread.Sleep(200)
    End Sub
End Module
