' Turns a patient parameter block read from the device into the saved and displayed patient
' values, and supplies fixed block layouts and a fixed send buffer for device commands.
' ReadPatientData requests the data over the shared port communication and checks that the
' received byte array is long enough. It then calls WritePatientData twice: first with False to
' decode the bytes into each parameter's Saved entry, then with True to copy Saved into Value.
' After that it checks plausibility and refreshes the patient view. GetBlockNumber returns byte
' layouts chosen by command number, and IniParaSend fills the shared ParaSend array with a fixed
' byte pattern.
Imports System.Threading
Imports log4net
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog

Partial Public Class PointS20
	Inherits MonoLevel

#Region "DeviceFunction"

	Public Overrides Function ReadPatientData() As Integer
		' liest alle Geräteparamter aus und übergibt diese in ein Array:
		' Return-Wert: 1: OK
		'            : 0: Fehler (z.B. 1090: falscher Parameterblock, 1111: Timeout)
		'
		Dim RCode As Integer
		Try
			RCode = DeviceModel.getInstance().PortCommunication. _
			  ReadData(112, RCISubCommand.EMPTY_COMMAND)
			If RCode = 0 Then
				' The decoder reads up to index 2603, so shorter arrays are rejected here before
				' any decoding. The last text field starts at 556 and spans 1024 two-byte
				' characters: 556 + 2048 - 1 = 2603.
				If UBound(DeviceModel.getInstance().PortCommunication.Data) >= 2603 Then
					log.Info("amount of parameterarray is correct " & UBound(DeviceModel.getInstance().PortCommunication.Data).ToString)

					PatientData = DeviceModel.getInstance().PortCommunication.Data
					' Order matters: the False call fills Saved from the raw bytes, and the True
					' call then copies Saved into Value; reversed, Value would receive the
					' previous Saved entries.
					WritePatientData(False, DeviceModel.getInstance().PortCommunication.Data)
					WritePatientData(True, DeviceModel.getInstance().PortCommunication.Data)

					' A failed plausibility check only warns with code 1060; the data stays loaded
					' and the method still returns 1.
					If PlausibilityPatientPara() = False Then
						MsgBox(PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & _
						  PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
					End If

					prDeviceHandle.WriteValuesofView(prFrmPatient)
					Return (1) ' OK
				Else
					log.Error("amount of Parameterarray wrong = " & UBound(DeviceModel.getInstance().PortCommunication.Data).ToString)
					' A too-short array is reported as 1090, and PatientData is cleared so no
					' partial block is kept.
					RCode = 1090
					MsgBox(PRFrmMain.IniLng(4) & RCode & vbCrLf & PRFrmMain.IniLng(5), _
					  MsgBoxStyle.Exclamation, ProgName)
					PatientData = Nothing
					Return (0)
				End If
			Else
				' Code 1111 fails without a message box; every other non-zero code is shown to the
				' user.
				If RCode <> 1111 Then
					MsgBox(PRFrmMain.IniLng(4) & RCode & vbCrLf & PRFrmMain.IniLng(5), _
					  MsgBoxStyle.Exclamation, ProgName)
				End If
				ReadPatientData = 0
				PatientData = Nothing
			End If
		Catch e As Exception
			' After an exception the function returns the Integer default 0, with no message box.
			log.Error("Error in Method ReadPatientData", e)
		End Try
	End Function ' ReadPatientData

	Public Overrides Sub WritePatientData(ByVal ChangeSavedValues As Boolean, ByVal PatientRawData() As Byte)

		' ChangeSavedValues = True: Die alten gesicherten Werte werden geändert, diese latzen dient dann auch der Sicherung aus der Patientendatei 
		'   = False: Die Werte werden sowohl in der Savedliste, als auch in der Valueliste geaendert
		' Patientenwerte in entsprechende Listen laden

		Dim parameter As Long
		Dim icount As Long
		Dim PacketCount As Long ' Anzahl der Datenpakete
		Dim b, c, d, dummy As Long, value As Long
		Dim TmpChar As String
		Dim PatientRaw() As Byte

		Try
			' False decodes raw bytes into Saved; True only copies every Saved entry into Value,
			' so callers decode first and then call with True.
			If ChangeSavedValues = False Then
				For parameter = 0 To UBound(Device.PatientPara)
					' String entries are emptied first because the decoders below append
					' characters to them; numeric entries are simply overwritten.
					If Device.PatientPara(parameter).DataTyp = DataTypes.Str Then 'alten Patientenname bzw. Patient ID löschen
						PatientPara(parameter).Saved = ""
					End If
				Next parameter

				PatientRaw = PatientRawData
				parameter = 0
				' Name des Patienten holen
				For PacketCount = 0 To 31
					' Each character is two bytes, low byte first: bytes 65 and 0 give 65,
					' appended as "A". Zero characters are skipped rather than ending the text,
					' and trailing spaces are trimmed after the loop.
					value = PatientRaw(parameter) + PatientRaw(parameter + 1) * 256
					If value <> 0 Then
						PatientPara(Deklarationen.PatientNames.ID).Saved = PatientPara(Deklarationen.PatientNames.ID).Saved & ChrW(value)
					End If
					parameter = parameter + 2
				Next packetcount
				' raustrimmen der unnötigen Leerzeichen
				PatientPara(Deklarationen.PatientNames.ID).Saved = RTrim(PatientPara(Deklarationen.PatientNames.ID).Saved)

				' Patientenzusatzinformation holen
				parameter = 64
				' Text fields follow at 64-byte steps of 32 characters each: 64, 128, 192 and 256.
				For PacketCount = 0 To 31
					value = PatientRaw(parameter) + PatientRaw(parameter + 1) * 256
					If value <> 0 Then
						PatientPara(Deklarationen.PatientNames.LastName).Saved = PatientPara(Deklarationen.PatientNames.LastName).Saved & ChrW(value)
					End If
					parameter = parameter + 2
				Next packetcount
				' raustrimmen der unnötigen Leerzeichen
				PatientPara(Deklarationen.PatientNames.LastName).Saved = RTrim(PatientPara(Deklarationen.PatientNames.LastName).Saved)
				'Vorname
				parameter = 128
				For PacketCount = 0 To 31
					value = PatientRaw(parameter) + PatientRaw(parameter + 1) * 256
					If value <> 0 Then
						PatientPara(Deklarationen.PatientNames.FirstName).Saved = PatientPara(Deklarationen.PatientNames.FirstName).Saved & ChrW(value)
					End If
					parameter = parameter + 2
				Next packetcount
				' raustrimmen der unnötigen Leerzeichen
				PatientPara(Deklarationen.PatientNames.FirstName).Saved = RTrim(PatientPara(Deklarationen.PatientNames.FirstName).Saved)
				'Patienten ID
				parameter = 192
				For PacketCount = 0 To 31
					value = PatientRaw(parameter) + PatientRaw(parameter + 1) * 256
					If value <> 0 Then
						PatientPara(Deklarationen.PatientNames.Street).Saved = PatientPara(Deklarationen.PatientNames.Street).Saved & ChrW(value)
					End If
					parameter = parameter + 2
				Next packetcount
				' raustrimmen der unnötigen Leerzeichen
				PatientPara(Deklarationen.PatientNames.Street).Saved = RTrim(PatientPara(Deklarationen.PatientNames.Street).Saved)
				' Überweiser
				parameter = 256
				For PacketCount = 0 To 31
					value = PatientRaw(parameter) + PatientRaw(parameter + 1) * 256
					If value <> 0 Then
						PatientPara(Deklarationen.PatientNames.City).Saved = PatientPara(Deklarationen.PatientNames.City).Saved & ChrW(value)
					End If
					parameter = parameter + 2
				Next packetcount
				' raustrimmen der unnötigen Leerzeichen
				PatientPara(Deklarationen.PatientNames.City).Saved = RTrim(PatientPara(Deklarationen.PatientNames.City).Saved)
				' Zusatzfeld 
				parameter = 320
				' This field holds only 16 characters, bytes 320 to 351, so the single sex byte
				' follows at 352.
				For PacketCount = 0 To 15
					value = PatientRaw(parameter) + PatientRaw(parameter + 1) * 256
					If value <> 0 Then
						PatientPara(Deklarationen.PatientNames.Zip).Saved = PatientPara(Deklarationen.PatientNames.Zip).Saved & ChrW(value)
					End If
					parameter = parameter + 2
				Next packetcount
				' raustrimmen der unnötigen Leerzeichen
				PatientPara(Deklarationen.PatientNames.Zip).Saved = RTrim(PatientPara(Deklarationen.PatientNames.Zip).Saved)

				parameter = 352
				PatientPara(Deklarationen.PatientNames.Sex).Saved = CLng(PatientRaw(parameter))

				'GBTUM Geburtsdatum
				parameter = 353
				' The date is packed as c*65536 + b*256 + d, with c a two-byte value: d=15, b=6,
				' c=1990 gives 130418191.
				d = PatientRaw(parameter)
				b = PatientRaw(parameter + 1)
				c = PatientRaw(parameter + 2) + PatientRaw(parameter + 3) * 256

				If d = 0 And b = 0 And c = 0 Then
					PatientPara(Deklarationen.PatientNames.Birthday).Saved = 0
				Else
					PatientPara(Deklarationen.PatientNames.Birthday).Saved = c * 65536 + b * 256 + d
				End If

				'Alter
				parameter = 357
				' Two-byte numbers are little-endian like the characters; the byte at 359 is taken
				' alone, so the next value starts at 360.
				PatientPara(Deklarationen.PatientNames.Weight).Saved = PatientRaw(parameter) + PatientRaw(parameter + 1) * 256
				'GSEXC' Geschlecht Patient
				parameter = 359
				PatientPara(Deklarationen.PatientNames.Height).Saved = PatientRaw(parameter)
				'Grösse 
				parameter = 360
				icount = PatientRaw(parameter) + PatientRaw(parameter + 1) * 256
				PatientPara(Deklarationen.PatientNames.BPsys).Saved = icount
				' Gewicht 
				parameter = 362
				icount = PatientRaw(parameter) + PatientRaw(parameter + 1) * 256
				PatientPara(Deklarationen.PatientNames.BPdias).Saved = icount
				' MRF Mathematischer Rechenfaktor
				parameter = 364
				' Three more 32-character fields occupy bytes 364 to 555. The last field at 556
				' reads 1024 characters, ending at byte 2603.
				For PacketCount = 0 To 31
					value = PatientRaw(parameter) + PatientRaw(parameter + 1) * 256
					If value <> 0 Then
						PatientPara(Deklarationen.PatientNames.Phone).Saved = PatientPara(Deklarationen.PatientNames.Phone).Saved & ChrW(value)
					End If
					parameter = parameter + 2
				Next packetcount
				' raustrimmen der unnötigen Leerzeichen
				PatientPara(Deklarationen.PatientNames.Phone).Saved = RTrim(PatientPara(Deklarationen.PatientNames.Phone).Saved)
				' PTF Patientenzuordnungstext (5Zeilen 1 Zeile =64 Byte)=320 Byte
				parameter = 428
				For PacketCount = 0 To 31
					value = PatientRaw(parameter) + PatientRaw(parameter + 1) * 256
					If value <> 0 Then
						PatientPara(Deklarationen.PatientNames.Insurance).Saved = PatientPara(Deklarationen.PatientNames.Insurance).Saved & ChrW(value)
					End If
					parameter = parameter + 2
				Next packetcount
				' raustrimmen der unnötigen Leerzeichen
				PatientPara(Deklarationen.PatientNames.Insurance).Saved = RTrim(PatientPara(Deklarationen.PatientNames.Insurance).Saved)
				' DTT ärztlicher Kommentar (5Zeilen 1 Zeile =64 Byte)=320 Byte
				parameter = 492
				For PacketCount = 0 To 31
					value = PatientRaw(parameter) + PatientRaw(parameter + 1) * 256
					If value <> 0 Then
						PatientPara(Deklarationen.PatientNames.Physician).Saved = PatientPara(Deklarationen.PatientNames.Physician).Saved & ChrW(value)
					End If
					parameter = parameter + 2
				Next packetcount
				' raustrimmen der unnötigen Leerzeichen
				PatientPara(Deklarationen.PatientNames.Physician).Saved = RTrim(PatientPara(Deklarationen.PatientNames.Physician).Saved)
				' Intensivpluse Name 
				parameter = 556
				For PacketCount = 0 To 1023
					value = PatientRaw(parameter) + PatientRaw(parameter + 1) * 256
					If value <> 0 Then
						PatientPara(Deklarationen.PatientNames.Comment).Saved = PatientPara(Deklarationen.PatientNames.Comment).Saved & ChrW(value)
					End If
					parameter = parameter + 2
				Next packetcount
				' raustrimmen der unnötigen Leerzeichen
				PatientPara(Deklarationen.PatientNames.Comment).Saved = RTrim(PatientPara(Deklarationen.PatientNames.Comment).Saved)
			Else
				' Every Saved entry, decoded or not, is copied into Value.
				For icount = 0 To UBound(PatientPara)
					PatientPara(icount).Value = PatientPara(icount).Saved
				Next icount
			End If

		Catch ex As Exception
			' Exceptions, such as an index past the end of a short array, are only shown when
			' Debugvar is set. Fields decoded before the failure keep their new Saved values.
			If Debugvar = True Then
				ErrorMessage("WritePatientData, " & ex.ToString, "AutoTREND.vb")
			End If
		End Try

	End Sub 'WritePatientData  (readdat)

	Public Overrides Function GetBlockNumber(ByVal CMD As Integer) As Byte()
		' entnimmt die Blockgrösse sowie Blocknummer aus dem Befehlspaket
		'
		Dim Block() As Byte, i As Integer

		Try
			' Command 16 yields four bytes; the last one depends on the current device's software
			' version and falls back to 12 when no device is set.
			If CMD = 16 Then
				ReDim Block(3)
				Block(0) = 61 'Size
				Block(1) = 52 'Startaddress
				Block(2) = 64 'Block

				'16: Blocklänge versus Softwarversion
				If DeviceModel.getInstance().CurrentDevice Is Nothing = False Then
					' The version is compared as a Single: 1.76 gets 12, while 1.77 and above get
					' 13.
					If DeviceModel.getInstance().CurrentDevice.SoftwareVersion < Convert.ToSingle(1.77) Then
						Block(3) = 12
					Else
						Block(3) = 13 'blocklänge ab SW 1.77
					End If
				Else
					Block(3) = 12
				End If

				Return Block
			End If

			' Command 128 yields 41 bytes, all 64 except index 5, which is 44. Any other command,
			' or an exception, leaves the function returning Nothing.
			If CMD = 128 Then
				ReDim Block(40)
				For i = 0 To 40
					Block(i) = 64
				Next i
				Block(5) = 44
				Return Block
			End If

		Catch ex As Exception
			If Debugvar = True Then
				ErrorMessage("GetBlockNumber, " & ex.ToString, "AutoTREND.vb")
			End If
		End Try

	End Function

	''' <summary>
	''' Builds a fixed 190-byte pattern (indices 0 to 189) in the shared ParaSend array; the
	''' function itself returns nothing.
	''' </summary>
	Public Overloads Function IniParaSend()
		'erzeugt ein zufälliges Patientenbyte Array zur Übergabe eines zufälligen Parameterwertes
		Dim i As Long, Fullbytecount As Long

		Try
			Fullbytecount = 189
			ReDim ParaSend(Fullbytecount)
			' Patientenname 45 byte
			For i = 0 To 44
				ParaSend(i) = 255
			Next i
			' Patientenzusatzinformation  36 byte
			For i = 45 To 80
				' Indices divisible by 4 get 127 and the rest get 255: in this range 48, 52 and so
				' on up to 80 are 127, while 45, 46 and 47 stay 255.
				If i Mod 4 = 0 Then
					ParaSend(i) = 127
				Else : ParaSend(i) = 255
				End If
			Next i
			' Vorname  64 byte
			For i = 81 To 144
				ParaSend(i) = 255
			Next i
			'Patienten-ID
			For i = 145 To 156
				' The same rule applies from 145 to 156, so only 148, 152 and 156 become 127.
				If i Mod 4 = 0 Then
					ParaSend(i) = 127
				Else : ParaSend(i) = 255
				End If
			Next i
			'Ueberweiser
			For i = 157 To Fullbytecount
				ParaSend(i) = 255
			Next i
		Catch ex As Exception
			If Debugvar = True Then
				ErrorMessage("IniParaSend, " & ex.ToString, "AutoTREND.vb")
			End If
		End Try
	End Function

#End Region

End Class 'PointS20
