' Converts between the device's binary layouts and the shared parameter arrays for this device
' class. WritePatientData either decodes a raw patient block into each PatientPara entry's Saved
' value, or copies every Saved value into Value. GetBlockNumber builds fixed request byte
' sequences for two command codes. IniParaSend fills a 190-byte ParaSend buffer with default
' bytes, and WriteParaSend overwrites only the slots whose DevicePara entries are flagged as
' changed. Every method catches its own exceptions and reports them only when
' Deklarationen.Debugvar is True, so failures are otherwise silent.
Option Strict Off
Option Explicit On
Imports ObdeRa.devicelog

Partial Public Class PointCPAP
	Inherits MonoLevel

#Region "Common"
	Public Overrides Sub WritePatientData(ByVal ChangeSavedValues As Boolean, ByVal PatientRawData() As Byte)
		Try
			Dim DatenArray() As Byte
			Dim TempBN As Long
			Dim cnt, adr As Long
			Dim l1bit, l2bit, l3bit As Long
			' When False, the raw block is decoded into Saved and nothing is copied into Value.
			' When True, PatientRawData is ignored.
			If ChangeSavedValues = False Then
				' Only string entries are reset, because their fields are built up by appending
				' characters. Numeric entries are simply overwritten below.
				For cnt = 0 To UBound(PatientPara) 'Löschen der gespeicherten Patientendaten
					If PatientPara(cnt).DataTyp = DataTypes.Str Then PatientPara(cnt).Saved = ""
				Next
				DatenArray = PatientRawData
				adr = 0
				' Each text field is a run of 16-bit little-endian code units. Example: bytes 65,0
				' give 65 + 0*256 = 65, which is "A".
				For cnt = 0 To 31 'Seriennummer
					TempBN = DatenArray(adr) + (DatenArray(adr + 1) * 256)
					' Zero units are skipped rather than treated as terminators. Non-zero units
					' that follow a zero are still appended.
					If TempBN <> 0 Then PatientPara(PatNames.PatID).Saved = PatientPara(PatNames.PatID).Saved & ChrW(TempBN)
					adr = adr + 2
				Next
				' RTrim removes the trailing spaces the device uses as padding.
				PatientPara(PatNames.PatID).Saved = RTrim(PatientPara(PatNames.PatID).Saved)
				' The first five text fields start at multiples of 64 (&H40): 0, 64, 128, 192 and
				' 256. Each holds 32 units, which is exactly 64 bytes.
				adr = (1 * &H40)
				For cnt = 0 To 31 'Name
					TempBN = DatenArray(adr) + (DatenArray(adr + 1) * 256)
					If TempBN <> 0 Then PatientPara(PatNames.LName).Saved = PatientPara(PatNames.LName).Saved & ChrW(TempBN)
					adr = adr + 2
				Next
				PatientPara(PatNames.LName).Saved = RTrim(PatientPara(PatNames.LName).Saved)
				adr = (2 * &H40)
				For cnt = 0 To 31 'Vorname
					TempBN = DatenArray(adr) + (DatenArray(adr + 1) * 256)
					If TempBN <> 0 Then PatientPara(PatNames.FName).Saved = PatientPara(PatNames.FName).Saved & ChrW(TempBN)
					adr = adr + 2
				Next
				PatientPara(PatNames.FName).Saved = RTrim(PatientPara(PatNames.FName).Saved)
				adr = (3 * &H40)
				For cnt = 0 To 31 'Geburtsdatum
					TempBN = DatenArray(adr) + (DatenArray(adr + 1) * 256)
					If TempBN <> 0 Then PatientPara(PatNames.Street).Saved = PatientPara(PatNames.Street).Saved & ChrW(TempBN)
					adr = adr + 2
				Next
				PatientPara(PatNames.Street).Saved = RTrim(PatientPara(PatNames.Street).Saved)
				adr = (4 * &H40)
				For cnt = 0 To 31 'Kommentar
					TempBN = DatenArray(adr) + (DatenArray(adr + 1) * 256)
					If TempBN <> 0 Then PatientPara(PatNames.City).Saved = PatientPara(PatNames.City).Saved & ChrW(TempBN)
					adr = adr + 2
				Next
				PatientPara(PatNames.City).Saved = RTrim(PatientPara(PatNames.City).Saved)
				adr = (5 * &H40)
				' This field holds only 16 units (32 bytes), so it ends at byte 352, where the
				' single-value fields begin.
				For cnt = 0 To 15 'Path
					TempBN = DatenArray(adr) + (DatenArray(adr + 1) * 256)
					If TempBN <> 0 Then PatientPara(PatNames.ZipCode).Saved = PatientPara(PatNames.ZipCode).Saved & ChrW(TempBN)
					adr = adr + 2
				Next
				PatientPara(PatNames.ZipCode).Saved = RTrim(PatientPara(PatNames.ZipCode).Saved)
				adr = 352 'Hcp User
				PatientPara(PatNames.Sex).Saved = CLng(DatenArray(adr))
				' Four bytes are combined: byte 353 as the lowest byte, byte 354 as the middle
				' byte, and 355-356 as a 16-bit high part. Example: 5, 6, 232, 7 gives l3 = 232 +
				' 7*256 = 2024, so the result is 2024*65536 + 6*256 + 5.
				adr = 353 'Date of last Access
				l1bit = DatenArray(adr)
				l2bit = DatenArray(adr + 1)
				l3bit = DatenArray(adr + 2) + (DatenArray(adr + 3) * 256)
				If l1bit = 0 And l2bit = 0 And l3bit = 0 Then
					PatientPara(PatNames.DOB).Saved = 0
				Else
					PatientPara(PatNames.DOB).Saved = l3bit * 65536 + l2bit * 256 + l1bit
				End If
				adr = 357 'Time of last Access
				' 16-bit little-endian value from bytes 357-358. Bytes 360-361 and 362-363 below
				' are read the same way.
				PatientPara(PatNames.Weight).Saved = DatenArray(adr) + (DatenArray(adr + 1) * 256)
				adr = 359 'Language
				PatientPara(PatNames.Height).Saved = DatenArray(adr)
				adr = 360 'Device Type
				TempBN = DatenArray(adr) + (DatenArray(adr + 1) * 256)
				PatientPara(PatNames.PMax).Saved = TempBN
				adr = 362 'Version
				TempBN = DatenArray(adr) + (DatenArray(adr + 1) * 256)
				PatientPara(PatNames.PMin).Saved = TempBN
				adr = 364 'Name Backup
				' The three fields at 364, 428 and 492 each hold 32 units (64 bytes), laid end to
				' end.
				For cnt = 0 To 31
					TempBN = DatenArray(adr) + (DatenArray(adr + 1) * 256)
					If TempBN <> 0 Then PatientPara(PatNames.Phone).Saved = PatientPara(PatNames.Phone).Saved & ChrW(TempBN)
					adr = adr + 2
				Next
				PatientPara(PatNames.Phone).Saved = RTrim(PatientPara(PatNames.Phone).Saved)
				adr = 428 'First Name Backup
				For cnt = 0 To 31
					TempBN = DatenArray(adr) + (DatenArray(adr + 1) * 256)
					If TempBN <> 0 Then PatientPara(PatNames.Insurance).Saved = PatientPara(PatNames.Insurance).Saved & ChrW(TempBN)
					adr = adr + 2
				Next
				PatientPara(PatNames.Insurance).Saved = RTrim(PatientPara(PatNames.Insurance).Saved)
				adr = 492 'Birthdate Backup
				For cnt = 0 To 31
					TempBN = DatenArray(adr) + (DatenArray(adr + 1) * 256)
					If TempBN <> 0 Then PatientPara(PatNames.PCP).Saved = PatientPara(PatNames.PCP).Saved & ChrW(TempBN)
					adr = adr + 2
				Next
				PatientPara(PatNames.PCP).Saved = RTrim(PatientPara(PatNames.PCP).Saved)
				adr = 556 'Therapeut ASCII
				' 1024 units (2048 bytes) starting at 556, so the raw array must hold at least
				' 2604 bytes. A shorter array raises an index error partway through, leaving the
				' earlier fields decoded and the rest empty.
				For cnt = 0 To 1023
					TempBN = DatenArray(adr) + (DatenArray(adr + 1) * 256)
					If TempBN <> 0 Then PatientPara(PatNames.Note).Saved = PatientPara(PatNames.Note).Saved & ChrW(TempBN)
					adr = adr + 2
				Next
				PatientPara(PatNames.Note).Saved = RTrim(PatientPara(PatNames.Note).Saved)
			Else
				' Applies the previously decoded values to the working values of every entry.
				For cnt = 0 To UBound(PatientPara) 'Überschreiben der Patientendaten
					PatientPara(cnt).Value = PatientPara(cnt).Saved
				Next
			End If
		Catch ex As Exception
			If Deklarationen.Debugvar = True Then Deklarationen.ErrorMessage("WritePatientData, " & ex.ToString, "AutoTREND.vb")
		End Try
	End Sub

	'Den HP-Sequenz-Block liefern, um den Nicht-acknowldge zu machen
	Public Overrides Function GetBlockNumber(ByVal CMD As Integer) As Byte()
		Dim i As Integer
		Dim Result() As Byte
		Try
			' For command &H10 a 4-byte sequence is returned. Only its last byte varies: &HC when
			' no device is known or its software version is below 1.77, otherwise &HD.
			If CMD = &H10 Then
				ReDim Result(3)
				Result(0) = &H3D
				Result(1) = &H34
				Result(2) = &H40
				If DeviceModel.getInstance().CurrentDevice IsNot Nothing Then
					If DeviceModel.getInstance().CurrentDevice.SoftwareVersion < Convert.ToSingle(1.77) Then
						Result(3) = &HC
					Else
						Result(3) = &HD
					End If
				Else
					Result(3) = &HC
				End If
				GetBlockNumber = Result
			End If
			' For command &H80, 41 bytes of &H40 are returned, with byte 5 set to &H2C. Any other
			' command leaves the function result as Nothing.
			If CMD = &H80 Then
				ReDim Result(40)
				For i = 0 To 40
					Result(i) = &H40
				Next
				Result(5) = &H2C
				GetBlockNumber = Result
			End If
		Catch ex As Exception
			If Deklarationen.Debugvar = True Then Deklarationen.ErrorMessage("GetBlockNumber, " & ex.ToString, "AutoTREND.vb")
		End Try
	End Function
