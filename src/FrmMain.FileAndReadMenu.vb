' Handles the File menu, the exit and about entries, and the read commands of a partial main form:
' saving a session or SD archive, saving a preset, opening, printing, closing, and reading
' parameters or patient data from a device. Each handler checks the CurrentDevice of the
' DeviceModel singleton, and mostly its DataSource and OnlineState, to decide which branch runs.
' The read handlers engage the current port before asking IsAllChangesSaved and release it on
' their return and error paths. They raise SetProgressView and ShowProgressView, and
' CloseProgressView in a Finally block. GoOfflineAndClose is the shared teardown: it stops the
' requester, drops the current device, closes the port, resets the views and subforms, and deletes
' the temp folder.
Imports System.IO
Imports System.Runtime.InteropServices
Imports ObdeRa.common.ResourceTools
Imports System.Security.Permissions
Imports System.Threading
Imports ObdeRa.common
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports ObdeRa.devicemessage

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

#Region "Private Member"

#End Region

#Region "File Handling"
    ''' <summary>
    ''' Does nothing when no device is current. While realtime monitoring runs it only shows message
    ''' IniLng(58). Otherwise it takes one of three branches: online CPAP writes a .csw, online PDB
    ''' or SD writes a .csa archive, and any offline source copies the loaded file. Any exception is
    ''' logged and the resource message 64 is shown.
    ''' </summary>
    Public Sub MnuSaveAs_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuSaveAs.Click
        Try
            log.Info("User action:  MnuSaveAs_Click")
            If Not devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
                If devicelog.DeviceModel.getInstance.PortCommunication.RegularRequester.IsRealtimeRunning = False Then
                    ' If no standard storage location is configured (empty string), the default is
                    ' the Personal folder plus ProgName, for example "<Personal>\<ProgName>".
                    Dim Storelocation As String = getStandardStorageLocation()
                    If Storelocation = String.Empty Then
                        Storelocation = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\" & ProgName
                    End If
                    With devicelog.DeviceModel.getInstance.CurrentDevice
                        ' The CPAP test compares the DeviceGroup instance by reference, while the
                        ' PDB and SD tests below compare DataSource.Id. A source that matches none
                        ' of the branches leaves the dialog unopened.
                        If .DataSource Is DeviceGroup.CPAP And .OnlineState = OnlineState.ONLINE Then
                            SaveFileDlg.Filter = "csw (*.csw)|*.csw"
                            SaveFileDlg.InitialDirectory = Storelocation
                            ' The proposed name is "ID-LastName,FirstName.csw" from the saved
                            ' patient values. Without PatientPara the dialog keeps whatever
                            ' FileName it last had, which GoOfflineAndClose clears through
                            ' SaveFileDlg.Reset.
                            If Not (prDeviceHandle.PatientPara Is Nothing) Then
                                SaveFileDlg.FileName = prDeviceHandle.PatientPara(PatientNames.ID).saved & "-" & prDeviceHandle.PatientPara(PatientNames.LastName).saved & "," & prDeviceHandle.PatientPara(PatientNames.FirstName).saved & ".csw"
                            End If
                            If SaveFileDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                Storelocation = SaveFileDlg.FileName
                                'Saving the Data
                                Dim TempList As New ArrayList
                                ' SaveFile receives the items by position: FileID, DeviceID,
                                ' DeviceParameterData, Memory, PatientData. The preset save reuses
                                ' the first two slots and fills the rest differently.
                                TempList.Add(FileID)
                                TempList.Add(DeviceID)
                                TempList.Add(DeviceParameterData)
                                TempList.Add(Memory)
                                TempList.Add(PatientData)
                                SaveFile(Storelocation, TempList)
                                ' The flag is set only when SaveFile returned without throwing. An
                                ' exception jumps to the Catch and leaves PatDataSave unchanged.
                                prDeviceHandle.PatDataSave = True
                            End If
                        ElseIf (.DataSource.Id = DeviceGroupId.PDB Or .DataSource.Id = DeviceGroupId.SD_Device) And .OnlineState = OnlineState.ONLINE Then 'PDB- or SD-Online
                            ' Archives go into a THERAPY-SD_Archive subfolder of the storage
                            ' location, created on first use.
                            Dim storePath As String = Storelocation & "\" & "THERAPY-SD_Archive"
                            If Not Directory.Exists(storePath) Then
                                Directory.CreateDirectory(storePath)
                            End If
                            ' The name joins LastName, DeviceName and SerialNumber, skipping empty
                            ' parts, and then removes spaces. For example "Ab c", "D 1" and "77"
                            ' give "Abc_D1_77". With an empty serial a trailing underscore
                            ' remains: "Abc_D1_".
                            Dim archiveFileName As String = ""
                            If Not m_deviceFileData.CurrentPatient.LastName = String.Empty Then
                                archiveFileName = archiveFileName & m_deviceFileData.CurrentPatient.LastName & "_"
                            End If
                            If Not devicelog.DeviceModel.getInstance.CurrentDevice.DeviceName = String.Empty Then
                                archiveFileName = archiveFileName & devicelog.DeviceModel.getInstance.CurrentDevice.DeviceName & "_"
                            End If
                            If Not m_deviceFileData.CurrentPatient.SerialNumber = String.Empty Then
                                archiveFileName = archiveFileName & m_deviceFileData.CurrentPatient.SerialNumber
                            End If

                            archiveFileName = archiveFileName.Replace(" ", "")
                            SaveFileDlg.FileName = archiveFileName
                            SaveFileDlg.Filter = "csa (*.csa)|*.csa"
                            SaveFileDlg.InitialDirectory = storePath
                            If SaveFileDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                ' A False result is only logged; the user sees no message in this
                                ' case.
                                If m_deviceFileData.SaveSDArchiveInformation(SaveFileDlg.FileName) = False Then
                                    log.ErrorFormat("error while saving SD-Data-Archive in deviceDataClass.SaveSDPatientInformation ", "FrmMain.vb")
                                End If
                            End If
                        ElseIf (.DataSource Is DeviceGroup.CPAP Or .DataSource Is DeviceGroup.PDB Or .DataSource.Id = DeviceGroupId.SD_Device) And .OnlineState = OnlineState.OFFLINE Then
                            ' Offline, the file currently loaded from CurrentOfflinePath is
                            ' proposed under its own folder and name.
                            Dim currFileInfo As New FileInfo(m_deviceFileData.CurrentOfflinePath)
                            SaveFileDlg.InitialDirectory = currFileInfo.DirectoryName
                            SaveFileDlg.FileName = currFileInfo.Name
                            ' The filter follows the loaded file's extension. Any other extension
                            ' leaves the filter from the previous use of the dialog.
                            If currFileInfo.Extension = ".csw" Then
                                SaveFileDlg.Filter = "csw (*.csw)|*.csw"
                            ElseIf currFileInfo.Extension = ".csa" Then
                                SaveFileDlg.Filter = "csa (*.csa)|*.csa"
                            End If
                            If SaveFileDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                                If File.Exists(currFileInfo.FullName) Then
                                    ' The overwrite argument is True, so an existing target file
                                    ' is replaced without a further prompt beyond the dialog's
                                    ' own.
                                    File.Copy(currFileInfo.FullName, SaveFileDlg.FileName, True)
                                    log.InfoFormat("csw File copied from ProgPath: {0}   to ProgPath: {1} done in MnuSaveAs_Click", currFileInfo.FullName, SaveFileDlg.FileName)
                                Else
                                    ' Reached when the loaded file no longer exists on disk.
                                    ' Nothing is copied, and the user gets the same error text as
                                    ' for a failed save.
                                    MsgBox(getResourceString(PRFrmMain.IniLng, 64, "Fehler beim speichern"), MsgBoxStyle.Critical)
                                    log.Error("error tried to copy File from ProgPath: " & currFileInfo.FullName & "   to ProgPath: " & SaveFileDlg.FileName & "  in MnuSaveAs_Click")
                                End If
                            End If
                        End If
                    End With
                Else
                    ' Saving is refused while realtime monitoring runs.
                    MsgBox(PRFrmMain.IniLng(58), MsgBoxStyle.Critical)
                End If
            End If
        Catch exc As Exception
            log.Error("error, while tried to save file in MnuSaveAs Handler", exc)
            MsgBox(getResourceString(PRFrmMain.IniLng, 64, "Fehler beim speichern"), MsgBoxStyle.Critical)
        End Try
    End Sub

    ''' <summary>
    ''' Writes a .csp preset into a Presets subfolder. The name is built from the device name and a
    ''' version. The data comes from ParaSend, rebuilt with every parameter temporarily flagged as
    ''' changed.
    ''' </summary>
    Private Sub MnuSavePreset_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuSavePreset.Click
        Try
            Dim k As Integer
            log.Info("User action:  MnuSavePreset_Click")
            If Not devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
                Dim Storelocation As String = getStandardStorageLocation()
                If Storelocation = String.Empty Then
                    Storelocation = Environment.GetFolderPath(Environment.SpecialFolder.Personal) & "\" & ProgName
                End If
                Dim PresetPath = Storelocation & "\" & "Presets"
                If Not Directory.Exists(PresetPath) Then
                    Directory.CreateDirectory(PresetPath)
                End If
                ' For the listed Vectoret IDs an extra underscore follows the device name.
                ' Together with the underscore before the version this gives a double underscore,
                ' as in "NAME__2.150".
                Dim FilenNameType = ""
                If Not devicelog.DeviceModel.getInstance.CurrentDevice.DeviceName = String.Empty Then
                    FilenNameType = devicelog.DeviceModel.getInstance.CurrentDevice.DeviceName
                    Select Case devicelog.DeviceModel.getInstance.CurrentDevice.ID
                        Case AcceptedDevices.VECTORETAUTO.ID, AcceptedDevices.VECTORETFLEX.ID, AcceptedDevices.VECTORETS20.ID, AcceptedDevices.VECTORETST20.ID, AcceptedDevices.VECTORETST30.ID
                            FilenNameType = FilenNameType & "_"
                    End Select
                End If
                ' An SD_INIT source gets the "_SD_INIT" suffix instead of a version number.
                If devicelog.DeviceModel.getInstance.CurrentDevice.DataSource.Id = DeviceGroupId.SD_INIT Then
                    FilenNameType = FilenNameType & "_SD_INIT"
                ElseIf ParaNames.SalesVersion <> -1 Then
                    ' The SalesVersion parameter value is divided by 1000 and shown with three
                    ' decimals: 2150 gives 2.15, which formats as "2.150". When SalesVersion is
                    ' -1, the device's SoftwareVersion is formatted the same way.
                    FilenNameType = FilenNameType & "_" & Format(Device.DevicePara(ParaNames.SalesVersion).Value / 1000, "###0.000")
                Else
                    FilenNameType = FilenNameType & "_" & Format(devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion, "###0.000")
                End If
                ' Spaces are removed from the whole name, including any inside the device name.
                FilenNameType = FilenNameType.Replace(" ", "")
                ' With the extension: the version's dot ("_2.150") reads as an extension, which a
                ' dialog that adds only missing extensions keeps.
                SaveFileDlg.FileName = FilenNameType & ".csp"
                SaveFileDlg.Filter = "csp (*.csp)|*.csp"
                SaveFileDlg.InitialDirectory = PresetPath
                If SaveFileDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then
                    Storelocation = SaveFileDlg.FileName
                    'Saving the Data
                    Dim TempList As New ArrayList
                    TempList.Add(FileID)
                    TempList.Add(DeviceID)

                    ' ChangeFlags keeps each parameter's Changed value by index, so the loop below
                    ' can put them back after ParaSend is built.
                    Dim ChangeFlags(Device.DevicePara.Length - 1) As Object

                    ' Every parameter is set to Changed = 1 so the three calls that follow run as
                    ' if all parameters were modified.
                    For k = 0 To Device.DevicePara.Length - 1
                        ChangeFlags(k) = Device.DevicePara(k).Changed
                        Device.DevicePara(k).Changed = 1
                    Next
                    prDeviceHandle.IniParaSend()
                    prDeviceHandle.WriteParaSend()
                    writeServiceParasToPDB()
                    ' Restores the original flags, so the forced marking lasts only while ParaSend
                    ' is built for the preset.
                    For k = 0 To Device.DevicePara.Length - 1
                        Device.DevicePara(k).Changed = ChangeFlags(k)
                    Next
                    ' ParaSend fills slot three, and the two slots that hold Memory and
                    ' PatientData in a session file stay Nothing.
                    TempList.Add(ParaSend)
                    TempList.Add(Nothing)
                    TempList.Add(Nothing)
                    SaveFile(Storelocation, TempList)
                End If
            End If
        Catch exc As Exception
            log.Error("error, while tried to save preset file in MnuSavePreset Handler", exc)
            MsgBox(getResourceString(PRFrmMain.IniLng, 64, "Fehler beim speichern"), MsgBoxStyle.Critical)
        End Try
    End Sub

    Private Sub MnuOpen_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuOpen.Click
        log.Info("User action:  MnuOpen_Click")
        ' Choosing and loading the file is left entirely to OpenFile.
        OpenFile()
    End Sub

    Private Sub MnuPrint_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuPrint.Click
        log.Info("User action:  MnuPrint_Click")
        ' The printing view is shown modally over this form and is reused, not recreated, on each
        ' print.
        m_printingView.ShowDialog(Me)
    End Sub

    Private Sub MnuClose_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuClose.Click
        log.Info("User action:  MnuClose_Click")
        ' Closing goes through CheckPermissionToCloseAndClose rather than straight to the
        ' teardown.
        CheckPermissionToCloseAndClose()
    End Sub

    ''' <summary>
    ''' Runs the steps in order: cancel therapy-data loading, go offline, stop the SD watch timer,
    ''' then CloseAll on the file data. An exception at any step skips the remaining steps and is
    ''' only logged.
    ''' </summary>
    Private Sub CloseAndFreeAll()
        Try
            m_deviceFileData.cancelTherapieDataLoading()
            GoOfflineAndClose()
            m_SDwatchTimer.Stop()
            m_deviceFileData.CloseAll()
        Catch exc As Exception
            log.Error("error, while closing current Session in Method: CloseAndFreeAll" & exc.ToString)
        End Try
    End Sub

    ''' <summary>
    ''' Called from several places, including a failed parameter read, to return the form to its
    ''' offline state. Any exception stops the remaining steps and is only logged.
    ''' </summary>
    Public Sub GoOfflineAndClose()
        Try
            If Not devicelog.DeviceModel.getInstance() Is Nothing Then
                ' Log determination is cancelled first so it does not keep using the connection
                ' while it is shut down.
                devicelog.DeviceModel.getInstance().cancelLogsDetermining()
            End If
            ' The realtime timer is stopped only if it runs. The port is then engaged so
            ' stopComplete and close act on the current port.
            If devicelog.DeviceModel.getInstance.PortCommunication.RegularRequester.IsRealtimeRunning Then
                devicelog.DeviceModel.getInstance.PortCommunication.RegularRequester.stopTimer(True)
            End If
            devicelog.DeviceModel.getInstance.PortCommunication.engageCurPort()
            devicelog.DeviceModel.getInstance.PortCommunication.RegularRequester.stopComplete(True)
            If Not devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
                ' Statistics are cleared and CurrentDevice set to Nothing before
                ' UpdateEZM_StatisticViews, so the views refresh with no device.
                devicelog.DeviceModel.getInstance.CurrentDevice.DeviceLogs.StatisticModel.clearStatistic()
                devicelog.DeviceModel.getInstance.CurrentDevice = Nothing
                devicelog.DeviceModel.getInstance.UpdateEZM_StatisticViews()
            End If
            devicelog.DeviceModel.getInstance.PortCommunication.close()
            ' Both the port and the model's ConnectionState are switched off before the offline
            ' main view is selected.
            devicelog.DeviceModel.getInstance.ConnectionState = devicedef.OnlineState.OFFLINE
            selectMainView(MainViews.offline)
            ' Each open subform is closed and marked uninitialized. The times-counter form also
            ' has its alarm checkbox flag reset.
            If Not prFrmPatient Is Nothing Then
                prFrmPatient.Close()
                prFrmPatient.IsInitialized = False
            End If
            If Not prFrmSettings Is Nothing Then
                prFrmSettings.Close()
                prFrmSettings.IsInitialized = False
            End If
            If Not prFrmTimesCounters Is Nothing Then
                prFrmTimesCounters.Close()
                prFrmTimesCounters.IsInitialized = False
                prFrmTimesCounters.m_CheckBoxAlarmShowShouldBeChecked = False
            End If
            ' Rebuilds the main view, left menu and status label, and resets the title to
            ' ProgName. It then closes both progress displays and hides the device label.
            designMainView()
            designLeftPanelMainMenu()
            Me.SetStatusLabel()
            PRFrmMain.Text = ProgName
            CloseStatusStripProgressbar()
            RaiseEvent CloseProgressView()
            LblDeviceName.Visible = False
            ' Reset clears the dialog's file name, filter and folder, so the next session does not
            ' start from the previous session's values.
            SaveFileDlg.Reset()
            deleteTempFolder()
        Catch exc As Exception
            log.Error("error, while going offline and closing in methos: GoOfflineAndClose", exc)
        End Try
    End Sub

    Private Sub deleteTempFolder()
        Try
            ' The temp folder is always under the Personal folder, even when
            ' getStandardStorageLocation returns a different location.
            Dim tempDir As String = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\" + ProgName + "\Temp"
            If Directory.Exists(tempDir) Then
                ' The delete is recursive; a failure, for example a file still in use, is only
                ' logged.
                Directory.Delete(tempDir, True)
            End If
        Catch ex As Exception
            log.ErrorFormat("error in method deleteTempFolder" & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Private Sub FrmMain_Disposed(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Disposed
        ' The INI file is written when the form is disposed, so settings persist on every exit
        ' path that disposes the form.
        WriteIniFile()
    End Sub

#End Region

    Private Sub MnuAbout_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuAbout.Click
        log.Info("User action:  MnuAbout_Click")
        ' A new info form is created for each click and disposed after its modal dialog closes.
        prFrmInfo = New FrmInfo
        prFrmInfo.ShowDialog(Me)
        prFrmInfo.Dispose()
    End Sub

    ''' <summary>
    ''' Exit is cancelled only for an online CPAP device with unsaved changes; the port is released
    ''' and the form stays open. Otherwise the port is closed for online CPAP, the temp folder is
    ''' deleted and the application ends, without calling GoOfflineAndClose.
    ''' </summary>
    Private Sub MnuExit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuExit.Click
        log.Info("User action:  MnuExit_Click")

        If Not devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
            If devicelog.DeviceModel.getInstance.CurrentDevice.OnlineState = OnlineState.ONLINE And devicelog.DeviceModel.getInstance.CurrentDevice.DataSource Is DeviceGroup.CPAP Then
                devicelog.DeviceModel.getInstance.PortCommunication.engageCurPort()
                If prDeviceHandle.IsAllChangesSaved() = False Then
                    devicelog.DeviceModel.getInstance.PortCommunication.disengageCurPort()
                    Exit Sub
                End If
                devicelog.DeviceModel.getInstance.PortCommunication.close()
            End If
        End If
        deleteTempFolder()
        Application.Exit()
    End Sub

    Private Sub FrmMain_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Makes the whole form repaint on resize instead of only the newly exposed area.
        Me.ResizeRedraw = True
    End Sub

#Region "Main Menu Options"

    Private Sub TSButtonSDreading_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSButtonSDreading.Click
        log.Info("User action:  TSButtonSDreading_Click")
        ' Reading the SD card is left entirely to readSDCard.
        readSDCard()
    End Sub

    Private Sub MnuReadMemory_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuReadMemory.Click
        log.Info("User action:  MnuReadMemory_Click")
        ' Reading device memory is left entirely to readDeviceData.
        readDeviceData()
    End Sub


    Private Sub MnuReadParameters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuReadParameters.Click
        log.Info("User action:  MnuReadParameters_Click")
        readParametersFromDevice()
    End Sub

    ''' <summary>
    ''' Works only for an online CPAP device. For any other current device it offers to close
    ''' everything and search again, and with no device it does nothing. Unsaved changes abort the
    ''' read before the progress view is set up, but the Finally block still raises
    ''' CloseProgressView.
    ''' </summary>
    Public Sub readParametersFromDevice()
        ' Tracks whether the Catch block must release the port. An exception before the engage
        ' leaves nothing to release.
        Dim portEngaged As Boolean = False
        Try
            If Not devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then
                Dim currDev As BreathDevice = devicelog.DeviceModel.getInstance().CurrentDevice
                If (currDev.OnlineState = OnlineState.ONLINE And currDev.DataSource Is DeviceGroup.CPAP) Then
                    devicelog.DeviceModel.getInstance.PortCommunication.engageCurPort()
                    portEngaged = True
                    ' IsAllChangesSaved is asked only after the port is engaged. On False the port
                    ' is released and the read is skipped.
                    If prDeviceHandle.IsAllChangesSaved() = False Then
                        devicelog.DeviceModel.getInstance.PortCommunication.disengageCurPort()
                        Exit Sub
                    End If
                    Dim ParaCaption As String = getResourceString(IniLng, 1, "Data Import")
                    Dim ParaText As String = getResourceString(IniLng, 2, "Reading Parameters")
                    Dim CancelBtnText As String = getResourceString(BtnLng, 3, "Cancel")
                    Dim ActionNum = 5
                    Dim CancelBtnState As Boolean = True
                    RaiseEvent SetProgressView(ParaCaption, ParaText, ActionNum, CancelBtnText, CancelBtnState)
                    RaiseEvent ShowProgressView()

                    ' A failed read shows message 115 and then tears the whole session down
                    ' through GoOfflineAndClose instead of only releasing the port.
                    If prDeviceHandle.ReadParameters() = False Then
                        MsgBox(getResourceString(IniLng, 115, "The device parameters could not be read."), MsgBoxStyle.Exclamation, ProgName)
                        log.ErrorFormat("Error: parameter reading failed in method: readParametersFromDevice ")

                        GoOfflineAndClose()
                        Exit Sub
                    End If

                    devicelog.DeviceModel.getInstance.PortCommunication.disengageCurPort()
                Else
                    ' The prompt is IniLng(7) and IniLng(25) on two lines. A Yes answer calls
                    ' closeAllAndSearchAgain(True), whereas the patient-data handler calls
                    ' MnuASearch_Click instead.
                    If MsgBox(IniLng(7) & vbNewLine & IniLng(25), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                        closeAllAndSearchAgain(True)
                    End If
                End If
            End If
        Catch exc As Exception
            log.Error("error, while trying to read parameters from device in Method: readParametersFromDevice" & exc.ToString)
            If portEngaged Then
                devicelog.DeviceModel.getInstance.PortCommunication.disengageCurPort()
            End If
        Finally
            ' Runs on every exit, including the early returns, so the progress view is never left
            ' open.
            RaiseEvent CloseProgressView()
        End Try
    End Sub

    ''' <summary>
    ''' Follows the same engage, check and progress pattern as readParametersFromDevice, with text
    ''' 33 and action number 35. A failed read, where ReadPatientData returns 0, is only logged and
    ''' does not go offline.
    ''' </summary>
    Private Sub MnuReadPatientData_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MnuReadPatientData.Click
        Dim portEngaged As Boolean = False
        Try
            log.Info("User action:  MnuReadPatientData_Click")
            If Not devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then
                Dim currDev As BreathDevice = devicelog.DeviceModel.getInstance().CurrentDevice
                If (currDev.OnlineState = OnlineState.ONLINE And currDev.DataSource Is DeviceGroup.CPAP) Then
                    devicelog.DeviceModel.getInstance.PortCommunication.engageCurPort()
                    portEngaged = True
                    If prDeviceHandle.IsAllChangesSaved() = False Then
                        devicelog.DeviceModel.getInstance.PortCommunication.disengageCurPort()
                        Exit Sub
                    End If
                    Dim ParaCaption As String = getResourceString(IniLng, 1, "Data Import")
                    Dim ParaText As String = getResourceString(IniLng, 33, "Reading Patient Data")
                    Dim CancelBtnText As String = getResourceString(BtnLng, 3, "Cancel")
                    Dim ActionNum = 35
                    Dim CancelBtnState As Boolean = True
                    RaiseEvent SetProgressView(ParaCaption, ParaText, ActionNum, CancelBtnText, CancelBtnState)
                    RaiseEvent ShowProgressView()

                    If prDeviceHandle.ReadPatientData() = 0 Then
                        log.ErrorFormat("Error: patient data reading failed in evnthandler: MnuReadPatientData_Click ")
                    End If
                    devicelog.DeviceModel.getInstance.PortCommunication.disengageCurPort()
                    ' The patient view is selected even when reading returned 0, showing whatever
                    ' patient data was already held.
                    ChangeFrameSelectionByEnum(MainViews.Patient)
                Else
                    If MsgBox(IniLng(7) & vbNewLine & IniLng(25), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                        ' For a device that is not online CPAP, Yes starts the same search as the
                        ' search menu item, using this click's sender and arguments.
                        MnuASearch_Click(sender, e)
                    End If
                End If
            End If
        Catch exc As Exception
            log.Error("error, while trying to read patient data in Method: MnuReadPatientData_Click" & exc.ToString)
            ' The port is released only if this handler engaged it.
            If portEngaged Then
                devicelog.DeviceModel.getInstance.PortCommunication.disengageCurPort()
            End If
        Finally
            RaiseEvent CloseProgressView()
        End Try
    End Sub

#End Region

End Class
