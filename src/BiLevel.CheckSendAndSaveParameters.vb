' Validates, sends and verifies BiLevel device parameters, and records edits made in the views.
' SendParameters builds the outgoing block unless a clock send is requested, then writes it over
' the port. It waits so at least a second passes, reads the block back and loads it through
' WriteDeviceParameters. It then runs PlausibilityPara and clears Changed only for parameters
' whose read-back value equals what was sent. The saveParaChanges overloads set Value and mark
' Changed against Saved, with indexes of 256 and above addressing PatientPara, and the click
' handlers send and then refresh the matching form.
Imports System.Windows.Forms
Imports ObdeRa.common

Partial Public Class BiLevel
    Inherits ObdeRa.Device

    ''' <summary>
    ''' Clamps every Int parameter in DevicePara into its Min..Max range and rounds it onto a
    ''' multiple of VStep, returning False if any value had to be corrected. Corrected parameters
    ''' get Changed = 1 and Corrected = True so later sends and views can pick them up. If an
    ''' exception is thrown the result stays at the Boolean default, False.
    ''' </summary>
    Public Overridable Function PlausibilityPara() As Boolean
        Dim intcounter As Long
        Dim intDummy As Long
        Dim Changes As Boolean
        Dim Plausibilitycheck As Boolean
        ' Holds the parameters that failed a check, for logging; it starts with one empty slot,
        ' and x starting at -1 makes the first failure fill slot 0.
        Dim PlausibPara(0) As Parameter
        Dim x As Integer
        Dim Parameter2 As Parameter

        Try

            Plausibilitycheck = True
            Changes = False
            x = -1
            For intcounter = 0 To UBound(DevicePara)
                If DevicePara(intcounter).DataTyp = DataTypes.Int Then
                    'Check Min & Max
                    If DevicePara(intcounter).Value < DevicePara(intcounter).Min Then
                        x += 1
                        ReDim Preserve PlausibPara(x)
                        PlausibPara(x) = DevicePara(intcounter)
                        DevicePara(intcounter).Value = DevicePara(intcounter).Min
                        DevicePara(intcounter).Changed = 1
                        DevicePara(intcounter).Corrected = True
                        Changes = True
                    End If
                    If DevicePara(intcounter).Value > DevicePara(intcounter).Max Then
                        x += 1
                        ReDim Preserve PlausibPara(x)
                        PlausibPara(x) = DevicePara(intcounter)
                        DevicePara(intcounter).Value = DevicePara(intcounter).Max
                        DevicePara(intcounter).Changed = 1
                        DevicePara(intcounter).Corrected = True
                        Changes = True
                    End If
                    'Check VStep
                    If DevicePara(intcounter).Value Mod DevicePara(intcounter).VStep <> 0 Then
                        x += 1
                        ReDim Preserve PlausibPara(x)
                        PlausibPara(x) = DevicePara(intcounter)
                        intDummy = DevicePara(intcounter).Value \ DevicePara(intcounter).VStep
                        DevicePara(intcounter).Value = DevicePara(intcounter).VStep * intDummy
                        DevicePara(intcounter).Changed = 1
                        DevicePara(intcounter).Corrected = True
                        Changes = True
                    End If
                    ' Stepping the counter back makes Next revisit the same parameter, so after a
                    ' clamp or rounding it is rechecked until it passes all three tests in one
                    ' pass; Changes is reset so that pass can succeed.
                    If Changes Then
                        intcounter = intcounter - 1
                        Plausibilitycheck = False
                        Changes = False
                    End If
                End If
            Next intcounter
            ' PlausibPara is only walked when a failure was recorded, so its initial empty slot is
            ' never logged.
            If Not Plausibilitycheck Then
                For Each Parameter2 In PlausibPara
                    log.DebugFormat(">> Parameter not plausible {0}",
                        Parameter2.ToString)
                Next
            End If
            PlausibilityPara = Plausibilitycheck
        Catch ex As Exception
            log.Error("error in Plausicheck in Class Bilevel", ex)
        End Try
    End Function

    ''' <summary>
    ''' Sends the regular (form 0) parameters and then refreshes the settings view from DevicePara.
    ''' </summary>
    Public Overridable Function SendParametersClicked()
        Try
            SendParameters(False, False)
            WriteValuesOfView(prFrmSettings)
        Catch ex As Exception
            log.Error("error in Mehtod SendParametersClicked", ex)
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when WriteDateAndTime succeeds and the times/counters view has been
    ''' refreshed; a failed write or an exception leaves the result at False.
    ''' </summary>
    Public Overridable Function SendServiceParametersClicked() As Boolean
        Try
            If WriteDateAndTime() Then
                WriteValuesOfView(prFrmTimesCounters)
            Else
                Exit Function
            End If
            Return True
        Catch ex As Exception
            log.Error("error in Method SendServiceParametersClicked", ex)
        End Try
    End Function

    ''' <summary>
    ''' Clock = True sends ParaSend as it already stands, with no block rebuilt and no read-back;
    ''' otherwise TimesCounters chooses between the regular block (Form 0) and the service block
    ''' (Form 1), and only changed parameters of that form are verified afterwards.
    ''' </summary>
    Public Overridable Sub SendParameters(ByVal Clock As Boolean, ByVal TimesCounters As Boolean)
        Dim Namecounter As Long
        Dim Form As Integer
        Dim ParaValue() As Object
        Dim ReadSerial As Boolean = False
        Dim ReadMode As Boolean = False
        Dim ResultSend As Long
        Dim errors As Boolean
        Dim timeout As Integer
        Dim cipara As devicedef.CIParameter
        Dim lMessage As String
        Dim timeStart As DateTime
        Dim timeEnd As DateTime
        Dim timeDiff As TimeSpan
        Dim sleepDiffTime As Integer

        Try
            errors = False
            If Not Clock Then
                IniParaSend(79)
                If Not TimesCounters Then
                    WriteParaSend()
                    Form = 0
                Else
                    WriteServiceParaSend()
                    Form = 1
                End If
            End If
            ' ParaValue is a snapshot of every value before the write, indexed like DevicePara;
            ' the check after read-back compares against it by position.
            ReDim ParaValue(UBound(DevicePara))


            For Namecounter = 0 To UBound(DevicePara)
                ParaValue(Namecounter) = DevicePara(Namecounter).Value
                DevicePara(Namecounter).Corrected = False
            Next Namecounter
            ' Timing starts before the write so the pause below covers the write itself.
            timeStart = DateTime.Now
            cipara = New devicedef.CIParameter(ParaSend)
            log.DebugFormat(">>>> content of changed parameters to send: {0}",
                            cipara.ToString)

            ResultSend = devicelog.DeviceModel.getInstance.PortCommunication.WriteData(&H41, ParaSend)

            ' With Clock, result 16 only gets its own warning and is not counted as an error,
            ' while any other nonzero result is.
            If Clock And ResultSend = 16 Then
                MsgBox(PRFrmMain.IniLng(40), MsgBoxStyle.Exclamation, ProgName)
            End If
            If Clock And ResultSend <> 0 And ResultSend <> 16 Then
                MsgBox(PRFrmMain.IniLng(4) & ResultSend & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                errors = True
            End If

            ' A clock write ends here without reading the device back.
            If Clock Then
                Exit Sub
            End If
            If Not Clock And ResultSend <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & ResultSend & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                errors = True
            End If

            timeEnd = DateTime.Now
            timeDiff = timeEnd.Subtract(timeStart)


            ' The device gets at least one second between the start of the write and the read; for
            ' example a write that took 300 ms leads to a 700 ms sleep, while one that took 1200
            ' ms leads to none.
            timeout = Convert.ToInt32(timeDiff.TotalMilliseconds)
            If timeout < 1000 Then
                sleepDiffTime = 1000 - timeout
                log.DebugFormat("-- time between last request and next to short, wait: {0}",
                                sleepDiffTime)
                System.Threading.Thread.Sleep(sleepDiffTime)
            End If

            lMessage = ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(lMessage)

            ' Reads Bound + 1 items back with command &H61; error 1070 is shown only when no
            ' earlier message was shown, so a failed write is not reported twice.
            If devicelog.DeviceModel.getInstance.PortCommunication.ReadData(&H61, Bound + 1) <> 0 Then
                If Not errors Then
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                errors = True
            End If
            ' On any write or read error the local data is left as it was and no Changed flags are
            ' cleared.
            If errors Then Exit Sub

            DeviceParameterData = devicelog.DeviceModel.getInstance.PortCommunication.Data
            cipara = New devicedef.CIParameter(DeviceParameterData)
            log.DebugFormat(">>>> content of read parameters after send: {0}",
                            cipara.ToString)

            ' The read-back data replaces DevicePara before the plausibility check, so a value the
            ' check corrects will differ from the snapshot below and stay Changed.
            WriteDeviceParameters(0, devicelog.DeviceModel.getInstance.PortCommunication.Data)

            If Not PlausibilityPara() Then
                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
            End If

            ' Only parameters marked Changed and belonging to the form just sent are verified; a
            ' match clears Changed, while a mismatch keeps Changed = 1 and raises error 1080,
            ' except for the intro text handled below.
            For Namecounter = 0 To UBound(ParaValue)
                If DevicePara(Namecounter).Changed = 1 And _
                    DevicePara(Namecounter).Form = Form Then

                    If DevicePara(Namecounter).Value = ParaValue(Namecounter) Then
                        ' A confirmed serial number or mode is passed on to
                        ' updateCurrentDeviceData so the main form can refresh those.
                        If Namecounter = ParaNames.SerialNumber Then ReadSerial = True
                        If Namecounter = ParaNames.Mode Then ReadMode = True
                        DevicePara(Namecounter).Changed = 0
                    Else
                        ' A mismatched intro text is still accepted when the device returns an
                        ' empty text, or one containing "SydaRia" in any case. Any other mismatch
                        ' stays Changed for the next send.
                        If Namecounter = ParaNames.IntroText Then
                            If StrComp(Left(DevicePara(Namecounter).Value, 1), "", 1) <> 0 Then
                                If InStr(DevicePara(Namecounter).Value, "SydaRia", vbTextCompare) = 0 Then
                                    errors = True
                                    DevicePara(Namecounter).Changed = 1
                                Else
                                    DevicePara(Namecounter).Changed = 0
                                End If
                            Else
                                DevicePara(Namecounter).Changed = 0
                            End If

                        Else
                            errors = True
                            DevicePara(Namecounter).Changed = 1
                        End If
                    End If
                End If
            Next Namecounter

            If errors Then
                MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
            End If

            ' Runs even after error 1080 was shown, passing whichever serial number or mode was
            ' confirmed.
            PRFrmMain.updateCurrentDeviceData(ReadSerial, ReadMode)

        Catch ex As Exception
            log.Error("error in Method SendParameters", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Same regular send as SendParametersClicked, but afterwards both the patient and settings
    ''' views are refreshed through prDeviceHandle.
    ''' </summary>
    Public Overridable Sub SendParametersClickedDuringReal()
        Try
            SendParameters(False, False)
            prDeviceHandle.WriteValuesofView(prFrmPatient)
            prDeviceHandle.WriteValuesofView(prFrmSettings)

        Catch ex As Exception
            log.Error("error, in Method SendParametersClickedDuringReal", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Records a choice made by list position: for stepped parameters the index maps to Min +
    ''' SelectedIndex * VStep, and Changed reflects whether that equals Saved. A call whose second
    ''' argument is Integer binds to this overload rather than the Long one.
    ''' </summary>
    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal SelectedIndex As Integer)
        Dim Parameter As Integer

        If ParaIndex < 256 Then
            Parameter = ParaIndex
            Select Case Parameter
                Case ParaNames.SoftStartTime, _
                    ParaNames.MaskTestTime, _
                    ParaNames.MaskAlarmPress, _
                    ParaNames.MaskAlarmTime, _
                    ParaNames.MaskAlarmState, _
                    ParaNames.AlarmClockSlumber, _
                    ParaNames.FilterCycle, _
                    ParaNames.DisplayIntro, _
                    ParaNames.DisplaySWVersion, _
                    ParaNames.DisplayTherapy, _
                    ParaNames.EEPROMStorage, _
                    ParaNames.DisplayParameter, _
                    ParaNames.StandByCycle, _
                    ParaNames.AutoPress, _
                    ParaNames.AutoTime, _
                    ParaNames.PressureInsp, _
                    ParaNames.PressureExsp, _
                    ParaNames.SlopeInsp, _
                    ParaNames.SlopeExsp, _
                    ParaNames.Frequency, _
                    ParaNames.InspirationPerCent, _
                    ParaNames.DelayTime, _
                    ParaNames.Trigger

                    ' Example: Min 4, VStep 2, SelectedIndex 3 gives 4 + 3 * 2 = 10; Changed
                    ' becomes 0 only if Saved is 10.
                    If DevicePara(ParaIndex).Min + (SelectedIndex * DevicePara(ParaIndex).VStep) = DevicePara(ParaIndex).Saved Then
                        DevicePara(ParaIndex).Changed = 0
                    Else
                        DevicePara(ParaIndex).Changed = 1
                    End If
                    DevicePara(ParaIndex).Value = (SelectedIndex * DevicePara(ParaIndex).VStep) + DevicePara(ParaIndex).Min

                ' For these enumerated parameters the list position is itself the stored value.
                Case ParaNames.Mode, _
                    ParaNames.MenuType, _
                    ParaNames.LCD, _
                    ParaNames.MenuScroll, _
                    ParaNames.DisplayAccuracy, _
                    ParaNames.HeatingDisplay, _
                    ParaNames.Language

                    If SelectedIndex <> DevicePara(ParaIndex).Saved Then
                        DevicePara(ParaIndex).Changed = 1
                    Else
                        DevicePara(ParaIndex).Changed = 0
                    End If
                    DevicePara(ParaIndex).Value = SelectedIndex
            End Select
        Else
            ' Indexes of 256 and above are only offset here; no patient parameter is updated by
            ' this overload.
            ParaIndex -= 256 'Standpara
        End If
    End Function

    ''' <summary>
    ''' Stores a numeric value entered directly, with no Min, Max or VStep conversion or check;
    ''' Changed is set by direct comparison with Saved.
    ''' </summary>
    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal lValue As Long)
        Dim Parameter As Integer

        If ParaIndex < 256 Then
            Parameter = ParaIndex
            Select Case Parameter
                Case ParaNames.FilterTime, _
                    ParaNames.StandByTime, _
                    ParaNames.BlowerTime, _
                    ParaNames.TherapyTime, _
                    ParaNames.StandByServiceTime, _
                    ParaNames.BlowerServiceTime, _
                    ParaNames.StandByRealTime, _
                    ParaNames.BlowerRealTime, _
                    ParaNames.AlarmClockState, _
                    ParaNames.MaskAlarmState, _
                    ParaNames.AutoState, _
                    ParaNames.PinState, _
                    ParaNames.PinCode, _
                    ParaNames.DateDay, _
                    ParaNames.DateMonth, _
                    ParaNames.DateYear, _
                    ParaNames.WeekDay, _
                    ParaNames.TimeHour, _
                    ParaNames.TimeMinute, _
                    ParaNames.TimeSecond, _
                    ParaNames.AlarmClockHour, _
                    ParaNames.AlarmClockMinute, _
                    ParaNames.SoftStartState, _
                    ParaNames.BlowerCycle

                    If DevicePara(ParaIndex).Saved = lValue Then
                        DevicePara(ParaIndex).Changed = 0
                    Else
                        DevicePara(ParaIndex).Changed = 1
                    End If
                    DevicePara(ParaIndex).Value = lValue

            End Select
        Else
            ' For example, index 259 refers to PatientPara(PatientNames.Street).
            ParaIndex -= 256 'Standpara
            ' The offset index selects PatientPara, whose Saved value decides Changed the same way
            ' as for device parameters.
            Select Case ParaIndex
                Case StandParaNames.PatIDUpper, _
                    StandParaNames.PatIDMiddle, _
                    StandParaNames.PatIDLower, _
                    StandParaNames.PatDateD, _
                    StandParaNames.PatDateM, _
                    StandParaNames.PatDateY

                    If PatientPara(ParaIndex).Saved = lValue Then
                        PatientPara(ParaIndex).Changed = 0
                    Else
                        PatientPara(ParaIndex).Changed = 1
                    End If
                    PatientPara(ParaIndex).Value = lValue
            End Select
        End If
    End Function

    ''' <summary>
    ''' Stores text input; device text parameters compare trimmed values, while patient text
    ''' parameters at 256 and above compare untrimmed values.
    ''' </summary>
    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal sValue As String)
        Dim Parameter As Integer
        Dim StringSaved As Char
        Dim StringNew As Char

        If ParaIndex < 256 Then
            Parameter = ParaIndex
            Select Case Parameter
                Case ParaNames.SerialNumber, _
                    ParaNames.PinCode

                    ' Trimming both sides means a value differing only in surrounding spaces is
                    ' not marked Changed, though the untrimmed text is still stored.
                    If Trim(DevicePara(ParaIndex).Saved) = Trim(sValue) Then
                        DevicePara(ParaIndex).Changed = 0
                    Else
                        DevicePara(ParaIndex).Changed = 1
                    End If
                    DevicePara(ParaIndex).Value = sValue
                Case ParaNames.IntroText
                    ' The intro text compares case-insensitively; failing that, a saved and a new
                    ' text that both begin with Chr(0) still count as unchanged.
                    If StrComp(Trim(DevicePara(ParaIndex).Saved), Trim(sValue), vbTextCompare) = 0 Then
                        DevicePara(ParaIndex).Changed = 0
                    Else
                        StringSaved = Left(DevicePara(ParaIndex).Saved, 1)
                        StringNew = Left(Trim(sValue), 1)
                        If StringSaved = Chr(0) And StringNew = Chr(0) Then
                            DevicePara(ParaIndex).Changed = 0
                        Else
                            DevicePara(ParaIndex).Changed = 1
                        End If
                    End If
                    DevicePara(ParaIndex).Value = sValue
                Case ParaNames.Language
                    Dim counter As Integer
                    ' The language name is looked up case-insensitively in PRFrmMain.LngLng, and
                    ' its position becomes the stored value.
                    For counter = 0 To UBound(PRFrmMain.LngLng)
                        If StrComp(sValue, PRFrmMain.LngLng(counter), vbTextCompare) = 0 Then
                            Exit For
                        End If
                    Next counter
                    ' When no entry matches, the loop leaves counter one past the last index; for
                    ' a list of three names counter ends at 3, and the value is reset to Saved
                    ' with Changed = 0.
                    If counter > UBound(PRFrmMain.LngLng) Then
                        DevicePara(ParaIndex).Value = DevicePara(ParaIndex).Saved
                        DevicePara(ParaIndex).Changed = 0
                    Else
                        If counter <> DevicePara(ParaIndex).Saved Then
                            DevicePara(ParaIndex).Changed = 1
                        Else
                            DevicePara(ParaIndex).Changed = 0
                        End If
                        DevicePara(ParaIndex).Value = counter
                    End If
            End Select
        Else
            ParaIndex -= 256 'Standpara
            Select Case ParaIndex
                Case StandParaNames.Department, _
                    StandParaNames.PatIdent, _
                    StandParaNames.PatName, _
                    StandParaNames.PatNumber, _
                    StandParaNames.FirstDiagnos, _
                    StandParaNames.Technics, _
                    StandParaNames.PatientType, _
                    StandParaNames.PatientSex, _
                    StandParaNames.SecondDiagnos, _
                    StandParaNames.Physician

                    ' Patient text changes are judged by direct comparison with Saved, without
                    ' trimming.
                    If PatientPara(ParaIndex).Saved = sValue Then
                        PatientPara(ParaIndex).Changed = 0
                    Else
                        PatientPara(ParaIndex).Changed = 1
                    End If
                    PatientPara(ParaIndex).Value = sValue

            End Select
        End If
    End Function

End Class
