' Opens a file chosen by path and loads it into the main form, choosing the route by its
' extension. Preset files (.CSP) and new-format .CSW files pass a checksum check before loading.
' Old-format .CSW files are loaded through GetOldCSWData, which works out the device type from the
' raw ID bytes and copies parameters and patient data into prDeviceHandle. .CSA archives are
' unpacked into a temp folder and then loaded like SD-card data. Every route ends either by
' updating the frames and the therapy data, or by showing the same "could not open" message box.
#Region "Imports"

Imports ObdeRa.common
Imports de.quateno.Util.SolrorixHashing
Imports System.Security.Cryptography
Imports de.quateno.Util
Imports ffl.FflFileTools
Imports ffl.Ziparchive
Imports ObdeRa.common.ResourceTools
Imports ObdeRa.FlowTherapyDataContainer
Imports ObdeRa.devicelog
Imports ObdeRa.devicedef
Imports ObdeRa.devicedef.DeviceLogDicts
Imports ObdeRa.TPCDevicePlausi
Imports log4net
Imports Microsoft.VisualBasic

#End Region

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The extension is upper-cased before comparing, so "Data.csw" and "DATA.CSW" both take the
    ''' .CSW branch. Every failed check shows the same resource string 0, while an unknown extension
    ''' shows string 62. fileLoaded is only used inside this method and is never returned.
    ''' </summary>
    Private Sub OpenFileFromAPath(ByVal path As String)

        Dim fileLoaded As Boolean = False

        ' Any exception, including one from deleting or creating the temp folder, is only logged.
        ' The user then sees no message box.
        Try
            RaiseEvent RaiseProgressBar()
            Dim fi As New System.IO.FileInfo(path)


            ' The checksum is checked on the shared m_deviceFileData, but the preset is parsed
            ' into a separate local DeviceFileData. Only that local object is handed to
            ' GetPresetData.
            If (fi.Extension.ToUpper = ".CSP") Then

                If (m_deviceFileData.IsFileChecksumCorrect(path)) Then

                    RaiseEvent RaiseProgressBar()

                    Dim presetFileOpened As Boolean
                    Dim lDeviceFileData As New DeviceFileData
                    presetFileOpened = lDeviceFileData.OpenNewFilePatientData(path)
                    If (presetFileOpened) Then
                        RaiseEvent RaiseProgressBar()

                        fileLoaded = GetPresetData(lDeviceFileData)
                        If (fileLoaded) Then
                            ' After a preset loads, the frame named by selectedView is reselected
                            ' so the current view is kept.
                            ChangeFrameSelectionByEnum(selectedView)

                            RaiseEvent RaiseProgressBar()
                        Else
                            MsgBox(getResourceString(PRFrmMain.IniLng, 0, "Datei konnte nicht geöffnet werden"), MsgBoxStyle.Exclamation, ProgName)

                        End If
                    Else
                        MsgBox(getResourceString(PRFrmMain.IniLng, 0, "Datei konnte nicht geöffnet werden"), MsgBoxStyle.Exclamation, ProgName)
                    End If
                Else
                    MsgBox(getResourceString(PRFrmMain.IniLng, 0, "Datei konnte nicht geöffnet werden"), MsgBoxStyle.Exclamation, ProgName)
                End If
            ElseIf (fi.Extension.ToUpper = ".CSW") Then

                Dim newFileVersion As Boolean
                ' IsNewFileVersion chooses between the checked new-format route and the older
                ' OpenCswFile route.
                newFileVersion = m_deviceFileData.IsNewFileVersion(path)

                If (newFileVersion) Then

                    ' The new format must pass three gates in this order: IsFileSourceGuilty, then
                    ' the checksum, then OpenNewFilePatientData. The first gate that fails stops
                    ' the load.
                    If (m_deviceFileData.IsFileSourceGuilty(path)) Then

                        Dim filechecksumcorrect As Boolean
                        filechecksumcorrect = m_deviceFileData.IsFileChecksumCorrect(path)
                        If (filechecksumcorrect) Then

                            Dim newFileOpened As Boolean
                            newFileOpened = m_deviceFileData.OpenNewFilePatientData(path)
                            If (newFileOpened) Then

                                RaiseEvent RaiseProgressBar()

                                Dim newCSW As Boolean
                                newCSW = GetNewCSWData()
                                If (newCSW) Then

                                    ' The data source is set to CPAP only when a current device
                                    ' exists. Without one, the frames are still set up.
                                    If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                                        DeviceModel.getInstance.CurrentDevice.DataSource = devicedef.DeviceGroup.CPAP
                                    End If

                                    RaiseEvent RaiseProgressBar()

                                    SetFramesAfterFileOpening(path)

                                    RaiseEvent RaiseProgressBar()

                                    Dim s As String = getResourceString(PRFrmMain.IniLng, 14, "File is opened")
                                    ' The status bar is sized for two steps before
                                    ' LoadUpAllTherapydata(False). The .CSA route instead passes
                                    ' True and sizes the bar by its DAT file count.
                                    InitAndShowToolstripProgressbar(s & "...", 2, 1)
                                    raiseStatusProgessbar()
                                    m_deviceFileData.LoadUpAllTherapydata(False)
                                Else
                                    MsgBox(getResourceString(PRFrmMain.IniLng, 0, "Datei konnte nicht geöffnet werden"), MsgBoxStyle.Exclamation, ProgName)

                                End If
                            Else
                                MsgBox(getResourceString(PRFrmMain.IniLng, 0, "Datei konnte nicht geöffnet werden"), MsgBoxStyle.Exclamation, ProgName)
                            End If
                        Else
                            MsgBox(getResourceString(PRFrmMain.IniLng, 0, "Datei konnte nicht geöffnet werden"), MsgBoxStyle.Exclamation, ProgName)
                        End If
                    Else
                        MsgBox(getResourceString(PRFrmMain.IniLng, 0, "Datei konnte nicht geöffnet werden"), MsgBoxStyle.Exclamation, ProgName)
                    End If
                Else


                    ' In the old format, GetOldCSWData reads DeviceID, FileID, DeviceParameterData
                    ' and PatientData. It is only called after OpenCswFile has reported success.
                    fileLoaded = OpenCswFile(path)
                    If (fileLoaded) Then
                        RaiseEvent RaiseProgressBar()

                        Dim oldCswData As Boolean
                        oldCswData = GetOldCSWData()
                        If (oldCswData) Then

                            If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                                DeviceModel.getInstance.CurrentDevice.DataSource = devicedef.DeviceGroup.CPAP
                            End If

                            RaiseEvent RaiseProgressBar()

                            SetFramesAfterFileOpening(path)

                            RaiseEvent RaiseProgressBar()

                            ' Raw device memory, when present, is reworked into the expected
                            ' layout and handed to interpretDeviceLogs to rebuild the device logs.
                            If Not Memory Is Nothing Then
                                Dim upRaw As New DeviceRawData

                                upRaw.RawDeviceMemoryData = DeviceFileData.reworkReceivedDeviceMemory(Memory)

                                DeviceModel.getInstance.interpretDeviceLogs(True, Nothing, upRaw)

                            End If
                        Else
                            MsgBox(getResourceString(PRFrmMain.IniLng, 0, "Datei konnte nicht geöffnet werden"), MsgBoxStyle.Exclamation, ProgName)

                        End If
                    Else
                        MsgBox(getResourceString(PRFrmMain.IniLng, 0, "Datei konnte nicht geöffnet werden"), MsgBoxStyle.Exclamation, ProgName)
                    End If
                End If
            ElseIf (fi.Extension.ToUpper = ".CSA") Then
                ' Archives are extracted to "<My Documents>\<ProgName>\Temp".
                Dim destPath As String = System.Environment.GetFolderPath(System.Environment.SpecialFolder.MyDocuments) &
                        "\" & ProgName & "\Temp"

                ' The temp folder is deleted recursively and recreated, so each extraction starts
                ' empty. Files left from an earlier archive are lost.
                If System.IO.Directory.Exists(destPath) Then
                    System.IO.Directory.Delete(destPath, True)
                End If
                System.IO.Directory.CreateDirectory(destPath)
                Dim archiveOpened As Boolean
                archiveOpened = m_deviceFileData.OpenSDArchiveInformation(path, destPath)
                If (archiveOpened) Then

                    RaiseEvent RaiseProgressBar()

                    Dim newCSW As Boolean
                    newCSW = GetNewCSWData()

                    If (newCSW) Then
                        RaiseEvent RaiseProgressBar()
                        SetFramesAfterFileOpening(path)
                        ' The progress maximum is the number of DAT files in the current patient,
                        ' so a card with 12 DAT files gives a bar of 12 steps.
                        Dim maximum = m_deviceFileData.CurrentPatient.getDATfileList().Count

                        Dim statusText As String = getResourceString(PRFrmMain.IniLng, 65, "loading SD-Card data... ")
                        InitAndShowToolstripProgressbar(statusText, maximum, 1)

                        m_deviceFileData.LoadUpAllTherapydata(True)
                    Else
                        MsgBox(getResourceString(PRFrmMain.IniLng, 0, "Datei konnte nicht geöffnet werden"), MsgBoxStyle.Exclamation, ProgName)

                    End If
                Else
                    MsgBox(getResourceString(PRFrmMain.IniLng, 0, "Datei konnte nicht geöffnet werden"), MsgBoxStyle.Exclamation, ProgName)
                End If
            Else
                ' This branch also catches files with no extension, because fi.Extension is then
                ' empty.
                MsgBox(getResourceString(PRFrmMain.IniLng, 62, "Unbekanntes Dateiformat"), MsgBoxStyle.Exclamation, ProgName)
            End If

        Catch ex As Exception
            ' Only the log records the failure, with the full exception text.
            log.Error("error while opening any File in Mehtod: OpenFile " + ex.ToString)
        End Try

    End Sub


    ''' <summary>
    ''' Returns False when DeviceID is missing or no device can be resolved. An exception is
    ''' logged and False is returned.
    ''' </summary>
    Private Function GetOldCSWData() As Boolean

        ' device stays Nothing until a lookup succeeds. If both lookups fail, the function returns
        ' False before anything is written.
        Dim device As BreathDevice

        Try

            ' The processor type comes from bit 0 of byte 28 of the parameter block (see
            ' getProzessorTypeInfo).
            Dim theProcType As ProcessorType = Me.getProzessorTypeInfo(Deklarationen.DeviceParameterData)

            If DeviceID IsNot Nothing Then
                ' Three bytes from offset 29 are decoded and divided by 1000. A decoded value of
                ' 5800 gives 5.8, which is later compared to 5.8F in GetCIdeviceFromFileCItype.
                Dim swVer As String = ByteTools.decodeByte(DeviceID, 29, 3, True) / 1000
                ' Bytes 0 to 28 hold the model name. A match by name in AcceptedDevices takes
                ' priority over the file-type mapping.
                Dim theDevModel As String = ByteTools.getString(DeviceID, 0, 29, False)

                device = AcceptedDevices.getAcceptedDevice(theDevModel)
                If (device Is Nothing) Then
                    ' When the name is not recognised, FileID(3) is cast to CIfileID and mapped
                    ' using the processor type and software version.
                    device = GetCIdeviceFromFileCItype(CType(Deklarationen.FileID(3), ObdeRa.devicedef.CIfileID), theProcType, swVer)
                    If (device Is Nothing) Then
                        Return (False)
                    End If
                End If

                ' The version and processor type are stored on whichever device object was found,
                ' before CreateDevice uses it.
                device.SoftwareVersion = swVer
                device.ProcessorType = theProcType

            Else
                Return (False)
            End If
            ' FileVersion is only set when DeviceID is present, because a missing DeviceID returns
            ' earlier.
            FileVersion = FileID(0) + FileID(1) + FileID(2)

            If device IsNot Nothing Then
                ' CreateDevice runs before any writes, because the writes and the reads below go
                ' through prDeviceHandle.
                CreateDevice(device)

                If DeviceParameterData IsNot Nothing Then
                    prDeviceHandle.WriteDeviceParameters(0, DeviceParameterData)
                    ' PlausibilityPara is checked right after the parameters are written. If it is
                    ' False, a warning is shown but loading continues.
                    If prDeviceHandle.PlausibilityPara = False Then
                        MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine & PRFrmMain.IniLng(34) & vbNewLine & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                    End If
                End If

                If PatientData IsNot Nothing Then
                    prDeviceHandle.WritePatientData(False, PatientData)
                    ' The same patient data is written twice, once with False and once with True
                    ' as the first argument.
                    prDeviceHandle.WritePatientData(True, PatientData)
                End If

                If Not DeviceModel.getInstance().CurrentDevice Is Nothing Then
                    ' The serial number and mode are read back from prDeviceHandle. So the
                    ' parameter write above must come first, or these read whatever values
                    ' prDeviceHandle held before.
                    DeviceModel.getInstance().CurrentDevice.SerialNumber = New SerialNumber(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Value)
                    DeviceModel.getInstance().CurrentDevice.selectedMode = prDeviceHandle.DevicePara(ParaNames.Mode).Value
                    DeviceModel.getInstance().CurrentDevice.OnlineState = OnlineState.OFFLINE
                    m_progressView.registerStatisticModelListener()
                End If

            End If


        Catch ex As Exception
            log.Error("error while initializing with old CSW-Data in Method: GetOldCSWData " + ex.ToString)
            Return (False)
        End Try
        ' True is also returned when DeviceParameterData or PatientData is Nothing. Those steps
        ' are simply skipped.
        Return (True)

    End Function

    ''' <summary>
    ''' Bit 0 of byte 28 decides the type: byte value 3 gives Atmel, 2 gives Motorola. An array
    ''' shorter than 29 bytes throws, and the exception is logged.
    ''' </summary>
    Private Function getProzessorTypeInfo(rawParaData As Byte()) As ObdeRa.devicedef.ProcessorType
        Try
            If Not rawParaData Is Nothing Then
                If ((rawParaData(28) And 1) = 1) Then
                    Return (ProcessorType.Atmel)
                Else
                    Return (ProcessorType.Motorola)
                End If
            End If


        Catch ex As Exception
            log.ErrorFormat("error in mehtod getProzessorTypeInfo" + ex.ToString, ex.StackTrace)
        End Try
    End Function


    ''' <summary>
    ''' Maps a file type code to an accepted device. Versions are compared exactly against
    ''' single-precision constants, so 5.8 matches 5.8F but 5.81 does not.
    ''' </summary>
    Private Function GetCIdeviceFromFileCItype(ByVal DefviceType As CIfileID, ByVal curProcessorType As ProcessorType, ByVal curSoftwVersion As Single) As BreathDevice

        Try
            Select Case DefviceType
                Case CIfileID.Melody
                    ' For Melody files, only a Motorola processor returns MELODY. Any other
                    ' processor type leaves the Select without a Return.
                    If curProcessorType = ProcessorType.Atmel Then

                    ElseIf curProcessorType = ProcessorType.Motorola Then
                        Return (AcceptedDevices.MELODY)
                    End If
                Case CIfileID.BiLevelCS
                    ' BiLevelCS version 5.8 maps to MELODY. Every other version maps to
                    ' BILEVELST20.
                    Select Case curSoftwVersion
                        Case 5.8F
                            Return (AcceptedDevices.MELODY)
                        Case Else
                            Return (AcceptedDevices.BILEVELST20)
                    End Select
                Case CIfileID.MONOLEVEL
                    ' MONOLEVEL version 4.8 maps to VIVA only on Motorola. Every other version
                    ' maps to MONOLEVEL.
                    Select Case curSoftwVersion
                        Case 4.8F
                            If curProcessorType = ProcessorType.Atmel Then

                            ElseIf curProcessorType = ProcessorType.Motorola Then
                                Return (AcceptedDevices.VIVA)
                            End If
                        Case Else
                            Return (AcceptedDevices.MONOLEVEL)
                    End Select
                Case CIfileID.VIVA
                    Return (AcceptedDevices.VIVA)
                Case CIfileID.Prisma
                    ' Prisma version 4.8 maps to PRISMA. Every other version maps to BILEVEL.
                    Select Case curSoftwVersion
                        Case 4.8F
                            Return (AcceptedDevices.PRISMA)
                        Case Else
                            Return (AcceptedDevices.BILEVEL)
                    End Select
                Case CIfileID.SV400
                    ' For SV400 files, only a Motorola processor returns PRISMA.
                    If curProcessorType = ProcessorType.Atmel Then

                    ElseIf curProcessorType = ProcessorType.Motorola Then
                        Return (AcceptedDevices.PRISMA)
                    End If
                Case CIfileID.BiLevelS
                    Return (AcceptedDevices.BILEVELST33)
                Case CIfileID.BiLevelST
                    Return (AcceptedDevices.BILEVELST25)
                Case CIfileID.Calypso
                    Return (AcceptedDevices.CALYPSO)
                Case CIfileID.Emerald
                    Return (AcceptedDevices.TRENDLIFE)
                ' An unrecognised file type returns Nothing, which makes GetOldCSWData return
                ' False.
                Case Else
                    Return (Nothing)

            End Select

        Catch ex As Exception
            log.ErrorFormat("error in method GetCIdeviceFromFileCItype " + ex.ToString, ex.StackTrace)
        End Try

    End Function

End Class
