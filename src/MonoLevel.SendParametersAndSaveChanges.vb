' Records the user's parameter edits, sends them to the device over the shared port connection and
' checks the result by reading the parameters back. The saveParaChanges overloads set each entry's
' Value and set its Changed flag by comparing the new value with its Saved value. SendParameters
' builds the send buffer and snapshots every DevicePara value before writing. It then reads the
' block back into DevicePara, corrects implausible values and compares the read-back with the
' snapshot, so only confirmed entries lose their Changed flag. Every port call goes through the
' DeviceModel singleton's PortCommunication, whose Data buffer holds the latest reply.
Imports System.Threading
Imports System.Math
Imports ObdeRa.common
Imports ObdeRa.devicelog
Imports log4net


Partial Public Class MonoLevel
    Inherits Device


#Region "Fields"

    'static Logger

#End Region

#Region "Methods"

#Region "Public"


    ''' <summary>
    ''' Forces every Int-typed device parameter into its Min..Max range and onto the grid Min + k *
    ''' VStep, writing corrected values back into DevicePara; returns False if at least one value
    ''' had to be corrected.
    ''' </summary>
    Public Overridable Function PlausibilityPara() As Boolean

        Dim ok As Boolean
        Dim changed As Boolean
        Dim lIndex As Long
        Dim lTemp As Long
        Dim ex As Exception

        Try

            ' ok only turns False when a correction happens; non-Int entries are never examined.
            ok = True
            changed = False

            For lIndex = 0 To UBound(DevicePara)
                If DevicePara(lIndex).DataTyp = DataTypes.Int Then
                    If DevicePara(lIndex).Value < DevicePara(lIndex).Min Then
                        DevicePara(lIndex).Value = DevicePara(lIndex).Min
                        changed = True
                    End If
                    If DevicePara(lIndex).Value > DevicePara(lIndex).Max Then
                        DevicePara(lIndex).Value = DevicePara(lIndex).Max
                        changed = True
                    End If
                    ' After clamping, Value - Min is not negative, so the integer division rounds
                    ' down to the next lower grid point; a VStep of 0 makes Mod throw, which ends
                    ' the loop in the Catch.
                    If ((DevicePara(lIndex).Value - DevicePara(lIndex).Min) Mod DevicePara(lIndex).VStep) <> 0 Then
                        lTemp = (DevicePara(lIndex).Value - DevicePara(lIndex).Min) \ DevicePara(lIndex).VStep
                        DevicePara(lIndex).Value = DevicePara(lIndex).Min + DevicePara(lIndex).VStep * lTemp
                        changed = True
                    End If
                    If changed = True Then
                        ' Stepping back one index re-checks the same parameter after a correction,
                        ' so clamping and rounding repeat until the value no longer changes.
                        ' Example: Min 4, Max 20, VStep 2, Value 25 becomes 20; Value 7 becomes 4 +
                        ' (7 - 4) \ 2 * 2 = 6.
                        lIndex = lIndex - 1
                        ok = False
                        changed = False
                    End If
                End If

            Next

        Catch ex
            ' On an exception the message is only shown when Debugvar is set, and ok is returned
            ' as it stood at that point, so entries after the failing one go unchecked.
            If Debugvar Then ErrorMessage("PlausibilityPara, " & ex.ToString, "AutoTREND.vb")
        End Try

        Return ok


    End Function

    ''' <summary>
    ''' Sends the normal (non-clock, non-service) parameter set, then writes the values into the
    ''' settings form's view.
    ''' </summary>
    Public Overridable Sub SendParametersClicked()
        Try
            Me.SendParameters(False, False)

            Me.WriteValuesOfView(prFrmSettings)
        Catch ex As Exception
            log.Error("error in Mehtod SendParametersClicked", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when WriteDateAndTime succeeds, in which case the times/counters form's
    ''' view is also updated; after a logged exception the function falls through and returns the
    ''' Boolean default, False.
    ''' </summary>
    Public Overridable Function SendServiceParametersClicked() As Boolean
        Try

            If Me.WriteDateAndTime() = True Then
                Me.WriteValuesOfView(prFrmTimesCounters)
            Else
                Return False
            End If

            Return True

        Catch ex As Exception
            log.Error("error in Method SendServiceParametersClicked", ex)

        End Try

    End Function

