' Records user edits to device and patient parameters by comparing each new value with its saved
' copy, and performs a factory reset on the connected device. The three saveParaChanges overloads
' split on the parameter index: below 256 it addresses Device.DevicePara, from 256 upward it
' addresses Device.PatientPara at index minus 256. Each overload handles only its own set of
' indices and ignores the rest, setting Changed to 0 or 1 and storing the new Value while leaving
' Saved untouched. DeleteFactory erases the device memory and patient data, resets factory
' parameters to their defaults and sends them with the current clock. It then reads them back to
' verify them before refreshing the views.
Imports System.Threading
Imports ObdeRa.common.ResourceTools

Partial Public Class PointS20
    Inherits MonoLevel
    ''' <summary>
    ''' Handles the Long-valued parameters: only the device names listed below and patient offsets
    ''' 6, 8, 9, 10 and 11; any other index is ignored, with Changed and Value left as they were.
    ''' </summary>
    Public Overridable Overloads Sub saveParaChanges(ByVal ParaIndex As Integer, ByVal lValue As Long)
        'sets the parameter as changed, if the current value is different from the saved value
        'all long values

        If (ParaIndex < 256) Then
            Select Case ParaIndex
                Case Deklarationen.ParaNames.FilterTime, _
                     Deklarationen.ParaNames.StandByTime, _
                     Deklarationen.ParaNames.BlowerTime, _
                     Deklarationen.ParaNames.TherapyTime, _
                     Deklarationen.ParaNames.StandByServiceTime, _
                     Deklarationen.ParaNames.BlowerServiceTime, _
                     Deklarationen.ParaNames.StandByRealTime, _
                     Deklarationen.ParaNames.BlowerRealTime, _
                     Deklarationen.ParaNames.AlarmClockState, _
                     Deklarationen.ParaNames.MaskAlarmState, _
                     Deklarationen.ParaNames.AutoState, _
                     Deklarationen.ParaNames.PinState, _
                     Deklarationen.ParaNames.PinCode, _
                     Deklarationen.ParaNames.DateDay, _
                     Deklarationen.ParaNames.DateMonth, _
                     Deklarationen.ParaNames.DateYear, _
                     Deklarationen.ParaNames.TimeHour, _
                     Deklarationen.ParaNames.TimeMinute, _
                     Deklarationen.ParaNames.TimeSecond, _
                     Deklarationen.ParaNames.AlarmClockHour, _
                     Deklarationen.ParaNames.AlarmClockMinute

                    ' Changed is 0 when the value returns to what was saved, so reverting an edit
                    ' clears the flag rather than leaving it set.
                    If (Device.DevicePara(ParaIndex).Saved = lValue) Then
                        Device.DevicePara(ParaIndex).Changed = 0
                    Else
                        Device.DevicePara(ParaIndex).Changed = 1
                    End If
                    Device.DevicePara(ParaIndex).Value = lValue
            End Select
        Else

            ' Patient parameters are addressed from 256 upward, so ParaIndex 262 reaches
            ' PatientPara(6).
            Select Case ParaIndex - 256
                Case 6, 8, 9, 10, 11

                    If (Device.PatientPara(ParaIndex - 256).Saved = lValue) Then
                        Device.PatientPara(ParaIndex - 256).Changed = 0
                    Else
                        Device.PatientPara(ParaIndex - 256).Changed = 1
                    End If
                    Device.PatientPara(ParaIndex - 256).Value = lValue
            End Select
        End If
    End Sub
    ''' <summary>
    ''' String overload: serial number, intro text and language on the device side, and patient
    ''' offsets 0 to 5 and 12 to 15; other indices are ignored.
    ''' </summary>
    Public Overridable Overloads Function saveParaChanges(ByVal ParaIndex As Integer, _
                            ByVal sValue As String)
        'sets the parameter as changed, if the current value is different from the saved value
        'all string and dual values

        If (ParaIndex < 256) Then
            Select Case ParaIndex
                Case Deklarationen.ParaNames.SerialNumber

                    If (Device.DevicePara(ParaIndex).Saved = sValue) Then
                        Device.DevicePara(ParaIndex).Changed = 0
                    Else
                        Device.DevicePara(ParaIndex).Changed = 1
                    End If
                    Device.DevicePara(ParaIndex).Value = sValue

                Case Deklarationen.ParaNames.IntroText
                    ' Intro text counts as unchanged when both trimmed texts match ignoring case,
                    ' so added spaces or a change of letter case alone do not mark it.
                    If (StrComp(Trim(Device.DevicePara(ParaIndex).Saved), Trim(sValue), CompareMethod.Text) = 0) Then
                        Device.DevicePara(ParaIndex).Changed = 0
                    Else
                        Dim sCompSaved, sComp As Char
                        sCompSaved = Left(Device.DevicePara(ParaIndex).Saved, 1)
                        sComp = Left(Trim(sValue), 1)
                        ' A text whose first character is Chr(0) on both sides is also treated as
                        ' unchanged, even when the rest differs.
                        If (sCompSaved = Chr(0) And sComp = Chr(0)) Then
                            Device.DevicePara(ParaIndex).Changed = 0
                        Else
                            Device.DevicePara(ParaIndex).Changed = 1
                        End If
                    End If
                    Device.DevicePara(ParaIndex).Value = sValue

                Case Deklarationen.ParaNames.Language
                    Dim i As Integer
                    ' Looks up the language name in LngLng ignoring case; on a match i is its
                    ' position, otherwise the loop ends with i one past UBound.
                    For i = 0 To UBound(Deklarationen.PRFrmMain.LngLng, 1)
                        If (StrComp(sValue, Deklarationen.PRFrmMain.LngLng(i), CompareMethod.Text) = 0) Then Exit For
                    Next i
                    If (i > UBound(Deklarationen.PRFrmMain.LngLng, 1)) Then
                        ' An unknown name does not change the parameter: Value is reset to Saved
                        ' and the flag is cleared.
                        Device.DevicePara(ParaIndex).Value = Device.DevicePara(ParaIndex).Saved
                        Device.DevicePara(ParaIndex).Changed = 0

                    Else
                        ' Language is stored as its list position, not its name, so Saved is
                        ' compared with the index i.
                        If (i <> Device.DevicePara(ParaIndex).Saved) Then
                            Device.DevicePara(ParaIndex).Changed = 1
                        Else
                            Device.DevicePara(ParaIndex).Changed = 0
                        End If
                        Device.DevicePara(ParaIndex).Value = i
                    End If
            End Select
        Else

            Select Case ParaIndex - 256
                Case 0, 1, 2, 3, 4, 5, 12, 13, 14, 15

                    If (Device.PatientPara(ParaIndex - 256).Saved = sValue) Then
                        Device.PatientPara(ParaIndex - 256).Changed = 0
                    Else
                        Device.PatientPara(ParaIndex - 256).Changed = 1
                    End If
                    Device.PatientPara(ParaIndex - 256).Value = sValue

            End Select
        End If
    End Function
    ''' <summary>
    ''' DateTime overload; only patient offset 7, that is ParaIndex 263, is handled.
    ''' </summary>
    Public Overridable Overloads Sub saveParaChanges(ByVal ParaIndex As Integer, ByVal dValue As DateTime)
        'sets the parameter as changed, if the current value is different from the saved value
        'all DateTime values

        Dim lValue As Integer

        If Not (ParaIndex < 256) Then
            Select Case ParaIndex - 256
                Case 7
                    ' Packs the date into one number: day in the lowest byte, month in the next,
                    ' year from bit 16 upward; day 5 and month 3 give 5 + 768 = 773 in the low 16
                    ' bits.
                    lValue = dValue.Day + dValue.Month * 256 + dValue.Year * 65536

                    If (Device.PatientPara(ParaIndex - 256).Saved = lValue) Then
                        Device.PatientPara(ParaIndex - 256).Changed = 0
                    Else
                        Device.PatientPara(ParaIndex - 256).Changed = 1
                    End If
                    Device.PatientPara(ParaIndex - 256).Value = lValue
            End Select
        End If
    End Sub
    ''' <summary>
    ''' Assigns the fixed view positions used for this device; an error is reported only when
    ''' Debugvar is set and is otherwise ignored.
    ''' </summary>
    Public Overrides Sub DefViewIndex()
        Try
            Deklarationen.ViewPatient = 0
            Deklarationen.ViewSettings = 1
            Deklarationen.ViewTherapy = 2
            Deklarationen.ViewDataEvents = 3
            Deklarationen.ViewTimesCounters = 4

        Catch ex As Exception
            If Debugvar Then ErrorMessage(("DefViewIndex, " + ex.ToString), "AutoTREND.vb")
        End Try
    End Sub
    Public Overrides Function DeleteFactory()

        Dim SubCommandByte As Integer
        Dim bDummy As Boolean
        Dim i As Integer
        Dim bSerialNumberRewriten As Boolean = False
        Dim bModeRewriten As Boolean = False
        Dim sCaption As String
        Dim sComment As String
        Dim j As Integer
        Try
            prDeviceHandle.DeleteMemory()
            Thread.Sleep(500)

            sCaption = getResourceString(PRFrmMain.IniLng, 36, "Data Export")
            ChangeProgressCaption(sCaption)

            sComment = getResourceString(PRFrmMain.IniLng, 47, "Deleting Patient Data")
            ChangeProgressComment(sComment)
            prDeviceHandle.DeletePatientData()

            sComment = getResourceString(PRFrmMain.ServiceLng, 8, "Send Original Factory Parameters")
            ChangeProgressComment(sComment)

            ' Every parameter flagged Factory is set back to its Def value and marked changed; the
            ' same Factory and Changed flags decide later which parameters are verified after the
            ' read-back.
            For i = 0 To UBound(DevicePara)
                If (DevicePara(i).Factory) Then
                    DevicePara(i).Changed = 1
                    DevicePara(i).Value = DevicePara(i).Def
                End If
            Next i

            IniParaSend()
            WriteParaSend()
            WriteServiceParaSend()
            ' After the send buffers are prepared, the first eight bytes of ParaSend are
            ' overwritten with the PC clock: 0, seconds, minutes, hours, 255, day, month and the
            ' year modulo 100, so only its last two digits are sent.
            ParaSend(0) = 0
            Dim dtNow As Date = Now
            j = Second(dtNow)
            ParaSend(1) = j
            j = Minute(dtNow)
            ParaSend(2) = j
            j = Hour(dtNow)
            ParaSend(3) = j
            ParaSend(4) = 255
            j = DateAndTime.Day(dtNow)
            ParaSend(5) = j
            j = Month(dtNow)
            ParaSend(6) = j
            j = Year(dtNow)
            j = j Mod 100
            ParaSend(7) = j

            ' Writes ParaSend as block 16; a nonzero result is an error code shown to the user,
            ' and bDummy records that an error has been reported.
            SubCommandByte = ObdeRa.devicelog.DeviceModel.getInstance.PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
            bDummy = False
            If (SubCommandByte <> 0) Then
                MsgBox(PRFrmMain.IniLng(4) & SubCommandByte & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)

                bDummy = True
            End If

            Thread.Sleep(50)
            sComment = getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(sComment)

            ' Reads block 0 back; if this fails, the 1070 message is shown only when no write
            ' error was already reported, so the user sees one message.
            If (ObdeRa.devicelog.DeviceModel.getInstance.PortCommunication.ReadData(0, ObdeRa.devicecom.RCISubCommand.EMPTY_COMMAND) <> 0) Then
                If Not (bDummy) Then
                    MsgBox(PRFrmMain.IniLng(4) + "1070" + vbNewLine + PRFrmMain.IniLng(5) + vbNewLine + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                bDummy = True
            End If

            If Not bDummy Then
                ' The read-back data is kept and passed to WriteDeviceParameters with 99; a failed
                ' plausibility check gives the 1060 warning but does not stop the verification.
                DeviceParameterData = ObdeRa.devicelog.DeviceModel.getInstance.PortCommunication.Data
                WriteDeviceParameters(99, ObdeRa.devicelog.DeviceModel.getInstance.PortCommunication.Data)
                If Not (PlausibilityPara()) Then
                    MsgBox(PRFrmMain.IniLng(4) + "1060" + vbNewLine + PRFrmMain.IniLng(34) + vbNewLine + PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                End If

                ' Each factory parameter still marked changed is compared with its default. A
                ' match clears the flag and notes whether the serial number or mode was rewritten;
                ' a mismatch, except at index 18, sets bDummy and keeps the flag.
                For i = 0 To UBound(DevicePara)
                    If (DevicePara(i).Changed = 1 And DevicePara(i).Factory) Then
                        If (DevicePara(i).Def = DevicePara(i).Value) Then
                            If (i = ParaNames.SerialNumber) Then bSerialNumberRewriten = True
                            If (i = ParaNames.SerialNumber) Then bSerialNumberRewriten = True
                            If (i = ParaNames.Mode) Then bModeRewriten = True
                            DevicePara(i).Changed = 0
                        Else
                            If (i <> 18) Then
                                bDummy = True
                                DevicePara(i).Changed = 1
                            End If
                        End If
                    End If
                Next i
                If (bDummy) Then
                    MsgBox(PRFrmMain.IniLng(4) + "1080" + vbNewLine + PRFrmMain.IniLng(5) + vbNewLine + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                    ' On a mismatch the 1080 message is shown and the jump skips the realtime read
                    ' and the view refresh.
                    GoTo File_Checked
                End If

                i = 0
                ' Or evaluates both sides, so GetRealtimeDataRCI is called even on the pass where
                ' i exceeds 2; with no success it runs four times, for i = 0, 1, 2 and 3, before
                ' the loop stops.
                While Not (GetRealtimeDataRCI() Or (i > 2))
                    i += 1
                End While

                ' Only after a successful verification are the device data and the patient,
                ' settings and times-counters views refreshed, using the rewritten flags from the
                ' loop above.
                PRFrmMain.updateCurrentDeviceData(bSerialNumberRewriten, bModeRewriten)

                prDeviceHandle.WriteValuesOfView(prFrmPatient)
                prDeviceHandle.WriteValuesOfView(prFrmSettings)
                prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)

            End If


        Catch ex As Exception
            ' Any exception is logged and shown to the user; the function still returns normally.
            log.Error("error, while tried to delete memory and send factory settings", ex)
            MsgBox(PRFrmMain.IniLng(4) + ex.Message + vbNewLine + PRFrmMain.IniLng(5) + vbNewLine + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
        End Try


' Target of the mismatch jump; both that path and the normal path end here, and the function
' returns no value.
File_Checked:

    End Function
End Class
