' Packs the edited patient record into the ParaSend byte buffer at fixed offsets, and handles the
' user's request to send it to the device. WritePatientSend trims the text parameters, then writes
' each parameter whose Changed flag is 1: text as two bytes per character, low byte first,
' zero-padded to a fixed length, and numbers as little-endian integers. Offsets advance whether or
' not a field is written, so unchanged fields keep whatever ParaSend already held.
' AcceptPatientDataClicked calls SendPatientData only when the current device is online and no
' realtime request is running; otherwise it informs the user or offers a device search.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports devicedef = ObdeRa.devicedef
Imports devicelog = ObdeRa.devicelog

Partial Public Class PRISMA2
	Inherits BiLevel
#Region "Write Patient Send Bytes"
	Public Overrides Function WritePatientSend() As Object
		'--------------------------------------------------------------------------------
		'WritePatientSend
		'--------------------------------------------------------------------------------
		'Beschreibung:  schreibt die Patientendaten in das ParaSend-Array
		'Parameter   :  -
		'Returnwert  :  -
		'--------------------------------------------------------------------------------
		Dim j As Long
		Dim k As Long
		Dim m As Long
		Dim LoByte As Integer
		Dim HiByte As Integer
		Dim HighByte As Integer

		Try
			'Patientendaten übernehmen

			Device.PatientPara(PatientNames.ID).Value = RTrim(Device.PatientPara(PatientNames.ID).Value)
			Device.PatientPara(PatientNames.LastName).Value = RTrim(Device.PatientPara(PatientNames.LastName).Value)
			Device.PatientPara(PatientNames.FirstName).Value = RTrim(Device.PatientPara(PatientNames.FirstName).Value)
			Device.PatientPara(PatientNames.Street).Value = RTrim(Device.PatientPara(PatientNames.Street).Value)
			Device.PatientPara(PatientNames.City).Value = RTrim(Device.PatientPara(PatientNames.City).Value)
			Device.PatientPara(PatientNames.Zip).Value = RTrim(Device.PatientPara(PatientNames.Zip).Value)
			Device.PatientPara(PatientNames.Phone).Value = RTrim(Device.PatientPara(PatientNames.Phone).Value) 'Zusatzname1
			Device.PatientPara(PatientNames.Insurance).Value = RTrim(Device.PatientPara(PatientNames.Insurance).Value) 'Zusatzname2
			Device.PatientPara(PatientNames.Physician).Value = RTrim(Device.PatientPara(PatientNames.Physician).Value) 'Kostenstelle
			Device.PatientPara(PatientNames.Comment).Value = RTrim(Device.PatientPara(PatientNames.Comment).Value) 'Modus

			' First block: parameters 0, 1 and 2, each up to 32 characters in 64 bytes, at offsets
			' 0, 64 and 128.
			Dim ArrayZeiger As Long = 0
			For i As Long = 0 To 2
				' The Select maps the loop index to the parameter number; in this block they are
				' equal.
				Select Case i
					Case 0
						j = 0   'Parameterno für PatientPara
					Case 1
						j = 1   'Parameterno für PatientPara
					Case 2
						j = 2   'Parameterno für PatientPara
				End Select

				' Only changed parameters are written; otherwise the slot is left as it was.
				If Device.PatientPara(j).Changed = 1 Then
					k = 0
					' Text longer than 32 characters is cut off so it cannot run into the next
					' slot.
					Dim Para As String = VB.Left(Device.PatientPara(j).Value, 32)
					For ii As Long = 0 To Len(Para) - 1
						If ii = 0 Then
							m = AscW(VB.Left(Para, 1))
							' Each character code is split into low then high byte, e.g. 'A' (65)
							' gives 65, 0 and the euro sign (8364) gives 172, 32.
							ParaSend(ArrayZeiger + k) = m Mod 256
							ParaSend(ArrayZeiger + k + 1) = m \ 256
						Else
							m = AscW(VB.Mid(Para, ii + 1, 1))
							ParaSend(ArrayZeiger + k) = m Mod 256
							ParaSend(ArrayZeiger + k + 1) = m \ 256
						End If
						k = k + 2
					Next ii

					' Pads the rest of the slot with zero pairs; e.g. "Max" fills 6 bytes and this
					' loop adds 29 pairs, 64 bytes in all. Empty text gives 64 zero bytes.
					For ii As Long = Len(Para) To 31
						ParaSend(ArrayZeiger + k) = 0
						ParaSend(ArrayZeiger + k + 1) = 0
						k = k + 2
					Next ii
				End If

				' Advances even when nothing was written, keeping later slots at fixed offsets.
				ArrayZeiger = ArrayZeiger + 32 * 2
			Next i

			' Second block starts at 192, right after the first three slots; loop index 5 to 7
			' maps to parameters 3 to 5 (j = i - 2).
			ArrayZeiger = 16 * 12
			For i As Long = 5 To 7
				Select Case i
					Case 5
						j = 3   'Parameterno für PatientPara
					Case 6
						j = 4   'Parameterno für PatientPara
					Case 7
						j = 5   'Parameterno für PatientPara
				End Select

				If Device.PatientPara(j).Changed = 1 Then
					k = 0
					' Index 7 (parameter 5) is a short slot of 16 characters, 32 bytes; the other
					' two keep 32 characters. The three slots sit at 192, 256 and 320, ending at
					' 352.
					Dim Para As String = VB.Left(Device.PatientPara(j).Value, If(i <> 7, 32, 16))
					For ii As Long = 0 To Len(Para) - 1
						If ii = 0 Then
							m = AscW(VB.Left(Para, 1))
							ParaSend(ArrayZeiger + k) = m Mod 256
							ParaSend(ArrayZeiger + k + 1) = m \ 256
						Else
							m = AscW(VB.Mid(Para, ii + 1, 1))
							ParaSend(ArrayZeiger + k) = m Mod 256
							ParaSend(ArrayZeiger + k + 1) = m \ 256
						End If
						k = k + 2
					Next ii

					If i <> 7 Then
						For ii As Long = Len(Para) To 31
							ParaSend(ArrayZeiger + k) = 0
							ParaSend(ArrayZeiger + k + 1) = 0
							k = k + 2
						Next ii
					Else
						For ii As Long = Len(Para) To 15
							ParaSend(ArrayZeiger + k) = 0
							ParaSend(ArrayZeiger + k + 1) = 0
							k = k + 2
						Next ii
					End If

				End If
				If i <> 7 Then
					ArrayZeiger = ArrayZeiger + 32 * 2
				Else
					ArrayZeiger = ArrayZeiger + 16 * 2
				End If
			Next i

			'Geschlecht 1 Byte 352
			ArrayZeiger = 11 * 32
			j = 6   'Parameterno für PatientPara

			If Device.PatientPara(j).Changed = 1 Then
				' Gender is one byte at 352; a value outside Min..Max is replaced by the
				' parameter's Def instead of being sent.
				If Device.PatientPara(j).Value >= Device.PatientPara(j).Min And Device.PatientPara(j).Value <= Device.PatientPara(j).Max Then
					ParaSend(ArrayZeiger) = CByte(CLng(Device.PatientPara(j).Value))
				Else
					ParaSend(ArrayZeiger) = CByte(Device.PatientPara(j).Def)
				End If
			End If

			'Größe 4 Byte 353 - 356
			ArrayZeiger = 353
			j = 7   'Parameterno für PatientPara

			If Device.PatientPara(j).Changed = 1 Then
				If Device.PatientPara(j).Value <> 0 Then
					' Height is 4 bytes little-endian at 353 to 356, e.g. 70000 gives 112, 17, 1,
					' 0 and 180 gives 180, 0, 0, 0.
					LoByte = Device.PatientPara(j).Value And &HFF
					HiByte = (Device.PatientPara(j).Value \ 256) And &HFF
					HighByte = Device.PatientPara(j).Value \ 65536
					ParaSend(ArrayZeiger) = LoByte
					ParaSend(ArrayZeiger + 1) = HiByte
					ParaSend(ArrayZeiger + 2) = HighByte Mod 256
					ParaSend(ArrayZeiger + 3) = HighByte \ 256
				Else
					ParaSend(ArrayZeiger) = 0
					ParaSend(ArrayZeiger + 1) = 0
					ParaSend(ArrayZeiger + 2) = 0
					ParaSend(ArrayZeiger + 3) = 0
				End If
			End If

			'Gewicht 2 Byte 357, 358
			ArrayZeiger = 357
			j = 8   'Parameterno für PatientPara

			If Device.PatientPara(j).Changed = 1 Then
				If Device.PatientPara(j).Value = 0 Then
					ParaSend(ArrayZeiger) = 0
					ParaSend(ArrayZeiger + 1) = 0
				Else
					' Weight, 2 bytes at 357 and 358, low byte first: 85 gives 85, 0.
					m = Device.PatientPara(j).Value
					ParaSend(ArrayZeiger) = m Mod 256
					ParaSend(ArrayZeiger + 1) = m \ 256
				End If
			End If

			'Alter 1 Byte 359
			ArrayZeiger = 359
			j = 9   'Parameterno für PatientPara

			If Device.PatientPara(j).Changed = 1 Then
				If Device.PatientPara(j).Value = 0 Then
					ParaSend(ArrayZeiger) = 0
				Else
					' Age is one byte at 359; a value outside 0..255 makes CByte throw, which
					' jumps to the Catch and leaves every later field unwritten.
					ParaSend(ArrayZeiger) = CByte(Device.PatientPara(j).Value)
				End If
			End If

			'HF minimum 2 Byte 360, 361
			ArrayZeiger = 360
			j = 10 'Parameterno für PatientPara

			If Device.PatientPara(j).Changed = 1 Then
				If Device.PatientPara(j).Value = 0 Then
					ParaSend(ArrayZeiger) = 0
					ParaSend(ArrayZeiger + 1) = 0
				Else
					' Heart rate minimum at 360 and 361, and below it the maximum at 362 and 363,
					' both low byte first, e.g. 300 gives 44, 1.
					m = Device.PatientPara(j).Value
					ParaSend(ArrayZeiger) = m Mod 256
					ParaSend(ArrayZeiger + 1) = m \ 256
				End If
			End If

			'HF maximum 2 Byte 362, 363
			ArrayZeiger = 362
			j = 11 'Parameterno für PatientPara

			If Device.PatientPara(j).Changed = 1 Then
				If Device.PatientPara(j).Value = 0 Then
					ParaSend(ArrayZeiger) = 0
					ParaSend(ArrayZeiger + 1) = 0
				Else
					m = Device.PatientPara(j).Value
					ParaSend(ArrayZeiger) = m Mod 256
					ParaSend(ArrayZeiger + 1) = m \ 256
				End If
			End If

			'Zusatzname1
			ArrayZeiger = 364
			' Parameter 12 occupies 364 to 427, 32 characters, with the same truncation and
			' padding as the first block.
			j = 12   'Parameterno für PatientPara

			If Device.PatientPara(j).Changed = 1 Then
				k = 0
				Dim Para As String = VB.Left(Device.PatientPara(j).Value, 32)
				For ii As Long = 0 To Len(Para) - 1
					If ii = 0 Then
						m = AscW(VB.Left(Para, 1))
						ParaSend(ArrayZeiger + k) = m Mod 256
						ParaSend(ArrayZeiger + k + 1) = m \ 256
					Else
						m = AscW(VB.Mid(Para, ii + 1, 1))
						ParaSend(ArrayZeiger + k) = m Mod 256
						ParaSend(ArrayZeiger + k + 1) = m \ 256
					End If
					k = k + 2
				Next ii

				For ii As Long = Len(Para) To 31
					ParaSend(ArrayZeiger + k) = 0
					ParaSend(ArrayZeiger + k + 1) = 0
					k = k + 2
				Next ii
			End If

			'Zusatzname2, Kostenstelle
			ArrayZeiger = 13 * 32 + 12
			' Start 428 (13*32+12) follows parameter 12 directly; parameters 13 and 14 take 428 to
			' 491 and 492 to 555.
			For i As Long = 13 To 14
				Select Case i
					Case 13
						j = 13   'Parameterno für PatientPara
					Case 14
						j = 14   'Parameterno für PatientPara
				End Select

				If Device.PatientPara(j).Changed = 1 Then
					k = 0
					Dim Para As String = VB.Left(Device.PatientPara(j).Value, 32)
					For ii As Long = 0 To Len(Para) - 1
						If ii = 0 Then
							m = AscW(VB.Left(Para, 1))
							ParaSend(ArrayZeiger + k) = m Mod 256
							ParaSend(ArrayZeiger + k + 1) = m \ 256
						Else
							m = AscW(VB.Mid(Para, ii + 1, 1))
							ParaSend(ArrayZeiger + k) = m Mod 256
							ParaSend(ArrayZeiger + k + 1) = m \ 256
						End If
						k = k + 2
					Next ii

					For ii As Long = Len(Para) To 31
						ParaSend(ArrayZeiger + k) = 0
						ParaSend(ArrayZeiger + k + 1) = 0
						k = k + 2
					Next ii
				End If

				ArrayZeiger = ArrayZeiger + 32 * 2
			Next i

			'Modus
			ArrayZeiger = 556
			k = 0
			j = 15   'Parameterno für PatientPara

			If Device.PatientPara(j).Changed = 1 Then
				' Parameter 15 at 556 is not cut to a length; the padding loop fills up to 1024
				' characters, 2048 bytes, ending at 2604.
				Dim Para As String = Device.PatientPara(j).Value
				For ii As Long = 0 To Len(Para) - 1
					If ii = 0 Then
						m = AscW(VB.Left(Para, 1))
						ParaSend(ArrayZeiger + k) = m Mod 256
						ParaSend(ArrayZeiger + k + 1) = m \ 256
					Else
						m = AscW(VB.Mid(Para, ii + 1, 1))
						ParaSend(ArrayZeiger + k) = m Mod 256
						ParaSend(ArrayZeiger + k + 1) = m \ 256
					End If
					k = k + 2
				Next ii

				For ii As Long = Len(Para) To 1023
					ParaSend(ArrayZeiger + k) = 0
					ParaSend(ArrayZeiger + k + 1) = 0
					k = k + 2
				Next ii

			End If

		Catch ex As Exception
			' Errors are reported only when Debugvar is set; otherwise they are swallowed and the
			' function returns Nothing, with ParaSend holding whatever was written before the
			' failure.
			If Debugvar Then
				ErrorMessage("WritePatientSend, " & ex.ToString, "AutoTREND.vb")
			End If
		End Try

	End Function
#End Region
#Region "Accept Patient Data Button Clicked"
	Public Overrides Function AcceptPatientDataClicked() As Object
		Try
			' Sending is attempted only when the current device is online.
			If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.OnlineState = ObdeRa.devicedef.OnlineState.ONLINE Then
                ' While realtime requests run, the send is refused with a message and nothing is
                ' sent.
                If devicelog.DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning = True Then
                    MsgBox(PRFrmMain.DataLng(23), MsgBoxStyle.OkOnly, ProgName)
                    Exit Function
                End If
                SendPatientData()
            Else
				' Offline: the user is asked, and Yes starts the device search through the main
				' form's menu handler, passing Nothing for sender and arguments.
				If MsgBox(PRFrmMain.IniLng(7) + vbCrLf + PRFrmMain.IniLng(25), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
					PRFrmMain.MnuASearch_Click(Nothing, Nothing)
				End If
			End If

		Catch ex As Exception
            ' Exceptions from the state checks, the message boxes or SendPatientData are logged,
            ' not rethrown.
            log.Error("error in Method AcceptPatientDataClicked", ex)
		End Try
    End Function
#End Region

End Class
