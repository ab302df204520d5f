' Checks and stores the first pressure choice on the settings form each time its combo box
' changes. The device's broad type, and in most branches its Mode parameter, decides which rules
' apply. Those rules clamp the selected index against device limits or against other pressure
' combos. They colour the box red when the value differs from the saved one, and they record the
' index through prDeviceHandle.SaveParaChanges. Setting CboPress1.SelectedIndex inside the handler
' raises this same event again, so a clamped value is handled by a nested call. Some models then
' adjust the slope, volume and extra-pressure combos before the preview canvas is redrawn.
Imports ObdeRa.FormatLibrary
Imports System.IO.Ports
Imports log4net
Imports ObdeRa.devicedef
Imports System.Xml.Serialization
Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

#Region "Events"

    Public Sub CboPress1_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboPress1.SelectedIndexChanged
        Try
            ' Every branch reads parameters of the current device, so nothing happens until the
            ' form is initialized and a device is present.
            If IsInitialized = False Then Exit Sub
            If devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then Exit Sub
            Dim cmb As ComboBox = CType(sender, ComboBox)

            ' VB evaluates Is and = left to right at equal precedence, so this reads (sender Is
            ' CboPress1) = False. A different ComboBox that carries CboPress1's name passes its
            ' index on to CboPress1, and that assignment raises the event again for the real
            ' control.
            If sender Is CboPress1 = False And cmb.Name = CboPress1.Name Then
                'spiegle inneren Index
                CboPress1.SelectedIndex = cmb.SelectedIndex
            End If

            ' The device's broad type picks the branch. Types not listed here only reach the
            ' canvas redraw below.
            Select Case Deklarationen.GetDeviceBigType
                Case devType.Iridium, devType.iVent201ST
                    ' Mode 1 edits the start pressure. The value at the chosen index is tested
                    ' against the SoftPressAPAP value, then MaxPress, then MinPress. The first
                    ' bound that is hit moves the selection to that parameter's step index. That
                    ' change raises a nested event, and the lines after the checks then run for
                    ' both the nested call and this one.
                    If Deklarationen.prDeviceHandle.DevicePara(ParaNames.Mode).Value = 1 Then
                        Dim min As Integer = Deklarationen.prDeviceHandle.getSelectedParameterValue(CboPress1.SelectedIndex, ParaNames.StartPress)
                        Dim swmax As Integer = Deklarationen.prDeviceHandle.DevicePara(ParaNames.SoftPressAPAP).Value
                        Dim softVmin As Integer = Deklarationen.prDeviceHandle.DevicePara(ParaNames.MinPress).Value
                        Dim softVmax As Integer = Deklarationen.prDeviceHandle.DevicePara(ParaNames.MaxPress).Value
                        If min < swmax Then
                            CboPress1.SelectedIndex = Deklarationen.prDeviceHandle.getParameterStepIndex(ParaNames.SoftPressAPAP)
                        ElseIf min > softVmax Then
                            CboPress1.SelectedIndex = Deklarationen.prDeviceHandle.getParameterStepIndex(ParaNames.MaxPress)
                        ElseIf min < softVmin Then
                            CboPress1.SelectedIndex = Deklarationen.prDeviceHandle.getParameterStepIndex(ParaNames.MinPress)
                        End If
                        ' The index is turned back into a raw value as index * VStep + Min. For
                        ' example, index 6 with VStep 5 and Min 40 gives 70. If that differs from
                        ' Saved, the box turns red to mark an unsaved change; otherwise it turns
                        ' black. Each later branch repeats this test for the parameter it edits.
                        If CboPress1.SelectedIndex * Deklarationen.prDeviceHandle.DevicePara(ParaNames.StartPress).VStep + Deklarationen.prDeviceHandle.DevicePara(ParaNames.StartPress).Min <> Deklarationen.prDeviceHandle.DevicePara(ParaNames.StartPress).Saved Then
                            CboPress1.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                        Else
                            CboPress1.ForeColor = Color.Black
                        End If
                        ' Stores the combo index rather than the raw value. SaveParaChanges
                        ' receives the parameter to which the index belongs.
                        Deklarationen.prDeviceHandle.SaveParaChanges(ParaNames.StartPress, CboPress1.SelectedIndex)
                    Else
                        ' Mode 0 edits PressCPAP with the SoftPressCPAP value as its lower bound,
                        ' and Mode 2 edits PressFlex with the SoftPressFlex value as its lower
                        ' bound. Any other mode leaves the selection unchecked and unsaved.
                        If Deklarationen.prDeviceHandle.DevicePara(ParaNames.Mode).Value = 0 Then

                            'Hier Schalten PCPAP->CPAP
                            'Überprüfen ob Ausgewählter Index größer als Min.CPAP Pressure ist!
                            If Deklarationen.prDeviceHandle.getSelectedParameterValue(CboPress1.SelectedIndex, ParaNames.PressCPAP) < Deklarationen.prDeviceHandle.DevicePara(ParaNames.SoftPressCPAP).Value Then
                                CboPress1.SelectedIndex = Deklarationen.prDeviceHandle.getParameterStepIndex(ParaNames.SoftPressCPAP)
                            End If

                            If CboPress1.SelectedIndex * Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressCPAP).VStep + Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressCPAP).Min <> Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressCPAP).Saved Then
                                CboPress1.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                            Else
                                CboPress1.ForeColor = Color.Black
                            End If
                            Deklarationen.prDeviceHandle.SaveParaChanges(ParaNames.PressCPAP, CboPress1.SelectedIndex)
                        ElseIf Deklarationen.prDeviceHandle.DevicePara(ParaNames.Mode).Value = 2 Then

                            'Hier Schalten PAV->CPAP
                            'Überprüfen ob Ausgewählter Index größer als Min.PAV Pressure ist!
                            If Deklarationen.prDeviceHandle.getSelectedParameterValue(CboPress1.SelectedIndex, ParaNames.PressFlex) < Deklarationen.prDeviceHandle.DevicePara(ParaNames.SoftPressFlex).Value Then
                                CboPress1.SelectedIndex = Deklarationen.prDeviceHandle.getParameterStepIndex(ParaNames.SoftPressFlex)
                            End If

                            If CboPress1.SelectedIndex * Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressFlex).VStep + Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressFlex).Min <> Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressFlex).Saved Then
                                CboPress1.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                            Else
                                CboPress1.ForeColor = Color.Black
                            End If
                            Deklarationen.prDeviceHandle.SaveParaChanges(ParaNames.PressFlex, CboPress1.SelectedIndex)
                        End If
                    End If

                ' This branch sets inspiratory pressure only. Its index may not fall below
                ' CboPress2's index, and the comparison is done on indexes, not on raw values.
                ' CheckI_ESlopes is called after the new PressureInsp index has been stored.
                Case devType.PremiumPC
                    '___________________________________________________________
                    '-- Für V60 und Babylog --
                    'Hier nur Inspirationsdruck

                    If CboPress1.SelectedIndex < CboPress2.SelectedIndex Then CboPress1.SelectedIndex = CboPress2.SelectedIndex

                    If CboPress1.SelectedIndex * Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressureInsp).VStep + Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressureInsp).Min <> Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressureInsp).Saved Then
                        CboPress1.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                    Else
                        CboPress1.ForeColor = Color.Black
                    End If
                    Deklarationen.prDeviceHandle.SaveParaChanges(ParaNames.PressureInsp, CboPress1.SelectedIndex)
                    CheckI_ESlopes()


                ' There is no bound check on this type; only the colour and the stored
                ' PressureInsp index are updated.
                Case devType.VarioSoft
                    'Hier nur Inspirationsdruck
                    If CboPress1.SelectedIndex * Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressureInsp).VStep + Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressureInsp).Min <> Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressureInsp).Saved Then
                        CboPress1.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                    Else
                        CboPress1.ForeColor = Color.Black
                    End If
                    Deklarationen.prDeviceHandle.SaveParaChanges(ParaNames.PressureInsp, CboPress1.SelectedIndex)

                ' Mode 2 edits PressFlex and Mode 0 edits PressCPAP, and in both modes the index
                ' may not drop below CboSPress's index. Any other mode changes nothing but the
                ' redraw.
                Case devType.Concerto, devType.span, devType.LODEM
                    '-- Für den Concerto --
                    If Deklarationen.prDeviceHandle.DevicePara(ParaNames.Mode).Value = 2 Then
                        'Hier nur Inspirationsdruck
                        If CboPress1.SelectedIndex < CboSPress.SelectedIndex Then CboPress1.SelectedIndex = CboSPress.SelectedIndex
                        If CboPress1.SelectedIndex * Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressFlex).VStep + Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressFlex).Min <> Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressFlex).Saved Then
                            CboPress1.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                        Else
                            CboPress1.ForeColor = Color.Black
                        End If
                        Deklarationen.prDeviceHandle.SaveParaChanges(ParaNames.PressFlex, CboPress1.SelectedIndex)
                    ElseIf Deklarationen.prDeviceHandle.DevicePara(ParaNames.Mode).Value = 0 Then

                        'Hier nur CPAP-Druck
                        'Überprüfen ob Ausgewählter Index größer als Min.CPAP Pressure ist!
                        If CboPress1.SelectedIndex < CboSPress.SelectedIndex Then CboPress1.SelectedIndex = CboSPress.SelectedIndex
                        If CboPress1.SelectedIndex * Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressCPAP).VStep + Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressCPAP).Min <> Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressCPAP).Saved Then
                            CboPress1.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                        Else
                            CboPress1.ForeColor = Color.Black
                        End If
                        Deklarationen.prDeviceHandle.SaveParaChanges(ParaNames.PressCPAP, CboPress1.SelectedIndex)
                    End If

                ' Mode 0 edits PressCPAP with CboSPress's index as its floor, and Mode 2 edits
                ' PressFlex without any bound check. Every other mode treats CboPress1 as
                ' inspiratory pressure and CboPress2 as expiratory pressure.
                Case devType.ATMOSTDSV1, devType.ATMOST20, devType.ATMOIVORYS20, devType.Fund25, devType.Beta, devType.Fund30

                    If Deklarationen.prDeviceHandle.DevicePara(ParaNames.Mode).Value = 0 Then

                        'Hier CPAP-Druck
                        'Überprüfen ob Ausgewählter Index größer als Min.CPAP Pressure ist!
                        If CboPress1.SelectedIndex < CboSPress.SelectedIndex Then CboPress1.SelectedIndex = CboSPress.SelectedIndex
                        If CboPress1.SelectedIndex * Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressCPAP).VStep + Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressCPAP).Min <> Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressCPAP).Saved Then
                            CboPress1.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                        Else
                            CboPress1.ForeColor = Color.Black
                        End If
                        Deklarationen.prDeviceHandle.SaveParaChanges(ParaNames.PressCPAP, CboPress1.SelectedIndex)
                    ElseIf Deklarationen.prDeviceHandle.DevicePara(ParaNames.Mode).Value = 2 Then
                        If CboPress1.SelectedIndex * Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressFlex).VStep + Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressFlex).Min <> Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressFlex).Saved Then
                            CboPress1.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                        Else
                            CboPress1.ForeColor = Color.Black
                        End If
                        Deklarationen.prDeviceHandle.SaveParaChanges(ParaNames.PressFlex, CboPress1.SelectedIndex)
                    Else
                        ' The three listed IDs apply this rule only when SoftwareVersion, compared
                        ' as a Single, is 4.3 or higher. For them the inspiratory value must sit
                        ' at least 200 raw units above the expiratory value read from CboPress2.
                        If (devicelog.DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOIVORYS20.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOIVORYST20.ID Or _
                            devicelog.DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOIVORYST30.ID) And _
                            devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= Convert.ToSingle(4.3) Then
                            Dim presslevMin As Integer = Deklarationen.prDeviceHandle.getSelectedParameterValue(CboPress1.SelectedIndex, ParaNames.PressureInsp)
                            Dim presslevMax As Integer = Deklarationen.prDeviceHandle.getSelectedParameterValue(CboPress2.SelectedIndex, ParaNames.PressureExsp)
                            'Check Min-Pressure größer als Max-Pressure
                            If presslevMin < (presslevMax + 200) Then
                                ' The target index is (expiratory + 200 - Min) / VStep. For
                                ' example, expiratory 100, Min 40 and VStep 10 give (300 - 40) /
                                ' 10 = 26. The division yields a Double that is converted
                                ' implicitly to Integer, so a fractional result is rounded to the
                                ' nearest value. Exit Sub leaves saving, colouring and redrawing
                                ' to the nested event that the changed index raises.
                                CboPress1.SelectedIndex = (presslevMax + 200 - Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressureInsp).Min) / Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressureInsp).VStep
                                Exit Sub
                            End If
                        End If
                        ' Next the inspiratory index may not be below the expiratory index. It
                        ' uses the same early exit and depends on the nested event in the same
                        ' way.
                        If CboPress1.SelectedIndex < CboPress2.SelectedIndex Then
                            CboPress1.SelectedIndex = CboPress2.SelectedIndex
                            Exit Sub
                        End If
                        If CboPress1.SelectedIndex * Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressureInsp).VStep + Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressureInsp).Min <> Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressureInsp).Saved Then
                            CboPress1.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                        Else
                            CboPress1.ForeColor = Color.Black
                        End If
                        Deklarationen.prDeviceHandle.SaveParaChanges(ParaNames.PressureInsp, CboPress1.SelectedIndex)
                        ' CheckI_ESlopes runs for every device except the six listed IDs. Those
                        ' six go through Calcpoint2IslopeAndEslopeDependencys in the next block
                        ' instead.
                        If devicelog.DeviceModel.getInstance.CurrentDevice.ID <> AcceptedDevices.POINT2ST20.ID And _
                                                                        devicelog.DeviceModel.getInstance.CurrentDevice.ID <> AcceptedDevices.ATMOVITALST20.ID And _
                                                                        devicelog.DeviceModel.getInstance.CurrentDevice.ID <> AcceptedDevices.ATMOVITALS20.ID And _
                                                                        devicelog.DeviceModel.getInstance.CurrentDevice.ID <> AcceptedDevices.ATMOVITALST25.ID And _
                                                                        devicelog.DeviceModel.getInstance.CurrentDevice.ID <> AcceptedDevices.POINT2S20.ID And _
                                                                        devicelog.DeviceModel.getInstance.CurrentDevice.ID <> AcceptedDevices.POINT2ST25.ID Then
                            CheckI_ESlopes()
                        End If
                        If devicelog.DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.POINT2ST20.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOVITALST20.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOVITALS20.ID Or _
                            devicelog.DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.POINT2S20.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.POINT2ST25.ID Or devicelog.DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOVITALST25.ID Then
                            Calcpoint2IslopeAndEslopeDependencys()
                        ElseIf (Deklarationen.GetDeviceBigType = devType.Fund30 Or Deklarationen.GetDeviceBigType = devType.Fund25) And devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.141) Then
                            Dim exsMax As Integer = ELimitMin(CboPress1.SelectedIndex - CboPress2.SelectedIndex)
                            If CboPress4.SelectedIndex + Deklarationen.prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min < exsMax Then
                                CboPress4.SelectedIndex = exsMax - Deklarationen.prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min
                            End If
                        End If
                        ' Dividing the raw value by Convert gives ipap in display units. At 28 or
                        ' more, CboTVolume is reset to its first entry.
                        Dim ipap As Single = (CboPress1.SelectedIndex * Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressureInsp).VStep + Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressureInsp).Min) / Deklarationen.prDeviceHandle.DevicePara(ParaNames.PressureInsp).Convert
                        If ipap >= 28 Then CboTVolume.SelectedIndex = 0
                        ' This runs only when an additional pressure is selected. It caps ipap
                        ' plus the additional pressure at 30. With less than 1 left, the index
                        ' falls to 0. Otherwise Math.Floor rounds the index down, so the new value
                        ' never goes past the cap.
                        If CboAddPressure.SelectedIndex <> -1 Then
                            Dim addPressMax As Single = 30 - ipap
                            Dim addPress As Single = (CboAddPressure.SelectedIndex * Deklarationen.prDeviceHandle.DevicePara(ParaNames.AdditionalPressure).VStep + Deklarationen.prDeviceHandle.DevicePara(ParaNames.AdditionalPressure).Min) / Deklarationen.prDeviceHandle.DevicePara(ParaNames.AdditionalPressure).Convert
                            If addPress > addPressMax Then
                                If addPressMax < 1 Then
                                    CboAddPressure.SelectedIndex = 0
                                Else
                                    ' Example: ipap 25.5 gives addPressMax 4.5. With Convert 10,
                                    ' Min 10 and VStep 1, the index is (4.5*10-10)/1 = 35.
                                    CboAddPressure.SelectedIndex = CInt(Math.Floor((addPressMax * Deklarationen.prDeviceHandle.DevicePara(ParaNames.AdditionalPressure).Convert - Deklarationen.prDeviceHandle.DevicePara(ParaNames.AdditionalPressure).Min) / Deklarationen.prDeviceHandle.DevicePara(ParaNames.AdditionalPressure).VStep))
                                End If
                            End If
                        End If
                    End If

            End Select
            ' The preview is redrawn after every branch. The early Exit Sub paths skip this line
            ' and rely on the nested call to redraw.
            PicDrawCanvas.Invalidate()
        Catch ex As Exception
            ' Exceptions are swallowed. The message is shown only when debugvar is set, and the
            ' combos keep whatever state they had reached.
            If debugvar Then ErrorMessage("CboPress1_SelectedIndexChanged, " & ex.ToString, "FrmSettins.vb")
        End Try

    End Sub
#End Region


End Class
