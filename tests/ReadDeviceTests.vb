
''' <summary>
''' The jobs that find a device and read and show its data, against the stand-in device
''' (stubs/device): find a device, read therapy and compliance data, therapy calendar and
''' protocol, data and events with realtime monitoring, statistics, alerts and
''' parameter changes, for an AUTOTREND (RCI) and a MONOLEVEL (CI). One FrmMain is started as
''' the program starts it (ProgramHarness): its automatic search at start fills the start dialog,
''' where the stand-in's entry is chosen.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA), NonParallelizable>
Public Class ReadDeviceTests

    Private Const PORT As String = "/dev/ttyUSB56"
    Private Const CI_PORT As String = "/dev/ttyUSB57"
    Private Const VETT2_PORT As String = "/dev/ttyUSB58"
    ''' <summary>Nights of therapy the AUTOTREND holds: more than 30, for the statistic's question.</summary>
    Private Const NIGHTS As Integer = 34
    Private Shared ReadOnly workDir As String = Path.Combine(Path.GetTempPath(), "obdera-readtests")
    Private Shared frm As FrmMain

    <OneTimeSetUp>
    Public Sub StartDevicesAndProgram()
        ' The AUTOTREND with NIGHTS nights of therapy (a copy of devices/autotrend, used in place),
        ' and the MONOLEVEL as shipped.
        Dim state As String = CopyOfDevice("autotrend", Path.Combine(workDir, "autotrend-nights"))
        Dim therapy As New System.Text.StringBuilder
        For night As Integer = NIGHTS + 1 To 2 Step -1
            therapy.AppendLine(String.Format("-{0} 22:{1:00} {2} 8.{3} 3 4 1 0", night, night Mod 60, 380 + night * 3, night Mod 10))
        Next
        File.WriteAllText(Path.Combine(state, "therapy.txt"), therapy.ToString)
        StartStandIn(state, PORT, workDir, "--set serial=RT-AT-0056")
        StartStandIn("monolevel", CI_PORT, workDir)
        frm = StartProgram(True)
    End Sub

    <OneTimeTearDown>
    Public Sub StopProgramAndDevices()
        StopProgram(frm)
        StandInCommand("--stop", PORT, workDir)
        StandInCommand("--stop", CI_PORT, workDir)
        StandInCommand("--stop", VETT2_PORT, workDir)
    End Sub

    ''' <summary>The start dialog's entry for the device on aPort, Nothing while it is not listed.</summary>
    Private Shared Function DeviceEntry(ByVal dialog As FrmStart, ByVal aPort As String) As Panel
        For Each holder As Control In dialog.PnlAllFoundDevices.Controls
            Dim identity As devicedef.DeviceIdentity = TryCast(holder.Tag, devicedef.DeviceIdentity)
            If identity IsNot Nothing AndAlso identity.ComInfo.Serial = aPort Then Return DirectCast(holder.Controls(0), Panel)
        Next
        Return Nothing
    End Function

    ''' <summary>Clicks the stand-in's entry in the start dialog once the search has listed it.</summary>
    Private Shared Function ChooseDevice(ByVal dialog As FrmStart, ByVal aPort As String, ByRef listedName As String) As Boolean
        Dim entry As Panel = DeviceEntry(dialog, aPort)
        If entry Is Nothing Then Return False
        listedName = CType(entry.Parent.Tag, devicedef.DeviceIdentity).DeviceName
        GetType(FrmStart).GetMethod("OnDeviceSelectedClicked", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(dialog, New Object() {entry, EventArgs.Empty})
        Return True
    End Function

    Private Shared Function CurrentDevice() As devicedef.BreathDevice
        Return devicelog.DeviceModel.getInstance().CurrentDevice
    End Function

    <Test, Order(1)>
    Public Sub StartSearchListsTheStandInAndChoosingItReadsItsTherapyDays()
        Dim listedName As String = Nothing
        ' Shown starts the automatic search and shows the start dialog, in which the user picks
        ' the device; then the program reads it (TransferMain).
        WithDialog(Of FrmStart)(AddressOf frm.Show, Function(dialog) ChooseDevice(dialog, PORT, listedName))
        Assert.That(listedName, [Is].EqualTo("AutoTREND"), "the start dialog did not list the stand-in")
        Assert.That(CurrentDevice(), [Is].Not.Null, "no device read: " & AllMessages())
        Assert.That(CurrentDevice().SerialNumber.ToString, [Is].EqualTo("RT-AT-0056"))
        Assert.That(TypeOf prDeviceHandle Is AutoTREND1700, [Is].True)
        Assert.That(CurrentDevice().OnlineState, [Is].EqualTo(devicedef.OnlineState.ONLINE))
        Assert.That(CurrentDevice().DeviceLogs.THStherapyDaysList.Count, [Is].EqualTo(NIGHTS))
    End Sub

    <Test, Order(2)>
    Public Sub ReadMemoryReadsTheSameDaysAgain()
        Assume.That(CurrentDevice(), [Is].Not.Null)
        frm.MnuReadMemory.PerformClick()
        Wait(20000, Function() CurrentDevice() IsNot Nothing AndAlso CurrentDevice().DeviceLogs.THStherapyDaysList.Count = NIGHTS)
        Assert.That(CurrentDevice().DeviceLogs.THStherapyDaysList.Count, [Is].EqualTo(NIGHTS), AllMessages())
        ' The regular requests after the read keep the device online.
        Wait(3000)
        Assert.That(CurrentDevice().OnlineState, [Is].EqualTo(devicedef.OnlineState.ONLINE))
    End Sub

    <Test, Order(3)>
    Public Sub CalendarShowsTheDaysAndTheProtocolOpens()
        Assume.That(CurrentDevice(), [Is].Not.Null)
        frm.MnuTherapy.PerformClick()
        Assert.That(frm.m_therapyCalendarView.Visible, [Is].True)
        Dim rows As IList = CType(GetType(gui.FrmTherapyCalendar).GetField("m_complianceTherapyList", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm.m_therapyCalendarView), IList)
        Assert.That(rows.Count, [Is].GreaterThanOrEqualTo(NIGHTS))
        ' Scrolled to the last rows, then the window grows until every row fits: the rows shown
        ' stay within the list.
        Dim bar As VScrollBar = frm.m_therapyCalendarView.vscrollTherapy
        Assume.That(bar.Visible, [Is].True)
        bar.Value = bar.Maximum - bar.LargeChange + 1
        frm.Height += 2000
        Assume.That(bar.Visible, [Is].False)
        Dim shown As Func(Of String, Integer) = Function(name) CInt(GetType(gui.FrmTherapyCalendar).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm.m_therapyCalendarView))
        Assert.That(shown("m_upperDataIndex") + shown("m_lineCount"), [Is].LessThanOrEqualTo(rows.Count))
        ' The protocol is one form, opened again after it was closed; closing it frees the main window.
        WithDialog(Of gui.FrmTherapyProtocol)(AddressOf frm.m_therapyCalendarView.btnProtocol.PerformClick, Function(dialog) True)
        WithDialog(Of gui.FrmTherapyProtocol)(AddressOf frm.m_therapyCalendarView.btnProtocol.PerformClick, Function(dialog) True)
        Assert.That(frm.Enabled, [Is].True)
    End Sub

    <Test, Order(3)>
    Public Sub ComplianceOverviewButtonIsReachableAndTheOverviewHasOneRowPerSession()
        Assume.That(CurrentDevice(), [Is].Not.Null)
        ' The main window maximized to the screen (1280x1024), as a window manager does.
        frm.Bounds = Screen.PrimaryScreen.Bounds
        frm.MnuTherapy.PerformClick()
        Dim button As Button = frm.m_therapyCalendarView.btnProtocol
        ' A mouse click at the button's centre reaches the button, not a label over it.
        Dim centre As New Point(button.Left + button.Width \ 2, button.Top + button.Height \ 2)
        Assert.That(button.Parent.GetChildAtPoint(centre), [Is].SameAs(button))
        WithDialog(Of gui.FrmTherapyProtocol)(AddressOf button.PerformClick,
            Function(dialog)
                ' Its texts are loaded, and rows of the height the table expects (18 + 2) do not
                ' all fit: the scroll bar goes through the NIGHTS sessions.
                Assert.That(dialog.Text, [Is].EqualTo(button.Text))
                Assert.That(dialog.vscrollProt.Visible, [Is].True, "all rows fit the panel")
                Assert.That(dialog.vscrollProt.Maximum, [Is].EqualTo(NIGHTS - 1))
                Assert.That(dialog.vscrollProt.LargeChange * 20, [Is].LessThanOrEqualTo(dialog.pnlProtocol.Height))
                ' Scrolled to the last rows, then the dialog grows until every row fits: the rows
                ' shown stay within the list.
                dialog.vscrollProt.Value = dialog.vscrollProt.Maximum - dialog.vscrollProt.LargeChange + 1
                dialog.Height += 2000
                Assume.That(dialog.vscrollProt.Visible, [Is].False)
                Dim shown As Func(Of String, Integer) = Function(name) CInt(GetType(gui.FrmTherapyProtocol).GetField(name, BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog))
                Assert.That(shown("m_upperDataIndex") + shown("m_lineCount"), [Is].LessThanOrEqualTo(NIGHTS))
                Return True
            End Function)
    End Sub

    <Test, Order(4)>
    Public Sub DataViewStartsAndStopsRealtimeMonitoring()
        Assume.That(CurrentDevice(), [Is].Not.Null)
        frm.MnuData.PerformClick()
        Assert.That(frm.m_therapyInformationsView.Visible, [Is].True)
        Dim requester As devicecom.RegularyDataRequester = devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester
        frm.m_therapyInformationsView.btnEzm.PerformClick()
        Wait(3000)
        Assert.That(requester.IsRealtimeRunning, [Is].True, AllMessages())
        ' While realtime runs, the settings menu is locked.
        Assert.That(frm.MnuSettings.Enabled, [Is].False)
        frm.m_therapyInformationsView.btnEzm.PerformClick()
        Wait(3000, Function() Not requester.IsRealtimeRunning)
        Assert.That(requester.IsRealtimeRunning, [Is].False)
    End Sub

    <Test, Order(5)>
    Public Sub StatisticOfMoreThanThirtyDaysReadOnlineIsShownWithoutQuestionAndItsProtocolOpens()
        Assume.That(CurrentDevice(), [Is].Not.Null)
        frm.MnuTherapy.PerformClick()
        ClearMessages("Cancel")
        Try
            ' Calendar: All Days selected (NIGHTS > 30). The question about more than 30 days is
            ' asked for data of a DATAbox or an SD card only (CancelIfToMuchDaysSelected).
            frm.m_therapyCalendarView.RdBtnAll.PerformClick()
            frm.MnuStatistic.PerformClick()
            Wait(2000)
        Finally
            ClearMessages()
        End Try
        Assert.That(AllMessages(), [Is].Empty)
        Assert.That(frm.m_statisticView.Visible, [Is].True)
        WithDialog(Of FrmStatisticProtocol)(AddressOf frm.m_statisticView.btnStatistic.PerformClick, Function(dialog) True)
    End Sub

    <Test, Order(6)>
    Public Sub AlertsViewIsOfferedOnlyForSdDataOfVetT2From214()
        Assume.That(CurrentDevice(), [Is].Not.Null)
        ' An AUTOTREND read online has no alerts and parameter changes (FrmMain.EventRegistrationAndLeftPanel).
        Assert.That(frm.MnuViews.MenuItems.Contains(frm.MnuAlertsNEvents), [Is].False)
    End Sub

    ''' <summary>
    ''' A VECTORETIAUTO, whose memory the program reads in pipelined packages: the memory read is
    ''' the device's, the calendar lists its nights in date order, newest first, one row a night
    ''' (also the night of two sessions), and the statistic's recording period ends at the newest
    ''' night.
    ''' </summary>
    <Test, Order(11)>
    Public Sub VetT2CalendarListsTheNightsInDateOrderAndTheRecordingPeriodEndsAtTheLast()
        Dim state As String = StartStandIn("vett2", VETT2_PORT, workDir)
        EndSearch(frm)
        ' Whether the data read before is to be saved: No.
        ClearMessages("No")
        ConnectManually(frm, VETT2_PORT)
        Wait(60000, Function() CurrentDevice() IsNot Nothing AndAlso CurrentDevice().ID = "VECTORETIAUTO" AndAlso CurrentDevice().DeviceLogs.THStherapyDaysList.Count > 0)
        Assert.That(CurrentDevice().ID, [Is].EqualTo("VECTORETIAUTO"), AllMessages())
        Assert.That(Deklarationen.Memory, [Is].EqualTo(File.ReadAllBytes(Path.Combine(state, "memory.bin"))), "the memory read")
        frm.MnuTherapy.PerformClick()
        Dim rows As IList = CType(GetType(gui.FrmTherapyCalendar).GetField("m_complianceTherapyList", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm.m_therapyCalendarView), IList)
        Dim nights As New List(Of Date)
        For Each row As devicelog.ComplianceDay In rows
            nights.Add(row.Start.Date)
        Next
        Assert.That(nights, [Is].EqualTo(nights.Distinct().OrderByDescending(Function(night) night).ToList()))
        frm.MnuStatistic.PerformClick()
        Dim period As String = Nothing
        WithDialog(Of FrmStatisticProtocol)(AddressOf frm.m_statisticView.btnStatistic.PerformClick,
            Function(dialog)
                period = dialog.LblRecordingPeriodData.Text
                Return True
            End Function)
        StringAssert.Contains(" - " & nights(0).ToString("dd.MM.yyyy"), period)
    End Sub

    ''' <summary>
    ''' A VetT2 device whose blower cycle counter reads as an erased field (FF FF FF FF): the
    ''' parameters that follow it in the block are read as the device holds them.
    ''' </summary>
    <Test, Order(12)>
    Public Sub VetT2ErasedBlowerCycleCounterLeavesTheFollowingParametersRead()
        Dim state As String = CopyOfDevice("vett2", Path.Combine(workDir, "vett2-erased"))
        Dim parameters As String = Path.Combine(state, "parameters.txt")
        File.WriteAllText(parameters, File.ReadAllText(parameters).Replace("turbineServiceCycle=300000", "turbineServiceCycle=4294967295").Replace("filterCycle=30000", "filterCycle=33000"))
        StartStandIn(state, VETT2_PORT, workDir, "--set serial=VAT0000777")
        EndSearch(frm)
        ClearMessages("No")
        ConnectManually(frm, VETT2_PORT)
        Wait(60000, Function() CurrentDevice() IsNot Nothing AndAlso CurrentDevice().SerialNumber.ToString = "VAT0000777" AndAlso CurrentDevice().DeviceLogs.THStherapyDaysList.Count > 0)
        Assert.That(CurrentDevice().SerialNumber.ToString, [Is].EqualTo("VAT0000777"), AllMessages())
        frm.MnuReadParameters.PerformClick()
        Wait(30000, Function() CLng(Device.DevicePara(ParaNames.FilterCycle).Value) = 33000)
        Assert.That(CLng(Device.DevicePara(ParaNames.FilterCycle).Value), [Is].EqualTo(33000), "read after the blower cycle counter")
    End Sub

    ''' <summary>
    ''' A VetT2 device whose nights run at 13 hPa, so every pressure reading lies above 10 hPa:
    ''' the statistic's minimum pressure is its lowest reading, not 10 hPa.
    ''' </summary>
    <Test, Order(13)>
    Public Sub VetT2StatisticMinimumPressureOfNightsAboveTenHpa()
        Dim state As String = CopyOfDevice("vett2", Path.Combine(workDir, "vett2-13hpa"))
        File.WriteAllText(Path.Combine(state, "therapy.txt"), "-3 22:30 420 13.0" & vbLf & "-2 22:40 430 13.2" & vbLf)
        StartStandIn(state, VETT2_PORT, workDir, "--set serial=VAT0001300")
        EndSearch(frm)
        ClearMessages("No")
        ConnectManually(frm, VETT2_PORT)
        Wait(60000, Function() CurrentDevice() IsNot Nothing AndAlso CurrentDevice().SerialNumber.ToString = "VAT0001300" AndAlso CurrentDevice().DeviceLogs.THStherapyDaysList.Count > 0)
        Assert.That(CurrentDevice().SerialNumber.ToString, [Is].EqualTo("VAT0001300"), AllMessages())
        ' The calendar selects the nights read; the statistic is of the selected nights.
        frm.MnuTherapy.PerformClick()
        Wait(5000, Function() CurrentDevice().DeviceLogs.THStherapyDaysList.Cast(Of devicelog.TherapyDay)().All(Function(night) night.Selected))
        frm.MnuStatistic.PerformClick()
        Dim pressure As devicelog.CommonStatistics = CurrentDevice().DeviceLogs.StatisticModel.PressureStatistik
        Assert.That(pressure.MinimumDate, [Is].Not.EqualTo(Date.MinValue), "no statistic of the nights")
        Assert.That(pressure.Minimum, [Is].GreaterThan(10.0), "minimum pressure of nights at 13 hPa")
    End Sub

    <Test, Order(7)>
    Public Sub DeviceThatStopsAnsweringEndsInTheProgramsMessage()
        Assume.That(CurrentDevice(), [Is].Not.Null)
        ClearMessages("No")
        Try
            StandInCommand("--unplug", PORT, workDir)
            Wait(25000, Function() AllMessages().Contains("interrupted"))
        Finally
            StandInCommand("--replug", PORT, workDir)
        End Try
        StringAssert.Contains("The connection to the device is interrupted", AllMessages())
    End Sub

    <Test, Order(8)>
    Public Sub ManualSearchOnAPortWithoutDeviceEndsInTheProgramsMessage()
        ClearMessages()
        WithDialog(Of FrmComPorts)(AddressOf frm.MnuMSearch.PerformClick,
            Function(dialog)
                Dim index As Integer = -1
                For i As Integer = 0 To dialog.CboComPorts.Items.Count - 1
                    If CStr(dialog.CboComPorts.Items(i)).StartsWith("/dev/ttyS0") Then index = i
                Next
                Assume.That(index, [Is].GreaterThanOrEqualTo(0), "/dev/ttyS0 not offered")
                dialog.CboComPorts.SelectedIndex = index
                dialog.BtnOK.PerformClick()
                Return True
            End Function)
        Wait(2000)
        StringAssert.Contains("No Connection to Therapy Device", AllMessages())
    End Sub

    <Test, Order(9)>
    Public Sub ManualSearchFindsTheCiDeviceAndTheCalendarShowsItsDays()
        ' A search still running from the reconnect above probes the CI port as well: it is
        ' cancelled as closing the start dialog does, and ends first.
        EndSearch(frm)
        ConnectManually(frm, CI_PORT)
        Wait(30000, Function() CurrentDevice() IsNot Nothing AndAlso CurrentDevice().ID = "MONOLEVEL" AndAlso CurrentDevice().DeviceLogs.getComplianceDaysList(True).Count > 10)
        Assert.That(CurrentDevice().ID, [Is].EqualTo("MONOLEVEL"), AllMessages())
        Assert.That(CurrentDevice().DeviceLogs.getComplianceDaysList(True).Count, [Is].GreaterThan(10))
        frm.MnuTherapy.PerformClick()
        Assert.That(frm.m_therapyCalendarView.Visible, [Is].True)
    End Sub

    ''' <summary>
    ''' The CI device's parameter layout, loaded after the AUTOTREND's: AutoPress2, which it lacks,
    ''' is -1 and names no parameter of its table.
    ''' </summary>
    <Test, Order(10)>
    Public Sub CiDeviceLayoutHasNoSecondAutoPressure()
        Assume.That(CurrentDevice(), [Is].Not.Null.And.Property("ID").EqualTo("MONOLEVEL"))
        Assert.That(Deklarationen.ParaNames.AutoPress2, [Is].EqualTo(-1))
    End Sub

    ''' <summary>
    ''' Realtime on the MONOLEVEL with its blower on: the day box shows the device's date (its
    ''' clock is the stand-in's, the PC's) and the pressure points lie in the diagram's window.
    ''' </summary>
    <Test, Order(10)>
    Public Sub CiDeviceRealtimeDrawsThePressureInTheWindowOfTheDeviceClock()
        Assume.That(CurrentDevice(), [Is].Not.Null.And.Property("ID").EqualTo("MONOLEVEL"))
        frm.MnuPatient.PerformClick()
        prFrmPatient.BtnOnoff.PerformClick()
        Assume.That(Wait(5000, Function() CurrentDevice().IsBlowerRunning), [Is].True, "blower not on")
        frm.MnuData.PerformClick()
        Dim view As gui.FrmTherapyInformations = frm.m_therapyInformationsView
        view.btnEzm.PerformClick()
        Wait(10000, Function() view.getCurveData(gui.KindOfCurveView.Pressure).Count > 0 AndAlso CType(view.getCurveData(gui.KindOfCurveView.Pressure)(0), IList).Count > 1)
        view.btnEzm.PerformClick()
        prFrmPatient.BtnOnoff.PerformClick()
        Dim points As IList = CType(view.getCurveData(gui.KindOfCurveView.Pressure)(0), IList)
        Assert.That(points.Count, [Is].GreaterThan(1), AllMessages())
        Assert.That(view.comboTherapyDays.Text, [Is].EqualTo(Date.Now.ToString("dd.MM.yyyy")))
        Dim last As gui.FrmTherapyInformations.DataSet = points(points.Count - 1)
        Assert.That(last.TimeStamp, [Is].InRange(view.getCurrentLeftTimeEdge(), view.getCurrentLeftTimeEdge() + view.CurrentROItimeSize))
    End Sub

    ''' <summary>
    ''' The serial port reads a frame that reaches it in two pieces, as serial data does, and a
    ''' read ends (False) when the other end goes away before the frame is complete.
    ''' </summary>
    <Test, Order(13)>
    Public Sub SerialReadTakesAFrameInPiecesAndEndsWhenTheLineIsGone()
        ' socat waits until each end is opened (wait-slave), as it ends when an end is closed.
        Dim link As String = Path.Combine(workDir, "line")
        File.Delete(link & "-a")
        File.Delete(link & "-b")
        Dim socat As Process = Process.Start("socat", "pty,raw,echo=0,wait-slave,link=" & link & "-a pty,raw,echo=0,wait-slave,link=" & link & "-b")
        Try
            Wait(5000, Function() File.Exists(link & "-a"))
            Dim port As New devicecom.RS232()
            Assert.That(port.open(link & "-a", 9600, devicecom.CommBits.BITS_8, IO.Ports.Parity.None, IO.Ports.StopBits.One, 1), [Is].True)
            Wait(5000, Function() File.Exists(link & "-b"))
            Dim other As New IO.Ports.SerialPort(link & "-b", 9600)
            other.Open()
            ' A first byte passes once socat has seen both ends opened.
            other.Write(New Byte() {0}, 0, 1)
            Wait(5000, Function() port.read(1))
            Dim result As Boolean
            Dim reader As New Threading.Thread(Sub() result = port.read(6)) With {.IsBackground = True}
            reader.Start()
            other.Write(New Byte() {1, 2, 3}, 0, 3)
            Threading.Thread.Sleep(200)
            other.Write(New Byte() {4, 5, 6}, 0, 3)
            Assert.That(reader.Join(3000) AndAlso result, [Is].True, "the frame in two pieces")
            Assert.That(port.ReceivedBuffer, [Is].EqualTo(New Byte() {1, 2, 3, 4, 5, 6}))
            reader = New Threading.Thread(Sub() result = port.read(6)) With {.IsBackground = True}
            reader.Start()
            other.Write(New Byte() {1, 2, 3}, 0, 3)
            Threading.Thread.Sleep(200)
            socat.Kill()
            socat.WaitForExit()
            Assert.That(reader.Join(3000), [Is].True, "the read ends when the line is gone")
            Assert.That(result, [Is].False)
            other.Close()
            port.close()
        Finally
            If Not socat.HasExited Then socat.Kill()
        End Try
    End Sub

End Class
