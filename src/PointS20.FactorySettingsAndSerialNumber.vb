' Restores factory defaults on the device, copies stored patient parameters into the patient form,
' and sends a new serial number. SendFactorySettings runs SendFactory1502 and then refreshes three
' views. SendFactory1502 resets the factory-flagged entries of DevicePara, builds the ParaSend
' buffer with the current clock, and writes it as block 16. It then reads the parameters back,
' checks them and refreshes realtime data. SendSerialNumber packs the serial string into a fixed
' byte range of the same ParaSend buffer before sending the parameters.
Imports System
Imports System.Threading
Imports System.Drawing
Imports System.Windows.Forms
Imports ObdeRa.common
Imports ObdeRa.protocol
Imports Tools
Imports FormatLibrary
Imports log4net

Partial Public Class PointS20
	Inherits MonoLevel

	Public Overrides Function SendFactorySettings()
		Try
			' The views are rewritten even when SendFactory1502 leaves early after a device error,
			' because that method reports its errors by message box and not by exception.
			Me.SendFactory1502()

			Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmPatient)
			Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmSettings)
			Deklarationen.prDeviceHandle.WriteValuesOfView(Deklarationen.prFrmTimesCounters)
		Catch exx As Exception
			MonoLevel.log.Error("error in Method SendFactorySettings", exx)
		End Try
	End Function

	''' <summary>
	''' Reads Device.PatientPara in a fixed order, index 0 to 14, so each form field depends on its
	''' position in that array. A stored value of 0 shows as an empty field for birthday, weight,
	''' height, max and min.
	''' </summary>
	Public Function RefreshPatientData()
		''''''''''''''''''''''''''''''''''''''''''''''''''''
		'write parameters in memory and refresh display
		''''''''''''''''''''''''''''''''''''''''''''''''''''
		Try
			Dim indexMinPara As Integer = 0
			Dim hoehe As Single
			Dim gewicht As Single

			With Deklarationen.prFrmPatient
				.TxtPatID.ForeColor = Color.Black
				.TxtPatID.Text = Device.PatientPara(indexMinPara).Value

				indexMinPara = indexMinPara + 1
				.TxtLName.ForeColor = Color.Black
				.TxtLName.Text = Device.PatientPara(indexMinPara).Value

				indexMinPara = indexMinPara + 1
				.TxtFName.ForeColor = Color.Black
				.TxtFName.Text = Device.PatientPara(indexMinPara).Value

				indexMinPara = indexMinPara + 1
				.TxtStreet.ForeColor = Color.Black
				.TxtStreet.Text = Device.PatientPara(indexMinPara).Value

				indexMinPara = indexMinPara + 1
				.TxtCity.ForeColor = Color.Black
				.TxtCity.Text = Device.PatientPara(indexMinPara).Value

				indexMinPara = indexMinPara + 1
				.TxtZipCode.ForeColor = Color.Black
				.TxtZipCode.Text = Device.PatientPara(indexMinPara).Value

				indexMinPara = indexMinPara + 1
				.RBtnMale.ForeColor = Color.Black
				.RBtnMale.Text = prFrmMain.PatLng(16)

				.RBtnFemale.ForeColor = Color.Black
				.RBtnFemale.Text = prFrmMain.PatLng(17)

				' A value of 1 checks Male and 2 checks Female. Any other value clears both
				' buttons.
				If Device.PatientPara(indexMinPara).Value = 1 Then
					.RBtnMale.Checked = True
				ElseIf Device.PatientPara(indexMinPara).Value = 2 Then
					.RBtnFemale.Checked = True
				Else
					.RBtnMale.Checked = False
					.RBtnFemale.Checked = False
				End If

				indexMinPara = indexMinPara + 1
				If Not Device.PatientPara(indexMinPara).Value = 0 Then
					' The birthday is packed as year*65536 + month*256 + day. For example,
					' 131073297 gives 131073297 \ 65536 = 2000, (131073297 \ 256) And 255 = 5 and
					' 131073297 And 255 = 17, which is 17 May 2000.
					.TxtBirthday.Text = DateSerial((Device.PatientPara(indexMinPara).Value \ 65536), ((Device.PatientPara(indexMinPara).Value \ 256) And 255), (Device.PatientPara(indexMinPara).Value And 255)).ToShortDateString
				Else
					.TxtBirthday.Text = ""
				End If

				indexMinPara = indexMinPara + 1
				.TxtWeight.ForeColor = Color.Black

				If Not Device.PatientPara(indexMinPara).Value = 0 Then
					' The weight is stored scaled by its Convert factor. With Convert 10, a stored
					' 705 shows as "70.5".
					.TxtWeight.Text = Format(Device.PatientPara(indexMinPara).Value / Device.PatientPara(indexMinPara).Convert, "0.0")
				Else
					.TxtWeight.Text = ""
				End If
				.RBtnKg.Checked = True

				indexMinPara = indexMinPara + 1
				If Not Device.PatientPara(indexMinPara).Value = 0 Then
					.TxtHeight.Text = Device.PatientPara(indexMinPara).Value
				Else
					.TxtHeight.Text = ""
				End If
				.RBtnCm.Checked = True

				indexMinPara = indexMinPara + 1
				.TxtMax.ForeColor = Color.Black
				If Not Device.PatientPara(indexMinPara).Value = 0 Then
					.TxtMax.Text = Device.PatientPara(indexMinPara).Value
				Else
					.TxtMax.Text = ""
				End If

				indexMinPara = indexMinPara + 1
				.TxtMin.ForeColor = Color.Black
				If Not Device.PatientPara(indexMinPara).Value = 0 Then
					.TxtMin.Text = Device.PatientPara(indexMinPara).Value
				Else
					.TxtMin.Text = ""
				End If

				indexMinPara = indexMinPara + 1
				.TxtPhone.ForeColor = Color.Black
				.TxtPhone.Text = Device.PatientPara(indexMinPara).Value

				indexMinPara = indexMinPara + 1
				.TxtInsurance.ForeColor = Color.Black
				.TxtInsurance.Text = Device.PatientPara(indexMinPara).Value

				indexMinPara = indexMinPara + 1
				.TxtGP.ForeColor = Color.Black
				.TxtGP.Text = Device.PatientPara(indexMinPara).Value

				indexMinPara = indexMinPara + 1
				.TxtComment.ForeColor = Color.Black
				.TxtComment.Text = Device.PatientPara(indexMinPara).Value

				If ((.TxtWeight.Text <> "") And (.TxtHeight.Text <> "")) Then
					' The text checks alone do not prevent a division by zero, so the raw height
					' is tested before the BMI is computed. The raw values are read again by name
					' instead of parsed from the text boxes.
					If (Device.PatientPara(Deklarationen.PatientNames.Height).Value <> 0) Then
						gewicht = Device.PatientPara(Deklarationen.PatientNames.Weight).Value / Device.PatientPara(Deklarationen.PatientNames.Weight).Convert 'Gewicht
						hoehe = Device.PatientPara(Deklarationen.PatientNames.Height).Value 'Hoehe

						If (.RBtnLb.Checked = True) Then
							' These convert pounds to kilograms and inches or centimetres to
							' metres. For example, 70.0 kg and 175 cm give 70 / 1.75^2 = 22.857,
							' shown as "22.9".
							gewicht = gewicht * 0.45359237
						End If
						If (.RBtnIn.Checked = True) Then
							hoehe = hoehe * 0.0254
						Else
							hoehe = hoehe / 100
						End If

						.LblBMIValue.Text = Format((gewicht / hoehe ^ 2), "0.0")
					End If
				Else
					.LblBMIValue.Text = ""
				End If

			End With
		Catch ex As Exception
			' Errors are swallowed and shown only when Debugvar is set, so a short PatientPara
			' array just leaves the remaining fields unchanged.
			If Debugvar = True Then
				ErrorMessage("RefreshPatientData, " & ex.ToString(), "AutoTREND1502.vb")
			End If
		End Try
	End Function


	''' <summary>
	''' The order matters: defaults are set in DevicePara before the three send builders fill
	''' ParaSend. Bytes 0 to 7 are overwritten with the clock afterwards, so they never carry
	''' parameter data.
	''' </summary>
	Public Function SendFactory1502()
		'------------------------------------------------------------
		'Hier sind die Parameter zusammengefasst 
		''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		Dim strMessage As String
		Dim bolError As Boolean
		Dim bolChanged As Boolean = False
		Dim bolErrorMode As Boolean = False
		Dim intI As Integer
		Dim intResult As Integer
