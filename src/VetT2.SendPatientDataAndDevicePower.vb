' Checks for unsaved patient and device parameter edits and offers to send them, writes the PC
' clock into the device date and time parameters, sends patient data and verifies it by reading it
' back, and reads the power LED state. The methods share the PatientPara and DevicePara arrays,
' whose Changed flag of 1 marks an unsent edit, and PortCommunication.Data, which holds the reply
' to the most recent read. Each ReadData call is therefore followed directly by taking Data,
' before any other request can replace it. SendPatientData clears a patient Changed flag only
' after the read-back confirms the value, so IsAllChangesSaved keeps prompting until the device
' holds the data.
Option Strict Off
Option Explicit On

Imports System.threading
Imports log4net
Imports ObdeRa.common
Imports ObdeRa.devicecom
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog

Partial Public Class VetT2
    Inherits Device


    ' ****************************************************************************************************************
    ' Function IsAllChangesSaved  
    '
    ' ****************************************************************************************************************
    Public Overridable Function IsAllChangesSaved() As Boolean

        ' MySender and MyEventArgs are never assigned, so the save menu handlers further down
        ' receive Nothing for both arguments.
        Dim MySender As Object
        Dim MyEventArgs As System.EventArgs
        ' PatientChanged and PatientChangedOldSW cannot both be set, because the firmware version
        ' test below sends every changed patient entry to one flag or the other.
        Dim ParaChanged, PatientAccepted, PatientChanged, ServiceParaChanged, PatientChangedOldSW As Boolean
        Dim MsgResult As Long
        Dim i As Integer
        Dim ServiceParas() As Integer
        Try
            PatientChanged = False
            PatientAccepted = False
            PatientChangedOldSW = False
            ParaChanged = False
            ServiceParaChanged = False

            'set on true. if no change is made by the user
            IsAllChangesSaved = True

            'run through all patient parameters and check, if they were changed
            For i = 0 To UBound(PatientPara)
                ' A firmware version of 1.502 or newer gets the shared prompt below. Older
                ' firmware gets its own prompt later, which can lead to the offer to save the
                ' patient data to a file.
                If PatientPara(i).Changed = 1 Then
                    If PrSWVersion >= 1.502F Then
                        PatientChanged = True
                    Else
                        PatientChangedOldSW = True
                    End If
                End If
            Next

            'parameters that belong to times and counters
            ServiceParas = New Integer() {ParaNames.FilterTime, ParaNames.AlarmClockState, ParaNames.AlarmClockHour, ParaNames.AlarmClockMinute, _
                                          ParaNames.AlarmClockSlumber, ParaNames.HeatingStep, ParaNames.LCD, ParaNames.FilterCycle, _
                                          ParaNames.BlowerCycle, ParaNames.StandByServiceTime, ParaNames.BlowerServiceTime, ParaNames.StandByTime, _
                                          ParaNames.BlowerTime, ParaNames.TherapyTime, ParaNames.SerialNumber, ParaNames.DisplayIntro, _
                                          ParaNames.DisplaySWVersion, ParaNames.DisplayTherapy, ParaNames.EEPROMStorage, ParaNames.DisplayParameter, _
                                          ParaNames.StandByCycle, ParaNames.StandByRealTime, ParaNames.BlowerRealTime, ParaNames.DateDay, _
                                          ParaNames.DateMonth, ParaNames.DateYear, ParaNames.TimeHour, ParaNames.TimeMinute, _
                                          ParaNames.TimeSecond, ParaNames.WeekDay, ParaNames.IntroDeviceNameTimeout}

            'run through all device parameters and check, if they were changed
            For i = 0 To UBound(DevicePara)
                If DevicePara(i).Changed = 1 Then
                    ' The array is cast to IList so IndexOf can search the boxed Integer values. A
                    ' changed index found in ServiceParas counts as a times-and-counters change,
                    ' and any other changed index counts as an ordinary parameter change.
                    If CType(ServiceParas, IList).IndexOf(i) <> -1 Then
                        ServiceParaChanged = True
                    Else
                        ParaChanged = True
                    End If
                End If
            Next

            ' With no current device, or a device that is not online, no prompt is shown and the
            ' function keeps its default result of True.
            If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                If DeviceModel.getInstance.CurrentDevice.OnlineState = devicedef.OnlineState.ONLINE Then
                    If PatientChanged Or ParaChanged Or ServiceParaChanged Then
                        ' Only Cancel gives False, which the caller can use to stop what it was
                        ' doing. Both Yes and No let it continue with True.
                        MsgResult = MsgBox(PRFrmMain.IniLng(50) & vbCrLf & PRFrmMain.IniLng(51), MsgBoxStyle.YesNoCancel Or MsgBoxStyle.Question, ProgName)
                        Select Case MsgResult
                            Case MsgBoxResult.Yes
                                ' For these data sources all pending changes go out in one
                                ' SendParametersToSD call, whatever group they belong to.
                                If DeviceModel.getInstance.CurrentDevice.DataSource Is DeviceGroup.PDB Or DeviceModel.getInstance.CurrentDevice.DataSource Is DeviceGroup.SD_Device Or DeviceModel.getInstance.CurrentDevice.DataSource Is DeviceGroup.SD_INIT Then
                                    PRFrmMain.SendParametersToSD()
                                Else
                                    ' For a CPAP source each changed group is handled in turn: its
                                    ' view is shown, a separate confirmation is asked, and the
                                    ' matching send routine runs. Any other data source sends
                                    ' nothing on Yes.
                                    If DeviceModel.getInstance.CurrentDevice.DataSource Is DeviceGroup.CPAP Then
                                        If ParaChanged Then
                                            SelectView(MainViews.ParameterSettings)
                                            If MsgBox(PRFrmMain.IniLng(52) & vbCrLf & PRFrmMain.IniLng(53), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                                                SendParametersClicked()
                                                ' catchParameterChangedStatus runs after each
                                                ' confirmed send, so the main form sees the state
                                                ' left by that send.
                                                PRFrmMain.catchParameterChangedStatus()
                                            End If
                                        End If
                                        If ServiceParaChanged Then
                                            SelectView(MainViews.TimesAndCounters)
                                            If MsgBox(PRFrmMain.IniLng(52) & vbCrLf & PRFrmMain.IniLng(53), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                                                SendServiceParametersClicked()
                                                PRFrmMain.catchParameterChangedStatus()
                                            End If
                                        End If
                                        If PatientChanged Then
                                            SelectView(MainViews.Patient)
                                            If MsgBox(PRFrmMain.IniLng(52) & vbCrLf & PRFrmMain.IniLng(53), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                                                AcceptPatientDataClicked()
                                                PRFrmMain.catchParameterChangedStatus()
                                            End If
                                        End If
                                    End If
                                End If
                            Case MsgBoxResult.No
                                ' Exit Function here also skips the older-firmware prompt and the
                                ' offer to save to a file.
                                IsAllChangesSaved = True
                                Exit Function
                            Case MsgBoxResult.Cancel
                                IsAllChangesSaved = False
                                Exit Function
                        End Select
                    End If

                    ' This branch can run even when the first prompt was not shown, because on
                    ' older firmware only PatientChangedOldSW is set.
                    If PatientChangedOldSW Then
                        SelectView(MainViews.Patient)
                        If MsgBox(PRFrmMain.IniLng(54) & vbCrLf & PRFrmMain.IniLng(55), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                            AcceptPatientDataClicked()
                            ' PatientAccepted is set only on this path, so the offer to save to a
                            ' file appears only for firmware older than 1.502.
                            PatientAccepted = True
                        End If
                    End If
                End If
            End If

            'offer to save the accepted patient data to a file
            If PatientAccepted Then
                If MsgBox(PRFrmMain.IniLng(56) & vbCrLf & PRFrmMain.IniLng(57), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                    SelectView(MainViews.Patient)
                    ' Saving to a file is refused with an error message while realtime requests
                    ' are running.
                    If Not DeviceModel.getInstance.PortCommunication.RegularRequester.IsRealtimeRunning Then
                        ' With no file open, Save As asks for a target. Otherwise the open file is
                        ' overwritten.
                        If Not FileOpened Then
                            PRFrmMain.MnuSaveAs_Click(MySender, MyEventArgs)
                        Else
                            PRFrmMain.MnuSave_Click(MySender, MyEventArgs)
                        End If
                    Else
                        showErrorMessage(PRFrmMain.IniLng(58))
                    End If
                End If
            End If

        Catch ex As Exception
            ' An exception is logged only when Debugvar is set. The result then stays True from
            ' the start, so the caller continues as if nothing were pending.
            If Debugvar Then ErrorMessage("IsAllChangesSaved, " & ex.ToString, "AutoCPAP")
        End Try

    End Function


    ' ****************************************************************************************************************
    'Function WriteDateTimeNow 
    ' ****************************************************************************************************************
    Public Function WriteDateTimeNow()

        ' The time is captured once, so every field written below comes from the same moment.
        Dim dtNow As Date = Now
        prDeviceHandle.SaveParaChanges(ParaNames.DateDay, CLng(Microsoft.VisualBasic.DateAndTime.Day(dtNow)))
        prDeviceHandle.SaveParaChanges(ParaNames.DateMonth, CLng(Microsoft.VisualBasic.DateAndTime.Month(dtNow)))
        ' Only the last two digits of the year are stored, so a year ending in 07 is written as 7.
        prDeviceHandle.SaveParaChanges(ParaNames.DateYear, CLng(Microsoft.VisualBasic.DateAndTime.Year(dtNow) Mod 100))

        'primaere Werte bestimmen und Uhrzeit bei VetT2 eintragen 
        prDeviceHandle.SaveParaChanges(ParaNames.WeekDay, CLng(Microsoft.VisualBasic.DateAndTime.Weekday(dtNow, FirstDayOfWeek.Sunday)))
        ' With Sunday as the first day, Weekday gives 1 for Sunday through 7 for Saturday.
        prDeviceHandle.SaveParaChanges(ParaNames.TimeSecond, CLng(Microsoft.VisualBasic.DateAndTime.Second(dtNow)))
        prDeviceHandle.SaveParaChanges(ParaNames.TimeMinute, CLng(Microsoft.VisualBasic.DateAndTime.Minute(dtNow)))
        ' These calls only record parameter changes through SaveParaChanges. This function does
        ' not transmit anything to the device.
        prDeviceHandle.SaveParaChanges(ParaNames.TimeHour, CLng(Microsoft.VisualBasic.DateAndTime.Hour(dtNow)))

    End Function

    ' ****************************************************************************************************************
    ' Procedure SendPatientData
    '
    ' ****************************************************************************************************************
    Public Sub SendPatientData()
        Dim PatDataReceived As Byte()
        ' ReDim gives 2604 bytes, indices 0 to 2603.
        ReDim PatDataReceived(2603)
        Dim ErrFound As Boolean
        Dim Response As Long
        Dim j As Long
        Dim ArraySize As Long
        Dim CurrProgStep As String
        Try

            '*******************************
            ' Ini Arrays for Sending
            '
            '********************************
            ErrFound = False
            ' Both routines are called before the write below, which transmits ParaSend under
            ' command 128.
            IniPatientSend()
            WritePatientSend()

            'transmit patient data
            Response = DeviceModel.getInstance.PortCommunication.WriteData(128, ParaSend, prDeviceHandle.GetBlockNumber(128))

            'Write was successful or not
            If Response <> 0 And Response <> 99999 Then
                ' Any result other than 0 or 99999 is reported with its code but does not stop the
                ' procedure here. The read-back below still runs, and ErrFound makes it end before
                ' the Changed flags are touched.
                showErrorMessage(PRFrmMain.IniLng(4) & Response & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39))
                ErrFound = True
            End If

            'CheckSum error received
            If Response = 99999 Then
                ' The 50 ms pause before the read-back is also used on the normal path below.
                System.Threading.Thread.Sleep(50)

                'Read patientdata to check, if they were accepted
                If DeviceModel.getInstance.PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND) Then
                    ' A nonzero result from ReadData counts as a failed read, the same convention
                    ' CheckDevicePower uses with its 0 test.
                    showErrorMessage(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39))
                    ErrFound = True
                    Exit Sub
                End If

                'try to update application parameters withpatient data
                PatientData = DeviceModel.getInstance.PortCommunication.Data
                ' The device's copy replaces the local patient values, and the form is redrawn.
                ' The Changed flags are left set, so the edits still count as unsaved.
                WritePatientData(False, DeviceModel.getInstance.PortCommunication.Data)

                'check if values are plausable
                If Not PlausibilityPatientPara() Then
                    showErrorMessage(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39))
                End If

                ' Exit Sub skips the Changed-flag loop and WriteValuesOfView.
                DesignView(Deklarationen.prFrmPatient)
                Exit Sub
            End If

            System.Threading.Thread.Sleep(50)

            CurrProgStep = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 45, "Checking Patient Data")
            ChangeProgressComment(CurrProgStep)

            'Read patientdata to check, if the acception was successful
            If DeviceModel.getInstance.PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND) Then
                ' The read-failure message is shown only when no write error has been reported
                ' yet, so the user sees one message.
                If Not ErrFound Then
                    showErrorMessage(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39))
                End If
                ErrFound = True
            End If

            'exit if severe error (read patientdata) occured
            If ErrFound Then Exit Sub


            'try to update application parameters withpatient data
            PatientData = DeviceModel.getInstance.PortCommunication.Data
            ' WritePatientData refreshes the local values from the read-back, and the loop below
            ' relies on this to compare Value with Saved.
            WritePatientData(False, DeviceModel.getInstance.PortCommunication.Data)

            'check if values are plausable
            If Not PlausibilityPatientPara() Then
                showErrorMessage(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39))
            End If


            'remove changed flag from parameters that were saved to the device
            'and check if there are some un saved data
            ArraySize = UBound(PatientPara)
            For j = 0 To ArraySize
                ' A changed entry is confirmed when Value equals Saved. For example, Value 12 with
                ' Saved 12 clears the flag, and Value 12 with Saved 11 keeps it and raises error
                ' 1080.
                If PatientPara(j).Changed = 1 Then
                    ' Entry 15 is cleared whether or not its values match.
                    If j <> 15 Then
                        If PatientPara(j).Value = PatientPara(j).Saved Then
                            PatientPara(j).Changed = 0
                        Else
                            ErrFound = True
                            PatientPara(j).Changed = 1
                        End If
                    Else
                        PatientPara(j).Changed = 0
                    End If
                End If
            Next

            If ErrFound Then
                showErrorMessage(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39))
            End If


            ' The patient view is refreshed from the device handle, whether or not any mismatch
            ' was found.
            prDeviceHandle.WriteValuesOfView(prFrmPatient)



        Catch ex As Exception
            log.Error("error while tried to send Patientdata", ex)

        End Try
    End Sub

    ' ****************************************************************************************************************
    ' Function CheckDevicePower Check that Power Light is ON
    '
    ' OUTPUT: -1 read request for the LED state was not successful
    '          0 none of the power bits is set
    '          1 one of the power bits is set
    ' ****************************************************************************************************************
    Public Function CheckDevicePower() As Integer

        ' ByteParaAR(k) will hold bit k of status byte 2, least significant bit first.
        Dim ByteParaAR(7) As Byte
        Dim ResponseDevicePower, Counter As Integer
        Dim DataDevicePower() As Byte
        Try

            'request state of LED's
            ResponseDevicePower = DeviceModel.getInstance.PortCommunication.ReadData(&H40, RCISubCommand.EMPTY_COMMAND)
            ' Data is taken even when the read fails, but it is only used after a result of 0.
            DataDevicePower = DeviceModel.getInstance.PortCommunication.Data

            If ResponseDevicePower = 0 Then
                'convert Byte to 8 Bit
                For Counter = 0 To 7
                    ' Each pass takes the lowest bit and halves the byte, which consumes byte 2 in
                    ' place and leaves it at zero. For 20 the bits come out as 0,0,1,0,1,0,0,0, so
                    ' bits 2 and 4 are set.
                    ByteParaAR(Counter) = DataDevicePower(2) Mod 2
                    DataDevicePower(2) = DataDevicePower(2) \ 2
                Next

                'one of the power bits set
                If ByteParaAR(2) = 1 Or ByteParaAR(3) = 1 Or ByteParaAR(4) = 1 Or ByteParaAR(5) = 1 Then
                    CheckDevicePower = 1
                Else
                    CheckDevicePower = 0
                End If

            Else
                'read request not successful - communication problems
                CheckDevicePower = -1
            End If

        Catch ex As Exception
            ' An exception gives -1 (unknown).
            CheckDevicePower = -1
            ' The exception is reported only when Debugvar is set, and the caller sees only the -1
            ' result.
            If Debugvar Then ErrorMessage("CheckDevicePower, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

End Class
