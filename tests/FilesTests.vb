
''' <summary>
''' Data files: open a .csw (new block format and the old chunk format), a .csa SD
''' archive and a .csp preset, save / save as, presets. One FrmMain is started
''' as the program starts it; the menu items and toolbar buttons are clicked with PerformClick, and
''' the dialogs they open are worked like a user by a timer that runs in the dialog's own message
''' loop: the file dialogs get a file name typed and their Open/Save button pressed, the message
''' boxes are answered and their texts kept.
''' Test data: tests/data/autotrend.csw, a file the program wrote after reading the stand-in
''' AUTOTREND (stubs/device); the other files are made from it by the program's own writers or,
''' for the old chunk format that the program only reads, from the format. The online cases
''' (saving what was read from a device, presets) use the stand-in VECTORETIAUTO and need its pty
''' shim preloaded: LD_PRELOAD=/tmp/obdera-standin/libptyshim.so (stubs/device/run-device.sh
''' builds it). Needs an X display, MONO_IOMAP=all and the language files (src/Setup/install.sh,
''' run here when they are missing). The user's Documents/TRENDset/TRENDset.ini is set aside for
''' the run and put back afterwards.
''' </summary>
<TestFixture, Apartment(Threading.ApartmentState.STA), NonParallelizable>
Public Class FilesTests

    Private Const PORT As String = "/dev/ttyUSB46"
    Private Shared frm As FrmMain
    Private Shared repoRoot As String
    Private Shared workDir As String
    Private Shared storeDir As String
    Private Shared iniPath As String
    Private Shared savedIni As Byte()
    Private Shared answerer As Timer
    ''' <summary>Texts of the message boxes the program showed since the last Clear.</summary>
    Private Shared ReadOnly messages As New List(Of String)
    ''' <summary>Button pressed in the message boxes ("OK", "Yes", "No").</summary>
    Private Shared answer As String = "OK"
    ''' <summary>What is typed into the next file dialog (Nothing: Cancel, "": the suggested name).</summary>
    Private Shared typedFileName As String
    Private Shared deviceStarted As Boolean

    <OneTimeSetUp>
    Public Sub StartProgram()
        Dim dir As New DirectoryInfo(TestContext.CurrentContext.TestDirectory)
        While dir IsNot Nothing AndAlso Not File.Exists(Path.Combine(dir.FullName, "src", "Setup", "install.sh"))
            dir = dir.Parent
        End While
        Assume.That(dir, [Is].Not.Null, "src/Setup/install.sh not found")
        repoRoot = dir.FullName
        Dim common As String = Environment.GetFolderPath(Environment.SpecialFolder.CommonApplicationData)
        If Not File.Exists(Path.Combine(common, "TRENDset", "Languages", "English.Asw.Pap")) Then
            RunShell("sh """ & Path.Combine(repoRoot, "src", "Setup", "install.sh") & """")
        End If

        workDir = Path.Combine(Path.GetTempPath(), "obdera-filestests")
        If Directory.Exists(workDir) Then Directory.Delete(workDir, True)
        Directory.CreateDirectory(workDir)
        ' Without StandardStoragePath.ini beside the program the storage folder is Documents\TRENDset.
        storeDir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "TRENDset")

        iniPath = Path.Combine(storeDir, "TRENDset.ini")
        If File.Exists(iniPath) Then savedIni = File.ReadAllBytes(iniPath)
        Directory.CreateDirectory(storeDir)
        File.Copy(Path.Combine(TestContext.CurrentContext.TestDirectory, "TRENDset.ini"), iniPath, True)
        ' The log configuration the installed program copies there as well (the program's log).
        If Not File.Exists(Path.Combine(storeDir, "TRENDset.exe.config")) Then
            File.Copy(Path.Combine(TestContext.CurrentContext.TestDirectory, "TRENDset.exe.config"), Path.Combine(storeDir, "TRENDset.exe.config"))
        End If

        answerer = New Timer()
        answerer.Interval = 150
        AddHandler answerer.Tick, AddressOf AnswerDialogs
        answerer.Start()

        frm = New FrmMain()
        ' What showing the main window does before Shown: the handle, then Load (views, menus).
        Dim handle As IntPtr = frm.Handle
        GetType(FrmMain).GetMethod("FrmMain_Load", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {frm, EventArgs.Empty})
    End Sub

    <OneTimeTearDown>
    Public Sub StopProgram()
        If frm IsNot Nothing AndAlso Not frm.IsDisposed Then
            frm.LoadingCanceledByUser = True
            Try
                If devicelog.DeviceModel.getInstance().PortCommunication IsNot Nothing Then devicelog.DeviceModel.getInstance().PortCommunication.close()
            Catch
            End Try
            frm.Dispose()
        End If
        If answerer IsNot Nothing Then answerer.Dispose()
        If savedIni IsNot Nothing Then
            File.WriteAllBytes(iniPath, savedIni)
        End If
        If deviceStarted Then
            RunShell("STANDIN_WORK=" & Path.Combine(workDir, "standin") & " """ & Path.Combine(repoRoot, "stubs", "device", "run-device.sh") & """ --stop --port " & PORT)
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

    ''' <summary>
    ''' Works the dialogs the program shows: a file dialog (OpenFileDlg or SaveFileDlg) gets
    ''' typedFileName typed and its Open/Save button pressed; a message box is answered with the
    ''' button named in answer and its text is kept.
    ''' </summary>
    Private Shared Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        Try
            Dim fileDialogs As FileDialog() = New FileDialog() {}
            If frm IsNot Nothing Then fileDialogs = New FileDialog() {frm.OpenFileDlg, frm.SaveFileDlg}
            For Each dialog As FileDialog In fileDialogs
                If dialog Is Nothing Then Continue For
                Dim button As Button = CType(GetType(FileDialog).GetField("openSaveButton", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), Button)
                If button Is Nothing OrElse button.FindForm() Is Nothing OrElse Not button.FindForm().Visible Then Continue For
                If typedFileName Is Nothing Then
                    button.FindForm().Close()
                ElseIf typedFileName = "" Then
                    ' the name the program suggests
                    typedFileName = Nothing
                    button.PerformClick()
                Else
                    Dim nameBox As ComboBox = CType(GetType(FileDialog).GetField("fileNameComboBox", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog), ComboBox)
                    nameBox.Text = typedFileName
                    typedFileName = Nothing
                    button.PerformClick()
                End If
                Return
            Next
            For Each openForm As Form In Application.OpenForms
                If openForm.GetType().Name = "MessageBoxForm" AndAlso openForm.Visible Then
                    Dim text As String = CStr(openForm.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(openForm))
                    SyncLock messages
                        messages.Add(text)
                    End SyncLock
                    For Each ctl As Control In openForm.Controls
                        If TypeOf ctl Is Button AndAlso ctl.Text.Replace("&", "") = answer Then
                            DirectCast(ctl, Button).PerformClick()
                            Return
                        End If
                    Next
                    openForm.Close()
                    Return
                End If
            Next
        Catch ex As Exception
            SyncLock messages
                messages.Add("(answerer: " & ex.Message & ")")
            End SyncLock
        End Try
    End Sub

    ''' <summary>Runs a click with the next file dialog answered by fileName and the messages answered by pressed.</summary>
    Private Shared Sub ClickWithFile(ByVal click As Action, ByVal fileName As String, Optional ByVal pressed As String = "OK")
        SyncLock messages
            messages.Clear()
        End SyncLock
        answer = pressed
        typedFileName = fileName
        click()
        typedFileName = Nothing
    End Sub

    Private Shared Function AllMessages() As String
        SyncLock messages
            Return String.Join(" | ", messages.ToArray())
        End SyncLock
    End Function

    Private Shared ReadOnly Property CurrentDevice As devicedef.BreathDevice
        Get
            Return devicelog.DeviceModel.getInstance().CurrentDevice
        End Get
    End Property

    ''' <summary>
    ''' The days the therapy calendar shows: date and duration of each therapy day and each
    ''' compliance day, once the loader has interpreted them.
    ''' </summary>
    Private Shared Function TherapyDays() As List(Of String)
        Dim days As New List(Of String)
        Dim count As Func(Of Integer) =
            Function()
                If CurrentDevice Is Nothing OrElse CurrentDevice.DeviceLogs Is Nothing Then Return 0
                Return CurrentDevice.DeviceLogs.getTherapyDaysList(True).Count + CurrentDevice.DeviceLogs.ComplianceDaysList.Count
            End Function
        Wait(20000, Function() count() > 0)
        ' The loader thread may still add days: wait until the count stays.
        Dim last As Integer = -1
        While count() <> last
            last = count()
            Wait(1000)
        End While
        If CurrentDevice Is Nothing Then Return days
        For Each day As devicelog.ComplianceDay In CurrentDevice.DeviceLogs.getTherapyDaysList(True)
            days.Add("therapy " & day.Start.ToString("yyyy-MM-dd") & " " & day.Duration.ToString())
        Next
        For Each day As devicelog.ComplianceDay In CurrentDevice.DeviceLogs.ComplianceDaysList
            days.Add("compliance " & day.Start.ToString("yyyy-MM-dd") & " " & day.Duration.ToString())
        Next
        Return days
    End Function

    ''' <summary>A copy of the program-written AUTOTREND file in the work folder.</summary>
    Private Shared Function CopyOfAutotrend(ByVal name As String) As String
        Dim target As String = Path.Combine(workDir, name)
        File.Copy(Path.Combine(repoRoot, "tests", "data", "autotrend.csw"), target, True)
        Return target
    End Function

    ''' <summary>The blocks of a new-format file: tag and data, in file order (the 0x2BC checksum left out).</summary>
    Private Shared Function ReadBlocks(ByVal path As String) As List(Of KeyValuePair(Of Short, Byte()))
        Dim blocks As New List(Of KeyValuePair(Of Short, Byte()))
        Dim data As Byte() = File.ReadAllBytes(path)
        Dim position As Integer = 0
        While position < data.Length
            Dim tag As Short = BitConverter.ToInt16(data, position)
            If tag = 700 Then Exit While
            Dim length As Integer = BitConverter.ToInt32(data, position + 2)
            Dim block(length - 1) As Byte
            Array.Copy(data, position + 6, block, 0, length)
            blocks.Add(New KeyValuePair(Of Short, Byte())(tag, block))
            position += 6 + length
        End While
        Return blocks
    End Function

    ''' <summary>
    ''' The same blocks in the old chunk format that OpenCswFile reads: tag, length - 1, data; then
    ''' chunk 700 with the sum of all tags (700 included), length fields and data bytes. FileID
    ''' carries file version 2.
    ''' </summary>
    Private Shared Sub WriteOldFormat(ByVal blocks As List(Of KeyValuePair(Of Short, Byte())), ByVal path As String, ByVal sumOffset As Integer)
        Using writer As New BinaryWriter(File.Create(path))
            Dim sum As Long = 700
            For Each block As KeyValuePair(Of Short, Byte()) In blocks
                Dim data As Byte() = CType(block.Value.Clone(), Byte())
                If block.Key = 108 Then
                    data(0) = 2 : data(1) = 0 : data(2) = 0
                End If
                writer.Write(block.Key)
                writer.Write(data.Length - 1)
                writer.Write(data)
                sum += block.Key + data.Length - 1
                For Each b As Byte In data
                    sum += b
                Next
            Next
            writer.Write(CShort(700))
            writer.Write(CInt(sum + sumOffset))
        End Using
    End Sub

    Private Shared Sub CloseAll()
        ClickWithFile(AddressOf frm.MnuClose.PerformClick, Nothing, "No")
        Assert.That(CurrentDevice, [Is].Null, "the session is closed")
    End Sub

    ''' <summary>Connects the stand-in VECTORETIAUTO through the program's manual search (its port dialog).</summary>
    Private Shared Sub ConnectStandIn()
        Assume.That(Environment.GetEnvironmentVariable("LD_PRELOAD"), [Is].Not.Null.And.Contains("ptyshim"), "the stand-in's pty shim must be preloaded")
        If Not deviceStarted Then
            RunShell("STANDIN_WORK=" & Path.Combine(workDir, "standin") & " """ & Path.Combine(repoRoot, "stubs", "device", "run-device.sh") & """ vett2 --port " & PORT & " --background --quiet")
            deviceStarted = True
            Assume.That(File.Exists(PORT), [Is].True, "the stand-in did not start")
        End If
        If CurrentDevice IsNot Nothing AndAlso CurrentDevice.OnlineState = devicedef.OnlineState.ONLINE Then Return
        Dim chosen As Boolean = False
        Dim portDialog As New Timer()
        portDialog.Interval = 200
        AddHandler portDialog.Tick,
            Sub()
                For Each openForm As Form In Application.OpenForms
                    Dim dialog As FrmComPorts = TryCast(openForm, FrmComPorts)
                    If dialog IsNot Nothing AndAlso dialog.Visible AndAlso Not chosen Then
                        For i As Integer = 0 To dialog.CboComPorts.Items.Count - 1
                            If CStr(dialog.CboComPorts.Items(i)).StartsWith(PORT) Then dialog.CboComPorts.SelectedIndex = i
                        Next
                        chosen = True
                        ' OK closes the dialog, which changes OpenForms: no further step.
                        dialog.BtnOK.PerformClick()
                        Return
                    End If
                Next
            End Sub
        portDialog.Start()
        Try
            ClickWithFile(AddressOf frm.MnuMSearch.PerformClick, Nothing, "OK")
        Finally
            portDialog.Dispose()
        End Try
        Assume.That(CurrentDevice, [Is].Not.Null, "the stand-in was not connected: " & AllMessages())
        Assert.That(CurrentDevice.OnlineState, [Is].EqualTo(devicedef.OnlineState.ONLINE))
    End Sub

#End Region

    ''' <summary>
    ''' File - Open with a .csw of the new block format creates the device from the file and
    ''' shows its therapy days, offline, with the file named in the title.
    ''' </summary>
    <Test, Order(1)>
    Public Sub MnuOpen_NewCsw_CreatesDeviceAndShowsTherapyDaysOffline()
        Dim opened As String = CopyOfAutotrend("opened.csw")
        ClickWithFile(AddressOf frm.MnuOpen.PerformClick, opened)

        Assert.That(CurrentDevice, [Is].Not.Null, "no device from the file: " & AllMessages())
        Assert.That(CurrentDevice.ID, [Is].EqualTo("AUTOTREND"))
        Assert.That(CurrentDevice.OnlineState, [Is].EqualTo(devicedef.OnlineState.OFFLINE))
        Assert.That(TypeOf prDeviceHandle Is AutoTREND1700, [Is].True)
        Assert.That(TherapyDays().Count, [Is].GreaterThan(10), "therapy days of the file")
        Assert.That(frm.Text, Does.EndWith("opened.csw"))
        Assert.That(frm.MnuSaveAs.Enabled, [Is].True)
        Assert.That(frm.MnuSave.Enabled, [Is].False)
    End Sub

    ''' <summary>
    ''' The old chunk format (file version up to 2, OpenCswFile) opened from the toolbar gives
    ''' the same device and days as the new format of the same data; an archive (.csa) written by
    ''' the program's archive writer from an SD file opens to the same days as well.
    ''' </summary>
    <Test, Order(2)>
    Public Sub OldFormatAndArchive_OpenToTheSameDays()
        Dim newPath As String = CopyOfAutotrend("new.csw")
        ClickWithFile(AddressOf frm.TSButtonOpen.PerformClick, newPath)
        Dim expected As List(Of String) = TherapyDays()
        Assert.That(expected.Count, [Is].GreaterThan(10))

        Dim oldPath As String = Path.Combine(workDir, "old.csw")
        WriteOldFormat(ReadBlocks(newPath), oldPath, 0)
        ClickWithFile(AddressOf frm.TSButtonOpen.PerformClick, oldPath)
        Assert.That(CurrentDevice, [Is].Not.Null, "old format not opened: " & AllMessages())
        Assert.That(CurrentDevice.ID, [Is].EqualTo("AUTOTREND"))
        Assert.That(CurrentDevice.OnlineState, [Is].EqualTo(devicedef.OnlineState.OFFLINE))
        Assert.That(TherapyDays(), [Is].EqualTo(expected), "old format")

        ' An SD file (DATnnnnn.csw) opened, then packed by the program's archive writer.
        Dim sdFolder As String = Path.Combine(workDir, "sd")
        Directory.CreateDirectory(sdFolder)
        Dim datPath As String = Path.Combine(sdFolder, "DAT00001.csw")
        File.Copy(newPath, datPath, True)
        ClickWithFile(AddressOf frm.MnuOpen.PerformClick, datPath)
        Dim archive As String = Path.Combine(workDir, "archive.csa")
        Assert.That(DeviceFileData.RunningInstance.SaveSDArchiveInformation(archive), [Is].True)
        ClickWithFile(AddressOf frm.MnuOpen.PerformClick, archive)
        Assert.That(CurrentDevice, [Is].Not.Null, "archive not opened: " & AllMessages())
        Assert.That(DeviceFileData.RunningInstance.CurrentPatient.getDATfileList().Count, [Is].EqualTo(1))
        ' In an archive the file counts as SD card data (file version 5): the same days, each
        ' once, whether from the therapy or the compliance memory.
        Dim datesOf As Func(Of List(Of String), List(Of String)) =
            Function(list) list.ConvertAll(Function(d) d.Substring(d.IndexOf(" "c) + 1)).Distinct().OrderBy(Function(d) d).ToList()
        Assert.That(datesOf(TherapyDays()), [Is].EqualTo(datesOf(expected)), "archive")
    End Sub

    ''' <summary>
    ''' A file whose checksum does not match (new and old format) and a file of another type
    ''' give the program's own messages and open nothing.
    ''' </summary>
    <Test, Order(3)>
    Public Sub WrongChecksumOrOtherType_GiveProgramsMessage()
        Dim broken As Byte() = File.ReadAllBytes(Path.Combine(repoRoot, "tests", "data", "autotrend.csw"))
        broken(5000) = CByte(broken(5000) Xor &H55)
        Dim brokenPath As String = Path.Combine(workDir, "broken.csw")
        File.WriteAllBytes(brokenPath, broken)
        ClickWithFile(AddressOf frm.MnuOpen.PerformClick, brokenPath)
        Assert.That(AllMessages(), [Is].EqualTo("The file could not be opened."))
        Assert.That(CurrentDevice, [Is].Null)

        Dim oldPath As String = Path.Combine(workDir, "oldbroken.csw")
        WriteOldFormat(ReadBlocks(CopyOfAutotrend("forold.csw")), oldPath, 1)
        ClickWithFile(AddressOf frm.MnuOpen.PerformClick, oldPath)
        Assert.That(AllMessages(), [Is].EqualTo("The file could not be opened."))
        Assert.That(CurrentDevice, [Is].Null)

        Dim textPath As String = Path.Combine(workDir, "notes.txt")
        File.WriteAllText(textPath, "not a therapy file")
        ClickWithFile(AddressOf frm.MnuOpen.PerformClick, textPath)
        Assert.That(AllMessages(), [Is].EqualTo("Unknown file format"))
        Assert.That(CurrentDevice, [Is].Null)
    End Sub

    ''' <summary>
    ''' What was read from the device is saved with File - Save as into the storage folder (the
    ''' documents folder here); Save from the toolbar writes it again; after closing, the saved file
    ''' opens again with the same therapy days.
    ''' </summary>
    <Test, Order(4)>
    Public Sub SaveAsFromDevice_ThenReopen_ShowsSameTherapyDays()
        ConnectStandIn()
        Dim online As List(Of String) = TherapyDays()
        Assert.That(online.Count, [Is].GreaterThan(10), "therapy days read from the device")

        Dim saved As String = Path.Combine(storeDir, "filestests-device.csw")
        If File.Exists(saved) Then File.Delete(saved)
        ClickWithFile(AddressOf frm.MnuSaveAs.PerformClick, "filestests-device.csw", "Yes")
        Assert.That(frm.SaveFileDlg.InitialDirectory.Replace("\", "/"), [Is].EqualTo(storeDir))
        Assert.That(File.Exists(saved), [Is].True, "saved into the storage folder: " & AllMessages())
        Dim firstWrite As DateTime = File.GetLastWriteTimeUtc(saved)

        ' Save overwrites the file chosen last, without a dialog.
        Threading.Thread.Sleep(1100)
        ClickWithFile(AddressOf frm.TSButtonSave.PerformClick, Nothing)
        Assert.That(File.GetLastWriteTimeUtc(saved), [Is].GreaterThan(firstWrite), "Save wrote the file again")

        CloseAll()
        ClickWithFile(AddressOf frm.MnuOpen.PerformClick, saved)
        Assert.That(CurrentDevice, [Is].Not.Null, AllMessages())
        Assert.That(CurrentDevice.OnlineState, [Is].EqualTo(devicedef.OnlineState.OFFLINE))
        Assert.That(TherapyDays(), [Is].EqualTo(online))
        CloseAll()
    End Sub

    ''' <summary>
    ''' Offline, Save as copies the opened file; the copy opens to the same days. Saving is
    ''' refused while the realtime monitoring runs is not reachable offline; with nothing open, Save
    ''' and Save as do nothing.
    ''' </summary>
    <Test, Order(5)>
    Public Sub SaveAsOffline_CopiesOpenedFile()
        CloseAll()
        ClickWithFile(AddressOf frm.MnuSaveAs.PerformClick, Path.Combine(workDir, "nothing.csw"))
        Assert.That(File.Exists(Path.Combine(workDir, "nothing.csw")), [Is].False, "nothing open, nothing saved")

        Dim source As String = CopyOfAutotrend("source.csw")
        ClickWithFile(AddressOf frm.MnuOpen.PerformClick, source)
        Dim expected As List(Of String) = TherapyDays()
        Dim copy As String = Path.Combine(workDir, "copy.csw")
        ClickWithFile(AddressOf frm.MnuSaveAs.PerformClick, copy, "Yes")
        Assert.That(File.ReadAllBytes(copy), [Is].EqualTo(File.ReadAllBytes(source)))
        CloseAll()
        ClickWithFile(AddressOf frm.MnuOpen.PerformClick, copy)
        Assert.That(TherapyDays(), [Is].EqualTo(expected))
        CloseAll()
    End Sub

    ''' <summary>
    ''' File - Save preset writes the connected device's parameters as a .csp under the name
    ''' the program suggests into the storage folder's Presets; the device's start pressure is then
    ''' changed (parameter popup, Send); opening the preset while online sets the saved pressure
    ''' again and Send writes it to the device, which the program's read-back confirms.
    ''' </summary>
    <Test, Order(6)>
    Public Sub SavePreset_ThenOpenOnline_AppliesItsParametersToTheDevice()
        ConnectStandIn()
        Assert.That(frm.MnuSavePreset.Visible, [Is].True, "Save preset offered for the VetT2 family")
        Dim press As Integer = CInt(Device.DevicePara(ParaNames.StartPress).Value)
        Dim presets As String = Path.Combine(storeDir, "Presets")
        If Directory.Exists(presets) Then Directory.Delete(presets, True)
        ClickWithFile(AddressOf frm.MnuSavePreset.PerformClick, "", "Yes")
        Assert.That(frm.SaveFileDlg.InitialDirectory.Replace("\", "/"), [Is].EqualTo(presets))
        Dim saved As String() = Directory.GetFiles(presets)
        Assert.That(saved.Length, [Is].EqualTo(1), "preset written: " & AllMessages())
        Assert.That(saved(0), Does.EndWith(".csp"), "the suggested name with the preset's extension")
        Assert.That(ReadBlocks(saved(0)).ConvertAll(Function(b) b.Key), [Is].EqualTo(New Short() {108, 109, 110}))

        Dim stateDir As String = Path.Combine(workDir, "standin", Path.GetFileName(PORT), "state-vett2")
        Dim presetBlock As Byte() = File.ReadAllBytes(Path.Combine(stateDir, "parameters.bin"))

        ' The device's start pressure and its apnoea alarm (byte 197, behind the inspiration
        ' times, which this software has not) changed since.
        frm.TSButtonParaPopup.PerformClick()
        prFrmParameterPopup.CboPress1.SelectedIndex += 2
        Dim apnea As Device.Parameter = Device.DevicePara(ParaNames.AlarmApnea)
        Deklarationen.prDeviceHandle.saveParaChanges(ParaNames.AlarmApnea, If(apnea.Value = apnea.Min, 1, 0))
        prFrmParameterPopup.BtnSend.PerformClick()
        prFrmParameterPopup.Close()
        Dim block As Byte() = File.ReadAllBytes(Path.Combine(stateDir, "parameters.bin"))
        Assert.That(block(33) + 256 * block(34), [Is].Not.EqualTo(press))
        Assert.That(block(197), [Is].Not.EqualTo(presetBlock(197)))

        ClickWithFile(AddressOf frm.MnuOpen.PerformClick, saved(0), "No")
        Assert.That(CurrentDevice.OnlineState, [Is].EqualTo(devicedef.OnlineState.ONLINE), "a preset keeps the device online")
        Assert.That(CInt(Device.DevicePara(ParaNames.StartPress).Value), [Is].EqualTo(press), "the preset's pressure")
        Assert.That(Device.DevicePara(ParaNames.StartPress).Changed, [Is].EqualTo(1), "to be sent")
        frm.TSButtonParaPopup.PerformClick()
        ClickWithFile(AddressOf prFrmParameterPopup.BtnSend.PerformClick, Nothing)
        prFrmParameterPopup.Close()
        Assert.That(AllMessages(), [Is].Empty)
        block = File.ReadAllBytes(Path.Combine(stateDir, "parameters.bin"))
        Assert.That(block(33) + 256 * block(34), [Is].EqualTo(press), "the device's parameter block")
        Assert.That(block.Skip(8), [Is].EqualTo(presetBlock.Skip(8)), "every preset value (the clock left out)")
        Assert.That(Device.DevicePara(ParaNames.StartPress).Changed, [Is].EqualTo(0), "confirmed by the read-back")
        CloseAll()
        Assert.That(frm.MnuSavePreset.Visible, [Is].False, "no Save preset without a device")
    End Sub

End Class
