' Packs edited patient record fields into the shared ParaSend byte buffer at fixed offsets, and
' handles the user's request to send patient data to the device. WritePatientRecordSend trims the
' text entries of PatientPara. It then writes each entry whose Changed flag is 1 into its slot:
' text as two-byte little-endian character codes zero-padded to the slot width, and numbers as
' one, two or four little-endian bytes. An entry that is not flagged leaves its bytes in ParaSend
' as they were, while the offsets still advance, so every field keeps a fixed position.
' AcceptPatientDataClicked calls SendPatientData only when the current device is online and no
' realtime run is active; otherwise it shows a notice or offers a device search.
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog

Partial Public Class FlexTREND1700
Inherits Device


    ' Object WritePatientSend
    ' ----------------------
    ' only writes vars into ParaSend
    Public Shared Function WritePatientRecordSend() As Object

        ' index is used both as the PatientPara entry number and as the character counter inside
        ' each text loop, so every block sets it again before reading PatientPara(index).
        Dim index As Long
        Dim text As String
        Dim wordValue As Long
        Dim highWord As Integer
        Dim midByte As Integer
        ' offset is the byte position in ParaSend where the current slot starts; pos, declared
        ' below, is the byte position inside that slot.
        Dim offset As Long
        Dim lowByte As Integer

       Try

            Dim field As Long
            Dim pos As Long

            ' Patientenparameter 1 - 6
            PatientPara(PatientNames.ID).Value = RTrim$(PatientPara(PatientNames.ID).Value)
            ' Trailing spaces are stripped and stored back in PatientPara, so they are not encoded
            ' as characters or counted against the slot width.
            PatientPara(PatientNames.LastName).Value = RTrim$(PatientPara(PatientNames.LastName).Value)
            PatientPara(PatientNames.FirstName).Value = RTrim$(PatientPara(PatientNames.FirstName).Value)
            PatientPara(PatientNames.Street).Value = RTrim$(PatientPara(PatientNames.Street).Value)
            PatientPara(PatientNames.City).Value = RTrim$(PatientPara(PatientNames.City).Value)
            PatientPara(PatientNames.Zip).Value = RTrim$(PatientPara(PatientNames.Zip).Value)
            PatientPara(PatientNames.Phone).Value = RTrim$(PatientPara(PatientNames.Phone).Value)
            PatientPara(PatientNames.Insurance).Value = RTrim$(PatientPara(PatientNames.Insurance).Value)
            PatientPara(PatientNames.Physician).Value = RTrim$(PatientPara(PatientNames.Physician).Value)
            PatientPara(PatientNames.Comment).Value = RTrim$(PatientPara(PatientNames.Comment).Value)
            offset = 0

            ' Entries 0, 1 and 2 take 64-byte slots at offsets 0, 64 and 128; the Select maps the
            ' loop counter to the entry number, which is the same value here.
            For field = 0 To 2
                Select Case field
                Case 0
                    index = 0
                Case 1
                    index = 1
                Case 2
                    index = 2
                End Select

                If PatientPara(index).Changed = 1 Then
                    pos = 0
                    text = PatientPara(index).Value

                    ' Each character is written as its AscW code, low byte first. Left$ and
                    ' Mid$(text, index + 1, 1) both pick the character at the zero-based index,
                    ' because Mid$ counts from 1. For "Anna", 'A' (65) gives bytes 65, 0, and the
                    ' four characters fill bytes 0 to 7 of the slot.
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

                    ' Zero-fills the rest of the 32-character slot: "Anna" gets 28 padding
                    ' characters, which is 56 zero bytes, making 64. A text of 32 or more
                    ' characters gets no padding.
                    For index = Len(text) To 31
                        ParaSend(offset + pos) = 0
                        ParaSend(offset + pos + 1) = 0
                        pos = pos + 2
                    Next index
                End If

                ' The offset advances even when the entry is unchanged, so later fields stay at
                ' fixed positions.
                offset = offset + 64
            Next field

            'Charge
            offset = 192

            ' Loop counters 5 to 7 map to entries 3, 4 and 5 at offsets 192, 256 and 320. Entry 5
            ' has a 16-character, 32-byte slot, so this block ends at 352.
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

                    ' Entries 3 and 4 are padded to 32 characters, entry 5 only to 16, matching
                    ' the smaller offset step below.
                    If field <> 7 Then
                        For index = Len(text) To 31
                            ParaSend(offset + pos) = 0
                            ParaSend(offset + pos + 1) = 0
                            pos = pos + 2
                        Next index
                    Else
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
                ' Entry 6 is a single byte: a value inside Min..Max is written as it is, otherwise
                ' the entry's Def value is written instead.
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
                    ' Entry 7 is four little-endian bytes. For 1193046 (hex 123456), lowByte is
                    ' 86, midByte 52 and highWord 18, giving the bytes 86, 52, 18, 0.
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
                    ' Two-byte little-endian value: 3250 gives 3250 Mod 256 = 178, then 3250 \ 256
                    ' = 12.
                    wordValue = PatientPara(index).Value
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
                    ' Entry 9 takes the single byte at 359.
                    ParaSend(offset) = PatientPara(index).Value
                End If
            End If

            'CrPLim
            offset = 360
            ' Entries 10 and 11 use the same two-byte layout as entry 8, at offsets 360 and 362.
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
            ' Entry 12 is a 32-character text slot covering bytes 364 to 427, encoded and padded
            ' like the name fields.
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

            ' Entries 13 and 14 take 64-byte slots at 428 and 492, so this block ends at 556.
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

                offset = offset + 64
            Next field


            ' Bemerkung 2
            offset = 556
            ' Entry 15 has a 1024-character slot of 2048 bytes, so a fully written buffer reaches
            ' byte 2603.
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

                For index = Len(text) To 1023
                    ParaSend(offset + pos) = 0
                    ParaSend(offset + pos + 1) = 0
                    pos = pos + 2
                Next index
            End If

       Catch Ex As Exception
            ' An exception stops the packing at that point, and the bytes already written stay in
            ' ParaSend. The error is reported only when Debugvar is set; otherwise it is dropped.
            If Debugvar Then Deklarationen.ErrorMessage("WritePatientSend, " & Ex.ToString, "AutoTREND.vb")

        End Try

    End Function
    
    ''' <summary>
    ''' Branches on the device state. When online and idle, it sends the data. When online with a
    ''' realtime run active, it shows an OK-only notice. When offline, it asks a Yes/No question and
    ''' opens the device search on Yes.
    ''' </summary>
    Public Function AcceptPatientDataClicked()
        Try
            If DeviceModel.getInstance().CurrentDevice.OnlineState = OnlineState.ONLINE Then
                ' Sending is skipped while the regular requester reports IsRealtimeRunning; the
                ' user sees message DataLng(23) instead.
                If not DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then
                       SendPatientData()
                Else
                    MsgBox(PRFrmMain.DataLng(23), 0 + MsgBoxStyle.OkOnly, ProgName)   
                End If
            
            Else
                ' Style 4 selects the Yes/No buttons, and the two IniLng texts are joined by a
                ' line break into one prompt. MnuASearch_Click is called directly, with Nothing
                ' for the sender and the arguments.
                If MsgBox(PRFrmMain.IniLng(7) & vbCrLf & PRFrmMain.IniLng(25), 4 + MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                    PRFrmMain.MnuASearch_Click(Nothing, Nothing)
                End If
            End If

        Catch e As System.Exception
            ' Errors are logged and not rethrown, so the click handler returns normally.
            log.Error("error in Method AcceptPatientDataClicked", e)
       End Try
    End Function
    
End Class
