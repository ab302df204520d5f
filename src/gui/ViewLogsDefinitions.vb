Imports ObdeRa.devicedef

Namespace gui
    ''' <summary>
    ''' Makes the ViewLogsDefinition for a device, data source and mode: which curves and event
    ''' bars the therapy information view and its printout show.
    ''' </summary>
    ''' <remarks>
    ''' What each source can carry follows from the code that fills the view:
    ''' realtime (EZM) of an RCI device gives pressure, breath flow, system flow and relative breath
    ''' volume and sets the resistance, snore, flattening (obstructive hypopnoe), device state and
    ''' mode bars; a CI device's realtime record gives the pressure and the leakage (device state)
    ''' only. The logs read from the device memory carry pressure, middle system flow, the
    ''' algorithm events and the device states, and in the bilevel modes breath frequency and tidal
    ''' volume; the logs of the PDB and the SD card carry in addition the realtime records (breath
    ''' flow, relative breath volume) and the oxygen and pulse records. Without a therapy memory a
    ''' device logs compliance only, which the view does not show. The bilevel modes show the
    ''' apnoes unclassified (Apnea) instead of central, obstructive and mixed apnoes.
    ''' </remarks>
    Public NotInheritable Class ViewLogsDefinitions

        Private Sub New()
        End Sub

        Public Shared Function getDefinition(ByVal device As BreathDevice, ByVal dataSource As LogsDataSource, ByVal mode As Integer) As ViewLogsDefinition
            Dim isBilevelMode As Boolean = (mode >= DeviceMode.BIPAPS.Value And mode <= DeviceMode.BIPAPPCV.Value)
            Dim hasPressure, hasBreathFlow, hasSystemFlow, hasRelativeBreathVolume, hasOxygen, hasPulse As Boolean
            Dim hasCentralApnoe, hasObstructiveApnoe, hasMixedApnoe, hasHypopnoe, hasResistance, hasSnore As Boolean
            Dim hasDeviceState, hasMode, hasFrequency, hasTidalVolume, hasApnea, hasObstructiveHypopnoe As Boolean

            If dataSource = LogsDataSource.EZM Then
                hasPressure = True
                hasDeviceState = True
                If Not device.IsCIProtocoll Then
                    hasBreathFlow = True
                    hasSystemFlow = True
                    hasRelativeBreathVolume = True
                    hasResistance = True
                    hasSnore = True
                    hasObstructiveHypopnoe = True
                    hasMode = True
                End If
            ElseIf device.CanTherapyDataRecording Then
                hasPressure = device.CanPressureRecording
                hasSystemFlow = True
                hasFrequency = isBilevelMode
                hasTidalVolume = isBilevelMode
                If dataSource = LogsDataSource.PDB Or dataSource = LogsDataSource.SD_Device Then
                    hasBreathFlow = True
                    hasRelativeBreathVolume = True
                    hasOxygen = True
                    hasPulse = True
                End If
                hasCentralApnoe = Not isBilevelMode
                hasObstructiveApnoe = Not isBilevelMode
                hasMixedApnoe = Not isBilevelMode
                hasApnea = isBilevelMode
                hasHypopnoe = True
                hasObstructiveHypopnoe = True
                hasResistance = True
                hasSnore = True
                hasDeviceState = True
                hasMode = True
            End If

            Return New ViewLogsDefinition(device, dataSource, mode, _
                                          hasPressure, hasBreathFlow, hasSystemFlow, _
                                          hasRelativeBreathVolume, hasOxygen, hasPulse, _
                                          hasCentralApnoe, hasObstructiveApnoe, hasMixedApnoe, _
                                          hasHypopnoe, hasResistance, hasSnore, _
                                          hasDeviceState, hasMode, hasFrequency, _
                                          hasTidalVolume, hasApnea, hasObstructiveHypopnoe)
        End Function

    End Class
End Namespace
