' Reads a patient record from the device, decodes it into the PatientPara table, and builds the
' fixed-size send buffers. ReadPatientData requests the record through the port communication
' object and checks that at least 2604 bytes arrived. It then calls WritePatientData twice: first
' to decode the bytes into each parameter's Saved value, then to copy Saved into Value.
' PlausibilityPatientPara then forces integer Values into range and onto their step grid before
' the patient view is refreshed. PatientPara and ParaSend are used by Shared members, so each call
' overwrites what the previous one left there.
Imports System.Runtime.InteropServices
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog


Partial Public Class FlexTREND1700
    Inherits Device

    ''' <summary>
    ''' Returns True only when no integer parameter needed correcting; parameters of other data
    ''' types are not checked. Errors are logged only when Debugvar is set, and the result then
    ''' reflects the corrections made before the error.
    ''' </summary>
    Public Function PlausibilityPatientPara() As Boolean
        Dim itemp As Integer
        Dim iCounter As Integer
        PlausibilityPatientPara = True
        Try
            ' Plausibilitätscheck für alle Parameter
            Dim ParaIsCorrected As Boolean = False
            For itemp = 0 To UBound(PatientPara)
                If PatientPara(itemp).DataTyp = DataTypes.Int Then
                    If PatientPara(itemp).Value < PatientPara(itemp).Min Then
                        PatientPara(itemp).Value = PatientPara(itemp).Def
                        ParaIsCorrected = True
                    End If
                    If PatientPara(itemp).Value > PatientPara(itemp).Max Then
                        PatientPara(itemp).Value = PatientPara(itemp).Def
                        ParaIsCorrected = True
                    End If
                    ' Values off the step grid are truncated to a multiple of VStep by integer
                    ' division, e.g. Value 17 with VStep 5 gives 17 Mod 5 = 2 and 17 \ 5 = 3, so
                    ' Value becomes 15.
                    If PatientPara(itemp).Value Mod PatientPara(itemp).VStep <> 0 Then
                        iCounter = PatientPara(itemp).Value \ PatientPara(itemp).VStep
                        PatientPara(itemp).Value = PatientPara(itemp).VStep * iCounter
                        ParaIsCorrected = True
                    End If
                    If ParaIsCorrected Then
                        ' Stepping the loop variable back makes Next revisit the same parameter,
                        ' so a value changed by one rule is checked again by all three; with Min
                        ' 12 and VStep 5, a value of 14 rounds down to 10, which the second pass
                        ' replaces by Def.
                        itemp = itemp - 1
                        PlausibilityPatientPara = False
                        ParaIsCorrected = False
                    End If
                End If
            Next
        Catch ex As Exception
            If Debugvar Then ErrorMessage("PlausibilityPatientPara, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function

    Public Function ReadPatientData() As Integer
        Dim Commandsend As Integer
        Try
            ' A return value of 0 is treated as success; any other value is a code shown to the
            ' user.
            Commandsend = DeviceModel.getInstance.PortCommunication.ReadData(112, devicecom.RCISubCommand.EMPTY_COMMAND)
            If Commandsend = 0 Then
                ' The decoder reads up to index 2603, where the comment field ends, so a shorter
                ' reply is rejected with code 1090 instead of being decoded.
                If UBound(DeviceModel.getInstance.PortCommunication.Data) >= 2603 Then
                    PatientData = DeviceModel.getInstance.PortCommunication.Data
                    ' The order matters: the first call fills Saved from the raw bytes and the
                    ' second copies Saved into Value, so the plausibility check and the view see
                    ' the freshly read values.
                    WritePatientData(False, DeviceModel.getInstance.PortCommunication.Data)
                    WritePatientData(True, DeviceModel.getInstance.PortCommunication.Data)
                    ' Corrections are written to Value before the view is filled, so the user sees
                    ' the corrected numbers together with message code 1060.
                    If Not PlausibilityPatientPara() Then
                        MsgBox(PRFrmMain.IniLng(4) & "1060" & Chr(13) & Chr(10) & PRFrmMain.IniLng(34) & Chr(13) & Chr(10) & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                    End If
                    prDeviceHandle.WriteValuesofView(prFrmPatient)
                    Return 1
                Else
                    PatientData = Nothing
                    Commandsend = 1090
                    MsgBox(PRFrmMain.IniLng(4) & Commandsend & Chr(13) & Chr(10) & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                    Return 0
                End If
            Else
                ' Code 1111 is left silent; every other non-zero code produces a message.
                ' PatientData is cleared in both cases.
                If Not (Commandsend = 1111) Then
                    MsgBox(PRFrmMain.IniLng(4) & Commandsend & Chr(13) & Chr(10) & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                End If
                PatientData = Nothing
            End If
        Catch e As Exception
            ' Exceptions are only logged, and the method falls through to return 0.
            log.Error("Error in Method ReadPatientData", e)
        End Try
        Return 0
    End Function

    ' The 2604-byte patient record is the VetT2 family's as well (VetT2.PatientRecord.vb): its code is held
    ' once, in the shared members below.
    Public Overrides Sub WritePatientData(ByVal ChangeSavedValues As Boolean, ByVal PatientRawData As Byte())
        WritePatientRecord(ChangeSavedValues, PatientRawData)
    End Sub

    ''' <summary>
    ''' IniPatientRecordSend assigns no result, so this returns Nothing; the prepared buffer is left
    ''' in ParaSend.
    ''' </summary>
    Public Overrides Function IniPatientSend() As Object
        Return IniPatientRecordSend()
    End Function

    Public Overrides Function WritePatientSend() As Object
        Return WritePatientRecordSend()
    End Function

    ''' <summary>
    ''' With ChangeSavedValues False, decodes the 2604-byte record into each parameter's Saved
    ''' member; with True, ignores the bytes and copies every Saved into Value. Text fields are
    ''' fixed slots of 16-bit little-endian code units, low byte first, and zero units are skipped
    ''' anywhere in a slot before trailing spaces are trimmed. Numeric fields are single bytes or
    ''' 16-bit little-endian words at fixed offsets.
    ''' </summary>
    Public Shared Sub WritePatientRecord(ByVal ChangeSavedValues As Boolean, ByVal PatientRawData As Byte())
        Dim PatientData As Byte()
        Dim Bytec As Long
        Dim Bytez As Long
        Dim BCounter As Long
        Dim Bytetemp3 As Long
        Dim Bytetemp0 As Long
        Dim Bytetemp1 As Long
        Dim Bytetemp2 As Long

        Try
            If Not ChangeSavedValues Then
                ' Einlesen der Daten aus dem FlexTrend und speichern in .Saved
                For Bytez = 0 To UBound(PatientPara)
                    ' String Saved values are cleared first because the loops below append to
                    ' them; values of other types are simply overwritten.
                    If PatientPara(Bytez).DataTyp = DataTypes.Str Then PatientPara(Bytez).Saved = ""
                Next
                PatientData = PatientRawData
                Bytec = 0
                ' 32 units from offset 0 occupy bytes 0–63, and each following text slot starts 64
                ' bytes later.
                For Bytez = 0 To 31
                    Bytetemp3 = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not Bytetemp3 = 0 Then PatientPara(PatientNames.ID).Saved = PatientPara(PatientNames.ID).Saved & ChrW(Bytetemp3)
                    Bytec = Bytec + 2
                Next
                PatientPara(PatientNames.ID).Saved = RTrim(PatientPara(PatientNames.ID).Saved)
                Bytec = 64
                For Bytez = 0 To 31
                    Bytetemp3 = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not Bytetemp3 = 0 Then PatientPara(PatientNames.LastName).Saved = PatientPara(PatientNames.LastName).Saved & ChrW(Bytetemp3)
                    Bytec = Bytec + 2
                Next
                PatientPara(PatientNames.LastName).Saved = RTrim(PatientPara(PatientNames.LastName).Saved)
                Bytec = 128
                For Bytez = 0 To 31
                    Bytetemp3 = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not Bytetemp3 = 0 Then PatientPara(PatientNames.FirstName).Saved = PatientPara(PatientNames.FirstName).Saved & ChrW(Bytetemp3)
                    Bytec = Bytec + 2
                Next
                PatientPara(PatientNames.FirstName).Saved = RTrim(PatientPara(PatientNames.FirstName).Saved)
                Bytec = 192
                For Bytez = 0 To 31
                    Bytetemp3 = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not Bytetemp3 = 0 Then PatientPara(PatientNames.Street).Saved = PatientPara(PatientNames.Street).Saved & ChrW(Bytetemp3)
                    Bytec = Bytec + 2
                Next
                PatientPara(PatientNames.Street).Saved = RTrim(PatientPara(PatientNames.Street).Saved)

                Bytec = 256
                For Bytez = 0 To 31
                    Bytetemp3 = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not Bytetemp3 = 0 Then PatientPara(PatientNames.City).Saved = PatientPara(PatientNames.City).Saved & ChrW(Bytetemp3)
                    Bytec = Bytec + 2
                Next
                PatientPara(PatientNames.City).Saved = RTrim(PatientPara(PatientNames.City).Saved)
                Bytec = 320
                ' This slot is half size: 16 units in bytes 320–351.
                For Bytez = 0 To 15
                    Bytetemp3 = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not Bytetemp3 = 0 Then PatientPara(PatientNames.Zip).Saved = PatientPara(PatientNames.Zip).Saved & ChrW(Bytetemp3)
                    Bytec = Bytec + 2
                Next
                PatientPara(PatientNames.Zip).Saved = RTrim(PatientPara(PatientNames.Zip).Saved)
                'Patientenart
                Bytec = 352
                ' The single byte at 352 goes to Sex.
                PatientPara(PatientNames.Sex).Saved = CLng(PatientData(Bytec))
                'Geburtsdatum
                Bytec = 353
                Bytetemp0 = PatientData(Bytec)
                Bytetemp1 = PatientData(Bytec + 1)
                ' Bytes 355–356 form a 16-bit word placed above the two single bytes; for example,
                ' bytes 5, 3, 0x34, 0x12 give 0x1234 * 65536 + 3 * 256 + 5.
                Bytetemp2 = PatientData(Bytec + 2) + PatientData(Bytec + 3) * 256
                If Bytetemp0 = 0 And Bytetemp1 = 0 And Bytetemp2 = 0 Then
                    PatientPara(PatientNames.Birthday).Saved = 0
                Else
                    PatientPara(PatientNames.Birthday).Saved = Bytetemp2 * CLng(65536) + Bytetemp1 * 256 + Bytetemp0
                End If
                'ID
                Bytec = 357
                ' Offsets 357–363 hold Weight as a word, Height as one byte, and then BPsys and
                ' BPdias as words.
                PatientPara(PatientNames.Weight).Saved = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                'Geschlecht
                Bytec = 359
                PatientPara(PatientNames.Height).Saved = PatientData(Bytec)

                'Größe
                Bytec = 360
                BCounter = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                PatientPara(PatientNames.BPsys).Saved = BCounter
                'Gewicht
                Bytec = 362
                BCounter = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                PatientPara(PatientNames.BPdias).Saved = BCounter

                'Adresse
                Bytec = 364
                ' Phone, Insurance and Physician follow as 64-byte text slots at 364, 428 and 492.
                For Bytez = 0 To 31
                    BCounter = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not BCounter = 0 Then PatientPara(PatientNames.Phone).Saved = PatientPara(PatientNames.Phone).Saved & ChrW(BCounter)
                    Bytec = Bytec + 2
                Next
                PatientPara(PatientNames.Phone).Saved = RTrim(PatientPara(PatientNames.Phone).Saved)
                Bytec = 428
                For Bytez = 0 To 31
                    BCounter = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not BCounter = 0 Then PatientPara(PatientNames.Insurance).Saved = PatientPara(PatientNames.Insurance).Saved & ChrW(BCounter)
                    Bytec = Bytec + 2
                Next
                PatientPara(PatientNames.Insurance).Saved = RTrim(PatientPara(PatientNames.Insurance).Saved)
                'ID-Daten
                Bytec = 492
                For Bytez = 0 To 31
                    BCounter = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not BCounter = 0 Then PatientPara(PatientNames.Physician).Saved = PatientPara(PatientNames.Physician).Saved & ChrW(BCounter)
                    Bytec = Bytec + 2
                Next
                PatientPara(PatientNames.Physician).Saved = RTrim(PatientPara(PatientNames.Physician).Saved)
                'Bezeichnung
                Bytec = 556
                ' The comment slot holds 1024 units in bytes 556–2603, which is why a record must
                ' reach index 2603.
                For Bytez = 0 To 1023
                    BCounter = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not BCounter = 0 Then PatientPara(PatientNames.Comment).Saved = PatientPara(PatientNames.Comment).Saved & ChrW(BCounter)
                    Bytec = Bytec + 2
                Next
                PatientPara(PatientNames.Comment).Saved = RTrim(PatientPara(PatientNames.Comment).Saved)

            Else
                ' Kopieren der Daten aus .Saved nach .Value
                For Bytec = 0 To UBound(PatientPara)
                    ' Value receives Saved unchanged; no range check happens here, which is left
                    ' to PlausibilityPatientPara.
                    PatientPara(Bytec).Value = PatientPara(Bytec).Saved
                Next
            End If

        Catch ex As Exception
            ' A short array raises an index exception here and leaves the fields decoded so far in
            ' Saved; it is logged only when Debugvar is set.
            If Debugvar Then ErrorMessage("WritePatientData, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Sub

    ''' <summary>
    ''' Returns a fixed byte sequence for two command codes: 16 gives the three characters "=44",
    ''' and 128 gives 41 bytes of "@" with "," at index 5. Any other code returns Nothing.
    ''' </summary>
    Public Overrides Function GetBlockNumber(ByVal CMD As Integer) As Byte()
        Try
            If CMD = 16 Then ' Get Block for the measuredata selected
                Dim InString(2) As Byte
                InString(0) = Asc("=")
                InString(1) = Asc("4")
                InString(2) = Asc("4")
                GetBlockNumber = InString
            End If
            If CMD = 128 Then ' Get Block for the patientdata
                Dim InString(40) As Byte
                For i As Integer = 0 To 40
                    InString(i) = Asc("@")
                Next
                InString(5) = Asc(",")
                GetBlockNumber = InString
            End If
        Catch ex As Exception
            If Debugvar Then ErrorMessage("GetBlockNumber, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function

    ' ---------------------------------------------------------------------------------------
    '   Initialize the parameters for sending data
    ' ---------------------------------------------------------------------------------------
    Public Function IniParaSend()
        Dim BCounter As Long
        Dim ByLen As Long

        Try
            ' Rebuilds ParaSend as 165 bytes (indices 0–164), discarding its previous contents
            ' because ReDim is used without Preserve.
            ByLen = 164
            ReDim ParaSend(ByLen)

            For BCounter = 0 To 44
                ParaSend(BCounter) = &HFF
            Next

            ' Within 45–80 only the indices divisible by 4 (48, 52, … 80, nine bytes) get 0x7F;
            ' all other bytes of the buffer stay 0xFF.
            For BCounter = 45 To 80
                If BCounter Mod 4 = 0 Then
                    ParaSend(BCounter) = &H7F
                Else
                    ParaSend(BCounter) = &HFF
                End If
            Next
            For BCounter = 81 To 144
                ParaSend(BCounter) = &HFF
            Next
            ' Likewise only 148, 152 and 156 get 0x7F in this range. The function returns Nothing;
            ' ParaSend itself is the result.
            For BCounter = 145 To 156
                If BCounter Mod 4 = 0 Then
                    ParaSend(BCounter) = &H7F
                Else
                    ParaSend(BCounter) = &HFF
                End If
            Next
            For BCounter = 157 To ByLen
                ParaSend(BCounter) = &HFF
            Next
        Catch ex As Exception
            If Debugvar Then ErrorMessage("IniParaSend, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function

    ''' <summary>
    ''' Builds ParaSend as a 2604-byte buffer, the record size, filled with 0xFF. Within 353–356,
    ''' the four bytes the decoder reads as Birthday, only index 356 is a multiple of 4, so that
    ''' single byte becomes 0x7F. Like IniParaSend, it returns Nothing and leaves its result in
    ''' ParaSend.
    ''' </summary>
    Public Shared Function IniPatientRecordSend()
        Dim BCounter As Long
        Dim ByLen As Long

        Try
            ByLen = 2603
            ReDim ParaSend(ByLen)

            For BCounter = 0 To 352
                ParaSend(BCounter) = &HFF
            Next

            For BCounter = 353 To 356
                If BCounter Mod 4 = 0 Then
                    ParaSend(BCounter) = &H7F
                Else
                    ParaSend(BCounter) = &HFF
                End If
            Next
            For BCounter = 357 To ByLen
                ParaSend(BCounter) = &HFF
            Next
        Catch ex As Exception
            If Debugvar Then ErrorMessage("IniPatientSend, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function


End Class
