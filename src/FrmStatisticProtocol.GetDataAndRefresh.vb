' Fills the statistic protocol form from the current device. The method writes the recording
' period, the used days and the selected-day count, then a settings block chosen by therapy mode
' and device ID, then a table of averages, minima, maxima and their dates, then two 95 % pressure
' sentences. Settings values come from prDeviceHandle.devicePara (Saved divided by convert),
' labels come from the PRFrmMain language tables through the enums below, and statistics come from
' DeviceModel.getInstance.CurrentDevice.DeviceLogs.StatisticModel. Rows that don't apply are
' removed by disposing their panels, so the layout is fixed for the form's lifetime after the
' first call. Any exception is logged and ends the filling where it occurred.
#Region " Imports "

Imports System


Imports System.Collections.Generic
Imports System.Resources

Imports ObdeRa.devicelog
Imports ObdeRa.common
Imports ObdeRa.devicedef 'Stepp 4.0.3

Imports ObdeRa.common.FileLib

#End Region
Partial Public Class FrmStatisticProtocol
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Indexes into PRFrmMain.DeviceLng; the numbers are those of the same texts read elsewhere
    ''' (e.g. DeviceLng(36) after the event limit in the printout).
    ''' </summary>
    Private Enum DeviceResourcesIndex
        ''' <summary>
        ''' Labels the start-pressure row in CPAP and FPAP mode, where that row shows one fixed
        ''' pressure rather than a start value.
        ''' </summary>
        THERAPEUTIC_PRESSURE = 7
        ''' <summary>
        ''' Appended after EventLimit wherever the event threshold is shown, giving text such as 10
        ''' followed by this seconds word.
        ''' </summary>
        SECONDS = 36
        ''' <summary>
        ''' Used only in FPAP mode when ParaNames.IFlex is -1, as the caption of the top row that
        ''' then shows the FLEX level.
        ''' </summary>
        FLEX_LEVEL = 53
        ''' <summary>
        ''' Used as a caption both in the right-hand panel (CPAP) and in the flex row (APAP),
        ''' depending on mode and device.
        ''' </summary>
        I_FLEX = 89
        E_FLEX = 90
    End Enum

    ''' <summary>
    ''' Indexes into PRFrmMain.StatLng, numbers as in the other reads of the same texts.
    ''' </summary>
    Private Enum StatResourcesIndex
        ''' <summary>
        ''' Caption for the event threshold. Depending on mode, device and flex setting, it is
        ''' placed on the top row or the bottom row.
        ''' </summary>
        THRESHOLD = 7
        ''' <summary>
        ''' The English text passed with this index contains ??A, ??C and ??D, which are replaced
        ''' with 95, the derived pressure and m_PressureUnit.
        ''' </summary>
        PERCENT_OF_TIME_WAS_BELOW_THERAPY_PRESSURE_OF = 96
        ''' <summary>
        ''' Same placeholder scheme as the index above, filled from the events-per-pressure list
        ''' instead of the pressure distribution.
        ''' </summary>
        PERCENT_OF_EVENTS_OCCURRED_AT_A_THERAPY_PRESSURE_OF_LESS_THAN = 97
    End Enum

    ''' <summary>
    ''' Indexes into PRFrmMain.NightLng, numbers as in the other reads of the same texts.
    ''' </summary>
    Private Enum NightResourcesIndex
        ''' <summary>
        ''' Plural word, used whenever the day count is not exactly 1, including 0.
        ''' </summary>
        DAYS = 13
        ''' <summary>
        ''' Singular word, chosen only when exactly one therapy day is in the statistic.
        ''' </summary>
        DAY_1 = 14
    End Enum

