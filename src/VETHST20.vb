''' <summary>
''' Sets up one device type on top of VetT2. It sets parameter defaults, lays out the parameter
''' popup for the current mode, device ID and firmware version, refills the pressure combos on the
''' settings form for the chosen unit, and draws the axes of the settings chart. The constructor
''' builds the parameter tables and subscribes OnParameterChanged, which keeps popup panel 6 in step
''' with the Trigger parameter, just as DesignView does when it builds the BIPAPT layout. All
''' methods share the DevicePara table and the current device from devicelog.DeviceModel. The mode
''' value, firmware version and device ID decide which controls appear and which parameter backs
''' each one. DesignView and UpdateSettingsGraphicDisplay make the same version-and-ID test, so a
''' time-based or percent-based inspiration setting gets a matching chart axis.
''' </summary>
Public Class VETHST20
    Inherits VetT2

    Sub New()
        ' The base constructor runs first, so the parameter tables below are built on a fully
        ' constructed base object.
        MyBase.New()
        ' DefStructPara is overridden in this class, so this call runs the override. The override
        ' calls the base version and then replaces the Mode, AutoActive and PinCode defaults.
        ' Because it reads CurrentDevice.ID, a current device is expected to exist when the object
        ' is created.
        DefStructPara()
        DefStructPatient()

        ' WaitTime and WaitTimeBetween are inherited fields. This class assigns them once here and
        ' never reads them itself.
        WaitTime = 0
        WaitTimeBetween = 200

        ' After this line every ParameterChanged raised by this instance reaches
        ' OnParameterChanged. This class never removes the handler.
        AddHandler ParameterChanged, New Device.ParameterChangedEventHandler(AddressOf OnParameterChanged)
    End Sub

    '''<summary>
    '''Updates the GUI on parameter change.
    '''</summary>
    Public Overloads Sub OnParameterChanged(ByVal parameter As Device.Parameter)
        ' Only a parameter named Trigger is acted on, and every other name is ignored. Panel 6 is
        ' enabled when the new value is exactly 1 and disabled for any other value, the same rule
        ' DesignView applies in BIPAPT. It works on the global prFrmParameterPopup, not on
        ' whatever form DesignView was given.
        If parameter.Name = "Trigger" Then
            gui.ViewUtils.enableParameterPanel(prFrmParameterPopup.PnlPress6, parameter.Value = 1)
        End If
    End Sub

    ''' <summary>
    ''' Each section below either shows and fills one named control group or hides it. Showing means
    ''' setParameterVisible, a label taken from the language tables, a combo bound to one DevicePara
    ''' entry through initParameterControl, and a call to colorControl. All branching compares
    ''' DevicePara(Mode).Value with the DeviceMode values, so changing the mode and calling this
    ''' method again rebuilds the whole layout.
    ''' </summary>
    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        Dim list As IList

        ' IsInitialized stays False for the whole rebuild. It is set True only after the Try
        ' block, and that line is also reached after a caught exception. The early Exit Sub for a
        ' missing device returns before that line, so in that case the flag remains False.
        Frm.IsInitialized = False

        Try

            ' The base layout runs first, so every assignment below overrides what the base
            ' DesignView set for the same controls. Controls this method never touches keep the
            ' base state.
            MyBase.DesignView(Frm)

            ' Control listeners are detached before the combos are refilled. The Finally block
            ' reattaches them on a normal end, after an exception, and after the early Exit Sub
            ' just below.
            Frm.unregisterCtrlListener()
            ' Without a current device only the base layout is applied, and the listeners are
            ' still re-registered by Finally.
            If devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then
                Exit Sub
            End If

            'Init parameter control for mode
            list = devicedef.DeviceMode.getParameterEntryList(New devicedef.DeviceMode() {devicedef.DeviceMode.CPAP, devicedef.DeviceMode.BIPAPS, devicedef.DeviceMode.BIPAPST, devicedef.DeviceMode.BIPAPT})
            ' The mode combo offers exactly the four modes in the list just built: CPAP, BIPAPS,
            ' BIPAPST and BIPAPT. Every later section decides visibility by comparing the Mode
            ' value with these DeviceMode values.
            gui.ViewUtils.initParameterControl(Frm.CboMode, DevicePara(Deklarationen.ParaNames.Mode), list)
            gui.ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)

            '--- IPAP
            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureInsp, True)

            ' Slot 1 is shared between two parameters. In CPAP it is bound to PressCPAP with label
            ' entry 7, and in every other mode to PressureInsp, so the same combo edits a
            ' different parameter depending on mode.
            If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.CPAP.Value Then
                Frm.LblPress1.Text = prFrmMain.DeviceLng(7)
                gui.ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(Deklarationen.ParaNames.PressCPAP), False)
                gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressCPAP)
            Else
                ' The six IDs in the first Case get their label through getResourceString with
                ' entry 99, and every other device reads entry 41 of DeviceLng directly. The same
                ' six IDs recur in the EPAP, trigger, inspiration and FLEX sections below.
                Select Case devicelog.DeviceModel.getInstance().CurrentDevice.ID

                    Case devicedef.AcceptedDevices.POINT2ST20.ID, devicedef.AcceptedDevices.ATMOVITALST20.ID, devicedef.AcceptedDevices.ATMOVITALS20.ID, _
                            devicedef.AcceptedDevices.POINT2S20.ID, devicedef.AcceptedDevices.POINT2ST25.ID, devicedef.AcceptedDevices.ATMOVITALST25.ID
                        Frm.LblPress1.Text = common.ResourceTools.getResourceString(prFrmMain.DeviceLng, 99, "IPAP")
                    Case Else
                        Frm.LblPress1.Text = prFrmMain.DeviceLng(41)
                End Select
                gui.ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(Deklarationen.ParaNames.PressureInsp), False)
                gui.ViewUtils.colorControl(Frm.CboPress1, ParaNames.PressureInsp)
            End If

            '--- EPAP
            If DevicePara(ParaNames.Mode).Value <> devicedef.DeviceMode.CPAP.Value Then
                ' EPAP is shown in all three BIPAP modes and hidden in CPAP. Its label follows the
                ' same six-ID split as IPAP, using resource entry 100 versus DeviceLng entry 42.
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, True)

                Select Case devicelog.DeviceModel.getInstance().CurrentDevice.ID
                    Case devicedef.AcceptedDevices.POINT2ST20.ID, devicedef.AcceptedDevices.ATMOVITALST20.ID, devicedef.AcceptedDevices.ATMOVITALS20.ID, devicedef.AcceptedDevices.POINT2S20.ID, devicedef.AcceptedDevices.POINT2ST25.ID _
                        , devicedef.AcceptedDevices.ATMOVITALST25.ID
                        Frm.LblPress2.Text = common.ResourceTools.getResourceString(prFrmMain.DeviceLng, 100, "EPAP")
                    Case Else
                        Frm.LblPress2.Text = prFrmMain.DeviceLng(42)
                End Select
                ' Slot 2 is always bound to PressureExsp whenever it is visible, whatever the
                ' device.
                gui.ViewUtils.initParameterControl(Frm.CboPress2, DevicePara(Deklarationen.ParaNames.PressureExsp), False)
                gui.ViewUtils.colorControl(Frm.CboPress2, ParaNames.PressureExsp)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.PressureExp, False)
            End If

            'SlopeInsp
            If DevicePara(ParaNames.Mode).Value <> devicedef.DeviceMode.CPAP.Value Then
                ' The inspiratory slope follows the same non-CPAP rule as EPAP and sits in slot 3
                ' with label entry 43.
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, True)
                Frm.LblPress3.Text = prFrmMain.DeviceLng(43)
                gui.ViewUtils.initParameterControl(Frm.CboPress3, DevicePara(Deklarationen.ParaNames.SlopeInsp), False)
                gui.ViewUtils.colorControl(Frm.CboPress3, ParaNames.SlopeInsp)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ISlope, False)
            End If

            'SlopeExsp
            If DevicePara(ParaNames.Mode).Value <> devicedef.DeviceMode.CPAP.Value Then
                ' The expiratory slope also appears only outside CPAP, in slot 4 with label entry
                ' 44.
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, True)
                Frm.LblPress4.Text = prFrmMain.DeviceLng(44)
                gui.ViewUtils.initParameterControl(Frm.CboPress4, DevicePara(Deklarationen.ParaNames.SlopeExsp), False)
                gui.ViewUtils.colorControl(Frm.CboPress4, ParaNames.SlopeExsp)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ESlope, False)
            End If

            'Trigger
            Select Case devicelog.DeviceModel.getInstance().CurrentDevice.ID
                ' For the six listed IDs this Case is empty. ITrigger, ITriggerBtn and ETrigger
                ' are then neither shown nor hidden here, so they keep the state the base layout
                ' left.
                Case devicedef.AcceptedDevices.POINT2ST20.ID, devicedef.AcceptedDevices.ATMOVITALST20.ID, devicedef.AcceptedDevices.ATMOVITALS20.ID, devicedef.AcceptedDevices.POINT2S20.ID, devicedef.AcceptedDevices.POINT2ST25.ID _
                    , devicedef.AcceptedDevices.ATMOVITALST25.ID
                ' For all other devices: BIPAPS and BIPAPST show the ITrigger combo in slot 5 and
                ' hide the button, BIPAPT shows the Trigger button instead, and CPAP hides both.
                Case Else
                    ' Inspiration Trigger / Mode BIPAPS or BIPAPST only.
                    If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPS.Value Or DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPST.Value Then
                        Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, True)
                        Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITriggerBtn, False)
                        ' Slot 5 uses label entry 57 and is bound to ITrigger. Its panel enable
                        ' state is not changed in this branch.
                        Frm.LblPress5.Text = prFrmMain.DeviceLng(57)
                        gui.ViewUtils.initParameterControl(Frm.CboPress5, DevicePara(Deklarationen.ParaNames.ITrigger), False)
                        gui.ViewUtils.colorControl(Frm.CboPress5, ParaNames.ITrigger)
                        ' Trigger button / Mode BIPAPT only.
                    ElseIf DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPT.Value Then
                        ' In BIPAPT the Trigger parameter is edited with a button, not a combo,
                        ' and its label comes from the patient table PatLng entry 41. Panel 6 is
                        ' enabled only while Trigger equals 1, and OnParameterChanged repeats this
                        ' check whenever Trigger changes later.
                        Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITriggerBtn, True)
                        Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, False)
                        Frm.LblPress7.Text = prFrmMain.PatLng(41)
                        gui.ViewUtils.initParameterControl(Frm.BtnPress5, DevicePara(Deklarationen.ParaNames.Trigger), False)
                        gui.ViewUtils.colorControl(Frm.BtnPress5, ParaNames.Trigger)
                        gui.ViewUtils.enableParameterPanel(Frm.PnlPress6, DevicePara(ParaNames.Trigger).Value = 1)
                    Else
                        ' In CPAP both trigger groups are hidden, because neither an inspiration
                        ' trigger nor the trigger button applies there.
                        Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITrigger, False)
                        Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ITriggerBtn, False)
                    End If

                    'ETrigger
                    'Trigger Expiration, Mode BIPAPS/BIPAPST only.
                    If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPS.Value Or DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPST.Value Then
                        ' In BIPAPS and BIPAPST slot 6 holds ETrigger with label entry 58, and
                        ' panel 6 is always enabled. This overrides any earlier disabled state
                        ' left by a BIPAPT layout.
                        Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ETrigger, True)
                        Frm.LblPress6.Text = prFrmMain.DeviceLng(58)
                        gui.ViewUtils.initParameterControl(Frm.CboPress6, DevicePara(Deklarationen.ParaNames.ETrigger), False)
                        gui.ViewUtils.colorControl(Frm.CboPress6, ParaNames.ETrigger)
                        gui.ViewUtils.enableParameterPanel(Frm.PnlPress6, True)
                    Else
                        'Inspiration Trigger, Mode BIPAPT
                        If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPT.Value Then
                            ' In BIPAPT slot 6 is rebound to ITrigger with the same label entry 57
                            ' that slot 5 uses in the other modes, because slot 5 was hidden in
                            ' favour of the button. Panel 6 follows Trigger = 1 here, as in the
                            ' button branch above.
                            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ETrigger, True)
                            Frm.LblPress6.Text = prFrmMain.DeviceLng(57)
                            gui.ViewUtils.initParameterControl(Frm.CboPress6, DevicePara(Deklarationen.ParaNames.ITrigger), False)
                            gui.ViewUtils.colorControl(Frm.CboPress6, ParaNames.ITrigger)
                            gui.ViewUtils.enableParameterPanel(Frm.PnlPress6, DevicePara(ParaNames.Trigger).Value = 1)
                        Else
                            ' In CPAP slot 6 is hidden, and panel 6's enable state is left as it
                            ' was.
                            Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.ETrigger, False)
                        End If
                    End If
            End Select

            '--- Frequency
            'Mode BIPAPST/BIPAPT
            If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPST.Value Or DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPT.Value Then
                ' Frequency is shown only for BIPAPST and BIPAPT, in the first respiration slot.
                ' UpdateSettingsGraphicDisplay also reads Frequency to scale its time axes.
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Frequency, True)
                Frm.LblRsp1.Text = prFrmMain.DeviceLng(46)
                gui.ViewUtils.initParameterControl(Frm.CboRsp1, DevicePara(Deklarationen.ParaNames.Frequency), False)
                gui.ViewUtils.colorControl(Frm.CboRsp1, ParaNames.Frequency)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Frequency, False)
            End If

            'Inspiration
            If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPST.Value Or DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPT.Value Then
                'V2.13 or higher: Inspiration (time based)
                If devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.13) And (Not (devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST20.ID Or _
                                devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALS20.ID Or _
                                devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST20.ID Or _
                                devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST25.ID Or _
                                devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2S20.ID Or _
                                 devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST25.ID)) Then

                    ' The time-based InspirationPerTime is bound only for firmware 2.13 or later
                    ' on a device outside the six listed IDs. Everything else gets
                    ' InspirationPerCent, including those six IDs at any version. For example,
                    ' 2.12 gives percent, and 2.13 on an unlisted ID gives time.
                    ' UpdateSettingsGraphicDisplay uses the same test for curve 2, so the two
                    ' conditions must change together.
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Inspiration, True)
                    Frm.LblRsp2.Text = prFrmMain.DeviceLng(47)
                    gui.ViewUtils.initParameterControl(Frm.CboRsp2, DevicePara(Deklarationen.ParaNames.InspirationPerTime), False)
                    gui.ViewUtils.colorControl(Frm.CboRsp2, ParaNames.InspirationPerTime)

                Else
                    'old percent based version
                    'Mode BIPAPST/BIPAPT
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Inspiration, True)
                    Frm.LblRsp2.Text = prFrmMain.DeviceLng(47)
                    ' Both branches use label entry 47; only the bound parameter differs.
                    gui.ViewUtils.initParameterControl(Frm.CboRsp2, DevicePara(Deklarationen.ParaNames.InspirationPerCent), False)
                    gui.ViewUtils.colorControl(Frm.CboRsp2, ParaNames.InspirationPerCent)
                End If
            Else
                ' In CPAP and BIPAPS the inspiration slot is hidden.
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Inspiration, False)
            End If

            'Expiration - Delay time
            If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPST.Value Then
                ' Delay time is shown in BIPAPST only, in the third respiration slot with label
                ' entry 48.
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.DelayTime, True)
                Frm.LblRsp3.Text = prFrmMain.DeviceLng(48)
                gui.ViewUtils.initParameterControl(Frm.CboRsp3, DevicePara(Deklarationen.ParaNames.DelayTime), False)
                gui.ViewUtils.colorControl(Frm.CboRsp3, ParaNames.DelayTime)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.DelayTime, False)
            End If

            'Safety Frequency
            'Mode BIPAPS only
            If Not devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then
                ' Safety frequency needs firmware 2.13 or later and mode BIPAPS. Unlike the other
                ' combos it is filled by hand with two language entries, 19 then 18, instead of
                ' through initParameterControl.
                If devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.13) And DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPS.Value Then
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.SafetyFrequency, True)
                    Frm.LblSafetyFrequency.Text = prFrmMain.DeviceLng(72)
                    gui.ViewUtils.colorControl(Frm.CboSafetyFrequency, ParaNames.SafetyFrequency)

                    With Frm.CboSafetyFrequency
                        .Items.Clear()
                        .Items.Add(prFrmMain.DeviceLng(19))
                        .Items.Add(prFrmMain.DeviceLng(18))
                        ' The index is (Value − Min) / VStep, so the parameter must span exactly
                        ' two steps to match the two items. For example, Min 0, VStep 1 and Value
                        ' 1 select the second item, DeviceLng(18). The parameter name is stored in
                        ' Tag.
                        .SelectedIndex = (DevicePara(ParaNames.SafetyFrequency).Value - DevicePara(ParaNames.SafetyFrequency).Min) / DevicePara(ParaNames.SafetyFrequency).VStep
                        .Tag = DevicePara(ParaNames.SafetyFrequency).Name
                    End With
                Else
                    ' Older firmware or any mode other than BIPAPS hides the safety frequency
                    ' group.
                    Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.SafetyFrequency, False)
                End If
            End If

            'Flex- I-Flex
            If (devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST20.ID Or _
                                devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALS20.ID Or _
                                devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST20.ID Or _
                                devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST25.ID Or _
                                devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2S20.ID Or _
                                devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST25.ID) And _
                                DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.CPAP.Value Then
                ' I-FLEX is shown only for the six listed IDs and only in CPAP, bound to
                ' IFlexResistance with resource entry 89. In every other case it is hidden.
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.IFlex, True)
                Frm.LblIFlex.Text = common.ResourceTools.getResourceString(prFrmMain.DeviceLng, 89, "I-FLEX")
                gui.ViewUtils.initParameterControl(Frm.CboIFLEX, DevicePara(Deklarationen.ParaNames.IFlexResistance), False)
                gui.ViewUtils.colorControl(Frm.CboIFLEX, ParaNames.IFlexResistance)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.IFlex, False)
            End If

            '- E-FLEX
            If (devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST20.ID Or _
                                devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALS20.ID Or _
                                devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST20.ID Or _
                                devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST25.ID Or _
                                devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2S20.ID Or _
                                devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST25.ID) And _
                DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.CPAP.Value Then
                ' E-FLEX uses exactly the same device-and-CPAP condition as I-FLEX, so the two are
                ' always shown or hidden together. It is bound to EFlexResistance with resource
                ' entry 90.
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.EFlex, True)
                Frm.LblEFlex.Text = common.ResourceTools.getResourceString(prFrmMain.DeviceLng, 90, "E-FLEX")
                gui.ViewUtils.initParameterControl(Frm.CboEFLEX, DevicePara(Deklarationen.ParaNames.EFlexResistance), False)
                gui.ViewUtils.colorControl(Frm.CboEFLEX, ParaNames.EFlexResistance)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.EFlex, False)
            End If

            ' Alignment runs after every visibility change, so it works on the final set of shown
            ' controls.
            Frm.alignControls()

        Catch ex As Exception
            ' An exception stops the layout at the failing section and is logged with its text.
            ' Finally still re-registers the listeners, and IsInitialized is still set True
            ' afterwards.
            log.ErrorFormat("Error in method  DesignView(ByVal Frm As FrmParameterPopup) " + ex.ToString, ex.StackTrace)

        Finally
            Frm.registerCtrlListener()
        End Try

        'Tell the form that its layout is initialized
        Frm.IsInitialized = True
    End Sub

    ''' <summary>
    ''' changeAllPressureUnits
    ''' </summary>

    Public Sub changeAllPressureUnits()
        ' Rebuilds the pressure combos on prFrmSettings so their items carry the unit chosen in
        ' PressureUnit, then reselects the item matching each current value. Item i is Min + i ×
        ' VStep, divided by Convert, formatted "0.0", and added while that raw value does not
        ' exceed Max. For example, Min 40, Max 200, VStep 5 and Convert 10 give 33 items, "4.0" to
        ' "20.0". A Value of 60 then selects (60 − 40) / 5 = 4, which is "6.0". VStep must be
        ' positive for the loops to end.
        Dim i As Integer
        Dim UnitText As String

        Try
            ' The unit text is looked up once from PressureUnit and appended after a space to
            ' every item in every combo below.
            UnitText = gui.ViewUtils.getUnitString(DevicePara(ParaNames.PressureUnit).Value)
            With prFrmSettings
                'SoftPress
                With .CboSPress
                    .Items.Clear()
                    i = 0
                    ' The soft-pressure list depends on mode. A mode value of 0 uses the
                    ' SoftPressCPAP range, and any other value uses the SoftPressBIPAP range.
                    If DevicePara(ParaNames.Mode).Value = 0 Then
                        Do While (i * DevicePara(ParaNames.SoftPressCPAP).VStep + DevicePara(ParaNames.SoftPressCPAP).Min) <= DevicePara(ParaNames.SoftPressCPAP).Max
                            .Items.Add(Format((i * DevicePara(ParaNames.SoftPressCPAP).VStep + DevicePara(ParaNames.SoftPressCPAP).Min) / DevicePara(ParaNames.SoftPressCPAP).Convert, "0.0") & " " & UnitText)
                            i += 1
                        Loop
                        ' A Value that lies between steps gives a fractional quotient, which is
                        ' rounded when it is converted to the integer index.
                        .SelectedIndex = (DevicePara(ParaNames.SoftPressCPAP).Value - DevicePara(ParaNames.SoftPressCPAP).Min) / DevicePara(ParaNames.SoftPressCPAP).VStep
                    Else
                        Do While (i * DevicePara(ParaNames.SoftPressBIPAP).VStep + DevicePara(ParaNames.SoftPressBIPAP).Min) <= DevicePara(ParaNames.SoftPressBIPAP).Max
                            .Items.Add(Format((i * DevicePara(ParaNames.SoftPressBIPAP).VStep + DevicePara(ParaNames.SoftPressBIPAP).Min) / DevicePara(ParaNames.SoftPressBIPAP).Convert, "0.0") & " " & UnitText)
                            i += 1
                        Loop
                        .SelectedIndex = (DevicePara(ParaNames.SoftPressBIPAP).Value - DevicePara(ParaNames.SoftPressBIPAP).Min) / DevicePara(ParaNames.SoftPressBIPAP).VStep
                    End If
                End With
                'Press1
                With .CboPress1
                    .Items.Clear()
                    ' The PressCPAP list is always built first, and in mode 0 it is the one that
                    ' stays.
                    i = 0
                    ' Outside mode 0 the list is refilled from the PressureInsp range, the same
                    ' range its index is taken from.
                    Do While (i * DevicePara(ParaNames.PressCPAP).VStep + DevicePara(ParaNames.PressCPAP).Min) <= DevicePara(ParaNames.PressCPAP).Max
                        .Items.Add(Format((i * DevicePara(ParaNames.PressCPAP).VStep + DevicePara(ParaNames.PressCPAP).Min) / DevicePara(ParaNames.PressCPAP).Convert, "0.0") & " " & UnitText)
                        i += 1
                    Loop
                    If DevicePara(ParaNames.Mode).Value = 0 Then
                        .SelectedIndex = (DevicePara(ParaNames.PressCPAP).Value - DevicePara(ParaNames.PressCPAP).Min) / DevicePara(ParaNames.PressCPAP).VStep
                    Else
                        .Items.Clear()
                        i = 0
                        Do While (i * DevicePara(ParaNames.PressureInsp).VStep + DevicePara(ParaNames.PressureInsp).Min) <= DevicePara(ParaNames.PressureInsp).Max
                            .Items.Add(Format((i * DevicePara(ParaNames.PressureInsp).VStep + DevicePara(ParaNames.PressureInsp).Min) / DevicePara(ParaNames.PressureInsp).Convert, "0.0") & " " & UnitText)
                            i += 1
                        Loop
                        ' The index comes from the same PressureInsp range used to build the list,
                        ' so items and selection stay consistent.
                        .SelectedIndex = (DevicePara(ParaNames.PressureInsp).Value - DevicePara(ParaNames.PressureInsp).Min) / DevicePara(ParaNames.PressureInsp).VStep
                    End If
                End With
                'Press2
                With .CboPress2
                    .Items.Clear()
                    i = 0
                    ' The EPAP list is rebuilt in every mode, even in mode 0.
                    Do While (i * DevicePara(ParaNames.PressureExsp).VStep + DevicePara(ParaNames.PressureExsp).Min) <= DevicePara(ParaNames.PressureExsp).Max
                        .Items.Add(Format((i * DevicePara(ParaNames.PressureExsp).VStep + DevicePara(ParaNames.PressureExsp).Min) / DevicePara(ParaNames.PressureExsp).Convert, "0.0") & " " & UnitText)
                        i += 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.PressureExsp).Value - DevicePara(ParaNames.PressureExsp).Min) / DevicePara(ParaNames.PressureExsp).VStep
                End With
                'AutoPress
                With .CboThreshold
                    .Items.Clear()
                    i = 0
                    Do While (i * DevicePara(ParaNames.AutoPress).VStep + DevicePara(ParaNames.AutoPress).Min) <= DevicePara(ParaNames.AutoPress).Max
                        ' Each threshold item shows two numbers: half the converted value, a
                        ' slash, then the full value. For example, raw 80 with Convert 10 gives
                        ' "4.0 / 8.0" plus the unit.
                        .Items.Add(Format((i * DevicePara(ParaNames.AutoPress).VStep + DevicePara(ParaNames.AutoPress).Min) / DevicePara(ParaNames.AutoPress).Convert / 2, "0.0") & " / " & Format((i * DevicePara(ParaNames.AutoPress).VStep + DevicePara(ParaNames.AutoPress).Min) / DevicePara(ParaNames.AutoPress).Convert, "0.0") & " " & UnitText)
                        i += 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.AutoPress).Value - DevicePara(ParaNames.AutoPress).Min) / DevicePara(ParaNames.AutoPress).VStep
                End With
                'AutoPress2
                With .CboAccuracy
                    .Items.Clear()
                    i = 0
                    Do While (i * DevicePara(ParaNames.AutoPress2).VStep + DevicePara(ParaNames.AutoPress2).Min) <= DevicePara(ParaNames.AutoPress2).Max
                        ' The accuracy list uses the AutoPress2 range with the standard
                        ' single-value format.
                        .Items.Add(Format((i * DevicePara(ParaNames.AutoPress2).VStep + DevicePara(ParaNames.AutoPress2).Min) / DevicePara(ParaNames.AutoPress2).Convert, "0.0") & " " & UnitText)
                        i += 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.AutoPress2).Value - DevicePara(ParaNames.AutoPress2).Min) / DevicePara(ParaNames.AutoPress2).VStep
                End With
                'MaskAlarmPress
                With .CboPressDiff
                    .Items.Clear()
                    i = 0
                    Do While (i * DevicePara(ParaNames.MaskAlarmPress).VStep + DevicePara(ParaNames.MaskAlarmPress).Min) <= DevicePara(ParaNames.MaskAlarmPress).Max
                        ' Mask alarm items are prefixed "+/- ". For example, raw 20 with Convert
                        ' 10 becomes "+/- 2.0" followed by the unit.
                        .Items.Add("+/- " & Format((i * DevicePara(ParaNames.MaskAlarmPress).VStep + DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).Convert, "0.0") & " " & UnitText)
                        i += 1
                    Loop
                    .SelectedIndex = (DevicePara(ParaNames.MaskAlarmPress).Value - DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).VStep
                End With
            End With
        Catch ex As Exception
            ' An exception, such as an index outside the rebuilt list, stops the method at that
            ' combo. Combos after it keep their old items, and the error is only logged.
            log.ErrorFormat("Error in method changeAllPressureUnits " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' Draws the grid and labels for the chart chosen by SelectedCurveIndex, 1 to 5; any other
    ''' index draws no grid or labels. Two surfaces are used. Grid lines go into the canvas image
    ''' through G, in coordinates relative to the image. Labels go onto the panel through
    ''' GraPnlGraphic, so label positions add PicLeft and PicTop while grid lines subtract them.
    ''' Branches also store references to the PicAux1 and PicAux4 images in the form's VerBitmap and
    ''' HorBitmap fields.
    ''' </summary>
    Public Overrides Sub UpdateSettingsGraphicDisplay()

        Dim CurveIndex As Integer
        Dim G As Graphics
        Dim i As Integer
        Dim Font As New Font(FontFamily.GenericSansSerif, 8, FontStyle.Regular)
        Dim AxisPen As New Pen(ColorTranslator.FromOle(COLOR_BACKGROUND))
        Dim FirstY As Integer
        Dim Unit As String
        Dim X As Single
        Dim Y As Single
        Dim StepX As Single
        Dim DivisionTime As Integer
        Dim TimeMax As Single
        Dim MaxRespirationVolume As Integer
        Dim CpapPressure As Single
        Dim FlowTicks As Integer

        Try
            ' The locally created font is disposed at once and the shared FontNormal is drawn with
            ' instead. Curve 5 later switches to FontHead, and neither shared font is disposed
            ' here.
            Font.Dispose()
            Font = FontNormal

            With prFrmSettings
                '- init Display
                CurveIndex = .SelectedCurveIndex

                ' The chart caption copies the text of the section label that matches the curve
                ' index. For any other index the caption keeps its previous text.
                Select Case CurveIndex
                    Case 1
                        .LblGraphic.Text = .LblPressure.Text
                    Case 2
                        .LblGraphic.Text = .LblRespiration.Text
                    Case 3
                        .LblGraphic.Text = .LblSoftstart.Text
                    Case 4
                        .LblGraphic.Text = .LblMaskAlarm.Text
                    Case 5
                        .LblGraphic.Text = .LblFLEXSettings.Text
                    Case Else
                End Select
                ' The caption is centred in the panel using its measured width. For example, a
                ' panel 300 wide and a label 100 wide give Left = 100.
                .LblGraphic.Left = (.PnlGraphic.Width - gui.ViewUtils.getLabelSize(.LblGraphic).Width) / 2

                ' Without a canvas image there is nothing to draw on. Finally still runs,
                ' disposing the pen and skipping G, which is still Nothing.
                If .PicDrawCanvas.Image Is Nothing Then
                    Exit Sub
                End If
                G = Graphics.FromImage(.PicDrawCanvas.Image)
                ' The panel graphics object is kept on the form between calls, and the previous
                ' one is disposed before a new one is created.
                If .GraPnlGraphic IsNot Nothing Then .GraPnlGraphic.Dispose()
                .GraPnlGraphic = .PnlGraphic.CreateGraphics
                ' The panel is cleared to the panel colour and the image to the diagram colour, so
                ' each call starts from an empty chart.
                .GraPnlGraphic.Clear(ColorTranslator.FromOle(COLOR_PANEL))
                G.Clear(ColorTranslator.FromOle(COLOR_DIAGRAMM))

                '- draw coordinate axis and vert. scale
                If DevicePara(ParaNames.Mode).Value = 0 Then
                    ' The vertical range is in whole units. Mode 0 takes PressCPAP's Max and other
                    ' modes take PressureExsp's Max, each divided by Convert and stored as an
                    ' Integer. For example, Max 300 with Convert 10 gives 30, so curve 1 draws 31
                    ' labels from 30 down to 0 with StepY = PicHeight / 30.
                    MaxRespirationVolume = DevicePara(ParaNames.PressCPAP).Max / DevicePara(ParaNames.PressCPAP).Convert
                Else
                    MaxRespirationVolume = DevicePara(ParaNames.PressureExsp).Max / DevicePara(ParaNames.PressureExsp).Convert
                End If

                ' FirstY is the label interval used only by curve 2: 5 when the range divides by
                ' 5, otherwise 3. For example, a range of 30 gives labels at 30, 25, … 0, and a
                ' range of 21 gives labels every 3.
                If MaxRespirationVolume Mod 5 = 0 Then
                    FirstY = 5
                ElseIf MaxRespirationVolume Mod 3 = 0 Then
                    FirstY = 3
                Else
                    FirstY = 3
                End If

                Unit = gui.ViewUtils.getUnitString(DevicePara(ParaNames.PressureUnit).Value)
                Select Case CurveIndex
                    Case 1
                        ' Curve 1 labels every unit on the vertical axis. Grid lines skip the
                        ' first and last row because those rows lie on the image's top and bottom
                        ' edges.
                        .StepY = .PicHeight / MaxRespirationVolume
                        'Draw value label
                        X = 0 : Y = .LblGraphic.Top + .LblGraphic.Height / 2
                        .LblTest.Text = Unit
                        Brush.Color = Color.Black
                        ' The unit caption is drawn at the panel's left edge, level with the
                        ' middle of the chart caption.
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X, Y)

                        'Draw axis
                        X = .PicLeft : Y = .PicTop
                        AxisPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For i = 0 To MaxRespirationVolume
                            .LblTest.Text = CStr(MaxRespirationVolume - i)
                            Y = .PicTop + i * .StepY
                            'Y Achsen Beschriftung          
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X - .LblTest.Width, Y - (.LblTest.Height / 2))
                            If i <> 0 And i <> MaxRespirationVolume Then
                                G.DrawLine(AxisPen, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                            End If
                        Next i

                        ' In mode 0 only the vertical scale is drawn and only VerBitmap1 is
                        ' stored. Other modes add a seconds axis.
                        If prDeviceHandle.DevicePara(ParaNames.Mode).Value = 0 Then
                            .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                        Else

                            .LblTest.Text = "s"
                            X = .PicLeft + .PicWidth
                            Y = .PicTop + .PicHeight
                            Brush.Color = Color.Black
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X, Y)

                            Y = .PicTop
                            If (devicelog.DeviceModel.getInstance().CurrentDevice IsNot Nothing) Then
                                ' For the four IDs listed here the time axis scales with Frequency
                                ' through min1 = 600 / (Frequency / Convert). For example, raw 150
                                ' with Convert 10 gives 15, so min1 is 40 and TickX ≈ 6.67. Seven
                                ' lines are drawn at 1/8 to 7/8 of the width and labelled i ×
                                ' TickX / 10: 0.0, 0.7, 1.3, … 4.0.
                                If (devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST25.ID Or _
                               devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALS20.ID Or _
                               devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2S20.ID Or _
                               devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST25.ID) Then
                                    Dim min1 As Single = 600 / (prDeviceHandle.DevicePara(ParaNames.Frequency).Value / prDeviceHandle.DevicePara(ParaNames.Frequency).Convert)
                                    .StepX = .PicWidth / 8

                                    Dim TickX As Single = min1 / 6
                                    For i = 0 To 6
                                        X = .StepX + i * .StepX
                                        .LblTest.Text = Format(i * (TickX / 10), "0.0")
                                        G.DrawLine(AxisPen, X, 0, X, .PicHeight)
                                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X + .PicLeft - .LblTest.Width / 2, Y + .PicHeight)
                                    Next i

                                Else
                                    ' Other devices get a fixed split axis on twentieths of the
                                    ' width. Grid lines sit at steps 3, 5, 7 and 13, 15, 17. The
                                    ' left group is labelled 0.0, 0.5, 1.0 and the right group
                                    ' 1.0, 0.5, 0.0.
                                    .StepX = .PicWidth / 20

                                    X = .PicLeft
                                    AxisPen.Color = ColorTranslator.FromOle(COLOR_FONT)

                                    ' X is first set to PicLeft and then immediately replaced.
                                    ' Grid positions here are image coordinates, with no PicLeft
                                    ' offset.
                                    X = 3 * .StepX
                                    G.DrawLine(AxisPen, X, 0, X, .PicHeight) '2
                                    X = 5 * .StepX
                                    G.DrawLine(AxisPen, X, 0, X, .PicHeight) '3
                                    X = 7 * .StepX
                                    G.DrawLine(AxisPen, X, 0, X, .PicHeight) '4

                                    'Draw scale 10-0 sec
                                    X = 13 * .StepX
                                    G.DrawLine(AxisPen, X, 0, X, .PicHeight) '6
                                    X = 15 * .StepX
                                    G.DrawLine(AxisPen, X, 0, X, .PicHeight) '7
                                    X = 17 * .StepX
                                    G.DrawLine(AxisPen, X, 0, X, .PicHeight) '8

                                    X = 13 * .StepX
                                    For i = 0 To 2
                                        ' The right group counts down, (2 − i) / 2, so the label
                                        ' under step 13 is 1.0 and the one under step 17 is 0.0.
                                        .LblTest.Text = Format((2 - i) / 2, "0.0")
                                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X + .PicLeft + (2 * i * .StepX) - .LblTest.Width / 2, Y + .PicHeight)
                                    Next i
                                    X = 3 * .StepX
                                    For i = 0 To 2
                                        .LblTest.Text = Format((i / 2), "0.0")
                                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X + .PicLeft + (2 * i * .StepX) - .LblTest.Width / 2, Y + .PicHeight)
                                    Next i
                                End If

                                ' This runs for any current device, whichever axis variant was
                                ' drawn. Without a current device no time axis is drawn and none
                                ' of the four bitmap fields is assigned.
                                .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                                .VerBitmap2 = CType(.PicAux1.Image, Bitmap)
                                .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                                .HorBitmap2 = CType(.PicAux4.Image, Bitmap)
                            End If
                        End If
                    Case 2
                        ' On curve 2, StepX is a seventh of the width. Vertical labels appear only
                        ' every FirstY units, while grid lines are drawn for every unit.
                        .StepY = .PicHeight / MaxRespirationVolume
                        .StepX = .PicWidth / 7
                        'Draw value label
                        X = 0 : Y = .LblGraphic.Top + .LblGraphic.Height / 2
                        .LblTest.Text = Unit
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X, Y)

                        'Draw axis
                        X = .PicLeft : Y = .PicTop
                        AxisPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For i = 0 To MaxRespirationVolume
                            .LblTest.Text = CStr(MaxRespirationVolume - i)
                            Y = .PicTop + i * .StepY
                            'Y Achsen Beschriftung
                            If (i Mod FirstY) = 0 Then '5,3
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X - .LblTest.Width, Y - (.LblTest.Height / 2))
                            End If
                            If i <> 0 And i <> MaxRespirationVolume Then
                                G.DrawLine(AxisPen, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                            End If
                        Next i

                        ' The time-or-percent decision matches the inspiration binding in
                        ' DesignView. Firmware 2.13 or later on a device outside the six listed
                        ' IDs gives a time axis; anything else, including no current device, gives
                        ' a percent axis.
                        Dim showInspirationTimeAxis As Boolean = False
                        If Not (devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing) Then
                            If ((devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.13)) And Not (devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST20.ID Or _
                                    devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALS20.ID Or _
                                    devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST20.ID Or _
                                    devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST25.ID Or _
                                    devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2S20.ID Or _
                                     devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST25.ID)) Then
                                showInspirationTimeAxis = True
                            End If
                        End If
                        If showInspirationTimeAxis = False Then
                            .LblTest.Text = "%"
                            X = .PicLeft + .PicWidth
                            Y = .PicTop + .PicHeight
                            Brush.Color = Color.Black
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X, Y)

                            X = .PicLeft : Y = .PicTop
                            AxisPen.Color = ColorTranslator.FromOle(COLOR_FONT)
                            ' The percent axis has six lines at 1 to 6 sevenths of the width,
                            ' labelled 0, 20, … 100.
                            For i = 1 To 6
                                X = i * .StepX
                                G.DrawLine(AxisPen, X, 0, X, .PicHeight)

                                .LblTest.Text = CStr(20 * (i - 1))
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X + .PicLeft - .LblTest.Width / 2, Y + .PicHeight)
                            Next i
                        Else
                            ' The time axis unit text comes from the InspirationPerTime
                            ' parameter's Unit, read through Device.DevicePara.
                            .LblTest.Text = Device.DevicePara(ParaNames.InspirationPerTime).Unit
                            X = .PicLeft + .PicWidth
                            Y = .PicTop + .PicHeight
                            Brush.Color = Color.Black
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X, Y)
                            X = .PicLeft
                            Y = .PicTop
                            AxisPen.Color = ColorTranslator.FromOle(COLOR_FONT)

                            TimeMax = 60
                            If Not prDeviceHandle.DevicePara(ParaNames.Mode).Value = 3 Then
                                ' Worked example: a raw Frequency of 120 with Convert 10 gives 600
                                ' / 12 = 50. That makes DivisionTime 10, the local StepX equal to
                                ' .StepX, and labels 0.0 to 5.0. In mode 3 the fixed 60 gives
                                ' DivisionTime 12 and labels 0.0, 1.2 up to 6.0.
                                TimeMax = 600 / (prDeviceHandle.DevicePara(ParaNames.Frequency).Value / prDeviceHandle.DevicePara(ParaNames.Frequency).Convert)
                            End If
                            ' Convert.ToInt32 rounds to the nearest integer, with halves going to
                            ' the even number. DivisionTime therefore need not divide TimeMax
                            ' exactly, and the local StepX stretches to make up for it. For
                            ' example, raw 140 with Convert 10 gives TimeMax ≈ 42.86, DivisionTime
                            ' 9, StepX ≈ 1.05 × .StepX, labels 0.0 to 4.5, and a last line at
                            ' about 6.25 sevenths.
                            DivisionTime = Convert.ToInt32(TimeMax / 5) '60/5: 12 sec
                            StepX = (5 * .StepX * DivisionTime) / TimeMax
                            For i = 0 To 5
                                'next tick(ie for 10 seconds)
                                X = .StepX + i * StepX
                                .LblTest.Text = Format(i * (DivisionTime / 10), "0.0")
                                'vertical grid line
                                G.DrawLine(AxisPen, X, 0, X, .PicHeight)
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X + .PicLeft - .LblTest.Width / 2, Y + .PicHeight)
                            Next i

                        End If

                        ' Only HorBitmap1 is refreshed for curve 2; the other bitmap fields keep
                        ' what earlier calls stored.
                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)

                    Case 3
                        ' Curve 3 uses twentieths of the width and draws 19 grid lines, with the
                        ' tenth in black as the zero line. Left of zero, -60, -40 and -20 at steps
                        ' 4, 6 and 8 are drawn in red under a red "sec." caption. Right of zero,
                        ' 20, 40 and 60 at steps 12, 14 and 16 are black under "min.".
                        .StepX = .PicWidth / 20
                        .StepY = .PicHeight / MaxRespirationVolume
                        'Draw value label
                        X = 0 : Y = .LblGraphic.Top + .LblGraphic.Height / 2
                        .LblTest.Text = Unit
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X, Y)

                        'Draw axis
                        X = .PicLeft : Y = .PicTop
                        AxisPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For i = 0 To MaxRespirationVolume
                            .LblTest.Text = CStr(MaxRespirationVolume - i)
                            Y = .PicTop + i * .StepY
                            'Y Achsen Beschriftung
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X - .LblTest.Width, Y - (.LblTest.Height / 2))
                            If i <> 0 And i <> MaxRespirationVolume Then
                                G.DrawLine(AxisPen, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                            End If
                        Next i

                        'Draw time units
                        X = .PicLeft : Y = .PicTop + .PicHeight
                        ' The red "sec." caption sits at the left end and the black "min." caption
                        ' at the right end, matching the colours of the two halves of the scale.
                        Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X, Y)
                        Brush.Color = Color.Black
                        .LblTest.Text = "min."
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X + .PicWidth - .LblTest.Width, Y)

                        'Draw scale
                        For i = 1 To 19
                            X = .PicLeft + i * .StepX
                            ' Odd steps and steps 1 to 3 and 17 to 19 get a grid line but no
                            ' label.
                            If i < 10 And i >= 4 And i Mod 2 = 0 Then
                                .LblTest.Text = CStr((-(10 - i)) * 10)
                                Brush.Color = ColorTranslator.FromOle(COLOR_RED)
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X - .LblTest.Width / 2, Y)
                            ElseIf i > 10 And i <= 16 And i Mod 2 = 0 Then
                                .LblTest.Text = CStr((i - 10) * 10)
                                Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X - .LblTest.Width / 2, Y)
                            ElseIf i = 10 Then
                                .LblTest.Text = "0"
                                Brush.Color = Color.Black
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X - .LblTest.Width / 2, Y)
                            End If
                            If i = 10 Then
                                AxisPen.Color = Color.Black
                            Else
                                AxisPen.Color = ColorTranslator.FromOle(COLOR_FONT)
                            End If
                            G.DrawLine(AxisPen, X - .PicLeft, 0, X - .PicLeft, .PicHeight)
                        Next i
                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                        .HorBitmap2 = CType(.PicAux4.Image, Bitmap)
                        .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                    Case 4
                        'Draw Pmax and Pmin
                        .StepX = .PicWidth / 14
                        ' Curve 4 has a fixed vertical scale of ten rows, independent of the
                        ' pressure range. Rows 1 to 9 are counted up from the bottom, odd rows are
                        ' labelled -4, -2, 0, 2, 4, and row 5, the zero row, is drawn in red.
                        .StepY = .PicHeight / 10
                        X = .PicLeft : Y = .PicTop

                        For i = 1 To 9
                            Y = .PicTop + .PicHeight - i * .StepY
                            If i Mod 2 = 1 Then
                                .LblTest.Text = CStr(i - 5)
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X - .LblTest.Width, Y - .LblTest.Height / 2)
                            End If
                            If i = 5 Then
                                AxisPen.Color = ColorTranslator.FromOle(COLOR_RED)
                            Else
                                AxisPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                            End If
                            G.DrawLine(AxisPen, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                        Next i

                        X = .PicLeft : Y = .PicTop + .PicHeight
                        Brush.Color = Color.Black
                        .LblTest.Text = "sec."
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X + .PicWidth - .LblTest.Width, Y)

                        'Draw scale
                        AxisPen.Color = ColorTranslator.FromOle(COLOR_FONT)
                        ' The time axis uses fourteenths of the width. Labels 0, 10, … 60 sit at
                        ' the even steps below 14, and grid lines are drawn only at steps 1 to 12.
                        For i = 0 To 14
                            X = .PicLeft + i * .StepX
                            If i < 14 And i Mod 2 = 0 Then
                                .LblTest.Text = CStr(i * 5)
                                .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X - .LblTest.Width / 2, Y)
                            End If
                            If i <> 0 And i < 13 Then
                                G.DrawLine(AxisPen, X - .PicLeft, 0, X - .PicLeft, .PicHeight)
                            End If
                        Next i

                        .HorBitmap1 = CType(.PicAux4.Image, Bitmap)
                        .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                    Case 5
                        'LF/FF Flow-Flow-Loop
                        .StepY = .PicHeight / 8
                        'Draw value label
                        X = 0 : Y = .LblGraphic.Top + .LblGraphic.Height / 2
                        .LblTest.Text = Unit
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X, Y)

                        'Draw axis
                        X = .PicLeft : Y = .PicTop
                        ' Curve 5's vertical scale is centred on the CPAP pressure, whatever the
                        ' mode. Nine labels run from CpapPressure + 4 down to CpapPressure − 4.
                        ' For example, raw 80 with Convert 10 gives 8, so the labels run from 12
                        ' down to 4.
                        CpapPressure = DevicePara(ParaNames.PressCPAP).Value / DevicePara(ParaNames.PressCPAP).Convert

                        AxisPen.Color = ColorTranslator.FromOle(COLOR_BACKGROUND)
                        For i = 0 To 8
                            .LblTest.Text = Convert.ToString(CpapPressure + 4 - i)
                            Y = .PicTop + i * .StepY
                            'Y Achsen Beschriftung          
                            .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X - .LblTest.Width, Y - .LblTest.Height / 2)
                            'horizontal grid line
                            If i <> 0 And i <> 8 Then
                                G.DrawLine(AxisPen, 0, Y - .PicTop, .PicWidth, Y - .PicTop)
                            End If
                        Next i
                        AxisPen.Color = Color.Black
                        'horizontal base line
                        Y = .PicHeight / 2
                        G.DrawLine(AxisPen, 0, Y, .PicWidth, Y)

                        FlowTicks = 3
                        ' Each half of the width minus 5 % is split into FlowTicks = 3 steps. For
                        ' example, width 400 gives half 200, minus 10, so 190 / 3 ≈ 63.3 per tick.
                        ' Ticks then sit at ±63.3, ±126.7 and ±190 around the black centre line at
                        ' 200.
                        .StepX = ((.PicWidth / 2 - (0.05 * .PicWidth / 2)) / FlowTicks)

                        .LblTest.Text = "l/s"

                        X = .PicLeft + .PicWidth
                        Y = .PicTop + .PicHeight
                        Brush.Color = Color.Black
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X, Y)

                        X = .PicLeft : Y = .PicTop
                        AxisPen.Color = ColorTranslator.FromOle(COLOR_FONT)

                        'Inspiration
                        For i = 1 To FlowTicks
                            X = (.PicWidth / 2) + (i * .StepX)
                            G.DrawLine(AxisPen, X, 0, X, .PicHeight)
                        Next i
                        AxisPen.Color = Color.Black
                        X = (.PicWidth / 2)
                        G.DrawLine(AxisPen, X, 0, X, .PicHeight)
                        'Expiration
                        AxisPen.Color = ColorTranslator.FromOle(COLOR_FONT)
                        For i = 1 To FlowTicks
                            X = (.PicWidth / 2) - (i * .StepX)
                            G.DrawLine(AxisPen, X, 0, X, .PicHeight)
                        Next i

                        'Draw scale -1-0-1
                        .LblTest.Text = "-1"
                        X = (.PicWidth / 2) - .StepX
                        ' Y was reset to PicTop just before, so Y + PicHeight puts the -1, 0 and 1
                        ' labels at the panel position of the image bottom.
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X + .PicLeft - .LblTest.Width / 2, Y + .PicHeight)
                        .LblTest.Text = "0"
                        X = (.PicWidth / 2)
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X + .PicLeft - .LblTest.Width / 2, Y + .PicHeight)
                        .LblTest.Text = "1"
                        X = (.PicWidth / 2) + .StepX
                        .GraPnlGraphic.DrawString(.LblTest.Text, Font, Brush, X + .PicLeft - .LblTest.Width / 2, Y + .PicHeight)


                        'Axis Description
                        Brush.Color = Color.White
                        Font = FontHead
                        ' The two headings are drawn in white into the image itself with FontHead.
                        ' Each is centred over its 95 % half-band: Expiration at PicWidth / 2 −
                        ' HeadWidth / 2 and Inspiration at PicWidth / 2 + HeadWidth / 2, half a
                        ' text height from the top.
                        Dim Head As String = common.ResourceTools.getResourceString(prFrmMain.DeviceLng, 96, "Exspiration")
                        Dim HeadWidth As Single = (.PicWidth / 2) - (0.05 * .PicWidth / 2)
                        X = ((.PicWidth / 2) - (HeadWidth + G.MeasureString(Head, Font).Width) / 2)
                        Y = G.MeasureString(Head, Font).Height / 2
                        G.DrawString(Head, Font, Brush, X, Y)

                        Head = common.ResourceTools.getResourceString(prFrmMain.DeviceLng, 95, "Inspiration")

                        X = ((.PicWidth / 2) + (HeadWidth - G.MeasureString(Head, Font).Width) / 2)
                        Y = G.MeasureString(Head, Font).Height / 2
                        G.DrawString(Head, Font, Brush, X, Y)
                        ' The brush is returned to black because Brush is shared, not local, and
                        ' later drawing relies on its colour.
                        Brush.Color = Color.Black
                        .VerBitmap1 = CType(.PicAux1.Image, Bitmap)
                        .VerBitmap2 = CType(.PicAux1.Image, Bitmap)
                    Case Else
                End Select

                '- init form elements
                .SelectedBitmapIndex = 0
                .PicAux1.Visible = False
                .PicAux2.Visible = False
                .PicAux3.Visible = False
                .PicAux4.Visible = False
                .PicAux5.Visible = False
                .PnlAux2.Visible = False
                .PicDrawCanvas.Invalidate()
            End With

        Catch ex As Exception
            ' Errors are shown only when Debugvar is set; otherwise they are dropped. Finally
            ' disposes G and the pen on every path, while GraPnlGraphic stays on the form until
            ' the next call replaces it.
            If Debugvar Then Deklarationen.ErrorMessage("UpdateSettingsGraphicDisplay, " & ex.ToString, "AutoCPAP.vb")
        Finally
            If G IsNot Nothing Then G.Dispose()
            AxisPen.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Starts from the base parameter table and then overrides a few entries. The Mode default,
    ''' saved value and current value all depend on the device ID: the two IDs in the first Case
    ''' start in BIPAPS, and every other ID starts in BIPAPST. AutoActive is set to 1 in all three
    ''' fields and PinCode's default to 0. The function returns Nothing.
    ''' </summary>
    Public Overrides Function DefStructPara() As Object

        MyBase.DefStructPara()

        'PinCode
        DevicePara(ParaNames.PinCode).Def = 0

        'Mode
        If devicelog.DeviceModel.getInstance.CurrentDevice.ID <> Nothing Then
            ' The mode block runs only when the ID differs from Nothing, which VB compares as the
            ' ID type's default value; otherwise Mode keeps the base settings.
            Select Case devicelog.DeviceModel.getInstance.CurrentDevice.ID
                Case devicedef.AcceptedDevices.POINT2S20.ID, devicedef.AcceptedDevices.ATMOVITALS20.ID
                    DevicePara(ParaNames.Mode).Def = devicedef.DeviceMode.BIPAPS.Value
                    DevicePara(ParaNames.Mode).Saved = devicedef.DeviceMode.BIPAPS.Value
                    DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPS.Value
                Case Else
                    DevicePara(ParaNames.Mode).Def = devicedef.DeviceMode.BIPAPST.Value
                    DevicePara(ParaNames.Mode).Saved = devicedef.DeviceMode.BIPAPST.Value
                    DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPST.Value
            End Select
        End If
        'AutoActive
        DevicePara(ParaNames.AutoActive).Def = 1
        ' Def, Saved and Value are all set together, so the parameter starts unchanged from both
        ' its default and its saved state.
        DevicePara(ParaNames.AutoActive).Saved = 1
        DevicePara(ParaNames.AutoActive).Value = 1

        Return Nothing
    End Function

    ''' <summary>
    ''' Firmware 2 or higher uses designCountersFormOfPritelix, and older firmware
    ''' designCountersFormOfQuateno. Without a current device nothing happens. The function returns
    ''' Nothing on every path.
    ''' </summary>
    Public Overrides Function DesignView(ByVal Frm As FrmTimesCounters) As Object

        If devicelog.DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
            ' The test is >= 2, so version 2.0 itself takes the first branch, while a version such
            ' as 1.9 takes the second.
            If devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= Convert.ToSingle(2) Then
                designCountersFormOfPritelix()

            Else
                designCountersFormOfQuateno()
            End If
        End If
    End Function

End Class
