
''' <summary>
''' The jobs that change the device (issue 11), against the stand-in device (stubs/device, a
''' VECTORETIAUTO of the VetT2 family): device parameters through the parameter popup (J4), the
''' blower and patient data (J5), delete memory and factory settings (J6) and times and counters
''' (J12). One FrmMain is started as the program starts it (ProgramHarness) and connected through
''' its own manual device search; the menu items are clicked with PerformClick.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA), NonParallelizable>
Public Class WriteDeviceTests

    Private Const PORT As String = "/dev/ttyUSB48"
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

    <Test, Order(7)>
    Public Sub Times_ServiceLevelOneSendsSerialNumberAndWarnsOfAWrongOne()
        ' Service level 1 through the login dialog, then the times and counters view.
        WithDialog(Of FrmService)(AddressOf frm.MnuLogin.PerformClick,
            Function(dialog)
                dialog.CboLevel.SelectedIndex = 1
                dialog.BtnOK.PerformClick()
                Return True
            End Function)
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


End Class
