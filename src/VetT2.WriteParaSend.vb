' Copies edited device parameters from DevicePara into the byte buffer ParaSend, each at a fixed
' offset. Most parameters are written only when their Changed flag is 1, so other bytes keep
' whatever ParaSend already held. Values wider than one byte go in as two bytes, low byte first.
' Some parameters share bytes or form a group, so one change rewrites the whole group. Blocks for
' newer firmware are gated on the current device's SoftwareVersion or RCIprotocolVersion, and any
' exception is logged instead of thrown.
Imports ObdeRa.devicelog

Partial Public Class VetT2
    Inherits Device

#Region " sent Parameter "

#Region " bearbeiten"

    'Beschreibung der Kommunikation:
    'Schreiben des Parameters und Einlesen.
    'Daher wird für jeden Parameter eine feste Ladeprozedur verwendet, damit der bearbeitende Vorgang nicht der Nachvollziehbarkeit des Programmierers zum Opfer fällt.


    Overridable Function WriteParaSend()

        ' One Try covers every write. If a step throws, for example CByte on a value above 255,
        ' the writes before it stay in ParaSend and the ones after it are skipped.
        Try
            Dim UBounds As Long
            Dim i As Long
            Dim j As Byte
            Dim PressChanged As Boolean

            ' Becomes True if any one of the nine pressure or mode parameters was edited.
            PressChanged = False

            UBounds = UBound(DevicePara)

            ' UBound gives the highest index, so the loop visits each DevicePara slot, and Select
            ' Case matches the slot index against the ParaNames group.
            For i = 0 To UBounds

                Select Case i

                    Case ParaNames.StartPress, ParaNames.MinPress, ParaNames.MaxPress, ParaNames.SoftPressAPAP, ParaNames.Mode, ParaNames.PressCPAP, ParaNames.SoftPressCPAP, ParaNames.SoftPressFlex, ParaNames.PressFlex
                        ' Only the exact value 1 counts as changed, here and in every check below.
                        If DevicePara(i).Changed = 1 Then
                            PressChanged = True
                        End If

                End Select

            Next

            ' The whole block is rewritten from current values even if only one member changed.
            ' For example, editing only MinPress also rewrites Mode, the CPAP, APAP and Flex
            ' pressures, and their soft pressures.
            If PressChanged = True Then
                ParaSend(9) = CByte(DevicePara(ParaNames.Mode).Value)
                ' Low byte then high byte. A value of 1000 gives 1000 Mod 256 = 232 in byte 25 and
                ' 1000 \ 256 = 3 in byte 26.
                ParaSend(25) = DevicePara(ParaNames.PressCPAP).Value Mod 256
                ParaSend(26) = DevicePara(ParaNames.PressCPAP).Value \ 256
                ParaSend(27) = DevicePara(ParaNames.SoftPressCPAP).Value Mod 256
                ParaSend(28) = DevicePara(ParaNames.SoftPressCPAP).Value \ 256
                ParaSend(29) = DevicePara(ParaNames.MinPress).Value Mod 256
                ParaSend(30) = DevicePara(ParaNames.MinPress).Value \ 256
                ParaSend(31) = DevicePara(ParaNames.MaxPress).Value Mod 256
                ParaSend(32) = DevicePara(ParaNames.MaxPress).Value \ 256
                ParaSend(33) = DevicePara(ParaNames.StartPress).Value Mod 256
                ParaSend(34) = DevicePara(ParaNames.StartPress).Value \ 256
                ParaSend(35) = DevicePara(ParaNames.SoftPressAPAP).Value Mod 256
                ParaSend(36) = DevicePara(ParaNames.SoftPressAPAP).Value \ 256
                ' The Flex pressures are part of the same group but sit at 159 to 162, apart from
                ' the block at 25 to 36.
                ParaSend(159) = DevicePara(ParaNames.PressFlex).Value Mod 256
                ParaSend(160) = DevicePara(ParaNames.PressFlex).Value \ 256
                ParaSend(161) = DevicePara(ParaNames.SoftPressFlex).Value Mod 256
                ParaSend(162) = DevicePara(ParaNames.SoftPressFlex).Value \ 256
            End If

            If DevicePara(ParaNames.Language).Changed = 1 Then
                ParaSend(8) = CByte(DevicePara(ParaNames.Language).Value)
            End If

            ' AutoActive and AutoState share byte 10, so a change to either rewrites both.
            ' AutoActive goes into bit 7 and AutoState into the low bits: AutoActive 1 with
            ' AutoState 3 gives 128 + 3 = 131.
            If DevicePara(ParaNames.AutoState).Changed = 1 Or DevicePara(ParaNames.AutoActive).Changed = 1 Then
                ParaSend(10) = (DevicePara(ParaNames.AutoActive).Value * 128) + DevicePara(ParaNames.AutoState).Value
            End If

            If DevicePara(ParaNames.LCD).Changed = 1 Then
                ParaSend(14) = CByte(DevicePara(ParaNames.LCD).Value)
            End If

            If DevicePara(ParaNames.MaskTestTime).Changed = 1 Then
                ParaSend(11) = CByte(DevicePara(ParaNames.MaskTestTime).Value)
            End If

            If DevicePara(ParaNames.SoftStartTime).Changed = 1 Then
                ParaSend(12) = CByte(DevicePara(ParaNames.SoftStartTime).Value)
            End If

            If DevicePara(ParaNames.HeatingStep).Changed = 1 Then
                ParaSend(13) = CByte(DevicePara(ParaNames.HeatingStep).Value)
            End If

            If DevicePara(ParaNames.AutoTime).Changed = 1 Then
                ParaSend(21) = CByte(DevicePara(ParaNames.AutoTime).Value)
            End If

            If DevicePara(ParaNames.MaskAlarmTime).Changed = 1 Then
                ParaSend(22) = CByte(DevicePara(ParaNames.MaskAlarmTime).Value)
            End If

            If DevicePara(ParaNames.PressStep).Changed = 1 Then
                ParaSend(24) = CByte(DevicePara(ParaNames.PressStep).Value)
            End If

            ' PinCode and PinState share byte 38, so both are rebuilt when either one changes.
            If DevicePara(ParaNames.PinCode).Changed = 1 Or DevicePara(ParaNames.PinState).Changed = 1 Then
                ParaSend(37) = DevicePara(ParaNames.PinCode).Value Mod 256
                ParaSend(38) = DevicePara(ParaNames.PinCode).Value \ 256
                ' Bit 6 of the high byte is set when PinState is 0 and left clear when it is 1.
                ' PinCode 1234 with PinState 0 gives 210 in byte 37 and 4 + 64 = 68 in byte 38.
                ParaSend(38) = ParaSend(38) + (1 - DevicePara(ParaNames.PinState).Value) * 64
            End If

            If DevicePara(ParaNames.AutoPress).Changed = 1 Then

                ParaSend(41) = DevicePara(ParaNames.AutoPress).Value Mod 256
                ParaSend(42) = DevicePara(ParaNames.AutoPress).Value \ 256

            End If

            ' The alarm pressure bytes also depend on MaskAlarmState, so a change to either
            ' parameter rewrites them.
            If DevicePara(ParaNames.MaskAlarmPress).Changed = 1 Or DevicePara(ParaNames.MaskAlarmState).Changed = 1 Then

                ' A disabled alarm is sent as pressure 0, whatever MaskAlarmPress holds.
                If DevicePara(ParaNames.MaskAlarmState).Value = 0 Then
                    ParaSend(43) = 0
                    ParaSend(44) = 0
                Else
                    ParaSend(43) = DevicePara(ParaNames.MaskAlarmPress).Value Mod 256
                    ParaSend(44) = DevicePara(ParaNames.MaskAlarmPress).Value \ 256
                End If

            End If

            If DevicePara(ParaNames.IntroText).Changed = 1 Then

                Dim IntroTextValue As String
                Dim Para As String
                Dim Pos As Long

                ' The Value is read as a string. The line break is removed before the characters
                ' are packed into bytes.
                IntroTextValue = CStr(DevicePara(ParaNames.IntroText).Value)

                ' InStr looks for the line break vbCrLf, and Mid from Pos + 2 drops exactly those
                ' two characters. Only the first occurrence is removed.
                Pos = InStr(IntroTextValue, vbCrLf)

                ' With no line break the text is used unchanged.
                If Pos = 0 Then
                    Para = CStr(DevicePara(ParaNames.IntroText).Value)
                Else
                    Para = Left(CStr(DevicePara(ParaNames.IntroText).Value), Pos - 1)
                    Para = Para & Mid(CStr(DevicePara(ParaNames.IntroText).Value), Pos + 2)
                End If

                Dim k As Long

                ' Bytes 81 to 112 form a fixed 32-character field. Longer text is cut off after 32
                ' characters.
                For k = 81 To 112

                    If Len(Para) > 0 Then

                        ' Asc takes the code of the first remaining character in the system's ANSI
                        ' code page.
                        ParaSend(k) = Asc(Left(Para, 1))

                        ' The seven German characters listed are replaced by other single-byte
                        ' codes. All other characters go in unchanged.
                        Select Case ParaSend(k)

                            Case 228    'ä
                                ParaSend(k) = &H84
                            Case 196    'Ä
                                ParaSend(k) = &H8E
                            Case 252    'ü
                                ParaSend(k) = &H81
                            Case 220    'Ü
                                ParaSend(k) = &H9A
                            Case 246    'ö
                                ParaSend(k) = &H94
                            Case 214    'Ö
                                ParaSend(k) = &H99
                            Case 223    'ß
                                ParaSend(k) = &HE0

                        End Select

                        ' Drops the character just written, so the next pass of the loop reads the
                        ' following one.
                        Para = Right$(Para, Len(Para) - 1)
                    Else
                        ' Once the text runs out, the rest of the field is filled with zeros, so
                        ' no bytes from an earlier, longer text remain.
                        ParaSend(k) = 0
                    End If
                Next

            End If

            ' These two calls run on every pass, whatever the Changed flags say, and each receives
            ' the whole ParaSend buffer.
            saveRCIParameter(ParaNames.MenuType, ParaSend)
            saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

            If DevicePara(ParaNames.FlexLevel).Changed = 1 Then
                ParaSend(158) = CByte(DevicePara(ParaNames.FlexLevel).Value)
            End If

            If DevicePara(ParaNames.AutoPress2).Changed = 1 Then
                ParaSend(163) = DevicePara(ParaNames.AutoPress2).Value Mod 256
                ParaSend(164) = DevicePara(ParaNames.AutoPress2).Value \ 256
            End If

            If DevicePara(ParaNames.PressureInsp).Changed = 1 Then
                ParaSend(165) = DevicePara(ParaNames.PressureInsp).Value Mod 256
                ParaSend(166) = DevicePara(ParaNames.PressureInsp).Value \ 256
            End If

            If DevicePara(ParaNames.PressureExsp).Changed = 1 Then
                ParaSend(167) = DevicePara(ParaNames.PressureExsp).Value Mod 256
                ParaSend(168) = DevicePara(ParaNames.PressureExsp).Value \ 256
            End If

            If DevicePara(ParaNames.SoftPressBIPAP).Changed = 1 Then
                ParaSend(169) = DevicePara(ParaNames.SoftPressBIPAP).Value Mod 256
                ParaSend(170) = DevicePara(ParaNames.SoftPressBIPAP).Value \ 256
            End If

            If DevicePara(ParaNames.SlopeInsp).Changed = 1 Then
                ParaSend(171) = DevicePara(ParaNames.SlopeInsp).Value Mod 256
                ParaSend(172) = DevicePara(ParaNames.SlopeInsp).Value \ 256
            End If

            If DevicePara(ParaNames.SlopeExsp).Changed = 1 Then
                ParaSend(173) = DevicePara(ParaNames.SlopeExsp).Value Mod 256
                ParaSend(174) = DevicePara(ParaNames.SlopeExsp).Value \ 256
            End If

            If DevicePara(ParaNames.Frequency).Changed = 1 Then
                ParaSend(176) = CByte(DevicePara(ParaNames.Frequency).Value)
            End If

            If DevicePara(ParaNames.InspirationPerCent).Changed = 1 Then
                ParaSend(177) = CByte(DevicePara(ParaNames.InspirationPerCent).Value)
            End If

            If DevicePara(ParaNames.DelayTime).Changed = 1 Then
                ParaSend(178) = CByte(DevicePara(ParaNames.DelayTime).Value)
            End If


            If DevicePara(ParaNames.ITrigger).Changed = 1 Then
                ParaSend(184) = CByte(DevicePara(ParaNames.ITrigger).Value)
            End If

            If DevicePara(ParaNames.ETrigger).Changed = 1 Then
                ParaSend(185) = CByte(DevicePara(ParaNames.ETrigger).Value)
            End If

            If DevicePara(ParaNames.PressureUnit).Changed = 1 Then
                ParaSend(186) = CByte(DevicePara(ParaNames.PressureUnit).Value)
            End If

            If DevicePara(ParaNames.Trigger).Changed = 1 Then
                ParaSend(187) = CByte(DevicePara(ParaNames.Trigger).Value)
            End If

            If DevicePara(ParaNames.RampAtPressureChange).Changed = 1 Then
                ParaSend(188) = CByte(DevicePara(ParaNames.RampAtPressureChange).Value)
            End If

            ' An index of -1 means this parameter has no slot, and the check keeps DevicePara from
            ' being read at -1.
            If ParaNames.MaskType <> -1 Then
                If DevicePara(ParaNames.MaskType).Changed = 1 Then
                    ParaSend(189) = CByte(DevicePara(ParaNames.MaskType).Value)
                End If
            End If

            ' On firmware below 2.13 this block is skipped, and bytes 179 to 182 and 190 to 197
            ' keep their earlier contents.
            If DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.13) Then


                ' The single-byte parameters from here to AlarmApnea go through CByte, so each
                ' Value must lie in 0 to 255 or the conversion throws.
                If DevicePara(ParaNames.AZV).Changed = 1 Then
                    ParaSend(190) = CByte(DevicePara(ParaNames.AZV).Value)
                End If

                If DevicePara(ParaNames.InspirationPerTime).Changed = 1 Then
                    ParaSend(191) = CByte(DevicePara(ParaNames.InspirationPerTime).Value)
                End If

                If DevicePara(ParaNames.SafetyFrequency).Changed = 1 Then
                    ParaSend(192) = CByte(DevicePara(ParaNames.SafetyFrequency).Value)
                End If

                If DevicePara(ParaNames.TargetVolume).Changed = 1 Then
                    ParaSend(193) = CByte(DevicePara(ParaNames.TargetVolume).Value)
                End If

                If DevicePara(ParaNames.AdditionalPressure).Changed = 1 Then
                    ParaSend(194) = CByte(DevicePara(ParaNames.AdditionalPressure).Value)
                End If

                If DevicePara(ParaNames.AlarmAirOutlet).Changed = 1 Then
                    ParaSend(195) = CByte(DevicePara(ParaNames.AlarmAirOutlet).Value)
                End If

                If DevicePara(ParaNames.AlarmLowMinuteVolume).Changed = 1 Then
                    ParaSend(196) = CByte(DevicePara(ParaNames.AlarmLowMinuteVolume).Value)
                End If

                If DevicePara(ParaNames.AlarmApnea).Changed = 1 Then
                    ParaSend(197) = CByte(DevicePara(ParaNames.AlarmApnea).Value)
                End If

                ' A parameter of this device from 2.14 on (index -1 before).
                If ParaNames.MinimumInspirationTime <> -1 AndAlso DevicePara(ParaNames.MinimumInspirationTime).Changed = 1 Then
                    ' Same low byte then high byte split as the pressure values, into bytes 179
                    ' and 180.
                    ParaSend(179) = (DevicePara(ParaNames.MinimumInspirationTime).Value) Mod 256
                    ParaSend(180) = (DevicePara(ParaNames.MinimumInspirationTime).Value) \ 256
                End If

                ' A parameter of this device from 2.14 on (index -1 before).
                If ParaNames.MaximumInspirationTime <> -1 AndAlso DevicePara(ParaNames.MaximumInspirationTime).Changed = 1 Then
                    ' Bytes 181 and 182 follow the same two-byte layout.
                    ParaSend(181) = (DevicePara(ParaNames.MaximumInspirationTime).Value) Mod 256
                    ParaSend(182) = (DevicePara(ParaNames.MaximumInspirationTime).Value) \ 256
                End If

            End If

            ' EDS needs at least version 2.14 and sits at byte 198.
            If DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.14) Then
                If DevicePara(ParaNames.EDS).Changed = 1 Then
                    ParaSend(198) = CByte(DevicePara(ParaNames.EDS).Value)
                End If
            End If

            ' The IFlex and EFlex bytes at 200 and 201 are written only when the software version
            ' is 3 or higher.
            If DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= 3 Then
                If DevicePara(ParaNames.IFlex).Changed = 1 Then
                    ParaSend(200) = CByte(DevicePara(ParaNames.IFlex).Value)
                End If

                If DevicePara(ParaNames.EFlex).Changed = 1 Then
                    ParaSend(201) = CByte(DevicePara(ParaNames.EFlex).Value)
                End If
            End If

            ' This gate tests the RCI protocol version, not the software version, and covers bytes
            ' 206 to 216.
            If DeviceModel.getInstance().CurrentDevice.RCIprotocolVersion >= 1 Then
                If DevicePara(ParaNames.IMaxFlexPressure).Changed = 1 Then
                    ' Mod 256 and \ 256 leave values between 0 and 255 for any Value below 65536,
                    ' so the CByte calls here convert in range.
                    ParaSend(206) = CByte(DevicePara(ParaNames.IMaxFlexPressure).Value Mod 256)
                    ParaSend(207) = CByte(DevicePara(ParaNames.IMaxFlexPressure).Value \ 256)
                End If

                If DevicePara(ParaNames.IFlexResistance).Changed = 1 Then
                    ParaSend(208) = CByte(DevicePara(ParaNames.IFlexResistance).Value Mod 256)
                    ParaSend(209) = CByte(DevicePara(ParaNames.IFlexResistance).Value \ 256)
                End If

                If DevicePara(ParaNames.IFlexProfile).Changed = 1 Then
                    ParaSend(210) = CByte(DevicePara(ParaNames.IFlexProfile).Value)
                End If

                If DevicePara(ParaNames.EMaxFlexPressure).Changed = 1 Then
                    ParaSend(211) = CByte(DevicePara(ParaNames.EMaxFlexPressure).Value Mod 256)
                    ParaSend(212) = CByte(DevicePara(ParaNames.EMaxFlexPressure).Value \ 256)
                End If

                If DevicePara(ParaNames.EFlexResistance).Changed = 1 Then
                    ParaSend(213) = CByte(DevicePara(ParaNames.EFlexResistance).Value Mod 256)
                    ParaSend(214) = CByte(DevicePara(ParaNames.EFlexResistance).Value \ 256)
                End If

                If DevicePara(ParaNames.EFlexProfile).Changed = 1 Then
                    ParaSend(215) = CByte(DevicePara(ParaNames.EFlexProfile).Value)
                End If

                If DevicePara(ParaNames.ShowBackRespiration).Changed = 1 Then
                    ParaSend(216) = CByte(DevicePara(ParaNames.ShowBackRespiration).Value)
                End If
            End If
        Catch ex As Exception
            ' Both the exception text and the stack trace are logged, and the method returns
            ' without rethrowing, so the caller is not told that ParaSend may be only partly
            ' updated.
            log.ErrorFormat("Error in method WriteParaSend " + ex.ToString(), ex.StackTrace)
        End Try

    End Function

#End Region

#End Region


End Class