#Region "SendParameters"

    ''' <summary>
    ''' Writes parameters to the device and verifies them by reading back, reporting errors by
    ''' message box. Clock = True only performs the write and reports its result. TimesCounters
    ''' picks the service parameter set instead of the normal one.
    ''' </summary>
    Public Overridable Sub SendParameters(ByVal Clock As Boolean, ByVal TimesCounters As Boolean)
        Dim lIndex As Long
        Dim ok As Boolean
        Dim lTemp As Long
        Dim bTest() As Object
        Dim bSerial As Boolean
        Dim bMode As Boolean
        Dim Mask As Integer


        bSerial = False

        bMode = False

        Try
            ' ok means an error has already been detected or reported here, not success; once
            ' True, later checks skip their own message and the verification stops.
            ok = False

            ' With Clock = True the send buffer is not rebuilt, so ParaSend is written as it
            ' already stands.
            If Clock = False Then

                Call Me.IniParaSend(79)
                If TimesCounters = False Then
                    WriteParaSend()
                    ' Mask is matched against each parameter's Form during verification, so only
                    ' entries belonging to the sent set (0 normal, 1 service) are checked.
                    Mask = 0
                Else
                    WriteServiceParaSend()
                    Mask = 1
                End If

            End If
            '///Save DevicePara
            ReDim bTest(UBound(DevicePara))

            ' The snapshot must be taken before WriteDeviceParameters overwrites DevicePara with
            ' the read-back values, since it is the only record of what was meant to be sent.
            For lIndex = 0 To UBound(DevicePara)
                bTest(lIndex) = DevicePara(lIndex).Value
            Next

            Thread.Sleep(1000)

            ' A result of 0 is the only one treated as a successful write.
            lTemp = devicelog.DeviceModel.getInstance.PortCommunication.WriteData(65, ParaSend)


            ' In clock mode a result of 16 gets its own message (language entry 40) and every
            ' other nonzero result gets the general error message.
            If Clock = True And lTemp = 16 Then
                MsgBox(PRFrmMain.IniLng(40), MsgBoxStyle.Exclamation, ProgName)
            End If

            If Clock = True And lTemp <> 0 And lTemp <> 16 Then
                MsgBox(PRFrmMain.IniLng(4) & lTemp & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                ok = True
            End If

            ' Clock mode ends here without reading back or verifying anything.
            If Clock = True Then Exit Sub

            If Clock = False And lTemp <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & lTemp & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                ok = True
            End If

            Thread.Sleep(1000)

            ChangeProgressComment(ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters"))

            ' Reads Bound + 1 bytes of device parameters; a nonzero result sets ok but only shows
            ' a message if the write had not already failed.
            If devicelog.DeviceModel.getInstance.PortCommunication.ReadData(CommandTypes.READ_DEVICEPARAMETER, Bound + 1) <> 0 Then
                If ok = False Then
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                ok = True
            End If


            If ok = True Then Exit Sub
            ' The raw reply is kept in DeviceParameterData and also parsed into DevicePara from
            ' offset 0, which replaces the values the user had entered.
            DeviceParameterData = devicelog.DeviceModel.getInstance.PortCommunication.Data


            WriteDeviceParameters(0, devicelog.DeviceModel.getInstance.PortCommunication.Data)


            ' PlausibilityPara may alter the read-back values before the comparison below, so a
            ' corrected entry can then mismatch the snapshot and be reported.
            If PlausibilityPara() = False Then
                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
            End If

            For lIndex = 0 To UBound(bTest)

                ' Only entries still flagged Changed and belonging to the sent set are compared;
                ' all others keep their flags untouched.
                If DevicePara(lIndex).Changed = ParaChangedState.Changed And
                DevicePara(lIndex).Form = Mask Then

                    ' txtOffset muss später gewandelt werden
                    If DevicePara(lIndex).Value = bTest(lIndex) Or
                        lIndex = ParaNames.TxtOffset Then
                        ' Da nachträglich die Fenster doch angezeigt werden sollen, muss hier einfach
                        ' das Changed-Flag zurückgesetzt werden.
                        If lIndex = ParaNames.SerialNumber Then
                            bSerial = True
                        End If
                        If lIndex = ParaNames.Mode Then
                            bMode = True
                        End If
                        ' A confirmed entry counts as saved; TxtOffset is always treated as
                        ' confirmed regardless of the read-back value.
                        DevicePara(lIndex).Changed = ParaChangedState.NotChanged
                    Else
                        If lIndex = ParaNames.IntroText Then

                            ' Empty intro text, or text containing "SydaRia", is accepted even if
                            ' it differs from the snapshot.
                            If StrComp(Left$(DevicePara(lIndex).Value, 1), "", CompareMethod.Text) <> 0 Then

                                If InStr(DevicePara(lIndex).Value, "SydaRia", CompareMethod.Text) = 0 Then
                                    ok = True
                                    DevicePara(lIndex).Changed = ParaChangedState.Changed
                                Else
                                    DevicePara(lIndex).Changed = ParaChangedState.NotChanged
                                End If

                            Else
                                DevicePara(lIndex).Changed = ParaChangedState.NotChanged
                            End If
                        Else
                            ' Any other mismatch leaves the entry flagged Changed and marks the
                            ' transfer as failed.
                            ok = True
                            DevicePara(lIndex).Changed = ParaChangedState.Changed
                        End If
                    End If

                End If

            Next

            ' A single message is shown at the end, however many entries mismatched.
            If ok = True Then
                MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
            End If

            ' Passes whether the serial number and the mode were among the confirmed entries.
            PRFrmMain.updateCurrentDeviceData(bSerial, bMode)


        Catch ex As Exception
            log.Error("error in Method SendParameters", ex)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Same send as SendParametersClicked, but then refreshes both the patient and the settings
    ''' views through prDeviceHandle.
    ''' </summary>
    Public Overridable Sub SendParametersClickedDuringReal()

        Try


            Me.SendParameters(False, False)

            ' WriteValuesOfView kommt als Property noch nicht mit, müssen wir selber aufrufen

            prDeviceHandle.WriteValuesofView(prFrmPatient)

            prDeviceHandle.WriteValuesofView(prFrmSettings)
        Catch ex As Exception
            log.Error("error, in Method SendParametersClickedDuringReal", ex)
        End Try
    End Sub

#Region "saveParaChanges"

    ''' <summary>
    ''' Stores a list selection. The caller's argument type picks the overload, so an Integer
    ''' reaches this one and a Long the next; parameters that appear in both lists, such as
    ''' AlarmClockHour, are therefore treated as a list index here and as a raw value there. Indices
    ''' of 256 and above, and unlisted parameters, are ignored.
    ''' </summary>
    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal SelectedIndex As Integer)
        '//////////////////////////////////////////////////////////////////////
        'Routine Name: saveParaChanges
        '
        'Parameters:          ParaIndex
        '                     SelectedIndex    Index of the parameter chosen
        'Inputfiles:           -
        'Outputfiles:          -
        '//////////////////////////////////////////////////////////////////////

        If ParaIndex < 256 Then
            Select Case ParaIndex
                Case ParaNames.SoftStartTime,
                     ParaNames.MaskTestTime,
                     ParaNames.MaskAlarmPress,
                     ParaNames.MaskAlarmTime,
                     ParaNames.MaskAlarmState,
                     ParaNames.AlarmClockHour,
                     ParaNames.AlarmClockMinute,
                     ParaNames.AlarmClockSlumber,
                     ParaNames.FilterCycle,
                     ParaNames.DisplayIntro,
                     ParaNames.DisplaySWVersion,
                     ParaNames.DisplayTherapy,
                     ParaNames.EEPROMStorage,
                     ParaNames.DisplayParameter,
                     ParaNames.StandByCycle,
                     ParaNames.AutoPress,
                     ParaNames.AutoTime,
                     ParaNames.PressureInsp,
                     ParaNames.PressureExsp

                    ' For stepped parameters the index maps to Min + SelectedIndex * VStep; with
                    ' Min 4, VStep 2 and index 3 the stored value is 10, and the flag is cleared
                    ' only if 10 equals Saved.
                    If DevicePara(ParaIndex).Min + SelectedIndex * DevicePara(ParaIndex).VStep = DevicePara(ParaIndex).Saved Then
                        DevicePara(ParaIndex).Changed = ParaChangedState.NotChanged
                    Else
                        DevicePara(ParaIndex).Changed = ParaChangedState.Changed
                    End If
                    DevicePara(ParaIndex).Value = SelectedIndex * DevicePara(ParaIndex).VStep + DevicePara(ParaIndex).Min

                Case ParaNames.Mode,
                     ParaNames.MenuType,
                     ParaNames.LCD,
                     ParaNames.MenuScroll,
                     ParaNames.DisplayAccuracy,
                     ParaNames.HeatingDisplay,
                     ParaNames.Language

                    ' For these list parameters the selected index is itself the stored value.
                    If SelectedIndex <> DevicePara(ParaIndex).Saved Then
                        DevicePara(ParaIndex).Changed = ParaChangedState.Changed
                    Else
                        DevicePara(ParaIndex).Changed = ParaChangedState.NotChanged
                    End If
                    DevicePara(ParaIndex).Value = SelectedIndex


            End Select

        End If

    End Function

    ''' <summary>
    ''' Stores a raw numeric value. Indices below 256 address DevicePara directly; 256 and above
    ''' address PatientPara at ParaIndex - 256, so 262 reaches PatientPara(6). Unlisted indices are
    ''' ignored.
    ''' </summary>
    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal lValue As Long)
        If ParaIndex < 256 Then

            Select Case ParaIndex

                Case ParaNames.FilterTime,
                     ParaNames.StandByTime,
                     ParaNames.BlowerTime,
                     ParaNames.TherapyTime,
                     ParaNames.StandByServiceTime,
                     ParaNames.BlowerServiceTime,
                     ParaNames.StandByRealTime,
                     ParaNames.BlowerRealTime,
                     ParaNames.AlarmClockState,
                     ParaNames.MaskAlarmState,
                     ParaNames.AutoState,
                     ParaNames.PinState,
                     ParaNames.DateDay,
                     ParaNames.DateMonth,
                     ParaNames.WeekDay,
                     ParaNames.DateYear,
                     ParaNames.TimeHour,
                     ParaNames.TimeMinute,
                     ParaNames.TimeSecond,
                     ParaNames.AlarmClockHour,
                     ParaNames.AlarmClockMinute,
                     ParaNames.SoftStartState,
                     ParaNames.TxtOffset,
                     ParaNames.BlowerCycle

                    If DevicePara(ParaIndex).Saved = lValue Then
                        DevicePara(ParaIndex).Changed = ParaChangedState.NotChanged
                    Else
                        DevicePara(ParaIndex).Changed = ParaChangedState.Changed
                    End If
                    DevicePara(ParaIndex).Value = lValue

            End Select

        Else

            ' Only patient offsets 6, 8, 9, 10 and 11 accept a number here.
            Select Case ParaIndex - 256

                Case 6, 8, 9, 10, 11

                    If PatientPara(ParaIndex - 256).Saved = lValue Then
                        PatientPara(ParaIndex - 256).Changed = ParaChangedState.NotChanged
                    Else
                        PatientPara(ParaIndex - 256).Changed = ParaChangedState.Changed
                    End If
                    PatientPara(ParaIndex - 256).Value = lValue
            End Select


        End If


    End Function

    ''' <summary>
    ''' Stores text values. Device indices cover serial number, PIN code and intro text; patient
    ''' offsets 0–5 and 12–15 are compared exactly, without trimming.
    ''' </summary>
    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal sValue As String)
        '//////////////////////////////////////////////////////////////////////
        'Routine Name: saveParaChanges
        '
        'Parameters:          ParaIndex
        '                     sValue        string value
        'Inputfiles:           -
        'Outputfiles:          -
        '//////////////////////////////////////////////////////////////////////

        Dim cBefore As Char
        Dim cAfter As Char


        If ParaIndex < 256 Then

            Select Case ParaIndex
                Case ParaNames.SerialNumber, ParaNames.PinCode
                    ' Leading and trailing spaces do not count as a change, but the untrimmed text
                    ' is what gets stored.
                    If Trim(DevicePara(ParaIndex).Saved) = Trim(sValue) Then
                        DevicePara(ParaIndex).Changed = ParaChangedState.NotChanged
                    Else
                        DevicePara(ParaIndex).Changed = ParaChangedState.Changed
                    End If
                    DevicePara(ParaIndex).Value = sValue

                Case ParaNames.IntroText
                    ' The intro text comparison ignores case as well as surrounding spaces.
                    If StrComp(Trim(DevicePara(ParaIndex).Saved), Trim(sValue), CompareMethod.Text) = 0 Then
                        DevicePara(ParaIndex).Changed = ParaChangedState.NotChanged
                    Else

                        ' When the texts differ, their first characters decide; the saved text is
                        ' not trimmed here while the new one is, and only when both first
                        ' characters equal an empty string is the entry counted as unchanged.
                        cBefore = Left(DevicePara(ParaIndex).Saved, 1)
                        cAfter = Left(Trim(sValue), 1)

                        If cBefore = "" And cAfter = "" Then
                            DevicePara(ParaIndex).Changed = ParaChangedState.NotChanged
                        Else
                            DevicePara(ParaIndex).Changed = ParaChangedState.Changed
                        End If
                    End If

                    DevicePara(ParaIndex).Value = sValue

            End Select

        Else

            Select Case ParaIndex - 256
                Case 0, 1, 2, 3, 4, 5, 12, 13, 14, 15

                    If PatientPara(ParaIndex - 256).Saved = sValue Then
                        PatientPara(ParaIndex - 256).Changed = ParaChangedState.NotChanged
                    Else
                        PatientPara(ParaIndex - 256).Changed = ParaChangedState.Changed
                    End If
                    PatientPara(ParaIndex - 256).Value = sValue

            End Select

        End If

    End Function


    ''' <summary>
    ''' Only patient offset 7 takes a date; all other indices are ignored.
    ''' </summary>
    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal dValue As DateTime)
        '//////////////////////////////////////////////////////////////////////
        'Routine Name: saveParaChanges
        '
        'Parameters:          ParaIndex
        '                     dValue   time (type = DateTime)
        'Inputfiles:           -
        'Outputfiles:          -
        '//////////////////////////////////////////////////////////////////////
        Dim lSaveValue As Integer

        If ParaIndex >= 256 Then

            Select Case ParaIndex - 256

                Case 7
                    ' Packs the date into one number: day in the low byte, month times 256 in the
                    ' next byte, year from bit 16 upward; day 5 and month 3 give 5 + 768 = 773 in
                    ' the low 16 bits.
                    lSaveValue = (dValue.Day) + (dValue.Month * 256) + (dValue.Year * 65536)
                    If PatientPara(ParaIndex - 256).Saved = lSaveValue Then
                        PatientPara(ParaIndex - 256).Changed = ParaChangedState.NotChanged
                    Else
                        PatientPara(ParaIndex - 256).Changed = ParaChangedState.Changed
                    End If
                    PatientPara(ParaIndex - 256).Value = lSaveValue

            End Select

        End If

    End Function

#End Region


    ' Short version (only values that have to be adopted directly)
    Public Overridable Function GetShortRealtimeData() As Boolean
    ' Sends a one-byte request and, on an accepted reply, copies the port's Data into
    ' CurrentValuesShort; returns False when the reply is rejected or an exception is caught.
    Dim lTemp As Long
    Dim bQuest() As Byte
    Dim bData() As Byte
    Try

        ' 1. Clear Input-Buffer
            ReDim bData(0)
            ' Data is reset and the input buffer cleared before the request goes out.
            devicelog.DeviceModel.getInstance.PortCommunication.Data = bData
            devicelog.DeviceModel.getInstance.PortCommunication.ClearInputBuffer()


            ReDim bQuest(0)
            bQuest(0) = 112
            devicelog.DeviceModel.getInstance.PortCommunication.write(bQuest)


            ' Loads a 4-byte block starting at offset 0; results 0 and 100 are both accepted as
            ' success.
            lTemp = devicelog.DeviceModel.getInstance.PortCommunication.LoadBlock(0, 4)


            If lTemp = 0 Or lTemp = 100 Then ' 0 means, channel number has been recognized correctly

                GetShortRealtimeData = True
                ReDim CurrentValuesShort(0)
                ' The one-element ReDim is immediately replaced by this assignment.
                CurrentValuesShort = devicelog.DeviceModel.getInstance.PortCommunication.Data

            Else
                GetShortRealtimeData = False
            End If

        Catch ex As Exception
            ' After an exception the function returns its default of False, and the message
            ' appears only when Debugvar is set.
            If Debugvar Then ErrorMessage("GetShortRealTimeData, " & ex.ToString, "BiLevel.vb")
        End Try

    End Function


#End Region

#End Region

End Class
