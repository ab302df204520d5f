' Copies the current local date and time into the device's pending parameter changes, and turns a
' per-index array of change flags into Changed marks on the matching entries of DevicePara.
' setParaChanges walks DeviceParameters.Parameters and uses each definition's DataIndex twice:
' once as the position in the flag array, and once, through convertParaIndex, to find the
' ParaNames value that indexes DevicePara. Failures are caught in each method, so callers see no
' exception.
Imports System.reflection
Imports System.Data.OleDb
Imports ObdeRa.devicedef
Partial Public Class PointS20
    Inherits MonoLevel
    ''' <summary>
    ''' Each field is passed to prDeviceHandle.SaveParaChanges as a Long. If one save throws, the
    ''' saves before it stay in place and the rest are skipped.
    ''' </summary>
    Public Overrides Function WriteDateTimeNow()
        Try
            ' Now is read once so that every field comes from the same instant; separate reads
            ' could split across a minute or midnight rollover.
            Dim dtNow As Date = Now
            prDeviceHandle.SaveParaChanges(ParaNames.DateDay, CLng(DateAndTime.Day(dtNow)))
            prDeviceHandle.SaveParaChanges(ParaNames.DateMonth, CLng(Month(dtNow)))
            ' Only two digits of the year are stored, for example 2024 Mod 100 gives 24.
            prDeviceHandle.SaveParaChanges(ParaNames.DateYear, CLng(Year(dtNow) Mod 100))
            ' VB Weekday with its default first day counts Sunday as 1 through Saturday as 7.
            prDeviceHandle.SaveParaChanges(ParaNames.WeekDay, CLng(Weekday(dtNow)))
            prDeviceHandle.SaveParaChanges(ParaNames.TimeSecond, CLng(Second(dtNow)))
            prDeviceHandle.SaveParaChanges(ParaNames.TimeMinute, CLng(Minute(dtNow)))
            prDeviceHandle.SaveParaChanges(ParaNames.TimeHour, CLng(Hour(dtNow)))
        Catch ex As Exception
            ' The error is reported only when Debugvar is set; otherwise it is dropped silently.
            If Debugvar Then ErrorMessage("WriteDateTimeNow, " & ex.ToString(), "POINT")
        End Try
    End Function
    ''' <summary>
    ''' A Nothing array is ignored. Flags are read by DataIndex, and a flag can only set Changed to
    ''' 1, never clear it.
    ''' </summary>
    Public Sub setParaChanges(ByVal ParaChanges() As Boolean)
        Try
            If Not ParaChanges Is Nothing Then
                For Each crparameter As RCIParameterDefinition In DeviceParameters.Parameters
                    ' The bound check skips definitions whose DataIndex lies past the end of the
                    ' array, so a shorter array marks only the lower indices.
                    If (crparameter.DataIndex <= ParaChanges.Length - 1) Then
                        If ParaChanges(crparameter.DataIndex) Then
                            ' DataIndex is a position in the device's data layout, so it must be
                            ' translated into the ParaNames index that DevicePara uses.
                            DevicePara(convertParaIndex(crparameter.DataIndex)).Changed = 1
                        End If
                    End If
                Next
            End If

        Catch ex As Exception
            If Debugvar Then ErrorMessage("setParaChanges, " & ex.ToString(), "Point1700.vb")
            ' Unlike WriteDateTimeNow, this handler also logs the error whether or not Debugvar is
            ' set.
            log.ErrorFormat("error in method setParaChanges" & ex.ToString(), ex.StackTrace)
        End Try
    End Sub
    ''' <summary>
    ''' Maps a data-layout index to its ParaNames value. A key not in the table returns Nothing,
    ''' which becomes 0 as the Integer result.
    ''' </summary>
    Private Function convertParaIndex(ByVal RCIParaIndex As Object) As Integer

        ' The table is built anew on every call. Hashtable.Add would throw if a key repeated, so
        ' each key appears only once.
        Dim ConvertTable As New Hashtable
        ConvertTable.Add(1, ParaNames.TimeSecond)
        ConvertTable.Add(2, ParaNames.TimeMinute)
        ConvertTable.Add(3, ParaNames.TimeHour)

        ' The gaps between keys follow the width of the value before them. PressCPAP at 25 and
        ' SoftPressCPAP at 27 leave one index unused between them.
        ConvertTable.Add(5, ParaNames.DateDay)
        ConvertTable.Add(6, ParaNames.DateMonth)
        ConvertTable.Add(7, ParaNames.DateYear)
        ConvertTable.Add(8, ParaNames.Language)
        ConvertTable.Add(9, ParaNames.Mode)
        ConvertTable.Add(10, ParaNames.AutoState)
        ConvertTable.Add(11, ParaNames.MaskTestTime)
        ConvertTable.Add(12, ParaNames.SoftStartTime)
        ConvertTable.Add(13, ParaNames.HeatingStep)
        ConvertTable.Add(14, ParaNames.LCD)
        ConvertTable.Add(15, ParaNames.BlowerState)
        ConvertTable.Add(16, ParaNames.DisplayIntro)
        ConvertTable.Add(17, ParaNames.DisplaySWVersion)
        ConvertTable.Add(18, ParaNames.DisplayTherapy)
        ConvertTable.Add(19, ParaNames.EEPROMStorage)
        ConvertTable.Add(20, ParaNames.DisplayParameter)
        ConvertTable.Add(21, ParaNames.AutoTime)
        ConvertTable.Add(22, ParaNames.MaskAlarmTime)
        ConvertTable.Add(23, ParaNames.AlarmClockSlumber)
        ConvertTable.Add(24, ParaNames.PressStep)
        ConvertTable.Add(25, ParaNames.PressCPAP)
        ConvertTable.Add(27, ParaNames.SoftPressCPAP)
        ConvertTable.Add(29, ParaNames.MinPress)
        ConvertTable.Add(31, ParaNames.MaxPress)
        ConvertTable.Add(33, ParaNames.StartPress)
        ConvertTable.Add(35, ParaNames.SoftPressAPAP)
        ConvertTable.Add(37, ParaNames.PinCode)
        ConvertTable.Add(38, ParaNames.PinState)
        ConvertTable.Add(39, ParaNames.AlarmClock)
        ConvertTable.Add(40, ParaNames.AlarmClockHour)
        ConvertTable.Add(41, ParaNames.AutoPress)
        ConvertTable.Add(43, ParaNames.MaskAlarmPress)
        ConvertTable.Add(45, ParaNames.StandByTime)
        ConvertTable.Add(49, ParaNames.BlowerTime)
        ConvertTable.Add(53, ParaNames.TherapyTime)
        ConvertTable.Add(57, ParaNames.FilterTime)
        ConvertTable.Add(61, ParaNames.StandByCycle)
        ConvertTable.Add(65, ParaNames.BlowerCycle)
        ConvertTable.Add(69, ParaNames.FilterCycle)
        ConvertTable.Add(73, ParaNames.StandByRealTime)
        ConvertTable.Add(77, ParaNames.BlowerRealTime)
        ' The next key is 113, and 113 - 81 gives the 32 bytes noted here.
        ConvertTable.Add(81, ParaNames.IntroText) '32 bytes
        ConvertTable.Add(113, ParaNames.SerialNumber)
        ConvertTable.Add(145, ParaNames.StandByServiceTime)
        ConvertTable.Add(149, ParaNames.BlowerServiceTime)
        ConvertTable.Add(153, ParaNames.ExistingLanguage)
        ConvertTable.Add(157, ParaNames.MenuType)
        ConvertTable.Add(158, ParaNames.FlexLevel)
        ConvertTable.Add(159, ParaNames.PressFlex)
        ConvertTable.Add(161, ParaNames.SoftPressFlex)
        ConvertTable.Add(163, ParaNames.AutoPress2)
        ConvertTable.Add(165, ParaNames.PressureInsp)
        ConvertTable.Add(167, ParaNames.PressureExsp)
        ConvertTable.Add(169, ParaNames.SoftPressBIPAP)
        ConvertTable.Add(171, ParaNames.SlopeInsp)
        ConvertTable.Add(173, ParaNames.SlopeExsp)
        ConvertTable.Add(175, ParaNames.Trigger) '1 bytes
        ConvertTable.Add(176, ParaNames.Frequency)
        ConvertTable.Add(177, ParaNames.InspirationPerCent)
        ConvertTable.Add(178, ParaNames.DelayTime)
        ConvertTable.Add(179, ParaNames.MinimumInspirationTime)
        ConvertTable.Add(181, ParaNames.MaximumInspirationTime)
        ConvertTable.Add(184, ParaNames.ITrigger)
        ConvertTable.Add(185, ParaNames.ETrigger)
        ConvertTable.Add(186, ParaNames.PressureUnit)
        ' Keys 175 and 187 both map to ParaNames.Trigger, so a change flag at either index marks
        ' the same DevicePara entry.
        ConvertTable.Add(187, ParaNames.Trigger)
        ConvertTable.Add(188, ParaNames.RampAtPressureChange)
        ConvertTable.Add(189, ParaNames.MaskType)
        ConvertTable.Add(190, ParaNames.AZV)
        ConvertTable.Add(191, ParaNames.InspirationPerTime)
        ConvertTable.Add(192, ParaNames.SafetyFrequency)
        ConvertTable.Add(193, ParaNames.TargetVolume)
        ConvertTable.Add(194, ParaNames.AdditionalPressure)
        ConvertTable.Add(195, ParaNames.AlarmAirOutlet)
        ConvertTable.Add(196, ParaNames.AlarmLowMinuteVolume)
        ConvertTable.Add(197, ParaNames.AlarmApnea)
        ConvertTable.Add(198, ParaNames.EDS)
        ConvertTable.Add(199, ParaNames.EEPROMSaveType)
        ' The lookup uses the Object as given. Hashtable compares keys by value and type, so the
        ' table's Integer keys only match a boxed Integer.
        Return ConvertTable(RCIParaIndex)

    End Function

End Class
