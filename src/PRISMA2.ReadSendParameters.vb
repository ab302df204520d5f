' Reads, checks and sends the device parameters held in DevicePara for this bilevel device.
' ReadParameters pulls a block through the shared port communication and caches the raw data in
' DeviceParameterData. WriteDeviceParameters loads that data into DevicePara, and PlausibilityPara
' then corrects the values before the patient, settings and counter views are refreshed.
' SendParameters writes ParaSend, reads the device back and compares the result with a snapshot
' taken before the write, clearing each Changed flag the device confirmed. saveParaChanges turns a
' selection index from a view into a value and sets Changed against Saved, so the next
' SendParameters call knows what to reconcile.
Option Strict Off
Option Explicit On
Partial Public Class PRISMA2
	Inherits BiLevel

    ''' <summary>
    ''' Returns True when no value needed correcting and False as soon as any correction was made;
    ''' the callers use False only to show message 1060.
    ''' </summary>
    Public Overrides Function PlausibilityPara() As Boolean
        Dim CorrectionInProcess As Boolean
        Dim c, j As Long
        Dim Corrected As Boolean
        Dim ParaNumbers As Long
        Try
            CorrectionInProcess = True
            Corrected = False
            c = 0
            ParaNumbers = UBound(Device.DevicePara)
            Do While c <= ParaNumbers

                ' Only parameters of type DataTypes.Int get the Min, Max and VStep checks; other
                ' parameters keep their values.
                If DevicePara(c).DataTyp = DataTypes.Int Then
                    ' Example: a Value of 300 with Min 400 becomes 400 and marks the parameter for
                    ' a second pass.
                    If DevicePara(c).Value < DevicePara(c).Min Then
                        DevicePara(c).Value = DevicePara(c).Min
                        Corrected = True
                    End If

                    If DevicePara(c).Value > DevicePara(c).Max Then
                        DevicePara(c).Value = DevicePara(c).Max
                        Corrected = True
                    End If

                    ' Rounds down to a multiple of VStep counted from Min: Value 1030 with Min 0 and
                    ' VStep 50 gives 1030 \ 50 = 20, so the value becomes 1000.
                    If (DevicePara(c).Value - DevicePara(c).Min) Mod DevicePara(c).VStep <> 0 Then
                        ' A VStep of 0 makes the Mod above throw, and the Catch then ends the
                        ' whole check, leaving the later parameters unchecked.
                        j = (DevicePara(c).Value - DevicePara(c).Min) \ DevicePara(c).VStep
                        DevicePara(c).Value = DevicePara(c).Min + DevicePara(c).VStep * j
                        Corrected = True
                    End If

                    If Corrected Then
                        ' Stepping back one index runs the same parameter through the checks again
                        ' after a correction, so the corrected value meets Min, Max and VStep.
                        c = c - 1
                        ' Corrected is reset only here, so it covers one parameter at a time, and
                        ' the second pass ends once that parameter needs no further change.
                        CorrectionInProcess = False
                        Corrected = False
                    End If
                End If

                c = c + 1
            Loop

            ' The cross-parameter rules run after the loop and in this order, so each comparison
            ' sees the values already lowered above. Example: Insp 1000, Exsp 1200 and
            ' SoftPressBIPAP 1100 give Exsp 1000 and then SoftPressBIPAP 1000. These results are
            ' not run through the VStep check again.
            If DevicePara(ParaNames.PressureExsp).Value > DevicePara(ParaNames.PressureInsp).Value Then
                DevicePara(ParaNames.PressureExsp).Value = DevicePara(ParaNames.PressureInsp).Value
                CorrectionInProcess = False
            End If

            If DevicePara(ParaNames.SoftPressBIPAP).Value > DevicePara(ParaNames.PressureExsp).Value Then
                DevicePara(ParaNames.SoftPressBIPAP).Value = DevicePara(ParaNames.PressureExsp).Value
                CorrectionInProcess = False
            End If

            If DevicePara(ParaNames.SoftPressCPAP).Value > DevicePara(ParaNames.PressCPAP).Value Then
                DevicePara(ParaNames.SoftPressCPAP).Value = DevicePara(ParaNames.PressCPAP).Value
                CorrectionInProcess = False
            End If

            If DevicePara(ParaNames.AutoPress).Value > DevicePara(ParaNames.AutoPress2).Value Then
                DevicePara(ParaNames.AutoPress).Value = DevicePara(ParaNames.AutoPress2).Value
                CorrectionInProcess = False
            End If

            If DevicePara(ParaNames.AutoPress2).Value < DevicePara(ParaNames.AutoPress).Value Then
                DevicePara(ParaNames.AutoPress2).Value = DevicePara(ParaNames.AutoPress).Value
                CorrectionInProcess = False
            End If

        Catch ex As Exception
            If Debugvar Then ErrorMessage("PlausibilityPara, " & ex.ToString(), "AutoTREND.vb")
        End Try

        Return CorrectionInProcess
    End Function
    ''' <summary>
    ''' ParaNames must be built and initialised first, because every DevicePara index below is read
    ''' from it. The later lines override limits and defaults for this device: the soft pressure and
    ''' both therapy pressures range from 400 to 1800, and MenuType starts at 1.
    ''' </summary>
    Public Overrides Function DefStructPara()
        ParaNames = New ObdeRa.ParaNameCollection()
        ParaNames.ParaNamesHUL2()
        ParaNames.initializeHulParameter()

        DevicePara(ParaNames.SoftPressBIPAP).Min = 400
        DevicePara(ParaNames.SoftPressBIPAP).Max = 1800
        DevicePara(ParaNames.SoftPressBIPAP).Def = 400
        DevicePara(ParaNames.SoftPressBIPAP).Saved = 400
        DevicePara(ParaNames.SoftPressBIPAP).Value = 400

        DevicePara(ParaNames.Mode).Def = 3

        DevicePara(ParaNames.PressureInsp).Min = 400
        DevicePara(ParaNames.PressureInsp).Max = 1800
        DevicePara(ParaNames.PressureExsp).Min = 400
        DevicePara(ParaNames.PressureExsp).Max = 1800

        DevicePara(ParaNames.Frequency).Factory = False
        DevicePara(ParaNames.InspirationPerCent).Factory = False
        DevicePara(ParaNames.DelayTime).Factory = False


        DevicePara(ParaNames.MenuType).Def = 1
        DevicePara(ParaNames.MenuType).Saved = 1
        DevicePara(ParaNames.MenuType).Value = 1

    End Function
    ''' <summary>
    ''' Returns True only when ReadData returned 0 and the data array is longer than Bound. A failed
    ''' plausibility check shows message 1060 but still loads the views and returns True.
    ''' </summary>
    Public Overrides Function ReadParameters() As Boolean
        Dim RReadData As Boolean
        Dim ReadError As Integer

        Try
            RReadData = False
            ReadError = devicelog.DeviceModel.getInstance.PortCommunication.ReadData(0, devicecom.RCISubCommand.EMPTY_COMMAND)
            If ReadError = 0 Then

                ' A block whose upper bound is not above Bound is rejected with message 1090, and
                ' DevicePara is left untouched.
                If UBound(devicelog.DeviceModel.getInstance.PortCommunication.Data) > Bound Then


                    DeviceParameterData = devicelog.DeviceModel.getInstance.PortCommunication.Data 'Zwischenspeichern für andere Funktionen

                    WriteDeviceParameters(0, devicelog.DeviceModel.getInstance.PortCommunication.Data)

                    If Not PlausibilityPara() Then
                        MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine & PRFrmMain.IniLng(34) & vbNewLine & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                    End If

                    prDeviceHandle.WriteValuesOfView(prFrmPatient)
                    prDeviceHandle.WriteValuesOfView(prFrmSettings)
                    prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)

                    RReadData = True
                Else
                    MsgBox(PRFrmMain.IniLng(4) & "1090" & vbNewLine & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                    RReadData = False
                End If

            Else

                ' Error 1111 returns False without a message; any other nonzero code is shown to
                ' the user with its number.
                If ReadError = 1111 Then 'Parameterfehler ignorieren
                    RReadData = False
                    GoTo LoadDevice_Err
                Else
                    MsgBox(PRFrmMain.IniLng(4) & ReadError & vbNewLine & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                    RReadData = False
                End If
            End If

        Catch ex As Exception
            ' After an exception the function returns whatever RReadData held, which is False
            ' unless every step had already finished.
            log.Error("error while reading parameters from device in Method : ReadParameters", ex)
        End Try

LoadDevice_Err:
        Return RReadData

    End Function
    ''' <summary>
    ''' Sends the ordinary, non-service parameters, then refreshes only the settings view.
    ''' </summary>
    Public Overrides Function SendParametersClicked()
        Try

            SendParameters(False, False)

            WriteValuesOfView(prFrmSettings)


        Catch ex As Exception
            log.Error("error in Mehtod SendParametersClicked", ex)
        End Try
    End Function
    ''' <summary>
    ''' The patient and counter views are refreshed, and the device identified, only after
    ''' WriteDateAndTime succeeds. An exception is logged, and the function then ends with the
    ''' Boolean default of False.
    ''' </summary>
    Public Overrides Function SendServiceParametersClicked() As Boolean

        Try

            If WriteDateAndTime() = False Then
                Return False
            Else
                prDeviceHandle.WriteValuesofView(prFrmPatient)
                prDeviceHandle.WriteValuesofView(prFrmTimesCounters)
                identifyDevice()
            End If

            Return True


        Catch ex As Exception
            log.Error("error in Method SendServiceParametersClicked", ex)
            Exit Try
        End Try

    End Function
    ''' <summary>
    ''' With Clock True, ParaSend is not rebuilt, and the method returns right after the write,
    ''' without reading back. With Clock False, TimesCounters picks ordinary (Sendform 0) or service
    ''' (Sendform 1) parameters, and only flags whose Form matches Sendform are reconciled.
    ''' </summary>
    Public Overrides Sub SendParameters(ByVal Clock As Boolean, ByVal TimesCounters As Boolean)
        'Send parameters to PRISMA

        Dim SerialChanged As Boolean = False
        Dim ModeChanged As Boolean = False
        Dim Sendform As Long = 0
        Dim j As Long
        Dim ReturnCode As Integer
        Dim PreviousData() As Object

        Dim SendFailed As Boolean
        Dim CheckCNT As Long


        Dim CorrectionInProcess As Boolean

        Dim n As Long

        Try

            CorrectionInProcess = False
            SendFailed = False


            If Clock = False Then
                IniParaSend(Bound)
                If TimesCounters = False Then
                    WriteParaSend()
                    Sendform = 0
                Else
                    WriteServiceParaSend()
                    Sendform = 1
                End If
            End If


            ' The snapshot is needed because WriteDeviceParameters later overwrites DevicePara
            ' with what the device returns. Comparing against it shows whether each sent value was
            ' accepted.
            ReDim PreviousData(UBound(Device.DevicePara))
            For n = 0 To UBound(Device.DevicePara)
                PreviousData(n) = Device.DevicePara(n).Value
            Next n


            ' The same code 16 is passed as the write command and to GetBlockNumber.
            ReturnCode = devicelog.DeviceModel.getInstance.PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))

            ' For a clock write, return code 16 only shows message 40 and is not treated as a
            ' failure.
            If Clock = True And ReturnCode = 16 Then
                MsgBox(PRFrmMain.IniLng(40), MsgBoxStyle.Exclamation, ProgName)
            End If

            If Clock = True And ReturnCode <> 0 And ReturnCode <> 16 Then
                MsgBox(PRFrmMain.IniLng(4) & ReturnCode & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                SendFailed = True
            End If

            If Clock = True Then
                Exit Sub
            End If


            ' For a normal send, any nonzero code marks the send as failed, but the read-back
            ' below is still tried.
            If Clock = False And ReturnCode <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & ReturnCode & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                SendFailed = True
            End If


            System.Threading.Thread.Sleep(50)
            ChangeProgressComment(common.ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters"))

            If devicelog.DeviceModel.getInstance.PortCommunication.ReadData(0, devicecom.RCISubCommand.EMPTY_COMMAND) <> 0 Then
                ' The 1070 message appears only when no earlier failure was reported, so the user
                ' sees one error per send.
                If Not SendFailed Then
                    MsgBox(PRFrmMain.IniLng(4) & "1070" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                End If
                SendFailed = True
            End If

            If SendFailed = True Then
                Exit Sub
            End If

            ' DevicePara is refreshed and checked only after both the write and the read-back
            ' succeeded.
            DeviceParameterData = devicelog.DeviceModel.getInstance.PortCommunication.Data 'Zwischenspeichern für andere Funktionen

            WriteDeviceParameters(0, devicelog.DeviceModel.getInstance.PortCommunication.Data)

            If Not PlausibilityPara() Then
                MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine & PRFrmMain.IniLng(34) & vbNewLine & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
            End If


            ' Example: a pressure sent as 1000 that reads back as 1000 gets Changed 0. If it reads
            ' back as 950, Changed stays 1 and message 1080 is shown.
            For j = 0 To UBound(PreviousData)
                If DevicePara(j).Changed = 1 And DevicePara(j).Form = Sendform Then


                    ' TimeSecond always has its flag cleared without comparing values.
                    If j <> ParaNames.TimeSecond Then
                        If DevicePara(j).Value = PreviousData(j) Then
                            ' SerialChanged and ModeChanged are set only when the device confirms
                            ' the new value, and they are passed to updateCurrentDeviceData at the
                            ' end.
                            If j = ParaNames.SerialNumber Then
                                SerialChanged = True
                            End If


                            If j = ParaNames.Mode Then
                                ModeChanged = True
                            End If

                            DevicePara(j).Changed = 0
                        Else
                            CorrectionInProcess = True
                            DevicePara(j).Changed = 1
                        End If
                    Else
                        DevicePara(j).Changed = 0
                    End If
                End If
            Next j


            If CorrectionInProcess Then
                MsgBox(PRFrmMain.IniLng(4) & "1080" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
            End If

            System.Threading.Thread.Sleep(500)
            CheckCNT = 0
            ' Or evaluates both sides, so ReadData(64, ...) is called up to four times when every
            ' call fails. Its result is not used afterwards, and updateCurrentDeviceData runs
            ' either way.
            Do Until devicelog.DeviceModel.getInstance.PortCommunication.ReadData(64, devicecom.RCISubCommand.EMPTY_COMMAND) = 0 Or CheckCNT > 2
                CheckCNT = CheckCNT + 1
            Loop
            PRFrmMain.updateCurrentDeviceData(SerialChanged, ModeChanged)

        Catch ex As Exception
            log.Error("error in Method SendParameters", ex)
        End Try

    End Sub
    ''' <summary>
    ''' Same send as SendParametersClicked, but refreshes both the patient and settings views
    ''' afterwards.
    ''' </summary>
    Public Overrides Sub SendParametersClickedDuringReal()
		'Send parameters to PRISMA during Measure
		'**********************************************

		Try

			SendParameters(False, False)

			prDeviceHandle.WriteValuesofView(prFrmPatient)
			prDeviceHandle.WriteValuesofView(prFrmSettings)
		Catch ex As Exception
			log.Error("error, in Method SendParametersClickedDuringReal", ex)
		End Try

	End Sub

	''' <summary>
	''' Indexes below 256 address DevicePara directly. Indexes in that range that are not listed in
	''' either case leave DevicePara unchanged.
	''' </summary>
	Public Overridable Overloads Function saveParaChanges(ByVal ParaIndex As Integer, ByVal SelectedIndex As Integer)
		'-convert selectedIndex into parametervalue
		'-compare with parametervalue
		'-set changed flag
		'-save parametervalue and NOT indexvalue to prevent bad side-effects



		If ParaIndex < 256 Then

			Select Case ParaIndex

				Case ParaNames.PressureInsp, ParaNames.PressureExsp, ParaNames.SoftPressBIPAP, ParaNames.SoftPressCPAP, ParaNames.PressCPAP, ParaNames.SoftStartTime, ParaNames.MaskTestTime, ParaNames.MaskAlarmPress, ParaNames.MaskAlarmTime, ParaNames.MaskAlarmState, ParaNames.AlarmClockSlumber, ParaNames.FilterCycle, ParaNames.BlowerCycle, ParaNames.DisplayIntro, ParaNames.DisplaySWVersion, ParaNames.DisplayTherapy, ParaNames.EEPROMStorage, ParaNames.DisplayParameter, ParaNames.StandByCycle, ParaNames.AutoPress, ParaNames.AutoTime, ParaNames.AutoPress2, ParaNames.SlopeExsp, ParaNames.SlopeInsp, ParaNames.Frequency, ParaNames.DelayTime, ParaNames.Trigger, ParaNames.InspirationPerCent
					' The list index is turned into a value as Min + SelectedIndex * VStep.
					' Example: Min 400, VStep 50 and SelectedIndex 4 give 600, which counts as
					' changed unless Saved is 600.
					If DevicePara(ParaIndex).Min + SelectedIndex * DevicePara(ParaIndex).VStep = DevicePara(ParaIndex).Saved Then
						DevicePara(ParaIndex).Changed = 0
					Else
						DevicePara(ParaIndex).Changed = 1
					End If
					' The value is stored even when it equals Saved, so Value always follows the
					' latest selection.
					DevicePara(ParaIndex).Value = SelectedIndex * DevicePara(ParaIndex).VStep + DevicePara(ParaIndex).Min

				' For Mode and MenuType, the selection index is itself the stored value, with no
				' Min or VStep scaling.
				Case ParaNames.Mode, ParaNames.MenuType
					If SelectedIndex <> DevicePara(ParaIndex).Saved Then
						DevicePara(ParaIndex).Changed = 1
					Else
						DevicePara(ParaIndex).Changed = 0
					End If
					DevicePara(ParaIndex).Value = SelectedIndex


			End Select

		Else
			Dim x As Integer
			x = ParaIndex - 256
			'Service settings
		End If

	End Function
End Class
