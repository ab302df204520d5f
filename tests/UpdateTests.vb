
''' <summary>
''' The firmware update against the stand-in device (stubs/device, a VECTORETIAUTO
''' with its updater): FrmMain started as the program starts it, connected to the stand-in, logged
''' in at service level 1 (which shows Update), Update clicked and the update run in FrmUpdate with
''' an update file in the folder the updater reads (Documents/TRENDset/Update). The program's
''' message boxes are answered Yes by a timer.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA), NonParallelizable>
Public Class UpdateTests

    Private Const PORT As String = "/dev/ttyUSB61"
    Private Shared frm As FrmMain
    Private Shared stateDir As String
    Private Shared updateDir As String
    ''' <summary>The device the updater identified last.</summary>
    Private Shared identified As devicedef.BreathDevice

    <OneTimeSetUp>
    Public Sub StartProgramAndDevice()
        stateDir = StartStandIn("vett2", PORT, Path.Combine(Path.GetTempPath(), "obdera-updatetests"))
        frm = StartProgram()
        ConnectManually(frm, PORT)
        Login(frm, 1)
        Assert.That(frm.MnuUpdate.Visible, [Is].True, "service level 1 shows Update")
        updateDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ProgName, "Update")
    End Sub

    <OneTimeTearDown>
    Public Sub StopProgramAndDevice()
        If updateDir IsNot Nothing AndAlso Directory.Exists(updateDir) Then Directory.Delete(updateDir, True)
        StopProgram(frm)
        StandInCommand("--stop", PORT, Path.Combine(Path.GetTempPath(), "obdera-updatetests"))
    End Sub

    ''' <summary>
    ''' Writes the image as the only update file: Intel HEX records of 32 bytes behind the meta
    ''' lines FileTools reads (stubs/UtilLibrary/FileTools.vb).
    ''' </summary>
    Private Shared Sub WriteUpdateFile(ByVal image As Byte(), ByVal firmware As String, ByVal devices As String)
        If Directory.Exists(updateDir) Then Directory.Delete(updateDir, True)
        Directory.CreateDirectory(updateDir)
        Dim text As New Text.StringBuilder()
        text.AppendLine(";Firmware=" & firmware)
        text.AppendLine(";AllowedVersionFrom=2.000")
        text.AppendLine(";AllowedVersionUntil=2.999")
        text.AppendLine(";AllowedDevices=" & devices)
        For address As Integer = 0 To image.Length - 1 Step 32
            Dim record As New List(Of Byte) From {32, CByte(address >> 8), CByte(address And &HFF), 0}
            record.AddRange(image.Skip(address).Take(32))
            record.Add(CByte((256 - record.Sum(Function(b) CInt(b)) Mod 256) Mod 256))
            text.AppendLine(":" & String.Concat(record.Select(Function(b) b.ToString("X2"))))
        Next
        text.AppendLine(":00000001FF")
        File.WriteAllText(Path.Combine(updateDir, devices & "_" & firmware & ".hex"), text.ToString())
    End Sub

    ''' <summary>Update clicked, the search awaited, Start pressed, the run awaited.</summary>
    Private Shared Function RunUpdate() As FrmUpdate
        ClearMessages("Yes")
        Dim started As Boolean = False
        Return WithDialog(Of FrmUpdate)(AddressOf frm.MnuUpdate.PerformClick,
            Function(dialog)
                Dim start As Button = DirectCast(dialog.Controls.Find("BtnStart", True)(0), Button)
                If Not started Then
                    If Not start.Enabled Then Return False
                    start.PerformClick()
                    started = True
                    Return False
                End If
                ' Closing the form forgets the updater's device: it is kept here.
                identified = devicelog.DeviceModel.getInstance().Updater.CurrentDevice
                Return Not devicelog.DeviceModel.getInstance().Updater.IsUpdateRunning AndAlso start.Enabled
            End Function, 90000)
    End Function

    ''' <summary>The progress texts the update form shows.</summary>
    Private Shared Function Info(ByVal dialog As FrmUpdate) As String
        Return dialog.Controls.Find("TxtInfo", True)(0).Text
    End Function

    <Test>
    Public Sub Update_FileIsFlashedAndTheDeviceStartsWithTheNewVersion()
        ' The new firmware: the device's image with other code and version 2.135, its checksum.
        Dim image As Byte() = File.ReadAllBytes(Path.Combine(stateDir, "flash.bin"))
        For i As Integer = 0 To 255
            image(i) = CByte(i)
        Next
        BitConverter.GetBytes(2135).CopyTo(image, image.Length - 8)
        Dim sum As Integer = image.Take(image.Length - 2).Sum(Function(b) CInt(b)) And &HFFFF
        image(image.Length - 2) = CByte(sum And &HFF)
        image(image.Length - 1) = CByte(sum >> 8)
        WriteUpdateFile(image, "2.135", "VECTORETIAUTO")

        Dim dialog As FrmUpdate = RunUpdate()
        Assert.That(AllMessages(), Does.Contain(common.ResourceTools.getResourceString(PRFrmMain.BootLng, 24, "?")), "the program's confirmation")
        Assert.That(File.ReadAllBytes(Path.Combine(stateDir, "flash.bin")), [Is].EqualTo(image), "the device's flash")
        Assert.That(identified.SoftwareVersion, [Is].EqualTo(2.135F), "identified after the restart")
        Assert.That(Info(dialog), Does.Contain("2.135"))
    End Sub

    <Test>
    Public Sub Update_FileForAnotherDeviceIsRefused()
        Dim before As Byte() = File.ReadAllBytes(Path.Combine(stateDir, "flash.bin"))
        WriteUpdateFile(before, "2.990", "AUTOTREND")

        Dim dialog As FrmUpdate = RunUpdate()
        Assert.That(Info(dialog), Does.Contain(common.ResourceTools.getResourceString(PRFrmMain.BootLng, 17, "No valid update files were found.")), "no valid update file")
        Assert.That(AllMessages(), Does.Contain(common.ResourceTools.getResourceString(PRFrmMain.BootLng, 25, "?")), "the update failed")
        Assert.That(File.ReadAllBytes(Path.Combine(stateDir, "flash.bin")), [Is].EqualTo(before), "the device's flash")
        Assert.That(devicelog.DeviceModel.getInstance().Updater.ProcessorInUpdateMode, [Is].False, "the device runs its application again")
    End Sub

    <Test>
    Public Sub Update_ConfirmationAndProgressAreReadableInEachLanguage()
        For Each language As String In {"Deutsch", "English"}
            frm.MnuLanguage.MenuItems.Cast(Of MenuItem)().First(Function(item) item.Text = language).PerformClick()
            WriteUpdateFile(File.ReadAllBytes(Path.Combine(stateDir, "flash.bin")), "2.990", "AUTOTREND")
            Dim dialog As FrmUpdate = RunUpdate()
            ' A text that the language file gives as "-" is shown as "-", alone or before the step's result.
            Dim shown As New List(Of String)(Info(dialog).Split({vbCr, vbLf}, StringSplitOptions.RemoveEmptyEntries))
            shown.AddRange(AllMessages().Split({" | "}, StringSplitOptions.None))
            Assert.That(shown, Has.None.StartsWith("-"), language & ": " & String.Join(" / ", shown))
        Next
    End Sub

End Class
