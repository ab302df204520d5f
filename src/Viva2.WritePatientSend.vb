' Packs patient parameters from Device.PatientPara into fixed byte offsets of the ParaSend buffer,
' and handles the accept-patient-data action. WritePatientSend first right-trims the named text
' fields, then walks the parameter indices in a fixed order. Text is written as two bytes per
' character, low byte first, and zero-padded to a fixed width; numbers are written as
' little-endian bytes. Each block's offset is fixed whether or not it is written, so a parameter
' not marked Changed leaves its bytes in ParaSend as they were. AcceptPatientDataClicked calls
' SendPatientData only when the current device is online and no realtime request is running, and
' otherwise shows a message or offers MnuASearch_Click.
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog

Partial Public Class Viva2
    Inherits MonoLevel

    ''' <summary>
    ''' Declared without a return type and with no Return, so it returns Nothing; its only output is
    ''' the bytes written into ParaSend.
    ''' </summary>
    Public Overrides Function WritePatientSend()
        Try
            ' RTrim drops trailing spaces so they are not encoded as characters. The trimmed
            ' strings are stored back into PatientPara, so callers see the trimmed values after
            ' this call. Only the fields named in these lines are trimmed.
            Device.PatientPara(PatientNames.ID).Value = RTrim(Device.PatientPara(PatientNames.ID).Value)
            Device.PatientPara(PatientNames.LastName).Value = RTrim(Device.PatientPara(PatientNames.LastName).Value)
            Device.PatientPara(PatientNames.FirstName).Value = RTrim(Device.PatientPara(PatientNames.FirstName).Value)
            Device.PatientPara(PatientNames.Street).Value = RTrim(Device.PatientPara(PatientNames.Street).Value)
            Device.PatientPara(PatientNames.City).Value = RTrim(Device.PatientPara(PatientNames.City).Value)
            Device.PatientPara(PatientNames.Zip).Value = RTrim(Device.PatientPara(PatientNames.Zip).Value)

            Device.PatientPara(PatientNames.Phone).Value = RTrim(Device.PatientPara(PatientNames.Phone).Value)
            Device.PatientPara(PatientNames.Insurance).Value = RTrim(Device.PatientPara(PatientNames.Insurance).Value)
            Device.PatientPara(PatientNames.Physician).Value = RTrim(Device.PatientPara(PatientNames.Physician).Value)
            Device.PatientPara(PatientNames.Comment).Value = RTrim(Device.PatientPara(PatientNames.Comment).Value)

            ' PatientNum holds the running byte offset into ParaSend, FacilityLen the byte offset
            ' within the current field, FacilityPos the character position, and PC the PatientPara
            ' index being packed.
            Dim PatientNum As Long
            Dim PC As Long
            Dim Facility, FacilityLen, FacilityPos As Long

            Dim SplitHelp As String
            Dim HelpVal As Long

            'ID Nummer 
            PatientNum = 0
            ' Indices 0 to 2 each get a 64-byte slot, at offsets 0, 64 and 128. The Select maps
            ' Facility one-to-one onto PC.
            For Facility = 0 To 2
                Select Case Facility
                    Case 0 : PC = 0
                    Case 1 : PC = 1
                    Case 2 : PC = 2
                End Select
                ' Only parameters flagged Changed = 1 are written. Offset 59 still advances
                ' PatientNum, so later fields keep their fixed positions.
                If Device.PatientPara(PC).Changed = 1 Then
                    FacilityLen = 0
                    ' Left caps the text at 32 characters, which is 64 bytes at two bytes per
                    ' character, so it cannot run into the next slot.
                    SplitHelp = Left(Device.PatientPara(PC).Value, 32)
                    For FacilityPos = 0 To Len(SplitHelp) - 1
                        Select Case FacilityPos
                            Case 0
                                ' Both branches write the same character, since Left(s, 1) equals
                                ' Mid(s, 1, 1). AscW gives the UTF-16 code, which is split low
                                ' byte then high byte: for example, 8364 gives 8364 Mod 256 = 172
                                ' and then 8364 \ 256 = 32.
                                HelpVal = AscW(Left(SplitHelp, 1))
                                ParaSend(PatientNum + FacilityLen) = HelpVal Mod 256
                                ParaSend(PatientNum + FacilityLen + 1) = HelpVal \ 256
                            Case Else
                                HelpVal = AscW(Mid(SplitHelp, FacilityPos + 1, 1))
                                ParaSend(PatientNum + FacilityLen) = HelpVal Mod 256
                                ParaSend(PatientNum + FacilityLen + 1) = HelpVal \ 256
                        End Select
                        FacilityLen += 2
                    Next FacilityPos
                    ' Zero-fills the rest of the slot. For a 5-character value, 10 bytes are
                    ' written above, and positions 5 to 31 add 27 zero pairs (54 bytes), for a
                    ' total of 64.
                    For FacilityPos = Len(SplitHelp) To 31
                        ParaSend(PatientNum + FacilityLen) = 0
                        ParaSend(PatientNum + FacilityLen + 1) = 0
                        FacilityLen += 2
                    Next FacilityPos
                End If
                PatientNum += 64
            Next Facility

            'Name, Vorname, Geburtstag 195 
            PatientNum = 192
            ' Facility 5 to 7 maps to PC 3 to 5, at offsets 192, 256 and 320. The last one, index
            ' 5, is only 16 characters (32 bytes) wide.
            For Facility = 5 To 7
                Select Case Facility
                    Case 5 : PC = 3
                    Case 6 : PC = 4
                    Case 7 : PC = 5
                End Select
                If Device.PatientPara(PC).Changed = 1 Then
                    FacilityLen = 0
                    ' Index 5 is cut to 16 characters, and the other two to 32, matching the slot
                    ' widths padded below.
                    SplitHelp = Left(Device.PatientPara(PC).Value, If(Facility <> 7, 32, 16))
                    For FacilityPos = 0 To Len(SplitHelp) - 1
                        Select Case FacilityPos
                            Case 0
                                HelpVal = AscW(Left(SplitHelp, 1))
                                ParaSend(PatientNum + FacilityLen) = HelpVal Mod 256
                                ParaSend(PatientNum + FacilityLen + 1) = HelpVal \ 256
                            Case Else
                                HelpVal = AscW(Mid(SplitHelp, FacilityPos + 1, 1))
                                ParaSend(PatientNum + FacilityLen) = HelpVal Mod 256
                                ParaSend(PatientNum + FacilityLen + 1) = HelpVal \ 256
                        End Select
                        FacilityLen += 2
                    Next FacilityPos
                    ' Pads to 32 characters for indices 3 and 4, and to 16 for index 5, so each
                    ' slot is filled completely.
                    If Facility <> 7 Then
                        For FacilityPos = Len(SplitHelp) To 31
                            ParaSend(PatientNum + FacilityLen) = 0
                            ParaSend(PatientNum + FacilityLen + 1) = 0
                            FacilityLen += 2
                        Next FacilityPos
                    Else
                        For FacilityPos = Len(SplitHelp) To 15
                            ParaSend(PatientNum + FacilityLen) = 0
                            ParaSend(PatientNum + FacilityLen + 1) = 0
                            FacilityLen += 2
                        Next FacilityPos
                    End If
                End If
                ' Advances 192 to 256 to 320 and then by 32 to 352, where the single-byte field
                ' below starts.
                If Facility <> 7 Then
                    PatientNum += 64
                Else
                    PatientNum = PatientNum + 32
                End If
            Next Facility

            'Geschlecht 58
            PatientNum = 352
            ' Index 6 is one byte at offset 352. A value outside Min..Max is replaced by Def. A
            ' value above 255 makes CByte raise OverflowException, which ends the packing through
            ' the Catch.
            PC = 6
            If Device.PatientPara(PC).Changed = 1 Then
                If (Device.PatientPara(PC).Value >= Device.PatientPara(PC).Min And Device.PatientPara(PC).Value <= Device.PatientPara(PC).Max) Then
                    ParaSend(PatientNum) = CByte(CLng(Device.PatientPara(PC).Value))
                Else
                    ParaSend(PatientNum) = CByte(Device.PatientPara(PC).Def)
                End If
            End If

            'Größe 59
            PatientNum = 353
            ' Index 7 takes four bytes at 353 to 356, lowest first. For example, 70000 gives 70000
            ' And 255 = 112, (70000 \ 256) And 255 = 17, and 70000 \ 65536 = 1, so the bytes are
            ' 112, 17, 1, 0.
            PC = 7
            If Device.PatientPara(PC).Changed = 1 Then
                If Device.PatientPara(PC).Value <> 0 Then
                    Dim Height1, Height2, Height3 As Integer
                    Height1 = Device.PatientPara(PC).Value And 255
                    Height2 = (Device.PatientPara(PC).Value \ 256) And 255
                    Height3 = Device.PatientPara(PC).Value \ 65536
                    ParaSend(PatientNum) = CByte(Height1)
                    ParaSend(PatientNum + 1) = CByte(Height2)
                    ParaSend(PatientNum + 2) = CByte((Height3 Mod 256))
                    ParaSend(PatientNum + 3) = CByte(Height3 \ 256)
                Else
                    ParaSend(PatientNum) = 0
                    ParaSend(PatientNum + 1) = 0
                    ParaSend(PatientNum + 2) = 0
                    ParaSend(PatientNum + 3) = 0
                End If
            End If

            'Monat 61 
            PatientNum = 357
            ' Index 8 is two bytes at 357 and 358, low byte first. For example, 300 gives 44 and
            ' 1. The zero branch writes the same bytes the arithmetic would.
            PC = 8
            If Device.PatientPara(PC).Changed = 1 Then
                If Device.PatientPara(PC).Value = 0 Then
                    ParaSend(PatientNum) = 0
                    ParaSend(PatientNum + 1) = 0
                Else
                    HelpVal = Device.PatientPara(PC).Value
                    ParaSend(PatientNum) = HelpVal Mod 256
                    ParaSend(PatientNum + 1) = HelpVal \ 256
                End If
            End If

            'Jahr 62 
            PatientNum = 359
            ' Index 9 is a single byte at 359. Values above 255 overflow CByte and end the packing
            ' in the Catch.
            PC = 9
            If Device.PatientPara(PC).Changed = 1 Then
                If Device.PatientPara(PC).Value = 0 Then
                    ParaSend(PatientNum) = 0
                Else
                    ParaSend(PatientNum) = CByte(Device.PatientPara(PC).Value)
                End If
            End If

            'Durchmesser (Parasternalis) 63 
            PatientNum = 360
            ' Index 10 uses two bytes at 360 and 361, encoded the same way as index 8.
            PC = 10
            If Device.PatientPara(PC).Changed = 1 Then
                If Device.PatientPara(PC).Value = 0 Then
                    ParaSend(PatientNum) = 0
                    ParaSend(PatientNum + 1) = 0
                Else
                    HelpVal = Device.PatientPara(PC).Value
                    ParaSend(PatientNum) = HelpVal Mod 256
                    ParaSend(PatientNum + 1) = HelpVal \ 256
                End If
            End If

            'Durchmesser (Apicalis) 64 
            PatientNum = 362
            ' Index 11 uses two bytes at 362 and 363. The next block starts right after, at 364.
            PC = 11
            If Device.PatientPara(PC).Changed = 1 Then
                If Device.PatientPara(PC).Value = 0 Then
                    ParaSend(PatientNum) = 0
                    ParaSend(PatientNum + 1) = 0
                Else
                    HelpVal = Device.PatientPara(PC).Value
                    ParaSend(PatientNum) = HelpVal Mod 256
                    ParaSend(PatientNum + 1) = HelpVal \ 256
                End If
            End If

            'Gruppenname 66 
            PatientNum = 364
            ' Index 12 is a 32-character, 64-byte text slot at 364 to 427, encoded like the name
            ' fields.
            PC = 12
            If Device.PatientPara(PC).Changed = 1 Then
                FacilityLen = 0
                SplitHelp = Left(Device.PatientPara(PC).Value, 32)
                For FacilityPos = 0 To Len(SplitHelp) - 1
                    Select Case FacilityPos
                        Case 0
                            HelpVal = AscW(Left(SplitHelp, 1))
                            ParaSend(PatientNum + FacilityLen) = HelpVal Mod 256
                            ParaSend(PatientNum + FacilityLen + 1) = HelpVal \ 256
                        Case Else
                            HelpVal = AscW(Mid(SplitHelp, FacilityPos + 1, 1))
                            ParaSend(PatientNum + FacilityLen) = HelpVal Mod 256
                            ParaSend(PatientNum + FacilityLen + 1) = HelpVal \ 256
                    End Select
                    FacilityLen += 2
                Next FacilityPos
                For FacilityPos = Len(SplitHelp) To 31
                    ParaSend(PatientNum + FacilityLen) = 0
                    ParaSend(PatientNum + FacilityLen + 1) = 0
                    FacilityLen += 2
                Next FacilityPos
            End If

            'MedA/MedB
            PatientNum = 428
            ' Indices 13 and 14 are 64-byte text slots at 428 and 492. Together they end at 556,
            ' where index 15 begins.
            For Facility = 13 To 14
                Select Case Facility
                    Case 13 : PC = 13
                    Case 14 : PC = 14
                End Select
                If Device.PatientPara(PC).Changed = 1 Then
                    FacilityLen = 0
                    SplitHelp = Left(Device.PatientPara(PC).Value, 32)
                    For FacilityPos = 0 To Len(SplitHelp) - 1
                        Select Case FacilityPos
                            Case 0
                                HelpVal = AscW(Left(SplitHelp, 1))
                                ParaSend(PatientNum + FacilityLen) = HelpVal Mod 256
                                ParaSend(PatientNum + FacilityLen + 1) = HelpVal \ 256
                            Case Else
                                HelpVal = AscW(Mid(SplitHelp, FacilityPos + 1, 1))
                                ParaSend(PatientNum + FacilityLen) = HelpVal Mod 256
                                ParaSend(PatientNum + FacilityLen + 1) = HelpVal \ 256
                        End Select
                        FacilityLen += 2
                    Next FacilityPos
                    For FacilityPos = Len(SplitHelp) To 31
                        ParaSend(PatientNum + FacilityLen) = 0
                        ParaSend(PatientNum + FacilityLen + 1) = 0
                        FacilityLen += 2
                    Next FacilityPos
                End If
                PatientNum = PatientNum + 64
            Next Facility

            'MedC
            PatientNum = 556
            ' Index 15 starts at 556 and is padded out to 1024 characters (2048 bytes). Here
            ' FacilityLen is reset before the Changed check rather than inside it.
            FacilityLen = 0
            PC = 15
            If Device.PatientPara(PC).Changed = 1 Then
                SplitHelp = Device.PatientPara(PC).Value
                For FacilityPos = 0 To Len(SplitHelp) - 1
                    Select Case FacilityPos
                        Case 0
                            HelpVal = AscW(Left(SplitHelp, 1))
                            ParaSend(PatientNum + FacilityLen) = HelpVal Mod 256
                            ParaSend(PatientNum + FacilityLen + 1) = HelpVal \ 256
                        Case Else
                            HelpVal = AscW(Mid(SplitHelp, FacilityPos + 1, 1))
                            ParaSend(PatientNum + FacilityLen) = HelpVal Mod 256
                            ParaSend(PatientNum + FacilityLen + 1) = HelpVal \ 256
                    End Select
                    FacilityLen += 2
                Next FacilityPos
                ' Padding runs only while the text is shorter than 1024 characters. For an empty
                ' value it writes all 2048 zero bytes.
                For FacilityPos = Len(SplitHelp) To 1023
                    ParaSend(PatientNum + FacilityLen) = 0
                    ParaSend(PatientNum + FacilityLen + 1) = 0
                    FacilityLen += 2
                Next FacilityPos
            End If

        Catch ex As Exception
            ' Any exception stops packing midway, so ParaSend can be partly updated. The error
            ' is always logged, and shown only when Debugvar is set.
            log.Error("error in Method WritePatientSend", ex)
            If Debugvar = True Then ErrorMessage("WritePatientSend, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function

    ''' <summary>
    ''' Entry point for accepting patient data. Whether it sends depends on the device's online
    ''' state and on whether a realtime request is active.
    ''' </summary>
    Public Overrides Function AcceptPatientDataClicked()
        Try
            ' Sending is attempted only when the current device reports OnlineState.ONLINE.
            If DeviceModel.getInstance.CurrentDevice.OnlineState = devicedef.OnlineState.ONLINE Then
                ' While a realtime request is running, nothing is sent and the DataLng(23) text is
                ' shown instead.
                If Not DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning Then
                    SendPatientData()
                Else
                    MsgBox(PRFrmMain.DataLng(23), , ProgName)
                End If
            Else
                ' When offline, two IniLng texts are shown on separate lines as a Yes/No question.
                ' Only Yes calls MnuASearch_Click, passing Nothing for both the sender and the
                ' event arguments.
                If MsgBox(PRFrmMain.IniLng(7) & vbNewLine & PRFrmMain.IniLng(25), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                    PRFrmMain.MnuASearch_Click(Nothing, Nothing)
                End If
            End If
        Catch ex As Exception
            ' Exceptions here are only logged. Unlike WritePatientSend, there is no
            ' Debugvar-controlled message.
            log.Error("error in Method AcceptPatientDataClicked", ex)
        End Try
    End Function

End Class
