' Resets the VetT2 device to its factory parameters and checks that the reset took effect.
' SendFactory1502 first clears patient data, then sets every factory-flagged DevicePara entry to
' its default, except those isFactoryValueKeptAtThisLevel excludes for the current ServiceMode. It
' builds ParaSend, stamps the current time into its first eight bytes, writes block 16 and reads
' the parameters back. Each reset parameter is then compared with its default before the main form
' is refreshed. setParaChanges uses convertParaIndex to mark DevicePara entries as changed from
' flags indexed by RCI data offset.
Imports System.IO.Ports
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog
Imports ObdeRa.devicedef
Imports ObdeRa.common
Imports FormatLibrary


Partial Public Class VetT2
    Inherits Device

#Region "Fields"
    ' Declaration of Logger   
#End Region

    ''' <summary>
    ''' True for a factory parameter that the write paths do not send at this ServiceMode, so it is
    ''' neither reset nor checked (SendFactory1502, DeleteFactory).
    ''' </summary>
    Private Function isFactoryValueKeptAtThisLevel(ByVal Index As Integer) As Boolean
        ' ServiceParameters are kept only below ServiceMode 1, while EpromParameters are kept
        ' below ServiceMode 2, so a higher service level resets more values. SerialNumber is in
        ' both lists, which means it is kept for any ServiceMode below 2.
        Dim ServiceParameters As New List(Of Integer)(New Integer() {ParaNames.StandByTime, ParaNames.BlowerTime, ParaNames.TherapyTime, ParaNames.BlowerCycle, ParaNames.FilterCycle, ParaNames.StandByServiceTime, ParaNames.BlowerServiceTime, _
          ParaNames.SerialNumber, ParaNames.MenuType, ParaNames.MenuTypeChangeBlocked})
        Dim EpromParameters As New List(Of Integer)(New Integer() {ParaNames.DisplayIntro, ParaNames.DisplaySWVersion, ParaNames.DisplayTherapy, ParaNames.EEPROMStorage, _
          ParaNames.DisplayParameter, ParaNames.StandByCycle, ParaNames.StandByRealTime, ParaNames.BlowerRealTime, ParaNames.SerialNumber, ParaNames.SalesVersion, ParaNames.IntroDeviceNameTimeout, ParaNames.BacteriaFilterUsage, _
          ParaNames.ResistanceOscillation})

        ' Both lists are rebuilt on every call, once per DevicePara index in the reset loop. For
        ' example, BlowerTime at ServiceMode 1 gives False and is reset, while DisplayIntro at
        ' ServiceMode 1 gives True and is kept.
        Return (ServiceParameters.Contains(Index) And ServiceMode < 1) Or (EpromParameters.Contains(Index) And ServiceMode < 2)
    End Function

    ''' <summary>
    ''' Has no declared return type and no Return, so it returns Nothing. All outcomes are reported
    ''' through message boxes or the log.
    ''' </summary>
    Function SendFactory1502()
        Dim SerialChanged As Boolean = False
        Dim ModeChanged As Boolean = False
        Dim Index As Integer
        Dim Successful As Boolean
        Dim Response As Integer
        Dim Count As Integer
        Dim TimeValue As Integer
        Try
            ' Called on prDeviceHandle rather than on Me, before any factory values are changed.
            prDeviceHandle.DeletePatientData()

            Dim message As String = ResourceTools.getResourceString(PRFrmMain.ServiceLng, 8, "Send Original Factory Parameters")
            ChangeProgressComment(message)

            For Index = 0 To UBound(DevicePara)
                If isFactoryValueKeptAtThisLevel(Index) Then
                    Continue For
                End If
                ' Setting Changed = 1 both queues the value for sending and marks it for the
                ' read-back comparison further down.
                If DevicePara(Index).Factory Then
                    DevicePara(Index).Changed = 1
                    DevicePara(Index).Value = DevicePara(Index).Def
                End If
            Next


            ' These builders fill ParaSend from DevicePara. The first eight bytes are then
            ' overwritten with the time block, so whatever the builders put there is replaced.
            IniParaSend()
            WriteParaSend()
            WriteServiceParaSend()
            ' Time block layout: byte 0 is 0, then seconds, minutes and hours, byte 4 is &HFF,
            ' then day and month. convertParaIndex has no entry for offsets 0 and 4.
            ParaSend(0) = 0
            Dim SendTime As Date = Now
            TimeValue = SendTime.Second
            ParaSend(1) = TimeValue
            TimeValue = SendTime.Minute
            ParaSend(2) = TimeValue
            TimeValue = SendTime.Hour
            ParaSend(3) = TimeValue
            ParaSend(4) = &HFF
            TimeValue = SendTime.Day
            ParaSend(5) = TimeValue
            TimeValue = SendTime.Month
            ParaSend(6) = TimeValue
            TimeValue = SendTime.Year
            ' Keeps only the last two digits of the year, so the value fits one byte.
            TimeValue = TimeValue Mod 100
            ParaSend(7) = TimeValue

            TryToRaiseProgressBar()

            ' Despite its name, Successful becomes True here when the write fails. From then on it
            ' means an error has already been reported, and it stops the read below from showing a
            ' second message.
            Response = DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
            Successful = False
            If Response <> 0 Then
                showErrorMessage(PRFrmMain.IniLng(4) & Response & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39))
                Successful = True
            End If

            ' Short pause between the write and the read-back request.
            Threading.Thread.Sleep(50)

            message = ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
            ChangeProgressComment(message)

            ' The read-back is attempted even after a failed write, but code 1070 is shown only if
            ' no error has been shown yet.
            If DeviceModel.getInstance().PortCommunication.ReadData(0, RCISubCommand.EMPTY_COMMAND) <> 0 Then
                If Successful = False Then showErrorMessage(PRFrmMain.IniLng(4) & "1070" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39))
                Successful = True
            End If
            ' Any write or read failure skips the parameter check and the device-data refresh.
            If Successful Then
                GoTo EndSub
            End If
            DeviceParameterData = DeviceModel.getInstance().PortCommunication.Data

            ' Stores the read-back bytes and loads them into DevicePara. The comparison below
            ' relies on Value now holding what the device reports.
            WriteDeviceParameters(99, DeviceModel.getInstance().PortCommunication.Data)

            ' A failed plausibility check only shows code 1060; processing continues.
            If PlausibilityPara() = False Then
                showErrorMessage(PRFrmMain.IniLng(4) & "1060" & vbNewLine & PRFrmMain.IniLng(34) & vbNewLine & PRFrmMain.IniLng(35))
            End If

            For Index = 0 To UBound(DevicePara)
                ' Only entries marked during the reset are checked. A match clears the flag and
                ' records whether the serial number or mode was among the reset values.
                If DevicePara(Index).Changed = 1 And DevicePara(Index).Factory Then
                    'and no more values to transfer then delete Bit in Database handling
                    If DevicePara(Index).Def = DevicePara(Index).Value Then
                        If Index = ParaNames.SerialNumber Then SerialChanged = True
                        If Index = ParaNames.Mode Then ModeChanged = True
                        DevicePara(Index).Changed = 0
                    Else
                        ' A mismatch at index 18 is ignored and neither counts as an error nor
                        ' touches its Changed flag. Any other mismatch keeps Changed = 1 so the
                        ' value is still pending.
                        If Index = 18 Then Continue For
                        Successful = True
                        DevicePara(Index).Changed = 1
                    End If
                End If
            Next Index
            ' A single mismatch is enough to show code 1080 and skip the refresh.
            If Successful Then
                showErrorMessage(PRFrmMain.IniLng(4) & "1080" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39))
                GoTo EndSub
            End If
            Count = 0
            ' Or does not short-circuit, so GetRealtimeDataRCI runs at Count 0, 1, 2 and 3. That
            ' makes up to four calls, stopping at the first True.
            Do Until GetRealtimeDataRCI() = True Or Count > 2
                Count += 1
            Loop
            ' Passes the flags collected in the comparison loop so the form can react to a reset
            ' serial number or mode.
            PRFrmMain.updateCurrentDeviceData(SerialChanged, ModeChanged)
        Catch ex As Exception
            log.Error("error, while tried to send factory settings", ex)
        End Try
