Imports ObdeRa.devicelog
Imports ObdeRa.devicedef
Imports FormatLibrary.FormatClass

Partial Public Class BiLevel
    Inherits Device

#Region "Send"

    ''' <summary>
    ''' alle Daten in das Senderegister eintragen
    ''' 
    ''' </summary>
    ''' <remarks>von jeder Parameter die Adresse und Daten in Senderegister bereitstellen</remarks>
    Overridable Function WriteParaSend()
        Try

        Dim tempbit As Integer
            Dim subpara As String
            Dim IntroLeerFlag As Boolean
            Dim templength As Long
            Dim i As Long
            For i = 0 To UBound(ParaSend)
                If DeviceParameterData IsNot Nothing Then
                    ParaSend(i) = DeviceParameterData(i + 16)
                End If
            Next

            'neue Daten im Senderegister bereitstellen,nur neue, 
            'geänderte Daten müssen markiert worden sein
            With DevicePara
                If DevicePara(ParaNames.AutoState).Changed = 1 Then
                    'gemultipliziert mit der Stelle in der Reihenfolge von rechts, hier Bit 0
                    tempbit = ParaSend(0) And 1

                    'bestehender Wert minus Bit 0 , Bit oder ((AutoState * 1)  , Bit 0 festlegen
                    ParaSend(0) = ParaSend(0) - tempbit Or 1 * DevicePara(ParaNames.AutoState).Value
                End If

                If DevicePara(ParaNames.MaskAlarmState).Changed = 1 Then
                    'gemultiplied mit der Stelle in der Reihenfolge von rechts, hier Bit 1
                    tempbit = ParaSend(0) And 2

                    'bestehender Wert minus Bit 1, Bit oder ((2 * (1 - MaskAlarmstate)) , Bit 1 festlegen
                    ParaSend(0) = ParaSend(0) - tempbit Or 2 * (1 - DevicePara(ParaNames.MaskAlarmState).Value)
                End If

                If DevicePara(ParaNames.LCD).Changed = 1 Then
                    'gemultiplied mit der Stelle in der Reihenfolge von rechts, hier Bit 2
                    tempbit = ParaSend(0) And 4

                    'bestehender Wert minus Bit 2, Bit oder ((4 * LCD) , Bit 2 festlegen
                    ParaSend(0) = ParaSend(0) - tempbit Or 4 * DevicePara(ParaNames.LCD).Value
                End If

                If DevicePara(ParaNames.BlowerState).Changed = 1 Then
                    'gemultiplied mit der Stelle in der Reihenfolge von rechts, hier Bit 4
                    tempbit = ParaSend(0) And 16

                    'bestehender Wert minus Bit 4, 
                    ParaSend(0) = ParaSend(0) - tempbit Or MasterMode.TURBINE_STATUS_ON * DevicePara(ParaNames.BlowerState).Value

                Else
                    'Bit4 (16) auf 0 setzen, wenn 
                    tempbit = ParaSend(0) And 16
                    If DeviceModel.getInstance.CurrentDevice.IsBlowerRunning Then
                        ParaSend(0) = (ParaSend(0) - tempbit) Or 16
                    Else
                        ParaSend(0) = (ParaSend(0) - tempbit)
                    End If
                End If

                If DevicePara(ParaNames.SoftStartState).Changed = 1 Then
                    'gemultiplied mit der Stelle in der Reihenfolge von rechts, hier Bit 5
                    tempbit = ParaSend(0) And 32

                    'bestehender Wert minus Bit 5, Bit oder ((32 * SoftStartState) , Bit 5 festlegen
                    ParaSend(0) = ParaSend(0) - tempbit Or 32 * DevicePara(ParaNames.SoftStartState).Value
                End If

                If DevicePara(ParaNames.DisplayAccuracy).Changed = 1 Then
                    'gemultiplied mit der Stelle in der Reihenfolge von rechts, hier Bit 6
                    tempbit = ParaSend(0) And 64

                    'bestehender Wert minus Bit 6, Bit oder ((64 * DisplayAccuracy) , Bit 6 festlegen
                    ParaSend(0) = ParaSend(0) - tempbit Or 64 * DevicePara(ParaNames.DisplayAccuracy).Value
                End If

                If DevicePara(ParaNames.HeatingState).Changed = 1 Then
                    'gemultiplied mit der Stelle in der Reihenfolge von rechts, hier Bit 7
                    tempbit = ParaSend(0) And 128

                    'bestehender Wert minus Bit 7, Bit oder ((128 * HeatingState) , Bit 7 festlegen
                    ParaSend(0) = ParaSend(0) - tempbit Or 128 * DevicePara(ParaNames.HeatingState).Value
                End If

                If DevicePara(ParaNames.PressureInsp).Changed = 1 Then
                    If DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.BILEVELST25.ID Then
                        ParaSend(1) = CIRealtimeData.getRawPressure(DevicePara(ParaNames.PressureInsp).Value * 10)
                    Else
                        ParaSend(1) = DevicePara(ParaNames.PressureInsp).Value
                    End If
                End If

                If DevicePara(ParaNames.SoftStartTime).Changed = 1 Then
                    ParaSend(2) = DevicePara(ParaNames.SoftStartTime).Value
                End If

                If DevicePara(ParaNames.MaskTestTime).Changed = 1 Then
                    ParaSend(3) = DevicePara(ParaNames.MaskTestTime).Value
                End If

                If DevicePara(ParaNames.MaskAlarmTime).Changed = 1 Then
                    ParaSend(4) = DevicePara(ParaNames.MaskAlarmTime).Value * 2
                End If

                If DevicePara(ParaNames.BlockGate).Changed = 1 Then
                    ParaSend(5) = DevicePara(ParaNames.BlockGate).Value
                End If

                If DevicePara(ParaNames.PressureExsp).Changed = 1 Then
                    If DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.BILEVELST25.ID Then
                        ParaSend(6) = CIRealtimeData.getRawPressure(DevicePara(ParaNames.PressureExsp).Value * 10)
                    Else
                        ParaSend(6) = DevicePara(ParaNames.PressureExsp).Value
                    End If
                End If
                'Kodierung für Slopeinsp im codierten Bereich
                If DevicePara(ParaNames.SlopeInsp).Changed = 1 Then
                    tempbit = ParaSend(7) And 15

                    ParaSend(7) = ParaSend(7) - tempbit Or DevicePara(ParaNames.SlopeInsp).Value
                End If
                'Kodierung für Modus Block T
                If DevicePara(ParaNames.BlockTMode).Changed = 1 Then
                    tempbit = ParaSend(7) And 16

                    ParaSend(7) = ParaSend(7) - tempbit Or 16 * DevicePara(ParaNames.BlockTMode).Value
                End If
                'Kodierung für MenuType
                If DevicePara(ParaNames.MenuType).Changed = 1 Then
                    tempbit = ParaSend(7) And 32

                    ParaSend(7) = ParaSend(7) - tempbit Or 32 * DevicePara(ParaNames.MenuType).Value
                End If
                'Kodierung für Menu Scroll
                If DevicePara(ParaNames.MenuScroll).Changed = 1 Then
                    tempbit = ParaSend(7) And 64

                    ParaSend(7) = ParaSend(7) - tempbit Or 64 * DevicePara(ParaNames.MenuScroll).Value
                End If

                saveCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

                If DevicePara(ParaNames.Language).Changed = 1 Then
                    If DevicePara(ParaNames.Language).Value = 1 Then
                        ParaSend(8) = 248
                    Else
                        ParaSend(8) = 242
                    End If

                    ParaSend(9) = ParaSend(9)
                End If

                If DevicePara(ParaNames.Frequency).Changed = 1 Then
                    ParaSend(21) = DevicePara(ParaNames.Frequency).Value
                End If
                If DevicePara(ParaNames.InspirationPerCent).Changed = 1 Then
                    ParaSend(22) = DevicePara(ParaNames.InspirationPerCent).Value
                End If
                If DevicePara(ParaNames.MaskAlarmPress).Changed = 1 Then
                    ParaSend(23) = DevicePara(ParaNames.MaskAlarmPress).Value
                End If
                If DevicePara(ParaNames.Trigger).Changed = 1 Then
                    ParaSend(25) = DevicePara(ParaNames.Trigger).Value
                End If
                If DevicePara(ParaNames.DelayTime).Changed = 1 Then
                    ParaSend(28) = DevicePara(ParaNames.DelayTime).Value
                End If
                'Kodierung für Slopeexsp im codierten Bereich
                If DevicePara(ParaNames.SlopeExsp).Changed = 1 Then
                    tempbit = ParaSend(35) And 15

                    ParaSend(35) = ParaSend(35) - tempbit Or DevicePara(ParaNames.SlopeExsp).Value
                End If
                'Kodierung für Beatmungsmodus
                If DevicePara(ParaNames.Mode).Changed = 1 Then
                    'Operator für Bits 5 und 6 
                    tempbit = ParaSend(35) And 96
                    If DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPS.Value Then
                        ParaSend(35) = (ParaSend(35) - tempbit)
                    End If

                    If DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPST.Value Then
                        ParaSend(35) = (ParaSend(35) - tempbit) Or 32
                    End If

                    If DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPT.Value Then
                        ParaSend(35) = (ParaSend(35) - tempbit) Or 64

                    End If
                End If
                'Senden des PinCodes
                If DevicePara(ParaNames.PinCode).Changed = 1 Then
                    subpara = CStr(DevicePara(ParaNames.PinCode).Value).PadRight(4, Chr(0))
                    ParaSend(36) = Asc(Mid(subpara, 1, 1))
                    ParaSend(37) = Asc(Mid(subpara, 2, 1))
                    ParaSend(38) = Asc(Mid(subpara, 3, 1))
                    ParaSend(39) = Asc(Mid(subpara, 4, 1))

                End If
                'Senden des Intro-Textes
                If DevicePara(ParaNames.IntroText).Changed = 1 Then
                    'Einlesen Intro-Text und ersezen der "SydaRia" durch "Sydaria"
                    templength = InStr(DevicePara(ParaNames.IntroText).Value, "SydaRia", CompareMethod.Text)

                    If templength > 0 Then
                        subpara = ""
                        For i = 0 To 5
                            'nach Austausch des Wortes müssen die Zeichen 188 hinten angefügt werden,
                            'damit die Übertragungslänge wieder stimmt
                            subpara = subpara & Chr(i)
                        Next
                        subpara = subpara & ""
                        DevicePara(ParaNames.IntroText).Value = Replace(DevicePara(ParaNames.IntroText).Value, "SydaRia", subpara)
                    End If
                    'Senden des Intro-Textes darf nicht beginnen mit " "
                    subpara = DevicePara(ParaNames.IntroText).Value
                    IntroLeerFlag = True
                    For i = 0 To Len(subpara) - 1
                        If StrComp(Left(subpara, 1), " ", CompareMethod.Text) <> 0 Then
                            IntroLeerFlag = False
                            Exit For
                        Else
                            subpara = Right(subpara, subpara.Length - 1)
                        End If
                    Next

                    subpara = DevicePara(ParaNames.IntroText).Value
                    If IntroLeerFlag Then
                        subpara = Chr(0) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & _
                                Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(0) & Chr(32) & Chr(32) & _
                                Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & Chr(32) & _
                                Chr(32) & Chr(32) & Chr(32) & Chr(32)
                    End If
                    ' A text shorter than the 32 bytes of the field is padded with zeros.
                    subpara = subpara.PadRight(32, Chr(0))
                    For i = 48 To 79
                        ParaSend(i) = DeviceTextCode(Mid(subpara, i - 47, 1))
                    Next
                End If

            End With

            For i = 0 To UBound(DevicePara)
                ' und als 'gespeichert' markieren
                With DevicePara(i)
                    .Saved = .Value
                End With
            Next

        Catch ex As Exception
            log.Error("error in Writing Paras to send in Method WriteParaSend in Class Bilevel", ex)
        End Try
    End Function

#End Region


    Overridable Function AcceptPatientDataClicked()
        Try
            Dim i As Integer

            PatDataSave = True
            For i = 0 To UBound(PatientPara)
                If PatientPara(i).Changed = 1 Then
                    PatientPara(i).Saved = PatientPara(i).Value
                    'Patientendaten wurden geändert
                    PatDataSave = False
                    PatientPara(i).Changed = 0
                End If
            Next
            'nur die Texte der Klasse sollen der Ansicht hinzugefügt werden
            prDeviceHandle.WriteValuesOfView(prFrmPatient)

            prDeviceHandle.IniPatientSend()
            prDeviceHandle.WritePatientSend()

        Catch ex As Exception
            log.Error("error in Method AcceptPatientDataClicked", ex)
        End Try
    End Function

End Class
