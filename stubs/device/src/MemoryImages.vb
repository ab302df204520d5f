' Stands in for the therapy recording of the device: it turns a small description of therapy
' sessions (therapy.txt) into the memory image the device keeps, in the formats the program's
' devicelog.DeviceLogs parses: for RCI devices a therapy ring (10-byte headers, 5-byte events,
' 0xFF write cursor) followed by a compliance ring (8-byte records, 0xFF write cursor); for CI
' devices the 2048-byte image with a ring of 8-byte BCD start/end records.

Namespace DeviceStandIn

    ''' <summary>One therapy session of the description.</summary>
    Public Class TherapySession
        Public Start As DateTime
        Public Minutes As Integer
        ''' <summary>Mean pressure in Pa.</summary>
        Public Pressure As Integer
        Public Apnoeas As Integer
        Public Hypopnoeas As Integer
        Public Snores As Integer
        Public Leaks As Integer
        ''' <summary>True when the session is only in the compliance memory (therapy ring overwritten).</summary>
        Public ComplianceOnly As Boolean
    End Class

    ''' <summary>
    ''' therapy.txt: one session a line,
    '''   DAY START MINUTES PRESSURE_HPA [APNOEAS [HYPOPNOEAS [SNORES [LEAKS]]]] [compliance-only]
    ''' DAY is a date (2026-11-30) or a number of days before today (-3 = the evening three days
    ''' ago); START is hh:mm. Lines starting with # are comments.
    ''' </summary>
    Public Class TherapyDescription

        Public Shared Function Load(ByVal fileName As String) As List(Of TherapySession)
            Dim sessions As New List(Of TherapySession)
            If Not File.Exists(fileName) Then Return sessions
            Dim inv As Globalization.CultureInfo = Globalization.CultureInfo.InvariantCulture
            For Each line As String In File.ReadAllLines(fileName)
                Dim text As String = line.Trim()
                If text = "" OrElse text.StartsWith("#") Then Continue For
                Dim parts As String() = text.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
                Dim s As New TherapySession
                Dim day As DateTime
                If parts(0).Length = 10 AndAlso parts(0).Contains("-"c) AndAlso Not parts(0).StartsWith("-") Then
                    day = DateTime.ParseExact(parts(0), "yyyy-MM-dd", inv)
                Else
                    day = DateTime.Today.AddDays(Integer.Parse(parts(0), inv))
                End If
                Dim hm As String() = parts(1).Split(":"c)
                s.Start = day.AddHours(Integer.Parse(hm(0))).AddMinutes(Integer.Parse(hm(1)))
                s.Minutes = Integer.Parse(parts(2), inv)
                s.Pressure = CInt(Math.Round(Double.Parse(parts(3), inv) * 100))
                Dim numbers As New List(Of Integer)
                For i As Integer = 4 To parts.Length - 1
                    If parts(i).Equals("compliance-only", StringComparison.OrdinalIgnoreCase) Then
                        s.ComplianceOnly = True
                    Else
                        numbers.Add(Integer.Parse(parts(i), inv))
                    End If
                Next
                If numbers.Count > 0 Then s.Apnoeas = numbers(0)
                If numbers.Count > 1 Then s.Hypopnoeas = numbers(1)
                If numbers.Count > 2 Then s.Snores = numbers(2)
                If numbers.Count > 3 Then s.Leaks = numbers(3)
                ' Sessions end before the next start of the device's clock; a session can not
                ' lie in the future.
                If s.Start.AddMinutes(s.Minutes) > DateTime.Now Then Continue For
                sessions.Add(s)
            Next
            sessions.Sort(Function(a, b) a.Start.CompareTo(b.Start))
            Return sessions
        End Function

    End Class

    Public Class MemoryImages

        Public Const THERAPY_MIN As Integer = 0
        Public Const THERAPY_MAX As Integer = 122879
        Public Const COMPLIANCE_MIN As Integer = 122880
        Public Const COMPLIANCE_MAX As Integer = 131071

        ''' <summary>
        ''' RCI image: therapy ring 0..122879, compliance ring 122880..131071 (both "THS_COS"), an
        ''' EDS area after it (2816 bytes from software 2.14 on, or eds_size in device.ini; left
        ''' erased), all unused bytes 0xFF.
        ''' A device whose software is 1.3..1.304 (AUTOTREND) keeps therapy only, in 0..131071.
        ''' </summary>
        Public Shared Function BuildRciImage(ByVal state As DeviceState, ByVal sessions As List(Of TherapySession)) As Byte()
            ' The EDS area (0x20000-0x20AFF) exists from software 2.14 on in the families that keep it.
            Dim edsDefault As Integer = 0
            If state.SoftwareVersion >= 2.14 AndAlso Array.IndexOf(New String() {"AUTOTREND", "FLEXTREND", "TRENDEVENT", "POINT", "POINTS20"}, state.ID.ToUpperInvariant()) < 0 Then
                edsDefault = 2816
            End If
            Dim size As Integer = COMPLIANCE_MAX + 1 + state.SettingInt("eds_size", edsDefault)
            Dim image(size - 1) As Byte
            For i As Integer = 0 To size - 1
                image(i) = &HFF
            Next
            Dim therapyOnly As Boolean = state.Setting("memory", "ths_cos").Equals("ths", StringComparison.OrdinalIgnoreCase)
            Dim therapyMax As Integer = If(therapyOnly, COMPLIANCE_MAX, THERAPY_MAX)
            Dim mode As Integer = state.ReadField("mode")

            ' Therapy ring: which sessions still fit (the oldest ones were overwritten).
            Dim recorded As New List(Of Byte())
            Dim used As Integer = 10
            For index As Integer = sessions.Count - 1 To 0 Step -1
                If sessions(index).ComplianceOnly Then Continue For
                Dim block As Byte() = SessionRecord(sessions(index), mode)
                ' Room for the block and the 0xFF cursor behind it.
                If used + block.Length + 10 > therapyMax - THERAPY_MIN + 1 Then Exit For
                recorded.Insert(0, block)
                used += block.Length
            Next
            Dim firstStart As DateTime = If(sessions.Count > 0, sessions(0).Start.Date.AddDays(-1), DateTime.Today.AddDays(-1))
            ' The ring starts with a header written when the memory was cleared.
            Dim position As Integer = THERAPY_MIN
            Header(firstStart).CopyTo(image, position)
            position += 10
            For Each block As Byte() In recorded
                block.CopyTo(image, position)
                position += block.Length
            Next
            ' image(position) stays 0xFF: the write cursor.

            If Not therapyOnly Then
                ' Compliance ring: one 8-byte record per session of at least 5 minutes.
                Dim records As New List(Of Byte())
                For Each s As TherapySession In sessions
                    If s.Minutes < 5 Then Continue For
                    records.Add(New Byte() {0, CByte(s.Start.Minute), CByte(s.Start.Hour), CByte(s.Start.Day), CByte(s.Start.Month),
                                            CByte(s.Start.Year - 2000), CByte(s.Minutes And &HFF), CByte((s.Minutes >> 8) And &HFF)})
                Next
                Dim capacity As Integer = (COMPLIANCE_MAX - COMPLIANCE_MIN + 1) \ 8 - 1
                If records.Count > capacity Then records.RemoveRange(0, records.Count - capacity)
                position = COMPLIANCE_MIN
                For Each record As Byte() In records
                    record.CopyTo(image, position)
                    position += 8
                Next
            End If
            Return image
        End Function

        ''' <summary>
        ''' Erases the therapy and compliance memory (the device's memory delete): everything 0xFF
        ''' except a fresh header at the start of the therapy ring.
        ''' </summary>
        Public Shared Sub EraseRciImage(ByVal image As Byte())
            For i As Integer = 0 To image.Length - 1
                image(i) = &HFF
            Next
            Header(DateTime.Now).CopyTo(image, THERAPY_MIN)
        End Sub

        ''' <summary>Therapy header: 0, seconds, minutes, hours, day, month, year - 2000, 3 spare bytes.</summary>
        Private Shared Function Header(ByVal time As DateTime) As Byte()
            Return New Byte() {0, CByte(time.Second), CByte(time.Minute), CByte(time.Hour), CByte(time.Day), CByte(time.Month),
                               CByte(time.Year - 2000), 0, 0, 0}
        End Function

        ''' <summary>
        ''' One session in the therapy ring: a header at the session start, then 5-byte events
        ''' (id, offset in seconds u16, value u16; little-endian) in time order: the state changes
        ''' soft start (8) → therapy (16) → standby (2), the mode, the mask pressure every 5 minutes,
        ''' the system flow, apnoea/hypopnoea starts and ends (algorithm state 8|4, 8|2, then 8),
        ''' snoring (64) and leakage (32) episodes.
        ''' </summary>
        Private Shared Function SessionRecord(ByVal s As TherapySession, ByVal mode As Integer) As Byte()
            Dim events As New List(Of Integer())   ' {seconds, order, id, value}
            Dim duration As Integer = Math.Min(s.Minutes * 60, 65000)
            Dim random As New Random(s.Start.GetHashCode())
            Dim softStart As Integer = Math.Min(600, duration \ 4)
            events.Add(New Integer() {0, 0, &H11, 8})
            events.Add(New Integer() {0, 1, &H14, mode})
            events.Add(New Integer() {softStart, 0, &H11, 16})
            For t As Integer = 0 To duration - 1 Step 300
                Dim pressure As Integer = s.Pressure
                If t < softStart Then
                    pressure = Math.Max(400, s.Pressure - 200)
                ElseIf mode <> 0 Then
                    ' Automatic modes move the pressure around the mean.
                    pressure = s.Pressure + CInt(Math.Round(120 * Math.Sin(t / 2400.0))) + random.Next(-20, 21)
                End If
                events.Add(New Integer() {t, 2, &H12, pressure})
                events.Add(New Integer() {t, 3, &H13, 300 + random.Next(0, 120)})
            Next
            AddEpisodes(events, random, softStart, duration, s.Apnoeas, 8 Or 4, 8, 10, 30)
            AddEpisodes(events, random, softStart, duration, s.Hypopnoeas, 8 Or 2, 8, 10, 40)
            AddEpisodes(events, random, softStart, duration, s.Snores, 64, 0, 60, 300)
            AddEpisodes(events, random, softStart, duration, s.Leaks, 32, 0, 120, 600)
            events.Add(New Integer() {duration, 9, &H11, 2})
            events.Sort(Function(a, b) If(a(0) <> b(0), a(0).CompareTo(b(0)), a(1).CompareTo(b(1))))

            Dim result As New List(Of Byte)(Header(s.Start))
            For Each e As Integer() In events
                result.Add(CByte(e(2)))
                result.Add(CByte(e(0) And &HFF))
                result.Add(CByte((e(0) >> 8) And &HFF))
                result.Add(CByte(e(3) And &HFF))
                result.Add(CByte((e(3) >> 8) And &HFF))
            Next
            Return result.ToArray()
        End Function

        Private Shared Sub AddEpisodes(ByVal events As List(Of Integer()), ByVal random As Random, ByVal fromSecond As Integer, ByVal toSecond As Integer,
                                       ByVal count As Integer, ByVal onState As Integer, ByVal offState As Integer, ByVal minLength As Integer, ByVal maxLength As Integer)
            If count <= 0 OrElse toSecond - fromSecond < 2 * maxLength Then Return
            Dim slot As Integer = (toSecond - fromSecond - maxLength) \ count
            For i As Integer = 0 To count - 1
                Dim start As Integer = fromSecond + i * slot + random.Next(0, Math.Max(1, slot - maxLength))
                Dim length As Integer = random.Next(minLength, maxLength + 1)
                events.Add(New Integer() {start, 4, &H10, onState})
                events.Add(New Integer() {start + length, 5, &H10, offState})
            Next
        End Sub

        ''' <summary>
        ''' CI image (2048 bytes, read with 't' in 16 blocks of 128): records of 8 bytes in the ring
        ''' 384..1919 (192 records): flags (0x10 = start), hour, minute, day, month, year as BCD,
        ''' then the pressure in hPa and the session number (both non-zero). Bytes 237..238 hold
        ''' 0x8180 + the ring offset of the oldest record (big-endian).
        ''' </summary>
        Public Shared Function BuildCiImage(ByVal state As DeviceState, ByVal sessions As List(Of TherapySession)) As Byte()
            Dim image(2047) As Byte
            Dim records As New List(Of Byte())
            Dim number As Integer = 0
            For Each s As TherapySession In sessions
                number = (number Mod 255) + 1
                Dim pressure As Byte = CByte(Math.Max(1, Math.Min(255, s.Pressure \ 100)))
                records.Add(CiRecord(&H10, s.Start, pressure, CByte(number)))
                records.Add(CiRecord(0, s.Start.AddMinutes(s.Minutes), pressure, CByte(number)))
            Next
            Const RING As Integer = 384
            Const SLOTS As Integer = 192
            Dim ringStart As Integer = 0
            For i As Integer = 0 To records.Count - 1
                records(i).CopyTo(image, RING + (i Mod SLOTS) * 8)
            Next
            If records.Count > SLOTS Then ringStart = (records.Count Mod SLOTS) * 8
            Dim marker As Integer = &H8180 + ringStart
            image(237) = CByte((marker >> 8) And &HFF)
            image(238) = CByte(marker And &HFF)
            Return image
        End Function

        Private Shared Function CiRecord(ByVal flags As Byte, ByVal time As DateTime, ByVal pressure As Byte, ByVal number As Byte) As Byte()
            Return New Byte() {flags, Bcd(time.Hour), Bcd(time.Minute), Bcd(time.Day), Bcd(time.Month), Bcd(time.Year - 2000), pressure, number}
        End Function

        Private Shared Function Bcd(ByVal value As Integer) As Byte
            Return CByte(((value \ 10) << 4) Or (value Mod 10))
        End Function

    End Class

End Namespace
