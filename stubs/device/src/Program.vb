' Stands in for a therapy device (RCI families such as AUTOTREND or the VetT2 family, CI families
' such as MONOLEVEL) on the far end of a serial line. It opens the device side of a serial line
' (e.g. one end of a socat pseudo-terminal pair, see run-device.sh), reads the program's requests
' and answers them from the device state in a state folder (see DeviceState.vb).
'
' Usage: mono DeviceStandIn.exe --state FOLDER --line DEVICE_SIDE_TTY [--reset] [--quiet]
'                               [--set key=value ...]   (settingOverrides device.ini, e.g. --set serial=X)

Imports System.Collections.Concurrent

Namespace DeviceStandIn

    Public Module Program

        Private m_quiet As Boolean

        Public Sub Log(ByVal format As String, ByVal ParamArray args As Object())
            If m_quiet Then Return
            Console.Error.WriteLine(DateTime.Now.ToString("HH:mm:ss.fff") & " stand-in: " & String.Format(format, args))
        End Sub

        Public Function Main(ByVal args As String()) As Integer
            Dim stateFolder As String = Nothing
            Dim linePath As String = Nothing
            Dim reset As Boolean = False
            Dim settingOverrides As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
            Dim i As Integer = 0
            While i < args.Length
                Select Case args(i)
                    Case "--state"
                        i += 1 : stateFolder = args(i)
                    Case "--line"
                        i += 1 : linePath = args(i)
                    Case "--reset"
                        reset = True
                    Case "--quiet"
                        m_quiet = True
                    Case "--set"
                        i += 1
                        Dim eq As Integer = args(i).IndexOf("="c)
                        settingOverrides(args(i).Substring(0, eq)) = args(i).Substring(eq + 1)
                    Case Else
                        Console.Error.WriteLine("unknown argument: " & args(i))
                        Return 2
                End Select
                i += 1
            End While
            If stateFolder Is Nothing OrElse linePath Is Nothing Then
                Console.Error.WriteLine("usage: DeviceStandIn.exe --state FOLDER --line TTY [--reset] [--quiet] [--set key=value]")
                Return 2
            End If

            Dim state As New DeviceState(stateFolder)
            state.Load(settingOverrides, reset)
            Log("playing {0} {1} software {2:0.000} serial {3} on {4} (state folder {5})",
                If(state.IsCI, "CI", "RCI"), state.ID, state.SoftwareVersion, state.Serial, linePath, state.Folder)

            Dim line As New SerialLink(linePath)
            ' A device that is switched on has received nothing yet: bytes the program sent while
            ' it was off (still queued in the pseudo-terminal) are dropped.
            Threading.Thread.Sleep(300)
            line.DiscardInput()
            If state.IsCI Then
                Dim device As New CiDevice(state, line)
                device.Run()
            Else
                Dim device As New RciDevice(state, line)
                device.Run()
            End If
            Return 0
        End Function

    End Module

    ''' <summary>
    ''' The device's end of the serial line. A reader thread queues every received byte; the
    ''' protocol takes bytes with a timeout (like the device's UART receive interrupt plus timer).
    ''' </summary>
    Public Class SerialLink

        Private ReadOnly m_in As FileStream
        Private ReadOnly m_out As FileStream
        Private ReadOnly m_queue As New BlockingCollection(Of Byte)()
        Private ReadOnly m_writeLock As New Object

        Public Sub New(ByVal ttyPath As String)
            m_in = New FileStream(ttyPath, FileMode.Open, FileAccess.Read, FileShare.ReadWrite, 1)
            m_out = New FileStream(ttyPath, FileMode.Open, FileAccess.Write, FileShare.ReadWrite, 1)
            Dim reader As New Threading.Thread(AddressOf ReadLoop)
            reader.IsBackground = True
            reader.Start()
        End Sub

        Private Sub ReadLoop()
            Dim buffer(4095) As Byte
            Try
                While True
                    Dim count As Integer = m_in.Read(buffer, 0, buffer.Length)
                    If count <= 0 Then
                        Threading.Thread.Sleep(20)
                        Continue While
                    End If
                    For i As Integer = 0 To count - 1
                        m_queue.Add(buffer(i))
                    Next
                End While
            Catch ex As Exception
                Program.Log("serial line closed: {0}", ex.Message)
                Environment.Exit(0)
            End Try
        End Sub

        ''' <summary>The next received byte, or -1 when none came within timeoutMs (-1 = wait).</summary>
        Public Function TakeByte(ByVal timeoutMs As Integer) As Integer
            Dim b As Byte
            If m_queue.TryTake(b, timeoutMs) Then Return b
            Return -1
        End Function

        ''' <summary>Drops what was received and not yet taken.</summary>
        Public Sub DiscardInput()
            Dim b As Byte
            While m_queue.TryTake(b)
            End While
        End Sub

        Public Sub Send(ByVal data As Byte())
            SyncLock m_writeLock
                m_out.Write(data, 0, data.Length)
                m_out.Flush()
            End SyncLock
        End Sub

    End Class

End Namespace
