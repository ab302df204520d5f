' Builds outgoing parameter buffers for the device and checks patient data against the device by
' reading it back. WriteServiceParaSend fills the shared ParaSend byte array at fixed offsets from
' DevicePara entries whose Changed flag is set, with more fields unlocked as ServiceMode rises.
' AcceptPatientDataClicked checks the connection state before calling SendPatientData.
' SendPatientData fills ParaSend through IniPatientSend and WritePatientSend, writes it with
' command 128, reads back with command 112, and compares each PatientPara Value with its Saved
' copy. DeletePatientData resets every PatientPara to its default and then runs the same
' send-and-verify path.
Imports System.Threading
Imports ObdeRa.formatlib
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog
Imports ObdeRa.devicedef
Imports System.Runtime.InteropServices

Partial Public Class PointCPAP
    Inherits MonoLevel

    ''' <summary>
    ''' Each parameter is encoded into ParaSend only when its Changed flag is 1, so the bytes of
    ''' unchanged parameters keep whatever the buffer already held. Counters take four bytes, least
    ''' significant first. ServiceMode 0 encodes only the filter time, alarm clock and date/time.
    ''' Level 1 adds the runtime and service counters and the panel-gated serial number. Level 2
    ''' adds the display flags, two more counters and an unconditional serial number.
    ''' </summary>
    Public Overrides Function WriteServiceParaSend()
        Try
            Dim Para As Integer
            Dim i As Integer
            Dim SNPos As Long

            ' Device and Alarm Time

            Para = ParaNames.FilterTime
            If DevicePara(Para).Changed = 1 Then
                ' The value is split into bytes by repeated Mod/\ 256. For example, 70000 gives
                ' 112 (70000 - 273*256), then 273 Mod 256 = 17, then 1, then 0. So offsets 57..60
                ' receive 112, 17, 1, 0.
                ParaSend(57) = DevicePara(Para).Value Mod 256
                i = CInt(DevicePara(Para).Value \ 256)
                ParaSend(58) = i Mod 256
                i = CInt(i \ 256)
                ParaSend(59) = i Mod 256
                ParaSend(60) = CInt(i \ 256)
            End If

            If DevicePara(ParaNames.AlarmClockState).Changed = 1 _
            Or DevicePara(ParaNames.AlarmClockHour).Changed = 1 _
            Or DevicePara(ParaNames.AlarmClockMinute).Changed = 1 Then
                ' The alarm state is multiplied by 128 to sit above the minute in one byte, so
                ' state 1 with minute 30 gives 158. The hour gets its own byte. All three are
                ' rewritten together when any one of them changed.
                ParaSend(39) = DevicePara(ParaNames.AlarmClockState).Value * 128 _
                                  + DevicePara(ParaNames.AlarmClockMinute).Value
                ParaSend(40) = DevicePara(ParaNames.AlarmClockHour).Value
            End If

            If DevicePara(ParaNames.AlarmClockSlumber).Changed = 1 Then
                ParaSend(23) = DevicePara(ParaNames.AlarmClockSlumber).Value
            End If

            ' A change to any of these five fields rewrites the whole time block. The seconds
            ' value is written too, although a change to seconds alone does not trigger this
            ' block.
            If DevicePara(ParaNames.TimeMinute).Changed = 1 _
            Or DevicePara(ParaNames.TimeHour).Changed = 1 _
            Or DevicePara(ParaNames.DateDay).Changed = 1 _
            Or DevicePara(ParaNames.DateMonth).Changed = 1 _
            Or DevicePara(ParaNames.DateYear).Changed = 1 Then
                ParaSend(0) = 0
                ParaSend(1) = DevicePara(ParaNames.TimeSecond).Value
                ParaSend(2) = DevicePara(ParaNames.TimeMinute).Value
                ParaSend(3) = DevicePara(ParaNames.TimeHour).Value
                ParaSend(4) = &HFF
                ParaSend(5) = DevicePara(ParaNames.DateDay).Value
                ParaSend(6) = DevicePara(ParaNames.DateMonth).Value
                i = DevicePara(ParaNames.DateYear).Value
                ' Only the last two decimal digits of the year are sent, so a value of 123 becomes
                ' 23.
                i = i Mod 100
                ParaSend(7) = i
            End If

            ' These two calls run on every invocation, whatever the Changed flags or ServiceMode.
            saveRCIParameter(ParaNames.MenuType, ParaSend)
            saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

            ' Everything below needs ServiceMode of at least 1. ServiceMode 2 enables the extra
            ' block further down.
            If ServiceMode >= 1 Then
                Para = ParaNames.StandByTime
                If DevicePara(Para).Changed = 1 Then
                    ParaSend(45) = DevicePara(Para).Value Mod 256
                    i = CInt(DevicePara(Para).Value \ 256)
                    ParaSend(46) = i Mod 256
                    i = CInt(i \ 256)
                    ParaSend(47) = i Mod 256
                    ParaSend(48) = CInt(i \ 256)
                End If

                Para = ParaNames.BlowerTime
                If DevicePara(Para).Changed = 1 Then
                    ParaSend(49) = DevicePara(Para).Value Mod 256
                    i = CInt(DevicePara(Para).Value \ 256)
                    ParaSend(50) = i Mod 256
                    i = CInt(i \ 256)
                    ParaSend(51) = i Mod 256
                    ParaSend(52) = CInt(i \ 256)
                End If

                Para = ParaNames.TherapyTime
                If DevicePara(Para).Changed = 1 Then
                    ParaSend(53) = DevicePara(Para).Value Mod 256
                    i = CInt(DevicePara(Para).Value \ 256)
                    ParaSend(54) = i Mod 256
                    i = CInt(i \ 256)
                    ParaSend(55) = i Mod 256
                    ParaSend(56) = CInt(i \ 256)
                End If

                Para = ParaNames.BlowerCycle
                If DevicePara(Para).Changed = 1 Then
                    ParaSend(65) = DevicePara(Para).Value Mod 256
                    i = CInt(DevicePara(Para).Value \ 256)
                    ParaSend(66) = i Mod 256
                    i = CInt(i \ 256)
                    ParaSend(67) = i Mod 256
                    ParaSend(68) = CInt(i \ 256)
                End If

                Para = ParaNames.FilterCycle
                If DevicePara(Para).Changed = 1 Then
                    ParaSend(69) = DevicePara(Para).Value Mod 256
                    i = CInt(DevicePara(Para).Value \ 256)
                    ParaSend(70) = i Mod 256
                    i = CInt(i \ 256)
                    ParaSend(71) = i Mod 256
                    ParaSend(72) = CInt(i \ 256)
                End If

                ' Service Time and Blower Service Time
                Para = ParaNames.StandByServiceTime
                ' The two service counters fill offsets 145..152, directly after the serial-number
                ' field at 113..144.
                If DevicePara(Para).Changed = 1 Then
                    ParaSend(145) = DevicePara(Para).Value Mod 256
                    i = CInt(DevicePara(Para).Value \ 256)
                    ParaSend(146) = i Mod 256
                    i = CInt(i \ 256)
                    ParaSend(147) = i Mod 256
                    ParaSend(148) = CInt(i \ 256)
                End If

                Para = ParaNames.BlowerServiceTime
                If DevicePara(Para).Changed = 1 Then
                    ParaSend(149) = DevicePara(Para).Value Mod 256
                    i = CInt(DevicePara(Para).Value \ 256)
                    ParaSend(150) = i Mod 256
                    i = CInt(i \ 256)
                    ParaSend(151) = i Mod 256
                    ParaSend(152) = CInt(i \ 256)
                End If

                ' The serial number is written at this level only while the serial-number panel on
                ' the times/counters form is visible.
                If prFrmTimesCounters.PnlSNSerivce.Visible Then
                    Para = ParaNames.SerialNumber
                    If DevicePara(Para).Changed = "1" Then
                        ' The serial number fills 32 bytes, offsets 113 through 144, one character
                        ' code per byte. Shorter strings are padded with zeros, and characters
                        ' past the 32nd are dropped. For example, "AB" gives 65, 66 followed by 30
                        ' zero bytes.
                        SNPos = 113
                        Dim SNDeviceActTemp As String = CStr(DevicePara(Para).Value)
                        While SNPos < 145
                            If Len(SNDeviceActTemp) > 0 Then
                                ParaSend(SNPos) = Asc(Left(SNDeviceActTemp, 1))
                                SNDeviceActTemp = Mid(SNDeviceActTemp, 2)
                            Else
                                ParaSend(SNPos) = 0
                            End If
                            SNPos += 1
                        End While
                    End If
                End If

                ' Level 2 writes the serial number again without checking the panel. When both
                ' conditions hold, the same bytes are simply written twice with identical content.
                If ServiceMode = 2 Then
                    Para = ParaNames.DisplayIntro
                    If DevicePara(Para).Changed = 1 Then
                        ' The display and EEPROM options at offsets 16..20 are single bytes taken
                        ' directly from their values.
                        ParaSend(16) = DevicePara(Para).Value
                    End If

                    Para = ParaNames.DisplaySWVersion
                    If DevicePara(Para).Changed = 1 Then
                        ParaSend(17) = DevicePara(Para).Value
                    End If

                    Para = ParaNames.DisplayTherapy
                    If DevicePara(Para).Changed = 1 Then
                        ParaSend(18) = DevicePara(Para).Value
                    End If

                    Para = ParaNames.EEPROMStorage
                    If DevicePara(Para).Changed = 1 Then
                        ParaSend(19) = DevicePara(Para).Value
                    End If

                    Para = ParaNames.DisplayParameter
                    If DevicePara(Para).Changed = 1 Then
                        ParaSend(20) = DevicePara(Para).Value
                    End If

                    Para = ParaNames.StandByCycle
                    If DevicePara(Para).Changed = 1 Then
                        ParaSend(61) = DevicePara(Para).Value Mod 256
                        i = CInt(DevicePara(Para).Value \ 256)
                        ParaSend(62) = i Mod 256
                        i = CInt(i \ 256)
                        ParaSend(63) = i Mod 256
                        ParaSend(64) = CInt(i \ 256)
                    End If

                    Para = ParaNames.StandByRealTime
                    If DevicePara(Para).Changed = 1 Then
                        ParaSend(73) = DevicePara(Para).Value Mod 256
                        i = CInt(DevicePara(Para).Value \ 256)
                        ParaSend(74) = i Mod 256
                        i = CInt(i \ 256)
                        ParaSend(75) = i Mod 256
                        ParaSend(76) = CInt(i \ 256)
                    End If

                    Para = ParaNames.BlowerRealTime
                    If DevicePara(Para).Changed = 1 Then
                        ParaSend(77) = DevicePara(Para).Value Mod 256
                        i = CInt(DevicePara(Para).Value \ 256)
                        ParaSend(78) = i Mod 256
                        i = CInt(i \ 256)
                        ParaSend(79) = i Mod 256
                        ParaSend(80) = CInt(i \ 256)
                    End If

                    Para = ParaNames.SerialNumber
                    If DevicePara(Para).Changed = "1" Then
                        SNPos = 113
                        Dim SNDeviceActTemp As String = CStr(DevicePara(Para).Value)
                        While SNPos < 145
                            If Len(SNDeviceActTemp) > 0 Then
                                ParaSend(SNPos) = Asc(Microsoft.VisualBasic.Left(SNDeviceActTemp, 1))
                                SNDeviceActTemp = Mid(SNDeviceActTemp, 2)
                            Else
                                ParaSend(SNPos) = 0
                            End If
                            SNPos += 1
                        End While
                    End If
                End If
            End If
        Catch ex As Exception
            ' Any exception ends the encoding at the failing step, leaving the bytes already
            ' written in ParaSend. A message is shown only when Debugvar is set.
            If Debugvar Then
                ErrorMessage("WriteSerivceParaSend, " + ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Function

    ''' <summary>
    ''' Sends patient data only when the current device is online and no realtime request is
    ''' running. In every other case it just informs the user.
    ''' </summary>
    Public Overrides Function AcceptPatientDataClicked()
        Try
            If DeviceModel.getInstance.CurrentDevice.OnlineState = OnlineState.ONLINE Then
                If DeviceModel.getInstance.PortCommunication.RegularRequester.IsRealtimeRunning Then
                    ' shouldn't send during realtime
                    MsgBox(PRFrmMain.DataLng(23), MsgBoxStyle.OkOnly, ProgName)
                    Exit Function
                End If
                SendPatientData()
            Else
                ' When offline, the user is offered a device search. Answering Yes starts the
                ' search but does not send the data afterwards.
                If MsgBox(PRFrmMain.IniLng(7) & Chr(13) + Chr(10) & PRFrmMain.IniLng(25), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                    PRFrmMain.MnuASearch_Click(Nothing, Nothing)
                End If
            End If
        Catch ex As Exception
            log.Error("error in Method AcceptPatientDataClicked", ex)
        End Try
    End Function

    ''' <summary>
    ''' Writes the patient buffer and then verifies it by reading the device back. The local Changed
    ''' flag does two jobs: it records that an error message has already been shown, and it marks a
    ''' detected mismatch. Once set, later failure messages and the comparison are suppressed.
    ''' </summary>
    Public Overloads Sub SendPatientData()

        Dim DataReadP(2603) As Byte
        Dim block As Long
        Dim TmpString As String
        Dim Longvar As Long
        Dim Changed As Boolean
        Dim ReadBlocks As Long()
        Dim NewAdress As Long

        Try
            Changed = False

            IniPatientSend()
            WritePatientSend()
            ' WriteData returns 0 on success and 99999 for a special case handled below. Any other
            ' value is a block number that is reported to the user. Setting Changed stops the
            ' later verification from producing a second message.
            block = DeviceModel.getInstance.PortCommunication.WriteData(128, ParaSend, PRDeviceHandle.GetBlockNumber(128))
            If block <> 0 And block <> 99999 Then
                MsgBox(PRFrmMain.IniLng(4) + CStr(block) + Chr(13) + Chr(10) _
                     + PRFrmMain.IniLng(5) + Chr(13) + Chr(10) _
                     + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                Changed = True
            End If
            ' In the 99999 case the code does not verify the write. It reads all patient data
            ' back, loads it and refreshes the view, then returns.
            If block = 99999 Then
                ' ReadBlocks holds 16 flags marking which data blocks correspond to read addresses
                ' up to LastReadSequenz.
                ReDim ReadBlocks(15)
                For Longvar = 0 To 15
                    ReadBlocks(Longvar) = 0
                Next
                'no parameterdata in ParaReceive change, but request all patientdata
                Threading.Thread.Sleep(50)
                If DeviceModel.getInstance.PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND) = 0 Then
                    For NewAdress = 0 To 40
                        ' Addresses 0-2 map to blocks 0-2, 3 to block 5, 4 to block 6, and 5 to
                        ' blocks 3, 4, 7 and 9-12. Addresses 6-8 map to blocks 8, 13 and 14, and
                        ' address 40 to block 15. Addresses 9-39 mark nothing.
                        If NewAdress <= LastReadSequenz Then
                            Select Case NewAdress
                                Case 0 To 4
                                    If NewAdress <= 2 Then
                                        ReadBlocks(NewAdress) = 1
                                    End If
                                    If NewAdress = 3 Then
                                        ReadBlocks(5) = 1
                                    End If
                                    If NewAdress = 4 Then
                                        ReadBlocks(6) = 1
                                    End If
                                Case 5
                                    ReadBlocks(7) = 1
                                    ReadBlocks(3) = 1
                                    ReadBlocks(4) = 1
                                    ReadBlocks(9) = 1
                                    ReadBlocks(10) = 1
                                    ReadBlocks(11) = 1
                                    ReadBlocks(12) = 1
                                Case 6 To 8
                                    If NewAdress = 6 Then
                                        ReadBlocks(8) = 1
                                    End If
                                    If NewAdress = 7 Then
                                        ReadBlocks(13) = 1
                                    End If
                                    If NewAdress = 8 Then
                                        ReadBlocks(14) = 1
                                    End If
                                Case 40
                                    ReadBlocks(15) = 1
                            End Select
                        End If
                    Next
                Else
                    ' A failed read-back (non-zero ReadData result) reports code 1070 and exits
                    ' without touching PatientData or the view.
                    MsgBox(PRFrmMain.IniLng(4) + "1070" + Chr(13) + Chr(10) _
                         + PRFrmMain.IniLng(5) + Chr(13) + Chr(10) _
                         + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    Exit Sub
                End If
                ' The received buffer is stored and decoded before the plausibility check. A
                ' failed check (code 1060) still lets the view refresh.
                PatientData = DeviceModel.getInstance.PortCommunication.Data
                WritePatientData(False, DeviceModel.getInstance.PortCommunication.Data)
                If Not PlausibilityPatientPara() Then
                    MsgBox(PRFrmMain.IniLng(4) + "1060" + Chr(13) + Chr(10) _
                         + PRFrmMain.IniLng(5) + Chr(13) + Chr(10) _
                         + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                PRDeviceHandle.WriteValuesofView(prFrmPatient)

                Exit Sub
            End If
            ' Short pause between the write and the read-back, as in the 99999 path.
            Threading.Thread.Sleep(50)


            TmpString = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 45, "Checking Patient Data")
            ChangeProgressComment(TmpString)

            ' If the read-back fails, 1070 is shown only when no write error was reported earlier.
            ' Changed is then set so that the comparison and the view refresh are skipped.
            If Not DeviceModel.getInstance.PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND) = 0 Then
                If Not Changed Then
                    MsgBox(PRFrmMain.IniLng(4) + "1070" + Chr(13) + Chr(10) _
                         + PRFrmMain.IniLng(5) + Chr(13) + Chr(10) _
                         + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                Changed = True
            End If
            If Not Changed Then
                PatientData = DeviceModel.getInstance.PortCommunication.Data
                WritePatientData(False, DeviceModel.getInstance.PortCommunication.Data)
                If Not PlausibilityPatientPara() Then
                    MsgBox(PRFrmMain.IniLng(4) + "1060" + Chr(13) + Chr(10) _
                         + PRFrmMain.IniLng(5) + Chr(13) + Chr(10) _
                         + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                ' For every parameter flagged as changed, a read-back value equal to Saved clears
                ' the flag. A different value keeps the flag and marks the send as failed.
                ' Parameters whose flag was 0 are not checked.
                For Longvar = 0 To UBound(PatientPara)
                    If PatientPara(Longvar).Changed = 1 Then
                        If PatientPara(Longvar).Value = PatientPara(Longvar).Saved Then
                            PatientPara(Longvar).Changed = 0
                        Else
                            Changed = True
                            PatientPara(Longvar).Changed = 1
                        End If
                    End If
                Next

                ' Code 1080 means the read-back succeeded but at least one flagged parameter
                ' differs from the value that was meant to be saved.
                If Changed Then
                    MsgBox(PRFrmMain.IniLng(4) + "1080" + Chr(13) + Chr(10) _
                         + PRFrmMain.IniLng(5) + Chr(13) + Chr(10) _
                         + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                ' The view is refreshed even after a mismatch, so it shows the values read back
                ' from the device.
                PRDeviceHandle.WriteValuesOfView(prFrmPatient)
            End If

        Catch ex As Exception
            ' Exceptions are only logged, and no message is shown to the user.
            log.Error("error while tried to send Patientdata", ex)
        End Try

    End Sub

    ''' <summary>
    ''' Value and Saved are both set to the default and every flag is raised. SendPatientData
    ''' therefore writes all parameters and checks each one against its default. Flags clear only
    ''' for parameters the device confirms.
    ''' </summary>
    Public Function DeletePatientData()
        Dim n As Integer
        Try
            For n = 0 To UBound(PatientPara)
                PatientPara(n).Value = PatientPara(n).Def
                PatientPara(n).Saved = PatientPara(n).Def
                PatientPara(n).Changed = 1
            Next n

            SendPatientData()

            Exit Function
        Catch ex As Exception
            ' Errors are swallowed and reported only when Debugvar is set.
            If Debugvar Then ErrorMessage("DeletePatientData, " + ex.ToString, "AutoTREND.vb")
        End Try
    End Function

End Class
