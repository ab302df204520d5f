' Stands in for the CI side of an older therapy device (MONOLEVEL, BILEVEL, ...): single-byte
' commands, raw answers followed by a byte-sum checksum, no framing.
'
'   '?'  -> nothing (or the ci_query_answer byte, 'Y'/'L' for the ST devices)
'   CR   -> the family letters ("ML", "BL" or "ST") and CR
'   'a'  -> the parameter block (96 bytes) + checksum
'   'p'  -> the pressure block + checksum
'   't'  -> the memory image in 16 blocks of 128 bytes, each + checksum, each acknowledged by the
'           program with ACK (0x06) before the next one is sent
'   'A'  -> 0x01, then receives 80 parameter bytes + checksum, stores them from byte 16 on (the
'           program writes bytes 16..95 of the 'a' block), carries out the commands of byte 28
'           (clock set, counters zeroed), answers ACK (0x06)
'           (NAK 0x15 on a wrong checksum or a short payload)
'   'P'  -> the same handshake for the pressure block
'   '!'  -> switches the blower on/off (parameter byte 16, bit 4); no answer

Namespace DeviceStandIn

    Public Class CiDevice

        Private Const ACK As Byte = 6
        Private Const NAK As Byte = &H15

        Private ReadOnly m_state As DeviceState
        Private ReadOnly m_line As SerialLink

        Public Sub New(ByVal state As DeviceState, ByVal line As SerialLink)
            m_state = state
            m_line = line
        End Sub

        Public Sub Run()
            While True
                Dim command As Integer = m_line.TakeByte(-1)
                Try
                    SyncLock m_state.SyncRoot
                        Handle(command)
                    End SyncLock
                Catch ex As Exception
                    Program.Log("error on CI command {0:x2}: {1}", command, ex)
                End Try
            End While
        End Sub

        Private Sub Handle(ByVal command As Integer)
            Select Case command
                Case AscW("?"c)
                    Dim answer As String = m_state.Setting("ci_query_answer", "")
                    If answer <> "" Then m_line.Send(Encoding.ASCII.GetBytes(answer.Substring(0, 1)))
                Case 13
                    m_line.Send(Encoding.ASCII.GetBytes(m_state.Setting("ci_type", "ML").Substring(0, 2) & vbCr))
                Case AscW("a"c)
                    m_state.UpdateClock()
                    m_line.Send(WithChecksum(m_state.Parameters))
                Case AscW("p"c)
                    m_line.Send(WithChecksum(m_state.PressureBlock))
                Case AscW("t"c)
                    SendMemory()
                Case AscW("A"c)
                    Dim received As Byte() = ReceiveWrite(m_state.SettingInt("ci_write_bytes", 80))
                    If received IsNot Nothing Then
                        Array.Copy(received, 0, m_state.Parameters, 16, Math.Min(received.Length, m_state.Parameters.Length - 16))
                        ApplyCommands()
                        m_state.Save("parameters.bin", m_state.Parameters)
                        Program.Log("parameters written by the program ({0} bytes)", received.Length)
                    End If
                Case AscW("P"c)
                    Dim received As Byte() = ReceiveWrite(m_state.PressureBlock.Length)
                    If received IsNot Nothing Then
                        Array.Copy(received, m_state.PressureBlock, Math.Min(received.Length, m_state.PressureBlock.Length))
                        m_state.Save("pressure.bin", m_state.PressureBlock)
                        Program.Log("pressure block written by the program ({0} bytes)", received.Length)
                    End If
                Case AscW("!"c)
                    m_state.Parameters(16) = m_state.Parameters(16) Xor CByte(&H10)
                    m_state.Save("parameters.bin", m_state.Parameters)
                    Program.Log("blower {0}", If((m_state.Parameters(16) And &H10) <> 0, "on", "off"))
                Case ACK
                    ' A late acknowledge (e.g. after the last memory block): nothing to do.
                Case Else
                    ' Bytes of other protocols (RCI frames of the search) are not answered.
            End Select
        End Sub

        Private Shared Function WithChecksum(ByVal data As Byte()) As Byte()
            Dim result(data.Length) As Byte
            data.CopyTo(result, 0)
            Dim sum As Integer = 0
            For Each b As Byte In data
                sum += b
            Next
            result(data.Length) = CByte(sum And &HFF)
            Return result
        End Function

        ''' <summary>
        ''' Carries out the command bits of byte 28 of a written block (MonoLevel.WriteServiceParaSend)
        ''' and clears them: 16 sets the device clock from bytes 31..36 (hour, minute, weekday, day,
        ''' month, year as BCD), 64 zeroes the filter, blower, standby and therapy hours (bytes 0..7),
        ''' 128 the standby and blower real-time hours (bytes 12..15).
        ''' </summary>
        Private Sub ApplyCommands()
            Dim p As Byte() = m_state.Parameters
            If (p(28) And 16) <> 0 Then
                Dim v As Integer() = Enumerable.Range(31, 6).Select(Function(i) (p(i) >> 4) * 10 + (p(i) And 15)).ToArray()
                Try
                    Dim clock As New DateTime(2000 + v(5), v(4), v(3), v(0), v(1), 0)
                    m_state.ClockOffset = clock - DateTime.Now
                    Program.Log("device clock set to {0:yyyy-MM-dd HH:mm}", clock)
                Catch ex As ArgumentException
                End Try
            End If
            If (p(28) And 64) <> 0 Then Array.Clear(p, 0, 8)
            If (p(28) And 128) <> 0 Then Array.Clear(p, 12, 4)
            p(28) = CByte(p(28) And Not (16 Or 64 Or 128))
        End Sub

        ''' <summary>
        ''' Sends the memory image in blocks of 128 bytes + checksum; before each further block the
        ''' program's ACK must come (2 s), else the transfer stops.
        ''' </summary>
        Private Sub SendMemory()
            Dim blocks As Integer = m_state.Memory.Length \ 128
            For index As Integer = 0 To blocks - 1
                Dim block(127) As Byte
                Array.Copy(m_state.Memory, index * 128, block, 0, 128)
                m_line.Send(WithChecksum(block))
                Dim answer As Integer = m_line.TakeByte(2000)
                If answer <> ACK Then
                    Program.Log("memory read stopped after block {0} (answer {1})", index, answer)
                    Return
                End If
            Next
        End Sub

        ''' <summary>
        ''' The write handshake: 0x01, then size payload bytes and their checksum (1 s per byte).
        ''' Answers ACK and returns the payload, or NAK and Nothing.
        ''' </summary>
        Private Function ReceiveWrite(ByVal size As Integer) As Byte()
            m_line.Send(New Byte() {1})
            Dim payload(size - 1) As Byte
            Dim sum As Integer = 0
            For i As Integer = 0 To size - 1
                Dim b As Integer = m_line.TakeByte(1000)
                If b < 0 Then
                    Program.Log("write: only {0} of {1} bytes received", i, size)
                    m_line.Send(New Byte() {NAK})
                    Return Nothing
                End If
                payload(i) = CByte(b)
                sum += b
            Next
            Dim checksum As Integer = m_line.TakeByte(1000)
            If checksum <> (sum And &HFF) Then
                Program.Log("write: checksum wrong")
                m_line.Send(New Byte() {NAK})
                Return Nothing
            End If
            m_line.Send(New Byte() {ACK})
            Return payload
        End Function

    End Class

End Namespace
