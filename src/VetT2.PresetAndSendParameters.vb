' Decodes a raw preset byte block from the device into the DevicePara table, reads the patient
' data block, and sends edited parameters back with a read-back check. Decoding maps fixed byte
' offsets to parameters, and several offsets are read only when the device's software or RCI
' protocol version and the block length allow it. SendParameters builds ParaSend, writes it with
' command &H10, rereads the parameters with command 0, and decodes them through
' WriteDeviceParameters. It then compares the result with a snapshot taken before the write, so a
' changed parameter the device did not take keeps its Changed flag. The button handlers wrap
' SendParameters and then refresh views through WriteValuesOfView.
Imports ObdeRa.devicedef
Imports ObdeRa.common.ResourceTools


Partial Public Class VetT2
	Inherits Device

	'****************************************************************************
	'Description:       Transfer Parameters read in GetPresetparameters (only bytearray) into
	'                   the class "device". The assignment of the byts to the parameters
	'                   is defined at the end of this file in the section "i-variable" 
	'Parameters:        Bytearray
	'Returntype:        none
	'****************************************************************************
	Public Overridable Function WritePresetParameters(ByVal RawData() As Byte)
		' An exception, for example an index past the end of a short RawData, is logged in the
		' Catch. Parameters assigned before it keep their new values and the later ones keep their
		' old values.
		Try
			'Einstellparameter
			DevicePara(ParaNames.Language).Value = RawData(8)
			DevicePara(ParaNames.Mode).Value = RawData(9)
			' Byte 10 packs two values: bit 7 is AutoActive and bits 0–6 are AutoState, so 0x85
			' (133) gives 1 and 5.
			DevicePara(ParaNames.AutoActive).Value = RawData(10) \ 128
			DevicePara(ParaNames.AutoState).Value = RawData(10) Mod 128
			DevicePara(ParaNames.MaskTestTime).Value = RawData(11)
			DevicePara(ParaNames.SoftStartTime).Value = RawData(12)
			DevicePara(ParaNames.HeatingStep).Value = RawData(13)
			DevicePara(ParaNames.LCD).Value = RawData(14)
			' The display and EEPROM fields are decoded only in enService.Service mode, and 255 in
			' any of bytes 16–20 leaves that parameter's current value unchanged.
			If ServiceMode = enService.Service Then
				If RawData(16) <> 255 Then
					DevicePara(ParaNames.DisplayIntro).Value = RawData(16)
				End If
				If RawData(17) <> 255 Then
					DevicePara(ParaNames.DisplaySWVersion).Value = RawData(17)
				End If
				If RawData(18) <> 255 Then
					DevicePara(ParaNames.DisplayTherapy).Value = RawData(18)
				End If
				If RawData(19) <> 255 Then
					DevicePara(ParaNames.EEPROMStorage).Value = RawData(19)
				End If
				If RawData(20) <> 255 Then
					DevicePara(ParaNames.DisplayParameter).Value = RawData(20)
				End If
			End If
			DevicePara(ParaNames.AutoTime).Value = RawData(21)
			' AutoTime is clamped to at most 10, so a raw 25 is stored as 10.
			If DevicePara(ParaNames.AutoTime).Value > 10 Then
				DevicePara(ParaNames.AutoTime).Value = 10
			End If
			DevicePara(ParaNames.MaskAlarmTime).Value = RawData(22)
			DevicePara(ParaNames.PressStep).Value = RawData(24)
            ' BitConverter.ToUInt16 combines bytes n and n+1 in the machine's byte order; on
            ' little-endian hardware, bytes 0x2C, 0x01 at 25 and 26 give 300.
            DevicePara(ParaNames.PressCPAP).Value = BitConverter.ToUInt16(RawData, 25)
			DevicePara(ParaNames.SoftPressCPAP).Value = BitConverter.ToUInt16(RawData, 27)
			DevicePara(ParaNames.MinPress).Value = BitConverter.ToUInt16(RawData, 29)
			DevicePara(ParaNames.MaxPress).Value = BitConverter.ToUInt16(RawData, 31)
			DevicePara(ParaNames.StartPress).Value = BitConverter.ToUInt16(RawData, 33)
			DevicePara(ParaNames.SoftPressAPAP).Value = BitConverter.ToUInt16(RawData, 35)
            ' Pin state and pin code extraction is left to DeviceParameters helpers, which get the
            ' whole block rather than an offset.
            DevicePara(ParaNames.PinState).Value = DeviceParameters.getPinState(RawData)
            DevicePara(ParaNames.PinCode).Value = DeviceParameters.getPinCode(RawData)

			Dim uiAlarmClock As Byte
			' Byte 39 packs bit 7 as AlarmClockState, bit 6 as AlarmClock and bits 0–5 as minutes,
			' so 0xDE (222) gives 1, then 94, then 1 and 30. A value of 255 skips all alarm fields
			' and unchecks ChkChangeAlarmParas.
			If RawData(39) <> 255 Then
				DevicePara(ParaNames.AlarmClockState).Value = RawData(39) \ 128
				uiAlarmClock = RawData(39) Mod 128
				DevicePara(ParaNames.AlarmClock).Value = uiAlarmClock \ 64
				DevicePara(ParaNames.AlarmClockMinute).Value = uiAlarmClock Mod 64
				DevicePara(ParaNames.AlarmClockHour).Value = RawData(40)
				DevicePara(ParaNames.AlarmClockSlumber).Value = RawData(23)
				prFrmTimesCounters.ChkChangeAlarmParas.Checked = True
			Else
				prFrmTimesCounters.ChkChangeAlarmParas.Checked = False
			End If
			DevicePara(ParaNames.AutoPress).Value = BitConverter.ToUInt16(RawData, 41)
			DevicePara(ParaNames.MaskAlarmPress).Value = BitConverter.ToUInt16(RawData, 43)
			' A zero alarm pressure turns the mask alarm state off and stores 300 as the pressure.
			' Any non-zero pressure is kept and turns the state on.
			If DevicePara(ParaNames.MaskAlarmPress).Value = 0 Then
				DevicePara(ParaNames.MaskAlarmState).Value = 0
				DevicePara(ParaNames.MaskAlarmPress).Value = 300
			Else
				DevicePara(ParaNames.MaskAlarmState).Value = 1
			End If
			' FilterCycle is taken only at ServiceMode ServiceDriver or above, and only when bytes
			' 69–72 do not hold Int32.MaxValue (2147483647).
			If ServiceMode >= enService.ServiceDriver Then
				If BitConverter.ToInt32(RawData, 69) <> 2147483647 Then  'black is for identification, so do not use equals here
					DevicePara(ParaNames.FilterCycle).Value = BitConverter.ToInt32(RawData, 69)
				End If
			End If
			' Both menu parameters are decoded by initializeRCIParameter from the parameter index
			' and the whole block.
			initializeRCIParameter(ParaNames.MenuTypeChangeBlocked, RawData)
			initializeRCIParameter(ParaNames.MenuType, RawData)

			DevicePara(ParaNames.FlexLevel).Value = RawData(158)
			DevicePara(ParaNames.PressFlex).Value = BitConverter.ToUInt16(RawData, 159)
			DevicePara(ParaNames.SoftPressFlex).Value = BitConverter.ToUInt16(RawData, 161)

			Dim i As Integer
			Dim tStr As String
			' IntroText comes from bytes 81 to 112, which is at most 32 characters, and stops at
			' the first 0 or 255. The listed codes become Latin-1 umlauts and other bytes pass
			' through Chr, so 0x48, 0x84, 0x00 yields "Hä".
			i = 81
			' The text is cleared first because the loop only appends to it.
			DevicePara(ParaNames.IntroText).Value = ""
			Do While i < 113 And Not RawData(i) = 0 And Not RawData(i) = 255
				Select Case RawData(i)
					Case &H84 'ä
						tStr = Chr(228)
					Case &H8E 'Ä
						tStr = Chr(196)
					Case &H81 'ü
						tStr = Chr(252)
					Case &H9A 'Ü
						tStr = Chr(220)
					Case &H94 'ö
						tStr = Chr(246)
					Case &H99 'Ö
						tStr = Chr(214)
					Case &HE0 'ß
						tStr = Chr(223)
					Case Else
						tStr = Chr(RawData(i))
				End Select
				DevicePara(ParaNames.IntroText).Value = DevicePara(ParaNames.IntroText).Value & tStr
				i = i + 1
			Loop

			DevicePara(ParaNames.AutoPress2).Value = BitConverter.ToUInt16(RawData, 163)
			DevicePara(ParaNames.PressureInsp).Value = BitConverter.ToUInt16(RawData, 165)
			DevicePara(ParaNames.PressureExsp).Value = BitConverter.ToUInt16(RawData, 167)
			DevicePara(ParaNames.SoftPressBIPAP).Value = BitConverter.ToUInt16(RawData, 169)
			DevicePara(ParaNames.SlopeInsp).Value = BitConverter.ToUInt16(RawData, 171)
			DevicePara(ParaNames.SlopeExsp).Value = BitConverter.ToUInt16(RawData, 173)
			DevicePara(ParaNames.Frequency).Value = RawData(176)
			DevicePara(ParaNames.InspirationPerCent).Value = RawData(177)
			DevicePara(ParaNames.DelayTime).Value = RawData(178)
			'** Version 1.1 ************************************************************
			DevicePara(ParaNames.ITrigger).Value = RawData(184)
			DevicePara(ParaNames.ETrigger).Value = RawData(185)
			DevicePara(ParaNames.PressureUnit).Value = RawData(186)
			DevicePara(ParaNames.Trigger).Value = RawData(187)
			DevicePara(ParaNames.RampAtPressureChange).Value = RawData(188)
			' MaskType is read only when its index is not -1 and the block reaches byte 189.
			If ParaNames.MaskType <> -1 And UBound(RawData) >= 189 Then
				DevicePara(ParaNames.MaskType).Value = RawData(189)
			End If
			'** Version 1 >= 2.13 ************************************************************
			'Insert IF for older versions than 2.13 if necessary (no parameters for ST,S,PC and VC)
			If devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.13) And UBound(RawData) >= 197 Then
				'hinzugefügt MinimumInspirationTime 16.10.2003
				' The two times are parameters of this device from 2.14 on (index -1 before).
				If ParaNames.MinimumInspirationTime <> -1 Then
					DevicePara(ParaNames.MinimumInspirationTime).Value = BitConverter.ToUInt16(RawData, 179)
					DevicePara(ParaNames.MaximumInspirationTime).Value = BitConverter.ToUInt16(RawData, 181)
				End If
				' Bytes 190–197 are read for any block passing the 2.13 version and length gate,
				' whether or not the inspiration-time indices exist.
				DevicePara(ParaNames.AZV).Value = RawData(190)
				DevicePara(ParaNames.InspirationPerTime).Value = RawData(191)
				DevicePara(ParaNames.SafetyFrequency).Value = RawData(192)
				DevicePara(ParaNames.TargetVolume).Value = RawData(193)
				DevicePara(ParaNames.AdditionalPressure).Value = RawData(194)
				DevicePara(ParaNames.AlarmAirOutlet).Value = RawData(195)
				DevicePara(ParaNames.AlarmLowMinuteVolume).Value = RawData(196)
				DevicePara(ParaNames.AlarmApnea).Value = RawData(197)

			End If
			'** Version 1 >= 2.14 ************************************************************
			If devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.14) And UBound(RawData) >= 198 Then
				' EDS needs software 2.14 or later and a block of at least 199 bytes.
				DevicePara(ParaNames.EDS).Value = RawData(198)
			End If
			'** Version 1 >= 3.0 *************************************************************
			If devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= 3.0 And UBound(RawData) >= 201 Then
				' The two flex bytes need software 3.0 or later and a block of at least 202 bytes.
				DevicePara(ParaNames.IFlex).Value = RawData(200)
				DevicePara(ParaNames.EFlex).Value = RawData(201)
			End If
			'** Version 1 >= 1.1 *************************************************************
			If devicelog.DeviceModel.getInstance.CurrentDevice.RCIprotocolVersion >= 1 And UBound(RawData) >= 219 Then
				' This group needs RCI protocol 1 or later and 220 bytes. Each field whose bytes
				' are all set (65535 or 255) is skipped, keeping the previous value.
				If BitConverter.ToUInt16(RawData, 206) <> 65535 Then _
				DevicePara(ParaNames.IMaxFlexPressure).Value = BitConverter.ToUInt16(RawData, 206)
				If BitConverter.ToUInt16(RawData, 208) <> 65535 Then _
				DevicePara(ParaNames.IFlexResistance).Value = BitConverter.ToUInt16(RawData, 208)
				If RawData(210) <> 255 Then _
				DevicePara(ParaNames.IFlexProfile).Value = RawData(210)
				If BitConverter.ToUInt16(RawData, 211) <> 65535 Then _
				DevicePara(ParaNames.EMaxFlexPressure).Value = BitConverter.ToUInt16(RawData, 211)
				If BitConverter.ToUInt16(RawData, 213) <> 65535 Then _
				DevicePara(ParaNames.EFlexResistance).Value = BitConverter.ToUInt16(RawData, 213)
				If RawData(215) <> 255 Then _
				DevicePara(ParaNames.EFlexProfile).Value = RawData(215)
				If RawData(216) <> 255 Then _
				DevicePara(ParaNames.ShowBackRespiration).Value = RawData(216)
				If RawData(217) <> 255 Then _
				DevicePara(ParaNames.IntroDeviceNameTimeout).Value = RawData(217)
				If RawData(218) <> 255 Then _
				DevicePara(ParaNames.BacteriaFilterUsage).Value = RawData(218)
				If RawData(219) <> 255 Then _
				DevicePara(ParaNames.ResistanceOscillation).Value = RawData(219)
			End If
		Catch ex As Exception
			log.Error("error while tried to write device Parameters in Method: WriteDeviceParameters", ex)
		End Try
	End Function

	''' <summary>
	''' Reads the patient block with command &amp;H70 and needs at least 2604 bytes. On success it
	''' stores the block in PatientData, decodes it through WritePatientData first with False and
	''' then with True, and returns 1. A short block reports error 1090 and returns 0. A failed read
	''' shows its code unless it is 1111, clears PatientData and leaves the return value at the
	''' Integer default 0, as does an exception.
	''' </summary>
	Public Overridable Function ReadPatientData() As Integer
		Dim ErrorMsg As Integer
		Dim checkdata As Boolean

		Try
			ErrorMsg = devicelog.DeviceModel.getInstance.PortCommunication.ReadData(&H70, devicecom.RCISubCommand.EMPTY_COMMAND)
			If ErrorMsg = 0 Then
				checkdata = (UBound(devicelog.DeviceModel.getInstance.PortCommunication.Data) >= 2603)
				If checkdata = True Then
					PatientData = devicelog.DeviceModel.getInstance.PortCommunication.Data
					WritePatientData(False, devicelog.DeviceModel.getInstance.PortCommunication.Data)
					WritePatientData(True, devicelog.DeviceModel.getInstance.PortCommunication.Data)
					' checkdata is reused here and is True when the plausibility check fails,
					' which shows error 1060.
					checkdata = plausibilitypatientpara() = False
					If checkdata Then
						showErrorMessage(PRFrmMain.IniLng(4) & "1060" & vbCrLf &
						PRFrmMain.IniLng(34) & vbCrLf &
						PRFrmMain.IniLng(35))
					End If
					' The patient view is redrawn only when the main form's current view is 0.
					checkdata = (PRFrmMain.CurrentSelectedView = 0)
					If checkdata Then DesignView(prFrmPatient)
					ReadPatientData = 1
				Else
					PatientData = Nothing
					ErrorMsg = 1090
					showErrorMessage(PRFrmMain.IniLng(4) & ErrorMsg & vbCrLf &
					PRFrmMain.IniLng(5))
					ReadPatientData = 0
				End If
			Else
				If (ErrorMsg <> 1111) Then showErrorMessage(PRFrmMain.IniLng(4) & ErrorMsg & vbCrLf &
				PRFrmMain.IniLng(5))
				PatientData = Nothing
			End If
		Catch ex As Exception
			log.Error("Error in Method ReadPatientData", ex)
		End Try
	End Function

	''' <summary>
	''' Sends the settings form (TimesCounters False) and then refreshes prFrmSettings again after
	''' SendParameters has run.
	''' </summary>
	Public Overridable Function SendParametersClicked()
		Try
			SendParameters(False)
			WriteValuesOfView(prFrmSettings)
		Catch ex As Exception
			log.Error("error in Mehtod SendParametersClicked", ex)
		End Try
	End Function

	''' <summary>
	''' Views are written back and the device identified only when WriteDateAndTime returns True.
	''' Otherwise, or on an exception, the result is False.
	''' </summary>
	Function SendServiceParametersClicked() As Boolean
		Try
			If WriteDateAndTime() = True Then
				prDeviceHandle.WriteValuesofView(prFrmPatient)
				prDeviceHandle.WriteValuesofView(prFrmTimesCounters)
				identifyDevice()
			Else
				Return False
			End If
			SendServiceParametersClicked = True
		Catch ex As Exception
			log.Error("error in Method SendServiceParametersClicked", ex)
		End Try

	End Function

	''' <summary>
	''' After resetting ParaSend, a changed SerialNumber is copied one character per byte into
	''' ParaSend 113–144 and padded with zeros. "AB12" gives 65, 66, 49, 50 and 28 zeros, and text
	''' longer than 32 characters is cut off.
	''' </summary>
	Public Overridable Function SendSerialNumber()
		Dim i As Long
		Dim j As Long
		Dim Temp As String

		Try
			prDeviceHandle.IniParaSend()

			j = ParaNames.SerialNumber
			If DevicePara(j).Changed = "1" Then
				i = 113
				Temp = DevicePara(j).Value
				Do While i < 145
					If Len(Temp) > 0 Then
						ParaSend(i) = Asc(Left(Temp, 1))
						Temp = Mid(Temp, 2)
					Else
						ParaSend(i) = 0
					End If
					i = i + 1
				Loop
			End If
			' The send uses the service path (TimesCounters True), and the serial number flag is
			' cleared afterwards whatever the read-back comparison found.
			prDeviceHandle.SendParameters(False, True)
			DevicePara(ParaNames.SerialNumber).Changed = 0
			prDeviceHandle.WriteValuesofView(prFrmPatient)
			prDeviceHandle.WriteValuesofView(prFrmSettings)
			prDeviceHandle.WriteValuesofView(prFrmTimesCounters)
			identifyDevice()
		Catch ex As Exception
			log.Error("error in Method SendSerialNumber", ex)

		End Try
	End Function

	''' <summary>
	''' Send device Parameters (ParaSend) to device
	''' </summary>
	''' <param name="Clock"></param>
	''' <param name="TimesCounters">True, if Parameters were entered at Service > 0</param>
	''' <remarks></remarks>
	Sub SendParameters(ByVal Clock As Boolean, Optional ByVal TimesCounters As Boolean = False)
		Dim TempStore() As Object
		Dim changedSerialNumber As Boolean = False
		Dim changedMode As Boolean = False
		Dim Same As Boolean
		Dim ReturnCode As Long
		Dim i As Long
		Dim errstr As String
		Dim SentForm As Integer
		Const WriteAlarm As Integer = &H10

		Try
			Same = False

			' With Clock False, ParaSend is rebuilt from the settings form (SentForm 0) or from
			' the service values (SentForm 1). With Clock True, ParaSend is sent as it currently
			' stands.
			If Clock = False Then
				IniParaSend()
				If TimesCounters = False Then
					WriteParaSend()
					'Write Therapiedruck1 (also Flex) per InsppPress
					SentForm = 0
				Else
					WriteServiceParaSend()
					'Write Therapiedruck1 per InsppPress
					SentForm = 1
				End If
			End If

			' Snapshot of every DevicePara value before the write. The read-back overwrites
			' DevicePara with the device's values, and this copy is what each changed parameter is
			' compared against.
			ReDim TempStore(UBound(DevicePara))
			For i = 0 To UBound(DevicePara)
				TempStore(i) = DevicePara(i).Value
			Next

			'***************************************************
			' Alarm Commandos
			'***************************************************
			ReturnCode = devicelog.DeviceModel.getInstance.PortCommunication.WriteData(WriteAlarm, ParaSend, prDeviceHandle.GetBlockNumber(WriteAlarm))
			'**********************************************************
			'  Fehler aufgetreten
			'**********************************************************
			If (Clock = True) And (ReturnCode = 16) Then showErrorMessage(PRFrmMain.IniLng(40)) 'Es wurde keine Antwort von der Maschine empfangen
			' A clock write shows message 40 for return code 16 or a generic error for other
			' non-zero codes, then exits at the next line without any read-back.
			If Clock = True And ReturnCode <> 0 And ReturnCode <> 16 Then
				showErrorMessage(PRFrmMain.IniLng(4) & vbCrLf &
				PRFrmMain.IniLng(5) & vbCrLf &
				PRFrmMain.IniLng(39))
				Same = True
			End If
			If Clock = True Then Exit Sub
			' A failed settings write shows an error but still performs the read-back. Same is set
			' to True, so later messages are suppressed and the method stops before decoding.
			If (Clock = False) And (ReturnCode <> 0) Then
				showErrorMessage(PRFrmMain.IniLng(4) & vbCrLf &
				PRFrmMain.IniLng(5) & vbCrLf &
				PRFrmMain.IniLng(39))
				Same = True
			End If

			' Waits 50 ms between the write and the read-back request.
			Threading.Thread.Sleep(50)
			errstr = getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
			ChangeProgressComment(errstr)

			'****************Bestätigung mit READ_PARAMETER*****************************************
			If devicelog.DeviceModel.getInstance.PortCommunication.ReadData(0, devicecom.RCISubCommand.EMPTY_COMMAND) <> 0 Then
				' Error 1070 is shown only if no earlier error message was shown.
				If Not Same Then showErrorMessage(PRFrmMain.IniLng(4) & "1070" & vbCrLf &
				PRFrmMain.IniLng(5) & vbCrLf &
				PRFrmMain.IniLng(39))
				Same = True
			End If
			' Exiting here skips the comparison, so every Changed flag stays as it was.
			If Same = True Then Exit Sub

			DeviceParameterData = devicelog.DeviceModel.getInstance.PortCommunication.Data

			' Decoding the reread block replaces DevicePara values with what the device actually
			' holds.
			WriteDeviceParameters(0, devicelog.DeviceModel.getInstance.PortCommunication.Data)

			If plausibilitypara() = False Then
				showErrorMessage(PRFrmMain.IniLng(4) & "1060" & vbCrLf &
				PRFrmMain.IniLng(34) & vbCrLf &
				PRFrmMain.IniLng(35))
			End If

			For i = 0 To UBound(TempStore)
				' Only parameters flagged as changed and belonging to the sent form (SentForm = 0 for
				' settings, 1 for service values) are checked. A match clears the flag; a mismatch
				' keeps it at 1 and raises error 1080.
				If DevicePara(i).Changed = 1 And DevicePara(i).Form = SentForm Then  'only changed paramter, who have the same value as selected device are checked.
					' TimeSecond is never compared; its flag is simply cleared.
					If Not i = ParaNames.TimeSecond Then
						If DevicePara(i).Value = TempStore(i) Then
							' changedSerialNumber and changedMode are set only for a confirmed
							' change and are passed to updateCurrentDeviceData.
							If i = ParaNames.SerialNumber Then
								changedSerialNumber = True  'workaround because sendparameters sets changedSerialNumber even if not changed
							End If
							If i = ParaNames.Mode Then
								changedMode = True
							End If
							DevicePara(i).Changed = 0
						Else
							Same = True
							DevicePara(i).Changed = 1
						End If
					Else
						DevicePara(i).Changed = 0
					End If
				End If
			Next
			' Mismatches show error 1080, but the method still finishes the final poll and
			' refreshes.
			If Same = True Then
				showErrorMessage(PRFrmMain.IniLng(4) & "1080" & vbCrLf &
				PRFrmMain.IniLng(5) & vbCrLf &
				PRFrmMain.IniLng(39))
			End If


			' Calls ReadData(&H40) until it returns 0, or a fourth time when i reaches 3, because
			' Or evaluates both sides; the result of that last call is not used.
			i = 0
			Do While Not (devicelog.DeviceModel.getInstance.PortCommunication.ReadData(&H40, devicecom.RCISubCommand.EMPTY_COMMAND) = 0 Or i > 2)
				i = i + 1
			Loop
			Deklarationen.PRFrmMain.updateCurrentDeviceData(changedSerialNumber, changedMode)
			WriteValuesOfView(prFrmSettings)
		Catch ex As Exception
			log.Error("error in Method SendParameters", ex)
		End Try
	End Sub

	''' <summary>
	''' Sends the settings form through SendParameters(False) with no view refresh beyond the one
	''' SendParameters makes itself.
	''' </summary>
	Public Overridable Sub SendParametersClickedDuringReal()
		Try
			SendParameters(False)
		Catch ex As Exception
			log.Error("error, in Method SendParametersClickedDuringReal", ex)
		End Try
	End Sub


End Class
