' Tracks edits to device and patient parameters against the values last read from the device, and
' runs the factory reset and counter resets for this device class. The saveParaChanges overloads
' take a combined index: values below 256 address DevicePara, and 256 and above address
' PatientPara at the index minus 256. Each overload stores the new Value and sets Changed to 1
' only when the value differs from Saved. DeleteFactory clears the device, sends the factory
' defaults, reads the parameters back, checks them and refreshes the views. The two delete
' handlers set a counter to zero and pass it through the same change tracking.
Imports ObdeRa.common
Imports ObdeRa.devicelog
Imports ObdeRa.devicecom

Partial Public Class PRISMA2
    Inherits ObdeRa.BiLevel

    ''' <summary>
    ''' Long overload: it handles only the listed time, counter, alarm, PIN and date/time device
    ''' indexes and patient slots 6 and 8 to 11. Any other index falls through both Select blocks,
    ''' and nothing is stored. Example: for index 265 (slot 9) with Saved 30, lValue 30 gives
    ''' Changed 0 and lValue 31 gives Changed 1. Value is written in both cases.
    ''' </summary>
    Public Overridable Overloads Function saveParaChanges(ByVal ParaIndex As Integer, ByVal lValue As Long)
        If ParaIndex < 256 Then
            Select Case ParaIndex
                ' Device Parameter

                Case ParaNames.FilterTime, ParaNames.StandByTime, ParaNames.BlowerTime, ParaNames.TherapyTime, ParaNames.StandByServiceTime, ParaNames.BlowerServiceTime, ParaNames.StandByRealTime, ParaNames.BlowerRealTime, ParaNames.AlarmClockState, ParaNames.MaskAlarmState, ParaNames.AutoState, ParaNames.PinState, ParaNames.PinCode, ParaNames.DateDay, ParaNames.DateMonth, ParaNames.DateYear, ParaNames.TimeHour, ParaNames.TimeMinute, ParaNames.TimeSecond, ParaNames.AlarmClockHour, ParaNames.AlarmClockMinute

                    If DevicePara(ParaIndex).Saved = lValue Then
                        DevicePara(ParaIndex).Changed = 0
                    Else
                        DevicePara(ParaIndex).Changed = 1
                    End If
                    DevicePara(ParaIndex).Value = lValue
            End Select
        Else
            ' Subtracting 256 turns the combined index into the PatientPara slot, so 262 becomes
            ' slot 6.
            Select Case ParaIndex - 256
                ' Patient Parameter
                Case 6, 8, 9, 10, 11
                    If PatientPara(ParaIndex - 256).Saved = lValue Then
                        PatientPara(ParaIndex - 256).Changed = 0
                    Else
                        PatientPara(ParaIndex - 256).Changed = 1
                    End If
                    PatientPara(ParaIndex - 256).Value = lValue              ' value
            End Select
        End If
    End Function

    ''' <summary>
    ''' String overload: the serial number and patient slots 0 to 5 and 12 to 15 use an exact
    ''' comparison. Intro text and language use their own rules below.
    ''' </summary>
    Public Overridable Overloads Function saveParaChanges(ByVal ParaIndex As Integer, ByVal sValue As String)
        If ParaIndex < 256 Then
            Select Case ParaIndex
                ' Device Parameter
                Case ParaNames.SerialNumber
                    If DevicePara(ParaIndex).Saved = sValue Then
                        DevicePara(ParaIndex).Changed = 0
                    Else
                        DevicePara(ParaIndex).Changed = 1
                    End If
                    DevicePara(ParaIndex).Value = sValue
                ' Intro text is compared without case after both sides are trimmed, so "Hello "
                ' and "hello" count as unchanged.
                Case ParaNames.IntroText
                    ' Intro Text
                    If StrComp(Trim(DevicePara(ParaIndex).Saved), Trim(sValue), CompareMethod.Text) = 0 Then
                        DevicePara(ParaIndex).Changed = 0
                    Else
                        ' The texts still differ at this point. The first character of the
                        ' untrimmed Saved text and of the trimmed new text decide the result: the
                        ' edit counts as unchanged only when both are Nothing.
                        Dim b1 As Char = Microsoft.VisualBasic.Left(DevicePara(ParaIndex).Saved, 1)
                        Dim b2 As Char = Microsoft.VisualBasic.Left(Trim(sValue), 1)
                        If b1 = Nothing And b2 = Nothing Then
                            DevicePara(ParaIndex).Changed = 0
                        Else
                            DevicePara(ParaIndex).Changed = 1
                        End If
                    End If
                    DevicePara(ParaIndex).Value = sValue
                    ' Language
                Case ParaNames.Language
                    ' Language arrives as display text but is stored as its position in
                    ' PRFrmMain.LngLng. When no entry matches without case, the loop leaves
                    ' LngText one past the upper bound.
                    Dim LngText As Integer
                    For LngText = 0 To UBound(PRFrmMain.LngLng, 1)
                        If StrComp(sValue, PRFrmMain.LngLng(LngText), CompareMethod.Text) = 0 Then
                            Exit For
                        End If
                    Next
                    ' Unmatched text restores Value from Saved and clears Changed, so an unknown
                    ' language name never marks the parameter as changed.
                    If LngText > UBound(PRFrmMain.LngLng, 1) Then
                        ' nothing found, so take the initial value
                        DevicePara(ParaIndex).Value = DevicePara(ParaIndex).Saved
                        DevicePara(ParaIndex).Changed = 0
                    Else
                        ' Example: if the sValue matches the second LngLng entry, LngText is 1;
                        ' with Saved 0, Changed becomes 1 and Value becomes 1.
                        If LngText <> DevicePara(ParaIndex).Saved Then
                            DevicePara(ParaIndex).Changed = 1
                        Else
                            DevicePara(ParaIndex).Changed = 0
                        End If
                        DevicePara(ParaIndex).Value = LngText
                    End If
            End Select
        Else
            Select Case ParaIndex - 256
                ' Patient Parameter
                Case 0, 1, 2, 3, 4, 5, 12, 13, 14, 15
                    If PatientPara(ParaIndex - 256).Saved = sValue Then
                        PatientPara(ParaIndex - 256).Changed = 0
                    Else
                        PatientPara(ParaIndex - 256).Changed = 1
                    End If
                    PatientPara(ParaIndex - 256).Value = sValue              ' value
            End Select
        End If
    End Function

    ''' <summary>
    ''' Date overload: it handles only patient slot 7 and packs the date into one integer as day
    ''' plus month times 256 plus year times 65536. Example: day 5, month 2 and year 1 give 5 + 512
    ''' + 65536 = 66053. That integer is then compared with Saved like the other overloads.
    ''' </summary>
    Public Overridable Overloads Function saveParaChanges(ByVal ParaIndex As Integer, ByVal dValue As DateTime)
        If ParaIndex >= 256 Then
            Select Case ParaIndex - 256
                ' Patient Parameter
                Case 7
                    Dim lValue As Integer = dValue.Day + dValue.Month * 256 + dValue.Year * 65536
                    If PatientPara(ParaIndex - 256).Saved = lValue Then
                        PatientPara(ParaIndex - 256).Changed = 0
                    Else
                        PatientPara(ParaIndex - 256).Changed = 1
                    End If
                    PatientPara(ParaIndex - 256).Value = lValue              ' value
            End Select
        End If
    End Function

    ''' <summary>
    ''' Assigns fixed positions to the five views; an exception is reported only when Debugvar is
    ''' set.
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
    ''' Every path ends at ExitSub and returns Nothing, whether the reset succeeds, the device
    ''' reports an error or an exception is caught.
    ''' </summary>
    Public Overrides Function DeleteFactory()
        Dim facModel As Boolean = False
        Dim facMode As Boolean = False
        Dim i As Integer
        Dim Index As Integer
        Dim ErrorStatus As Boolean
        Dim lError As Integer
        Dim TimePart As Integer


        Try
            Dim bytCount As Byte
            ' Device memory is cleared first, and the 500 ms pause gives the device time before
            ' the progress updates and the next commands.
            prDeviceHandle.DeleteMemory()
            System.Threading.Thread.Sleep(500)

            ChangeProgressCaption(ResourceTools.getResourceString(PRFrmMain.IniLng, 36, "Data Export"))
            Dim ProgressComment As String = ResourceTools.getResourceString(PRFrmMain.IniLng, 47, "Deleting Patient Data")

            ChangeProgressComment(ProgressComment)
            prDeviceHandle.DeletePatientData()
            ProgressComment = ResourceTools.getResourceString(PRFrmMain.ServiceLng, 8, "Send Original Factory Parameters")
            ChangeProgressComment(ProgressComment)
            ' Each Factory-flagged parameter gets Def as its Value and Changed set to 1. The send
            ' routines and the later check both work from these pending values.
            For i = 0 To UBound(DevicePara)
                If DevicePara(i).Factory Then
                    DevicePara(i).Changed = 1
                    DevicePara(i).Value = DevicePara(i).Def
                End If
            Next
            '
            ' save parameter
            IniParaSend(Bound)
            WriteParaSend()
            WriteServiceParaSend()

            ' Block 16 header: byte 0 is 0 and byte 4 is 255. Bytes 1 to 3 and 5 to 7 hold the
            ' current second, minute, hour, day, month and year. The year is cut to two digits by
            ' Mod 100 so every part fits in a Byte.
            ParaSend(0) = 0                             ' transfer all parameters
            Dim dtNow As Date = Now
            TimePart = DateAndTime.Second(dtNow)
            ParaSend(1) = CByte(TimePart)               ' second
            TimePart = DateAndTime.Minute(dtNow)
            ParaSend(2) = CByte(TimePart)               ' minute
            TimePart = DateAndTime.Hour(dtNow)
            ParaSend(3) = CByte(TimePart)               ' hour
            ParaSend(4) = 255                           ' all parameters are transferred
            TimePart = DateAndTime.Day(dtNow)
            ParaSend(5) = CByte(TimePart)               ' day
            TimePart = DateAndTime.Month(dtNow)
            ParaSend(6) = CByte(TimePart)               ' month
            TimePart = DateAndTime.Year(dtNow)
            TimePart = TimePart Mod 100
            ParaSend(7) = CByte(TimePart)               ' year
            ' A nonzero result from WriteData is shown to the user and sets ErrorStatus. The
            ' read-back below still runs before the abort.
            lError = DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
            ErrorStatus = False
            If lError <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & lError & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                ErrorStatus = True
            End If
            System.Threading.Thread.Sleep(50)
            ProgressComment = ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(ProgressComment)

            ' read device parameters
            If DeviceModel.getInstance().PortCommunication.ReadData(&H0, RCISubCommand.EMPTY_COMMAND) <> 0 Then
                ' The read error message is suppressed when the write already failed, so the user
                ' sees a single message.
                If Not ErrorStatus Then
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbCrLf &
                    PRFrmMain.IniLng(5) & vbCrLf &
                    PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                ErrorStatus = True
            End If
            ' Any write or read failure skips the check and the view refresh.
            If ErrorStatus Then GoTo ExitSub
            DeviceParameterData = DeviceModel.getInstance().PortCommunication.Data
            WriteDeviceParameters(99, DeviceModel.getInstance().PortCommunication.Data)

            'plausibility check
            If Not PlausibilityPara() Then MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf &
               PRFrmMain.IniLng(34) & vbCrLf &
               PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)

            ' transfer only conflicting parameters to the device
            For Index = 0 To UBound(DevicePara)
                ' After the read-back, each Factory parameter still marked Changed is checked. If
                ' Def equals the current Value, Changed is cleared, and the serial number or mode
                ' sets the flag passed to updateCurrentDeviceData. Any other mismatch counts as a
                ' conflict, except index 18.
                If DevicePara(Index).Changed = 1 And DevicePara(Index).Factory Then
                    If DevicePara(Index).Def = DevicePara(Index).Value Then
                        If Index = ParaNames.SerialNumber Then
                            facModel = True
                        End If
                        If Index = ParaNames.SerialNumber Then
                            facModel = True
                        End If
                        If Index = ParaNames.Mode Then
                            facMode = True
                        End If
                        DevicePara(Index).Changed = 0
                    Else
                        If Index <> 18 Then ' second will be transferred with "ALL_PARAMETERS" not with the conflicting Para
                            ErrorStatus = True
                            DevicePara(Index).Changed = 1
                        End If
                    End If
                End If
            Next
            ' A conflict shows message 1080 and ends the reset before realtime data is read and
            ' the views are updated.
            If ErrorStatus Then
                MsgBox(PRFrmMain.IniLng(4) & "1080" & vbCrLf &
                PRFrmMain.IniLng(5) & vbCrLf &
                PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                GoTo ExitSub
            End If
            ' get realtime data
            bytCount = 0
            ' And evaluates both operands, so GetRealtimeDataRCI is called before bytCount is
            ' tested. On repeated failure it runs four times (bytCount 0, 1, 2, 3), and the final
            ' result is not checked.
            While Not GetRealtimeDataRCI() And bytCount <= 2
                bytCount += 1
            End While

            ' write data to view
            PRFrmMain.updateCurrentDeviceData(facModel, facMode)
            prDeviceHandle.WriteValuesOfView(prFrmPatient)
            prDeviceHandle.WriteValuesOfView(prFrmSettings)
            prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)
        Catch ex As Exception
            ' Exceptions are logged and shown to the user, and the function then falls through to the common exit.
            log.Error("error, while tried to delete memory and send factory settings", ex)
            ' The exception message is combined with the same language texts used for the device
            ' error messages.
            MsgBox(ex.Message & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
        End Try
ExitSub:
        Return Nothing
    End Function

    ''' <summary>
    ''' Resets the filter time to zero. In developer mode the editable text box shows it; otherwise
    ''' the label shows "0.0 h".
    ''' </summary>
    Public Overrides Function FADeleteClicked()
        Try
            Dim Counter As Long = 0

            If ServiceMode = eSERVICEMODE.SM_DEVELOPER Then
                prFrmTimesCounters.TxtFilterAge.Text = Counter
            Else
                prFrmTimesCounters.LblFilterAgeValue.Text = Format$(Counter, "0.0") & " h"
            End If
            ' Counter is 0, so the product is 0 and the label turns red whenever the saved filter
            ' time is nonzero.
            If Counter * 60 <> prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved Then
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.LblFilterAgeValue.ForeColor = Color.Black
            End If
            ' FilterTime is one of the indexes the Long overload handles, so Changed is set
            ' against Saved and the zero becomes pending.
            prDeviceHandle.SaveParaChanges(ParaNames.FilterTime, Counter)
        Catch ex As Exception
            If Debugvar Then ErrorMessage("FADeleteClicked, " & ex.ToString, "AutoCPAP")
        End Try
        Return Nothing
    End Function

    ''' <summary>
    ''' Resets the standby time to zero, with the same developer-mode split between the text box and
    ''' the label.
    ''' </summary>
    Public Overrides Function SBDeleteClicked()
        Try
            Dim Counter As Long = 0
            If ServiceMode = eSERVICEMODE.SM_DEVELOPER Then
                prFrmTimesCounters.TxtStandby.Text = Counter
            Else
                prFrmTimesCounters.LblStandbyValue.Text = Format$(Counter, "0.0") & " h"
            End If
            ' The zero counter is scaled by the parameter's Convert factor and still stays 0. Both
            ' controls turn red whenever Saved is nonzero and black otherwise.
            If Counter * prDeviceHandle.DevicePara(ParaNames.StandByTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved Then
                prFrmTimesCounters.TxtStandby.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtStandby.ForeColor = Color.Black
                prFrmTimesCounters.LblStandbyValue.ForeColor = Color.Black
            End If
            ' Passing through the Long overload sets Changed for StandByTime the same way as for
            ' the filter time.
            prDeviceHandle.SaveParaChanges(ParaNames.StandByTime, Counter)
        Catch ex As Exception
            If Debugvar Then ErrorMessage("BtnSBDelete_Click, " & ex.ToString, "FrmTimesCounters")
        End Try
        Return Nothing
    End Function
End Class
