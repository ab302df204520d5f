
''' <summary>
''' The jobs that find a device and read and show its data (issue 10), against the stand-in device
''' (stubs/device): find a device (J2), read therapy and compliance data (J3), therapy calendar and
''' protocol (J7), data and events with realtime monitoring (J8), statistics (J9), alerts and
''' parameter changes (J10), for an AUTOTREND (RCI) and a MONOLEVEL (CI). One FrmMain is started as
''' the program starts it: its automatic search at start fills the start dialog, where the
''' stand-in's entry is chosen. The program's message boxes are answered by a timer in the dialog's
''' own message loop, which records their texts.
''' Needs an X display, MONO_IOMAP=all, root (the stand-in makes serial ports in /dev) and the
''' stand-in's pty shim preloaded: LD_PRELOAD=/tmp/obdera-standin/libptyshim.so (run
''' stubs/device/run-device.sh once to build it). The user's Documents/TRENDset/TRENDset.ini is
''' set aside for the run and put back afterwards.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA), NonParallelizable>
Public Class ReadDeviceTests

    Private Const PORT As String = "/dev/ttyUSB56"
    Private Const CI_PORT As String = "/dev/ttyUSB57"
    ''' <summary>Nights of therapy the AUTOTREND holds: more than 30, for the statistic's question.</summary>
    Private Const NIGHTS As Integer = 34
    Private Shared frm As FrmMain
    Private Shared iniPath As String
    Private Shared savedIni As Byte()
    Private Shared stubDir As String
    Private Shared workDir As String
    Private Shared ReadOnly messages As New List(Of String)
    Private Shared answer As String = "OK"
    Private Shared closer As Timer

    <OneTimeSetUp>
    Public Sub StartDevicesAndProgram()
        Dim dir As New DirectoryInfo(TestContext.CurrentContext.TestDirectory)
        While dir IsNot Nothing AndAlso Not File.Exists(Path.Combine(dir.FullName, "src", "Setup", "install.sh"))
            dir = dir.Parent
        End While
        Assume.That(dir, [Is].Not.Null, "src/Setup/install.sh not found")
        Assume.That(Environment.GetEnvironmentVariable("LD_PRELOAD"), [Is].Not.Null.And.Contains("ptyshim"), "the stand-in's pty shim must be preloaded")
        Dim common As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        If Not File.Exists(Path.Combine(common, "TRENDset", "Languages", "English.Asw.Pap")) Then
            RunShell("sh """ & Path.Combine(dir.FullName, "src", "Setup", "install.sh") & """")
        End If

        ' The AUTOTREND with NIGHTS nights of therapy (a copy of devices/autotrend, used in place),
        ' and the MONOLEVEL as shipped.
        stubDir = Path.Combine(dir.FullName, "stubs", "device")
        workDir = Path.Combine(Path.GetTempPath(), "obdera-readtests")
        Dim state As String = Path.Combine(workDir, "autotrend-nights")
        If Directory.Exists(state) Then Directory.Delete(state, True)
        Directory.CreateDirectory(state)
        For Each f As String In Directory.GetFiles(Path.Combine(stubDir, "devices", "autotrend"))
            File.Copy(f, Path.Combine(state, Path.GetFileName(f)))
        Next
        Dim therapy As New System.Text.StringBuilder
        For night As Integer = NIGHTS + 1 To 2 Step -1
            therapy.AppendLine(String.Format("-{0} 22:{1:00} {2} 8.{3} 3 4 1 0", night, night Mod 60, 380 + night * 3, night Mod 10))
        Next
        File.WriteAllText(Path.Combine(state, "therapy.txt"), therapy.ToString)
        RunShell("STANDIN_WORK=" & workDir & " """ & Path.Combine(stubDir, "run-device.sh") & """ """ & state & """ --port " & PORT & " --background --quiet --set serial=RT-AT-0056")
        RunShell("STANDIN_WORK=" & workDir & " """ & Path.Combine(stubDir, "run-device.sh") & """ monolevel --port " & CI_PORT & " --background --quiet")
        Assume.That(File.Exists(PORT) And File.Exists(CI_PORT), [Is].True, "the stand-in did not start")

        iniPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "TRENDset", "TRENDset.ini")
        If File.Exists(iniPath) Then
            savedIni = File.ReadAllBytes(iniPath)
        End If
        Directory.CreateDirectory(Path.GetDirectoryName(iniPath))
        File.Copy(Path.Combine(TestContext.CurrentContext.TestDirectory, "TRENDset.ini"), iniPath, True)

        closer = New Timer()
        closer.Interval = 150
        AddHandler closer.Tick, AddressOf AnswerMessageBoxes
        closer.Start()
        frm = New FrmMain()
    End Sub

    <OneTimeTearDown>
    Public Sub StopProgramAndDevices()
        If frm IsNot Nothing AndAlso Not frm.IsDisposed Then
            frm.LoadingCanceledByUser = True
            Try
                devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.stopTimer(True)
                devicelog.DeviceModel.getInstance().PortCommunication.close()
            Catch
            End Try
            frm.Dispose()
        End If
        If closer IsNot Nothing Then closer.Dispose()
        If savedIni IsNot Nothing Then
            File.WriteAllBytes(iniPath, savedIni)
        ElseIf iniPath IsNot Nothing Then
            File.Delete(iniPath)
        End If
        If stubDir IsNot Nothing Then
            RunShell("STANDIN_WORK=" & workDir & " """ & Path.Combine(stubDir, "run-device.sh") & """ --stop --port " & PORT)
            RunShell("STANDIN_WORK=" & workDir & " """ & Path.Combine(stubDir, "run-device.sh") & """ --stop --port " & CI_PORT)
        End If
    End Sub

#Region "Helpers"

    Private Shared Sub RunShell(ByVal command As String)
        Dim info As New ProcessStartInfo("bash", "-c '" & command.Replace("'", "'\''") & " >/dev/null 2>&1'")
        info.UseShellExecute = False
        Using p As Process = Process.Start(info)
            p.WaitForExit(180000)
        End Using
    End Sub

    Private Shared Sub AnswerMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
        Try
            For Each openForm As Form In Application.OpenForms
                If openForm.GetType().Name = "MessageBoxForm" AndAlso openForm.Visible Then
                    Dim fld As FieldInfo = openForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                    SyncLock messages
                        messages.Add(If(fld IsNot Nothing, CStr(fld.GetValue(openForm)), openForm.Text))
                    End SyncLock
                    Dim pressed As Boolean = False
                    For Each ctl As Control In openForm.Controls
                        If TypeOf ctl Is Button AndAlso ctl.Text.Replace("&", "") = answer Then
                            DirectCast(ctl, Button).PerformClick()
                            pressed = True
                            Exit For
                        End If
                    Next
                    If Not pressed Then openForm.Close()
                    Exit For
                End If
            Next
        Catch ex As Exception
            SyncLock messages
                messages.Add("(closer: " & ex.Message & ")")
            End SyncLock
        End Try
    End Sub

    ''' <summary>
    ''' Runs click, which shows a modal dialog of type T; work is called on every tick while the
    ''' dialog is up until it returns True; a dialog still open after timeoutMs is closed.
    ''' </summary>
    Private Shared Function WithDialog(Of T As Form)(ByVal click As Action, ByVal work As Func(Of T, Boolean), Optional ByVal timeoutMs As Integer = 25000) As T
        Dim seen As T = Nothing
        Dim failure As Exception = Nothing
        Dim watch As Stopwatch = Stopwatch.StartNew()
        Dim timer As New Timer()
        timer.Interval = 200
        AddHandler timer.Tick,
            Sub()
                For Each openForm As Form In Application.OpenForms
                    If TypeOf openForm Is T AndAlso openForm.Visible Then
                        seen = DirectCast(openForm, T)
                        Dim done As Boolean = True
                        Try
                            done = work(seen) OrElse watch.ElapsedMilliseconds > timeoutMs
                        Catch ex As Exception
                            failure = ex
                        End Try
                        If done Then
                            timer.Stop()
                            If seen.Visible AndAlso seen.Modal Then seen.Close()
                        End If
                        Exit For
                    End If
                Next
            End Sub
        timer.Start()
        Try
            click()
        Finally
            timer.Dispose()
        End Try
        If failure IsNot Nothing Then Throw New Exception("while working the dialog", failure)
        Assert.That(seen, [Is].Not.Null, GetType(T).Name & " was not shown")
        Return seen
    End Function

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

    Private Shared Sub Wait(ByVal ms As Integer, Optional ByVal until As Func(Of Boolean) = Nothing)
        Dim watch As Stopwatch = Stopwatch.StartNew()
        While watch.ElapsedMilliseconds < ms AndAlso (until Is Nothing OrElse Not until())
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
    End Sub

    Private Shared Function CurrentDevice() As devicedef.BreathDevice
        Return devicelog.DeviceModel.getInstance().CurrentDevice
    End Function

    Private Shared Function MessageText() As String
        SyncLock messages
            Return String.Join(" | ", messages.ToArray())
        End SyncLock
    End Function

#End Region

    <Test, Order(1)>
    Public Sub J2J3_StartSearchListsTheStandInAndChoosingItReadsItsTherapyDays()
        Dim listedName As String = Nothing
        ' Shown starts the automatic search and shows the start dialog, in which the user picks
        ' the device; then the program reads it (TransferMain).
        WithDialog(Of FrmStart)(AddressOf frm.Show, Function(dialog) ChooseDevice(dialog, PORT, listedName))
        Assert.That(listedName, [Is].EqualTo("AutoTREND"), "the start dialog did not list the stand-in")
        Assert.That(CurrentDevice(), [Is].Not.Null, "no device read: " & MessageText())
        Assert.That(CurrentDevice().SerialNumber.ToString, [Is].EqualTo("RT-AT-0056"))
        Assert.That(TypeOf prDeviceHandle Is AutoTREND1700, [Is].True)
        Assert.That(CurrentDevice().OnlineState, [Is].EqualTo(devicedef.OnlineState.ONLINE))
        Assert.That(CurrentDevice().DeviceLogs.THStherapyDaysList.Count, [Is].EqualTo(NIGHTS))
    End Sub

    <Test, Order(2)>
    Public Sub J3_ReadMemoryReadsTheSameDaysAgain()
        Assume.That(CurrentDevice(), [Is].Not.Null)
        frm.MnuReadMemory.PerformClick()
        Wait(20000, Function() CurrentDevice() IsNot Nothing AndAlso CurrentDevice().DeviceLogs.THStherapyDaysList.Count = NIGHTS)
        Assert.That(CurrentDevice().DeviceLogs.THStherapyDaysList.Count, [Is].EqualTo(NIGHTS), MessageText())
        ' The regular requests after the read keep the device online.
        Wait(3000)
        Assert.That(CurrentDevice().OnlineState, [Is].EqualTo(devicedef.OnlineState.ONLINE))
    End Sub

    <Test, Order(3)>
    Public Sub J7_CalendarShowsTheDaysAndTheProtocolOpens()
        Assume.That(CurrentDevice(), [Is].Not.Null)
        frm.MnuTherapy.PerformClick()
        Assert.That(frm.m_therapyCalendarView.Visible, [Is].True)
        Dim rows As IList = CType(GetType(gui.FrmTherapyCalendar).GetField("m_complianceTherapyList", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm.m_therapyCalendarView), IList)
        Assert.That(rows.Count, [Is].GreaterThanOrEqualTo(NIGHTS))
        ' The protocol is one form, opened again after it was closed; closing it frees the main window.
        WithDialog(Of gui.FrmTherapyProtocol)(AddressOf frm.m_therapyCalendarView.btnProtocol.PerformClick, Function(dialog) True)
        WithDialog(Of gui.FrmTherapyProtocol)(AddressOf frm.m_therapyCalendarView.btnProtocol.PerformClick, Function(dialog) True)
        Assert.That(frm.Enabled, [Is].True)
    End Sub

    <Test, Order(4)>
    Public Sub J8_DataViewStartsAndStopsRealtimeMonitoring()
        Assume.That(CurrentDevice(), [Is].Not.Null)
        frm.MnuData.PerformClick()
        Assert.That(frm.m_therapyInformationsView.Visible, [Is].True)
        Dim requester As devicecom.RegularyDataRequester = devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester
        frm.m_therapyInformationsView.btnEzm.PerformClick()
        Wait(3000)
        Assert.That(requester.IsRealtimeRunning, [Is].True, MessageText())
        ' While realtime runs, the settings menu is locked.
        Assert.That(frm.MnuSettings.Enabled, [Is].False)
        frm.m_therapyInformationsView.btnEzm.PerformClick()
        Wait(3000, Function() Not requester.IsRealtimeRunning)
        Assert.That(requester.IsRealtimeRunning, [Is].False)
    End Sub

    <Test, Order(5)>
    Public Sub J9_StatisticOfMoreThanThirtyDaysReadOnlineIsShownWithoutQuestionAndItsProtocolOpens()
        Assume.That(CurrentDevice(), [Is].Not.Null)
        frm.MnuTherapy.PerformClick()
        SyncLock messages
            messages.Clear()
        End SyncLock
        answer = "Cancel"
        Try
            ' Calendar: All Days selected (NIGHTS > 30). The question about more than 30 days is
            ' asked for data of a DATAbox or an SD card only (CancelIfToMuchDaysSelected).
            frm.m_therapyCalendarView.RdBtnAll.PerformClick()
            frm.MnuStatistic.PerformClick()
            Wait(2000)
        Finally
            answer = "OK"
        End Try
        Assert.That(MessageText(), [Is].Empty)
        Assert.That(frm.m_statisticView.Visible, [Is].True)
        WithDialog(Of FrmStatisticProtocol)(AddressOf frm.m_statisticView.btnStatistic.PerformClick, Function(dialog) True)
    End Sub

    <Test, Order(6)>
    Public Sub J10_AlertsViewIsOfferedOnlyForSdDataOfVetT2From214()
        Assume.That(CurrentDevice(), [Is].Not.Null)
        ' An AUTOTREND read online has no alerts and parameter changes (FrmMain.16).
        Assert.That(frm.MnuViews.MenuItems.Contains(frm.MnuAlertsNEvents), [Is].False)
    End Sub

    <Test, Order(7)>
    Public Sub J2_DeviceThatStopsAnsweringEndsInTheProgramsMessage()
        Assume.That(CurrentDevice(), [Is].Not.Null)
        SyncLock messages
            messages.Clear()
        End SyncLock
        answer = "No"
        Try
            RunShell("STANDIN_WORK=" & workDir & " """ & Path.Combine(stubDir, "run-device.sh") & """ --unplug --port " & PORT)
            Wait(25000, Function() MessageText().Contains("interrupted"))
        Finally
            RunShell("STANDIN_WORK=" & workDir & " """ & Path.Combine(stubDir, "run-device.sh") & """ --replug --port " & PORT)
        End Try
        StringAssert.Contains("The connection to the device is interrupted", MessageText())
        answer = "OK"
    End Sub

    <Test, Order(8)>
    Public Sub J2_ManualSearchOnAPortWithoutDeviceEndsInTheProgramsMessage()
        SyncLock messages
            messages.Clear()
        End SyncLock
        answer = "OK"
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
        StringAssert.Contains("No Connection to Therapy Device", MessageText())
    End Sub

    <Test, Order(9)>
    Public Sub J2J3J7_ManualSearchFindsTheCiDeviceAndTheCalendarShowsItsDays()
        ' A search still running from the reconnect above probes the CI port as well: it is
        ' cancelled as closing the start dialog does, and ends first.
        frm.LoadingCanceledByUser = True
        Dim join As New Threading.Thread(AddressOf frm.m_DeviceSearcher.joinWithAllSearchingThreads)
        join.Start()
        join.Join(60000)
        frm.LoadingCanceledByUser = False
        WithDialog(Of FrmComPorts)(AddressOf frm.MnuMSearch.PerformClick,
            Function(dialog)
                Dim index As Integer = -1
                For i As Integer = 0 To dialog.CboComPorts.Items.Count - 1
                    If CStr(dialog.CboComPorts.Items(i)).StartsWith(CI_PORT) Then index = i
                Next
                Assert.That(index, [Is].GreaterThanOrEqualTo(0), CI_PORT & " not offered")
                dialog.CboComPorts.SelectedIndex = index
                dialog.BtnOK.PerformClick()
                Return True
            End Function)
        Wait(20000, Function() CurrentDevice() IsNot Nothing AndAlso CurrentDevice().ID = "MONOLEVEL")
        Assert.That(CurrentDevice().ID, [Is].EqualTo("MONOLEVEL"), MessageText())
        Assert.That(CurrentDevice().DeviceLogs.getComplianceDaysList(True).Count, [Is].GreaterThan(10))
        frm.MnuTherapy.PerformClick()
        Assert.That(frm.m_therapyCalendarView.Visible, [Is].True)
    End Sub

End Class
