' Runs the final check on an AutoCPAP device using the options ticked on the end-check form. It
' either only clears device memory, or prepares DevicePara (Value, Saved, Def, Factory, Changed),
' packs it into ParaSend, stamps it with the current clock and writes it over the port. It then
' reads the block back and verifies it. When parameters are reset and the firmware is at least
' 1.502, a second pass resets the patient parameters to their defaults and verifies them the same
' way. Both forms stay disabled while the device is being written, and every later exit re-enables
' them.
Imports ObdeRa.common
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog

Partial Public Class AutoCPAP
	Inherits Device

	''' <summary>
	''' Returns True only on reaching the end. It returns False when no option is ticked, when a
	''' write fails, when the patient read-back fails, or when an exception is caught. A failed main
	''' read-back or a verify mismatch only shows a message and still ends with True.
	''' </summary>
	Public Function DoEndcheck() As Boolean
		Dim Index As Integer
		Dim retcode As Boolean
		Dim i As Integer
		Dim SN As Boolean = False
		Dim CPAPMode As Boolean = False
		Dim EndcheckValues() As Object
		Dim awText, EPcaption, EPcomment As String
		Dim pages As Integer
		Dim StopProgress, ClearMemory, WriteDevice As Boolean
		Dim lPatientSeqData() As Integer
		Try
			DoEndcheck = False
			ClearMemory = False
			WriteDevice = False
			With prFrmEndcheck
				For Index = 0 To UBound(.EndcheckOptions)
					If Index = 1 And .EndcheckOptions(Index) Then
						ClearMemory = True
					ElseIf .EndcheckOptions(Index) Then
						WriteDevice = True
					End If
				Next
			End With

			If WriteDevice Then ClearMemory = False

			If Not WriteDevice And Not ClearMemory Then Exit Function
			' From here on, every exit path sets both forms back to Enabled.
			PRFrmMain.Enabled = False
			prFrmEndcheck.Enabled = False

			If ClearMemory Then
				prDeviceHandle.DeleteMemory()
			ElseIf prFrmEndcheck.EndcheckOptions(EndcheckSteps.Memory) Then
				prDeviceHandle.DeleteMemory()
			End If

			If WriteDevice Then
				EPcaption = ResourceTools.getResourceString(PRFrmMain.IniLng, 36, "Data export")
				EPcomment = ResourceTools.getResourceString(PRFrmMain.IniLng, 37, "Sending Parameters")
				awText = ResourceTools.getResourceString(PRFrmMain.BtnLng, 3, "Cancel")

				If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) And PrSWVersion >= 1.502F Then
					pages = 120
				Else
					pages = 12
				End If
				StopProgress = False
				PRFrmMain.TryToInitProgressView(EPcaption, EPcomment, pages, awText, StopProgress)
				PRFrmMain.TryToShowProgressView()

				IniParaSend()

				If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) Then
					DevicePara(ParaNames.DisplayIntro).Factory = True
					DevicePara(ParaNames.DisplaySWVersion).Factory = True
					DevicePara(ParaNames.DisplayTherapy).Factory = True
					DevicePara(ParaNames.EEPROMStorage).Factory = True
					DevicePara(ParaNames.DisplayParameter).Factory = True

					' LCD (byte 14) is written by none of the family's write paths: it is not reset, so
					' the check below does not cover it.
					For Index = 0 To UBound(DevicePara)
						If DevicePara(Index).Factory And Index <> ParaNames.LCD Then
							DevicePara(Index).Changed = ParaChangedState.Changed
							DevicePara(Index).Value = DevicePara(Index).Def
						End If
					Next

					DevicePara(ParaNames.DisplayIntro).Factory = False
					DevicePara(ParaNames.DisplaySWVersion).Factory = False
					DevicePara(ParaNames.DisplayTherapy).Factory = False
					DevicePara(ParaNames.EEPROMStorage).Factory = False
					DevicePara(ParaNames.DisplayParameter).Factory = False
				End If

				If prFrmEndcheck.EndcheckOptions(EndcheckSteps.TimeCounters) Then
					DevicePara(ParaNames.FilterTime).Value = 0
					DevicePara(ParaNames.FilterTime).Changed = ParaChangedState.Changed
					DevicePara(ParaNames.StandByTime).Value = 0
					DevicePara(ParaNames.StandByTime).Changed = ParaChangedState.Changed
					DevicePara(ParaNames.BlowerTime).Value = 0
					DevicePara(ParaNames.BlowerTime).Changed = ParaChangedState.Changed
					DevicePara(ParaNames.TherapyTime).Value = 0
					DevicePara(ParaNames.TherapyTime).Changed = ParaChangedState.Changed
					DevicePara(ParaNames.BlowerServiceTime).Value = 0
					DevicePara(ParaNames.BlowerServiceTime).Changed = ParaChangedState.Changed
					DevicePara(ParaNames.StandByServiceTime).Value = 0
					DevicePara(ParaNames.StandByServiceTime).Changed = ParaChangedState.Changed
				Else
					DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Saved
					DevicePara(ParaNames.FilterTime).Changed = ParaChangedState.NotChanged
					DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Saved
					DevicePara(ParaNames.StandByTime).Changed = ParaChangedState.NotChanged
					DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Saved
					DevicePara(ParaNames.BlowerTime).Changed = ParaChangedState.NotChanged
					DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Saved
					DevicePara(ParaNames.TherapyTime).Changed = ParaChangedState.NotChanged
					DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Saved
					DevicePara(ParaNames.BlowerServiceTime).Changed = ParaChangedState.NotChanged
					DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Saved
					DevicePara(ParaNames.StandByServiceTime).Changed = ParaChangedState.NotChanged
				End If

				If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Language) Then
					DevicePara(ParaNames.Language).Changed = ParaChangedState.Changed
					DevicePara(ParaNames.Language).Value = prFrmEndcheck.SavedLanguageIndex
				End If

				' The serial number and intro text are kept unless ticked: each reverts to its
				' Saved value and is marked NotChanged.
				If Not prFrmEndcheck.EndcheckOptions(EndcheckSteps.SerialNumber) Then
					DevicePara(ParaNames.SerialNumber).Changed = ParaChangedState.NotChanged
					DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Saved
				End If

				If Not prFrmEndcheck.EndcheckOptions(EndcheckSteps.IntroText) Then
					DevicePara(ParaNames.IntroText).Changed = ParaChangedState.NotChanged
					DevicePara(ParaNames.IntroText).Value = DevicePara(ParaNames.IntroText).Saved
				End If

				' These fill ParaSend from DevicePara. Bytes 0 to 7 are then overwritten with a
				' zero and the clock.
				WriteParaSend()
				WriteServiceParaSend()
				ParaSend(0) = 0

				' Now is read once so that all fields come from the same instant. Byte 4 is a
				' fixed 255. Taking the year Mod 100 keeps only its last two digits, which gives 0
				' to 99 and fits in a byte.
				Dim dtNow As Date = Now
				i = Second(dtNow)
				ParaSend(1) = CByte(i)
				i = Minute(dtNow)
				ParaSend(2) = CByte(i)
				i = Hour(dtNow)
				ParaSend(3) = CByte(i)
				ParaSend(4) = 255
				i = DateAndTime.Day(dtNow)
				ParaSend(5) = CByte(i)
				i = Month(dtNow)
				ParaSend(6) = CByte(i)
				i = Year(dtNow)
				i = i Mod 100
				ParaSend(7) = CByte(i)

				' Sende Parameter KB und RB
				ReDim EndcheckValues(UBound(DevicePara))
				For Index = 0 To UBound(DevicePara)
					EndcheckValues(Index) = DevicePara(Index).Value
				Next

				' A non-zero result is an error code. It is shown in the message, and the function
				' returns False.
				i = DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, GetBlockNumber(16))
				retcode = False

				If i <> 0 Then
					MsgBox(PRFrmMain.IniLng(4) + CStr(i) + vbCrLf + PRFrmMain.IniLng(5) + vbCrLf + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
					PRFrmMain.Enabled = True
					prFrmEndcheck.Enabled = True
					prFrmEndcheck.Activate()
					Exit Function
				End If

				Threading.Thread.Sleep(50)
				EPcomment = ResourceTools.getResourceString(PRFrmMain.ServiceLng, 38, "Checking Parameters")
				ChangeProgressComment(EPcomment)
				' retcode is always False at this point, so a failed read always shows error 1070.
				' It does not exit: the patient pass still runs.
				If DeviceModel.getInstance().PortCommunication.ReadData(0, RCISubCommand.EMPTY_COMMAND) <> 0 Then
					If Not retcode Then
						MsgBox(PRFrmMain.IniLng(4) + "1070" + vbCrLf + PRFrmMain.IniLng(5) + vbCrLf + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
					End If
					retcode = True
				End If

				If Not retcode Then
					' The read-back data is loaded through WriteDeviceParameters before verifying.
					' Only parameters still marked Changed are compared with the snapshot.
					DeviceParameterData = DeviceModel.getInstance().PortCommunication.Data
					WriteDeviceParameters(0, DeviceModel.getInstance().PortCommunication.Data)

					If Not PlausibilityPara() Then
						MsgBox(PRFrmMain.IniLng(4) + "1060" + vbCrLf + PRFrmMain.IniLng(34) + vbCrLf + PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
					End If

					For Index = 0 To UBound(EndcheckValues)
						If DevicePara(Index).Changed = ParaChangedState.Changed Then
							If DevicePara(Index).Value = EndcheckValues(Index) Then
								' SN and CPAPMode become True only if the serial number or the
								' mode was sent and read back unchanged. updateCurrentDeviceData
								' receives them.
								If Index = ParaNames.SerialNumber Then SN = True
								If Index = ParaNames.Mode Then CPAPMode = True
								DevicePara(Index).Changed = ParaChangedState.NotChanged
							Else
								retcode = True
								' A mismatch leaves the parameter marked Changed and sets retcode,
								' which triggers error 1080 below.
								DevicePara(Index).Changed = ParaChangedState.Changed
							End If
						End If
					Next

					If retcode Then
						MsgBox(PRFrmMain.IniLng(4) + "1080" + vbCrLf + PRFrmMain.IniLng(5) + vbCrLf + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
					End If

					' GetRealtimeDataRCI is called up to four times. Because Or evaluates both
					' sides, the calls happen at Index 0, 1, 2 and 3, and the loop stops at the
					' first success or when Index reaches 3.
					Index = 0
					Do Until GetRealtimeDataRCI() Or Index > 2
						Index += 1
					Loop
					PRFrmMain.updateCurrentDeviceData(SN, CPAPMode)
				End If

				' This resets retcode so that a failure in the main parameter pass does not affect
				' the patient pass.
				retcode = False

				If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) And PrSWVersion >= 1.502F Then
					EPcaption = ResourceTools.getResourceString(PRFrmMain.IniLng, 36, "Data Export")
					ChangeProgressCaption(EPcaption)
					EPcomment = ResourceTools.getResourceString(PRFrmMain.IniLng, 47, "Deleting Patient Data")
					ChangeProgressComment(EPcomment)
					For Index = 0 To UBound(PatientPara)
						PatientPara(Index).Value = PatientPara(Index).Def
						PatientPara(Index).Saved = PatientPara(Index).Def
						PatientPara(Index).Changed = ParaChangedState.Changed
					Next
					IniPatientSend()
					WritePatientSend()

					i = DeviceModel.getInstance().PortCommunication.WriteData(128, ParaSend, prDeviceHandle.GetBlockNumber(128))
					' A return of 99999 is not treated as an error. It takes the RCI branch, which
					' reads back and loads patient data immediately.
					If i <> 0 And i <> 99999 Then
						MsgBox(PRFrmMain.IniLng(4) + CStr(i) + vbCrLf + PRFrmMain.IniLng(5) + vbCrLf + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
						PRFrmMain.Enabled = True
						prFrmEndcheck.Enabled = True
						prFrmEndcheck.Activate()
						Exit Function
					ElseIf i = 99999 Then
						'RCI
						ReDim lPatientSeqData(15)
						For Index = 0 To 15
							lPatientSeqData(Index) = 0
						Next
						Threading.Thread.Sleep(50)
						If DeviceModel.getInstance().PortCommunication.ReadData(7 * 16, RCISubCommand.EMPTY_COMMAND) = 0 Then
							' This marks slots in lPatientSeqData for each sequence up to
							' LastReadSequenz. Sequences 0-2 map to slots 0-2, 3 to slot 5, 4 to
							' slot 6, and 5 to slots 3, 4, 7 and 9-12. Sequence 6 maps to slot 8,
							' 7 to slot 13, 8 to slot 14, and 40 to slot 15.
							For i = 0 To 40
								If i <= LastReadSequenz Then
									Select Case i
										Case 0, 1, 2, 3, 4
											If i <= 2 Then lPatientSeqData(i) = 1 'Header, Tidal Volume
											If i = 3 Then lPatientSeqData(5) = 1 'Breath time, Flow, Pressure
											If i = 4 Then lPatientSeqData(6) = 1 'Leck, IPAP, EPAP
										Case 5
											lPatientSeqData(7) = 1
											lPatientSeqData(3) = 1
											lPatientSeqData(4) = 1
											lPatientSeqData(9) = 1
											lPatientSeqData(10) = 1
											lPatientSeqData(11) = 1
											lPatientSeqData(12) = 1
										Case 6, 7, 8
											If i = 6 Then lPatientSeqData(8) = 1
											If i = 7 Then lPatientSeqData(13) = 1 'Epoch
											If i = 8 Then lPatientSeqData(14) = 1 'Flow limitation
										Case 40
											lPatientSeqData(15) = 1
									End Select
								End If
							Next
						End If

						PatientData = DeviceModel.getInstance().PortCommunication.Data
						WritePatientData(False, DeviceModel.getInstance().PortCommunication.Data)

						If Not PlausibilityPatientPara() Then
							MsgBox(PRFrmMain.IniLng(4) + "1060" + vbCrLf + PRFrmMain.IniLng(5) + vbCrLf + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
						End If

					End If
					Threading.Thread.Sleep(50)

					EPcomment = ResourceTools.getResourceString(PRFrmMain.IniLng, 45, "Checking Patient Data")
					ChangeProgressComment(EPcomment)

					' Unlike the main pass, a failed patient read-back here exits with False once
					' the forms are re-enabled.
					If DeviceModel.getInstance().PortCommunication.ReadData(7 * 16, RCISubCommand.EMPTY_COMMAND) <> 0 Then
						If Not retcode Then
							MsgBox(PRFrmMain.IniLng(4) + "1070" + vbCrLf + PRFrmMain.IniLng(5) + vbCrLf + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
						End If
						retcode = True
					End If

					If retcode Then
						PRFrmMain.Enabled = True
						prFrmEndcheck.Enabled = True
						prFrmEndcheck.Activate()
						Exit Function
					End If

					PatientData = DeviceModel.getInstance().PortCommunication.Data
					WritePatientData(False, DeviceModel.getInstance().PortCommunication.Data)

					If Not PlausibilityPatientPara() Then
						MsgBox(PRFrmMain.IniLng(4) + "1060" + vbCrLf + PRFrmMain.IniLng(5) + vbCrLf + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
					End If

					' Each Changed patient parameter must read back equal to its default. A match
					' clears the flag, and any mismatch reports error 1080.
					For Index = 0 To UBound(PatientPara)
						If PatientPara(Index).Changed = ParaChangedState.Changed Then
							If PatientPara(Index).Value = PatientPara(Index).Saved Then
								PatientPara(Index).Changed = ParaChangedState.NotChanged
							Else
								retcode = True
								PatientPara(Index).Changed = ParaChangedState.Changed
							End If
						End If
					Next

					If retcode Then
						MsgBox(PRFrmMain.IniLng(4) + "1080" + vbCrLf + PRFrmMain.IniLng(5) + vbCrLf + PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
					End If

					prDeviceHandle.RefreshPatientData()
				End If

				' After any write, the patient, settings and counter views are refreshed and the
				' device is identified again.
				prDeviceHandle.WriteValuesOfView(prFrmPatient)
				prDeviceHandle.WriteValuesOfView(prFrmSettings)
				prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)
				identifyDevice()
			End If

			PRFrmMain.Enabled = True
			prFrmEndcheck.Enabled = True
			prFrmEndcheck.Activate()
			DoEndcheck = True

		Catch ex As Exception
			log.Error("error in Method DoEndcheck", ex)
			PRFrmMain.Enabled = True
			prFrmEndcheck.Enabled = True
		End Try
	End Function

	''' <summary>
	''' With no body, this returns False, the Boolean default. Unless it is overridden, each call in
	''' DoEndcheck shows the 1060 message.
	''' </summary>
	Public Overridable Function PlausibilityPatientPara() As Boolean
	End Function

End Class
