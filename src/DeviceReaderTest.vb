' Exercises a DeviceCommunicator against breathing devices attached by serial or FTDI interfaces,
' as an NUnit fixture compiled only in DEBUG builds. Before every test, setUp configures logging,
' builds a fresh communicator and opens the first enumerated interface, or the one chosen by
' environment variable. After every test, tearDown closes and disposes that communicator, so no
' connection state carries between tests. Identification tests send an identify command and map
' the returned name to an accepted device, while read and write tests check result codes and
' payload sizes. The tests whose names end in "Regulary" poll through a Threading.Timer for ten
' seconds and report to the console or the log.
#If DEBUG Then
Imports ObdeRa.devicecom
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports de.quateno.Util

Imports NUnit.Framework
Imports System.Text
Imports log4net
Imports System.IO.Ports
Imports System.IO
Imports log4net.Config
Imports System.Reflection
Imports System.Threading

<TestFixture()> _
Public Class DeviceReaderTest

#Region " members "

    ''' <summary>
    ''' Shared by every test; setUp replaces it before each test and tearDown releases it
    ''' afterwards.
    ''' </summary>
    Dim m_deviceReader As DeviceCommunicator
    ''' <summary>
    ''' Logger named after this class, obtained in setUp only after log4net has been configured.
    ''' </summary>
    Dim log As ILog
    ''' <summary>
    ''' A 165-byte CPAP parameter block written by writeCpapParameter; its length equals the payload
    ''' size that readCpapParameter asserts for a parameter read.
    ''' </summary>
    Dim m_paraSend() As Byte = New Byte() {&HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, _
                                         &HFF, &H1, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, _
                                         &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, _
                                         &HFF, &H58, &H2, &H90, &H1, &HF4, &H1, &HE8, _
                                         &H3, &HBC, &H2, &H90, &H1, &HFF, &HFF, &HFF, _
                                         &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, _
                                         &H7F, &HFF, &HFF, &HFF, &H7F, &HFF, &HFF, &HFF, _
                                         &H7F, &HFF, &HFF, &HFF, &H7F, &HFF, &HFF, &HFF, _
                                         &H7F, &HFF, &HFF, &HFF, &H7F, &HFF, &HFF, &HFF, _
                                         &H7F, &HFF, &HFF, &HFF, &H7F, &HFF, &HFF, &HFF, _
                                         &H7F, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, _
                                         &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, _
                                         &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, _
                                         &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, _
                                         &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, _
                                         &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, _
                                         &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, _
                                         &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, &HFF, _
                                         &HFF, &HFF, &HFF, &HFF, &H7F, &HFF, &HFF, &HFF, _
                                         &H7F, &HFF, &HFF, &HFF, &H7F, &HFF, &HFF, &H20, _
                                         &H3, &H90, &H1, &HFF, &HFF}

#End Region

#Region " public methods "

    <SetUp()> _
    Public Sub setUp()
        Dim fileInfo As New FileInfo("trendset.exe.config")
        ' ConfigureAndWatch reloads the log4net settings whenever the file changes; the relative
        ' path is resolved against the process working directory.
        XmlConfigurator.ConfigureAndWatch(fileInfo)
        log = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)
        Console.WriteLine("setup communication test")
        m_deviceReader = New DeviceCommunicator
        ' Opens a port only when at least one interface is enumerated; otherwise the communicator
        ' stays unopened for the test.
        initializeDeviceReader()
    End Sub

    Private Sub initializeDeviceReader()
        Dim devices As IList = CommFactory.getComInterfaceList(False)
        If devices.Count > 0 Then
            Dim baudrate As Integer
            ' Defaults to the first enumerated interface.
            Dim peri As CommDeviceInfo = DirectCast(devices(0), CommDeviceInfo)
            ' A device under test on another port is named by the environment variable
            ' OBDERA_DEVICE_PORT (e.g. /dev/ttyUSB9, where the stand-in device is attached).
            For Each cdi As CommDeviceInfo In devices
                ' If the variable is unset, GetEnvironmentVariable returns Nothing and
                ' String.Equals yields False, so devices(0) stays selected; if several entries
                ' match, the last one wins.
                If cdi.Serial.Equals(Environment.GetEnvironmentVariable("OBDERA_DEVICE_PORT")) Then peri = cdi
            Next
            ' The port is opened with 8 data bits, no parity and one stop bit, at the baud rate
            ' the factory returns for the interface type.
            baudrate = CommFactory.getCorrectBaudrate(peri.Type, True)
            m_deviceReader.Open(peri, _
                               baudrate, _
                               CommBits.BITS_8, _
                               Parity.None, _
                               StopBits.One, _
                               CommUnit.P1)
        End If
    End Sub

    <TearDown()> _
    Public Sub tearDown()
        Console.WriteLine("tear down test")
        ' Also runs when setUp found no interface, so close and Dispose are called on a
        ' communicator that was never opened.
        m_deviceReader.close()
        m_deviceReader.Dispose()
    End Sub

    <Test()> _
    Public Sub rawRs232Test()
        ' Bypasses DeviceCommunicator and talks to COM1 directly at 9600 baud, 8N1; the Using
        ' block closes the port even if ReadByte throws.
        Using thePort As New SerialPort("COM1", _
                                      9600, _
                                      Parity.None, _
                                      8, _
                                      StopBits.One)
        ' If no reply arrives within 1000 ms, ReadByte throws a TimeoutException and the test
        ' fails.
        thePort.ReadTimeout = 1000
        thePort.Open()
        If thePort.IsOpen Then
            ' ReadByte blocks until one byte arrives or ReadTimeout elapses.
            thePort.Write("?")
            'check answer from device

            Dim b As Byte = CByte(thePort.ReadByte)
        End If
        End Using
    End Sub

    ''' <summary>
    ''' tests that device can recognized
    ''' </summary>
    <Test()> _
    Public Sub identifyCpapRci()
        Dim cpap As BreathDevice = Nothing

        '1. get device from PDB
        cpap = identifyDevice(RCIcommand.PDB_IDENTIFY.CmdValue)
        ' identifyDevice returns Nothing for every kind of failure, so this assert is the only
        ' point where a bad response fails the test.
        Assert.IsTrue(cpap IsNot Nothing, "expected a concrete device")

        '2. close open port
        m_deviceReader.close()

        'try to open each possible port and try to find the device
        Dim peri As CommDeviceInfo
        Dim cmdResult As Integer
        Dim devices As IList = CommFactory.getComInterfaceList(False)
        If devices.Count > 0 Then
            peri = DirectCast(devices(0), CommDeviceInfo)
            If (peri.Type = CommFactory.CommType.USB_FTDI) Then
                Assert.IsTrue(peri.Serial.Length > 0, "expected serial number of ftdi chip")
            End If

            For Each cdi As CommDeviceInfo In devices
                ' Only an RS232 entry whose Serial is exactly "COM13" is opened; if there is none,
                ' the loop ends with nothing checked beyond identification and the FTDI serial.
                If (cdi.Type = CommFactory.CommType.RS232) And (cdi.Serial.Equals("COM13")) Then
                    cmdResult = CommFactory.getCorrectBaudrate(cdi.Type, True)
                    m_deviceReader.Open(cdi, _
                                       cmdResult, _
                                       CommBits.BITS_8, _
                                       Parity.None, _
                                       StopBits.One, _
                                       CommUnit.P1)
                    Assert.IsTrue(m_deviceReader.IsOpen, "expected to open port COM13")
                    m_deviceReader.close()
                    Assert.IsFalse(m_deviceReader.IsOpen, "port COM13 should be closed")

                    ' Enumerates again after closing COM13 and checks that the first entry still
                    ' reports an FTDI serial.
                    devices = CommFactory.getComInterfaceList(False)
                    peri = DirectCast(devices(0), CommDeviceInfo)
                    If (peri.Type = CommFactory.CommType.USB_FTDI) Then
                        Assert.IsTrue(peri.Serial.Length > 0, "expected serial number of ftdi chip")
                    End If
                    ' Stops after the first COM13 match.
                    Return
                End If
            Next
        End If
    End Sub

    <Test()> _
    Public Sub identifyCpapCi()
        ' Overrides the baud rate chosen in setUp before the single-byte probe is sent.
        m_deviceReader.BaudrateOfOpenPort = 9600
        If m_deviceReader.write("?") Then
            If m_deviceReader.Read(1) Then
                ' Either of two reply bytes is reported as a Calypso; any other byte only skips
                ' the message, and the parameter request still follows.
                If m_deviceReader.ReceivedBuffer(0).Equals(&H59) Or m_deviceReader.ReceivedBuffer(0).Equals(&H4C) Then
                    Console.WriteLine("connected device is Calypso")
                End If
                ' One-second pauses separate the probe, the request and the read, giving the
                ' device time to answer; Read(96) then expects 96 bytes.
                Thread.Sleep(1000)
                If m_deviceReader.write("a") Then
                    Thread.Sleep(1000)
                    If Not m_deviceReader.Read(96) Then
                        Console.WriteLine("couldn't read all ci parameter")
                    End If
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Decodes the identify reply by position: bytes 0 to 28 are name text, bytes 29 to 31 a
    ''' three-byte number scaled by 1/1000 as the software version, and bytes 32 to 63 serial text.
    ''' </summary>
    Private Function identifyDevice(ByVal cmd As Byte) As BreathDevice
        Dim retVal As BreathDevice = Nothing
        ' Any exception raised while reading or decoding leaves the result as Nothing, so callers
        ' see a transport error the same way as an unknown device.
        Try
            If m_deviceReader.ReadDataFirstSEQ(cmd) Then
                ' Replies that are empty or longer than 64 bytes are not decoded and yield
                ' Nothing.
                If (m_deviceReader.Data.Length > 0) And (m_deviceReader.Data.Length < 65) Then
                    Dim name As String = ByteTools.getString(m_deviceReader.Data, 0, 29, False)
                    ' Example: a decoded value of 2150 gives version 2.15.
                    Dim softwareVersion As Single = Convert.ToSingle(ByteTools.decodeByte(m_deviceReader.Data, 29, 3, True) / 1000.0)
                    Dim serialText As String = ByteTools.getString(m_deviceReader.Data, 32, 32, False)

                    'look device is a known device
                    retVal = AcceptedDevices.getAcceptedDevice(name)
                    ' An unknown name yields Nothing, and then the serial and version are not
                    ' applied.
                    If retVal IsNot Nothing Then
                        retVal.SerialNumber = New SerialNumber(serialText)
                        retVal.SoftwareVersion = softwareVersion
                        log.DebugFormat("found device: {0}", retVal.ToString)
                    End If
                End If
            End If
        Catch ex As Exception
            'nothing to do here
        End Try
        Return retVal
    End Function

    ''' <summary>
    ''' for demonstration:
    ''' identify a cpap device by its description byte array 2x64 bytes
    ''' - Device reader deliver complete cpap datas of 128 bytes
    ''' - in idea are byte array of each component seperated, but now the longterm solution
    ''' </summary>
    <Test()> _
    Public Sub identifyCurrentDevice()
        ' New Byte(3) allocates indices 0 to 3, exactly the four identify commands, which are
        ' tried in this order.
        Dim cmds As Byte() = New Byte(3) {RCIcommand.PDB_IDENTIFY.CmdValue, _
                                          RCIcommand.AIB_IDENTIFY.CmdValue, _
                                          RCIcommand.REMOTE_IDENTIFY.CmdValue, _
                                          RCIcommand.DEVICE_IDENTITY.CmdValue}

        Dim curDevice As BreathDevice = Nothing
        ' Stops at the first command that yields an accepted device; the remaining commands are
        ' not sent.
        For Each b As Byte In cmds
            curDevice = identifyDevice(b)
            If curDevice IsNot Nothing Then
                Exit For
            End If
        Next
        Assert.IsTrue(curDevice IsNot Nothing, "expected a concrete device")
    End Sub

    <Test()> _
    Public Sub writeCpapParameter()
        writeParameter(m_paraSend)
    End Sub

    Private Sub writeParameter(ByVal data As Byte())
        Dim cmdResult As Integer
        Try
            Dim pin As Byte() = New Byte(2) {&H3D, &H34, &H34}
            ' The three-byte PIN goes along with the parameter block; WriteData returns 0 on
            ' success, and any other value is reported as the error code.
            cmdResult = m_deviceReader.WriteData(RCIcommand.PARAMETER_WRITE_CPAP.CmdValue, data, pin)
            Assert.IsTrue(cmdResult = 0, "expected correct parameter writing, error code: " + cmdResult.ToString)
        Catch ex As Exception
            Console.WriteLine("error while write data: " + ex.Message + ", stacktrace: " + ex.StackTrace)
            ' Throw without an argument rethrows the original exception with its stack, so NUnit
            ' still records the failure after the console output.
            Throw
        End Try
    End Sub

    <Test()> _
    Public Sub readComplianceData()
        Try
            Dim simpleCount As Byte
            ' Worked numbers: 131071 - 122880 + 1 = 8192 bytes are expected, and 122880 \ 64 =
            ' 1920 is passed to ReadMemoryData, the start address counted in 64-byte units.
            Dim startAddress As Integer = 122880
            Dim endAddress As Integer = 131071
            Dim length As Integer
            length = endAddress - startAddress + 1
            simpleCount = 64
            Dim seqs As Integer
            seqs = startAddress \ 64

            Dim cmdResult As Integer
            cmdResult = m_deviceReader.ReadMemoryData(seqs)
            Assert.IsTrue(cmdResult = 0, "expected correct compliance reading, error code: " + cmdResult.ToString)
            Assert.IsTrue(m_deviceReader.Data.Length = length, "expected read compliance size of " + length.ToString)
        Catch ex As Exception
            Console.WriteLine("error while read therapy data: " + ex.Message + ", stacktrace: " + ex.StackTrace)
            Throw
        End Try
    End Sub

    <Test()> _
    Public Sub readCpapParameter()
        Try
            Dim cmdResult As Integer
            cmdResult = m_deviceReader.ReadData(RCIcommand.PARAMETER_READ_CPAP.CmdValue, RCISubCommand.EMPTY_COMMAND)
            Assert.IsTrue(cmdResult = 0, "expected 0 for correct parameter reading, error code: " + cmdResult.ToString)
            ' 165 bytes, the same length as m_paraSend.
            Assert.IsTrue(m_deviceReader.Data.Length = 165, "expected 165 bytes of parameter read")
        Catch ex As Exception
            Console.WriteLine("error while read parameter: " + ex.Message + ", stacktrace: " + ex.StackTrace)
            Throw
        End Try
    End Sub

    <Test()> _
    Public Sub readTherapyMemory()
        Dim cmdResult As Integer
        Try
            cmdResult = m_deviceReader.ReadData(RCIcommand.THERAPY_READ.CmdValue, RCISubCommand.EMPTY_COMMAND)
            Assert.IsTrue(cmdResult = 0, "expected 0 for reading therapy data correct")
            ' Only the status code is asserted; the returned length is just printed.
            Console.WriteLine("size of compliance/therapy memory: " + m_deviceReader.Data.Length.ToString)
        Catch ex As Exception
            Console.WriteLine("error while read therapy : " + ex.Message + ", stacktrace: " + ex.StackTrace)
            Throw
        End Try
    End Sub

    <Test()> _
    Public Sub readPatientData()
        Try
            Dim cmdResult As Integer
            cmdResult = m_deviceReader.ReadData(RCIcommand.PATIENT_READ.CmdValue, RCISubCommand.EMPTY_COMMAND)
            Assert.IsTrue(cmdResult = 0, "expected 0 for reading therapy data correct")
        Catch ex As Exception
            Console.WriteLine("error while read patient data: " + ex.Message + ", stacktrace: " + ex.StackTrace)
            Throw
        End Try
    End Sub

    <Test()> _
    Public Sub getAllRCIParameterRegulary()
        Try
            ' The timer fires at once (due time 0) and then every 1000 ms on thread-pool threads,
            ' about ten to eleven calls during the 10 s sleep; an assertion thrown inside a
            ' callback cannot fail this test.
            Dim t As New Threading.Timer(AddressOf getAllRCIParameter, Nothing, 0, 1000)

            'wait and let the timer running
            Thread.Sleep(10000)
            ' Dispose stops further callbacks, but a callback already running may still finish
            ' after this line.
            t.Dispose()
            Console.WriteLine("disposed timer")
        Catch ex As Exception
            Console.WriteLine("error while get all ci parameter: " + ex.Message + ", stacktrace: " + ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Matches the TimerCallback signature, so AddressOf resolves to this overload rather than to
    ''' the parameterless function; failures are caught and printed on the pool thread.
    ''' </summary>
    Private Sub getAllRCIParameter(ByVal state As Object)
        Try
            getAllRCIParameter()
        Catch ex As Exception
            Console.WriteLine("error while get all rci parameter: " + ex.Message + ", stacktrace: " + ex.StackTrace)
        End Try
    End Sub

    Private Function getAllRCIParameter() As Byte()
        ' Asserts a non-null result, then logs its length; used by the timer wrapper above.
        Dim ciParameter As Byte() = m_deviceReader.getAllParameterRCI
        Assert.IsTrue(ciParameter IsNot Nothing, "expected rci parameter")
        log.DebugFormat(ciParameter.Length.ToString + " rci parameter received")

        Return ciParameter
    End Function

    <Test()> _
    Public Sub getCIPressureRegulary()
        Try
            ' Polls every 500 ms for 10 s, about twenty calls.
            Dim t As New Threading.Timer(AddressOf getCIPressure, Nothing, 0, 500)

            'wait and let the timer running
            Thread.Sleep(10000)
            t.Dispose()
            Console.WriteLine("disposed timer")
        Catch ex As Exception
            Console.WriteLine("error while get all ci parameter: " + ex.Message + ", stacktrace: " + ex.StackTrace)
        End Try
    End Sub

    Private Sub getCIPressure(ByVal state As Object)
        Try
        Dim curPressure As CI_CPAP_BIPAPMainParameters
        ' True when the current device is one of two accepted models; if DeviceModel has no
        ' current device, the .ID access throws NullReferenceException, which the Catch below
        ' prints.
        Dim isSBase As Boolean = DeviceModel.getInstance.CurrentDevice.ID.Equals(AcceptedDevices.CALYPSO.ID) Or _
                            DeviceModel.getInstance.CurrentDevice.ID.Equals(AcceptedDevices.TRENDLIFE.ID)
        curPressure = m_deviceReader.getMainParametersCI(isSBase)

        Assert.IsTrue(curPressure IsNot Nothing, "expected ci parameter")
        Dim sb As New StringBuilder
        ' Each raw byte is printed as two lowercase hex digits; for example, 10 becomes " 0a".
        For Each b As Byte In curPressure.RawReadingData
            sb.Append(" " + b.ToString("x2"))
        Next
        Console.WriteLine("rci realtime data are: " + sb.ToString)
        Catch ex As Exception
            Console.WriteLine("error while get ci pressure: " + ex.Message + ", stacktrace: " + ex.StackTrace)
        End Try
    End Sub

    <Test()> _
    Public Sub getAllCIParameterRegulary()
        Try
            ' Polls every 2000 ms, about five or six calls in 10 s.
            Dim t As New Threading.Timer(AddressOf getAllCIParameter, Nothing, 0, 2000)

            'wait and let the timer running
            Thread.Sleep(10000)
            t.Dispose()
            Console.WriteLine("disposed timer")
        Catch ex As Exception
            Console.WriteLine("error while get all ci parameter: " + ex.Message + ", stacktrace: " + ex.StackTrace)
        End Try
    End Sub

    Private Sub getAllCIParameter(ByVal state As Object)
        Try
        Dim ciParameter As Byte() = m_deviceReader.getAllParameterCI
        Assert.IsTrue(ciParameter IsNot Nothing, "expected ci parameter")
        Console.WriteLine(ciParameter.Length.ToString + " ci parameter received")
        Catch ex As Exception
            Console.WriteLine("error while get all ci parameter: " + ex.Message + ", stacktrace: " + ex.StackTrace)
        End Try
    End Sub

    <Test()> _
    Public Sub getRealTimeDataRegularyRCI()
        Try
            ' ab(0) declares a one-element array, so Data holds a single zero byte before polling
            ' starts.
            Dim ab(0) As Byte
            m_deviceReader.Data = ab
            Dim t As New Threading.Timer(AddressOf realtimeReaderRCI, Nothing, 0, 500)

            'wait and let the timer running
            Thread.Sleep(10000)
            t.Dispose()
            Console.WriteLine("disposed timer")
        Catch ex As Exception
            Console.WriteLine("error while get realtime data: " + ex.Message + ", stacktrace: " + ex.StackTrace)
        End Try
    End Sub

    Private Sub realtimeReaderRCI(ByVal state As Object)
        Dim realTimeData As Byte() = m_deviceReader.getRealtimeData
        ' A Nothing result is printed as a missing reply and is not raised.
        If realTimeData IsNot Nothing Then
            Dim sb As New StringBuilder
            For Each b As Byte In realTimeData
                sb.Append(" " + b.ToString("x2"))
            Next

            Console.WriteLine("rci realtime data are: " + sb.ToString)
        Else
            Console.WriteLine("don't get rci realtime data")
        End If
    End Sub

    ''' <summary>
    ''' erst einmal ftdi gerät finden
    ''' </summary>
    <Test()> _
    Public Sub manualUpdateForPdb()
        Dim myUpdater As New Updater
        Dim curDevice As BreathDevice = Nothing
        Dim myFTDI As New FTDI()
        Dim loopCount As Integer = 0
        ' loopCount runs from 0 through 200, so up to 201 enumeration attempts are made with 50 ms
        ' pauses, about 10 s of sleeping plus the time each attempt takes.
        While (loopCount <= 200)
            Dim devices As IList = myFTDI.listDevices
            If devices.Count > 0 Then
                ' Each pass tries only the first FTDI device listed.
                Dim peri As CommDeviceInfo = DirectCast(devices(0), CommDeviceInfo)
                If myUpdater.openPortForUpdate(peri) Then
                    curDevice = myUpdater.identifyDeviceOnConcreteComPort(True, RCIcommand.PDB_IDENTIFY.CmdValue)
                    If (curDevice IsNot Nothing) Then
                        Exit While
                    End If
                End If
            End If
            Thread.Sleep(50)
            loopCount += 1
        End While

        ' The outcome is reported only through Debug.Print; this test asserts nothing.
        If curDevice IsNot Nothing Then
            Debug.Print("found device for update: " + curDevice.ToString)
        Else
            Debug.Print("found no device for update")
        End If
    End Sub

    ''' <summary>
    ''' Has the sender and event-args shape of an event handler for debug data; writes each event to
    ''' both the console and the log4net logger.
    ''' </summary>
    Private Sub OnDebugDataReceived(ByVal sender As Object, _
                                ByVal aDebugDataEvent As DebugDataEvent)
        Console.WriteLine("received debug data: " + aDebugDataEvent.ToString)
        log.DebugFormat("received debug data: {0}", aDebugDataEvent)
    End Sub

#End Region

End Class

#End If
