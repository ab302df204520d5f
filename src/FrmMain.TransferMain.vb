' TransferMain reads a connected device's parameters and memory into the shared DeviceModel
' singleton and this form's Memory field, with a progress view shown for the whole run. It reads
' the parameters and copies mode, serial number and save type to the current device. It may
' identify the device, runs a power check for devices not exempted, then issues one of three read
' commands chosen by protocol and recording capability. Afterwards it interprets the logs from the
' port's Data buffer. Later steps take their data from that shared buffer, so each read must come
' before the steps that use its output, and the Finally block closes the progress view on every
' exit path.
Imports System.Windows.Forms
Imports System.Collections.Generic
Imports ObdeRa.devicedef
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog
Imports ObdeRa.common
Imports log4net
Imports System.Threading
Imports ObdeRa.FormatLibrary


Partial Public Class FrmMain
    Inherits Form

#Region "members"

    ' Language Data

    ' Language Data


#End Region

#Region "TransferMain"

    ''' <summary>
    ''' Returns nothing. Failures reach the user only through message boxes, or through going
    ''' offline when the parameter read fails, so callers cannot tell success from failure.
    ''' </summary>
    Public Sub TransferMain()
        Try
            Dim progressTitle As String = common.ResourceTools.getResourceString(IniLng, 1, "Data Import")
            Dim progressInfo As String = common.ResourceTools.getResourceString(IniLng, 2, "Reading Parameters")
            Dim buttonText As String = common.ResourceTools.getResourceString(BtnLng, 3, "Cancel")
            Dim progressInitValue As Boolean = True
            Dim rciResult As Integer
            Dim rawdata As DeviceRawData
            Dim result As RCI.ErrorCodes
            Dim chBlock As Byte
            Dim blockoffsetMin As Integer
            Dim chNoofBlocks As Integer

            ' The progress maximum comes from the current device's MemoryreadingProgressMaxValue,
            ' so the current device must already be set before this runs.
            RaiseEvent SetProgressView(progressTitle, progressInfo, DeviceModel.getInstance().CurrentDevice.MemoryreadingProgressMaxValue, buttonText, progressInitValue)
            RaiseEvent ShowProgressView()
            RaiseEvent RaiseProgressBar()

            ' schon bei diesem Schritt wird überprüft, ob die Kommunikation erfolgreich war
            If prDeviceHandle.ReadParameters = False Then
                ' On a failed parameter read the method logs, goes offline and exits. Exit Sub
                ' inside Try still runs the Finally block, so the progress view is closed.
                log.ErrorFormat("Error: parameter reading failed in method: TransferMain ")
                GoOfflineAndClose()
                Exit Sub
            End If

            'Read Appdata
            DeviceModel.getInstance().CurrentDevice.selectedMode = CType(prDeviceHandle.DevicePara(ParaNames.Mode).Value, Byte)

            'SerialNumber
            DeviceModel.getInstance().CurrentDevice.SerialNumber = New SerialNumber(CType(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Value, String))

            ' When ParaNames.EEPROMSaveType is -1 the lookup is skipped, and the device keeps
            ' whatever EEPROMsaveType it already had.
            If ParaNames.EEPROMSaveType <> -1 Then
                DeviceModel.getInstance().CurrentDevice.EEPROMsaveType = CType(prDeviceHandle.DevicePara(ParaNames.EEPROMSaveType).Value, Enum_EEPROMsavingType)
            End If

            If prDeviceHandle.ReadPatientData = 0 Then
            End If

            ' DeviceID is cleared first so that it stays Nothing for CI-protocol devices, or when
            ' identification leaves the port's Data empty.
            DeviceID = Nothing
            If (Not DeviceModel.getInstance().CurrentDevice.IsCIProtocoll) Then
                DeviceModel.getInstance().PortCommunication.identifyRCIDevice()
                If DeviceModel.getInstance().PortCommunication.Data IsNot Nothing Then
                    DeviceID = DeviceModel.getInstance().PortCommunication.Data
                End If
            End If

            ''****************** Start Flashbackup ***************************
            'Neue Lesevorschrift seit 1.77
            '***************************************************************************************
            'Da FlashBackup vorher nicht durchgeführt wurde nur für neuere Geräte ab V1.77 aktivieren
            '***************************************************************************************
            Dim AktivatedFlashBackupDevices As List(Of String) = New List(Of String)()
            ' Device IDs listed here are exempt from the power check below, but only together with
            ' the version test in that condition.
            AktivatedFlashBackupDevices.Add(AcceptedDevices.VECTORETAUTO.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.VECTORETFLEX.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.VECTORETS20.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.VECTORETST20.ID)

            AktivatedFlashBackupDevices.Add(AcceptedDevices.VECTORETIAUTO.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.VECTORETIFLEX.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.VECTORETIS20.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.VECTORETIST20.ID)

            AktivatedFlashBackupDevices.Add(AcceptedDevices.CARATETIAUTO.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.CARATETIFLEX.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.CARATETIS20.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.CARATETIST20.ID)

            AktivatedFlashBackupDevices.Add(AcceptedDevices.TREND2AUTO.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.TREND2FLEX.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.TREND2S20.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.TREND2ST20.ID)

            AktivatedFlashBackupDevices.Add(AcceptedDevices.VIVA4AUTO.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.VIVA4FLEX.ID)

            AktivatedFlashBackupDevices.Add(AcceptedDevices.PRISMA4S20.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.MELODY4ST20.ID)

            AktivatedFlashBackupDevices.Add(AcceptedDevices.POINT.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.POINTS20.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.POINT2AUTOCPAP.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.PRUEFENPOINT2.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.POINT2CPAP.ID)

            AktivatedFlashBackupDevices.Add(AcceptedDevices.CARAAUTOCPAP.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.CARACPAP.ID)

            AktivatedFlashBackupDevices.Add(AcceptedDevices.ICARATETIAUTO.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.ICARATETIS20.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.ICARATETIST20.ID)

            AktivatedFlashBackupDevices.Add(AcceptedDevices.VECTORETST30.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.VECTORETIST30.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.TREND2ST30.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.MELODY4ST30.ID)

            AktivatedFlashBackupDevices.Add(AcceptedDevices.ICARATETIST30.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.CARATETIST30.ID)

            AktivatedFlashBackupDevices.Add(AcceptedDevices.ATMOIVORYAUTO.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.ATMOIVORYFLEX.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.ATMOIVORYS20.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.ATMOIVORYST20.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.ATMOIVORYST30.ID)

            AktivatedFlashBackupDevices.Add(AcceptedDevices.ATMOVITALAUTOCPAP.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.ATMOVITALCPAP.ID)

            AktivatedFlashBackupDevices.Add(AcceptedDevices.POINT2ST20.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.ATMOVITALST20.ID)

            AktivatedFlashBackupDevices.Add(AcceptedDevices.POINT2S20.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.POINT2ST25.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.ATMOVITALST25.ID)
            AktivatedFlashBackupDevices.Add(AcceptedDevices.ATMOVITALS20.ID)

            ' The power check runs unless the device ID is in the list and its SoftwareVersion is
            ' at least 1.77. For example, a listed device at 1.76 is still checked, and so is an
            ' unlisted device at 2.0. A result of -1 shows message 32 and exits. A result of 1
            ' asks the user, and answering No exits. Any other value continues.
            If Not (AktivatedFlashBackupDevices.IndexOf(DeviceModel.getInstance().CurrentDevice.ID) <> -1 And DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= Convert.ToSingle(1.77)) Then
                rciResult = prDeviceHandle.CheckDevicePower()
                If rciResult = -1 Then
                    MsgBox(IniLng(32), MsgBoxStyle.Exclamation, ProgName)
                    Exit Sub
                Else
                    If rciResult = 1 Then
                        Dim frageZweiteMessage As String = PRFrmMain.IniLng(28) & vbNewLine & PRFrmMain.IniLng(30)
                        If MsgBox(frageZweiteMessage, MsgBoxStyle.Critical + MsgBoxStyle.YesNo, ProgName) = MsgBoxResult.No Then
                            Exit Sub
                        End If
                    End If
                End If
            End If
            ' wait until connecting process is completed
            Thread.Sleep(WaitTime)
            ' Read Device memory and set it for use
            If (DeviceModel.getInstance().CurrentDevice IsNot Nothing) Then
                'auslesekommando CI am PortCom
                result = RCI.ErrorCodes.OK
                ' Exactly one read is attempted, depending on the device. If the device is neither
                ' CI nor able to record therapy or compliance data, result stays OK and no read is
                ' issued, so the port's Data still holds whatever the earlier step left there.
                If (DeviceModel.getInstance().CurrentDevice.IsCIProtocoll) Then
                    ' The CI read assigns result, so a failed CI read shows the error message below.
                    result = CType(DeviceModel.getInstance().PortCommunication.ReadData(CByte(116), CUInt(2048)), RCI.ErrorCodes)
                ElseIf (DeviceModel.getInstance().CurrentDevice.CanTherapyDataRecording) Then
                    ' Bulkmode kann nicht genutzt werden!!
                    result = CType(DeviceModel.getInstance().PortCommunication.ReadData(RCIcommand.THERAPY_READ.CmdValue, RCISubCommand.EMPTY_COMMAND), RCI.ErrorCodes)
                ElseIf (DeviceModel.getInstance().CurrentDevice.CanComplianceDataRecording) Then
                    ' The compliance read asks for whole 64-byte blocks below the minimum of the
                    ' used range.
                    blockoffsetMin = DeviceModel.getInstance().CurrentDevice.UsedComplianceRange.Min
                    chBlock = CByte(64)
                    ' Integer division drops any partial block. For example, a Min of 1000 gives
                    ' 1000 \ 64 = 15 blocks, covering 960 bytes.
                    chNoofBlocks = blockoffsetMin \ chBlock
                    result = CType(DeviceModel.getInstance().PortCommunication.ReadMemoryData(chNoofBlocks), RCI.ErrorCodes)
                End If

                ' Any code other than OK or APP_CANCEL shows the external error number. Processing
                ' then continues, so whatever data was received is still interpreted.
                If result <> RCI.ErrorCodes.OK And result <> RCI.ErrorCodes.APP_CANCEL Then
                    MsgBox(PRFrmMain.IniLng(4) + CStr(RCI.convertToExternErrorNumber(result)) + vbNewLine + PRFrmMain.IniLng(5), MsgBoxStyle.OkOnly)
                    ' Watch: Don't stop here
                End If

                ' The raw memory is reworked from the port's Data buffer and passed to
                ' interpretDeviceLogs. This must happen after the read above, which fills that
                ' buffer.
                rawdata = New DeviceRawData

                ' the received memory is the response of the massive Readcommand without fileheader
                rawdata.RawDeviceMemoryData = DeviceFileData.reworkReceivedDeviceMemory(DeviceModel.getInstance().PortCommunication.Data)
                ' interpretDeviceLogs is called with True and no second argument, so the logs are
                ' built from rawdata alone.
                DeviceModel.getInstance().interpretDeviceLogs(True, Nothing, rawdata)

                ' Memory mirrors the port's Data buffer and is set to Nothing when no data
                ' arrived, so later users of Memory must handle Nothing.
                If (DeviceModel.getInstance().PortCommunication.Data IsNot Nothing) Then
                    Memory = DeviceModel.getInstance().PortCommunication.Data
                Else
                    Memory = Nothing
                End If

                '****************************** Start Binärdaten überprüfen***************************
                If (Not DeviceModel.getInstance().CurrentDevice.IsCIProtocoll) Then

                    ' Baud renegotiation applies only to non-CI devices that record therapy data
                    ' with software version 2.0 or higher. It runs only after an OK or cancelled
                    ' read, so a failed read skips it.
                    If DeviceModel.getInstance().CurrentDevice.CanTherapyDataRecording Then
                        If DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.0) Then

                            If result = RCI.ErrorCodes.OK Or result = RCI.ErrorCodes.APP_CANCEL Then
                                ' After Requestburst possibly fault back time elapsed at device.
                                ' It causes a cannibalisation (misbehaviour) of Tx data. Above the return over all Tx bytes was buggy.~
                                ' There is a delay running in background and after delaytime the device returns to Tx mode where
                                ' last buggy data bytes causes cannibalisation from PC and the baudrate must be denegotiated.
                                ' That stops faulty connection causing crashed response from device by rejected bytes
                                log.InfoFormat(DeviceModel.getInstance().PortCommunication.Port + ": >> After Requestburst possibly fault back time elapsed at device. Try to negotiate baudrate with device again...")
                                ' The renegotiation reuses the port's current PortInfo, so the
                                ' same port is reopened at a freshly negotiated baud rate.
                                DeviceModel.getInstance().PortCommunication.getRCIDeviceWithBaudrateNegotiation(DeviceModel.getInstance().PortCommunication.PortInfo)
                            End If
                        End If
                    End If
                End If
            End If

        Catch ex As Exception

            ' Exceptions are logged and shown to the user. The caller gets no error, and the
            ' Finally block still closes the progress view.
            log.ErrorFormat("error while reading all device data, err: {0}, stack: {1}", ex.Message, ex.StackTrace)
            ' The exception message is shown as is after being logged with its stack trace. It is
            ' not rethrown.
            MsgBox(ex.Message, MsgBoxStyle.Critical, ProgName)

        Finally
            ' The progress view is closed here even on the early exits after the power-check
            ' messages, so it never stays open after those prompts.
            RaiseEvent CloseProgressView()
            ' Invalidating PRFrmMain forces a repaint so the main form reflects the newly loaded
            ' device state.
            PRFrmMain.Invalidate()

        End Try

    End Sub

#End Region


End Class
