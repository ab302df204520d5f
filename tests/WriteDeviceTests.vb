
''' <summary>
''' The jobs that change the device, against the stand-in device (stubs/device, a
''' VECTORETIAUTO of the VetT2 family): device parameters through the parameter popup, the
''' blower and patient data, delete memory and factory settings and times and counters.
''' One FrmMain is started as the program starts it (ProgramHarness) and connected through
''' its own manual device search; the menu items are clicked with PerformClick.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA), NonParallelizable>
Public Class WriteDeviceTests

    Private Const PORT As String = "/dev/ttyUSB48"
    Private Const AUTOTREND_PORT As String = "/dev/ttyUSB49"
    Private Const MONOLEVEL_PORT As String = "/dev/ttyUSB50"
    Private Shared ReadOnly workDir As String = Path.Combine(Path.GetTempPath(), "obdera-writetests")
    Private Shared frm As FrmMain
    Private Shared stateDir As String

    <OneTimeSetUp>
    Public Sub StartProgramAndDevice()
        stateDir = StartStandIn("vett2", PORT, workDir)
        frm = StartProgram()
        ConnectManually(frm, PORT)
        Assert.That(devicelog.DeviceModel.getInstance().CurrentDevice, [Is].Not.Null, "no device connected")
        Assert.That(TypeOf prDeviceHandle Is VetT2, [Is].True)
    End Sub

    <OneTimeTearDown>
    Public Sub StopProgramAndDevice()
        StopProgram(frm)
        StandInCommand("--stop", PORT, workDir)
    End Sub

    Private Shared Function StateFile(ByVal name As String) As Byte()
        Return File.ReadAllBytes(Path.Combine(stateDir, name))
    End Function

    ''' <summary>
    ''' Starts a second stand-in (device) on otherPort, connects the program to it and runs work with
    ''' its state folder; then stops it and connects the program to the first one again.
    ''' </summary>
    Private Shared Sub OnAnotherDevice(ByVal device As String, ByVal otherPort As String, ByVal work As Action(Of String))
        Dim folder As String = StartStandIn(device, otherPort, workDir)
        Try
            ConnectManually(frm, otherPort)
            work(folder)
        Finally
            StandInCommand("--stop", otherPort, workDir)
            ConnectManually(frm, PORT)
        End Try
    End Sub


    <Test, Order(1)>
    Public Sub Parameters_ValueChosenInPopupIsSentToDeviceAndComesBackOnRead()
        ClearMessages()
        frm.MnuReadParameters.PerformClick()
        Assert.That(AllMessages(), [Is].Empty)
        Dim startPress As Device.Parameter = Device.DevicePara(ParaNames.StartPress)
        Assert.That(CInt(Device.DevicePara(ParaNames.Mode).Value), [Is].EqualTo(1), "the stand-in plays APAP")
        Assert.That(CInt(startPress.Value), [Is].EqualTo(StateFile("parameters.bin")(33) + 256 * StateFile("parameters.bin")(34)))

        ' Toolbar: the parameter popup; the first row is the start pressure in APAP.
        frm.TSButtonParaPopup.PerformClick()
        Dim popup As FrmParameterPopup = prFrmParameterPopup
        Assert.That(popup.Visible, [Is].True)
        Dim index As Integer = popup.CboPress1.SelectedIndex + 2
        Dim wanted As Integer = startPress.Min + index * startPress.VStep
        popup.CboPress1.SelectedIndex = index
        Assert.That(CInt(Device.DevicePara(ParaNames.StartPress).Value), [Is].EqualTo(wanted))
        Assert.That(Device.DevicePara(ParaNames.StartPress).Changed, [Is].EqualTo(1))

        popup.BtnSend.PerformClick()
        Assert.That(AllMessages(), [Is].Empty)
        Dim block As Byte() = StateFile("parameters.bin")
        Assert.That(block(33) + 256 * block(34), [Is].EqualTo(wanted), "the device's parameter block")
        Assert.That(Device.DevicePara(ParaNames.StartPress).Changed, [Is].EqualTo(0))

        ' Read again: the device gives the new value back.
        Device.DevicePara(ParaNames.StartPress).Value = 0
        frm.MnuReadParameters.PerformClick()
        Assert.That(CInt(Device.DevicePara(ParaNames.StartPress).Value), [Is].EqualTo(wanted))
        Assert.That(CInt(Device.DevicePara(ParaNames.StartPress).Saved), [Is].EqualTo(wanted))

        ' Reset takes back a change not yet sent.
        popup.CboPress1.SelectedIndex = index - 1
        Assert.That(Device.DevicePara(ParaNames.StartPress).Changed, [Is].EqualTo(1))
        popup.BtnReset.PerformClick()
        Assert.That(CInt(Device.DevicePara(ParaNames.StartPress).Value), [Is].EqualTo(wanted))
        Assert.That(Device.DevicePara(ParaNames.StartPress).Changed, [Is].EqualTo(0))
        popup.Close()
    End Sub

    <Test, Order(2)>
    Public Sub Settings_ViewShowsThePopupsRowsAndSendsAValueChosenThere()
        ClearMessages()
        frm.MnuDeviceSettings.PerformClick()
        Dim view As FrmSettings = prFrmSettings
        Assert.That(view.PnlPressure.Visible AndAlso view.PnlMode.Visible AndAlso view.BtnSend.Visible, [Is].True, "the view's rows and buttons")
        ' The rows, captions and choices the popup shows.
        frm.TSButtonParaPopup.PerformClick()
        Dim popup As FrmParameterPopup = prFrmParameterPopup
        For Each row As String In New String() {"Mode", "Press1", "Press2", "Press3", "Press4"}
            Assert.That(view.Controls.Find("Pnl" & row, True)(0).Visible, [Is].EqualTo(popup.Controls.Find("Pnl" & row, True)(0).Visible), row)
            Assert.That(view.Controls.Find("Lbl" & row, True)(0).Text, [Is].EqualTo(popup.Controls.Find("Lbl" & row, True)(0).Text), row)
            Assert.That(CType(view.Controls.Find("Cbo" & row, True)(0), ComboBox).SelectedIndex, [Is].EqualTo(CType(popup.Controls.Find("Cbo" & row, True)(0), ComboBox).SelectedIndex), row)
        Next
        popup.Close()

        ' A start pressure chosen in the view is sent; Reset takes back one not yet sent.
        Dim startPress As Device.Parameter = Device.DevicePara(ParaNames.StartPress)
        Dim index As Integer = view.CboPress1.SelectedIndex + 1
        view.CboPress1.SelectedIndex = index
        view.BtnSend.PerformClick()
        Assert.That(AllMessages(), [Is].Empty)
        Dim block As Byte() = StateFile("parameters.bin")
        Assert.That(block(33) + 256 * block(34), [Is].EqualTo(startPress.Min + index * startPress.VStep), "the device's parameter block")
        view.CboPress1.SelectedIndex = index + 1
        Assert.That(Device.DevicePara(ParaNames.StartPress).Changed, [Is].EqualTo(1))
        view.BtnReset.PerformClick()
        Assert.That(Device.DevicePara(ParaNames.StartPress).Changed, [Is].EqualTo(0))
        Assert.That(view.CboPress1.SelectedIndex, [Is].EqualTo(index))
    End Sub

    <Test, Order(3)>
    Public Sub Blower_PopupButtonSwitchesTheDevicesTurbine()
        ClearMessages()
        frm.TSButtonParaPopup.PerformClick()
        Dim popup As FrmParameterPopup = prFrmParameterPopup
        Dim turbine As Integer = devicedef.RCIParameterDefinition.DeviceTurbineOn.DataIndex
        Assert.That(StateFile("parameters.bin")(turbine), [Is].EqualTo(0))
        popup.BtnBlower.PerformClick()
        Assert.That(StateFile("parameters.bin")(turbine), [Is].EqualTo(1))
        Assert.That(prDeviceHandle.PrBlowerState, [Is].True)
        popup.BtnBlower.PerformClick()
        Assert.That(StateFile("parameters.bin")(turbine), [Is].EqualTo(0))
        Assert.That(prDeviceHandle.PrBlowerState, [Is].False)
        Assert.That(AllMessages(), [Is].Empty)
        popup.Close()
    End Sub

    <Test, Order(4)>
    Public Sub DeleteMemory_AfterConfirmationTheDevicesMemoryIsEmptied()
        Dim before As Byte() = StateFile("memory.bin")
        ' Cancel keeps the memory.
        ClearMessages("Cancel")
        frm.MnuDeleteMemory.PerformClick()
        Assert.That(AllMessages(), [Does].Contain(frm.IniLng(20)))
        Assert.That(StateFile("memory.bin"), [Is].EqualTo(before))
        Assert.That(devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.IsConnectionCheckRunning, [Is].True, "the port is released")

        ClearMessages("OK")
        frm.MnuDeleteMemory.PerformClick()
        Assert.That(AllMessages(), [Does].Contain(frm.IniLng(20)))
        Assert.That(StateFile("memory.bin"), [Is].Not.EqualTo(before), "the device's memory")
    End Sub

    <Test, Order(5)>
    Public Sub RestoreFactory_AfterConfirmationTheDeviceGetsTheFactoryValues()
        Dim para As Device.Parameter = Device.DevicePara(ParaNames.StartPress)
        Assume.That(para.Factory, [Is].True)
        ' The start pressure is first set away from its factory value (test 1 did so as well).
        Dim before As Byte() = StateFile("parameters.bin")
        Assume.That(before(33) + 256 * before(34), [Is].Not.EqualTo(CInt(para.Def)))

        ClearMessages("No")
        frm.MnuRestoreFactory.PerformClick()
        Assert.That(AllMessages(), [Is].Not.Empty, "the confirmation")
        Assert.That(StateFile("parameters.bin")(33), [Is].EqualTo(before(33)))

        ClearMessages("Yes")
        frm.MnuRestoreFactory.PerformClick()
        Dim after As Byte() = StateFile("parameters.bin")
        Assert.That(after(33) + 256 * after(34), [Is].EqualTo(CInt(para.Def)), "the device's start pressure")
        Assert.That(CInt(Device.DevicePara(ParaNames.StartPress).Value), [Is].EqualTo(CInt(para.Def)))
    End Sub

    ''' <summary>
    ''' On an AUTOTREND (AutoTREND1700, a second stand-in) at user level: Restore Factory and
    ''' Delete Memory and Factory Settings end without an error message, the device holding the
    ''' factory values sent (the brightness, which the family never writes, and the filter cycle,
    ''' written from service level 1 on, keep the device's values and are not checked).
    ''' </summary>
    <Test, Order(5)>
    Public Sub RestoreFactory_OnAnAutoTrend_EndsWithoutErrorWithTheFactoryValues()
        OnAnotherDevice("autotrend", AUTOTREND_PORT, Sub(autotrend As String)
            Assert.That(TypeOf prDeviceHandle Is AutoTREND1700, [Is].True)
            Dim start As Integer = CInt(Device.DevicePara(ParaNames.StartPress).Def)
            Dim before As Byte() = File.ReadAllBytes(Path.Combine(autotrend, "parameters.bin"))
            Assume.That(before(33) + 256 * before(34), [Is].Not.EqualTo(start))

            ClearMessages("Yes")
            frm.MnuRestoreFactory.PerformClick()
            Assert.That(AllMessages(), [Does].Not.Contain(frm.IniLng(4)), "Restore Factory")
            Dim after As Byte() = File.ReadAllBytes(Path.Combine(autotrend, "parameters.bin"))
            Assert.That(after(33) + 256 * after(34), [Is].EqualTo(start), "the device's start pressure")

            ClearMessages("OK")
            frm.MnuDeleteAndFactory.PerformClick()
            Assert.That(AllMessages(), [Does].Contain(frm.IniLng(20)).And.Not.Contain(frm.IniLng(4)), "Delete Memory and Factory Settings")
        End Sub)
    End Sub

    ''' <summary>
    ''' An AUTOTREND whose blower cycle counter reads as erased (all four bytes 255) has its whole
    ''' parameter block read: the filter cycle behind the counter and the serial number.
    ''' </summary>
    <Test, Order(5)>
    Public Sub Parameters_OnAnAutoTrendWithAnErasedBlowerCycleAreReadWhole()
        Dim state As String = CopyOfDevice("autotrend", Path.Combine(workDir, "autotrend-erased"))
        Dim parameters As String = Path.Combine(state, "parameters.txt")
        File.WriteAllText(parameters, File.ReadAllText(parameters).Replace("turbineServiceCycle=300000", "turbineServiceCycle=4294967295").Replace("filterCycle=30000", "filterCycle=33000"))
        OnAnotherDevice(state, AUTOTREND_PORT, Sub(autotrend As String)
            frm.MnuReadParameters.PerformClick()
            Assert.That(CDbl(Device.DevicePara(ParaNames.FilterCycle).Value), [Is].EqualTo(33000), "the device's filter cycle")
            Assert.That(CStr(Device.DevicePara(ParaNames.SerialNumber).Saved).Trim(), [Is].EqualTo("AT1750-00042"), "the device's serial number")
        End Sub)
    End Sub

    ''' <summary>UTF-16 text of the device's patient record (patient.bin) at offset, 32 characters.</summary>
    Private Shared Function PatientText(ByVal offset As Integer) As String
        Return System.Text.Encoding.Unicode.GetString(StateFile("patient.bin"), offset, 64).TrimEnd(ChrW(0))
    End Function

    <Test, Order(6)>
    Public Sub Patient_ReadEditAcceptSendsToDeviceAndResetTakesBack()
        ClearMessages()
        frm.MnuReadPatientData.PerformClick()
        Assert.That(AllMessages(), [Is].Empty)
        Dim p As FrmPatient = prFrmPatient
        Assert.That(p.Visible, [Is].True)
        Assert.That(p.PnlPatient.Visible, [Is].True, "the patient view is laid out")
        Assert.That(p.BtnAccept.Visible, [Is].True)
        Assert.That(p.TxtLName.Text, [Is].EqualTo(PatientText(64)), "the device's last name")

        ' Edit the last name, Accept: the device's patient record holds it, read back as saved.
        p.TxtLName.Text = "Miller"
        Assert.That(prDeviceHandle.PatientPara(PatientNames.LastName).Changed, [Is].EqualTo(1))
        p.BtnAccept.PerformClick()
        Assert.That(AllMessages(), [Is].Empty)
        Assert.That(PatientText(64), [Is].EqualTo("Miller"))
        Assert.That(CStr(prDeviceHandle.PatientPara(PatientNames.LastName).Saved), [Is].EqualTo("Miller"))
        Assert.That(prDeviceHandle.PatientPara(PatientNames.LastName).Changed, [Is].EqualTo(0))

        ' A change not sent is taken back by Reset; the device keeps the sent name.
        p.TxtLName.Text = "Smith"
        Assert.That(prDeviceHandle.PatientPara(PatientNames.LastName).Changed, [Is].EqualTo(1))
        p.BtnReset.PerformClick()
        Assert.That(p.TxtLName.Text, [Is].EqualTo("Miller"))
        Assert.That(prDeviceHandle.PatientPara(PatientNames.LastName).Changed, [Is].EqualTo(0))
        Assert.That(PatientText(64), [Is].EqualTo("Miller"))
    End Sub

    ''' <summary>Runs after test 8, which needs the name that test 6 sent.</summary>
    <Test, Order(9)>
    Public Sub Patient_WeightTypedWithItsSeparatorIsSentInTenthsOfAKilogram()
        ClearMessages()
        frm.MnuPatient.PerformClick()
        Dim p As FrmPatient = prFrmPatient
        p.TxtWeight.Focus()
        p.TxtWeight.SelectAll()
        ' Typed as the box's character messages (WM_CHAR); the second separator is refused.
        For Each key As Char In "85.5."
            GetType(Control).GetMethod("WndProc", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(p.TxtWeight, New Object() {Message.Create(p.TxtWeight.Handle, &H102, New IntPtr(AscW(key)), IntPtr.Zero)})
        Next
        Assert.That(p.TxtWeight.Text, [Is].EqualTo("85.5"))
        p.BtnAccept.PerformClick()
        Assert.That(AllMessages(), [Is].Empty)
        Dim weight As Integer = BitConverter.ToUInt16(StateFile("patient.bin"), 357)
        Assert.That(weight, [Is].EqualTo(855), "the device's weight in 0.1 kg")
    End Sub

    <Test, Order(9)>
    Public Sub Patient_WeightOutOfRangeIsRefusedBeforeAnythingIsSent()
        ClearMessages()
        frm.MnuPatient.PerformClick()
        Dim p As FrmPatient = prFrmPatient
        Dim before As Byte() = StateFile("patient.bin")
        p.TxtWeight.Text = "7000"
        p.BtnAccept.PerformClick()
        Assert.That(AllMessages(), [Is].Empty, "no transmission error")
        Assert.That(StateFile("patient.bin"), [Is].EqualTo(before), "nothing reached the device")
        p.TxtWeight.Text = "85.5"
        ' A height that is no whole number (pasted in) fails the check as well.
        p.TxtHeight.Text = "175.5"
        p.BtnAccept.PerformClick()
        Assert.That(StateFile("patient.bin"), [Is].EqualTo(before), "a height of 175.5 reached the device")
        p.BtnReset.PerformClick()
    End Sub

    <Test, Order(7)>
    Public Sub Times_ServiceLevelOneSendsSerialNumberAndWarnsOfAWrongOne()
        ' Service level 1 through the login dialog, then the times and counters view.
        Login(frm, 1)
        Try
            Assert.That(ServiceMode, [Is].EqualTo(1))
            ClearMessages("OK")
            frm.MnuTimes.PerformClick()
            Dim t As FrmTimesCounters = prFrmTimesCounters
            Assert.That(t.Visible, [Is].True)
            Dim serial As String = Trim(Left(CStr(Device.DevicePara(ParaNames.SerialNumber).Saved), 16))
            Assert.That(t.TxtSN.Text, [Is].EqualTo(serial), "the device's serial number")
            Assert.That(t.PnlSNSerivce.Visible, [Is].True, "level 1 offers the serial number panel")

            ' A wrong serial number is sent, with the program's warning; the device keeps it.
            t.TxtSNPnl.Text = "X12"
            t.BtnSNPnl.PerformClick()
            Assert.That(AllMessages(), Does.Contain("Incorrect serial number!"))
            ClearMessages()
            frm.MnuReadParameters.PerformClick()
            Assert.That(CStr(Device.DevicePara(ParaNames.SerialNumber).Saved), Does.StartWith("X12 "))
        Finally
            frm.MnuLogout.PerformClick()
        End Try
        Assert.That(ServiceMode, [Is].EqualTo(0))
    End Sub

    <Test, Order(8)>
    Public Sub DeletePatientData_AfterConfirmationTheDevicesPatientRecordIsEmptied()
        Assume.That(PatientText(64), [Is].EqualTo("Miller"), "test 6 sent a last name")
        ClearMessages("Cancel")
        frm.MnuDeletePatientData.PerformClick()
        Assert.That(AllMessages(), [Does].Contain(frm.IniLng(11)))
        Assert.That(PatientText(64), [Is].EqualTo("Miller"))

        ClearMessages("OK")
        frm.MnuDeletePatientData.PerformClick()
        Assert.That(AllMessages(), [Does].Contain(frm.IniLng(11)).And.Not.Contain(frm.IniLng(4)))
        Assert.That(PatientText(64), [Is].Empty, "the device's last name")
        Assert.That(CStr(prDeviceHandle.PatientPara(PatientNames.LastName).Saved), [Is].Empty)
    End Sub

    <Test, Order(9)>
    Public Sub DeleteAndFactory_AfterConfirmationTheDeviceGetsTheFactoryValues()
        ' At user level the service values (the filter cycle) are not sent, and so not checked.
        ClearMessages("OK")
        frm.MnuDeleteAndFactory.PerformClick()
        Assert.That(AllMessages(), [Does].Contain(frm.IniLng(20)).And.Not.Contain(frm.IniLng(4)), "at user level")
        ' At service level 2 (from 1 on the service values, the filter cycle, are sent as well);
        ' its login switches the therapy filter while connected, which repaints the hidden views.
        Login(frm, 2)
        Try
            Dim before As Byte() = StateFile("parameters.bin")
            Dim factory As Integer = CInt(Device.DevicePara(ParaNames.FilterCycle).Def)
            Assume.That(BitConverter.ToInt32(before, 69), [Is].Not.EqualTo(factory))
            ClearMessages("Cancel")
            frm.MnuDeleteAndFactory.PerformClick()
            Assert.That(AllMessages(), [Does].Contain(frm.IniLng(20)))
            Assert.That(StateFile("parameters.bin"), [Is].EqualTo(before))

            ClearMessages("OK")
            frm.MnuDeleteAndFactory.PerformClick()
            Assert.That(AllMessages(), [Does].Contain(frm.IniLng(20)).And.Not.Contain(frm.IniLng(4)))
            Assert.That(BitConverter.ToInt32(StateFile("parameters.bin"), 69), [Is].EqualTo(factory), "the device's filter cycle")
        Finally
            frm.MnuLogout.PerformClick()
        End Try
    End Sub

    <Test, Order(10)>
    Public Sub Times_ServiceLevelOneResetsCountersAndSetsTheDevicesClock()
        Login(frm, 1)
        Try
            ClearMessages("OK")
            frm.MnuTimes.PerformClick()
            Dim t As FrmTimesCounters = prFrmTimesCounters
            ' The date picked three years back reaches the device's clock (year byte 7).
            Dim picker As DateTimePicker = DirectCast(t.Controls.Find("DatePicker", True)(0), DateTimePicker)
            picker.Focus()
            picker.Value = Now.AddYears(-3)
            Wait(3000, Function() Device.DevicePara(ParaNames.DateYear).Changed = 1)
            t.BtnSend.PerformClick()
            Assert.That(StateFile("parameters.bin")(7), [Is].EqualTo((Now.Year - 3) Mod 100), "the device's year")

            ' The standby and blower counters reset; Reset takes a reset not yet sent back.
            Dim before As Byte() = StateFile("parameters.bin")
            Assume.That(BitConverter.ToInt32(before, 45), [Is].Not.EqualTo(0))
            t.BtnSBDelete.PerformClick()
            Assert.That(Device.DevicePara(ParaNames.StandByTime).Changed, [Is].EqualTo(1))
            t.BtnReset.PerformClick()
            Assert.That(Device.DevicePara(ParaNames.StandByTime).Changed, [Is].EqualTo(0))
            t.BtnSBDelete.PerformClick()
            t.BtnBlowerRDelete.PerformClick()
            ' The PC's time, sent with them.
            t.BtnSendPCTime.PerformClick()
            t.BtnSend.PerformClick()
            Dim after As Byte() = StateFile("parameters.bin")
            Assert.That(BitConverter.ToInt32(after, 45), [Is].EqualTo(0), "the device's standby counter")
            Assert.That(BitConverter.ToInt32(after, 49), [Is].EqualTo(0), "the device's blower counter")
            Assert.That(after(7), [Is].EqualTo(Now.Year Mod 100), "the device's year")
            Assert.That(AllMessages(), [Is].Empty)
        Finally
            frm.MnuLogout.PerformClick()
        End Try
    End Sub

    <Test, Order(11)>
    Public Sub Mistakes_ValuesOutOfRangeAreRefusedByTheForms()
        ' (Times and counters: the wrong serial number of test 7; the parameter popup checks
        ' nothing of its own for this device.)
        ' Patient: a height above 254 cm gets the range as hint and is not sent.
        ClearMessages("OK")
        frm.MnuPatient.PerformClick()
        Dim p As FrmPatient = prFrmPatient
        Dim before As Byte() = StateFile("patient.bin")
        p.TxtHeight.Focus()
        p.TxtHeight.Text = "300"
        p.TxtLName.Focus()
        Dim tip As ToolTip = CType(GetType(FrmPatient).GetField("AToolTip", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(p), ToolTip)
        Assert.That(tip.GetToolTip(p.TxtHeight), [Is].EqualTo("0-254 cm"))
        p.BtnAccept.PerformClick()
        Assert.That(StateFile("patient.bin"), [Is].EqualTo(before), "the device's patient record")
        p.BtnReset.PerformClick()

        ' Settings: a start pressure above the maximum pressure is taken back to the maximum.
        frm.TSButtonParaPopup.PerformClick()
        Dim popup As FrmParameterPopup = prFrmParameterPopup
        Dim maxPress As Integer = CInt(Device.DevicePara(ParaNames.MaxPress).Value)
        Dim start As Device.Parameter = Device.DevicePara(ParaNames.StartPress)
        Dim above As Integer = (maxPress - start.Min) \ start.VStep + 1
        popup.CboPress1.SelectedIndex = above
        Assert.That(CInt(Device.DevicePara(ParaNames.StartPress).Value), [Is].EqualTo(maxPress))
        Assert.That(prFrmSettings.CboPress1.SelectedIndex, [Is].EqualTo(above - 1))
        popup.BtnReset.PerformClick()
        popup.Close()
        Assert.That(AllMessages(), [Is].Empty)
    End Sub

    ''' <summary>
    ''' The Device Settings view shows the rows of the VetT2 family that the popup lacks
    ''' with the device's values; a heating level, brightness and soft start pressure chosen there
    ''' reach the device and their rows are black again after Send; the Device Settings page (its
    ''' texts as Printer.Printsession takes them from the view) has a value in every row.
    ''' </summary>
    <Test, Order(12)>
    Public Sub Settings_ViewHoldsEveryRowThePagePrintsAndSendsItsChoices()
        ClearMessages()
        frm.MnuReadParameters.PerformClick()
        frm.MnuDeviceSettings.PerformClick()
        Dim view As FrmSettings = prFrmSettings
        Dim before As Byte() = StateFile("parameters.bin")
        Assert.That(view.CboHeatingStep.Text.Trim(), [Is].EqualTo(CStr(before(13))), "heating level")
        Assert.That(view.CboHeating.Text, [Is].EqualTo(before(14) & " %"), "brightness")
        view.CboHeatingStep.SelectedIndex += 1
        view.CboHeating.SelectedIndex -= 1
        view.CboSPress.SelectedIndex += 1
        view.ChkPINActive.Checked = Not view.ChkPINActive.Checked
        Assert.That(New Color() {view.CboSPress.ForeColor, view.ChkPINActive.ForeColor}, [Is].All.Not.EqualTo(Color.Black))
        view.TxtPINCode.Text = "1234"
        view.BtnSend.PerformClick()
        Dim after As Byte() = StateFile("parameters.bin")
        Assert.That(after(37) + 256 * (after(38) And 63), [Is].EqualTo(1234), "the device's PIN")
        Assert.That(after(38) And 64, [Is].EqualTo((1 - CInt(Device.DevicePara(ParaNames.PinState).Value)) * 64), "the PIN state bit")
        Assert.That(after(13), [Is].EqualTo(before(13) + 1), "the device's heating level")
        Assert.That(after(14), [Is].EqualTo(before(14) - 10), "the device's brightness")
        Assert.That(New Color() {view.CboSPress.ForeColor, view.CboHeatingStep.ForeColor, view.CboHeating.ForeColor, view.ChkPINActive.ForeColor}, [Is].All.EqualTo(Color.Black))

        Dim session As Object = Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(Printer.Printsession))
        GetType(Printer.Printsession).GetField("m_FormMain", BindingFlags.NonPublic Or BindingFlags.Instance).SetValue(session, frm)
        Dim texts As MethodInfo = GetType(Printer.Printsession).GetMethod("getDeviceSettingTexts", BindingFlags.NonPublic Or BindingFlags.Instance)
        For Each row As Object In CType(GetType(Printer.Printsession).GetProperty("PrintingOfDeviceSpecificParameters", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(session), ArrayList)
            Dim captionAndValue As Object() = {row, "", ""}
            texts.Invoke(session, captionAndValue)
            Assert.That(CStr(captionAndValue(2)).Trim(), [Is].Not.Empty, CStr(captionAndValue(1)))
        Next
        Assert.That(AllMessages(), [Is].Empty)
        frm.MnuReadParameters.PerformClick()
        Assert.That(prFrmSettings.TxtPINCode.Text, [Is].EqualTo("1234"), "the PIN read back")
        Assert.That(prFrmSettings.ChkPINActive.ForeColor, [Is].EqualTo(Color.Black), "PinActive read back")
    End Sub

    ''' <summary>
    ''' On a MONOLEVEL (the CI family MonoLevel, a third stand-in): the Device Settings view
    ''' shows the rows the family fills, with Send and Reset; a pressure, soft start time and mask
    ''' test time chosen there reach the device without a message.
    ''' </summary>
    <Test, Order(13)>
    Public Sub Settings_OnAMonoLevel_ViewShowsItsRowsAndSendsItsChoices()
        OnAnotherDevice("monolevel", MONOLEVEL_PORT, Sub(monolevel As String)
            Assert.That(TypeOf prDeviceHandle Is MonoLevel, [Is].True)
            ClearMessages()
            frm.MnuDeviceSettings.PerformClick()
            Dim view As FrmSettings = prFrmSettings
            For Each row As Control In New Control() {view.PnlPress1, view.PnlSTime, view.PnlMaskTest, view.PnlMASwitch, view.PnlMode, view.PnlLanguage, view.PnlThreshold, view.PnlAccuracy, view.PnlDelay, view.BtnSend, view.BtnReset}
                Assert.That(row.Visible, [Is].True, row.Name)
            Next
            Assert.That(view.CboPress1.Text, [Is].EqualTo("9.0 hPa"))
            Dim wanted As New List(Of Integer)
            For Each row As Object() In New Object()() {New Object() {view.CboPress1, ParaNames.PressureInsp}, New Object() {view.CboSTime, ParaNames.SoftStartTime}, New Object() {view.CboMaskTest, ParaNames.MaskTestTime}}
                row(0).SelectedIndex += 1
                wanted.Add(Device.DevicePara(row(1)).Min + row(0).SelectedIndex * Device.DevicePara(row(1)).VStep)
            Next
            ' An intro text with umlauts and sharp s goes out in the device's codes, the ones reading maps back.
            Device.DevicePara(ParaNames.IntroText).Value = "Schlaf gut, s" & Chr(252) & Chr(223) & " Gr" & Chr(252) & Chr(223) & "e aus K" & Chr(246) & "ln! "
            Device.DevicePara(ParaNames.IntroText).Changed = 1
            view.BtnSend.PerformClick()
            Assert.That(AllMessages(), [Is].Empty)
            Dim block As Byte() = File.ReadAllBytes(Path.Combine(monolevel, "parameters.bin"))
            Assert.That(New Integer() {block(17), block(18), block(19)}, [Is].EqualTo(wanted.ToArray()), "the device's pressure, soft start time and mask test time")
            Assert.That(New Integer() {block(77), block(78), block(82), block(83), block(91)}, [Is].EqualTo(New Integer() {129, 224, 129, 224, 148}), "the device's intro text")
        End Sub)
    End Sub

    ''' <summary>
    ''' On a MONOLEVEL: Restore Factory sends the expiration and inspiration slopes (factory value 3)
    ''' in the low four bits of their bytes (7 and 35 of the written block, 23 and 51 of the device's).
    ''' </summary>
    <Test, Order(14)>
    Public Sub RestoreFactory_OnAMonoLevel_TheSlopesFillTheirFourBits()
        OnAnotherDevice("monolevel", MONOLEVEL_PORT, Sub(monolevel As String)
            Assert.That(TypeOf prDeviceHandle Is MonoLevel, [Is].True)
            ClearMessages("Yes")
            frm.MnuRestoreFactory.PerformClick()
            Dim block As Byte() = File.ReadAllBytes(Path.Combine(monolevel, "parameters.bin"))
            Assert.That(New Integer() {block(23) And 15, block(51) And 15}, [Is].EqualTo(New Integer() {CInt(Device.DevicePara(ParaNames.SlopeExsp).Def), CInt(Device.DevicePara(ParaNames.SlopeInsp).Def)}), "the device's expiration and inspiration slopes")
        End Sub)
    End Sub

    ''' <summary>
    ''' On a MONOLEVEL: an intro text shorter than the device's 32 bytes, sent after a full one, is
    ''' sent whole, the rest of the field emptied (zeros), not left holding the end of the old text.
    ''' </summary>
    <Test, Order(15)>
    Public Sub Settings_OnAMonoLevel_AShortIntroTextReplacesTheWholeOldOne()
        OnAnotherDevice("monolevel", MONOLEVEL_PORT, Sub(monolevel As String)
            ClearMessages()
            frm.MnuDeviceSettings.PerformClick()
            Dim view As FrmSettings = prFrmSettings
            For Each text As String In New String() {"Schlafen Sie gut  SOMNOTEC Ltd. ", "Gute Nacht"}
                Device.DevicePara(ParaNames.IntroText).Value = text
                Device.DevicePara(ParaNames.IntroText).Changed = 1
                view.BtnSend.PerformClick()
            Next
            Dim block As Byte() = File.ReadAllBytes(Path.Combine(monolevel, "parameters.bin"))
            ' (Read back, the padded text differs from the short one sent: it stays marked changed.)
            view.BtnReset.PerformClick()
            Assert.That(System.Text.Encoding.ASCII.GetString(block, 64, 32), [Is].EqualTo("Gute Nacht".PadRight(32, Chr(0))), "the device's intro text")
        End Sub)
    End Sub

    ''' <summary>
    ''' On a MONOLEVEL: a PIN set in the Device Settings view and then emptied (no PIN) leaves the
    ''' device's four PIN bytes zero, which reading shows as no PIN.
    ''' </summary>
    <Test, Order(16)>
    Public Sub Settings_OnAMonoLevel_AnEmptiedPinReachesTheDevice()
        OnAnotherDevice("monolevel", MONOLEVEL_PORT, Sub(monolevel As String)
            ClearMessages()
            frm.MnuDeviceSettings.PerformClick()
            Dim view As FrmSettings = prFrmSettings
            Assert.That(view.TxtPINCode.Visible, [Is].True)
            view.TxtPINCode.Text = "1234"
            view.BtnSend.PerformClick()
            Assert.That(System.Text.Encoding.ASCII.GetString(File.ReadAllBytes(Path.Combine(monolevel, "parameters.bin")), 52, 4), [Is].EqualTo("1234"), "the device's PIN")
            view.TxtPINCode.Text = ""
            view.BtnSend.PerformClick()
            Dim block As Byte() = File.ReadAllBytes(Path.Combine(monolevel, "parameters.bin"))
            Assert.That(New Integer() {block(52), block(53), block(54), block(55)}, [Is].EqualTo(New Integer() {0, 0, 0, 0}), "the device's PIN")
            Assert.That(AllMessages(), [Is].Empty)
            Assert.That(view.TxtPINCode.Text, [Is].Empty, "the PIN read back")
        End Sub)
    End Sub

End Class