#Region " M E T H O D :: "

    ''' <summary>
    ''' Methode füllt die Labels mit den jeweiligen Statistik-Daten. Auch die Überschrift wird gesetzt, 
    ''' indem die Status geprüft wird. 
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub getDataAndRefresh()

        ' Everything runs inside one Try. An exception at any step leaves the labels written so
        ' far with their new text and all later labels unchanged, and it is only logged.
        Try


            Dim recordingPeriod As String
            Dim usedDays As String

            Dim dayOne As String
            Dim days As String

            ' The period text comes ready-made from the protocol view. Only an empty value is
            ' replaced, by a single dash.
            recordingPeriod = m_FrmMain.m_therapyCalendarView.m_protocolView.TimeRangeOfUsage
            If recordingPeriod = String.Empty Then
                recordingPeriod = "-"
            End If

            Me.LblRecordingPeriodData.Text = recordingPeriod

            ' Both day words are read before the branches below, so the empty-usage fallback and
            ' the selected-day text use the same localized words.
            dayOne = getResourceString(PRFrmMain.NightLng, NightResourcesIndex.DAY_1, "Day")
            days = getResourceString(PRFrmMain.NightLng, NightResourcesIndex.DAYS, "Days")

            ' Used as delivered. When it is empty, the fallback keeps the same shape as the
            ' selected-day text, for example 0 Days (0 %).
            usedDays = m_FrmMain.m_therapyCalendarView.m_protocolView.UsedTherapyDays
            If usedDays = String.Empty Then
                usedDays = "0 " & days & " (0 %)"
            End If
            Me.LblTherapeuticUsedDaysData.Text = usedDays

            'Neu den Wert lesen
            Dim nDays As Integer = 0
            ' Both stay 0 when no device is loaded or TherapyDaysOfStatistic is Nothing, so the
            ' label then reads 0 followed by the plural word and (0 %).
            Dim percDays As Double = 0
            If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                With DeviceModel.getInstance.CurrentDevice.DeviceLogs.StatisticModel
                    percDays = .PercentageToAllTherapyDays
                    ' The count is the length of the day array, not a value derived from the
                    ' percentage.
                    If Not .TherapyDaysOfStatistic Is Nothing Then nDays = .TherapyDaysOfStatistic.Length
                End With
            End If

            ' IIf evaluates both arguments, which is harmless here because both are plain strings
            ' already read. Only nDays = 1 yields the singular.
            Dim steptext As String = IIf(nDays = 1, dayOne, days)

            ' Math.Round without a mode rounds halves to even. For example, nDays 3 with percDays
            ' 42.6 gives 3 Days (43 %), while 42.5 would show 42 %.
            LblCountOfSelectedDaysData.Text = nDays.ToString() & " " & steptext & " (" & Math.Round(percDays).ToString() & " %)"

            'Daten die immer frisch geholt werden müssen		

            Dim mode As String
            ' Werden immer neu hreingezogen und müssen nicht geprüft werden 
            Dim startPress As String
            Dim minPress As String
            Dim maxPress As String
            Dim stepPress As String
            Dim FlexPress As String
            Dim PRundEReading As String
            Dim IFlexReading As String
            Dim rampTime As String
            Dim minFlexPress As String

            Dim maxPressCPAP As String

            ' Modus
            If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                ' Everything in this block needs a current device. Without one, the mode label and
                ' all settings labels keep their designer texts.
                mode = DeviceMode.getMode(DeviceModel.getInstance.CurrentDevice.selectedMode).DisplayValue

                ' Only the CPAP, APAP and FPAP values are handled below. Any other mode shows its
                ' name and leaves the settings rows untouched.
                LblModeData.Text = mode
                'Stepp 4.0.2
                Select Case DeviceModel.getInstance.CurrentDevice.selectedMode

                    ' CPAP  
                    Case (DeviceMode.CPAP.Value)

                        ' CPAP shows one fixed pressure, so the start row is relabelled.
                        LblStartPressureText.Text = getResourceString(PRFrmMain.DeviceLng, DeviceResourcesIndex.THERAPEUTIC_PRESSURE, "Therapy Pressure")
                        'Stepp PressureEngeneering  - alle Showfunktionen der Devices
                        ' CPAP
                        maxPressCPAP = prDeviceHandle.devicePara(ParaNames.PressCPAP).Saved / prDeviceHandle.devicePara(ParaNames.PressCPAP).convert & " " & m_PressureUnit
                        ' The pressure text is Saved divided by convert, turned into text by the &
                        ' operator, plus a space and m_PressureUnit. For example, Saved 80 with
                        ' convert 10 gives 8 followed by the unit.
                        LblStartPressureData.Text = maxPressCPAP

                        ' Within CPAP the device ID decides whether the right-hand panel shows
                        ' flex resistance values or only the event threshold.
                        Select Case DeviceModel.getInstance.CurrentDevice.ID

                            ' For these thirteen IDs the bottom and rising rows carry I-Flex and
                            ' E-Flex resistance, the top row carries the event threshold, and the
                            ' lower panels are removed.
                            Case AcceptedDevices.POINT2AUTOCPAP.ID, _
                                 AcceptedDevices.POINT2CPAP.ID, _
                                 AcceptedDevices.CARAAUTOCPAP.ID, _
                                 AcceptedDevices.CARACPAP.ID, _
                                 AcceptedDevices.PRUEFENPOINT2.ID, _
                                 AcceptedDevices.ATMOVITALAUTOCPAP.ID, _
                                 AcceptedDevices.ATMOVITALCPAP.ID, _
                                 AcceptedDevices.POINT2ST20.ID, _
                                 AcceptedDevices.ATMOVITALST20.ID, _
                                 AcceptedDevices.ATMOVITALST25.ID, _
                                 AcceptedDevices.POINT2S20.ID, _
                                 AcceptedDevices.ATMOVITALS20.ID, _
                                 AcceptedDevices.POINT2ST25.ID

                                ' I-Flex Panel oben rechts 
                                LblBottomPressureBorder.Text = getResourceString(PRFrmMain.DeviceLng, DeviceResourcesIndex.I_FLEX, "I-FLEX")

                                ' The resistance is shown as the bare quotient, with no unit
                                ' appended, unlike the pressures.
                                IFlexReading = Convert.ToString(prDeviceHandle.DevicePara(ParaNames.IFlexResistance).Saved / prDeviceHandle.devicePara(ParaNames.IFlexResistance).convert)

                                LblBottomPressureBorderData.Text = IFlexReading

                                ' E-Flex Panel oben rechts 
                                LblPressureRising.Text = getResourceString(PRFrmMain.DeviceLng, DeviceResourcesIndex.E_FLEX, "E-FLEX")

                                PRundEReading = Convert.ToString(prDeviceHandle.DevicePara(ParaNames.EFlexResistance).Saved / prDeviceHandle.devicePara(ParaNames.EFlexResistance).convert)
                                LblPressureRisingData.Text = PRundEReading

                                ' Event obere Pressure Border  			  			
                                LblTopPressureBorder.Text = getResourceString(PRFrmMain.StatLng, StatResourcesIndex.THRESHOLD, "Lower Event Threshold") ' lowerEventThreshold
                                ' The threshold text is EventLimit, a space and the localized
                                ' seconds word, shown in the top row for these devices.
                                minFlexPress = EventLimit & " " & getResourceString(PRFrmMain.DeviceLng, DeviceResourcesIndex.SECONDS, "s")
                                LblTopPressureBorderData.Text = minFlexPress

                                ' Panels ausblenden unterer Bereich 
                                PnlActualSettingsPart6.Dispose()
                                ' Disposing a control removes it from its parent, so Part6 and
                                ' Row4 are gone for this form instance. A later call of this
                                ' method cannot bring them back.
                                PnlActualSettingsRow4.Dispose()

                            ' All other devices in CPAP mode show only the event threshold, in the
                            ' bottom row, and lose rows 3 and 4 and part 4.
                            Case Else

                                ' Border unten Text 
                                LblBottomPressureBorder.Text = getResourceString(PRFrmMain.StatLng, StatResourcesIndex.THRESHOLD, "Lower Event Threshold") ' lowerEventThreshold
                                ' Border unten daten 
                                minFlexPress = EventLimit & " " & getResourceString(PRFrmMain.DeviceLng, DeviceResourcesIndex.SECONDS, "s")
                                LblBottomPressureBorderData.Text = minFlexPress

                                ' unsichtbar machen graue Boxen 
                                PnlActualSettingsRow3.Dispose()
                                PnlActualSettingsRow4.Dispose()
                                PnlActualSettingsPart4.Dispose()

                        End Select

                        ' APAP     
                    Case (DeviceMode.APAP.Value)
                        ' Therapie-Startdruck
                        startPress = prDeviceHandle.devicePara(ParaNames.StartPress).Saved / prDeviceHandle.devicePara(ParaNames.StartPress).convert & " " & m_PressureUnit
                        ' APAP shows start, minimum and maximum pressure, each as Saved divided by
                        ' convert plus m_PressureUnit.
                        LblStartPressureData.Text = startPress

                        ' Therapie-Mindruck
                        minPress = prDeviceHandle.devicePara(ParaNames.MinPress).Saved / prDeviceHandle.devicePara(ParaNames.MinPress).convert & " " & m_PressureUnit
                        ' The minimum goes into the bottom row and the maximum into the top row,
                        ' so those rows act as the pressure range in this mode.
                        LblBottomPressureBorderData.Text = minPress

                        ' Therapie-Maxdruck
                        maxPress = Format(prDeviceHandle.devicePara(ParaNames.MaxPress).Saved / prDeviceHandle.devicePara(ParaNames.MaxPress).convert, "") & " " & m_PressureUnit
                        LblTopPressureBorderData.Text = maxPress

                        ' Anstiegszeit für Druckerhöhung       
                        stepPress = Format(prDeviceHandle.devicePara(ParaNames.PressStep).Saved / prDeviceHandle.devicePara(ParaNames.PressStep).convert, "") & " "
                        ' The step value takes the unit stored with the PressStep parameter
                        ' itself, not m_PressureUnit.
                        PRundEReading = stepPress + prDeviceHandle.devicePara(ParaNames.PressStep).unit

                        LblPressureRisingData.Text = PRundEReading

                        ' Apnoedauer festlegen 
                        rampTime = EventLimit & " " & getResourceString(PRFrmMain.DeviceLng, DeviceResourcesIndex.SECONDS, "s")
                        ' The events row gets the same EventLimit-plus-seconds text that other
                        ' modes put into the top or bottom row.
                        LblBorderForEventsData.Text = rampTime

                        ' Flexeinstellungen unsichtbar machen 
                        If ParaNames.IFlex = -1 Then
                            ' Statistik-Kennzahlen wurden so gesetzt, dass diese den Nicht-Flex-Darstellungen entsprechen. 
                            PnlActualSettingsRow4.Dispose()

                        Else
                            ' ParaNames.IFlex equal to -1 selects the layout without flex.
                            ' Otherwise both flex captions are set, and the values come from one
                            ' of two parameter pairs depending on the device.
                            LblIFLEX.Text = getResourceString(PRFrmMain.DeviceLng, DeviceResourcesIndex.I_FLEX, "I-FLEX")
                            LblEFLEX.Text = getResourceString(PRFrmMain.DeviceLng, DeviceResourcesIndex.E_FLEX, "E-FLEX")

                            ' The thirteen IDs here are the same as in the CPAP branch. They read
                            ' the resistance parameters, and every other device reads IFlex and
                            ' EFlex.
                            Select Case DeviceModel.getInstance.CurrentDevice.ID

                                Case AcceptedDevices.POINT2AUTOCPAP.ID, _
                                    AcceptedDevices.POINT2CPAP.ID, _
                                    AcceptedDevices.CARAAUTOCPAP.ID, _
                                    AcceptedDevices.CARACPAP.ID, _
                                    AcceptedDevices.PRUEFENPOINT2.ID, _
                                    AcceptedDevices.ATMOVITALAUTOCPAP.ID, _
                                    AcceptedDevices.ATMOVITALCPAP.ID, _
                                    AcceptedDevices.POINT2ST20.ID, _
                                    AcceptedDevices.ATMOVITALST20.ID, _
                                    AcceptedDevices.ATMOVITALST25.ID, _
                                    AcceptedDevices.POINT2S20.ID, _
                                    AcceptedDevices.ATMOVITALS20.ID, _
                                    AcceptedDevices.POINT2ST25.ID

                                    'fleX-Resistance 
                                    IFlexReading = Convert.ToString(prDeviceHandle.DevicePara(ParaNames.IFlexResistance).Saved / prDeviceHandle.devicePara(ParaNames.IFlexResistance).convert)
                                    ' As in CPAP, flex values are bare quotients without a unit.
                                    LblIFlexValue.Text = IFlexReading
                                    PRundEReading = Convert.ToString(prDeviceHandle.DevicePara(ParaNames.EFlexResistance).Saved / prDeviceHandle.devicePara(ParaNames.EFlexResistance).convert)
                                    LblEFlexValue.Text = PRundEReading

                                ' Devices not listed above read the IFlex and EFlex parameters
                                ' directly, with the same Saved divided by convert conversion.
                                Case Else
                                    ' flex
                                    IFlexReading = Convert.ToString(prDeviceHandle.DevicePara(ParaNames.IFlex).Saved / prDeviceHandle.devicePara(ParaNames.IFlex).convert)
                                    LblIFlexValue.Text = IFlexReading

                                    'eFlex
                                    PRundEReading = Convert.ToString(prDeviceHandle.DevicePara(ParaNames.EFlex).Saved / prDeviceHandle.devicePara(ParaNames.EFlex).convert)
                                    LblEFlexValue.Text = PRundEReading

                            End Select
                        End If


                        ' FPAP 
                    Case (DeviceMode.FPAP.Value)

                        ' FLEXPRESS
                        LblStartPressureText.Text = getResourceString(PRFrmMain.DeviceLng, DeviceResourcesIndex.THERAPEUTIC_PRESSURE, "Therapy Pressure")
                        ' FPAP shows one fixed pressure from PressFlex in the start row, labelled
                        ' like the CPAP therapy pressure.
                        FlexPress = prDeviceHandle.devicePara(ParaNames.PressFlex).Saved / prDeviceHandle.devicePara(ParaNames.PressFlex).convert & " " & m_PressureUnit
                        LblStartPressureData.Text = FlexPress

                        ' With ParaNames.IFlex at -1 the top row shows the FLEX level with the
                        ' parameter's own unit. Otherwise the bottom row shows the I-Flex value.
                        If ParaNames.IFlex = -1 Then
                            ' FLEXPRESS
                            LblTopPressureBorder.Text = getResourceString(PRFrmMain.DeviceLng, DeviceResourcesIndex.FLEX_LEVEL, "FLEX Level")
                            maxPress = (prDeviceHandle.devicePara(ParaNames.FlexLevel).Saved / prDeviceHandle.devicePara(ParaNames.FlexLevel).convert & " ") + prDeviceHandle.devicePara(ParaNames.FlexLevel).unit
                            LblTopPressureBorderData.Text = maxPress

                        Else
                            ' I-FLEX
                            LblBottomPressureBorder.Text = getResourceString(PRFrmMain.DeviceLng, DeviceResourcesIndex.I_FLEX, "I-FLEX")
                            ' The quotient is shown without a unit, as with every flex value in
                            ' this method.
                            IFlexReading = Convert.ToString(prDeviceHandle.DevicePara(ParaNames.IFlex).Saved / prDeviceHandle.devicePara(ParaNames.IFlex).convert)
                            LblBottomPressureBorderData.Text = IFlexReading

                        End If

                        ' The threshold goes into whichever row the block above left free: the
                        ' bottom row when IFlex is -1, the top row otherwise.
                        If ParaNames.IFlex = -1 Then
                            ' Event obere Pressure Border  			  			
                            LblBottomPressureBorder.Text = getResourceString(PRFrmMain.StatLng, StatResourcesIndex.THRESHOLD, "Lower Event Threshold") ' lowerEventThreshold
                            ' Same EventLimit-plus-seconds text as in the other modes, shown here
                            ' in the bottom row.
                            minFlexPress = EventLimit & " " & getResourceString(PRFrmMain.DeviceLng, DeviceResourcesIndex.SECONDS, "s")
                            LblBottomPressureBorderData.Text = minFlexPress
                        Else
                            ' Event obere Pressure Border  			  			
                            LblTopPressureBorder.Text = getResourceString(PRFrmMain.StatLng, StatResourcesIndex.THRESHOLD, "Lower Event Threshold") ' lowerEventThreshold
                            ' Placed in the top row because the bottom row already holds the
                            ' I-Flex value.
                            minFlexPress = EventLimit & " " & getResourceString(PRFrmMain.DeviceLng, DeviceResourcesIndex.SECONDS, "s")
                            LblTopPressureBorderData.Text = minFlexPress
                        End If


                        'E-FLEX 
                        If ParaNames.EFlex <> -1 Then
                            ' The six ID tests are grouped in parentheses, so the SD-device
                            ' exclusion applies to all of them. Only those devices, read from a
                            ' source other than SD, take the top-row layout.
                            If (DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.CARATETIFLEX.ID Or _
                                DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.VECTORETIFLEX.ID Or _
                                DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.VECTORETFLEX.ID Or _
                                DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.TREND2FLEX.ID Or _
                                DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.VIVA4FLEX.ID Or _
                                DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOIVORYFLEX.ID) _
                                And Not DeviceModel.getInstance.CurrentDevice.DataSource.ID = DeviceGroupId.SD_Device Then

                                ' Border oben Text 
                                LblTopPressureBorder.Text = getResourceString(PRFrmMain.DeviceLng, DeviceResourcesIndex.E_FLEX, "E-FLEX")

                                'eFlex  
                                PRundEReading = Convert.ToString(prDeviceHandle.DevicePara(ParaNames.EFlex).Saved / prDeviceHandle.devicePara(ParaNames.EFlex).convert)
                                ' This write comes after the threshold or FLEX level placed in the
                                ' top row above, so for these devices the E-Flex value replaces it
                                ' and row 3 is removed.
                                LblTopPressureBorderData.Text = PRundEReading

                                ' Panels ausblenden unterer Bereich 
                                PnlActualSettingsRow3.Dispose()

                            Else
                                ' E-Flex Anzeige im Feld Druckanstieg 
                                LblPressureRising.Text = getResourceString(PRFrmMain.DeviceLng, DeviceResourcesIndex.E_FLEX, "E-FLEX")
                                ' All other devices show E-Flex in the pressure-rising row, and
                                ' part 6 is removed instead of row 3.
                                PRundEReading = Convert.ToString(prDeviceHandle.DevicePara(ParaNames.EFlex).Saved / prDeviceHandle.devicePara(ParaNames.EFlex).convert)
                                LblPressureRisingData.Text = PRundEReading

                                ' Panels ausblenden unterer Bereich 
                                PnlActualSettingsPart6.Dispose()


                            End If
                        Else
                            ' Without an E-Flex parameter, row 3 is removed and no E-Flex value is
                            ' shown.
                            PnlActualSettingsRow3.Dispose()
                        End If

                        ' Row 4 is removed in every FPAP case, after the E-Flex decision.
                        PnlActualSettingsRow4.Dispose()


                End Select
            End If

            'Label fuellen 
            If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                ' The table is filled only with a loaded device. Every figure uses the format 0.0,
                ' so 7.26 is shown as 7.3, followed by the unit of its row.
                With DeviceModel.getInstance.CurrentDevice.DeviceLogs.StatisticModel

                    ' The pressure figures get m_PressureUnit, and the event rates below get / h.
                    LblTableDataPressureAverage.Text = Format(.PressureStatistik.Average, "0.0") & " " & m_PressureUnit
                    LblTableDataTopPressureMinimum.Text = Format(.PressureStatistik.Minimum, "0.0") & " " & m_PressureUnit
                    ' Comparing a date with Nothing compares it with the type's default value. A
                    ' row whose date was never set therefore shows -- instead of a date.
                    If Not .PressureStatistik.MinimumDate = Nothing Then
                        ' The dates are formatted as two-digit day and month and four-digit year,
                        ' separated by dots, regardless of the current culture's date pattern.
                        LblTableDataBottomPressureMinimum.Text = .PressureStatistik.MinimumDate.ToString("dd.MM.yyyy")
                    Else
                        ' Only the date is replaced by --. The minimum value above is still shown
                        ' with its formatted number.
                        LblTableDataBottomPressureMinimum.Text = "--"
                    End If

                    LblTableDataTopPressureMaximum.Text = Format(.PressureStatistik.Maximum, "0.0") & " " & m_PressureUnit
                    If Not .PressureStatistik.MaximumDate = Nothing Then
                        LblTableDataBottomPressureMaximum.Text = .PressureStatistik.MaximumDate.ToString("dd.MM.yyyy")
                    Else
                        LblTableDataBottomPressureMaximum.Text = "--"
                    End If

                    ' From here on, each statistic repeats the same pattern: average, minimum with
                    ' date, maximum with date, and -- for a default date.
                    LblTableDataApnoeAverage.Text = Format(.ApnoeStatistic.Average, "0.0") & " / h"
                    LblTableDataTopApnoeMinimum.Text = Format(.ApnoeStatistic.Minimum, "0.0") & " / h"
                    If Not .ApnoeStatistic.MinimumDate = Nothing Then
                        LblTableDataBottomApnoeMinimum.Text = .ApnoeStatistic.MinimumDate.ToString("dd.MM.yyyy")
                    Else
                        LblTableDataBottomApnoeMinimum.Text = "--"
                    End If
                    LblTableDataTopApnoeMaximum.Text = Format(.ApnoeStatistic.Maximum, "0.0") & " / h"
                    If Not .ApnoeStatistic.MaximumDate = Nothing Then
                        LblTableDataBottomApnoeMaximum.Text = .ApnoeStatistic.MaximumDate.ToString("dd.MM.yyyy")
                    Else
                        LblTableDataBottomApnoeMaximum.Text = "--"
                    End If

                    ' Central apneas use their own statistic object and their own label set, with
                    ' the same rate unit.
                    LblTableDataZentralApnoeAverage.Text = Format(.CentralApnoeStatistic.Average, "0.0") & " / h"
                    LblTableDataTopCApnoeMinimum.Text = Format(.CentralApnoeStatistic.Minimum, "0.0") & " / h"
                    If Not .CentralApnoeStatistic.MinimumDate = Nothing Then
                        LblTableDataBottomCApnoeMinimum.Text = .CentralApnoeStatistic.MinimumDate.ToString("dd.MM.yyyy")
                    Else
                        LblTableDataBottomCApnoeMinimum.Text = "--"
                    End If
                    LblTableDataTopCApnoeMaximum.Text = Format(.CentralApnoeStatistic.Maximum, "0.0") & " / h"
                    If Not .CentralApnoeStatistic.MaximumDate = Nothing Then
                        LblTableDataBottomCApnoeMaximum.Text = .CentralApnoeStatistic.MaximumDate.ToString("dd.MM.yyyy")
                    Else
                        LblTableDataBottomCApnoeMaximum.Text = "--"
                    End If

                    ' Obstructive apneas follow the same average, minimum and maximum pattern.
                    LblTableDataObstructApnoeAverage.Text = Format(.ObstructiveApnoeStatistic.Average, "0.0") & " / h"
                    LblTableDataTopObstructMinimum.Text = Format(.ObstructiveApnoeStatistic.Minimum, "0.0") & " / h"
                    If Not .ObstructiveApnoeStatistic.MinimumDate = Nothing Then
                        LblTableDataBottomObstructMinimum.Text = .ObstructiveApnoeStatistic.MinimumDate.ToString("dd.MM.yyyy")
                    Else
                        LblTableDataBottomObstructMinimum.Text = "--"
                    End If
                    LblTableDataTopObstructMaximum.Text = Format(.ObstructiveApnoeStatistic.Maximum, "0.0") & " / h"
                    If Not .ObstructiveApnoeStatistic.MaximumDate = Nothing Then
                        LblTableDataBottomObstructMaximum.Text = .ObstructiveApnoeStatistic.MaximumDate.ToString("dd.MM.yyyy")
                    Else
                        LblTableDataBottomObstructMaximum.Text = "--"
                    End If

                    ' Mixed apneas follow the pattern too. The minimum date label is spelled
                    ' LblTableDataBotomMergedApnoeMinimum.
                    LblTableDataMergedApnoeAverage.Text = Format(.MixedApnoeStatistic.Average, "0.0") & " / h"
                    LblTableDataTopMergedApnoeMinimum.Text = Format(.MixedApnoeStatistic.Minimum, "0.0") & " / h"
                    If Not .MixedApnoeStatistic.MinimumDate = Nothing Then
                        LblTableDataBotomMergedApnoeMinimum.Text = .MixedApnoeStatistic.MinimumDate.ToString("dd.MM.yyyy")
                    Else
                        LblTableDataBotomMergedApnoeMinimum.Text = "--"
                    End If
                    LblTableDataTopMergedApnoeMaximum.Text = Format(.MixedApnoeStatistic.Maximum, "0.0") & " / h"
                    If Not .MixedApnoeStatistic.MaximumDate = Nothing Then
                        LblTableDataBottomMergedApnoeMaximum.Text = .MixedApnoeStatistic.MaximumDate.ToString("dd.MM.yyyy")
                    Else
                        LblTableDataBottomMergedApnoeMaximum.Text = "--"
                    End If

                    ' The hypopnoea row takes its figures from a different statistic depending on
                    ' the device ID.
                    Select Case DeviceModel.getInstance.CurrentDevice.ID

                        ' These ten IDs use the obstructive hypopnoea statistic. CARAAUTOCPAP,
                        ' CARACPAP and PRUEFENPOINT2, which appear in the settings lists, are not
                        ' among them and fall to Case Else.
                        Case AcceptedDevices.POINT2AUTOCPAP.ID, _
                             AcceptedDevices.POINT2CPAP.ID, _
                             AcceptedDevices.POINT2ST20.ID, _
                             AcceptedDevices.ATMOVITALAUTOCPAP.ID, _
                             AcceptedDevices.ATMOVITALCPAP.ID, _
                             AcceptedDevices.ATMOVITALST20.ID, _
                             AcceptedDevices.POINT2S20.ID, _
                             AcceptedDevices.POINT2ST25.ID, _
                             AcceptedDevices.ATMOVITALST25.ID, _
                             AcceptedDevices.ATMOVITALS20.ID

                            ' Same labels as the Case Else branch, so the row layout is identical
                            ' and only the source statistic differs.
                            LblTableDataHypopnoeAverage.Text = Format(.ObstructiveHypopnoeStatistic.Average, "0.0") & " / h"
                            LblTableDataTopHypopnoeMinimum.Text = Format(.ObstructiveHypopnoeStatistic.Minimum, "0.0") & " / h"
                            If Not .ObstructiveHypopnoeStatistic.MinimumDate = Nothing Then
                                LblTableDataBottomHypopnoeMinimum.Text = .ObstructiveHypopnoeStatistic.MinimumDate.ToString("dd.MM.yyyy")
                            Else
                                LblTableDataBottomHypopnoeMinimum.Text = "--"
                            End If
                            LblTableDataTopHypopnoeMaximum.Text = Format(.ObstructiveHypopnoeStatistic.Maximum, "0.0") & " / h"
                            If Not .ObstructiveHypopnoeStatistic.MaximumDate = Nothing Then
                                LblTableDataBottomHypopnoeMaximum.Text = .ObstructiveHypopnoeStatistic.MaximumDate.ToString("dd.MM.yyyy")
                            Else
                                LblTableDataBottomHypopnoeMaximum.Text = "--"
                            End If

                        ' Every other device shows the general HypopnoeStatistic.
                        Case Else
                            LblTableDataHypopnoeAverage.Text = Format(.HypopnoeStatistic.Average, "0.0") & " / h"
                            LblTableDataTopHypopnoeMinimum.Text = Format(.HypopnoeStatistic.Minimum, "0.0") & " / h"
                            If Not .HypopnoeStatistic.MinimumDate = Nothing Then
                                LblTableDataBottomHypopnoeMinimum.Text = .HypopnoeStatistic.MinimumDate.ToString("dd.MM.yyyy")
                            Else
                                LblTableDataBottomHypopnoeMinimum.Text = "--"
                            End If
                            LblTableDataTopHypopnoeMaximum.Text = Format(.HypopnoeStatistic.Maximum, "0.0") & " / h"
                            If Not .HypopnoeStatistic.MaximumDate = Nothing Then
                                LblTableDataBottomHypopnoeMaximum.Text = .HypopnoeStatistic.MaximumDate.ToString("dd.MM.yyyy")
                            Else
                                LblTableDataBottomHypopnoeMaximum.Text = "--"
                            End If
                    End Select

                    ' Breathing resistance is shown as a rate per hour like the event rows.
                    LblTableDataRespirationAverage.Text = Format(.BreathResistanceStatistic.Average, "0.0") & " / h"
                    LblTableDataTopRespirationMinimum.Text = Format(.BreathResistanceStatistic.Minimum, "0.0") & " / h"
                    If Not .BreathResistanceStatistic.MinimumDate = Nothing Then
                        LblTableDataBottomRespirationMinimum.Text = .BreathResistanceStatistic.MinimumDate.ToString("dd.MM.yyyy")
                    Else
                        LblTableDataBottomRespirationMinimum.Text = "--"
                    End If
                    LblTableDataTopRespirationMaximum.Text = Format(.BreathResistanceStatistic.Maximum, "0.0") & " / h"
                    If Not .BreathResistanceStatistic.MaximumDate = Nothing Then
                        LblTableDataBottomRespirationMaximum.Text = .BreathResistanceStatistic.MaximumDate.ToString("dd.MM.yyyy")
                    Else
                        LblTableDataBottomRespirationMaximum.Text = "--"
                    End If

                    ' Snoring uses the same per-hour format and date handling.
                    LblTableDataSnoringAverage.Text = Format(.SnoreStatistic.Average, "0.0") & " / h"
                    LblTableDataTopSnoringMinimum.Text = Format(.SnoreStatistic.Minimum, "0.0") & " / h"
                    If Not .SnoreStatistic.MinimumDate = Nothing Then
                        LblTableDataBottomSnoringMinimum.Text = .SnoreStatistic.MinimumDate.ToString("dd.MM.yyyy")
                    Else
                        LblTableDataBottomSnoringMinimum.Text = "--"
                    End If
                    LblTableDataTopSnoringMaximum.Text = Format(.SnoreStatistic.Maximum, "0.0") & " / h"
                    If Not .SnoreStatistic.MaximumDate = Nothing Then
                        LblTableDataBottomSnoringMaximum.Text = .SnoreStatistic.MaximumDate.ToString("dd.MM.yyyy")
                    Else
                        LblTableDataBottomSnoringMaximum.Text = "--"
                    End If

                    ' Only the AHI average depends on the device. Its minimum, maximum and their
                    ' dates below always come from ApnoeHypopnoeIndexStatistic. The AHI figures
                    ' carry no unit.
                    Select Case DeviceModel.getInstance.CurrentDevice.ID

                        Case AcceptedDevices.CARATETIFLEX.ID, _
                             AcceptedDevices.VECTORETIFLEX.ID, _
                             AcceptedDevices.VECTORETFLEX.ID, _
                             AcceptedDevices.TREND2FLEX.ID, _
                             AcceptedDevices.VIVA4FLEX.ID, _
                             AcceptedDevices.ATMOIVORYFLEX.ID

                            ' The six flex devices, the same IDs as in the FPAP E-Flex test, use
                            ' the CPAP AHI statistic for the average.
                            LblTableDataAHIAverage.Text = Format(.CPAPApnoeHypopnoeIndexStatistic.Average, "0.0")

                        Case AcceptedDevices.POINT2AUTOCPAP.ID, _
                            AcceptedDevices.POINT2CPAP.ID, _
                            AcceptedDevices.POINT2ST20.ID, _
                            AcceptedDevices.ATMOVITALAUTOCPAP.ID, _
                            AcceptedDevices.ATMOVITALCPAP.ID, _
                            AcceptedDevices.ATMOVITALST20.ID, _
                            AcceptedDevices.POINT2S20.ID, _
                            AcceptedDevices.POINT2ST25.ID, _
                            AcceptedDevices.ATMOVITALST25.ID, _
                            AcceptedDevices.ATMOVITALS20.ID
                            ' The same ten IDs as the hypopnoea branch use the apnoea plus
                            ' obstructive hypopnoea index for the average.
                            LblTableDataAHIAverage.Text = Format(.Apnoe_ObstructiveHypopnoeIndexStatistic.Average, "0.0")

                        Case Else
                            ' All remaining devices use the general AHI statistic for the average,
                            ' which matches the source of the minimum and maximum below.
                            LblTableDataAHIAverage.Text = Format(.ApnoeHypopnoeIndexStatistic.Average, "0.0")
                    End Select
                    ' This minimum is read from the general AHI statistic for every device,
                    ' whichever average was chosen above.
                    LblTableDataTopAHIMinimum.Text = Format(.ApnoeHypopnoeIndexStatistic.Minimum, "0.0")

                    If Not .ApnoeHypopnoeIndexStatistic.MinimumDate = Nothing Then
                        LblTableDataBottomAHIMinimum.Text = .ApnoeHypopnoeIndexStatistic.MinimumDate.ToString("dd.MM.yyyy")
                    Else
                        LblTableDataBottomAHIMinimum.Text = "--"
                    End If
                    LblTableDataTopAHIMaximum.Text = Format(.ApnoeHypopnoeIndexStatistic.Maximum, "0.0")
                    If Not .ApnoeHypopnoeIndexStatistic.MaximumDate = Nothing Then
                        LblTableDataBottomAHIMaximum.Text = .ApnoeHypopnoeIndexStatistic.MaximumDate.ToString("dd.MM.yyyy")
                    Else
                        LblTableDataBottomAHIMaximum.Text = "--"
                    End If

                    ' Oxygen figures are percentages, formatted like the others and followed by %.
                    LblTableDataOxigeneAverage.Text = Format(.OxigeneStatistic.Average, "0.0") & " %"
                    LblTableDataTopOxiMinimum.Text = Format(.OxigeneStatistic.Minimum, "0.0") & " %"
                    If Not .OxigeneStatistic.MinimumDate = Nothing Then
                        LblTableDataBottomOxiMinimum.Text = .OxigeneStatistic.MinimumDate.ToString("dd.MM.yyyy")
                    Else
                        LblTableDataBottomOxiMinimum.Text = "--"
                    End If
                    LblTableDataTopOxiMaximum.Text = Format(.OxigeneStatistic.Maximum, "0.0") & " %"
                    If Not .OxigeneStatistic.MaximumDate = Nothing Then
                        LblTableDataBottomOxiMaximum.Text = .OxigeneStatistic.MaximumDate.ToString("dd.MM.yyyy")
                    Else
                        LblTableDataBottomOxiMaximum.Text = "--"
                    End If

                    ' Pulse figures use bpm, with the same default-date rule for the date labels.
                    LblTableDataPulseAverage.Text = Format(.PulseStatistic.Average, "0.0") & " bpm"
                    LblTableDataTopPulseMinimum.Text = Format(.PulseStatistic.Minimum, "0.0") & " bpm"
                    If Not .PulseStatistic.MinimumDate = Nothing Then
                        LblTableDataBottomPulseMinimum.Text = .PulseStatistic.MinimumDate.ToString("dd.MM.yyyy")
                    Else
                        LblTableDataBottomPulseMinimum.Text = "--"
                    End If
                    LblTableDataTopPulseMaximum.Text = Format(.PulseStatistic.Maximum, "0.0") & " bpm"
                    If Not .PulseStatistic.MaximumDate = Nothing Then
                        LblTableDataBottomPulseMaximum.Text = .PulseStatistic.MaximumDate.ToString("dd.MM.yyyy")
                    Else
                        LblTableDataBottomPulseMaximum.Text = "--"
                    End If

                    ' Each pair is read as Key = pressure and Value = percent share. The loop adds
                    ' the shares in list order and stops at the first pair where the running sum
                    ' reaches 95.
                    Dim pressureByPercentList As IList = .getPressureDistributionValueList()
                    Dim pair As ValuePair
                    Dim value As Single
                    Dim pos90Percent As Single
                    ' Example: shares 40, 30 and 26 at keys 5, 6 and 7 give running sums 40, 70
                    ' and 96, so the key 7 is taken. If the sum never reaches 95, pos90Percent
                    ' stays 0.
                    For Each pair In pressureByPercentList
                        value += CType(pair.Value, Single)
                        If value >= 95 Then
                            pos90Percent = CType(pair.Key, Single)
                            Exit For
                        End If
                    Next

                    Dim percentOfDetection As Integer

                    ' A result of 0, whether from no match or from a key of 0, leaves the sentence
                    ' empty. Otherwise 0.5 is added, so key 7 becomes 7.5.
                    If pos90Percent <> 0 Then
                        pos90Percent += Convert.ToSingle(0.5)

                        Dim underPressureText As String = getResourceString(PRFrmMain.StatLng, StatResourcesIndex.PERCENT_OF_TIME_WAS_BELOW_THERAPY_PRESSURE_OF, "??A % of Time Therapy Pressure was below ??C ??D.")
                        percentOfDetection = 95
                        underPressureText = underPressureText.Replace("??A", percentOfDetection.ToString())
                        ' The number is inserted with the current culture's decimal separator, so
                        ' 7.5 may appear as 7,5.
                        underPressureText = underPressureText.Replace("??C", pos90Percent.ToString())
                        ' ??D is replaced last, and the result goes straight into the label.
                        Lbl90percentUnderSomePressure.Text = underPressureText.Replace("??D", m_PressureUnit)
                    Else
                        Lbl90percentUnderSomePressure.Text = String.Empty
                    End If

                    ' pos90Percent must be reset before this loop, or a value from the pressure
                    ' loop would survive when the event list never reaches 95. value2 starts at 0
                    ' as a new local.
                    Dim eventByPercentList As IList = .getEventsPerPressureValueList()
                    pos90Percent = 0
                    Dim pair2 As ValuePair
                    Dim value2 As Single
                    For Each pair2 In eventByPercentList
                        value2 += CType(pair2.Value, Single)
                        If value2 >= 95 Then
                            pos90Percent = CType(pair2.Key, Single)
                            Exit For
                        End If
                    Next

                    ' Same 0-means-empty rule and the same 0.5 added as for the pressure sentence.
                    If pos90Percent <> 0 Then
                        pos90Percent += Convert.ToSingle(0.5)

                        Dim underPressureText As String = getResourceString(PRFrmMain.StatLng, StatResourcesIndex.PERCENT_OF_EVENTS_OCCURRED_AT_A_THERAPY_PRESSURE_OF_LESS_THAN, "??A % of Events occurred at a Therapy Pressure of less than ??C ??D.")
                        percentOfDetection = 95
                        underPressureText = underPressureText.Replace("??A", percentOfDetection.ToString())
                        ' The events sentence uses the same placeholders and the same percentage,
                        ' 95.
                        underPressureText = underPressureText.Replace("??C", pos90Percent.ToString)
                        Lbl90percentOfEventUnderSomePRessure.Text = underPressureText.Replace("??D", m_PressureUnit)
                    Else
                        Lbl90percentOfEventUnderSomePRessure.Text = String.Empty
                    End If

                    ' The final-text panel is shown when at least one of the two sentences has
                    ' text, and hidden only when both are empty.
                    If Lbl90percentUnderSomePressure.Text = String.Empty And Lbl90percentOfEventUnderSomePRessure.Text = String.Empty Then
                        Me.PnlFinalText.Visible = False
                    Else
                        PnlFinalText.Visible = True
                    End If

                End With
            End If

        Catch ex As Exception
            ' The exception is only logged. The form stays open with whatever labels were filled
            ' before the failure.
            log.Error("Error while tried to get Data in Statistic Protocol", ex)
        End Try

    End Sub

#End Region

End Class
