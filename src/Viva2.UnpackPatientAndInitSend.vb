' Decodes a fixed-layout patient record from a byte array into the Saved fields of
' Device.PatientPara, or copies Saved into Value, and builds default send buffers in the shared
' ParaSend array. Text fields are runs of two-byte little-endian character codes, and numeric
' fields are one to four bytes with the low byte first. GetBlockNumber returns a fixed list of
' block bytes for command 16 or 128. IniPatientSend sizes ParaSend to 2604 bytes, the same span
' the record layout in WritePatientData covers.
Option Strict Off
Option Explicit On

Imports System.io
Partial Public Class [Viva2]
    Inherits MonoLevel

#Region "socket"

#End Region

#Region "Device Public"

#End Region


#Region "Device Control"


#Region "ini Port Parameter and send"
#End Region

#Region "Device Patientdata"
    ''' <summary>
    ''' When ChangeSavedValues is False the raw record is parsed into Saved. When it is True nothing
    ''' is parsed and every Saved is copied into Value, so a parse must come first for Value to
    ''' receive new data. Any exception, such as a buffer shorter than 2604 bytes, stops the parse
    ''' at that field and leaves earlier fields already written; it is reported only when Debugvar
    ''' is set.
    ''' </summary>
    Public Overrides Sub WritePatientData(ByVal ChangeSavedValues As Boolean, ByVal PatientRawData As Byte())
		' ============================================================
		' Change the Content of Saved Data to Value or vice Versa
		' In Saved String Format
		' ============================================================
		Try
			Dim i, j, f As Long
			Dim st As Boolean
			Dim c As Long
			Dim b As Long
			Dim a As Long
			Dim help As Long
            Dim help2 As Double
			Dim e As String
			If ChangeSavedValues = False Then
				'clear all
				For i = 0 To UBound(Device.PatientPara)
                    ' String fields are built by appending, so they must be emptied first, while
                    ' the numeric fields below are simply overwritten.
                    If Device.PatientPara(i).DataTyp = Device.DataTypes.Str Then Device.PatientPara(i).Saved = ""
                Next i

				Dim buffer = PatientRawData
				' Lastname
				f = 0
				' Each text field is 32 characters of two bytes each. Code 0 is skipped rather
				' than ending the field, so characters after a zero are still appended. Example:
				' bytes 65,0 give c = 65 + 0*256 = 65, which appends "A".
				For i = 0 To 31

					c = buffer(f)
					c = c + buffer(f + 1) * CType(256, Long)
					If c <> 0 Then

						Device.PatientPara(PatientNames.ID).Saved = Device.PatientPara(PatientNames.ID).Saved & ChrW(c)
					End If
					f = f + 2

				Next i
                ' RTrim drops trailing spaces used as padding inside the fixed-width field.
                Device.PatientPara(PatientNames.ID).Saved = RTrim(Device.PatientPara(PatientNames.ID).Saved)

				'firstname
				f = 64
				' The next 32-character fields start every 64 bytes, at 64, 128, 192 and 256, and
				' fill LastName, FirstName, Street and City in that order.
				For i = 0 To 31

					c = buffer(f)
					c = c + buffer(f + 1) * CType(256, Long)
					If c <> 0 Then

						Device.PatientPara(PatientNames.LastName).Saved = Device.PatientPara(PatientNames.LastName).Saved & ChrW(c)
					End If
					f = f + 2

				Next i
                Device.PatientPara(PatientNames.LastName).Saved = RTrim(Device.PatientPara(PatientNames.LastName).Saved)

				'Birthdate
				f = 128
				For i = 0 To 31

					c = buffer(f)
					c = c + buffer(f + 1) * CType(256, Long)
					If c <> 0 Then

						Device.PatientPara(PatientNames.FirstName).Saved = Device.PatientPara(PatientNames.FirstName).Saved & ChrW(c)
					End If
					f = f + 2

				Next i
                Device.PatientPara(PatientNames.FirstName).Saved = RTrim(Device.PatientPara(PatientNames.FirstName).Saved)

				'Patient ID
				f = 192
				For i = 0 To 31

					c = buffer(f)
					c = c + buffer(f + 1) * CType(256, Long)
					If c <> 0 Then

						Device.PatientPara(PatientNames.Street).Saved = Device.PatientPara(PatientNames.Street).Saved & ChrW(c)
					End If
					f = f + 2

				Next i
                Device.PatientPara(PatientNames.Street).Saved = RTrim(Device.PatientPara(PatientNames.Street).Saved)


				' Patient Notes
				f = 256
				For i = 0 To 31

					c = buffer(f)
					c = c + buffer(f + 1) * CType(256, Long)
					If c <> 0 Then

						Device.PatientPara(PatientNames.City).Saved = Device.PatientPara(PatientNames.City).Saved & ChrW(c)
					End If
					f = f + 2

				Next i
                Device.PatientPara(PatientNames.City).Saved = RTrim(Device.PatientPara(PatientNames.City).Saved)

				f = 320
				' Zip is only 16 characters, bytes 320..351, so the single-byte Sex field at 352
				' follows directly.
				For i = 0 To 15

					c = buffer(f)
					c = c + buffer(f + 1) * CType(256, Long)
					If c <> 0 Then

						Device.PatientPara(PatientNames.Zip).Saved = Device.PatientPara(PatientNames.Zip).Saved & ChrW(c)
					End If
					f = f + 2

				Next i
                Device.PatientPara(PatientNames.Zip).Saved = RTrim(Device.PatientPara(PatientNames.Zip).Saved)

				' Sex
				f = 352
                Device.PatientPara(PatientNames.Sex).Saved = CType(buffer(f), Long)


				' Birthday spans bytes 353..356. c is byte 353, b is byte 354 and a is the
				' little-endian word at 355..356, combined as a*65536+b*256+c. Example: bytes
				' 1,2,3,0 give 3*65536 + 2*256 + 1 = 197121. All four bytes zero are stored as 0.
				f = 353
				c = buffer(f)
				b = buffer(f + 1)
				a = buffer(f + 2) + buffer(f + 3) * 256
				st = c = 0 And b = 0 And a = 0
                If st Then
                    Device.PatientPara(PatientNames.Birthday).Saved = 0
                Else
                    Device.PatientPara(PatientNames.Birthday).Saved = a * 65536 + b * 256 + c
                End If
				f = 357
                ' Weight is a two-byte little-endian value at 357..358, and Height is the single
                ' byte at 359.
                Device.PatientPara(PatientNames.Weight).Saved = buffer(f) + buffer(f + 1) * 256


				f = 359
                Device.PatientPara(PatientNames.Height).Saved = buffer(f)

				' Year
				f = 360
                ' Bytes 360..361 and 362..363 are each read as little-endian words, into BPsys and
                ' BPdias.
                c = buffer(f) + buffer(f + 1) * CType(256, Long)
                Device.PatientPara(PatientNames.BPsys).Saved = c
				' Month
				f = 362
                c = buffer(f) + buffer(f + 1) * CType(256, Long)
                Device.PatientPara(PatientNames.BPdias).Saved = c

				' diagnosis 
				f = 364
				' Three more 32-character fields at 364, 428 and 492 fill Phone, Insurance and
				' Physician.
				For i = 0 To 31

                    c = buffer(f) + buffer(f + 1) * CType(256, Long)
                    If c <> 0 Then

                        Device.PatientPara(PatientNames.Phone).Saved = Device.PatientPara(PatientNames.Phone).Saved & ChrW(c)
                    End If
                    f = f + 2

				Next i
                Device.PatientPara(PatientNames.Phone).Saved = RTrim(Device.PatientPara(PatientNames.Phone).Saved)

				f = 428
				For i = 0 To 31

                    c = buffer(f) + buffer(f + 1) * CType(256, Long)
                    If c <> 0 Then

                        Device.PatientPara(PatientNames.Insurance).Saved = Device.PatientPara(PatientNames.Insurance).Saved & ChrW(c)
                    End If
                    f = f + 2

				Next i
                Device.PatientPara(PatientNames.Insurance).Saved = RTrim(Device.PatientPara(PatientNames.Insurance).Saved)

				f = 492
				For i = 0 To 31

                    c = buffer(f) + buffer(f + 1) * CType(256, Long)
                    If c <> 0 Then

                        Device.PatientPara(PatientNames.Physician).Saved = Device.PatientPara(PatientNames.Physician).Saved & ChrW(c)
                    End If
                    f = f + 2

				Next i
                Device.PatientPara(PatientNames.Physician).Saved = RTrim(Device.PatientPara(PatientNames.Physician).Saved)

				f = 556
				' Comment holds up to 1024 characters in bytes 556..2603, which makes the whole
				' record 2604 bytes long.
				For i = 0 To 1023

                    c = buffer(f) + buffer(f + 1) * CType(256, Long)
                    If c <> 0 Then

                        Device.PatientPara(PatientNames.Comment).Saved = Device.PatientPara(PatientNames.Comment).Saved & ChrW(c)
                    End If
                    f = f + 2

                Next i
                Device.PatientPara(PatientNames.Comment).Saved = RTrim(Device.PatientPara(PatientNames.Comment).Saved)

			Else ' Unsaved
				' Copies every entry, numeric and string alike, from Saved to Value.
				For i = 0 To UBound(Device.PatientPara)
                    Device.PatientPara(i).Value = Device.PatientPara(i).Saved
                Next i

			End If

		Catch ex As Exception
			If Debugvar Then ErrorMessage("WritePatientData, " & ex.ToString, "AutoTREND.vb")
		End Try

	End Sub
#End Region


#Region "Device read block Number"
	''' <summary>
	''' A fixed block list is produced only for CMD 16 or 128. Each byte is written as 16*high +
	''' low, which puts one number in the high nibble and another in the low nibble.
	''' </summary>
	Public Overrides Function GetBlockNumber(ByVal CMD As Integer) As Byte()
		Dim blocka() As Byte


		Try
			' these blocks has to be readed to get one line 
			If CMD = 16 Then
				ReDim blocka(3)
                ' These give the bytes 61, 52, 64 and 12.
                blocka(0) = 13 + 16 * 3
                blocka(1) = 4 + 16 * 3
                blocka(2) = 0 + 16 * 4
                blocka(3) = 12
                GetBlockNumber = blocka
            End If
            If CMD = 128 Then

                ' The list has 41 bytes, all 64 (high nibble 4, low nibble 0), except index 5,
                ' which becomes 44 (high nibble 2, low nibble 12).
                ReDim blocka(40)

                For i = 0 To 40
                    blocka(i) = 0 + 16 * 4
                Next

                blocka(5) = 12 + 16 * 2
                GetBlockNumber = blocka
            End If

        Catch ex As Exception
				If Debugvar Then ErrorMessage("GetBlockNumber, " & ex.ToString, "AutoTREND.vb")
		End Try
	End Function
#End Region

#Region "Device Parameter"

    ''' <summary>
    ''' Fills ParaSend with 189 bytes (indices 0..188) of 255, except that multiples of 4 in 45..80
    ''' and 145..156 get 127. The result is left in ParaSend.
    ''' </summary>
    Public Overrides Function IniParaSend(ByVal m As Integer)
        ' Initialises a Parameter Send String   
        ' with no Change
        'Parasend only
        Dim i As Long
        Dim lParaLength As Long


        Try
            lParaLength = 188
            ReDim ParaSend(CType(lParaLength, Integer))
            ' ******* Parameter 
            For i = 0 To 44

                ParaSend(i) = 255
            Next i
            For i = 45 To 80
                ' In 45..80 this selects 48, 52, … 80, nine bytes in all, and in 145..156 it
                ' selects 148, 152 and 156.
                If i Mod 4 = 0 Then
                    ParaSend(i) = 127
                Else
                    ParaSend(i) = 255
                End If

            Next i
            For i = 81 To 144
                ParaSend(i) = 255
            Next i
            For i = 145 To 156 ' high byte / low byte
                If i Mod 4 = 0 Then
                    ParaSend(i) = 127
                Else
                    ParaSend(i) = 255
                End If
            Next i
            For i = 157 To lParaLength
                ParaSend(i) = 255
            Next i
        Catch ex As Exception
            If Debugvar Then ErrorMessage("IniParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function
    ''' <summary>
    ''' Calls the other overload with m = 0.
    ''' </summary>
    Public Overridable Overloads Function IniParaSend() As Object
        IniParaSend(0)
    End Function
#End Region

#Region "Device Patient, Init Patientidstring"

    ''' <summary>
    ''' Sizes ParaSend to 2604 bytes, the record length WritePatientData reads, and fills it mostly
    ''' with 255.
    ''' </summary>
    Public Overrides Function IniPatientSend() As Object
		' initialises a patient send string with no change
        'Parasend only 

        Dim i As Long

		Try
            ReDim ParaSend(2603)
            For i = 0 To 352
                'patientpara
                ParaSend(i) = 255
				' block 0
			Next i
            ' Bytes 353..356 are the four Birthday bytes of the record layout. Within them only
            ' 356 is a multiple of 4, so it alone gets 127.
            For i = 353 To 356
                'patientpara ' high byte / low byte
                If i Mod 4 = 0 Then
                    ParaSend(i) = 127 
                Else
                    ParaSend(i) = 255 
                End If

            Next i
            For i = 357 To 2603
                ParaSend(i) = 255
            Next i
        Catch ex As Exception
			If Debugvar Then ErrorMessage("IniPatientSend, " & ex.ToString, "AutoTREND.vb")
		End Try


    End Function
#End Region



#End Region

End Class
