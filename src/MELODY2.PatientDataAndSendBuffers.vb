' Decodes a fixed-layout patient block from the device into the saved values of PatientPara,
' copies saved values into live values on request, and builds outgoing byte buffers.
' WritePatientData does one of two things depending on its flag: decode raw bytes into each Saved
' field, or copy every Saved into Value, so a decode call must come before the copy call for new
' data to reach Value. GetBlockNumber returns small request frames for two command codes.
' IniParaSend and IniPatientSend both rebuild the shared ParaSend array, so whichever runs last
' decides its size and contents.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.DateAndTime
Imports Microsoft.VisualBasic.Strings
Imports Microsoft.VisualBasic.VBMath
Imports System.IO.Ports

Partial Public Class MELODY2
    Inherits BiLevel

    Public Overrides Sub WritePatientData(ByVal ChangeSavedValues As Boolean, ByVal PatientRawData() As Byte)
        ' ------------------------------------------------------------------------
        Try
            ' False decodes PatientRawData into Saved and leaves Value alone; True ignores the raw
            ' bytes and only copies Saved into Value.
            If ChangeSavedValues = False Then
                ' String fields are built by appending with &=, so they are emptied first; numeric
                ' fields are simply overwritten further down.
                For i As Long = 0 To UBound(PatientPara)
                    If PatientPara(i).DataTyp = DataTypes.Str Then PatientPara(i).Saved = ""
                Next i
                Dim buf() As Byte : buf = PatientRawData
                Dim help As Long
                Dim j As Long
                Dim pos As Long = 0
                Dim tmp1, tmp2, tmp3, tmp4 As Long
                ' ------------------------------------------------------------------------
                ' ID string (max length 32).
                For j = 0 To 31
                    ' Each character is two bytes, low byte first (UTF-16 little-endian): bytes 41
                    ' 00 give 65, which is "A".
                    tmp1 = buf(pos) + buf(pos + 1) * 256
                    ' A zero character is skipped, not treated as the end, so zero padding
                    ' vanishes and text after a zero is still kept.
                    If tmp1 <> 0 Then PatientPara(PatientNames.ID).Saved &= ChrW(tmp1)
                    pos += 2
                Next j
                ' Trailing spaces are removed after the fixed 32 characters (64 bytes) are read;
                ' the next field starts at 64.
                PatientPara(PatientNames.ID).Saved = RTrim(PatientPara(PatientNames.ID).Saved)
                ' ------------------------------------------------------------------------
                ' Dilution string (max length 32) .
                pos = 64
                For j = 0 To 31
                    ' Fields are read at fixed offsets rather than from a running position, so
                    ' each one can be moved or removed without shifting the others.
                    tmp1 = buf(pos) + buf(pos + 1) * 256
                    If tmp1 <> 0 Then PatientPara(PatientNames.LastName).Saved &= ChrW(tmp1)
                    pos += 2
                Next j
                PatientPara(PatientNames.LastName).Saved = RTrim(PatientPara(PatientNames.LastName).Saved)
                ' ------------------------------------------------------------------------
                'Autocal string (max length 32). Not used
                pos = 128
                For j = 0 To 31
                    tmp1 = buf(pos) + buf(pos + 1) * 256
                    If tmp1 <> 0 Then PatientPara(PatientNames.FirstName).Saved &= ChrW(tmp1)
                    pos += 2
                Next j
                PatientPara(PatientNames.FirstName).Saved = RTrim(PatientPara(PatientNames.FirstName).Saved)
                ' ------------------------------------------------------------------------
                'private 1 string (max length 32)
                pos = 192
                For j = 0 To 31
                    tmp1 = buf(pos) + buf(pos + 1) * 256
                    If tmp1 <> 0 Then PatientPara(PatientNames.Street).Saved &= ChrW(tmp1)
                    pos += 2
                Next j
                PatientPara(PatientNames.Street).Saved = RTrim(PatientPara(PatientNames.Street).Saved)
                ' ------------------------------------------------------------------------
                'private 2 string (max length 32)
                pos = 256
                For j = 0 To 31
                    tmp1 = buf(pos) + buf(pos + 1) * 256
                    If tmp1 <> 0 Then PatientPara(PatientNames.City).Saved &= ChrW(tmp1)
                    pos += 2
                Next j
                PatientPara(PatientNames.City).Saved = RTrim(PatientPara(PatientNames.City).Saved)
                ' ------------------------------------------------------------------------
                ' Treatment-mode string (max length 16).
                pos = 320
                ' This field is only 16 characters (32 bytes), so it runs from 320 to 351, which
                ' leaves byte 352 for the single-byte value below.
                For j = 0 To 15
                    tmp1 = buf(pos) + buf(pos + 1) * 256
                    If tmp1 <> 0 Then PatientPara(PatientNames.Zip).Saved &= ChrW(tmp1)
                    pos += 2
                Next j
                PatientPara(PatientNames.Zip).Saved = RTrim(PatientPara(PatientNames.Zip).Saved)
                ' ------------------------------------------------------------------------
                ' heparin control 0=Plus 1=Minus 2=Off
                pos = 352
                ' One raw byte, so the stored value is in the range 0 to 255.
                PatientPara(PatientNames.Sex).Saved = CLng(buf(pos))
                ' ------------------------------------------------------------------------
                ' Unique reference number (std. p4-6)
                pos = 353
                ' Bytes 353 and 354 are taken as single bytes and bytes 355 and 356 as a 16-bit
                ' little-endian word, giving a value made of four bytes in all.
                tmp1 = buf(pos) : tmp2 = buf(pos + 1) : tmp3 = buf(pos + 2) + buf(pos + 3) * 256
                If tmp1 = &H0 And tmp2 = &H0 And tmp3 = &H0 Then
                    PatientPara(PatientNames.Birthday).Saved = 0
                Else
                    ' Example: bytes 01 02 03 00 give tmp3 = 3, so the result is 3*65536 + 2*256 +
                    ' 1 = 197121.
                    PatientPara(PatientNames.Birthday).Saved = tmp3 * 65536 + tmp2 * 256 + tmp1
                End If
                ' ------------------------------------------------------------------------
                ' A internal note posted at the MONITOR introduction (standard p7-10).
                pos = 357
                ' A 16-bit little-endian value from bytes 357 and 358, in the range 0 to 65535.
                PatientPara(PatientNames.Weight).Saved = buf(pos) + buf(pos + 1) * 256
                ' ------------------------------------------------------------------------
                ' The who is attending the setup (standard p12-14).
                pos = 359
                ' Only one byte is read here, so the stored value is 0 to 255.
                PatientPara(PatientNames.Height).Saved = buf(pos)
                ' ------------------------------------------------------------------------
                ' The default value for mass unit (standard p15-16).
                pos = 360
                ' 16-bit little-endian value from bytes 360 and 361; the field after it uses bytes
                ' 362 and 363.
                tmp1 = buf(pos) + buf(pos + 1) * 256
                PatientPara(PatientNames.BPsys).Saved = tmp1
                ' ------------------------------------------------------------------------
                ' The default value for volume unit (standard p17-18).
                pos = 362
                tmp1 = buf(pos) + buf(pos + 1) * 256
                PatientPara(PatientNames.BPdias).Saved = tmp1
                ' ------------------------------------------------------------------------
                'Pre-Filter-lot-number (max length 32).
                pos = 364
                ' The 32-character string fields begin again at 364 and each one is 64 bytes long,
                ' so the next ones start at 428 and 492.
                For j = 0 To 31
                    tmp1 = buf(pos) + buf(pos + 1) * 256
                    If tmp1 <> 0 Then PatientPara(PatientNames.Phone).Saved &= ChrW(tmp1)
                    pos += 2
                Next j
                PatientPara(PatientNames.Phone).Saved = RTrim(PatientPara(PatientNames.Phone).Saved)
                ' ------------------------------------------------------------------------
                ' The bicarbonate-bag-lot-number string (max length 32).
                pos = 428
                For j = 0 To 31
                    tmp1 = buf(pos) + buf(pos + 1) * 256
                    If tmp1 <> 0 Then PatientPara(PatientNames.Insurance).Saved &= ChrW(tmp1)
                    pos += 2
                Next j
                PatientPara(PatientNames.Insurance).Saved = RTrim(PatientPara(PatientNames.Insurance).Saved)
                ' ------------------------------------------------------------------------
                ' Anticoagulant string (max length 32).
                pos = 492
                For j = 0 To 31
                    tmp1 = buf(pos) + buf(pos + 1) * 256
                    If tmp1 <> 0 Then PatientPara(PatientNames.Physician).Saved &= ChrW(tmp1)
                    pos += 2
                Next j
                PatientPara(PatientNames.Physician).Saved = RTrim(PatientPara(PatientNames.Physician).Saved)
                ' ------------------------------------------------------------------------
                ' Dialyzer string (max length 1024).
                pos = 556
                ' 1024 characters from byte 556 reach index 2603, so the raw block needs at least
                ' 2604 bytes. A shorter array raises an exception, and the fields already decoded
                ' keep their new Saved values.
                For j = 0 To 1023
                    tmp1 = buf(pos) + buf(pos + 1) * 256
                    If tmp1 <> 0 Then PatientPara(PatientNames.Comment).Saved &= ChrW(tmp1)
                    pos += 2
                Next j
                PatientPara(PatientNames.Comment).Saved = RTrim(PatientPara(PatientNames.Comment).Saved)
            Else
                ' Each parameter's saved value is copied into its live value, whatever its data
                ' type.
                For i As Long = 0 To UBound(PatientPara)
                    PatientPara(i).Value = PatientPara(i).Saved
                Next i
            End If
        Catch ex As Exception
            ' Errors are shown only when Debugvar is True; in every case they are logged, since
            ' the block may be only partly decoded.
            log.Error("Error in Method WritePatientData", ex)
            If Debugvar = True Then ErrorMessage("WritePatientData, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Sub

    Public Overrides Function GetBlockNumber(ByVal CMD As Integer) As Byte()
        ' the normal MELODY-Read
        ' ---------------------------------------------------------------------
        Try
            ' Only the command codes &H10 and &H80 produce a frame; for any other code the
            ' function returns Nothing.
            If CMD = &H10 Then
                ' A four-byte request made of three ASCII characters followed by the byte value
                ' 12.
                Dim buf(3) As Byte
                ' Data-variable for information of parameter.
                buf(0) = Asc("=")
                buf(1) = Asc("4")
                buf(2) = Asc("@")
                buf(3) = 12

                Return buf

            ElseIf CMD = &H80 Then
                ' the normal MELODY-Read
                ' Data-variable for MELODY-patient. ------------------------------
                Dim buf(40) As Byte

                ' 41 bytes (indices 0 to 40) are filled with &H40, and then only index 5 is
                ' changed.
                For help As Integer = 0 To 40
                    buf(help) = &H40
                Next
                buf(5) = 44
                Return buf
            End If

        Catch ex As Exception
            ' Unlike WritePatientData, errors here are not logged; they are only shown when
            ' Debugvar is True.
            If Debugvar = True Then ErrorMessage("GetBlockNumber, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    Public Overridable Overloads Function IniParaSend()
        ' Convenience overload that passes 0 as m.
        IniParaSend(0)
    End Function

    Public Overrides Function IniParaSend(ByVal m As Integer)
        ' ---------------------------------------------------------------------
        Try
            '				STX			x			CMD			-	-	-	-	-	CT	-	-	x			-	-	CRC	ETX
            ' Index:		0 			1 	2 	3 	4 	5 	6 	7 	8 	9 	10 	11-44		45-80	81- 	145		146-156 157-			187	188
            ' insert		<STX>			 	 	 	 	 	 	 	 	 	 	 	<ETX>
            ' Vorbelegung						n	<ETX>								xxx	<ETX>					xxxx	xxxx	<ETX>
            ' change																					SPP	xxx		LPP	


            'senden: STX( 02) BLK-Nr(   32 >     64 =from BC on) from BC to DC 
            ' 	 |CMD(  4b<  )   n-mal OO BLOCK direct from DC to BC
            'Empfang: CMD(  4b<  )  OO BLOCKen immediate from BC to DC
            '	     <CMD> ETX( 03 ) Ack(     2  ) BC waits for Ack

            Dim help As Long


            ' Transmission buffer size.
            Dim BasAdd As Long = 188

            ' ReDim without Preserve discards any earlier contents and gives 189 elements, indices
            ' 0 to 188.
            ReDim ParaSend(BasAdd)
            '    General no change   G

            For help = 0 To 44
                ' &HFF is the fill byte for every position that gets no other value.
                ParaSend(help) = &HFF
            Next help

            For help = 45 To 80
                ' Between 45 and 80 the indices that divide by four (48, 52 up to 80) get &H7F;
                ' that is nine bytes, and the rest stay &HFF.
                If help Mod 4 = 0 Then
                    ParaSend(help) = &H7F
                Else
                    ParaSend(help) = &HFF
                End If
            Next help

            For help = 81 To 144
                ParaSend(help) = &HFF
            Next help

            For help = 145 To 156
                ' In 145 to 156 only 148, 152 and 156 divide by four, so those three bytes get
                ' &H7F.
                If help Mod 4 = 0 Then
                    ParaSend(help) = &H7F
                Else
                    ParaSend(help) = &HFF
                End If
            Next help

            ' The loop includes BasAdd, so the last element (188) is also filled.
            For help = 157 To BasAdd
                ParaSend(help) = &HFF
            Next help
        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("IniParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

    Public Overrides Function IniPatientSend()
        ' ---------------------------------------------------------------------
        Try
            Dim help As Long


            ' Transmission buffer size.
            Dim BasAdd As Long = 2603
            ' 2604 elements (0 to 2603), the same size as the patient block that WritePatientData
            ' decodes. Any buffer IniParaSend built before is replaced.
            ReDim ParaSend(BasAdd)
            ' PatientSend has a length of 2603: STX,BlockNr,147*17,2601,2602.
            '    General no change   G

            For help = 0 To 352
                ParaSend(help) = &HFF
            Next help

            For help = 353 To 356
                ' Of 353 to 356 only 356 divides by four, so a single &H7F is placed there, at the
                ' top byte of the four-byte value that WritePatientData reads from 353.
                If help Mod 4 = 0 Then
                    ParaSend(help) = &H7F
                Else
                    ParaSend(help) = &HFF
                End If
            Next help

            ' Fills up to and including index 2603, the last element, so every byte outside 356
            ' ends up as &HFF.
            For help = 357 To 2603
                ParaSend(help) = &HFF
            Next help
        Catch ex As Exception
            If Debugvar = True Then ErrorMessage("IniPatientSend, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

End Class
