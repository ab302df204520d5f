' Completes a device parameter byte image read from SD with values the card cannot supply. The
' image is changed in place: the current clock goes into the first bytes, and defaults from the
' Device and prDeviceHandle parameter tables go into fixed offsets, many as 4-byte integers. Some
' slots are overwritten every time, while others are filled only when they still hold an unset
' marker. A second function maps the current device ID to an RCI protocol version of 1 or 0. The
' alarm branch also sets a flag on prFrmTimesCounters to record whether the card supplied alarm
' settings.
Imports System.IO.Ports
Imports log4net

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Arrays shorter than 220 bytes are left untouched because the highest index written is 219. A
    ''' Nothing array throws inside the Try and is only logged.
    ''' </summary>
    Private Overloads Sub SetNotInitilizableParameters(ByVal CurDeviceParametersFromSD As Byte())
        Try
            If CurDeviceParametersFromSD.Length >= 220 Then
                CurDeviceParametersFromSD(0) = 0 'RealTimeDateCentury

                ' Now is read once, so that seconds through year all come from the same instant
                ' and cannot straddle a minute or day boundary.
                Dim dtNow As Date = Now
                CurDeviceParametersFromSD(1) = Convert.ToByte(Second(dtNow))
                CurDeviceParametersFromSD(2) = Convert.ToByte(Minute(dtNow))
                CurDeviceParametersFromSD(3) = Convert.ToByte(Hour(dtNow))

                CurDeviceParametersFromSD(4) = &HFF 'DayOfWeek
                CurDeviceParametersFromSD(5) = Convert.ToByte(DateAndTime.Day(dtNow))

                CurDeviceParametersFromSD(6) = Convert.ToByte(Month(dtNow))
                ' Mod 100 keeps the last two digits of the year, so the value fits in one byte.
                CurDeviceParametersFromSD(7) = Convert.ToByte(Year(dtNow) Mod 100)

                CurDeviceParametersFromSD(15) = Device.DevicePara(ParaNames.BlowerState).Def
                Dim manufacturer As String = devicelog.DeviceModel.getInstance().CurrentDevice.ID
                Dim snChunk As [Byte]()
                ' The listed models get 8179 and all others get 7923. GetBytes on an Integer
                ' yields four bytes, so indices 153 to 156 are written. On a little-endian
                ' machine, 8179 becomes F3 1F 00 00 and 7923 becomes F3 1E 00 00.
                Select Case manufacturer
                    Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, _
                         devicedef.AcceptedDevices.POINT2CPAP.ID, _
                         devicedef.AcceptedDevices.CARAAUTOCPAP.ID, _
                         devicedef.AcceptedDevices.CARACPAP.ID, _
                         devicedef.AcceptedDevices.PRUEFENPOINT2.ID, _
                         devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, _
                         devicedef.AcceptedDevices.ATMOVITALCPAP.ID, _
                         devicedef.AcceptedDevices.POINT2ST20.ID, _
                         devicedef.AcceptedDevices.ATMOVITALST20.ID, _
                         devicedef.AcceptedDevices.POINT2S20.ID, _
                         devicedef.AcceptedDevices.POINT2ST25.ID, _
                         devicedef.AcceptedDevices.ATMOVITALST25.ID, _
                         devicedef.AcceptedDevices.ATMOVITALS20.ID
                        snChunk = BitConverter.GetBytes(8179) 'Default OK
                    Case Else
                        snChunk = BitConverter.GetBytes(7923) 'Default Offset 2
                End Select
                If snChunk IsNot Nothing Then
                    snChunk.CopyTo(CurDeviceParametersFromSD, 153)
                End If

                'ATTENTION: Definition does not match the description

                CurDeviceParametersFromSD(199) = Device.DevicePara(ParaNames.EEPROMSaveType).Def

                ' Convert.ToInt32 throws if a default lies outside the Int32 range. The Catch then
                ' stops all later writes, which leaves the image only partly updated.
                Dim UINT32Bytes As [Byte]() = BitConverter.GetBytes(Convert.ToInt32(prDeviceHandle.DevicePara(ParaNames.FilterTime).Def))
                UINT32Bytes.CopyTo(CurDeviceParametersFromSD, 57)

                ' A value of 255 marks the alarm as unset. The defaults are then packed into one
                ' byte, with the minute in the low bits plus 64 for AlarmClock and 128 for
                ' AlarmClockState. For example, AlarmClock 1, state 0 and minute 30 gives 94. A
                ' sum above 255 cannot be stored in a Byte and throws.
                If CurDeviceParametersFromSD(39) = 255 Then
                    CurDeviceParametersFromSD(39) = prDeviceHandle.DevicePara(ParaNames.AlarmClock).Def * 64 + prDeviceHandle.DevicePara(ParaNames.AlarmClockState).Def * 128 + prDeviceHandle.DevicePara(ParaNames.AlarmClockMinute).Def
                    CurDeviceParametersFromSD(40) = prDeviceHandle.DevicePara(ParaNames.AlarmClockHour).Def
                    CurDeviceParametersFromSD(23) = prDeviceHandle.DevicePara(ParaNames.AlarmClockSlumber).Def
                    ' False means the alarm came from defaults, and True means the card already
                    ' held alarm settings.
                    prFrmTimesCounters.m_CheckBoxAlarmShowShouldBeChecked = False
                Else
                    prFrmTimesCounters.m_CheckBoxAlarmShowShouldBeChecked = True
                End If
                ' Offsets 45, 49 and 53 are consecutive 4-byte fields for the standby, blower and
                ' therapy times.
                UINT32Bytes = BitConverter.GetBytes(Convert.ToInt32(prDeviceHandle.DevicePara(ParaNames.StandByTime).Def))
                UINT32Bytes.CopyTo(CurDeviceParametersFromSD, 45)

                UINT32Bytes = BitConverter.GetBytes(Convert.ToInt32(prDeviceHandle.DevicePara(ParaNames.BlowerTime).Def))
                UINT32Bytes.CopyTo(CurDeviceParametersFromSD, 49)

                UINT32Bytes = BitConverter.GetBytes(Convert.ToInt32(prDeviceHandle.DevicePara(ParaNames.TherapyTime).Def))
                UINT32Bytes.CopyTo(CurDeviceParametersFromSD, 53)

                ' The service times go at 145 and 149, which ends just before the 4-byte value
                ' written at 153.
                UINT32Bytes = BitConverter.GetBytes(Convert.ToInt32(prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Def))
                UINT32Bytes.CopyTo(CurDeviceParametersFromSD, 145)

                UINT32Bytes = BitConverter.GetBytes(Convert.ToInt32(prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Def))
                UINT32Bytes.CopyTo(CurDeviceParametersFromSD, 149) 'UINT32

                UINT32Bytes = BitConverter.GetBytes(Convert.ToInt32(prDeviceHandle.DevicePara(ParaNames.BlowerCycle).Def))
                UINT32Bytes.CopyTo(CurDeviceParametersFromSD, 65)

                ' StandByCycle sits at 61, ahead of BlowerCycle at 65, and both lie after
                ' FilterTime at 57.
                UINT32Bytes = BitConverter.GetBytes(Convert.ToInt32(prDeviceHandle.DevicePara(ParaNames.StandByCycle).Def))
                UINT32Bytes.CopyTo(CurDeviceParametersFromSD, 61)

                'Alle Realtimevariablen berechnen
                UINT32Bytes = BitConverter.GetBytes(Convert.ToInt32(Device.DevicePara(ParaNames.StandByRealTime).Def))
                ' The real-time counters at 73 and 77 take their defaults from Device, not from
                ' prDeviceHandle.
                UINT32Bytes.CopyTo(CurDeviceParametersFromSD, 73)
                UINT32Bytes = BitConverter.GetBytes(Convert.ToInt32(Device.DevicePara(ParaNames.BlowerRealTime).Def))
                UINT32Bytes.CopyTo(CurDeviceParametersFromSD, 77)

                '2.1.1.1 Trigger - Wert
                CurDeviceParametersFromSD(175) = Device.DevicePara(ParaNames.Trigger).Def
                ' SalesVersion occupies bytes 202 to 205.
                UINT32Bytes = BitConverter.GetBytes(Convert.ToInt32(Device.DevicePara(ParaNames.SalesVersion).Def))
                UINT32Bytes.CopyTo(CurDeviceParametersFromSD, 202)

                ' When ParaNames.BacteriaFilterUsage equals -1, byte 218 keeps the value read from
                ' the card. The same check guards byte 219 below.
                If Not ParaNames.BacteriaFilterUsage = -1 Then
                    CurDeviceParametersFromSD(218) = Device.DevicePara(ParaNames.BacteriaFilterUsage).Def
                End If

                If Not ParaNames.ResistanceOscillation = -1 Then
                    CurDeviceParametersFromSD(219) = Device.DevicePara(ParaNames.ResistanceOscillation).Def
                End If
                ' The four bytes at 69 are read as a signed little-endian integer, so only the
                ' pattern FF FF FF 7F matches Int32.MaxValue and triggers the FilterCycle default.
                If BitConverter.ToInt32(CurDeviceParametersFromSD, 69) = Int32.MaxValue Then
                    UINT32Bytes = BitConverter.GetBytes(Convert.ToInt32(Device.DevicePara(ParaNames.FilterCycle).Def))
                    UINT32Bytes.CopyTo(CurDeviceParametersFromSD, 69)
                End If

                ' Each display byte that still holds 255 gets its default. Byte 217 also needs
                ' IntroDeviceNameTimeout to be defined, meaning not -1.
                If CurDeviceParametersFromSD(16) = 255 Then CurDeviceParametersFromSD(16) = Device.DevicePara(ParaNames.DisplayIntro).Def
                If CurDeviceParametersFromSD(217) = 255 Then If Not ParaNames.IntroDeviceNameTimeout = -1 Then CurDeviceParametersFromSD(217) = Device.DevicePara(ParaNames.IntroDeviceNameTimeout).Def
                If CurDeviceParametersFromSD(17) = 255 Then CurDeviceParametersFromSD(17) = Device.DevicePara(ParaNames.DisplaySWVersion).Def
                If CurDeviceParametersFromSD(18) = 255 Then CurDeviceParametersFromSD(18) = Device.DevicePara(ParaNames.DisplayTherapy).Def
                If CurDeviceParametersFromSD(19) = 255 Then CurDeviceParametersFromSD(19) = Device.DevicePara(ParaNames.EEPROMStorage).Def
                If CurDeviceParametersFromSD(20) = 255 Then CurDeviceParametersFromSD(20) = Device.DevicePara(ParaNames.DisplayParameter).Def
            End If

        Catch ex As Exception
            ' The exception is logged and swallowed, so the caller continues with whatever was
            ' written before the failure.
            log.ErrorFormat("Error in Method SetNotInitilizableParameters " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Returns 1 for the listed models and 0 otherwise. Unlike the list above, this one omits the
    ''' CARA models and PRUEFENPOINT2, so those get 0. If an exception is caught, the function ends
    ''' without a Return and yields the Integer default of 0.
    ''' </summary>
    Private Function getSDinitRCIprotocolVersion(curDeviceID As String) As Integer
        Try
            Select Case curDeviceID
                Case devicedef.AcceptedDevices.POINT2CPAP.ID, _
                    devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, _
                    devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, _
                    devicedef.AcceptedDevices.ATMOVITALCPAP.ID, _
                    devicedef.AcceptedDevices.POINT2ST20.ID, _
                    devicedef.AcceptedDevices.ATMOVITALST20.ID, _
                    devicedef.AcceptedDevices.ATMOVITALS20.ID, _
                    devicedef.AcceptedDevices.POINT2S20.ID, _
                    devicedef.AcceptedDevices.POINT2ST25.ID, _
                    devicedef.AcceptedDevices.ATMOVITALST25.ID
                    Return 1

                Case Else
                    Return 0
            End Select
        Catch ex As Exception
            log.ErrorFormat("Error in Method getSD_INITRCIprotocolVersion " & ex.ToString, ex.StackTrace)
        End Try
    End Function

End Class
