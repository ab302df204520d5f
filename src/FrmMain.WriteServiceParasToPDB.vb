' Copies service-related device parameters that are flagged as changed into the shared byte buffer
' ParaSend, each at a fixed offset. Which groups get written depends on three things: whether the
' current device's data source is SD_INIT, the alarm checkbox on prFrmTimesCounters, and
' ServiceMode (at least 1, or exactly 2). Counters are stored as four bytes taken from
' BitConverter, and small settings as single bytes. Any exception is logged and swallowed, so
' writes made before the failure stay in ParaSend.
Imports Tools
Imports CommDIO
Imports log4net
Imports System.Text

Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form

#Region "parametermgmt"

#Region "serviceparas"

    '''<summary>
    ''' liest alle servicerelevanten Parameter des PDB aus und stellt sie im Array ParaSend bereit
    '''</summary>
    '''<remarks></remarks>
    Private Sub writeServiceParasToPDB()
        Dim enc = System.Text.Encoding.Default

        Dim tb() As Byte

        Try

            'keine Therapie: Zeit Filter
            If devicelog.DeviceModel.getInstance.CurrentDevice.DataSource.ID <> devicedef.DeviceGroupId.SD_INIT Then

                ' Only parameters with Changed = 1 are copied, and every other byte of ParaSend
                ' keeps its previous content.
                If prDeviceHandle.DevicePara(ParaNames.FilterTime).Changed = 1 Then
                    ' Convert.ToInt32 followed by BitConverter.GetBytes yields four bytes in
                    ' machine byte order, so this fills ParaSend(57) through ParaSend(60).
                    tb = BitConverter.GetBytes(Convert.ToInt32(prDeviceHandle.DevicePara(ParaNames.FilterTime).Value))
                    tb.CopyTo(ParaSend, 57)
                End If
            End If

            'Wecker Parameter
            If devicelog.DeviceModel.getInstance.CurrentDevice.DataSource.ID <> devicedef.DeviceGroupId.SD_INIT Or _
            (devicelog.DeviceModel.getInstance.CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.SD_INIT And prFrmTimesCounters.ChkChangeAlarmParas.Checked = True) Then

                ' This block runs for non-SD_INIT sources, or for SD_INIT when ChkChangeAlarmParas
                ' is checked. A change to any one of the four alarm parameters rewrites both byte
                ' 39 and byte 40.
                If prDeviceHandle.DevicePara(ParaNames.AlarmClockState).Changed = 1 Or _
                    prDeviceHandle.DevicePara(ParaNames.AlarmClockHour).Changed = 1 Or _
                    prDeviceHandle.DevicePara(ParaNames.AlarmClockMinute).Changed = 1 Or _
                    prDeviceHandle.DevicePara(ParaNames.AlarmClock).Changed = 1 Then

                    ' Three values are packed into one byte: AlarmClock in bit 6 (×64),
                    ' AlarmClockState in bit 7 (×128), and the minute in the low bits. For
                    ' example, AlarmClock 1, state 1 and minute 30 give 64 + 128 + 30 = 222.
                    ParaSend(39) = prDeviceHandle.DevicePara(ParaNames.AlarmClock).Value * 64 + prDeviceHandle.DevicePara(ParaNames.AlarmClockState).Value * 128 + prDeviceHandle.DevicePara(ParaNames.AlarmClockMinute).Value
                    ParaSend(40) = prDeviceHandle.DevicePara(ParaNames.AlarmClockHour).Value

                End If

                ' The slumber value is stored separately as a single byte at offset 23.
                If prDeviceHandle.DevicePara(ParaNames.AlarmClockSlumber).Changed = 1 Then
                    ParaSend(23) = prDeviceHandle.DevicePara(ParaNames.AlarmClockSlumber).Value
                End If
            End If


            'Standzeit, Blaszeit, Therapiezeit Werte/ Servicezeiten
            If ServiceMode >= 1 Then

                ' Within service mode, the four-byte time and cycle counters are written only when
                ' the data source is not SD_INIT.
                If devicelog.DeviceModel.getInstance.CurrentDevice.DataSource.ID <> devicedef.DeviceGroupId.SD_INIT Then

                    If prDeviceHandle.DevicePara(ParaNames.StandByTime).Changed = 1 Then
                        tb = BitConverter.GetBytes(Convert.ToInt32(prDeviceHandle.DevicePara(ParaNames.StandByTime).Value))
                        tb.CopyTo(ParaSend, 45)
                    End If

                    If prDeviceHandle.DevicePara(ParaNames.BlowerTime).Changed = 1 Then
                        tb = BitConverter.GetBytes(Convert.ToInt32(prDeviceHandle.DevicePara(ParaNames.BlowerTime).Value))
                        tb.CopyTo(ParaSend, 49)
                    End If

                    If prDeviceHandle.DevicePara(ParaNames.TherapyTime).Changed = 1 Then
                        tb = BitConverter.GetBytes(Convert.ToInt32(prDeviceHandle.DevicePara(ParaNames.TherapyTime).Value))
                        tb.CopyTo(ParaSend, 53)
                    End If

                    ' The service times go to a separate area at offsets 145 and 149, each four
                    ' bytes wide.
                    If prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Changed = 1 Then
                        tb = BitConverter.GetBytes(Convert.ToInt32(prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Value))
                        tb.CopyTo(ParaSend, 145)
                    End If

                    If prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Changed = 1 Then
                        tb = BitConverter.GetBytes(Convert.ToInt32(prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Value))
                        tb.CopyTo(ParaSend, 149)
                    End If

                    If prDeviceHandle.DevicePara(ParaNames.BlowerCycle).Changed = 1 Then
                        tb = BitConverter.GetBytes(Convert.ToInt32(prDeviceHandle.DevicePara(ParaNames.BlowerCycle).Value))
                        tb.CopyTo(ParaSend, 65)
                    End If

                End If

                ' FilterCycle sits outside the SD_INIT check, so it is written for every data
                ' source once ServiceMode is at least 1.
                If prDeviceHandle.DevicePara(ParaNames.FilterCycle).Changed = 1 Then
                    tb = BitConverter.GetBytes(Convert.ToInt32(prDeviceHandle.DevicePara(ParaNames.FilterCycle).Value))
                    tb.CopyTo(ParaSend, 69)
                End If
                ' These two saveRCIParameter calls have no Changed check here. They run on every
                ' pass with ServiceMode of at least 1 and receive the same ParaSend buffer.
                prDeviceHandle.saveRCIParameter(ParaNames.MenuType, ParaSend)
                prDeviceHandle.saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

                ' The display and storage flags below are single bytes at offsets 16 through 20
                ' and 217.
                If ServiceMode = 2 Then ' Serviceparameter die nur im gesperrtem Modus geändert werden
                    If prDeviceHandle.DevicePara(ParaNames.DisplayIntro).Changed = 1 Then
                        ParaSend(16) = prDeviceHandle.DevicePara(ParaNames.DisplayIntro).Value
                    End If
                    ' When the ParaNames index is -1, this parameter is skipped, so DevicePara is
                    ' never looked up with -1.
                    If Not ParaNames.IntroDeviceNameTimeout = -1 Then
                        If prDeviceHandle.DevicePara(ParaNames.IntroDeviceNameTimeout).Changed = 1 Then
                            ParaSend(217) = prDeviceHandle.DevicePara(ParaNames.IntroDeviceNameTimeout).Value
                        End If
                    End If
                    If prDeviceHandle.DevicePara(ParaNames.DisplaySWVersion).Changed = 1 Then
                        ParaSend(17) = prDeviceHandle.DevicePara(ParaNames.DisplaySWVersion).Value
                    End If

                    If prDeviceHandle.DevicePara(ParaNames.DisplayTherapy).Changed = 1 Then
                        ParaSend(18) = prDeviceHandle.DevicePara(ParaNames.DisplayTherapy).Value
                    End If

                    If prDeviceHandle.DevicePara(ParaNames.EEPROMStorage).Changed = 1 Then
                        ParaSend(19) = prDeviceHandle.DevicePara(ParaNames.EEPROMStorage).Value
                    End If
                    If prDeviceHandle.DevicePara(ParaNames.DisplayParameter).Changed = 1 Then
                        ParaSend(20) = prDeviceHandle.DevicePara(ParaNames.DisplayParameter).Value
                    End If
                    ' StandByCycle fills offsets 61 through 64, between FilterTime (57–60) and
                    ' BlowerCycle (65–68). It is written only for non-SD_INIT sources in mode 2.
                    If devicelog.DeviceModel.getInstance.CurrentDevice.DataSource.ID <> devicedef.DeviceGroupId.SD_INIT Then
                        If prDeviceHandle.DevicePara(ParaNames.StandByCycle).Changed = 1 Then
                            tb = BitConverter.GetBytes(Convert.ToInt32(prDeviceHandle.DevicePara(ParaNames.StandByCycle).Value))
                            tb.CopyTo(ParaSend, 61)
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            ' The caller gets no signal that something failed, so ParaSend may hold only part of
            ' the intended changes.
            log.Error("error while tried to write ServiceParas in Array ParaSend in Method writeServiceParasToPDB", ex)
        End Try
    End Sub

#End Region

#End Region

End Class
