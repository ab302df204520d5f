' Builds the patient record in the byte buffer ParaSend and handles the user's request to accept
' patient data. WritePatientSend trims the text parameters in PatientPara, then writes each one
' whose Changed flag is 1 to a fixed byte offset. Text is stored as two bytes per character, low
' byte first, and zero-padded to a fixed slot; numbers are stored as one, two or four bytes, least
' significant first. Parameters not flagged as changed leave their bytes in ParaSend as they were.
' AcceptPatientDataClicked calls SendPatientData only when the current device is online and no
' realtime request is running; otherwise it informs the user or offers a device search.
#Region "Imports"

Imports log4net

Imports ObdeRa.devicelog

#End Region

Partial Public Class MELODY2
	Inherits BiLevel
	
	#Region "Fields"
	
	
	#End Region
	
	#Region "Public Properties"
	
	
	#End Region
	
	#Region "public methods"
	
	
	#Region "Write Patient Data"
	Public Overrides Function WritePatientSend()
		Dim Pointer As Int64
		Dim wert As Int64
		Dim Offset As Int64
		Dim st1 As String
		Dim i As Int64
		Dim High1 As Integer
		Dim High2 As Integer
		Dim HiLo2 As Integer
		Dim Wert2 As Long
		Try
			' Trailing blanks are removed first, so the character counts used below cover only the
			' visible text and zero padding starts right after it.
			PatientPara(PatientNames.ID).Value = RTrim(PatientPara(PatientNames.ID).Value)
			PatientPara(PatientNames.LastName).Value = RTrim(PatientPara(PatientNames.LastName).Value)
			PatientPara(PatientNames.FirstName).Value = RTrim(PatientPara(PatientNames.FirstName).Value)
			PatientPara(PatientNames.Street).Value = RTrim(PatientPara(PatientNames.Street).Value)
			PatientPara(PatientNames.City).Value = RTrim(PatientPara(PatientNames.City).Value)
			PatientPara(PatientNames.Zip).Value = RTrim(PatientPara(PatientNames.Zip).Value)
			PatientPara(PatientNames.Phone).Value = RTrim(PatientPara(PatientNames.Phone).Value)
			PatientPara(PatientNames.Insurance).Value = RTrim(PatientPara(PatientNames.Insurance).Value)
			
			PatientPara(PatientNames.Physician).Value = RTrim(PatientPara(PatientNames.Physician).Value)
			PatientPara(PatientNames.Comment).Value = RTrim(PatientPara(PatientNames.Comment).Value)
			
			' Parameters 0 to 2 take three 64-byte slots at offsets 0, 64 and 128, each holding up
			' to 32 characters.
			Offset = 0
			
			'___________________________________________
			'Sonsor, Caps
			For Pointer = 0 To 2
				' i must be set again on every pass because the character loop below reuses i as
				' its counter, leaving it at the last character position.
				Select Case Pointer
					Case 0
						i = 0
					Case 1
						i = 1
					Case 2
						i = 2
				End Select
				If PatientPara(i).Changed = 1 Then
					wert = 0
					st1 = PatientPara(i).Value
					' Each character code is split into low byte then high byte, so "A" (65) gives
					' 65, 0. Characters beyond 32 are dropped. Both branches read the same
					' position, i+1 in Mid's one-based counting.
					For i = 0 To Math.Min(Len(st1), 32) - 1
						If i = 0 Then
							Wert2 = AscW(Left(st1, 1))
							ParaSend(Offset + wert) = CByte(Wert2 Mod 256)
							ParaSend(Offset + wert + 1) = CByte(Wert2 \ 256)
						Else
							Wert2 = AscW(Mid(st1, i + 1, 1))
							ParaSend(Offset + wert) = CByte(Wert2 Mod 256)
							ParaSend(Offset + wert + 1) = CByte(Wert2 \ 256)
						End If
						wert = wert + 2
					Next 
					' Fills the rest of the slot with zero bytes. For a 2-character value it
					' writes 30 pairs (60 bytes), so the slot ends at 64. With 32 or more
					' characters the loop does not run.
					For i = Len(st1) To 31
						'load zeros !
						ParaSend(Offset + wert) = 0
						ParaSend(Offset + wert + 1) = 0
						wert = wert + 2
					Next 
				End If
				' Offset advances even when the parameter is unchanged, which keeps every later
				' slot at its fixed position.
				Offset = Offset + 64
			Next 
			
			'___________________________________________
			'Analog
			Offset = 192 'Offset analog Channel
			' Pointer values 5 to 7 map to parameters 3 to 5. Parameters 3 and 4 get 64-byte slots
			' at 192 and 256, and parameter 5 gets a 16-character, 32-byte slot at 320, so the
			' block ends at 352.
			For Pointer = 5 To 7
				Select Case Pointer
					Case 5
						i = 3
					Case 6
						i = 4
					Case 7
						i = 5
				End Select
				If PatientPara(i).Changed = 1 Then
					wert = 0
					st1 = PatientPara(i).Value
					For i = 0 To Math.Min(Len(st1), If(Pointer <> 7, 32, 16)) - 1
						If i = 0 Then
							Wert2 = AscW(Left(st1, 1))
							ParaSend(Offset + wert) = CByte(Wert2 Mod 256)
							ParaSend(Offset + wert + 1) = CByte(Wert2 \ 256)
						Else
							Wert2 = AscW(Mid(st1, i + 1, 1))
							ParaSend(Offset + wert) = CByte(Wert2 Mod 256)
							ParaSend(Offset + wert + 1) = CByte(Wert2 \ 256)
						End If
						wert = wert + 2
					Next 
					If Pointer <> 7 Then
						For i = Len(st1) To 31
							'load zeros !
							ParaSend(Offset + wert) = 0
							ParaSend(Offset + wert + 1) = 0
							wert = wert + 2
						Next 
					Else
						For i = Len(st1) To 15
							'load zeros !
							ParaSend(Offset + wert) = 0
							ParaSend(Offset + wert + 1) = 0
							wert = wert + 2
						Next 
					End If
				End If
				If Pointer <> 7 Then
					Offset = Offset + 64 'Analog Channel
				Else
					Offset = Offset + 32 'Analog Channel
				End If
			Next 
			'_______________________________________________
			'Patient Kg, 'Pacer Frequency
			Offset = 352
			i = 6 'Patients
			If PatientPara(i).Changed = 1 Then
				' A value inside Min..Max is written as one byte; otherwise the default Def is
				' written. CByte raises an overflow for anything above 255, and the Catch passes
				' that on.
				If (PatientPara(i).Value >= PatientPara(i).Min) And (PatientPara(i).Value <= PatientPara(i).Max) Then
					ParaSend(Offset) = CByte(CLng(PatientPara(i).Value))
				Else
					ParaSend(Offset) = PatientPara(i).Def
				End If
			End If
			
			Offset = 353
			i = 7 'Pacer Frequency
			If PatientPara(i).Changed = 1 Then
				If PatientPara(i).Value <> 0 Then
					' The value goes out as four bytes, least significant first. For example,
					' 70000 gives 112, 17, 1, 0, since 1*65536 + 17*256 + 112 = 70000.
					High2 = PatientPara(i).Value And &HFF
					HiLo2 = (PatientPara(i).Value \ 256) And &HFF
					High1 = PatientPara(i).Value \ 65536
					ParaSend(Offset) = CByte(High2)
					ParaSend(Offset + 1) = CByte(HiLo2)
					ParaSend(Offset + 2) = CByte(High1 Mod 256)
					ParaSend(Offset + 3) = CByte(High1 \ 256)
				Else
					ParaSend(Offset) = 0
					ParaSend(Offset + 1) = 0
					ParaSend(Offset + 2) = 0
					ParaSend(Offset + 3) = 0
				End If
			End If
			'______________________________________________
			'Patient Sex
			Offset = 357
			i = 8
			If PatientPara(i).Changed = 1 Then
				If PatientPara(i).Value = 0 Then
					ParaSend(Offset) = 0
					ParaSend(Offset + 1) = 0
				Else
					' Two bytes, low first, so 300 gives 44, 1.
					Wert2 = CLng(PatientPara(i).Value)
					ParaSend(Offset) = CByte(Wert2 Mod 256)
					ParaSend(Offset + 1) = CByte(Wert2 \ 256)
				End If
			End If
			Offset = 359
			i = 9
			If PatientPara(i).Changed = 1 Then
				If PatientPara(i).Value = 0 Then
					ParaSend(Offset) = 0
				Else
					' Stored as a single byte at 359, filling the gap before the two-byte
					' pacemaker detection value at 360.
					ParaSend(Offset) = CByte(PatientPara(i).Value)
				End If
			End If
			'_____________________________________________
			'Patient Pacemaker Detection
			Offset = 360
			i = 10 'Pacer detection
			
			If PatientPara(i).Changed = 1 Then
				If PatientPara(i).Value = 0 Then
					ParaSend(Offset) = 0
					ParaSend(Offset + 1) = 0
				Else
					' Same two-byte, low-first layout as the value at 357.
					Wert2 = CLng(PatientPara(i).Value)
					ParaSend(Offset) = CByte(Wert2 Mod 256)
					ParaSend(Offset + 1) = CByte(Wert2 \ 256)
				End If
			End If
			'___________________________________________
			'Filter
			Offset = 362
			i = 11 'Filer
			If PatientPara(i).Changed = 1 Then
				If PatientPara(i).Value = 0 Then
					ParaSend(Offset) = 0
					ParaSend(Offset + 1) = 0
				Else
					' The filter setting occupies 362 and 363, right before the text slot at 364.
					Wert2 = CLng(PatientPara(i).Value)
					ParaSend(Offset) = CByte(Wert2 Mod 256)
					ParaSend(Offset + 1) = CByte(Wert2 \ 256)
				End If
			End If
			'___________________________________________
			'Patient Ort
			Offset = 364
			' Parameter 12 takes a 32-character slot from 364 to 427, directly before the block at
			' 428.
			i = 12
			If PatientPara(i).Changed = 1 Then
				wert = 0
				st1 = PatientPara(i).Value
				For i = 0 To Math.Min(Len(st1), 32) - 1
					If i = 0 Then
						Wert2 = AscW(Left(st1, 1))
						ParaSend(Offset + wert) = CByte(Wert2 Mod 256)
						ParaSend(Offset + wert + 1) = CByte(Wert2 \ 256)
					Else
						Wert2 = AscW(Mid(st1, i + 1, 1))
						ParaSend(Offset + wert) = CByte(Wert2 Mod 256)
						ParaSend(Offset + wert + 1) = CByte(Wert2 \ 256)
					End If
					wert = wert + 2
				Next 
				
				For i = Len(st1) To 31
					ParaSend(Offset + wert) = 0
					ParaSend(Offset + wert + 1) = 0
					wert = wert + 2
				Next 
			End If
			
			'________________________________________________
			'HL7 Setting ResultSet and ResultSetLong
			Offset = 428
			
			' Parameters 13 and 14 take 64-byte slots at 428 and 492, ending at 556 where the
			' interpretation text begins.
			For Pointer = 13 To 14
				Select Case Pointer
					Case 13
						i = 13
					Case 14
						i = 14
				End Select
				
				If PatientPara(i).Changed = 1 Then
					wert = 0
					st1 = PatientPara(i).Value
					For i = 0 To Math.Min(Len(st1), 32) - 1
						If i = 0 Then
							Wert2 = AscW(Left(st1, 1))
							ParaSend(Offset + wert) = CByte(Wert2 Mod 256)
							ParaSend(Offset + wert + 1) = CByte(Wert2 \ 256)
						Else
							Wert2 = AscW(Mid(st1, i + 1, 1))
							ParaSend(Offset + wert) = CByte(Wert2 Mod 256)
							ParaSend(Offset + wert + 1) = CByte(Wert2 \ 256)
						End If
						wert = wert + 2
					Next 
					
					For i = Len(st1) To 31
						ParaSend(Offset + wert) = 0
						ParaSend(Offset + wert + 1) = 0
						wert = wert + 2
					Next 
				End If
				Offset = Offset + 64
			Next 
			'________________________________________________Interpretation Text
			Offset = 556 'Interpretation
			wert = 0
			i = 15
			If PatientPara(i).Changed = 1 Then
				st1 = PatientPara(i).Value
				' Unlike the other text fields, this one has no 32-character limit. Padding
				' continues up to 1024 characters, a 2048-byte area starting at 556.
				For i = 0 To Len(st1) - 1
					If i = 0 Then
						Wert2 = AscW(Left(st1, 1))
						ParaSend(Offset + wert) = CByte(Wert2 Mod 256)
						ParaSend(Offset + wert + 1) = CByte(Wert2 \ 256)
					Else
						Wert2 = AscW(Mid(st1, i + 1, 1))
						ParaSend(Offset + wert) = CByte(Wert2 Mod 256)
						ParaSend(Offset + wert + 1) = CByte(Wert2 \ 256)
					End If
					wert = wert + 2
				Next 
				For i = Len(st1) To 1023
					ParaSend(Offset + wert) = 0
					ParaSend(Offset + wert + 1) = 0
					wert = wert + 2
				Next 
			End If
			
		Catch ex As Exception
			' Errors are reported only when Debugvar is set; the exception is then passed on
			' to the caller.
			If Debugvar Then ErrorMessage(("WritePatientSend, " & ex.ToString), "AutoTREND.vb")
			Throw
		End Try
		
	End Function
	#End Region
	
	#End Region
	
	#Region "Public and Private Methods"
	
	
	
	Public Overrides Function AcceptPatientDataClicked()
		
		'try sending device parameters
		Try
			' Sending happens only while the current device reports ONLINE.
			If DeviceModel.getInstance.CurrentDevice.OnlineState = devicedef.OnlineState.ONLINE Then
				' While realtime requests are running, the change is refused with a message and
				' nothing is sent.
				If DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then
					MsgBox(PRFrmMain.DataLng(23),, ProgName) '"change not allowed !"
				Else
					SendPatientData()
				End If
			Else
				' When offline, the user is asked and, on Yes, the main form's search menu handler
				' is invoked directly with no sender or event arguments.
				If MsgBox(PRFrmMain.IniLng(7) & vbNewLine & PRFrmMain.IniLng(25), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
					PRFrmMain.MnuASearch_Click( Nothing, Nothing )
				End If
			End If
		Catch ex As Exception
			' Errors are logged and not rethrown, so the caller gets no exception, unlike
			' WritePatientSend, which passes its errors on.
			log.Error("error in Method AcceptPatientDataClicked", ex)
		End Try

	End Function
	#End Region
	
End Class