EndSub:
    End Function

    Function DeletePatientData()
        Dim l As Integer
        Dim message As String
        Try

            message = ResourceTools.getResourceString(PRFrmMain.IniLng, 47, "Deleting Patient Data")
            ChangeProgressComment(message)

            ' Every patient parameter gets its default as both current and saved value and is
            ' flagged as changed, so SendPatientData sends the whole set.
            For l = 0 To UBound(PatientPara)
                PatientPara(l).Value = PatientPara(l).Def
                PatientPara(l).Saved = PatientPara(l).Def
                PatientPara(l).Changed = 1
            Next l
            SendPatientData()
        Catch ex As Exception
            log.Error("error, while tried to delete patient data", ex)
        End Try
    End Function

    ''' <summary>
    ''' method sets the changes of the devices parameters. changes are
    ''' previously calculated depending on the current activated
    ''' service and the devices state.
    ''' </summary>
    ''' <param name="ParaChanges"></param>
    ''' <remarks></remarks>
    Public Sub setParaChanges(ByVal ParaChanges As Boolean())
        Try
            If Not ParaChanges Is Nothing Then

                ' Iterates the definitions rather than the flag array. Array entries that no
                ' definition references are never read.
                For Each def As RCIParameterDefinition In DeviceParameters.Parameters
                    ' Definitions whose offset lies past the end of ParaChanges are skipped, so a
                    ' shorter array only affects the offsets it covers.
                    If def.DataIndex > ParaChanges.Length - 1 Then
                        Continue For
                    End If
                    ' And does not short-circuit, so convertParaIndex runs for every definition
                    ' even when its flag is False. Offsets without a mapping (result -1) are
                    ' ignored.
                    If ParaChanges(def.DataIndex) And convertParaIndex(def.DataIndex) <> -1 Then
                        DevicePara(convertParaIndex(def.DataIndex)).Changed = 1
                    End If
                Next
            End If
        Catch ex As Exception
            If Debugvar Then ErrorMessage("setParaChanges, " & ex.ToString, "VetT2.vb")
            log.ErrorFormat("error in method setParaChanges" & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Maps an RCI data offset to a ParaNames index. Multi-byte values are keyed by their first
    ''' byte: 45, 49 and 53 step by four, and IntroText at 81 spans up to 113. The table is rebuilt
    ''' on every call.
    ''' </summary>
    Private Function convertParaIndex(ByVal RCIParaIndex As Object) As Integer
        Dim map As New Hashtable
        map.Add(1, ParaNames.TimeSecond)
        map.Add(2, ParaNames.TimeMinute)
        map.Add(3, ParaNames.TimeHour)
        map.Add(5, ParaNames.DateDay)
        map.Add(6, ParaNames.DateMonth)
        map.Add(7, ParaNames.DateYear)
        map.Add(8, ParaNames.Language)
        map.Add(9, ParaNames.Mode)
        map.Add(10, ParaNames.AutoState)
        map.Add(11, ParaNames.MaskTestTime)
        map.Add(12, ParaNames.SoftStartTime)
        map.Add(13, ParaNames.HeatingStep)
        map.Add(14, ParaNames.LCD)
        map.Add(15, ParaNames.BlowerState)
        map.Add(16, ParaNames.DisplayIntro)
        map.Add(17, ParaNames.DisplaySWVersion)
        map.Add(18, ParaNames.DisplayTherapy)
        map.Add(19, ParaNames.EEPROMStorage)
        map.Add(20, ParaNames.DisplayParameter)
        map.Add(21, ParaNames.AutoTime)
        map.Add(22, ParaNames.MaskAlarmTime)
        map.Add(23, ParaNames.AlarmClockSlumber)
        map.Add(24, ParaNames.PressStep)
        map.Add(25, ParaNames.PressCPAP)
        map.Add(27, ParaNames.SoftPressCPAP)
        map.Add(29, ParaNames.MinPress)
        map.Add(31, ParaNames.MaxPress)
        map.Add(33, ParaNames.StartPress)
        map.Add(35, ParaNames.SoftPressAPAP)
        map.Add(37, ParaNames.PinCode)
        map.Add(38, ParaNames.PinState)
        map.Add(39, ParaNames.AlarmClock)
        map.Add(40, ParaNames.AlarmClockHour)
        map.Add(41, ParaNames.AutoPress)
        map.Add(43, ParaNames.MaskAlarmPress)
        map.Add(45, ParaNames.StandByTime)
        map.Add(49, ParaNames.BlowerTime)
        map.Add(53, ParaNames.TherapyTime)
        map.Add(57, ParaNames.FilterTime)
        map.Add(61, ParaNames.StandByCycle)
        map.Add(65, ParaNames.BlowerCycle)
        map.Add(69, ParaNames.FilterCycle)
        map.Add(73, ParaNames.StandByRealTime)
        map.Add(77, ParaNames.BlowerRealTime)
        map.Add(81, ParaNames.IntroText)
        map.Add(113, ParaNames.SerialNumber)
        map.Add(145, ParaNames.StandByServiceTime)
        map.Add(149, ParaNames.BlowerServiceTime)
        map.Add(153, ParaNames.ExistingLanguage)
        map.Add(157, ParaNames.MenuType)
        map.Add(158, ParaNames.FlexLevel)
        map.Add(159, ParaNames.PressFlex)
        map.Add(161, ParaNames.SoftPressFlex)
        map.Add(163, ParaNames.AutoPress2)
        map.Add(165, ParaNames.PressureInsp)
        map.Add(167, ParaNames.PressureExsp)
        map.Add(169, ParaNames.SoftPressBIPAP)
        map.Add(171, ParaNames.SlopeInsp)
        map.Add(173, ParaNames.SlopeExsp)
        map.Add(175, ParaNames.Trigger)
        map.Add(176, ParaNames.Frequency)
        map.Add(177, ParaNames.InspirationPerCent)
        map.Add(178, ParaNames.DelayTime)
        map.Add(179, ParaNames.MinimumInspirationTime)
        map.Add(181, ParaNames.MaximumInspirationTime)
        map.Add(184, ParaNames.ITrigger)
        map.Add(185, ParaNames.ETrigger)
        map.Add(186, ParaNames.PressureUnit)
        ' Offset 187 maps to Trigger, the same target as offset 175, so a flag at either offset
        ' marks the same parameter.
        map.Add(187, ParaNames.Trigger)
        map.Add(188, ParaNames.RampAtPressureChange)
        map.Add(189, ParaNames.MaskType)
        map.Add(190, ParaNames.AZV)
        map.Add(191, ParaNames.InspirationPerTime)
        map.Add(192, ParaNames.SafetyFrequency)
        map.Add(193, ParaNames.TargetVolume)
        map.Add(194, ParaNames.AdditionalPressure)
        map.Add(195, ParaNames.AlarmAirOutlet)
        map.Add(196, ParaNames.AlarmLowMinuteVolume)
        map.Add(197, ParaNames.AlarmApnea)
        map.Add(198, ParaNames.EDS)
        map.Add(199, ParaNames.EEPROMSaveType)
        map.Add(200, ParaNames.IFlex)
        map.Add(201, ParaNames.EFlex)
        map.Add(202, ParaNames.SalesVersion)
        map.Add(206, ParaNames.IMaxFlexPressure)
        map.Add(208, ParaNames.IFlexResistance)
        map.Add(210, ParaNames.IFlexProfile)
        map.Add(211, ParaNames.EMaxFlexPressure)
        map.Add(213, ParaNames.EFlexResistance)
        map.Add(215, ParaNames.EFlexProfile)
        map.Add(216, ParaNames.ShowBackRespiration)
        map.Add(217, ParaNames.IntroDeviceNameTimeout)
        map.Add(218, ParaNames.BacteriaFilterUsage)
        map.Add(219, ParaNames.ResistanceOscillation)

        ' Hashtable lookup compares the boxed key with Equals, so the argument must be an Integer
        ' to match these keys. Anything unmapped returns -1.
        If Not map.ContainsKey(RCIParaIndex) Then Return -1
        Return CInt(map(RCIParaIndex))
    End Function

    ''' <summary>
    ''' Shows the message with an exclamation icon and ProgName as the title.
    ''' </summary>
    Private Sub showErrorMessage(ByVal message As String)
        MsgBox(message, MsgBoxStyle.Exclamation, ProgName)
    End Sub

End Class
