Imports ObdeRa.devicedef
Imports ObdeRa.devicelog

' The patient record of the VetT2 family: ReadPatientData and SendPatientData (VetT2.13, VetT2.19)
' call WritePatientData, IniPatientSend and WritePatientSend, which the family did not hold. The
' record is the 2604-byte one of GetBlockNumber(128) (41 blocks of 64 bytes, the sixth of 44), the
' same record and block list as FlexTREND1700, whose layout these follow.
Partial Public Class VetT2
    Inherits Device

    ''' <summary>
    ''' With False, decodes the raw record into Saved. With True, copies Saved into Value for every
    ''' parameter, whatever its type.
    ''' </summary>
    Public Overrides Sub WritePatientData(ByVal ChangeSavedValues As Boolean, ByVal PatientRawData As Byte())
        ' This local hides the class field of the same name, so decoding never changes the stored
        ' record.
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
                    ' String fields are built by appending, so they must start empty. Numeric
                    ' fields are simply overwritten.
                    If PatientPara(Bytez).DataTyp = DataTypes.Str Then PatientPara(Bytez).Saved = ""
                Next
                PatientData = PatientRawData
                Bytec = 0
                For Bytez = 0 To 31
                    ' Text is stored as 16-bit little-endian characters, 32 characters (64 bytes)
                    ' per field. Zero characters are skipped rather than ending the text.
                    Bytetemp3 = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not Bytetemp3 = 0 Then PatientPara(0).Saved = PatientPara(0).Saved & ChrW(Bytetemp3)
                    Bytec = Bytec + 2
                Next
                ' RTrim removes only trailing spaces. The zero characters were already dropped.
                PatientPara(0).Saved = RTrim(PatientPara(0).Saved)
                Bytec = 64
                For Bytez = 0 To 31
                    Bytetemp3 = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not Bytetemp3 = 0 Then PatientPara(1).Saved = PatientPara(1).Saved & ChrW(Bytetemp3)
                    Bytec = Bytec + 2
                Next
                PatientPara(1).Saved = RTrim(PatientPara(1).Saved)
                Bytec = 128
                For Bytez = 0 To 31
                    Bytetemp3 = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not Bytetemp3 = 0 Then PatientPara(2).Saved = PatientPara(2).Saved & ChrW(Bytetemp3)
                    Bytec = Bytec + 2
                Next
                PatientPara(2).Saved = RTrim(PatientPara(2).Saved)
                Bytec = 192
                For Bytez = 0 To 31
                    Bytetemp3 = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not Bytetemp3 = 0 Then PatientPara(3).Saved = PatientPara(3).Saved & ChrW(Bytetemp3)
                    Bytec = Bytec + 2
                Next
                PatientPara(3).Saved = RTrim(PatientPara(3).Saved)

                Bytec = 256
                For Bytez = 0 To 31
                    Bytetemp3 = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not Bytetemp3 = 0 Then PatientPara(4).Saved = PatientPara(4).Saved & ChrW(Bytetemp3)
                    Bytec = Bytec + 2
                Next
                PatientPara(4).Saved = RTrim(PatientPara(4).Saved)
                Bytec = 320
                ' This field holds only 16 characters, bytes 320 to 351.
                For Bytez = 0 To 15
                    Bytetemp3 = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not Bytetemp3 = 0 Then PatientPara(5).Saved = PatientPara(5).Saved & ChrW(Bytetemp3)
                    Bytec = Bytec + 2
                Next
                PatientPara(5).Saved = RTrim(PatientPara(5).Saved)
                'Patientenart
                Bytec = 352
                PatientPara(6).Saved = CLng(PatientData(Bytec))
                'Geburtsdatum
                Bytec = 353
                Bytetemp0 = PatientData(Bytec)
                Bytetemp1 = PatientData(Bytec + 1)
                Bytetemp2 = PatientData(Bytec + 2) + PatientData(Bytec + 3) * 256
                ' All four bytes at zero give 0. Otherwise bytes 1, 2 and word 3 give 3 * 65536 +
                ' 2 * 256 + 1 = 197121.
                If Bytetemp0 = 0 And Bytetemp1 = 0 And Bytetemp2 = 0 Then
                    PatientPara(7).Saved = 0
                Else
                    PatientPara(7).Saved = Bytetemp2 * CLng(65536) + Bytetemp1 * 256 + Bytetemp0
                End If
                'ID
                Bytec = 357
                PatientPara(8).Saved = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                'Geschlecht
                Bytec = 359
                PatientPara(9).Saved = PatientData(Bytec)

                'Größe
                Bytec = 360
                BCounter = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                PatientPara(10).Saved = BCounter
                'Gewicht
                Bytec = 362
                BCounter = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                PatientPara(11).Saved = BCounter

                'Adresse
                Bytec = 364
                For Bytez = 0 To 31
                    BCounter = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not BCounter = 0 Then PatientPara(12).Saved = PatientPara(12).Saved & ChrW(BCounter)
                    Bytec = Bytec + 2
                Next
                PatientPara(12).Saved = RTrim(PatientPara(12).Saved)
                Bytec = 428
                For Bytez = 0 To 31
                    BCounter = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not BCounter = 0 Then PatientPara(13).Saved = PatientPara(13).Saved & ChrW(BCounter)
                    Bytec = Bytec + 2
                Next
                PatientPara(13).Saved = RTrim(PatientPara(13).Saved)
                'ID-Daten
                Bytec = 492
                For Bytez = 0 To 31
                    BCounter = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not BCounter = 0 Then PatientPara(14).Saved = PatientPara(14).Saved & ChrW(BCounter)
                    Bytec = Bytec + 2
                Next
                PatientPara(14).Saved = RTrim(PatientPara(14).Saved)
                'Bezeichnung
                Bytec = 556
                ' 1024 characters from byte 556 end at byte 2603, the last index checked in
                ' ReadPatientData.
                For Bytez = 0 To 1023
                    BCounter = PatientData(Bytec) + PatientData(Bytec + 1) * 256
                    If Not BCounter = 0 Then PatientPara(15).Saved = PatientPara(15).Saved & ChrW(BCounter)
                    Bytec = Bytec + 2
                Next
                PatientPara(15).Saved = RTrim(PatientPara(15).Saved)

            Else
                ' Kopieren der Daten aus .Saved nach .Value
                For Bytec = 0 To UBound(PatientPara)
                    PatientPara(Bytec).Value = PatientPara(Bytec).Saved
                Next
            End If

        Catch ex As Exception
            If Debugvar Then ErrorMessage("WritePatientData, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Sub

    ''' <summary>
    ''' Replaces ParaSend with a 2604-byte buffer, the same size as a patient record. This
    ''' overwrites the buffer built by IniParaSend.
    ''' </summary>
    Public Overrides Function IniPatientSend()
        Dim BCounter As Long
        Dim ByLen As Long

        Try
            ByLen = 2603
            ReDim ParaSend(ByLen)

            For BCounter = 0 To 352
                ParaSend(BCounter) = &HFF
            Next

            For BCounter = 353 To 356
                ' Only index 356 is divisible by 4 here. It is the high byte of the birth-date
                ' word read at 353 to 356.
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

    ' Object WritePatientSend
    ' ----------------------
    ' only writes vars into ParaSend
    Public Overrides Function WritePatientSend() As Object

        ' ParaSend byte layout: names at 0, 64 and 128; charge fields at 192 and 256, plus a
        ' 32-byte one at 320; ID at 352; birth date 353-356; birth weight 357-358; breed 359;
        ' CrPLim 360-361; FetLim 362-363; remark 1 at 364; parameters 13 and 14 at 428 and 492;
        ' remark 2 from 556 through 2603. Text is UTF-16 little-endian and padded with zeros.
        Dim index As Long
        Dim text As String
        Dim wordValue As Long
        Dim highWord As Integer
        Dim midByte As Integer
        Dim offset As Long
        Dim lowByte As Integer

       Try

            Dim field As Long
            Dim pos As Long

            ' Patientenparameter 1 - 6
            PatientPara(0).Value = RTrim$(PatientPara(0).Value)
            PatientPara(1).Value = RTrim$(PatientPara(1).Value)
            PatientPara(2).Value = RTrim$(PatientPara(2).Value)
            PatientPara(3).Value = RTrim$(PatientPara(3).Value)
            PatientPara(4).Value = RTrim$(PatientPara(4).Value)
            PatientPara(5).Value = RTrim$(PatientPara(5).Value)
            PatientPara(12).Value = RTrim$(PatientPara(12).Value)
            PatientPara(13).Value = RTrim$(PatientPara(13).Value)
            PatientPara(14).Value = RTrim$(PatientPara(14).Value)
            PatientPara(15).Value = RTrim$(PatientPara(15).Value)
            offset = 0

            For field = 0 To 2
                ' The Select Case must set index on every pass, because the character loop below
                ' reuses index as its counter.
                Select Case field
                Case 0
                    index = 0
                Case 1
                    index = 1
                Case 2
                    index = 2
                End Select

                ' Only fields flagged as changed are written. All other bytes of ParaSend keep
                ' whatever they held before.
                If PatientPara(index).Changed = 1 Then
                    pos = 0
                    text = PatientPara(index).Value

                    For index = 0 To Len(text) - 1
                        If index = 0 Then
                            wordValue = AscW(Left$(text, 1))
                            ' The low byte goes first. AscW of U+20AC is 8364, which gives 172 and
                            ' then 32.
                            ParaSend(offset + pos) = wordValue Mod 256
                            ParaSend(offset + pos + 1) = wordValue \ 256
                        Else
                            wordValue = AscW(Mid$(text, index + 1, 1))
                            ParaSend(offset + pos) = wordValue Mod 256
                            ParaSend(offset + pos + 1) = wordValue \ 256
                        End If

                        pos = pos + 2
                    Next index

                    ' Pads with zero characters up to 32 characters, filling the 64-byte slot.
                    For index = Len(text) To 31
                        ParaSend(offset + pos) = 0
                        ParaSend(offset + pos + 1) = 0
                        pos = pos + 2
                    Next index
                End If

                ' The offset advances even when the field is unchanged, so every slot keeps a
                ' fixed position.
                offset = offset + 64
            Next field

            'Charge
            offset = 192

            For field = 5 To 7
                Select Case field
                Case 5
                    index = 3
                Case 6
                    index = 4
                Case 7
                    index = 5
                End Select
                If PatientPara(index).Changed = 1 Then
                    pos = 0
                    text = PatientPara(index).Value

                    For index = 0 To Len(text) - 1
                        If index = 0 Then
                            wordValue = AscW(Left$(text, 1))
                            ParaSend(offset + pos) = wordValue Mod 256
                            ParaSend(offset + pos + 1) = wordValue \ 256
                        Else
                            wordValue = AscW(Mid$(text, index + 1, 1))
                            ParaSend(offset + pos) = wordValue Mod 256
                            ParaSend(offset + pos + 1) = wordValue \ 256
                        End If

                        pos = pos + 2
                    Next index

                    If field <> 7 Then
                        For index = Len(text) To 31
                            ParaSend(offset + pos) = 0
                            ParaSend(offset + pos + 1) = 0
                            pos = pos + 2
                        Next index
                    Else
                        ' The third charge field (index 5) holds only 16 characters, or 32 bytes,
                        ' so the ID lands at 352.
                        For index = Len(text) To 15
                            ParaSend(offset + pos) = 0
                            ParaSend(offset + pos + 1) = 0
                            pos = pos + 2
                        Next index
                    End If

                End If

                If field <> 7 Then
                    offset = offset + 64
                Else
                    offset = offset + 32
                End If
            Next field

            'ID
            offset = 352
            index = 6
            If PatientPara(index).Changed = 1 Then
                ' An ID outside Min..Max is replaced by the default. Only a single byte is sent.
                If PatientPara(index).Value >= PatientPara(index).Min And PatientPara(index).Value <= PatientPara(index).Max Then
                    ParaSend(offset) = CLng(PatientPara(index).Value)
                Else
                    ParaSend(offset) = CByte(PatientPara(index).Def)
                End If
            End If

            'Geburtsdatum
            offset = 353
            index = 7
            If PatientPara(index).Changed = 1 Then
                If PatientPara(index).Value <> 0 Then
                    ' Four bytes, least significant first: 74565 gives 69, 35, 1, 0.
                    lowByte = CInt(PatientPara(index).Value And 255)
                    midByte = CInt((PatientPara(index).Value \ 256 And 255))
                    highWord = CInt(PatientPara(index).Value \ 65536)
                    ParaSend(offset) = CByte(lowByte)
                    ParaSend(offset + 1) = CByte(midByte)
                    ParaSend(offset + 2) = CByte(highWord Mod 256)
                    ParaSend(offset + 3) = CByte(highWord \ 256)
                Else
                    ParaSend(offset) = 0
                    ParaSend(offset + 1) = 0
                    ParaSend(offset + 2) = 0
                    ParaSend(offset + 3) = 0
                End If
            End If

            'Geburtsgewicht
            offset = 357
            index = 8
            If PatientPara(index).Changed = 1 Then
                If PatientPara(index).Value = 0 Then
                    ParaSend(offset) = 0
                    ParaSend(offset + 1) = 0
                Else
                    wordValue = PatientPara(index).Value
                    ' Little-endian word: 3500 gives 172 and then 13.
                    ParaSend(offset) = wordValue Mod 256
                    ParaSend(offset + 1) = wordValue \ 256
                End If
            End If

            'Rasse
            offset = 359
            index = 9
            If PatientPara(index).Changed = 1 Then
                If PatientPara(index).Value = 0 Then
                    ParaSend(offset) = 0
                Else
                    ' Breed takes one byte.
                    ParaSend(offset) = PatientPara(index).Value
                End If
            End If

            'CrPLim
            offset = 360
            index = 10
            If PatientPara(index).Changed = 1 Then
                If PatientPara(index).Value = 0 Then
                    ParaSend(offset) = 0
                    ParaSend(offset + 1) = 0
                Else
                    wordValue = PatientPara(index).Value
                    ParaSend(offset) = wordValue Mod 256
                    ParaSend(offset + 1) = wordValue \ 256
                End If
            End If

            'FetLim
            offset = 362
            index = 11
            If PatientPara(index).Changed = 1 Then
                If PatientPara(index).Value = 0 Then
                    ParaSend(offset) = 0
                    ParaSend(offset + 1) = 0
                Else
                    wordValue = PatientPara(index).Value
                    ParaSend(offset) = wordValue Mod 256
                    ParaSend(offset + 1) = wordValue \ 256
                End If
            End If

            ' Bemerkung 1
            offset = 364
            index = 12
            If PatientPara(index).Changed = 1 Then
                pos = 0
                text = PatientPara(index).Value

                For index = 0 To Len(text) - 1
                    If index = 0 Then
                        wordValue = AscW(Left$(text, 1))
                        ParaSend(offset + pos) = wordValue Mod 256
                        ParaSend(offset + pos + 1) = wordValue \ 256
                    Else
                        wordValue = AscW(Mid$(text, index + 1, 1))
                        ParaSend(offset + pos) = wordValue Mod 256
                        ParaSend(offset + pos + 1) = wordValue \ 256
                    End If

                    pos = pos + 2
                Next index

                For index = Len(text) To 31
                    ParaSend(offset + pos) = 0
                    ParaSend(offset + pos + 1) = 0
                    pos = pos + 2
                Next index
            End If

            ' Patientenparameter 13 - 14
            offset = 428

            For field = 13 To 14
                Select Case field
                Case 13
                    index = 13
                Case 14
                    index = 14
                End Select

                If PatientPara(index).Changed = 1 Then
                    pos = 0
                    text = PatientPara(index).Value

                    For index = 0 To Len(text) - 1
                        If index = 0 Then
                            wordValue = AscW(Left$(text, 1))
                            ParaSend(offset + pos) = wordValue Mod 256
                            ParaSend(offset + pos + 1) = wordValue \ 256
                        Else
                            wordValue = AscW(Mid$(text, index + 1, 1))
                            ParaSend(offset + pos) = wordValue Mod 256
                            ParaSend(offset + pos + 1) = wordValue \ 256
                        End If

                        pos = pos + 2
                    Next index

                    For index = Len(text) To 31
                        ParaSend(offset + pos) = 0
                        ParaSend(offset + pos + 1) = 0
                        pos = pos + 2
                    Next index
                End If

                ' Parameter 13 starts at 428 and parameter 14 at 492. Both end before remark 2 at
                ' 556.
                offset = offset + 64
            Next field


            ' Bemerkung 2
            offset = 556
            pos = 0
            index = 15
            If PatientPara(index).Changed = 1 Then
                text = PatientPara(index).Value

                For index = 0 To Len(text) - 1
                    If index = 0 Then
                        wordValue = AscW(Left$(text, 1))
                        ParaSend(offset + pos) = wordValue Mod 256
                        ParaSend(offset + pos + 1) = wordValue \ 256
                    Else
                        wordValue = AscW(Mid$(text, index + 1, 1))
                        ParaSend(offset + pos) = wordValue Mod 256
                        ParaSend(offset + pos + 1) = wordValue \ 256
                    End If

                    pos = pos + 2
                Next index

                ' Remark 2 pads to 1024 characters, or 2048 bytes, ending at 2603.
                For index = Len(text) To 1023
                    ParaSend(offset + pos) = 0
                    ParaSend(offset + pos + 1) = 0
                    pos = pos + 2
                Next index
            End If

       Catch Ex As Exception
            ' The error is reported only when Debugvar is set. Bytes written before the failure
            ' stay in ParaSend.
            If Debugvar Then Deklarationen.ErrorMessage("WritePatientSend, " & Ex.ToString, "AutoTREND.vb")

        End Try

    End Function

End Class
