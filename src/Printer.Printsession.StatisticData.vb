' Collects the therapy statistics of the current device into a table of ready-to-print strings
' keyed by StatisticEntries values. getStatisticData first picks the pressure unit from the device
' parameters. It then reads the device's statistic model and stores an average, a minimum and a
' maximum, with the dates of the minimum and maximum, for each measured quantity: pressure, the
' apnoea and hypopnoea kinds, breath resistance, snoring, AHI, oxygen and pulse. It ends with two
' sentences built from localized templates that give the pressure below which 95 percent of
' therapy time and of events fell. The table stays empty when no device is current, and the method
' returns Nothing if any step throws.
Imports System.Collections.Generic
Imports log4net
Imports ObdeRa.common
Imports System.Drawing.Printing
Imports System.Drawing
Imports ObdeRa.gui
Imports ObdeRa.devicelog

Partial Public Class Printer
#Region "Printsession"
  Partial Class Printsession

    ''' <summary>
    ''' Keys of the table built by getStatisticData. Each measured quantity has five entries:
    ''' average, minimum, minimum date, maximum and maximum date. The last two entries hold the
    ''' distribution sentences.
    ''' </summary>
'    Private Enum StatisticEntries
'      PressureAverage
'      PressureMinimum
'      PressureMinimumDate
'      PressureMaximum
'      PressureMaximumDate
'      ApnoeAverage
'      ApnoeMinimum
'      ApnoeMinimumDate
'      ApnoeMaximum
'      ApnoeMaximumDate
'      CApnoeAverage
'      CApnoeMinimum
'      CApnoeMinimumDate
'      CApnoeMaximum
'      CApnoeMaximumDate
'      ObstructApnoeAverage
'      ObstructMinimum
'      ObstructMinimumDate
'      ObstructMaximum
'      ObstructMaximumDate
'      MergedApnoeAverage
'      MergedApnoeMinimum
'      MergedApnoeMinimumDate
'      MergedApnoeMaximum
'      MergedApnoeMaximumDate
'      HypopnoeAverage
'      HypopnoeMinimum
'      HypopnoeMinimumDate
'      HypopnoeMaximum
'      HypopnoeMaximumDate
'      ObstructiveHypopnoeAverage
'      ObstructiveHypopnoeMinimum
'      ObstructiveHypopnoeMinimumDate
'      ObstructiveHypopnoeMaximum
'      ObstructiveHypopnoeMaximumDate
'      RespirationAverage
'      RespirationMinimum
'      RespirationMinimumDate
'      RespirationMaximum
'      RespirationMaximumDate
'      SnoringAverage
'      SnoringMinimum
'      SnoringMinimumDate
'      SnoringMaximum
'      SnoringMaximumDate
'      AHIAverage
'      AHIMinimum
'      AHIMinimumDate
'      AHIMaximum
'      AHIMaximumDate
'      OxigeneAverage
'      OxigeneMinimum
'      OxigeneMinimumDate
'      OxigeneMaximum
'      OxigeneMaximumDate
'      PulseAverage
'      PulseMinimum
'      PulseMinimumDate
'      PulseMaximum
'      PulseMaximumDate
'      PercentageAddictedPressureDistiribution
'      PercentageAddictedEvaluationDistribution
'    End Enum

    Private Function getStatisticData() As Hashtable
      ' Hashtable.Add throws on a duplicate key, so each StatisticEntries key may be added only
      ' once on every path. A second Add for the same key would jump to the Catch, and the caller
      ' would get Nothing instead of the table.
      Dim stats As New Hashtable
      Dim unit As String
      Dim valueList As IList
      ' Running total of the event distribution percentages. It starts at zero because a local
      ' Single defaults to 0, and it is used for only one pass.
      Dim eventSum As Single
      Dim pressureSum As Single
      Dim text As String
      ' Pressure at which a running percentage first reaches 95. It starts at 0, so if the
      ' pressure distribution never reaches 95 the sentence reports 0.5.
      Dim limit As Single
      Dim pressurePair As ValuePair
      Dim eventPair As ValuePair

      Try
        ' This default unit is used when the device parameter table is absent or has no pressure
        ' unit entry. The same unit is appended to the pressure values and substituted into both
        ' distribution sentences.
        unit = "hPa"
        Dim statistic As TherapyStatistics
        Dim deviceId As String
        Dim percent As Integer

        If Device.DevicePara IsNot Nothing Then
          ' An index of -1 means the parameter list has no pressure unit entry. Otherwise the
          ' saved value of that parameter is turned into the display string.
          If Deklarationen.ParaNames.PressureUnit <> -1 Then
            unit = ViewUtils.getUnitString(CInt(Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.PressureUnit).Saved))
          End If
        End If

        ' Without a current device no entry is added and the caller receives an empty table.
        If DeviceModel.getInstance().CurrentDevice IsNot Nothing Then
          statistic = DeviceModel.getInstance().CurrentDevice.DeviceLogs.StatisticModel

          ' Every quantity follows the same pattern: average, minimum and maximum are formatted
          ' with one decimal place using the current culture's separator. Pressure values also
          ' carry the unit, so 8.26 becomes "8.3 hPa".
          stats.Add(StatisticEntries.PressureAverage, Format(statistic.PressureStatistik.Average, "0.0") & " " & unit)
          stats.Add(StatisticEntries.PressureMinimum, Format(statistic.PressureStatistik.Minimum, "0.0") & " " & unit)
          ' Date.MinValue marks a minimum or maximum without a recorded date; it is printed as
          ' "--" rather than as 01.01.0001.
          If statistic.PressureStatistik.MinimumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.PressureMinimumDate, statistic.PressureStatistik.MinimumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.PressureMinimumDate, "--")
          End If
          stats.Add(StatisticEntries.PressureMaximum, Format(statistic.PressureStatistik.Maximum, "0.0") & " " & unit)
          If statistic.PressureStatistik.MaximumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.PressureMaximumDate, statistic.PressureStatistik.MaximumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.PressureMaximumDate, "--")
          End If

          ' Apnoea through snoring values get the " / h" suffix instead of the pressure unit.
          stats.Add(StatisticEntries.ApnoeAverage, Format(statistic.ApnoeStatistic.Average, "0.0") & " / h")
          stats.Add(StatisticEntries.ApnoeMinimum, Format(statistic.ApnoeStatistic.Minimum, "0.0") & " / h")
          If statistic.ApnoeStatistic.MinimumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.ApnoeMinimumDate, statistic.ApnoeStatistic.MinimumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.ApnoeMinimumDate, "--")
          End If
          stats.Add(StatisticEntries.ApnoeMaximum, Format(statistic.ApnoeStatistic.Maximum, "0.0") & " / h")
          If statistic.ApnoeStatistic.MaximumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.ApnoeMaximumDate, statistic.ApnoeStatistic.MaximumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.ApnoeMaximumDate, "--")
          End If

          stats.Add(StatisticEntries.CApnoeAverage, Format(statistic.CentralApnoeStatistic.Average, "0.0") & " / h")
          stats.Add(StatisticEntries.CApnoeMinimum, Format(statistic.CentralApnoeStatistic.Minimum, "0.0") & " / h")
          If statistic.CentralApnoeStatistic.MinimumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.CApnoeMinimumDate, statistic.CentralApnoeStatistic.MinimumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.CApnoeMinimumDate, "--")
          End If
          stats.Add(StatisticEntries.CApnoeMaximum, Format(statistic.CentralApnoeStatistic.Maximum, "0.0") & " / h")
          If statistic.CentralApnoeStatistic.MaximumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.CApnoeMaximumDate, statistic.CentralApnoeStatistic.MaximumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.CApnoeMaximumDate, "--")
          End If

          stats.Add(StatisticEntries.ObstructApnoeAverage, Format(statistic.ObstructiveApnoeStatistic.Average, "0.0") & " / h")
          stats.Add(StatisticEntries.ObstructMinimum, Format(statistic.ObstructiveApnoeStatistic.Minimum, "0.0") & " / h")
          If statistic.ObstructiveApnoeStatistic.MinimumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.ObstructMinimumDate, statistic.ObstructiveApnoeStatistic.MinimumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.ObstructMinimumDate, "--")
          End If
          stats.Add(StatisticEntries.ObstructMaximum, Format(statistic.ObstructiveApnoeStatistic.Maximum, "0.0") & " / h")
          If statistic.ObstructiveApnoeStatistic.MaximumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.ObstructMaximumDate, statistic.ObstructiveApnoeStatistic.MaximumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.ObstructMaximumDate, "--")
          End If

          stats.Add(StatisticEntries.MergedApnoeAverage, Format(statistic.MixedApnoeStatistic.Average, "0.0") & " / h")
          stats.Add(StatisticEntries.MergedApnoeMinimum, Format(statistic.MixedApnoeStatistic.Minimum, "0.0") & " / h")
          If statistic.MixedApnoeStatistic.MinimumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.MergedApnoeMinimumDate, statistic.MixedApnoeStatistic.MinimumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.MergedApnoeMinimumDate, "--")
          End If
          stats.Add(StatisticEntries.MergedApnoeMaximum, Format(statistic.MixedApnoeStatistic.Maximum, "0.0") & " / h")
          If statistic.MixedApnoeStatistic.MaximumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.MergedApnoeMaximumDate, statistic.MixedApnoeStatistic.MaximumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.MergedApnoeMaximumDate, "--")
          End If

          stats.Add(StatisticEntries.HypopnoeAverage, Format(statistic.HypopnoeStatistic.Average, "0.0") & " / h")
          stats.Add(StatisticEntries.HypopnoeMinimum, Format(statistic.HypopnoeStatistic.Minimum, "0.0") & " / h")
          If statistic.HypopnoeStatistic.MinimumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.HypopnoeMinimumDate, statistic.HypopnoeStatistic.MinimumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.HypopnoeMinimumDate, "--")
          End If
          stats.Add(StatisticEntries.HypopnoeMaximum, Format(statistic.HypopnoeStatistic.Maximum, "0.0") & " / h")
          If statistic.HypopnoeStatistic.MaximumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.HypopnoeMaximumDate, statistic.HypopnoeStatistic.MaximumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.HypopnoeMaximumDate, "--")
          End If

          stats.Add(StatisticEntries.ObstructiveHypopnoeAverage, Format(statistic.ObstructiveHypopnoeStatistic.Average, "0.0") & " / h")
          stats.Add(StatisticEntries.ObstructiveHypopnoeMinimum, Format(statistic.ObstructiveHypopnoeStatistic.Minimum, "0.0") & " / h")
          If statistic.ObstructiveHypopnoeStatistic.MinimumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.ObstructiveHypopnoeMinimumDate, statistic.ObstructiveHypopnoeStatistic.MinimumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.ObstructiveHypopnoeMinimumDate, "--")
          End If
          stats.Add(StatisticEntries.ObstructiveHypopnoeMaximum, Format(statistic.ObstructiveHypopnoeStatistic.Maximum, "0.0") & " / h")
          If statistic.ObstructiveHypopnoeStatistic.MaximumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.ObstructiveHypopnoeMaximumDate, statistic.ObstructiveHypopnoeStatistic.MaximumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.ObstructiveHypopnoeMaximumDate, "--")
          End If

          ' Breath resistance statistics fill the Respiration entries with the same " / h" suffix.
          stats.Add(StatisticEntries.RespirationAverage, Format(statistic.BreathResistanceStatistic.Average, "0.0") & " / h")
          stats.Add(StatisticEntries.RespirationMinimum, Format(statistic.BreathResistanceStatistic.Minimum, "0.0") & " / h")
          If statistic.BreathResistanceStatistic.MinimumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.RespirationMinimumDate, statistic.BreathResistanceStatistic.MinimumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.RespirationMinimumDate, "--")
          End If
          stats.Add(StatisticEntries.RespirationMaximum, Format(statistic.BreathResistanceStatistic.Maximum, "0.0") & " / h")
          If statistic.BreathResistanceStatistic.MaximumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.RespirationMaximumDate, statistic.BreathResistanceStatistic.MaximumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.RespirationMaximumDate, "--")
          End If

          stats.Add(StatisticEntries.SnoringAverage, Format(statistic.SnoreStatistic.Average, "0.0") & " / h")
          stats.Add(StatisticEntries.SnoringMinimum, Format(statistic.SnoreStatistic.Minimum, "0.0") & " / h")
          If statistic.SnoreStatistic.MinimumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.SnoringMinimumDate, statistic.SnoreStatistic.MinimumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.SnoringMinimumDate, "--")
          End If
          stats.Add(StatisticEntries.SnoringMaximum, Format(statistic.SnoreStatistic.Maximum, "0.0") & " / h")
          If statistic.SnoreStatistic.MaximumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.SnoringMaximumDate, statistic.SnoreStatistic.MaximumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.SnoringMaximumDate, "--")
          End If

          If DeviceModel.getInstance().CurrentDevice IsNot Nothing Then
            deviceId = DeviceModel.getInstance().CurrentDevice.ID
            ' The source of the AHI average depends on the device ID. The first group of IDs uses
            ' the CPAP index, the second group uses the apnoea plus obstructive hypopnoea index,
            ' and every other ID uses the general index.
            Select Case deviceId
              Case devicedef.AcceptedDevices.CARATETIFLEX.ID, devicedef.AcceptedDevices.VECTORETIFLEX.ID, devicedef.AcceptedDevices.VECTORETFLEX.ID, devicedef.AcceptedDevices.TREND2FLEX.ID, devicedef.AcceptedDevices.VIVA4FLEX.ID, devicedef.AcceptedDevices.ATMOIVORYFLEX.ID
                stats.Add(StatisticEntries.AHIAverage, Format(statistic.CPAPApnoeHypopnoeIndexStatistic.Average, "0.0"))
              Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, devicedef.AcceptedDevices.POINT2CPAP.ID, devicedef.AcceptedDevices.POINT2ST20.ID, devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, devicedef.AcceptedDevices.ATMOVITALCPAP.ID, devicedef.AcceptedDevices.ATMOVITALST20.ID, devicedef.AcceptedDevices.POINT2S20.ID, devicedef.AcceptedDevices.POINT2ST25.ID, devicedef.AcceptedDevices.ATMOVITALST25.ID, devicedef.AcceptedDevices.ATMOVITALS20.ID
                stats.Add(StatisticEntries.AHIAverage, Format(statistic.Apnoe_ObstructiveHypopnoeIndexStatistic.Average, "0.0"))
              Case Else
                stats.Add(StatisticEntries.AHIAverage, Format(statistic.ApnoeHypopnoeIndexStatistic.Average, "0.0"))
            End Select
          End If
          ' Minimum, maximum and their dates always come from the general apnoea-hypopnoea index,
          ' whichever source supplied the average above.
          stats.Add(StatisticEntries.AHIMinimum, Format(statistic.ApnoeHypopnoeIndexStatistic.Minimum, "0.0"))
          If statistic.ApnoeHypopnoeIndexStatistic.MinimumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.AHIMinimumDate, statistic.ApnoeHypopnoeIndexStatistic.MinimumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.AHIMinimumDate, "--")
          End If
          stats.Add(StatisticEntries.AHIMaximum, Format(statistic.ApnoeHypopnoeIndexStatistic.Maximum, "0.0"))
          If statistic.ApnoeHypopnoeIndexStatistic.MaximumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.AHIMaximumDate, statistic.ApnoeHypopnoeIndexStatistic.MaximumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.AHIMaximumDate, "--")
          End If

          ' Oxygen and pulse values are added without any unit suffix.
          stats.Add(StatisticEntries.OxigeneAverage, Format(statistic.OxigeneStatistic.Average, "0.0"))
          stats.Add(StatisticEntries.OxigeneMinimum, Format(statistic.OxigeneStatistic.Minimum, "0.0"))
          If statistic.OxigeneStatistic.MinimumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.OxigeneMinimumDate, statistic.OxigeneStatistic.MinimumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.OxigeneMinimumDate, "--")
          End If
          stats.Add(StatisticEntries.OxigeneMaximum, Format(statistic.OxigeneStatistic.Maximum, "0.0"))
          If statistic.OxigeneStatistic.MaximumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.OxigeneMaximumDate, statistic.OxigeneStatistic.MaximumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.OxigeneMaximumDate, "--")
          End If

          stats.Add(StatisticEntries.PulseAverage, Format(statistic.PulseStatistic.Average, "0.0"))
          stats.Add(StatisticEntries.PulseMinimum, Format(statistic.PulseStatistic.Minimum, "0.0"))
          If statistic.PulseStatistic.MinimumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.PulseMinimumDate, statistic.PulseStatistic.MinimumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.PulseMinimumDate, "--")
          End If
          stats.Add(StatisticEntries.PulseMaximum, Format(statistic.PulseStatistic.Maximum, "0.0"))
          If statistic.PulseStatistic.MaximumDate <> Date.MinValue Then
            stats.Add(StatisticEntries.PulseMaximumDate, statistic.PulseStatistic.MaximumDate.ToString("dd.MM.yyyy"))
          Else
            stats.Add(StatisticEntries.PulseMaximumDate, "--")
          End If

          ' The list is walked in its own order, and each pair's Value is added to the running
          ' sum. The Key of the pair at which the sum first reaches 95 becomes the limit. For
          ' example, values 30, 40 and 30 with keys 6, 7 and 8 give sums of 30, 70 and 100, so the
          ' limit is 8.
          valueList = statistic.getPressureDistributionValueList()
          For Each pressurePair In valueList
            pressureSum += CSng(pressurePair.Value)
            If pressureSum >= 95.0F Then
              limit = CSng(pressurePair.Key)
              Exit For
            End If
          Next
          ' With the example above, key 8 becomes 8.5 in the sentence.
          limit += 0.5F
          ' Resource 96 is looked up in the statistics language table, with an English fallback.
          ' ??A, ??C and ??D are placeholders for the percentage, the limit and the unit.
          text = ResourceTools.getResourceString(Deklarationen.PRFrmMain.StatLng, 96, "??A % of Time Therapy Pressure was below ??C ??D.")
          percent = 95
          ' Each placeholder is replaced wherever it occurs. limit.ToString uses the current
          ' culture, so the decimal separator matches the locale.
          text = text.Replace("??A", percent.ToString())
          text = text.Replace("??C", limit.ToString())
          text = text.Replace("??D", unit)
          stats.Add(StatisticEntries.PercentageAddictedPressureDistiribution, text)

          ' Same cumulative 95 percent search, this time over events per pressure, with its own
          ' running sum in eventSum.
          valueList = statistic.getEventsPerPressureValueList()
          ' limit is reset because it still holds the pressure result, which would otherwise be
          ' read as a found event limit.
          limit = 0.0F
          For Each eventPair In valueList
            eventSum += CSng(eventPair.Value)
            If eventSum >= 95.0F Then
              limit = CSng(eventPair.Key)
              Exit For
            End If
          Next
          ' A limit of 0 means either that the sums never reached 95 or that the crossing pair had
          ' key 0. In both cases the sentence is left empty, but the key is still added so the
          ' table has every entry.
          If limit <> 0.0F Then
            limit += 0.5F
            text = ResourceTools.getResourceString(Deklarationen.PRFrmMain.StatLng, 97, "??A % of Events occurred at a Therapy Pressure of less than ??C ??D.")
            percent = 95
            text = text.Replace("??A", percent.ToString())
            text = text.Replace("??C", limit.ToString())
            text = text.Replace("??D", unit)
          Else
            text = String.Empty
          End If
          stats.Add(StatisticEntries.PercentageAddictedEvaluationDistribution, text)
          statistic = Nothing
        End If
        ' This is assigned only after every entry is added, so an exception anywhere above leaves
        ' the function's return value at Nothing.
        getStatisticData = stats
      Catch ex As Exception
        ' Errors are only logged and not rethrown, so callers must handle a Nothing result.
        Printer.log.ErrorFormat("Error in Method: getStatisticData , " & ex.ToString(), "PrinterModel.vb")
      End Try
    End Function

  End Class
#End Region

End Class
