' Records edits to device and patient parameters and resets a device to factory values. The
' saveParaChanges overloads store a new Value in DevicePara (index below 256) or PatientPara
' (index minus 256), and set Changed to 1 only when that value differs from Saved. Which overload
' runs depends on the argument's type, so MaskAlarmState is handled by both the Integer and the
' Long versions. DeleteFactory erases device memory, loads each Factory parameter's Def into
' Value, sends the parameters and the clock, reads them back, and uses the Changed flags to check
' what came back.
Imports System.ComponentModel
Imports System.math
Imports System.runtime.InteropServices
Imports ObdeRa.common
Imports ObdeRa.devicecom
Imports log4net


Partial Public Class FlexTREND1700
    Inherits Device


    ''' <summary>
    ''' Integer overload: SelectedIndex is a list position, scaled as Min + SelectedIndex * VStep.
    ''' For example, Min 4, VStep 2 and SelectedIndex 3 store 10, and Changed stays 0 if Saved is
    ''' 10. For indices of 256 and above, only ix is computed and no parameter is updated.
    ''' </summary>
    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal SelectedIndex As Integer)
        Dim ix As Integer, i As Integer, lValue As Long

        If ParaIndex < 256 Then

            Select Case ParaIndex

                Case Deklarationen.ParaNames.PressFlex, _
                     Deklarationen.ParaNames.FlexLevel, _
                     Deklarationen.ParaNames.SoftPressFlex, _
                     Deklarationen.ParaNames.SoftPressAPAP, _
                     Deklarationen.ParaNames.SoftPressCPAP, _
                     Deklarationen.ParaNames.PressCPAP, _
                     Deklarationen.ParaNames.SoftStartTime, _
                     Deklarationen.ParaNames.MaskTestTime, _
                     Deklarationen.ParaNames.MaskAlarmPress, _
                     Deklarationen.ParaNames.MaskAlarmTime, _
                     Deklarationen.ParaNames.MaskAlarmState, _
                     Deklarationen.ParaNames.AlarmClockSlumber, _
                     Deklarationen.ParaNames.FilterCycle, _
                     Deklarationen.ParaNames.BlowerCycle, _
                     Deklarationen.ParaNames.DisplayIntro, _
                     Deklarationen.ParaNames.DisplaySWVersion, _
                     Deklarationen.ParaNames.DisplayTherapy, _
                     Deklarationen.ParaNames.EEPROMStorage, _
                     Deklarationen.ParaNames.DisplayParameter, _
                     Deklarationen.ParaNames.StandByCycle, _
                     Deklarationen.ParaNames.AutoPress, _
                     Deklarationen.ParaNames.AutoTime, _
                     Deklarationen.ParaNames.AutoPress2

                    If DevicePara(ParaIndex).Min + SelectedIndex * DevicePara(ParaIndex).VStep = DevicePara(ParaIndex).Saved Then
                        DevicePara(ParaIndex).Changed = 0
                    Else
                        DevicePara(ParaIndex).Changed = 1
                    End If

                    DevicePara(ParaIndex).Value = SelectedIndex * DevicePara(ParaIndex).VStep + DevicePara(ParaIndex).Min


                ' Mode and MenuType store the selected position itself, with no Min or VStep
                ' scaling.
                Case Deklarationen.ParaNames.Mode, _
                     Deklarationen.ParaNames.MenuType


                    If SelectedIndex <> DevicePara(ParaIndex).Saved Then DevicePara(ParaIndex).Changed = 1 Else DevicePara(ParaIndex).Changed = 0
                    DevicePara(ParaIndex).Value = SelectedIndex

            End Select
        Else

            ix = ParaIndex - 256

        End If
    End Function


    ''' <summary>
    ''' Long overload: the value is stored as given, with no scaling, and compared directly with
    ''' Saved.
    ''' </summary>
    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal lValue As Long)
        Dim ix As Integer, i As Integer

        If ParaIndex < 256 Then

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


                    If DevicePara(ParaIndex).Saved = lValue Then DevicePara(ParaIndex).Changed = 0 Else DevicePara(ParaIndex).Changed = 1
                    DevicePara(ParaIndex).Value = lValue

            End Select

        Else

            ix = ParaIndex - 256

            ' Only patient slots 6 and 8 to 11 take numeric values here; any other ix is ignored
            ' without error.
            Select Case ix
                Case 6, 8 To 11

                    If PatientPara(ix).Saved = lValue Then PatientPara(ix).Changed = 0 Else PatientPara(ix).Changed = 1
                    PatientPara(ix).Value = lValue
            End Select

        End If
    End Function


    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal sValue As String)

        Dim ix As Integer, lang As Integer, i As Integer

        Dim c1 As Char
        Dim c As Char


        If ParaIndex < 256 Then
            Select Case ParaIndex

                Case Deklarationen.ParaNames.SerialNumber

                    If DevicePara(ParaIndex).Saved = sValue Then
                        DevicePara(ParaIndex).Changed = 0
                    Else
                        DevicePara(ParaIndex).Changed = 1
                    End If
                    DevicePara(ParaIndex).Value = sValue


                ' Intro text counts as unchanged when the trimmed texts match, ignoring case.
                ' Failing that, it still counts as unchanged when the first characters of the
                ' untrimmed Saved text and the trimmed new text both equal Nothing.
                Case Deklarationen.ParaNames.IntroText

                    If StrComp(Trim(DevicePara(ParaIndex).Saved), Trim(sValue), CompareMethod.Text) = 0 Then
                        DevicePara(ParaIndex).Changed = 0
                    Else
                        c1 = Left(DevicePara(ParaIndex).Saved, 1)
                        c = Left(Trim(sValue), 1)

                        If c1 = Nothing And c = Nothing Then
                            DevicePara(ParaIndex).Changed = 0
                        Else
                            DevicePara(ParaIndex).Changed = 1
                        End If
                    End If
                    DevicePara(ParaIndex).Value = sValue


                Case Deklarationen.ParaNames.Language

                    ' The language name is looked up case-insensitively in PRFrmMain.LngLng, and
                    ' its position is stored as the value. If there is no match, the For loop ends
                    ' with lang = UBound + 1, for example 3 for a three-entry list, so Value falls
                    ' back to Saved and Changed is cleared.
                    For lang = 0 To UBound(PRFrmMain.LngLng)
                        If StrComp(sValue, PRFrmMain.LngLng(lang), CompareMethod.Text) = 0 Then Exit For
                    Next lang

                    If lang > UBound(PRFrmMain.LngLng) Then
                        DevicePara(ParaIndex).Value = DevicePara(ParaIndex).Saved
                        DevicePara(ParaIndex).Changed = 0
                    Else
                        If lang <> DevicePara(ParaIndex).Saved Then DevicePara(ParaIndex).Changed = 1 Else DevicePara(ParaIndex).Changed = 0
                        DevicePara(ParaIndex).Value = lang

                    End If
            End Select
        Else

            ix = ParaIndex - 256

            Select Case ix
                ' Patient slots 0 to 5 and 12 to 15 hold text and are compared exactly,
                ' case-sensitively and untrimmed.
                Case 0 To 5, 12 To 15

                    If PatientPara(ix).Saved = sValue Then PatientPara(ix).Changed = 0 Else PatientPara(ix).Changed = 1
                    PatientPara(ix).Value = sValue

            End Select
        End If
    End Function


    ''' <summary>
    ''' Date overload: patient slot 7 packs the date into one integer. Day is in the low byte, month
    ''' is times 256, and year is times 65536. For example, day 1 and month 2 add 1 + 512 = 513
    ''' before the year term.
    ''' </summary>
    Public Overridable Function saveParaChanges(ByVal ParaIndex As Integer, ByVal dValue As Date)
        Dim i As Integer, ix As Integer
        Dim iDate As Integer


        If ParaIndex >= 256 Then
            ix = ParaIndex - 256

            Select Case ix
                Case 7
                    iDate = dValue.Day + dValue.Month * 256 + dValue.Year * 65536

                    If PatientPara(ix).Saved = iDate Then PatientPara(ix).Changed = 0 Else PatientPara(ix).Changed = 1
                    PatientPara(ix).Value = iDate
            End Select
        End If
    End Function

    ''' <summary>
    ''' Sets fixed positions for the five views. An error is reported only while Debugvar is set.
    ''' </summary>
    Public Overrides Sub DefViewIndex()
        Try


            ViewPatient = 0
            ViewSettings = 1
            ViewTherapy = 2
            ViewDataEvents = 3
            ViewTimesCounters = 4

        Catch ex As Exception
            If Debugvar Then ErrorMessage("DefViewIndex, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the whole reset in a fixed order: delete memory, delete patient data, load defaults,
    ''' send, set the clock, read back, verify, refresh. A communication failure stops it before the
    ''' read-back data is used.
    ''' </summary>
    Function DeleteFactory()

        Dim i As Integer, u As Integer, DevSendcError As Integer
        Dim Tcount As Short, Serial As Boolean, runMode As Boolean, TInc As Boolean
        Dim MsgStr As String


        Serial = False : runMode = False


        Try
            ' Pauses 500 ms after the memory delete before the device gets the next request.
            prDeviceHandle.DeleteMemory()
            Threading.Thread.Sleep(500)

            MsgStr = getResourceString(PRFrmMain.IniLng, 36, "Data Export")
            ChangeProgressCaption(MsgStr)

            MsgStr = getResourceString(PRFrmMain.IniLng, 47, "Deleting Patient Data")
            ChangeProgressComment(MsgStr)
            prDeviceHandle.DeletePatientData()

            MsgStr = getResourceString(PRFrmMain.ServiceLng, 8, "Send Original Factory Parameters")

            ChangeProgressComment(MsgStr)

            ' Every Factory parameter gets Value = Def and Changed = 1. The verification loop
            ' below finds these entries again through exactly that flag pair.
            For u = 0 To UBound(DevicePara)
                If DevicePara(u).Factory Then
                    DevicePara(u).Changed = 1
                    DevicePara(u).Value = DevicePara(u).Def
                End If
            Next

            IniParaSend()
            WriteParaSend()
            WriteServiceParaSend()

            ' Clock block layout: 0, seconds, minutes, hours, 255, day, month, then the year as
            ' two digits. For example, year 2031 is sent as 31.
            ParaSend(0) = 0
            Dim dtNow As Date = Now
            i = Second(dtNow) : ParaSend(1) = i
            i = Minute(dtNow) : ParaSend(2) = i
            i = Hour(dtNow) : ParaSend(3) = i

            ParaSend(4) = 255

            i = DateAndTime.Day(dtNow) : ParaSend(5) = i
            i = Month(dtNow) : ParaSend(6) = i
            i = Year(dtNow) : i = i Mod 100 : ParaSend(7) = i

            ' WriteData returns 0 on success. Any other code is shown to the user and sets TInc,
            ' which ends the function before read-back.
            DevSendcError = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))

            TInc = False

            If DevSendcError <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & DevSendcError & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                TInc = True
            End If

            ' Waits 50 ms between the clock write and the read-back.
            Threading.Thread.Sleep(50)  'wait 50 MilliSek.


            MsgStr = getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(MsgStr)


            ' A failed read-back shows code 1070 only if no write error has been reported yet, so
            ' one failure chain gives a single message box.
            If devicelog.DeviceModel.getInstance().PortCommunication.ReadData(0, RCISubCommand.EMPTY_COMMAND) <> 0 Then
                If TInc = False Then
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                TInc = True
            End If


            If TInc Then Exit Function

            ' The read-back bytes are kept in DeviceParameterData and passed on to
            ' WriteDeviceParameters.
            DeviceParameterData = devicelog.DeviceModel.getInstance().PortCommunication.Data
            WriteDeviceParameters(99, devicelog.DeviceModel.getInstance().PortCommunication.Data)


            ' A failed plausibility check shows message 1060 but does not stop the verification
            ' that follows.
            If PlausibilityPara() Then
            Else
                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
            End If

            ' Each Factory parameter still flagged Changed is checked against Def. A match clears
            ' the flag and notes whether SerialNumber or Mode was among them, for
            ' updateCurrentDeviceData. A mismatch at any index except 18 sets TInc and leaves the
            ' flag set.
            For u = 0 To UBound(DevicePara)
                If DevicePara(u).Changed = 1 And DevicePara(u).Factory Then
                    If DevicePara(u).Def = DevicePara(u).Value Then
                        If u = ParaNames.SerialNumber Then Serial = True
                        If u = ParaNames.SerialNumber Then Serial = True
                        If u = ParaNames.Mode Then runMode = True
                        DevicePara(u).Changed = 0
                    Else
                        If u <> 18 Then TInc = True : DevicePara(u).Changed = 1
                    End If
                End If
            Next u

            If TInc Then
                ' Code 1080 means at least one factory value did not match its default, so the
                ' views are not refreshed.
                MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)

            Else

                Tcount = 0
                ' VB's Or evaluates both operands, so GetRealtimeDataRCI is called on every test.
                ' With Tcount going 0 to 3, it runs at most four times before the loop stops.
                Do Until GetRealtimeDataRCI() Or Tcount > 2 : Tcount = Tcount + 1 : Loop

                PRFrmMain.updateCurrentDeviceData(Serial, runMode)

                ' Refreshes the patient, settings and times/counters views from the current
                ' parameter values.
                prDeviceHandle.WriteValuesOfView(prFrmPatient)
                prDeviceHandle.WriteValuesOfView(prFrmSettings)
                prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)

            End If


        Catch ex As Exception
            ' Exceptions are logged and shown to the user, and the function returns
            ' Nothing.
            log.Error("error, while tried to delete memory and send factory settings", ex)
            MsgBox(ex.Message & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)

        End Try


    End Function


    ''' <summary>
    ''' Integer division by 128 checks whether MenuType lies between 128 and 255. For example, 130 \
    ''' 128 = 1 gives False, while 5 gives 0 and 256 gives 2, both True. After an exception the
    ''' function returns the Boolean default, False.
    ''' </summary>
    Private Function IsMenuTypeChangeable() As Boolean

        Try

            Dim menuType As Integer = DevicePara(ParaNames.MenuType).Value \ 128
            If menuType = 1 Then
                Return False
            Else
                Return True
            End If
        Catch ex As Exception
            If Debugvar Then ErrorMessage("IsMenuTypeChangeable, " & ex.ToString, "AutoTREND")
        End Try
    End Function


End Class
