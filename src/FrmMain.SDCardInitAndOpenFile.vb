Imports System.IO
Imports System.Text
Imports ObdeRa.common
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog


Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

#Region " Member Declarations "

    'Variables for multi language support
    'Private Const CONST_GERAETEDATEN As Integer = 102 ' device data

#End Region


    ''' <summary>
    ''' Prepares the SD card with default device and patient data for the model chosen in FrmSDinit.
    ''' Exits without changes while realtime requests run, when an online CPAP device has unsaved
    ''' changes, or when the dialog is cancelled.
    ''' </summary>
    Private Sub InitializeSDCard()

        Dim FrmSDinit As FrmSDinit
        Dim CurBreathDevice As BreathDevice
        Dim ErrorStr As String
        Dim portEngaged As Boolean = False

        Try

            If DeviceModel.getInstance.PortCommunication.RegularRequester.IsRealtimeRunning Then
                MsgBox(DataLng(23), vbOKOnly, ProgName)
                Exit Sub
            End If

            If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                If DeviceModel.getInstance.CurrentDevice.OnlineState = OnlineState.ONLINE And DeviceModel.getInstance.CurrentDevice.DataSource Is DeviceGroup.CPAP Then
                    DeviceModel.getInstance.PortCommunication.engageCurPort()
                    portEngaged = True
                    ' The port is engaged only for this check and released on both branches.
                    ' Unsaved changes end the initialization without a message.
                    If prDeviceHandle.IsAllChangesSaved = False Then
                        'Online device had unsaved changes. A device can only be initialized, if all data have been read from or sent to the device
                        DeviceModel.getInstance.PortCommunication.disengageCurPort()
                        Exit Sub
                    Else
                        DeviceModel.getInstance.PortCommunication.disengageCurPort()
                        portEngaged = False
                    End If
                End If
            End If

            ' Open data are released before the initialization check, so this happens even if the
            ' user cancels afterwards.
            CloseAndFreeAll()

            ' CloseAndFreeAll has already run, so returning here leaves no data open.
            If Not m_deviceFileData.RunSDInitializingProzess Then
                Exit Sub
            End If

            FrmSDinit = New FrmSDinit
            If FrmSDinit.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                'Selected device type
                CurBreathDevice = FrmSDinit.SelectedBreathDevice
                If Not CurBreathDevice Is Nothing Then
                    log.Info("Start to generate  devicemodel with default data of following selected device: " + CurBreathDevice.ToString)

                    FileVersion = 5
                    CurBreathDevice.SoftwareVersion = 100
                    CurBreathDevice.RCIprotocolVersion = getSDinitRCIprotocolVersion(CurBreathDevice.ID)
                    FileID = CreateFileIDblock(CurBreathDevice)
                    DeviceID = CreateDeviceIDblock(CurBreathDevice)
                    ' CreateDevicePARAblock reads DeviceModel.getInstance.CurrentDevice, so
                    ' CreateDevice must run before it. SoftwareVersion and RCIprotocolVersion are
                    ' set first because the ID blocks read them.
                    CreateDevice(CurBreathDevice)
                    DeviceParameterData = CreateDevicePARAblock()
                    CreatePatientDatablock()

                    m_deviceFileData.CreateCurrentPatient(FileID, DeviceID, DeviceParameterData, PatientData)
                    m_deviceFileData.CurrentPatient.SD_RootFolderPath = m_deviceFileData.getEmptySdRootPath

                    If m_deviceFileData.CurrentPatient.SD_RootFolderPath Is Nothing Then
                        CloseAndFreeAll()
                        ErrorStr = ResourceTools.getResourceString(PRFrmMain.IniLng, CONST_GERAETEDATEN, "Unable to format SD-card. Please check whether SD-card is connected.")
                        MessageBox.Show(ErrorStr, "Error", MessageBoxButtons.OK, MessageBoxIcon.Error)
                        Exit Sub
                    Else
                        onStartSDwatchTimer()
                    End If

                    If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                        DeviceModel.getInstance.CurrentDevice.OnlineState = OnlineState.ONLINE
                        DeviceModel.getInstance.CurrentDevice.DataSource = DeviceGroup.SD_INIT

                        prDeviceHandle.WriteDeviceParameters(0, DeviceParameterData)

                        If prDeviceHandle.PlausibilityPara = False Then
                            MsgBox(PRFrmMain.IniLng(4) + "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                        End If
                        DeviceModel.getInstance.CurrentDevice.selectedMode = Convert.ToByte(prDeviceHandle.DevicePara(ParaNames.Mode).Value)
                    End If

                    prDeviceHandle.WritePatientData(False, PatientData)
                    prDeviceHandle.WritePatientData(True, PatientData)
                    prDeviceHandle.PatDataSave = True

                    designMainView()
                    designLeftPanelMainMenu()
                    FileOpened = False
                    Online = False

                    If Not prFrmSettings.IsInitialized Then
                        prFrmSettings.Visible = False
                        prDeviceHandle.DesignView(prFrmSettings)
                    End If

                    ChangeFrameSelectionByEnum(MainViews.Patient)
                    SetStatusLabel()
                    UpdateMainCaption()

                    If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                        SendParametersToSD()
                    End If
                Else
                    log.Error("Error while initializing SD-Card. The selected device is unknown.")
                End If
            End If

        Catch ex As Exception
            log.ErrorFormat("Error in Method InitializeSDCard " + ex.ToString, ex.StackTrace)
            If portEngaged Then DeviceModel.getInstance.PortCommunication.disengageCurPort()
        Finally
            If FrmSDinit IsNot Nothing Then
                FrmSDinit.Dispose()
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Builds the 11-byte file ID block. Returns Nothing on an exception.
    ''' </summary>
    Private Function CreateFileIDblock(ByVal CurBreathDevice As BreathDevice) As Byte()

        Try

            ' Eleven bytes, indices 0 to 10. Byte 0 marks the file format and bytes 1 to 8 stay
            ' zero.
            Dim ByteBlock(10) As Byte
            Dim ByteArray() As Byte
            Dim tmpBytes() As Byte

            'FileID = 5 = "TREND"-Format , Version 4 !
            ByteBlock(0) = 5
            'RCICommand = 0 for nothing done
            'RCIID = 0 no Device RCI function called
            'RCIChange = 0 
            'RCIVALUE = 0 not used
            ByteBlock(1) = 0
            ByteBlock(2) = 0
            ByteBlock(3) = 0 '(3-6)Alte Version war 0.Also muss es in den daten 0 sein
            ByteBlock(4) = 0
            ByteBlock(5) = 0
            ByteBlock(6) = 0
            ByteBlock(7) = 0
            ByteBlock(8) = 0
            ByteBlock(9) = 0
            ByteBlock(10) = 0

            ByteArray = ByteBlock

            'WriteProtocolVersioninBlock
            tmpBytes = BitConverter.GetBytes(Convert.ToInt16(CurBreathDevice.RCIprotocolVersion))
            ' Bytes 9 and 10 hold the protocol version in machine byte order, low byte first on
            ' Windows. Convert.ToInt16 throws above 32767, and the catch below then makes the
            ' function return Nothing.
            tmpBytes.CopyTo(ByteArray, 9)

            Return ByteArray

        Catch ex As Exception
            log.ErrorFormat("Error in method CreateFileIDblock " + ex.ToString, ex.StackTrace)
        End Try

    End Function


    ''' <summary>
    ''' Builds the 64-byte device ID block from the device name, software version and serial number.
    ''' Returns Nothing on an exception.
    ''' </summary>
    Private Function CreateDeviceIDblock(ByVal CurBreathDevice As BreathDevice) As Byte()

        Try

            ' Encoding.Default is the system ANSI code page, so the byte lengths checked below
            ' depend on that code page.
            Dim utf8 As Encoding = Encoding.Default
            Dim DeviceIDByteArray(63) As Byte
            Dim TempNameByteArray() As Byte
            Dim i As Integer
            Dim TempSNByteArray() As Byte
            Dim spaceByteArr(31) As Byte
            Dim tmpBytes() As Byte

            'Converting the IDName into Bytes. All other bytes are emty
            TempNameByteArray = utf8.GetBytes(CurBreathDevice.ID)

            'Writing the IDname into the sequentiel deviceIDarray
            If TempNameByteArray.Length <= 29 Then
                TempNameByteArray.CopyTo(DeviceIDByteArray, 0)
            Else
                log.Error("Error while building DeviceIDname in INIT-PARfile on SD-Card. The ID-name is longer than 29Byte.")
            End If

            'Building a bytearray with the real device version
            tmpBytes = BitConverter.GetBytes(Convert.ToInt32(CurBreathDevice.SoftwareVersion * 1000))
            'Copying this bytearray into the right place (29-31) into the sequentiel deviceIDarray
            Array.Copy(tmpBytes, 0, DeviceIDByteArray, 29, 3)

            'Filling the 32byte sequentiel deviceIDarray for the serialnumber with SPACE into a byteArray
            For i = 0 To spaceByteArr.Length - 1
                spaceByteArr(i) = 32
            Next

            'Converting the serialnumber into Bytes. All the other following bytes are empty
            TempSNByteArray = utf8.GetBytes(CurBreathDevice.SerialNumber.ToString)
            'Writing the serialnumber into the sequentiel deviceIDarray
            If TempSNByteArray.Length <= 16 Then
                TempSNByteArray.CopyTo(spaceByteArr, 0)
            Else
                log.Error("Error while building DeviceSerialNumber in INIT-PARfile on SD-Card. The Serialnumber is longer than 16Byte.")
            End If

            ' Bytes 32 to 63 hold the serial number, left-aligned and padded with spaces (byte
            ' value 32). A serial over 16 bytes is logged and the field stays all spaces.
            spaceByteArr.CopyTo(DeviceIDByteArray, 32)

            Return DeviceIDByteArray

        Catch ex As Exception
            log.ErrorFormat("Error in method CreateDeviceIDblock " + ex.ToString, ex.StackTrace)
        End Try

    End Function


    ''' <summary>
    ''' Builds the PARA block from the ini defaults and returns the shared ParaSend array itself,
    ''' not a copy. Returns Nothing on an exception.
    ''' </summary>
    Private Function CreateDevicePARAblock() As Byte()

        Try

            Dim utf8 As Encoding = Encoding.Default
            Dim i As Integer
            Dim tmpBytes() As Byte
            Dim TempSNByteArray() As Byte
            Dim saveServiceMode As Integer


            'Inizialising ParaSend-array with the in-ini-file defined default datas
            'the RCICommand-ID =0 (RCImenu) kommando wird nicht mit übertragen
            '(siehe GetParaSend function.)
            prDeviceHandle.IniParaSend()

            'Changed-char for all parameteraer is set to 1
            For i = 0 To Device.DevicePara.Length - 1
                ' Changed = 1 marks every parameter as modified and Value is reset to its default,
                ' so the write below covers the full set.
                Device.DevicePara(i).Changed = 1
                Device.DevicePara(i).Value = Device.DevicePara(i).Def
            Next

            'PC sends the Parameter information to the device
            prDeviceHandle.WriteParaSend()

            '15 Pat BlowerSetMinFlow == Pat BlowerPackage Select==GeräteEinstellung bei Blower==5
            ParaSend(15) = Device.DevicePara(ParaNames.BlowerState).Def

            '     0 => 1*1K => 1K
            '     1 => 1*2K => 2K
            '     2 => 1*5K => 5K
            '     3 => 1*10K => 10K
            '     4 => 2*10K => 20K
            '     5 => 3*10K => 30K
            ParaSend(199) = Device.DevicePara(ParaNames.EEPROMSaveType).Def

            'Writing the 16 bit M.3-value(for absolute canal resistor) for different devices into the PARA-file
            Select Case DeviceModel.getInstance.CurrentDevice.ID
                Case AcceptedDevices.POINT2AUTOCPAP.ID, AcceptedDevices.POINT2CPAP.ID, _
                     AcceptedDevices.CARAAUTOCPAP.ID, AcceptedDevices.CARACPAP.ID, _
                     AcceptedDevices.PRUEFENPOINT2.ID, AcceptedDevices.POINT2ST20.ID, _
                     AcceptedDevices.ATMOVITALST20.ID, AcceptedDevices.ATMOVITALS20.ID, _
                     AcceptedDevices.POINT2S20.ID, AcceptedDevices.POINT2ST25.ID, AcceptedDevices.ATMOVITALST25.ID
                    tmpBytes = BitConverter.GetBytes(8179)
                Case AcceptedDevices.ATMOVITALAUTOCPAP.ID, AcceptedDevices.ATMOVITALCPAP.ID
                    'M.3 für  Atemmaske Atmovital=240: definiert in ParaCreat, oder bei Wechsel zwischen atmovital und atmost
                    tmpBytes = BitConverter.GetBytes(10)
                Case AcceptedDevices.ATMOIVORYAUTO.ID, AcceptedDevices.ATMOIVORYFLEX.ID, _
                     AcceptedDevices.ATMOIVORYS20.ID, AcceptedDevices.ATMOIVORYST20.ID, AcceptedDevices.ATMOIVORYST30.ID

                    'bei Mod V wird M3-Wert an dieser Stelle im Para-array nicht benötigt
                    tmpBytes = BitConverter.GetBytes(2)
                Case Else
                    'Default-value for Absolute CanalResistor, if acceptedDevice is undefined
                    'M.3 für Atemmaskegrösse - Atmost=7923: definiert in ParaCreat
                    tmpBytes = BitConverter.GetBytes(7923)
            End Select
            If Not tmpBytes Is Nothing Then
                'Also after difining a default, the 16 bit read value for M3 is written into the ParaSend array
                tmpBytes.CopyTo(ParaSend, 153)
            End If

            'Writing transport mode (window sizes for transportmode) into the PARA-file
            'Defautl parameters for the transportmode (previousely the ClearAll-parameteres)
            'Bytes are reserved in the PARA-file, but not read or written
            'IPAP = 5 hPasca     EPAP = 2 hPasca      Cycle = 3  U/min      Imax=670 mSec

            'writing all parameters into the PARAfile including the transportmodeValues
            'Writes RCI menu command?? (Pctrl.vb)
            saveServiceMode = ServiceMode
            ' WriteServiceParaSend runs with ServiceMode 2, and the previous mode is restored
            ' right after. If the call throws, the restore is skipped and the catch returns
            ' Nothing.
            ServiceMode = 2
            prDeviceHandle.WriteServiceParaSend()
            ServiceMode = saveServiceMode
            ' Set after WriteServiceParaSend, so byte 0 always leaves this block as 0 whatever
            ' that call wrote.
            ParaSend(0) = 0

            'Converting the IniParaSEND into the IniM1/M2ByteArray for the initialization M1M2-file on the SD-Card
            '(right geometrical place but different information than in the ParaSend)
            Dim dtNow As Date = Now
            ParaSend(1) = Convert.ToByte(DateAndTime.Second(dtNow))
            ParaSend(2) = Convert.ToByte(Minute(dtNow))
            ParaSend(3) = Convert.ToByte(Hour(dtNow))
            ParaSend(4) = 255
            ParaSend(5) = Convert.ToByte(DateAndTime.Day(dtNow))
            ParaSend(6) = Convert.ToByte(Month(dtNow))
            ParaSend(7) = Convert.ToByte(Year(dtNow) Mod 100)

            Dim SerienNr(31) As Byte
            For i = 0 To SerienNr.Length - 1
                SerienNr(i) = 32
            Next

            'Converting the serialnumber into Bytes. All the other following bytes are empty
            If DeviceModel.getInstance.CurrentDevice.SerialNumber.ToString() <> "ZZA9900001" Then
                TempSNByteArray = utf8.GetBytes(DeviceModel.getInstance.CurrentDevice.SerialNumber.ToString())
                'Writing the serialnumber into the sequentiel deviceIDarray
                If TempSNByteArray.Length <= 16 Then
                    TempSNByteArray.CopyTo(SerienNr, 0)
                Else
                    log.Error("Error while building DeviceSerialNumber in Method CreateDevicePARAblock for INIT-PARfile on SD-Card. The Serialnumber is longer than 16Byte.")
                End If
            End If

            ' The serial block occupies ParaSend bytes 113 to 144. A serial over 16 bytes is
            ' logged and leaves the block blank.
            SerienNr.CopyTo(ParaSend, 113)

            Return ParaSend

        Catch ex As Exception
            log.ErrorFormat("Error in method CreateDevicePARAblock " + ex.ToString, ex.StackTrace)
        End Try

    End Function


    ' Creating the Patientdatablock
    Private Sub CreatePatientDatablock()

        Try

            Dim i As Integer

            'Patient Datas will be always initialiesed and sent to the device, whether
            '-the device has been initialized manually (FrmSDinit) 
            '-the device has been already initialized but the values for ICD and Operations-ID
            '  and Language could not be read from the APC-File because it is not availble.
            '  (SD-Card or device removed or below initialization) 
            'Inizialising PatientSend-array with the in-ini-file defined default datas
            prDeviceHandle.IniPatientSend()

            For i = 0 To Device.PatientPara.Length - 1
                ' Saved is set together with Value so the defaults count as already saved.
                Device.PatientPara(i).Value = Device.PatientPara(i).Def
                Device.PatientPara(i).Saved = Device.PatientPara(i).Def
            Next


            'PC sends the Patient information to the device
            prDeviceHandle.WritePatientSend()

        Catch ex As Exception
            log.ErrorFormat("Error in method CreatePatientDatablock " + ex.ToString, ex.StackTrace)
        End Try

    End Sub


    ''' <summary>
    ''' Deletes the current patient's APC log file after a Yes confirmation.
    ''' </summary>
    Private Sub MnuSD_APCdelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MnuSD_APCdelete.Click

        Try
            Dim Text As String
            Dim APCfileName As String

            Text = ResourceTools.getResourceString(IniLng, 11, "The data are deleted now.")
            Text = Text & Environment.NewLine & ResourceTools.getResourceString(IniLng, 22, "Do you really want to do this?")
            If MsgBox(Text, MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                APCfileName = m_deviceFileData.CurrentPatient.getAPCfileName
                Text = ResourceTools.getResourceString(IniLng, 90, "Deleting error.")
                Text = Text & Environment.NewLine & ResourceTools.getResourceString(IniLng, 89, "No APC-Data available.")
                ' The same error text is shown when there is no APC file name and when deleting
                ' fails.
                If Not APCfileName Is Nothing Then
                    If m_deviceFileData.deleteFile(APCfileName) Then
                        ' Passing Nothing reinterprets the logs without APC data, so the view
                        ' shows the deleted state. The view is redrawn only if it is visible.
                        DeviceModel.getInstance.CurrentDevice.DeviceLogs.interpretAPCLogs(Nothing, m_deviceFileData.CurrentPatient.ParaArraysHistoryList)
                        If m_APCView.Visible Then
                            m_APCView.showView()
                        End If
                    Else
                        MsgBox(Text, MsgBoxStyle.Exclamation)
                    End If
                Else
                    MsgBox(Text, MsgBoxStyle.Exclamation)
                End If
            End If

        Catch ex As Exception
            log.ErrorFormat("error while deleting  APC-Data-File in method MnuSD_APCdelete_Click " + ex.ToString, ex.StackTrace)
        End Try

    End Sub


    ''' <summary>
    ''' Opens a therapy or preset file chosen by the user and shows a progress view while it loads.
    ''' An online CPAP device with unsaved changes blocks the open.
    ''' </summary>
    Private Sub OpenFile()
        Dim portEngaged As Boolean = False

        Try

            Dim InitialPath As String
            Dim fi As System.IO.FileInfo
            Dim filter As String
            Dim presetFilter As String
            Dim filterToShowAllFiles As String

            If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                If DeviceModel.getInstance.CurrentDevice.OnlineState = OnlineState.ONLINE And DeviceModel.getInstance.CurrentDevice.DataSource Is DeviceGroup.CPAP Then
                    DeviceModel.getInstance.PortCommunication.engageCurPort()
                    portEngaged = True
                    If prDeviceHandle.IsAllChangesSaved = False Then
                        'Online device had unsaved changes. A device can only be opened, if all data have been read from or sent to the device
                        DeviceModel.getInstance.PortCommunication.disengageCurPort()
                        Exit Sub
                    Else
                        DeviceModel.getInstance.PortCommunication.disengageCurPort()
                        portEngaged = False
                    End If
                End If
            End If

            InitialPath = getStandardStorageLocation()
            ' An empty storage location falls back to a ProgName folder under the user's Documents
            ' folder.
            If InitialPath = String.Empty Then
                InitialPath = System.Environment.GetFolderPath(Environment.SpecialFolder.Personal) + "\" + ProgName
            End If
            OpenFileDlg.InitialDirectory = InitialPath


            filterToShowAllFiles = ResourceTools.getResourceString(PRFrmMain.IniLng, CONST_SWNR, "All TRENDset files")
            filter = ResourceTools.getResourceString(PRFrmMain.IniLng, 108, "TRENDset therapy files")
            presetFilter = ResourceTools.getResourceString(PRFrmMain.IniLng, 109, "TRENDset preset files")

            OpenFileDlg.Filter = filterToShowAllFiles & " (*.csw;*.csa)|*.csw;*.csa|" & filter & " (*.csw;*.csa)|*.csw;*.csa"
            If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                If DeviceModel.getInstance.CurrentDevice.OnlineState = OnlineState.ONLINE Then
                    ' Preset files are offered only while a device is online. Offline, the dialog
                    ' lists therapy files only.
                    OpenFileDlg.Filter = filterToShowAllFiles & " (*.csw;*.csa;*.csp)|*.csw;*.csa;*.csp|" & filter & _
                                         " (*.csw;*.csa)|*.csw;*.csa|" & presetFilter & " (*.csp)|*.csp"
                End If
            End If

            'Open selected file
            If OpenFileDlg.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then

                InitialPath = OpenFileDlg.FileName
                fi = New FileInfo(InitialPath)

                ' Preset files (.csp) keep the current data open and the offline path unchanged.
                ' Every other extension resets both before loading. ToUpper makes the check
                ' case-insensitive.
                If fi.Extension.ToUpper <> ".CSP" Then
                    m_deviceFileData.CurrentOfflinePath = InitialPath
                    CloseAndFreeAll()
                End If

                'Ladebalken
                Dim PBTitleText As String
                Dim PBInfo As String
                Dim PBAbort As String
                Dim PBMaxValue As Integer
                Dim PBAbortEnabled As Boolean

                PBTitleText = ResourceTools.getResourceString(IniLng, 13, "File")
                PBInfo = ResourceTools.getResourceString(IniLng, 14, "File is opened")
                PBAbort = ResourceTools.getResourceString(BtnLng, 3, "Cancel")
                PBMaxValue = 5
                PBAbortEnabled = False

                RaiseEvent SetProgressView(PBTitleText, PBInfo, PBMaxValue, PBAbort, PBAbortEnabled)
                RaiseEvent ShowProgressView()
                RaiseEvent RaiseProgressBar()

                OpenFileFromAPath(InitialPath)

                ' Same extension rule: only non-preset files switch the device to OFFLINE after
                ' loading.
                If fi.Extension.ToUpper <> ".CSP" Then
                    Online = False
                    If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                        DeviceModel.getInstance.CurrentDevice.OnlineState = OnlineState.OFFLINE
                    End If
                End If

            End If

            SetStatusLabel()
        Catch ex As Exception
            log.Error("error, while tried to open a file in method: MnuOpen_Click" + ex.ToString)
            If portEngaged Then DeviceModel.getInstance.PortCommunication.disengageCurPort()
        Finally
            ' Finally also runs after the early Exit Sub and after a cancelled dialog, so
            ' CloseProgressView is raised even when the progress view was never shown.
            RaiseEvent CloseProgressView()
        End Try

    End Sub

End Class
