
''' <summary>
''' The firmware update (issue 11, J21) against the stand-in device (stubs/device, a VECTORETIAUTO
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
        WithDialog(Of FrmService)(AddressOf frm.MnuLogin.PerformClick,
            Function(dialog)
                dialog.CboLevel.SelectedIndex = 1
                dialog.BtnOK.PerformClick()
                Return True
            End Function)
        Assert.That(frm.MnuUpdate.Visible, [Is].True, "service level 1 shows Update")
        updateDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), ProgName, "Update")
    End Sub

    <OneTimeTearDown>
    Public Sub StopProgramAndDevice()
        If updateDir IsNot Nothing AndAlso Directory.Exists(updateDir) Then Directory.Delete(updateDir, True)
        StopProgram(frm)
        StopStandIn(PORT, Path.Combine(Path.GetTempPath(), "obdera-updatetests"))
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

End Class

' TEMPORARY: the scaffolding of WriteDeviceTests until tests/ProgramHarness.vb lands on main.
Public Module UpdateTestsScaffolding
    Private ReadOnly messages As New List(Of String)
    Private answer As String = "Yes"
    Private closer As Timer
    Private iniPath As String
    Private savedIni As Byte()

    Public Function RepoRoot() As String
        Dim dir As New DirectoryInfo(TestContext.CurrentContext.TestDirectory)
        While dir IsNot Nothing AndAlso Not File.Exists(Path.Combine(dir.FullName, "src", "Setup", "install.sh"))
            dir = dir.Parent
        End While
        Return dir.FullName
    End Function

    Public Sub RunShell(ByVal command As String)
        Dim info As New ProcessStartInfo("bash", "-c '" & command.Replace("'", "'\''") & " >/dev/null 2>&1'")
        info.UseShellExecute = False
        Using p As Process = Process.Start(info)
            p.WaitForExit(180000)
        End Using
    End Sub

    Public Function StartStandIn(ByVal device As String, ByVal port As String, ByVal workDir As String, Optional ByVal options As String = "") As String
        RunShell("STANDIN_WORK=" & workDir & " """ & Path.Combine(RepoRoot(), "stubs", "device", "run-device.sh") & """ " & device & " --port " & port & " --background --quiet " & options)
        Assume.That(File.Exists(port), [Is].True, "the stand-in did not start")
        Return Path.Combine(workDir, Path.GetFileName(port), "state-" & device)
    End Function

    Public Sub StopStandIn(ByVal port As String, ByVal workDir As String)
        RunShell("STANDIN_WORK=" & workDir & " """ & Path.Combine(RepoRoot(), "stubs", "device", "run-device.sh") & """ --stop --port " & port)
    End Sub

    Public Function StartProgram() As FrmMain
        Dim common As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        If Not File.Exists(Path.Combine(common, "TRENDset", "Languages", "English.Asw.Pap")) Then
            RunShell("sh """ & Path.Combine(RepoRoot(), "src", "Setup", "install.sh") & """")
        End If
        iniPath = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "TRENDset", "TRENDset.ini")
        If File.Exists(iniPath) Then savedIni = File.ReadAllBytes(iniPath)
        Directory.CreateDirectory(Path.GetDirectoryName(iniPath))
        File.Copy(Path.Combine(TestContext.CurrentContext.TestDirectory, "TRENDset.ini"), iniPath, True)
        closer = New Timer()
        closer.Interval = 150
        AddHandler closer.Tick, AddressOf AnswerMessageBoxes
        closer.Start()
        Dim frm As New FrmMain()
        Dim handle As IntPtr = frm.Handle
        GetType(FrmMain).GetMethod("FrmMain_Load", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {frm, EventArgs.Empty})
        Dim shownHandler As [Delegate] = [Delegate].CreateDelegate(GetType(EventHandler), frm, "FrmMain_Shown")
        GetType(Form).GetEvent("Shown").RemoveEventHandler(frm, shownHandler)
        frm.Show()
        frm.LoadingCanceledByUser = True
        Dim join As New Threading.Thread(AddressOf frm.m_DeviceSearcher.joinWithAllSearchingThreads)
        join.Start()
        join.Join(60000)
        frm.LoadingCanceledByUser = False
        Return frm
    End Function

    Public Sub ConnectManually(ByVal frm As FrmMain, ByVal port As String)
        WithDialog(Of FrmComPorts)(AddressOf frm.MnuMSearch.PerformClick,
            Function(dialog)
                For i As Integer = 0 To dialog.CboComPorts.Items.Count - 1
                    If CStr(dialog.CboComPorts.Items(i)).StartsWith(port) Then dialog.CboComPorts.SelectedIndex = i
                Next
                dialog.BtnOK.PerformClick()
                Return True
            End Function)
        Assert.That(devicelog.DeviceModel.getInstance().CurrentDevice, [Is].Not.Null, "no device connected")
    End Sub

    Public Sub StopProgram(ByVal frm As FrmMain)
        If frm IsNot Nothing AndAlso Not frm.IsDisposed Then
            frm.LoadingCanceledByUser = True
            Try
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
    End Sub

    Private Sub AnswerMessageBoxes(ByVal sender As Object, ByVal e As EventArgs)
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
    End Sub

    Public Sub ClearMessages(Optional ByVal pressed As String = "OK")
        SyncLock messages
            messages.Clear()
        End SyncLock
        answer = pressed
    End Sub

    Public Function AllMessages() As String
        SyncLock messages
            Return String.Join(" | ", messages.ToArray())
        End SyncLock
    End Function

    Public Function WithDialog(Of T As Form)(ByVal click As Action, ByVal work As Func(Of T, Boolean), Optional ByVal timeoutMs As Integer = 25000) As T
        Dim seen As T = Nothing
        Dim failure As Exception = Nothing
        Dim started As DateTime = DateTime.Now
        Dim timer As New Timer()
        timer.Interval = 200
        AddHandler timer.Tick,
            Sub()
                For Each openForm As Form In Application.OpenForms
                    If TypeOf openForm Is T AndAlso openForm.Visible Then
                        seen = DirectCast(openForm, T)
                        Dim done As Boolean = True
                        Try
                            done = work(seen) OrElse (DateTime.Now - started).TotalMilliseconds > timeoutMs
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
End Module
