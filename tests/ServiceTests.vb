
''' <summary>
''' The service tests against the stand-in device (stubs/device, vett2): end
''' check, motor voltage calibration and drift (ADU) test of a VECTORETIAUTO, then overpressure
''' calibration and sensor test of the same stand-in as a POINT2AUTOCPAP, the end check of an
''' AUTOTREND (stand-in autotrend), last times and counters of a MONOLEVEL (stand-in monolevel on a
''' port of its own). FrmMain is started as
''' the program starts it (ProgramHarness), logged in at service level 2 (1 for the POINT2) and
''' connected through its own manual search; each test opens its form from the times and counters
''' view (the dialog's default options: the end check also deletes the memory and restores the
''' factory settings). The mistakes
''' leave the stand-in's air outlet open (air_outlet=open in its device.ini), type a wrong serial
''' number or pull the cable.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA), NonParallelizable>
Public Class ServiceTests

    Private Const PORT As String = "/dev/ttyUSB62"
    Private Shared ReadOnly workDir As String = Path.Combine(Path.GetTempPath(), "obdera-servicetests")
    Private Shared frm As FrmMain
    Private Shared stateDir As String

    <OneTimeSetUp>
    Public Sub StartProgramAndDevice()
        stateDir = StartStandIn("vett2", PORT, workDir)
        frm = StartProgram()
        Login(frm, 2)
        Reconnect(Nothing)
        Assert.That(TypeOf prDeviceHandle Is VetT2, [Is].True)
    End Sub

    <OneTimeTearDown>
    Public Sub StopProgramAndDevice()
        If frm IsNot Nothing Then frm.MnuLogout.PerformClick()
        StopProgram(frm)
        StandInCommand("--stop", PORT, workDir)
    End Sub

    ''' <summary>The stand-in (device) started afresh with options, the program connected to it.</summary>
    Private Shared Sub Reconnect(ByVal options As String, Optional ByVal device As String = "vett2", Optional ByVal port As String = PORT)
        If options IsNot Nothing Then stateDir = StartStandIn(device, port, workDir, options)
        ConnectManually(frm, port)
        ' The memory read that follows the connection is cancelled as the user may, and has
        ' ended; the connection check has read the device's state (blower on or off).
        frm.LoadingCanceledByUser = True
        Dim join As New Threading.Thread(AddressOf frm.m_DeviceSearcher.joinWithAllSearchingThreads)
        join.Start()
        Wait(60000, Function() Not join.IsAlive)
        frm.LoadingCanceledByUser = False
        Wait(15000, Function() devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.Data IsNot Nothing)
    End Sub

    ''' <summary>The times and counters view, laid out for the device and level.</summary>
    Private Shared Function Times() As FrmTimesCounters
        frm.MnuTimes.PerformClick()
        Assert.That(prFrmTimesCounters.Visible, [Is].True)
        Return prFrmTimesCounters
    End Function

    ''' <summary>Work for WithDialog: act runs once, on the first tick that finds the dialog.</summary>
    Private Shared Function Once(Of T As Form)(ByVal act As Action(Of T)) As Func(Of T, Boolean)
        Dim done As Boolean = False
        Return Function(dialog)
                   If Not done Then
                       done = True
                       act(dialog)
                   End If
                   Return True
               End Function
    End Function

    Private Shared Function Service() As String
        Dim file As String = Path.Combine(stateDir, "service.txt")
        Return If(IO.File.Exists(file), IO.File.ReadAllText(file), "")
    End Function

    Private Shared Function Parameters() As Byte()
        Return File.ReadAllBytes(Path.Combine(stateDir, "parameters.bin"))
    End Function

    ''' <summary>The parameter block without the clock (bytes 1..7, set at each read).</summary>
    Private Shared Function Settings() As Byte()
        Return Parameters().Skip(8).ToArray()
    End Function

    ''' <summary>Opens or closes the stand-in's air outlet (device.ini, read at each test start).</summary>
    Private Shared Sub AirOutlet(ByVal state As String)
        File.AppendAllText(Path.Combine(stateDir, "device.ini"), "air_outlet=" & state & vbLf)
    End Sub

    Private Shared Function EndCheck(ByVal serial As String) As FrmEndcheck
        Dim t As FrmTimesCounters = Times()
        Assert.That(t.BtnEndcheck.Visible, [Is].True)
        Return WithDialog(Of FrmEndcheck)(AddressOf t.BtnEndcheck.PerformClick,
            Once(Of FrmEndcheck)(
                Sub(dialog)
                    dialog.ChkSerial.Checked = True
                    dialog.TxtSerial1.Text = serial
                    dialog.ChkCounter.Checked = True
                    dialog.BtnSend.PerformClick()
                End Sub))
    End Function

    ''' <summary>
    ''' The standby cycle of the times and counters view, changed and set back to the device's
    ''' value, shows as unchanged again.
    ''' </summary>
    <Test, Order(0)>
    Public Sub Times_StandbyCycleSetBackShowsUnchanged()
        Dim t As FrmTimesCounters = Times()
        Dim stored As Integer = t.CboIStandbyD.SelectedIndex
        t.CboIStandbyD.SelectedIndex = If(stored = 0, 1, 0)
        t.CboIStandbyD.SelectedIndex = stored
        Assert.That(t.CboIStandbyD.ForeColor, [Is].EqualTo(Color.Black))
    End Sub

    ''' <summary>
    ''' A blower time replaced by text that is no number (a lone comma) leaves nothing to send.
    ''' </summary>
    <Test, Order(0)>
    Public Sub Times_BlowerTimeThatIsNoNumberLeavesNothingToSend()
        Dim t As FrmTimesCounters = Times()
        t.TxtIBlowerR.Text = "5"
        t.TxtIBlowerR.Text = ","
        Assert.That(Device.DevicePara(ParaNames.BlowerRealTime).Changed, [Is].EqualTo(0))
    End Sub

    <Test, Order(1)>
    Public Sub EndCheck_WritesSerialNumberAndZeroesCountersInTheDevice()
        Dim memory As Byte() = File.ReadAllBytes(Path.Combine(stateDir, "memory.bin"))
        ClearMessages()
        Dim dialog As FrmEndcheck = EndCheck("A12B3456")
        Assert.That(AllMessages(), [Is].Empty)
        Assert.That(File.ReadAllBytes(Path.Combine(stateDir, "memory.bin")), [Is].Not.EqualTo(memory), "the device's memory deleted")
        Dim block As Byte() = Parameters()
        Assert.That(Text.Encoding.ASCII.GetString(block, 113, 32).Trim(), [Is].EqualTo("A12B3456"), "the device's serial number")
        Assert.That(BitConverter.ToInt32(block, 53), [Is].EqualTo(0), "the device's therapy time")
        Assert.That(BitConverter.ToInt32(block, 57), [Is].EqualTo(0), "the device's filter time")
        ' The program shows what the device gives back.
        Assert.That(dialog.TxtSerial1.Text, [Is].EqualTo("A12B3456"))
        Assert.That(prFrmTimesCounters.TxtSN.Text, [Is].EqualTo("A12B3456"))
    End Sub

    <Test, Order(2)>
    Public Sub EndCheck_CloseButtonEndsTheDialogAndTheMainWindowGoesOn()
        ' Closed without sending, opened again, sent and closed; then the views are switched.
        For Each send As Boolean In New Boolean() {False, True}
            Dim t As FrmTimesCounters = Times()
            ClearMessages()
            WithDialog(Of FrmEndcheck)(AddressOf t.BtnEndcheck.PerformClick,
                Once(Of FrmEndcheck)(
                    Sub(d)
                        If send Then d.BtnSend.PerformClick()
                        d.BtnClose.PerformClick()
                    End Sub))
            Assert.That(AllMessages(), [Is].Empty)
        Next
        frm.MnuPatient.PerformClick()
        Assert.That(prFrmPatient.Visible, [Is].True, "the main window switches views")
        Assert.That(Times().TxtSN.Text, [Is].EqualTo(Text.Encoding.ASCII.GetString(Parameters(), 113, 32).Trim()))
    End Sub

    ''' <summary>Whether control lies whole within the client areas of its parents, up to its form.</summary>
    Private Shared Function InView(ByVal control As Control) As Boolean
        Dim area As Rectangle = control.RectangleToScreen(control.ClientRectangle)
        Dim parent As Control = control.Parent
        While parent IsNot Nothing
            If Not parent.RectangleToScreen(parent.ClientRectangle).Contains(area) Then Return False
            parent = parent.Parent
        End While
        Return Not area.IsEmpty
    End Function

    <Test, Order(3)>
    Public Sub Calibration_DialogShowsItsControls()
        Dim t As FrmTimesCounters = Times()
        Dim hidden As New List(Of String)
        WithDialog(Of FrmCalibration)(AddressOf t.BtnCalibration.PerformClick,
            Once(Of FrmCalibration)(
                Sub(d)
                    For Each c As Control In New Control() {d.LblPressure, d.CboPressure, d.LblMotorValue, d.LblCalibration,
                                                            d.BtnCalibrationStart, d.LblCalibrationActualValue, d.LblCalibrationDemandValue}
                        If Not InView(c) Then hidden.Add(c.Name & " (dialog " & d.Size.ToString() & ")")
                    Next
                End Sub))
        Assert.That(hidden, [Is].Empty, "controls out of view")
    End Sub

    <Test, Order(2)>
    Public Sub Calibration_MotorValueIsAcceptedAndTheParametersComeBack()
        Dim before As Byte() = Settings()
        Dim t As FrmTimesCounters = Times()
        ClearMessages()
        Dim motor As String = ""
        Dim dialog As FrmCalibration = WithDialog(Of FrmCalibration)(AddressOf t.BtnCalibration.PerformClick,
            Function(d)
                ' A pressure chosen: the device's motor value streams in; Start ends the stream
                ' and calibrates.
                If d.CboPressure.SelectedIndex < 0 Then d.CboPressure.SelectedItem = 10
                If motor = "" AndAlso d.LblMotorValue.Text <> "0.00" Then
                    motor = d.LblMotorValue.Text
                    d.BtnCalibrationStart.PerformClick()
                End If
                Return d.LblCalibrationState.Text = frm.ADULng(23)
            End Function, 40000)
        Assert.That(AllMessages(), Does.Contain(frm.IniLng(91)), "the flow resistor instruction")
        Assert.That(CInt(motor), [Is].InRange(3150, 3250), "motor value streamed at 10 hPa")
        Assert.That(dialog.LblCalibrationState.Text, [Is].EqualTo(frm.ADULng(23)))
        Assert.That(dialog.LblCalibrationDemandValue.Text, [Is].EqualTo("2400"))
        Assert.That(Service(), Does.Contain("motor_calibration=2400"))
        Assert.That(Settings(), [Is].EqualTo(before), "the device's parameters set back")
    End Sub

    <Test, Order(3)>
    Public Sub Adu_MeasuredPressuresFollowTheSetOnesAndTheParametersComeBack()
        Dim before As Byte() = Settings()
        Dim t As FrmTimesCounters = Times()
        Dim readings As New List(Of Single())
        ' The third reading is the last: the form's Cancel, as the test runs.
        Dim handler As ValueMeasuring.CalibrationAndTests.PressureValueDeterminedEventHandler =
            Sub(measured, demand)
                readings.Add(New Single() {measured, demand})
                If readings.Count = 3 Then Application.OpenForms.OfType(Of FrmADU)().First().BtnClose.PerformClick()
            End Sub
        AddHandler ValueMeasuring.CalibrationAndTests.PressureValueDetermined, handler
        ClearMessages()
        Try
            Dim dialog As FrmADU = WithDialog(Of FrmADU)(Sub() ClickHidden(t.BtnADU), Once(Of FrmADU)(AddressOf PressStart), 50000)
            Assert.That(dialog.LblDrift.Text, Does.Contain(" hPa"))
        Finally
            RemoveHandler ValueMeasuring.CalibrationAndTests.PressureValueDetermined, handler
        End Try
        Assert.That(AllMessages(), [Is].Empty)
        Assert.That(readings.Count, [Is].EqualTo(3), "cancelled after the third step")
        For Each reading As Single() In readings
            Assert.That(reading(0), [Is].EqualTo(reading(1)).Within(0.2), "the device's mask pressure")
        Next
        Assert.That(readings(1)(1) - readings(0)(1), [Is].EqualTo(0.5))
        Assert.That(Settings(), [Is].EqualTo(before), "the device's parameters set back")
    End Sub

    ''' <summary>No family's layout shows BtnADU: its Click is raised as the button's own would be.</summary>
    Private Shared Sub ClickHidden(ByVal button As Button)
        GetType(Button).GetMethod("OnClick", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(button, New Object() {EventArgs.Empty})
    End Sub

    Private Shared Sub PressStart(ByVal dialog As FrmADU)
        dialog.BtnStart.PerformClick()
    End Sub

    <Test, Order(5)>
    Public Sub Overpressure_CalibrationRunsToReadyInTheDevice()
        ' Level 1 (level 2 lays out rows of the times view that this family lacks).
        Login(frm, 1)
        Reconnect("--set id=POINT2AUTOCPAP")
        Assert.That(TypeOf prDeviceHandle Is Point2AutoCPAP, [Is].True)
        Dim t As FrmTimesCounters = Times()
        ClearMessages()
        Dim dialog As FrmOverpressure = WithDialog(Of FrmOverpressure)(AddressOf t.BtnCalibration.PerformClick,
            Once(Of FrmOverpressure)(Sub(d) d.BtnStart.PerformClick()), 40000)
        Assert.That(AllMessages(), [Is].Empty)
        Assert.That(dialog.TextBoxResults.Text, [Is].EqualTo(frm.ADULng(33)))
        Assert.That(Service(), Does.Contain("overpressure_result=1").And.Contains("overpressure_state=6"))
    End Sub

    <Test, Order(6)>
    Public Sub SensorTest_MicrophoneAndBarometerSucceed()
        Dim t As FrmTimesCounters = Times()
        ClearMessages()
        Dim dialog As FrmSensortest = WithDialog(Of FrmSensortest)(AddressOf t.BtnSensortest.PerformClick,
            Once(Of FrmSensortest)(Sub(d) d.BtnStart.PerformClick()), 40000)
        Assert.That(AllMessages(), [Is].Empty)
        Assert.That(dialog.TextBoxResults.Text, [Is].EqualTo(frm.ADULng(51)))
        Assert.That(dialog.LblMICTestResultValue.Text, [Is].EqualTo(frm.BootLng(6)))
        Assert.That(dialog.LblBaroTestResultValue.Text, [Is].EqualTo(frm.BootLng(6)))
        Assert.That(dialog.LblPressValue.Text, [Is].EqualTo("1013 hPa"), "the device's barometer")
        Assert.That(Service(), Does.Contain("mic_test=6"))
    End Sub

    <Test, Order(4)>
    Public Sub Mistakes_WrongSerialOutletLeftOpenCablePulledGiveTheProgramsMessages()
        ' End check with a wrong serial number: sent, with the program's warning.
        ClearMessages()
        EndCheck("X12")
        Assert.That(AllMessages(), Does.Contain("Incorrect serial number!"))
        Assert.That(Text.Encoding.ASCII.GetString(Parameters(), 113, 32).Trim(), [Is].EqualTo("X12"))

        ' Motor calibration with the air outlet open: the blower runs free.
        AirOutlet("open")
        Dim t As FrmTimesCounters = Times()
        ClearMessages()
        Try
            WithDialog(Of FrmCalibration)(AddressOf t.BtnCalibration.PerformClick,
                Once(Of FrmCalibration)(Sub(d) d.BtnCalibrationStart.PerformClick()), 40000)
        Finally
            AirOutlet("closed")
        End Try
        Assert.That(AllMessages(), Does.Contain(frm.IniLng(92)))
        Assert.That(Service(), Does.Not.Contain("rejected").And.Contains("motor_calibration=2400"), "the value of test 2 kept")

        ' Drift test with the cable pulled.
        StandInCommand("--unplug", PORT, workDir)
        ClearMessages()
        Try
            WithDialog(Of FrmADU)(Sub() ClickHidden(t.BtnADU), Once(Of FrmADU)(AddressOf PressStart), 40000)
        Finally
            StandInCommand("--replug", PORT, workDir)
        End Try
        Assert.That(AllMessages(), Does.Contain(frm.ADULng(15)))
    End Sub

    <Test, Order(7)>
    Public Sub Mistakes_OutletLeftOpenGivesTheProgramsFlowMessages()
        ' Overpressure and sensor test with the air outlet left open: the device sees a flow.
        AirOutlet("open")
        Dim t As FrmTimesCounters = Times()
        ClearMessages()
        Dim op As FrmOverpressure = WithDialog(Of FrmOverpressure)(AddressOf t.BtnCalibration.PerformClick,
            Once(Of FrmOverpressure)(Sub(d) d.BtnStart.PerformClick()), 40000)
        Assert.That(op.TextBoxResults.Text, [Is].EqualTo(frm.ADULng(39)))
        Assert.That(Service(), Does.Contain("overpressure_result=2").And.Contains("overpressure_state=0"))
        Dim sensor As FrmSensortest = WithDialog(Of FrmSensortest)(AddressOf t.BtnSensortest.PerformClick,
            Once(Of FrmSensortest)(Sub(d) d.BtnStart.PerformClick()), 40000)
        Assert.That(sensor.TextBoxResults.Text, [Is].EqualTo(frm.ADULng(53)))
        Assert.That(sensor.LblMICTestResultValue.Text, [Is].EqualTo(frm.BootLng(7)))
        Assert.That(Service(), Does.Contain("mic_test=7"))
    End Sub

    ''' <summary>
    ''' The end check on an AUTOTREND (AutoCPAP family) ends without an error message, the device
    ''' holding the factory values sent (the brightness, which the family never writes, is not reset).
    ''' </summary>
    <Test, Order(8)>
    Public Sub EndCheck_OnAnAutoTrendEndsWithoutErrorWithTheFactoryValues()
        Login(frm, 2)
        Reconnect("", "autotrend")
        Assert.That(TypeOf prDeviceHandle Is AutoTREND1700, [Is].True)
        ClearMessages()
        EndCheck("A12B3456")
        Assert.That(AllMessages(), [Is].Empty)
        Dim block As Byte() = Parameters()
        Assert.That(block(33) + 256 * block(34), [Is].EqualTo(CInt(Device.DevicePara(ParaNames.StartPress).Def)), "the device's start pressure")
        Assert.That(Text.Encoding.ASCII.GetString(block, 113, 32).Trim(), [Is].EqualTo("A12B3456"), "the device's serial number")
    End Sub

    ''' <summary>
    ''' Times and counters on a MONOLEVEL (CI family, a stand-in on a port of its own) at service
    ''' level 1: a changed hour, then the PC's time with the filter age and therapy time deleted,
    ''' reach the device's clock and counters without an error message.
    ''' </summary>
    <Test, Order(9)>
    Public Sub Times_OnAMonoLevelTheClockAndTheDeletedCountersReachTheDevice()
        Login(frm, 1)
        Reconnect("", "monolevel", "/dev/ttyUSB63")
        Try
            Assert.That(TypeOf prDeviceHandle Is MonoLevel, [Is].True)
            Dim t As FrmTimesCounters = Times()
            ClearMessages()
            Dim hour As Integer = t.m_TimePicker.Value.AddHours(2).Hour
            t.m_TimePicker.Focus()
            t.m_TimePicker.Value = t.m_TimePicker.Value.AddHours(2)
            Wait(3000, Function() Device.DevicePara(ParaNames.TimeHour).Changed = 1)
            t.BtnSend.PerformClick()
            Assert.That(Device.DevicePara(ParaNames.TimeHour).Value, [Is].EqualTo(hour), "the device's hour")

            t.BtnSendPCTime.PerformClick()
            t.BtnFADelete.PerformClick()
            t.BtnTherapyDelete.PerformClick()
            t.BtnSend.PerformClick()
            Assert.That(Parameters().Take(8), [Is].All.EqualTo(0), "the device's filter, blower, standby and therapy hours")
            Assert.That(Device.DevicePara(ParaNames.TimeHour).Value, [Is].EqualTo(Now.Hour), "the device's hour")
            Assert.That(t.LblFilterAgeValue.Text, [Is].EqualTo("0.0 h"))
            Assert.That(AllMessages(), [Is].Empty)
        Finally
            StandInCommand("--stop", "/dev/ttyUSB63", workDir)
        End Try
    End Sub

End Class
