' Builds the parameter table for the device that is currently connected. First a fresh
' name-to-index map is filled with its automatic defaults; then, if a current device exists,
' limits, defaults, units and step sizes are tuned by device ID, firmware SoftwareVersion and
' RCIprotocolVersion. Optional parameters are first set to index -1 and get a real index only when
' the version check passes, so a later step that touches one must first check for -1. Later blocks
' override earlier ones on purpose, so the order of the steps matters.
Imports ObdeRa.Deklarationen
Imports FormatLibrary

Partial Public Class VetT2
    Inherits Device


    Public Overridable Function DefStructPara()

        ' A new collection is built on each call, so index values that an earlier call set for
        ' another device are dropped before the version checks below run again.
        ParaNames = New ParaNameCollection()
        ParaNames.ParaNamesAuto()

        ParaNames.initializeAutoParameter()

        ' With no current device, only the automatic defaults from the two calls above remain, and
        ' none of the tuning below runs.
        If (devicelog.DeviceModel.getInstance().CurrentDevice IsNot Nothing) Then

            ' These ceilings of 2000 are the baseline for every device. The block at the later
            ' ST30 check raises some of them to 3000, so it has to stay after this one.
            DevicePara(ParaNames.StartPress).Max = 2000
            DevicePara(ParaNames.MinPress).Max = 2000
            DevicePara(ParaNames.MaxPress).Max = 2000
            DevicePara(ParaNames.SoftPressAPAP).Max = 2000
            DevicePara(ParaNames.SoftPressCPAP).Max = 2000

            DevicePara(ParaNames.PressCPAP).Max = 2000
            DevicePara(ParaNames.PressCPAP).Def = 600

            Select Case devicelog.DeviceModel.getInstance().CurrentDevice.ID
                ' This group of 13 IDs comes back, with the same members, in the If at the next
                ' menu step and in the HeatingStep and RCI Select blocks. A new model that belongs
                ' to the group has to be added to all four lists.
                Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, devicedef.AcceptedDevices.POINT2CPAP.ID _
                    , devicedef.AcceptedDevices.CARAAUTOCPAP.ID, devicedef.AcceptedDevices.CARACPAP.ID _
                    , devicedef.AcceptedDevices.PRUEFENPOINT2.ID, devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID _
                    , devicedef.AcceptedDevices.ATMOVITALCPAP.ID, devicedef.AcceptedDevices.POINT2ST20.ID _
                    , devicedef.AcceptedDevices.ATMOVITALST20.ID, devicedef.AcceptedDevices.ATMOVITALS20.ID _
                    , devicedef.AcceptedDevices.ATMOVITALST25.ID, devicedef.AcceptedDevices.POINT2S20.ID, devicedef.AcceptedDevices.POINT2ST25.ID

                    ' Language is flagged Factory only for the group above. Every other ID gets an
                    ' explicit False rather than keeping whatever the automatic setup gave it.
                    DevicePara(ParaNames.Language).Factory = True
                Case Else
                    DevicePara(ParaNames.Language).Factory = False
            End Select
            ' Only the default is set here. Saved and Value keep whatever the automatic setup gave
            ' them.
            DevicePara(ParaNames.PinCode).Def = 180

            ' With VStep 10 and a value of 50, LCD moves in steps of 10 around a 50 % start.
            DevicePara(ParaNames.LCD).VStep = 10

            DevicePara(ParaNames.LCD).Def = 50
            DevicePara(ParaNames.LCD).Unit = "%"

            ' Def, Saved and Value are all set to the same number, so the shown value, the stored
            ' value and the reset value match from the start.
            DevicePara(ParaNames.LCD).Saved = 50
            DevicePara(ParaNames.LCD).Value = 50

            ' This negates the same 13-ID group used in the Language Select, so the menu defaults
            ' below apply to every other device.
            If (Not (devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2AUTOCPAP.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.CARAAUTOCPAP.ID _
                Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.CARACPAP.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2CPAP.ID _
                Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.PRUEFENPOINT2.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID _
                Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALCPAP.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST20.ID _
                Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALS20.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST20.ID _
                Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST25.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2S20.ID _
                Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST25.ID)) Then

                DevicePara(ParaNames.MenuType).Def = 1
                DevicePara(ParaNames.MenuType).Saved = 1
                DevicePara(ParaNames.MenuType).Value = 1

                ' Both save-menu flags start as True. The firmware check below may switch the
                ' temporary one off again.
                DevicePara(ParaNames.SaveMenuPermanent).Def = True
                DevicePara(ParaNames.SaveMenuPermanent).Saved = True
                DevicePara(ParaNames.SaveMenuPermanent).Value = True

                DevicePara(ParaNames.SaveMenuTemporary).Def = True
                DevicePara(ParaNames.SaveMenuTemporary).Saved = True
                DevicePara(ParaNames.SaveMenuTemporary).Value = True

                If Not devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then

                    ' The limit is held in a Single so that it compares directly with
                    ' SoftwareVersion. For example, a version of 1.76 enters the check below, and
                    ' 1.77 does not.
                    Dim swvers As Single = 1.77
                    If devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion < swvers Then
                        ' Only these eight IDs lose the temporary save menu on old firmware. All
                        ' three fields are cleared so that none of them keeps the True set just
                        ' above.
                        If devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETIFLEX.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETIAUTO.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETIS20.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETIST20.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.CARATETIAUTO.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.CARATETIFLEX.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.CARATETIS20.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.CARATETIST20.ID Then

                            DevicePara(ParaNames.SaveMenuTemporary).Def = False
                            DevicePara(ParaNames.SaveMenuTemporary).Saved = False
                            DevicePara(ParaNames.SaveMenuTemporary).Value = False
                        End If
                    End If

                End If
            End If

            DevicePara(ParaNames.FlexLevel).Min = 1

            ' The two indexes are reset to -1 first, so a device below 1.77 ends up with neither.
            ' A device at 1.77 up to below 2.13 gets MaskType 75 but keeps AZV at -1, and 2.13 or
            ' later gets both.
            ParaNames.MaskType = -1
            ParaNames.AZV = -1
            If devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= Convert.ToSingle(1.77) Then


                ' AutoState is widened to a Max of 2 only from 1.77 on, the same level at which
                ' MaskType becomes available.
                DevicePara(ParaNames.AutoState).Max = 2

                ParaNames.MaskType = 75


            End If
            If devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.13) Then

                ParaNames.AZV = 76
            End If

            ' The same pattern applies at 2.14. Below it, all three indexes stay -1. From 2.14 on,
            ' EDS becomes 86, the inspiration-time pair becomes 84 and 85, and FilterCycle gets a
            ' minimum of 3000.
            ParaNames.EDS = -1
            ParaNames.MinimumInspirationTime = -1
            ParaNames.MaximumInspirationTime = -1
            If devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.14) Then


                ParaNames.EDS = 86

                DevicePara(ParaNames.FilterCycle).Min = 3000

                'Time for inspiration (min)
                ParaNames.MinimumInspirationTime = 84

                'Time for inspiration (max)
                ParaNames.MaximumInspirationTime = 85

            End If

            ' This group contains the 13 shared IDs plus five more. AlarmClock starts at 1 for all
            ' of them, and other devices keep the automatic value.
            Select Case devicelog.DeviceModel.getInstance().CurrentDevice.ID
                Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, devicedef.AcceptedDevices.POINT2CPAP.ID _
                    , devicedef.AcceptedDevices.POINT2ST20.ID _
                    , devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, devicedef.AcceptedDevices.ATMOVITALCPAP.ID _
                    , devicedef.AcceptedDevices.ATMOVITALST20.ID, devicedef.AcceptedDevices.ATMOVITALST25.ID _
                    , devicedef.AcceptedDevices.ATMOVITALS20.ID, devicedef.AcceptedDevices.CARAAUTOCPAP.ID _
                    , devicedef.AcceptedDevices.CARACPAP.ID, devicedef.AcceptedDevices.PRUEFENPOINT2.ID _
                    , devicedef.AcceptedDevices.VECTORETAUTO.ID, devicedef.AcceptedDevices.VECTORETFLEX.ID _
                    , devicedef.AcceptedDevices.VECTORETS20.ID, devicedef.AcceptedDevices.VECTORETST20.ID _
                    , devicedef.AcceptedDevices.VECTORETST30.ID, devicedef.AcceptedDevices.POINT2S20.ID _
                    , devicedef.AcceptedDevices.POINT2ST25.ID

                    DevicePara(ParaNames.AlarmClock).Def = 1
                    DevicePara(ParaNames.AlarmClock).Saved = 1
                    DevicePara(ParaNames.AlarmClock).Value = 1

            End Select


            ' These seven IDs get a raised ceiling of 3000 on every listed pressure parameter,
            ' overriding the 2000 set near the top.
            If devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETIST30.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.TREND2ST30.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.MELODY4ST30.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ICARATETIST30.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.CARATETIST30.ID Or devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOIVORYST30.ID Then

                DevicePara(ParaNames.PressureInsp).Max = 3000
                DevicePara(ParaNames.PressureExsp).Max = 3000
                DevicePara(ParaNames.SoftPressBIPAP).Max = 3000
                DevicePara(ParaNames.SoftPressCPAP).Max = 3000
                DevicePara(ParaNames.PressCPAP).Max = 3000
                DevicePara(ParaNames.StartPress).Max = 3000
                DevicePara(ParaNames.MinPress).Max = 3000
                DevicePara(ParaNames.MaxPress).Max = 3000
                DevicePara(ParaNames.PressFlex).Max = 3000
                DevicePara(ParaNames.SoftPressAPAP).Max = 3000
                DevicePara(ParaNames.SoftPressFlex).Max = 3000

                ' This has to come after the 3000 assignments. Otherwise PressureExsp for this ID
                ' at 4.3 or later would be pushed back up to 3000.
                If devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOIVORYST30.ID And devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= Convert.ToSingle(4.3) Then
                    DevicePara(ParaNames.PressureExsp).Max = 2500
                End If
            End If

            ' HeatingStep starts at 5 for the shared 13-ID group and at 3 for every other device.
            Select Case devicelog.DeviceModel.getInstance().CurrentDevice.ID
                Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, devicedef.AcceptedDevices.POINT2CPAP.ID _
                   , devicedef.AcceptedDevices.POINT2ST20.ID _
                   , devicedef.AcceptedDevices.CARAAUTOCPAP.ID, devicedef.AcceptedDevices.CARACPAP.ID _
                   , devicedef.AcceptedDevices.PRUEFENPOINT2.ID, devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID _
                   , devicedef.AcceptedDevices.ATMOVITALCPAP.ID, devicedef.AcceptedDevices.ATMOVITALST20.ID _
                   , devicedef.AcceptedDevices.ATMOVITALST25.ID, devicedef.AcceptedDevices.ATMOVITALS20.ID _
                   , devicedef.AcceptedDevices.POINT2S20.ID, devicedef.AcceptedDevices.POINT2ST25.ID

                    DevicePara(ParaNames.HeatingStep).Def = 5
                    DevicePara(ParaNames.HeatingStep).Saved = 5
                    DevicePara(ParaNames.HeatingStep).Value = 5


                Case Else
                    DevicePara(ParaNames.HeatingStep).Def = 3
                    DevicePara(ParaNames.HeatingStep).Saved = 3
                    DevicePara(ParaNames.HeatingStep).Value = 3
            End Select

            ' Firmware 3 or later enables the next three consecutive indexes, 88 to 90. Below 3,
            ' all three stay -1.
            ParaNames.IFlex = -1
            ParaNames.EFlex = -1
            ParaNames.SalesVersion = -1
            If devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= 3 Then

                'iFlex
                ParaNames.IFlex = 88

                'eFlex
                ParaNames.EFlex = 89

                'Sales Version
                ParaNames.SalesVersion = 90

            End If

            ' All ten indexes depend on the protocol version, not on the firmware version, so a
            ' device can have them without the 88 to 90 set, or the reverse.
            ParaNames.IMaxFlexPressure = -1
            ParaNames.IFlexResistance = -1
            ParaNames.IFlexProfile = -1
            ParaNames.EMaxFlexPressure = -1
            ParaNames.EFlexResistance = -1
            ParaNames.EFlexProfile = -1
            ParaNames.ShowBackRespiration = -1
            ParaNames.IntroDeviceNameTimeout = -1
            ParaNames.BacteriaFilterUsage = -1
            ParaNames.ResistanceOscillation = -1
            If devicelog.DeviceModel.getInstance().CurrentDevice.RCIprotocolVersion >= 1 Then

                'Maximum optional flex pressure for inspiration
                ParaNames.IMaxFlexPressure = 91

                'Flex resistance value for inspiration
                ParaNames.IFlexResistance = 92

                'Flex profile for inspiration
                ParaNames.IFlexProfile = 93

                'Maximum optional flex pressure for exhalation
                ParaNames.EMaxFlexPressure = 94

                'Flex resistance value for exhalation
                ParaNames.EFlexResistance = 95

                'Flex profile for exhalation
                ParaNames.EFlexProfile = 96

                'Show last Respiration
                ParaNames.ShowBackRespiration = 97

                'Device name intro timeout
                ParaNames.IntroDeviceNameTimeout = 98

                'Bacteria filter usage
                ParaNames.BacteriaFilterUsage = 99

                'Oscillation Resistance parameter
                ParaNames.ResistanceOscillation = 100

                ' This block sits inside the protocol check because it writes to IFlexResistance
                ' and EFlexResistance. Those indexes are valid only after being set to 92 and 95
                ' just above.
                Select Case devicelog.DeviceModel.getInstance().CurrentDevice.ID
                    Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, devicedef.AcceptedDevices.POINT2CPAP.ID _
                    , devicedef.AcceptedDevices.POINT2ST20.ID _
                    , devicedef.AcceptedDevices.CARAAUTOCPAP.ID, devicedef.AcceptedDevices.CARACPAP.ID _
                    , devicedef.AcceptedDevices.PRUEFENPOINT2.ID, devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID _
                    , devicedef.AcceptedDevices.ATMOVITALCPAP.ID, devicedef.AcceptedDevices.ATMOVITALST20.ID _
                    , devicedef.AcceptedDevices.ATMOVITALST25.ID, devicedef.AcceptedDevices.ATMOVITALS20.ID _
                    , devicedef.AcceptedDevices.POINT2S20.ID, devicedef.AcceptedDevices.POINT2ST25.ID

                        DevicePara(ParaNames.IFlexResistance).Unit = ""
                        DevicePara(ParaNames.EFlexResistance).Unit = ""
                        ' This default of 3000 equals the FilterCycle minimum that firmware 2.14
                        ' or later receives further up.
                        DevicePara(ParaNames.FilterCycle).Def = 3000

                        DevicePara(ParaNames.AutoPress).Def = 100
                        DevicePara(ParaNames.AutoPress2).Def = 360

                        DevicePara(ParaNames.InspirationPerCent).Def = 35
                        DevicePara(ParaNames.SlopeInsp).Def = 200
                        DevicePara(ParaNames.SlopeExsp).Def = 200

                        ' Newer firmware, 5.25 or later, gets a Max of 45 with a step of 5. Older
                        ' firmware gets a Max of 30 with a step of 10. For example, version 5.2
                        ' takes the Else branch.
                        If devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= Convert.ToSingle(5.25) Then

                            DevicePara(ParaNames.SoftStartTime).Max = 45
                            DevicePara(ParaNames.SoftStartTime).VStep = 5
                        Else
                            DevicePara(ParaNames.SoftStartTime).Max = 30
                            DevicePara(ParaNames.SoftStartTime).VStep = 10
                        End If
                End Select


                ' Only these four IDs from the shared group start in CPAP mode. Def, Saved and
                ' Value are set together so that they agree.
                Select Case devicelog.DeviceModel.getInstance().CurrentDevice.ID
                    Case devicedef.AcceptedDevices.POINT2CPAP.ID _
                        , devicedef.AcceptedDevices.CARACPAP.ID, devicedef.AcceptedDevices.PRUEFENPOINT2.ID _
                        , devicedef.AcceptedDevices.ATMOVITALCPAP.ID

                        DevicePara(ParaNames.Mode).Def = devicedef.DeviceMode.CPAP.Value
                        DevicePara(ParaNames.Mode).Saved = devicedef.DeviceMode.CPAP.Value
                        DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.CPAP.Value
                End Select
            End If


            ' The -1 guards stop DevicePara from being indexed with -1 for a parameter that this
            ' device or version does not have.
            If Not (ParaNames.DisplayIntro = -1) Then
                DevicePara(ParaNames.DisplayIntro).VStep = 10
            End If

            ' IntroDeviceNameTimeout is -1 unless RCIprotocolVersion is at least 1, so on older
            ' protocols this step is always skipped.
            If Not (ParaNames.IntroDeviceNameTimeout = -1) Then

                DevicePara(ParaNames.IntroDeviceNameTimeout).VStep = 10
            End If
            ' DisplaySWVersion is not reset to -1 in this method, so whether this step runs
            ' depends only on the automatic setup.
            If Not (ParaNames.DisplaySWVersion = -1) Then
                DevicePara(ParaNames.DisplaySWVersion).VStep = 10
            End If
            ' DisplayTherapy follows the same rule: its step of 10 is set only when the automatic
            ' setup gave it a real index.
            If Not (ParaNames.DisplayTherapy = -1) Then

                DevicePara(ParaNames.DisplayTherapy).VStep = 10
            End If

        End If

    End Function

End Class