#End Region

#Region "Parametrierung"

	Public Overloads Function IniParaSend()
		Try
			Dim cnt, EndByte1 As Long
			' ParaSend is sized to indices 0..189 (190 bytes). Every byte defaults to &HFF, so a
			' slot WriteParaSend does not touch keeps that value.
			EndByte1 = 189
			ReDim Deklarationen.ParaSend(EndByte1)
			For cnt = 0 To 44
				Deklarationen.ParaSend(cnt) = &HFF
			Next cnt
			' Inside 45..80, indices divisible by 4 (48, 52, ..., 80) get &H7F instead of &HFF.
			For cnt = 45 To 80
				If cnt Mod 4 = 0 Then Deklarationen.ParaSend(cnt) = &H7F Else Deklarationen.ParaSend(cnt) = &HFF
			Next cnt
			For cnt = 81 To 144
				Deklarationen.ParaSend(cnt) = &HFF
			Next cnt
			' The same pattern gives &H7F at 148, 152 and 156.
			For cnt = 145 To 156
				If cnt Mod 4 = 0 Then Deklarationen.ParaSend(cnt) = &H7F Else Deklarationen.ParaSend(cnt) = &HFF
			Next cnt
			For cnt = 157 To EndByte1
				Deklarationen.ParaSend(cnt) = &HFF
			Next cnt
		Catch ex As Exception
			If Deklarationen.Debugvar = True Then Deklarationen.ErrorMessage("IniParaSend, " & ex.ToString, "AutoTREND.vb")
		End Try
	End Function

	Public Overrides Function WriteParaSend()
		Try
			Dim cnt, pos As Long
			Dim Bereich As String
			Dim chg As Boolean
			chg = False
			' The mode and both CPAP pressures are written together if any one of the three
			' changed, so the block at bytes 9 and 25-28 always stays consistent.
			For cnt = 0 To UBound(DevicePara) 'Check ob etwas geändert wurde
				Select Case cnt
					Case Deklarationen.ParaNames.SoftPressCPAP, _
					Deklarationen.ParaNames.Mode, _
					Deklarationen.ParaNames.PressCPAP 'Wenn Druck bei CPAP / spontan ATS geändert, tuen wir alle Druckparameter
						If DevicePara(cnt).Changed = 1 Then chg = True
					Case Else
				End Select
			Next
			If chg = True Then
				ParaSend(9) = DevicePara(Deklarationen.ParaNames.Mode).Value
				' 16-bit values are split low byte first. Example: 1000 gives 1000 Mod 256 = 232
				' and 1000 \ 256 = 3.
				ParaSend(25) = DevicePara(Deklarationen.ParaNames.PressCPAP).Value Mod 256
				ParaSend(26) = DevicePara(Deklarationen.ParaNames.PressCPAP).Value \ 256
				ParaSend(27) = DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Value Mod 256
				ParaSend(28) = DevicePara(Deklarationen.ParaNames.SoftPressCPAP).Value \ 256
			End If
			' Single-byte slots are written only for changed entries. ParaSend must already hold
			' at least 187 bytes, since the highest index written is 186.
			If DevicePara(Deklarationen.ParaNames.Language).Changed = 1 Then ParaSend(8) = DevicePara(Deklarationen.ParaNames.Language).Value
			If DevicePara(Deklarationen.ParaNames.AutoState).Changed = 1 Then ParaSend(10) = DevicePara(Deklarationen.ParaNames.AutoState).Value
			If DevicePara(Deklarationen.ParaNames.MaskTestTime).Changed = 1 Then ParaSend(11) = DevicePara(Deklarationen.ParaNames.MaskTestTime).Value
			If DevicePara(Deklarationen.ParaNames.SoftStartTime).Changed = 1 Then ParaSend(12) = DevicePara(Deklarationen.ParaNames.SoftStartTime).Value
			If DevicePara(Deklarationen.ParaNames.HeatingStep).Changed = 1 Then ParaSend(13) = DevicePara(Deklarationen.ParaNames.HeatingStep).Value
			If DevicePara(Deklarationen.ParaNames.LCD).Changed = 1 Then ParaSend(14) = DevicePara(Deklarationen.ParaNames.LCD).Value
			If DevicePara(Deklarationen.ParaNames.AutoTime).Changed = 1 Then ParaSend(21) = DevicePara(Deklarationen.ParaNames.AutoTime).Value
			If DevicePara(Deklarationen.ParaNames.MaskAlarmTime).Changed = 1 Then ParaSend(22) = DevicePara(Deklarationen.ParaNames.MaskAlarmTime).Value
			If DevicePara(Deklarationen.ParaNames.PressStep).Changed = 1 Then ParaSend(24) = DevicePara(Deklarationen.ParaNames.PressStep).Value
			' Code and state share bytes 37-38. When PinState is 0, 64 is added to the high byte.
			' Example: code 1234 with state 0 gives 210 and 4 + 64 = 68.
			If DevicePara(Deklarationen.ParaNames.PinCode).Changed = 1 Or DevicePara(Deklarationen.ParaNames.PinState).Changed = 1 Then
				ParaSend(37) = DevicePara(Deklarationen.ParaNames.PinCode).Value Mod 256
				ParaSend(38) = DevicePara(Deklarationen.ParaNames.PinCode).Value \ 256
				ParaSend(38) = ParaSend(38) + ((1 - DevicePara(Deklarationen.ParaNames.PinState).Value) * 64)
			End If
			If DevicePara(Deklarationen.ParaNames.AutoPress).Changed = 1 Then
				ParaSend(41) = DevicePara(Deklarationen.ParaNames.AutoPress).Value Mod 256
				ParaSend(42) = DevicePara(Deklarationen.ParaNames.AutoPress).Value \ 256
			End If
			If DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Changed = 1 Or DevicePara(Deklarationen.ParaNames.MaskAlarmState).Changed = 1 Then
				' A state of 0 writes zero pressure, whatever MaskAlarmPress holds.
				If DevicePara(Deklarationen.ParaNames.MaskAlarmState).Value = 0 Then
					ParaSend(43) = 0
					ParaSend(44) = 0
				Else
					ParaSend(43) = DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Value Mod 256
					ParaSend(44) = DevicePara(Deklarationen.ParaNames.MaskAlarmPress).Value \ 256
				End If
			End If
			If DevicePara(Deklarationen.ParaNames.IntroText).Changed = 1 Then 'Intro-Text DC1 schreiben
				' InStr is 1-based and returns 0 when no line break exists, which is why pos - 1
				' keeps the text before the break.
				pos = InStr(DevicePara(Deklarationen.ParaNames.IntroText).Value, vbCrLf)
				If pos = 0 Then
					Bereich = DevicePara(Deklarationen.ParaNames.IntroText).Value
				Else
					Bereich = Left(DevicePara(Deklarationen.ParaNames.IntroText).Value, pos - 1)
					' Only the first occurrence is removed; the 2 skips the length of the searched
					' text.
					Bereich = Bereich & Mid(DevicePara(Deklarationen.ParaNames.IntroText).Value, pos + 2)
				End If
				' The text fills 32 bytes (81..112). Longer text is cut off, and shorter text is
				' padded with 0. Example: "Hallo" writes 72, 97, 108, 108, 111 followed by 27
				' zeros.
				For cnt = 81 To 112
					If Len(Bereich) > 0 Then
						ParaSend(cnt) = Asc(Left(Bereich, 1))
						' Asc gives the system ANSI code. The umlauts and ß are remapped to the
						' byte values the device expects, and all other codes pass through
						' unchanged.
						Select Case ParaSend(cnt)
							Case 228 'Umlaute 
								ParaSend(cnt) = 132 'ä
							Case 196
								ParaSend(cnt) = 142 'Ä
							Case 252
								ParaSend(cnt) = 129 'ü
							Case 220
								ParaSend(cnt) = 154 'Ü
							Case 246
								ParaSend(cnt) = 148 'ö
							Case 214
								ParaSend(cnt) = 153 'Ö
							Case 223
								ParaSend(cnt) = 224 'ß
						End Select
						Bereich = Mid(Bereich, 2)
					Else
						ParaSend(cnt) = 0
					End If
				Next
			End If
			' When the language entry changed, the 4-byte group at 153..156 is set to fixed bytes
			' rather than to the entry's value.
			If DevicePara(Deklarationen.ParaNames.ExistingLanguage).Changed = 1 Then
				ParaSend(153) = &H2
				ParaSend(154) = &H0
				ParaSend(155) = &H0
				ParaSend(156) = &H0
			End If
			' These two calls run on every pass, regardless of any Changed flag, and receive the
			' whole buffer.
			saveRCIParameter(Deklarationen.ParaNames.MenuType, ParaSend)
			saveRCIParameter(Deklarationen.ParaNames.MenuTypeChangeBlocked, ParaSend)
			If DevicePara(Deklarationen.ParaNames.FlexLevel).Changed = 1 Then ParaSend(158) = DevicePara(Deklarationen.ParaNames.FlexLevel).Value
			' Same low-byte/high-byte split as the other pressures, here into bytes 163-164.
			If DevicePara(Deklarationen.ParaNames.AutoPress2).Changed = 1 Then
				ParaSend(163) = DevicePara(Deklarationen.ParaNames.AutoPress2).Value Mod 256
				ParaSend(164) = DevicePara(Deklarationen.ParaNames.AutoPress2).Value \ 256
			End If
			If DevicePara(Deklarationen.ParaNames.PressureUnit).Changed = 1 Then ParaSend(186) = DevicePara(Deklarationen.ParaNames.PressureUnit).Value
		Catch ex As Exception
			If Deklarationen.Debugvar = True Then Deklarationen.ErrorMessage("WriteParaSend, " & ex.ToString, "AutoTREND.vb")
		End Try
	End Function
#End Region


End Class