''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
		Try
			'patientendaten löschen 
			prDeviceHandle.DeletePatientData()

			strMessage = ResourceTools.getResourceString(prFrmMain.ServiceLng, 8, "Send Original Factory Parameters")
			ChangeProgressComment(strMessage)

			'alle para which for device factory lö are set back to def
			For intI = 0 To UBound(DevicePara)
				' Only entries flagged Factory are reset. Marking them Changed = 1 lets the
				' verification loop below compare them with Def after the device round trip.
				If DevicePara(intI).Factory = True Then
					DevicePara(intI).Changed = 1
					DevicePara(intI).Value = DevicePara(intI).Def
				End If
			Next

			''''''''''''''''''''''''''''''''''''''''''''''''''
			'setzte parameter 
			''''''''''''''''''''''''''''''''''''''''''''''''''
			IniParaSend()
			WriteParaSend()
			WriteServiceParaSend()

			'Zeit nach device senden
			ParaSend(0) = 0
			Dim dtNow As Date = Now
			ParaSend(1) = Second(dtNow)
			ParaSend(2) = Minute(dtNow)
			ParaSend(3) = Hour(dtNow)
			'Centisekunden
			ParaSend(4) = 255
			'Datum
			ParaSend(5) = DateAndTime.Day(dtNow)
			ParaSend(6) = Month(dtNow)
			intI = Year(dtNow)
			'Modulo 100 weil s20 nur zwei ziffern waren 97-11-15 statt 1997
			intI = intI Mod 100
			ParaSend(7) = intI

			'devicefile lesen um testen ob datei vorhanden ist
			intResult = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, Deklarationen.ParaSend, prDeviceHandle.GetBlockNumber(16))
			bolError = False
			If intResult <> 0 Then
				' A nonzero result from WriteData becomes part of the message, and the function
				' continues only to the reply check.
				MsgBox(prFrmMain.IniLng(4) & intResult.ToString & vbNewLine & prFrmMain.IniLng(5) & vbNewLine & prFrmMain.IniLng(39), MsgBoxStyle.Exclamation)
				bolError = True
			End If

			''''''''''''''''''''''''''''''''''''''''''''''''
			' wait for data to be processed
			''''''''''''''''''''''''''''''''''''''''''''''''
			Thread.Sleep(50)
			strMessage = ResourceTools.getResourceString(prFrmMain.IniLng, 38, "Checking Parameters")
			ChangeProgressComment(strMessage)
			''''''''''''''''''''''''''''''''''''''''''''''''''''
			'abfrage ob gerät geantwortet hat
			''''''''''''''''''''''''''''''''''''''''''''''''''''
			If devicelog.DeviceModel.getInstance().PortCommunication.ReadData(0, devicecom.RCISubCommand.EMPTY_COMMAND) <> 0 Then
				' The 1070 message appears only if no write error was already shown, so the user
				' sees one dialog. bolError is still set, and the function exits below.
				If Not bolError Then
					MsgBox(prFrmMain.IniLng(4) & "1070" & vbNewLine & prFrmMain.IniLng(5) & vbNewLine & prFrmMain.IniLng(39), MsgBoxStyle.Exclamation)
				End If
				bolError = True
			End If

			'wenn gerät oder datei nicht geantwortet haben
			If bolError Then Exit Function

			'setzt parameter in device sichern 
			DeviceParameterData = devicelog.DeviceModel.getInstance().PortCommunication.Data
			' The data read back is stored both in DeviceParameterData and through
			' WriteDeviceParameters before the plausibility and verification steps use it.
			WriteDeviceParameters(99, devicelog.DeviceModel.getInstance().PortCommunication.Data)

			''''''''''''''''''''''''''''''''''''''''''''''''''
			'plausibiliätstest
			''''''''''''''''''''''''''''''''''''''''''''''''''
			If PlausibilityPara() = False Then
				' A failed plausibility test only warns. Unlike the checks before and after it, it
				' does not abort.
				MsgBox(prFrmMain.IniLng(4) & "1060" & vbNewLine & prFrmMain.IniLng(34) & vbNewLine & prFrmMain.IniLng(35), MsgBoxStyle.Exclamation)
			End If

			''''''''''''''''''''''''''''''''''''''''''''''''''
			'überprüft ob parameter geändert sind oder nicht
			''''''''''''''''''''''''''''''''''''''''''''''''''
			For intI = 0 To UBound(DevicePara)
				' For each factory entry still marked changed, a value equal to Def counts as
				' confirmed and Changed is cleared. A confirmed SerialNumber sets bolChanged, and
				' a confirmed Mode sets bolErrorMode, which are both passed to
				' updateCurrentDeviceData.
				If (DevicePara(intI).Changed = 1) And (DevicePara(intI).Factory = True) Then
					If DevicePara(intI).Def = DevicePara(intI).Value Then
						If intI = ParaNames.SerialNumber Then
							bolChanged = True
						End If
						If intI = ParaNames.SerialNumber Then
							bolChanged = True
						End If
						If intI = ParaNames.Mode Then
							bolErrorMode = True
						End If
						DevicePara(intI).Changed = 0
					Else
						' Index 18 never raises the 1080 error, even when its value differs from
						' Def.
						If Not intI = 18 Then 'Problemy z werzją
							bolError = True
							DevicePara(intI).Changed = 1
						End If
					End If
				End If
			Next

			If bolError = True Then
				MsgBox(prFrmMain.IniLng(4) & "1080" & vbNewLine & prFrmMain.IniLng(5) & vbNewLine & prFrmMain.IniLng(39), MsgBoxStyle.Exclamation)
				Exit Function
			End If

			''''''''''''''''''''''''''''''''''''''''''''''''''''''
			' refresh current data ( realtimedata ) 
			''''''''''''''''''''''''''''''''''''''''''''''''''''''
			intI = 0
			' Or evaluates both operands, so GetRealtimeDataRCI runs at intI = 0, 1, 2 and 3. That
			' makes up to four attempts, ending early on the first True.
			While Not (GetRealtimeDataRCI() Or (intI > 2))
				intI = intI + 1
			End While

			prFrmMain.updateCurrentDeviceData(bolChanged, bolErrorMode)
		Catch ex As Exception
			log.Error("error, while tried to send factory settings", ex)
		End Try
	End Function

	''' <summary>
	''' IniParaSend runs first, so the buffer is rebuilt before the serial bytes are placed into it.
	''' </summary>
	Public Overrides Function SendSerialNumber()
		Try
			Dim intindex As Long
			Dim lngExchange As Long
			Dim strExchange As String

			'nötig weil sonst wert in devicepara nicht aktualisiert wird
			prDeviceHandle.IniParaSend()

			intindex = ParaNames.SerialNumber

			' The serial bytes are rewritten only when the entry is marked changed. Otherwise,
			' ParaSend keeps whatever IniParaSend put there.
			If DevicePara(intindex).Changed = "1" Then
				lngExchange = 113
				strExchange = DevicePara(intindex).Value

				' This fills ParaSend(113) to ParaSend(144), 32 bytes, with one character code
				' each. Shorter strings are padded with 0 and longer ones are cut at 32. For
				' example, "AB12" gives 65, 66, 49, 50 followed by 28 zeros.
				While (lngExchange < 145)
					If Len(strExchange) > 0 Then
						'protocol.ParaSend and ps2502.paraSend have the same index so devicecomunication and devicefactory don't need to differ
						ParaSend(lngExchange) = Asc(Left$(strExchange, 1))
						strExchange = Mid(strExchange, 2)
					Else
						ParaSend(lngExchange) = 0
					End If
					lngExchange = lngExchange + 1
				End While
			End If
			prDeviceHandle.SendParameters(False, True)
			' The flag is cleared after the send so a later SendFactory1502 or SendSerialNumber
			' does not resend the serial. identifyDevice then runs with the updated device state.
			DevicePara(ParaNames.SerialNumber).Changed = 0
			prDeviceHandle.WriteValuesofView(prFrmPatient)
			prDeviceHandle.WriteValuesofView(prFrmTimesCounters)

			identifyDevice()
		Catch ex As Exception
			log.Error("error in Method SendSerialNumber", ex)
		End Try
	End Function
End Class
