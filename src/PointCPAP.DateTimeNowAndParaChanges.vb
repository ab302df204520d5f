' Stamps the current date and time into the device's parameter changes, and marks device
' parameters as changed from a flag array indexed by RCI data index. WriteDateTimeNow reads the
' clock once and passes each date and time field to prDeviceHandle.SaveParaChanges. setParaChanges
' walks the defined RCI parameters, tests each one's flag, and uses convertParaIndex to turn the
' RCI data index into a ParaNames value that indexes Device.DevicePara. Option Strict Off lets
' convertParaIndex take an untyped argument and return the Hashtable's Object item as an Integer.
Option Strict Off
Option Explicit On

Imports System
Imports System.Timers
Imports ObdeRa.devicedef


Partial Public Class PointCPAP
    Inherits MonoLevel

#Region "Private Functions"
#Region "Zeitstempeln"
    'Datum und Zeit eines Therapie- oder Alarmendes wird übertragen

    Public Overrides Function WriteDateTimeNow() As Object
        ' Any exception from reading the clock or saving a field ends the method here, so fields
        ' after the failing one are not saved.
        Try
            'hier den Tag einsetzen DateDay
            'den tag
            Dim dtNow As Date = Now
            prDeviceHandle.SaveParaChanges(ParaNames.DateDay, CLng(DateAndTime.Day(dtNow)))

            ' Month is 1 to 12 and Day is 1 to 31, both taken from the same dtNow.
            prDeviceHandle.SaveParaChanges(ParaNames.DateMonth, CLng(Month(dtNow)))

            'das jahr
            prDeviceHandle.SaveParaChanges(ParaNames.DateYear, CLng(Year(dtNow) Mod 100))

            'wochentag
            prDeviceHandle.SaveParaChanges(ParaNames.WeekDay, CLng(Weekday(dtNow)))

            'sekunden
            prDeviceHandle.SaveParaChanges(ParaNames.TimeSecond, CLng(Second(dtNow)))

            'minuten
            prDeviceHandle.SaveParaChanges(ParaNames.TimeMinute, CLng(Minute(dtNow)))


            'stunden
            prDeviceHandle.SaveParaChanges(ParaNames.TimeHour, CLng(Hour(dtNow)))

        Catch ex As Exception
            ' The error text is shown only when Debugvar is set; otherwise the failure is silent.
            If Debugvar Then ErrorMessage("WriteDateTimeNow, " + ex.ToString, "POINT")
        End Try

    End Function
    ''' <summary>
    ''' A Nothing array leaves every parameter untouched; a False entry leaves the matching
    ''' parameter's Changed value as it was, so this only ever sets flags and never clears them.
    ''' </summary>
    Public Sub setParaChanges(ByVal ParaChanges() As Boolean)
        Try
            If ParaChanges IsNot Nothing Then
                For Each para As devicedef.RCIParameterDefinition In devicedef.DeviceParameters.Parameters


                    ' Guards the array bound, so a parameter whose DataIndex lies past the end of
                    ' a shorter array, for example index 120 with a 100-element array, is skipped
                    ' instead of throwing.
                    If para.DataIndex <= ParaChanges.Length - 1 Then
                        If ParaChanges(para.DataIndex) Then
                            ' The RCI index is translated before indexing DevicePara, because
                            ' DevicePara is addressed by the ParaNames value, not by the RCI data
                            ' index.
                            Device.DevicePara(convertParaIndex(para.DataIndex)).Changed = 1
                        End If
                    End If



                Next
            End If
        Catch e As Exception
            If Debugvar Then ErrorMessage("setParaChanges, " + e.ToString, "Point1700.vb")
            ' Unlike the debug message, this log entry is written whenever an exception is caught.
            log.ErrorFormat("error in method setParaChanges" + e.ToString(), e.StackTrace)

        End Try

    End Sub

    ''' <summary>
    ''' Looks up the ParaNames value for an RCI data index. An index with no entry, such as 4, makes
    ''' Hashtable.Item return Nothing, which converts to 0.
    ''' </summary>
    Private Function convertParaIndex(ByVal RCIParaIndex) As Integer
        ' The table is built anew on every call, so nothing is kept between calls.
        Dim Hashtable As New Hashtable
        Hashtable.Add(1, ParaNames.TimeSecond)
        Hashtable.Add(2, ParaNames.TimeMinute)
        Hashtable.Add(3, ParaNames.TimeHour)
        Hashtable.Add(5, ParaNames.DateDay)
        Hashtable.Add(6, ParaNames.DateMonth)
        Hashtable.Add(7, ParaNames.DateYear)
        Hashtable.Add(8, ParaNames.Language)
        Hashtable.Add(9, ParaNames.Mode)
        Hashtable.Add(10, ParaNames.AutoState)
        Hashtable.Add(11, ParaNames.MaskTestTime)
        Hashtable.Add(12, ParaNames.SoftStartTime)
        Hashtable.Add(13, ParaNames.HeatingStep)
        Hashtable.Add(14, ParaNames.LCD)
        Hashtable.Add(15, ParaNames.BlowerState)
        Hashtable.Add(16, ParaNames.DisplayIntro)
        Hashtable.Add(17, ParaNames.DisplaySWVersion)
        Hashtable.Add(18, ParaNames.DisplayTherapy)
        Hashtable.Add(19, ParaNames.EEPROMStorage)
        Hashtable.Add(20, ParaNames.DisplayParameter)
        Hashtable.Add(21, ParaNames.AutoTime)
        Hashtable.Add(22, ParaNames.MaskAlarmTime)
        Hashtable.Add(23, ParaNames.AlarmClockSlumber)
        Hashtable.Add(24, ParaNames.PressStep)
        Hashtable.Add(25, ParaNames.PressCPAP)
        Hashtable.Add(27, ParaNames.SoftPressCPAP)
        Hashtable.Add(29, ParaNames.MinPress)
        Hashtable.Add(31, ParaNames.MaxPress)
        Hashtable.Add(33, ParaNames.StartPress)
        Hashtable.Add(35, ParaNames.SoftPressAPAP)
        Hashtable.Add(37, ParaNames.PinCode)
        Hashtable.Add(38, ParaNames.PinState)
        Hashtable.Add(39, ParaNames.AlarmClock)
        Hashtable.Add(40, ParaNames.AlarmClockHour)
        Hashtable.Add(41, ParaNames.AutoPress)
        Hashtable.Add(43, ParaNames.MaskAlarmPress)
        Hashtable.Add(45, ParaNames.StandByTime)
        Hashtable.Add(49, ParaNames.BlowerTime)
        Hashtable.Add(53, ParaNames.TherapyTime)
        Hashtable.Add(57, ParaNames.FilterTime)
        Hashtable.Add(61, ParaNames.StandByCycle)
        Hashtable.Add(65, ParaNames.BlowerCycle)
        Hashtable.Add(69, ParaNames.FilterCycle)
        Hashtable.Add(73, ParaNames.StandByRealTime)
        Hashtable.Add(77, ParaNames.BlowerRealTime)
        Hashtable.Add(81, ParaNames.IntroText)
        Hashtable.Add(113, ParaNames.SerialNumber)
        Hashtable.Add(145, ParaNames.StandByServiceTime)
        Hashtable.Add(149, ParaNames.BlowerServiceTime)
        Hashtable.Add(153, ParaNames.ExistingLanguage)
        Hashtable.Add(157, ParaNames.MenuType)
        Hashtable.Add(158, ParaNames.FlexLevel)
        Hashtable.Add(159, ParaNames.PressFlex)
        Hashtable.Add(161, ParaNames.SoftPressFlex)
        Hashtable.Add(163, ParaNames.AutoPress2)
        Hashtable.Add(165, ParaNames.PressureInsp)
        Hashtable.Add(167, ParaNames.PressureExsp)
        Hashtable.Add(169, ParaNames.SoftPressBIPAP)
        Hashtable.Add(171, ParaNames.SlopeInsp)
        Hashtable.Add(173, ParaNames.SlopeExsp)
        Hashtable.Add(175, ParaNames.Trigger)
        Hashtable.Add(176, ParaNames.Frequency)
        Hashtable.Add(177, ParaNames.InspirationPerCent)
        Hashtable.Add(178, ParaNames.DelayTime)
        Hashtable.Add(179, ParaNames.MinimumInspirationTime)
        Hashtable.Add(181, ParaNames.MaximumInspirationTime)
        Hashtable.Add(184, ParaNames.ITrigger)
        Hashtable.Add(185, ParaNames.ETrigger)
        Hashtable.Add(186, ParaNames.PressureUnit)
        ' Trigger is reached from both 175 and 187; values may repeat, but every key must stay
        ' unique because Hashtable.Add throws on a duplicate key, which would make every call
        ' fail.
        Hashtable.Add(187, ParaNames.Trigger)
        Hashtable.Add(188, ParaNames.RampAtPressureChange)
        Hashtable.Add(189, ParaNames.MaskType)
        Hashtable.Add(190, ParaNames.AZV)
        Hashtable.Add(191, ParaNames.InspirationPerTime)
        Hashtable.Add(192, ParaNames.SafetyFrequency)
        Hashtable.Add(193, ParaNames.TargetVolume)
        Hashtable.Add(194, ParaNames.AdditionalPressure)
        Hashtable.Add(195, ParaNames.AlarmAirOutlet)
        Hashtable.Add(196, ParaNames.AlarmLowMinuteVolume)
        Hashtable.Add(197, ParaNames.AlarmApnea)
        Hashtable.Add(198, ParaNames.EDS)
        Hashtable.Add(199, ParaNames.EEPROMSaveType)

        ' The key must box to the same type as the Integer keys. A Long 1 does not match the
        ' Integer key 1, so it would come back as Nothing.
        Return Hashtable.Item(RCIParaIndex)
    End Function

#End Region

#End Region



End Class
