' Restores a device's factory state and rereads it into the views. DeleteFactory clears device
' memory, resets factory-flagged DevicePara entries to their defaults, sends the parameter blocks
' and a clock block, then reads the device back and checks that each reset entry matches. A failed
' check shows a coded message and returns early. Only when every check passes does it refresh
' realtime data, the main form's device info and the three views, which SendFactorySettings also
' refreshes after SendFactory1502.
Imports System.Threading

Imports ObdeRa.devicelog
Imports ObdeRa.devicecom
Imports ObdeRa.common

Imports log4net

Partial Public Class VetT2
	Inherits Device

	''' <summary>
	''' Sends the factory block, then refreshes the patient, settings and counter views; any
	''' exception is logged and not rethrown.
	''' </summary>
	Public Overridable Function SendFactorySettings()
		Try
			SendFactory1502()

			prDeviceHandle.WriteValuesOfView(prFrmPatient)
			prDeviceHandle.WriteValuesOfView(prFrmSettings)
			prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)
		Catch ex As Exception
			log.Error("error in Method SendFactorySettings", ex)
		End Try
	End Function

	Public Function DeleteFactory()
		Dim WriteOk As Boolean
		Dim n, t As Integer
		Dim TextTitle As String
		Dim TextComment As String
		Dim I As Integer
		Dim SerialNumberChanged As Boolean = False
		Dim ModeChanged As Boolean = False
		Try
			prDeviceHandle.DeleteMemory()
			System.Threading.Thread.Sleep(500)


			TextComment = ""

			TextTitle = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 36, "Data Export")
			ChangeProgressCaption(TextTitle)

			' Patient data is deleted only for firmware 1.502 and later.
			If PrSWVersion >= 1.502F Then
				TextComment = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 47, "Deleting Patient Data")
				ChangeProgressComment(TextComment)
				prDeviceHandle.DeletePatientData()
			End If

			TextComment = ResourceTools.getResourceString(Deklarationen.PRFrmMain.ServiceLng, 8, "Send Original Factory Parameters")
			ChangeProgressComment(TextComment)


			' Factory entries sent at this service level are reset to Def and flagged Changed = 1,
			' which the read-back check below depends on.
			For n = 0 To UBound(DevicePara)
				If DevicePara(n).Factory And Not isFactoryValueKeptAtThisLevel(n) Then
					DevicePara(n).Changed = 1
					DevicePara(n).Value = DevicePara(n).Def
				End If
			Next

			Call IniParaSend()

			Call WriteParaSend()

			Call WriteServiceParaSend()
			' Bytes 0-7 form a clock block: 0, second, minute, hour, 255, day, month and two-digit
			' year (Year Mod 100). All of them are taken from one Now snapshot so the fields
			' agree.
			ParaSend(0) = 0

			Dim dtNow As Date = Now
			I = DateAndTime.Second(dtNow)
			ParaSend(1) = I

			I = DateAndTime.Minute(dtNow)
			ParaSend(2) = I

			I = DateAndTime.Hour(dtNow)
			ParaSend(3) = I

			ParaSend(4) = 255

			I = DateAndTime.Day(dtNow)
			ParaSend(5) = I

			I = DateAndTime.Month(dtNow)
			ParaSend(6) = I

			I = DateAndTime.Year(dtNow)
			I = I Mod 100
			ParaSend(7) = I


			n = DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))


			' From here on, a True WriteOk marks a failure that stops the sequence; a nonzero
			' WriteData code is shown in the message.
			WriteOk = False
			If n <> 0 Then
				showErrorMessage(Deklarationen.PRFrmMain.IniLng(4) & n & vbNewLine & Deklarationen.PRFrmMain.IniLng(5) & vbNewLine & Deklarationen.PRFrmMain.IniLng(39))
				WriteOk = True
			End If

			System.Threading.Thread.Sleep(50)

			TextComment = ResourceTools.getResourceString(Deklarationen.PRFrmMain.IniLng, 38, "Checking Parameters")
			ChangeProgressComment(TextComment)

			' A True result from ReadData counts as a failed read-back, reported as 1070 unless
			' the write already reported its own error.
			If DeviceModel.getInstance().PortCommunication.ReadData(0, RCISubCommand.EMPTY_COMMAND) Then
				If Not WriteOk Then
					showErrorMessage(Deklarationen.PRFrmMain.IniLng(4) & "1070" & vbNewLine & Deklarationen.PRFrmMain.IniLng(5) & vbNewLine & Deklarationen.PRFrmMain.IniLng(39))
				End If
				WriteOk = True
			End If

			If WriteOk Then Exit Function


			Deklarationen.DeviceParameterData = DeviceModel.getInstance().PortCommunication.Data
			Call WriteDeviceParameters(99, DeviceModel.getInstance().PortCommunication.Data)

			' A failed plausibility check is only reported as 1060 and does not stop the sequence.
			If Not PlausibilityPara Then
				showErrorMessage(Deklarationen.PRFrmMain.IniLng(4) & "1060" & vbNewLine & Deklarationen.PRFrmMain.IniLng(34) & vbNewLine & Deklarationen.PRFrmMain.IniLng(35))
			End If


			' Each entry flagged by the reset loop is compared with its default. A match clears
			' Changed and notes whether SerialNumber or Mode was among them. A mismatch at any
			' index except 18 keeps Changed = 1 and fails the run with code 1080.
			For n = 0 To UBound(DevicePara)
				If (DevicePara(n).Changed = 1) And DevicePara(n).Factory Then
					If DevicePara(n).Def = DevicePara(n).Value Then
						If n = Deklarationen.ParaNames.SerialNumber Then SerialNumberChanged = True
						If n = Deklarationen.ParaNames.SerialNumber Then SerialNumberChanged = True

						If n = Deklarationen.ParaNames.Mode Then ModeChanged = True
						DevicePara(n).Changed = 0
					Else
						If n <> 18 Then
							WriteOk = True
							DevicePara(n).Changed = 1
						End If
					End If
				End If
			Next

			If WriteOk Then
				showErrorMessage(Deklarationen.PRFrmMain.IniLng(4) & "1080" & vbNewLine & Deklarationen.PRFrmMain.IniLng(5) & vbNewLine & Deklarationen.PRFrmMain.IniLng(39))
				Exit Function
			End If

			I = 0
			While Not (GetRealtimeDataRCI Or I > 2)
				I = I + 1
			End While

			Deklarationen.PRFrmMain.updateCurrentDeviceData(SerialNumberChanged, ModeChanged)

			prDeviceHandle.WriteValuesOfView(prFrmPatient)
			prDeviceHandle.WriteValuesOfView(prFrmSettings)
			prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)
		Catch ex As Exception
			log.Error("error, while tried to delete memory and send factory settings", ex)
			MsgBox(ex.Message & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
		End Try
	End Function

	Private Function IsMenuTypeChangeable() As Boolean
		Try
			' Integer division by 128 separates values 0-127 (result 0, changeable) from 128-255
			' (result 1, fixed); for example, 200 \ 128 = 1. Firmware before 1.501 is never
			' changeable.
			If PrSWVersion >= 1.501 Then
				Dim ActualMenuType As Integer
				ActualMenuType = CInt(DevicePara(ParaNames.MenuType).Value \ 128)
				If ActualMenuType = 1 Then
					IsMenuTypeChangeable = False
				Else
					IsMenuTypeChangeable = True
				End If
			Else
				IsMenuTypeChangeable = False
			End If
		Catch ex As Exception
			If Deklarationen.Debugvar Then Call Deklarationen.ErrorMessage("IsMenuTypeChangeable, " & ex.ToString, "AutoTREND")
		End Try
	End Function


End Class
