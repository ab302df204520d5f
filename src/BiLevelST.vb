''' <summary>
''' Moves a bilevel device's parameters into three forms: a parameter popup, a settings form and a
''' patient form. Every method reads the shared DevicePara table, where each entry carries Value,
''' Min, Max, VStep, Convert and Unit, and writes it into combo boxes, labels and text boxes. The
''' settings form builds each numeric list by stepping from Min to Max in VStep increments. It then
''' selects the entry (Value − Min) / VStep, so both steps must use the same table values. The mode
''' value is mapped to the three mode entries by subtracting 3. While the popup is rebuilt its
''' control listeners are detached, and the popup's IsInitialized flag is False until the rebuild
''' ends.
''' </summary>
Public Class BiLevelST
    Inherits BiLevel

    Public Overrides Sub DesignView(ByVal Frm As FrmParameterPopup)
        ' IsInitialized stays False while the popup is rebuilt. It is set True after the Try
        ' block, so it ends up True even when an exception was logged.
        Frm.IsInitialized = False
        Try
            MyBase.DesignView(Frm)
            ' Listeners are detached after the base layout, so the selections and texts set below
            ' happen without them. The Finally block re-attaches them on both success and failure.
            Frm.unregisterCtrlListener()
            With Frm.CboMode
                .Items.Clear()
                .Items.Add("Bilevel-S")
                .Items.Add("Bilevel-ST")
                .Items.Add("Bilevel-T")
                ' A mode value of 0 selects the first entry. Other values are shifted down by 3,
                ' so 3 → index 0 "Bilevel-S", 4 → index 1 "Bilevel-ST" and 5 → index 2
                ' "Bilevel-T".
                If DevicePara(ParaNames.Mode).Value = 0 Then
                    .SelectedIndex = 0
                Else
                    .SelectedIndex = DevicePara(ParaNames.Mode).Value - 3
                End If
                gui.ViewUtils.colorControl(Frm.CboMode, ParaNames.Mode)
            End With
            ' Both pressure controls are filled in every mode. Only the three respiration rows
            ' below depend on the mode.
            gui.ViewUtils.initParameterControl(Frm.CboPress1, DevicePara(ParaNames.PressureInsp), True)
            gui.ViewUtils.initParameterControl(Frm.CboPress2, DevicePara(ParaNames.PressureExsp), True)
            ' In the modes matching BIPAPST or BIPAPT, the frequency row is shown, given its
            ' DeviceLng caption and filled from the Frequency parameter. In every other mode it is
            ' hidden.
            If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPST.Value Or DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPT.Value Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Frequency, True)
                Frm.LblRsp1.Text = PRFrmMain.DeviceLng(46)
                gui.ViewUtils.initParameterControl(Frm.CboRsp1, DevicePara(ParaNames.Frequency), False)
                gui.ViewUtils.colorControl(Frm.CboRsp1, ParaNames.Frequency)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Frequency, False)
            end if
            ' Uses the same mode test as above, here for the inspiration-percent row on CboRsp2.
            If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPST.Value Or DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPT.Value Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Inspiration, True)
                Frm.LblRsp2.Text = PRFrmMain.DeviceLng(47)
                gui.ViewUtils.initParameterControl(Frm.CboRsp2, DevicePara(ParaNames.InspirationPerCent), False)
            gui.ViewUtils.colorControl(Frm.CboRsp2, ParaNames.InspirationPerCent)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.Inspiration, False)
            end if
            ' Uses the same mode test again, here for the delay-time row on CboRsp3.
            If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPST.Value Or DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPT.Value Then
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.DelayTime, True)
                Frm.LblRsp3.Text = PRFrmMain.DeviceLng(48)
                gui.ViewUtils.initParameterControl(Frm.CboRsp3, DevicePara(ParaNames.DelayTime), False)
            gui.ViewUtils.colorControl(Frm.CboRsp3, ParaNames.DelayTime)
            Else
                Frm.setParameterVisible(FrmParameterPopup.ParameterCtrlNames.DelayTime, False)
            end if
            ' Alignment runs after every visibility change, so the layout reflects which rows
            ' ended up hidden.
            Frm.alignControls()
        Catch ex As Exception
            ' The error is only logged. Control passes to the Finally block and the flag is still
            ' set afterwards.
            log.Error("error, while designing view of Parameter-Popup in Class BilevelST20", ex)
        Finally
            Frm.registerCtrlListener()
        End Try
        Frm.IsInitialized = True
    End Sub

    ''' <summary>
    ''' Works in two phases. On a form not yet initialized it fills every combo's item list. On
    ''' every call it sets all selections, label texts and colours from the current parameter
    ''' values. It never sets the form's IsInitialized flag itself.
    ''' </summary>
    Public Overrides Function WriteValuesOfView(ByVal Frm As FrmSettings)
        Dim i As Integer
        Try
            With Frm
                ' Item lists are only rebuilt before the form is initialized. Later calls reuse
                ' the existing items, so the selection indices computed below must still match the
                ' lists built here.
                If Not Frm.IsInitialized Then
                    With Frm.CboMode
                        .Items.Clear()
                        .Items.Add("Bilevel-S")
                        .Items.Add("Bilevel-ST")
                        .Items.Add("Bilevel-T")
                    End With

                    With Frm.CboLanguage
                        .Items.Clear()
                        .Items.Add(PRFrmMain.LngLng(0))
                        .Items.Add(PRFrmMain.LngLng(1))
                    End With

                    With Frm.CboMenuType
                        .Items.Clear()
                        .Items.Add(PRFrmMain.DeviceLng(35))
                        .Items.Add(PRFrmMain.DeviceLng(34))
                    End With

                    With Frm.CboThreshold
                        .Items.Clear()
                        .Items.Add("50 %")
                        .Items.Add("100 %")
                    End With

                    With Frm.CboDelay
                        .Items.Clear()
                        .Items.Add(PRFrmMain.DeviceLng(18))
                        .Items.Add(PRFrmMain.DeviceLng(19))
                    End With

                    With Frm.CboAccuracy
                        .Items.Clear()
                        .Items.Add(Format(0.1, "0.0") & " hPa")
                        .Items.Add(Format(0.5, "0.0") & " hPa")
                    End With

                    With Frm.CboHeating
                        .Items.Clear()
                        .Items.Add(PRFrmMain.DeviceLng(51))
                        .Items.Add(PRFrmMain.DeviceLng(52))
                    End With

                    With Frm.CboIntroText
                        .Items.Clear()
                        ' Entries "Intro1" to "Intro18" take indices 0 to 17, and the
                        ' DeviceLng(32) entry appended after them takes index 18.
                        For i = 1 To 18
                            .Items.Add("Intro" & i)
                        Next
                        .Items.Add(PRFrmMain.DeviceLng(32))
                    End With

                    With Frm.CboSTime
                        .Items.Clear()
                        i = 0
                        ' Lists every value from Min upward in VStep steps, including Max when it
                        ' lies exactly on the grid, and shows each one divided by Convert with its
                        ' unit. For example, Min 40, VStep 5, Max 60 and Convert 10 give 4, 4.5,
                        ' 5, 5.5, 6. VStep must be positive, otherwise the loop condition never
                        ' changes.
                        Do While (i * DevicePara(ParaNames.SoftStartTime).VStep + DevicePara(ParaNames.SoftStartTime).Min) <= DevicePara(ParaNames.SoftStartTime).Max
                            .Items.Add((i * DevicePara(ParaNames.SoftStartTime).VStep + DevicePara(ParaNames.SoftStartTime).Min) / DevicePara(ParaNames.SoftStartTime).Convert & " " & DevicePara(ParaNames.SoftStartTime).Unit)
                            i += 1
                        Loop
                    End With

                    With Frm.CboMaskTest
                        .Items.Clear()
                        i = 0
                        Do While (i * DevicePara(ParaNames.MaskTestTime).VStep + DevicePara(ParaNames.MaskTestTime).Min) <= DevicePara(ParaNames.MaskTestTime).Max
                            .Items.Add((i * DevicePara(ParaNames.MaskTestTime).VStep + DevicePara(ParaNames.MaskTestTime).Min) / DevicePara(ParaNames.MaskTestTime).Convert & " " & DevicePara(ParaNames.MaskTestTime).Unit)
                            i += 1
                        Loop
                    End With

                    ' The order here is DeviceLng(19) then DeviceLng(18), the reverse of
                    ' CboDelay's order.
                    With Frm.CboMaskAlertOnOff
                        .Items.Clear()
                        .Items.Add(PRFrmMain.DeviceLng(19))
                        .Items.Add(PRFrmMain.DeviceLng(18))
                    End With

                    With Frm.CboAlarmDelay
                        .Items.Clear()
                        i = 0
                        Do While (i * DevicePara(ParaNames.MaskAlarmTime).VStep + DevicePara(ParaNames.MaskAlarmTime).Min) <= DevicePara(ParaNames.MaskAlarmTime).Max
                            .Items.Add((i * DevicePara(ParaNames.MaskAlarmTime).VStep + DevicePara(ParaNames.MaskAlarmTime).Min) / DevicePara(ParaNames.MaskAlarmTime).Convert & " " & DevicePara(ParaNames.MaskAlarmTime).Unit)
                            i += 1
                        Loop
                    End With

                    With Frm.CboPressDiff
                        .Items.Clear()
                        i = 0
                        Do While (i * DevicePara(ParaNames.MaskAlarmPress).VStep + DevicePara(ParaNames.MaskAlarmPress).Min) <= DevicePara(ParaNames.MaskAlarmPress).Max
                            ' Pressure differences are prefixed with "+/- " and fixed to one
                            ' decimal place.
                            .Items.Add("+/- " & Format((i * DevicePara(ParaNames.MaskAlarmPress).VStep + DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).Convert, "0.0") & " " & DevicePara(ParaNames.MaskAlarmPress).Unit)
                            i += 1
                        Loop
                    End With

                    With Frm.CboPress1
                        .Items.Clear()
                        i = 0
                        Do While (i * DevicePara(ParaNames.PressureInsp).VStep + DevicePara(ParaNames.PressureInsp).Min) <= DevicePara(ParaNames.PressureInsp).Max
                            ' The pressure and slope lists use the "0.0" format, so a whole value
                            ' shows as "4.0". The time, trigger and respiration lists use default
                            ' number-to-text conversion instead.
                            .Items.Add(Format((i * DevicePara(ParaNames.PressureInsp).VStep + DevicePara(ParaNames.PressureInsp).Min) / DevicePara(ParaNames.PressureInsp).Convert, "0.0") & " " & DevicePara(ParaNames.PressureInsp).Unit)
                            i += 1
                        Loop
                    End With

                    With Frm.CboPress2
                        .Items.Clear()
                        i = 0
                        Do While (i * DevicePara(ParaNames.PressureExsp).VStep + DevicePara(ParaNames.PressureExsp).Min) <= DevicePara(ParaNames.PressureExsp).Max
                            .Items.Add(Format((i * DevicePara(ParaNames.PressureExsp).VStep + DevicePara(ParaNames.PressureExsp).Min) / DevicePara(ParaNames.PressureExsp).Convert, "0.0") & " " & DevicePara(ParaNames.PressureExsp).Unit)
                            i += 1
                        Loop
                    End With

                    With Frm.CboPress3
                        .Items.Clear()
                        i = 0
                        Do While (i * DevicePara(ParaNames.SlopeInsp).VStep + DevicePara(ParaNames.SlopeInsp).Min) <= DevicePara(ParaNames.SlopeInsp).Max
                            .Items.Add(Format((i * DevicePara(ParaNames.SlopeInsp).VStep + DevicePara(ParaNames.SlopeInsp).Min) / DevicePara(ParaNames.SlopeInsp).Convert, "0.0") & " " & DevicePara(ParaNames.SlopeInsp).Unit)
                            i += 1
                        Loop
                    End With

                    With Frm.CboPress4
                        .Items.Clear()
                        i = 0
                        Do While (i * DevicePara(ParaNames.SlopeExsp).VStep + DevicePara(ParaNames.SlopeExsp).Min) <= DevicePara(ParaNames.SlopeExsp).Max
                            .Items.Add(Format((i * DevicePara(ParaNames.SlopeExsp).VStep + DevicePara(ParaNames.SlopeExsp).Min) / DevicePara(ParaNames.SlopeExsp).Convert, "0.0") & " " & DevicePara(ParaNames.SlopeExsp).Unit)
                            i += 1
                        Loop
                    End With

                    With Frm.CboPress5
                        .Items.Clear()
                        i = 0
                        Do While (i * DevicePara(ParaNames.Trigger).VStep + DevicePara(ParaNames.Trigger).Min) <= DevicePara(ParaNames.Trigger).Max
                            .Items.Add((i * DevicePara(ParaNames.Trigger).VStep + DevicePara(ParaNames.Trigger).Min) / DevicePara(ParaNames.Trigger).Convert & " " & DevicePara(ParaNames.Trigger).Unit)
                            i += 1
                        Loop
                    End With

                    ' The three respiration lists are filled here whatever the current mode is.
                    With Frm.CboRsp1
                        .Items.Clear()
                        i = 0
                        Do While (i * DevicePara(ParaNames.Frequency).VStep + DevicePara(ParaNames.Frequency).Min) <= DevicePara(ParaNames.Frequency).Max
                            .Items.Add((i * DevicePara(ParaNames.Frequency).VStep + DevicePara(ParaNames.Frequency).Min) / DevicePara(ParaNames.Frequency).Convert & " " & DevicePara(ParaNames.Frequency).Unit)
                            i += 1
                        Loop
                    End With

                    With Frm.CboRsp2
                        .Items.Clear()
                        i = 0
                        Do While (i * DevicePara(ParaNames.InspirationPerCent).VStep + DevicePara(ParaNames.InspirationPerCent).Min) <= DevicePara(ParaNames.InspirationPerCent).Max
                            .Items.Add((i * DevicePara(ParaNames.InspirationPerCent).VStep + DevicePara(ParaNames.InspirationPerCent).Min) / DevicePara(ParaNames.InspirationPerCent).Convert & " " & DevicePara(ParaNames.InspirationPerCent).Unit)
                            i += 1
                        Loop
                    End With

                    With Frm.CboRsp3
                        .Items.Clear()
                        i = 0
                        Do While (i * DevicePara(ParaNames.DelayTime).VStep + DevicePara(ParaNames.DelayTime).Min) <= DevicePara(ParaNames.DelayTime).Max
                            .Items.Add((i * DevicePara(ParaNames.DelayTime).VStep + DevicePara(ParaNames.DelayTime).Min) / DevicePara(ParaNames.DelayTime).Convert & " " & DevicePara(ParaNames.DelayTime).Unit)
                            i += 1
                        Loop
                    End With
                End If


                Frm.CboMode.ForeColor = Color.Black
                ' The mode index is the value minus 3, as in DesignView. Unlike DesignView, there
                ' is no special case for a value of 0 here.
                Frm.CboMode.SelectedIndex = DevicePara(ParaNames.Mode).Value - 3

                With Frm.CboLanguage
                    .ForeColor = Color.Black
                    ' The language value is used directly as the index. The Items.Count guard
                    ' skips the selection when the list is empty.
                    If .Items.Count > 0 Then .SelectedIndex = DevicePara(ParaNames.Language).Value
                End With

                With Frm.CboMenuType
                    .ForeColor = Color.Black
                    ' The mapping is inverted: MenuType 1 selects index 0 (DeviceLng(35)), and 0
                    ' selects index 1 (DeviceLng(34)).
                    If .Items.Count > 0 Then .SelectedIndex = 1 - DevicePara(ParaNames.MenuType).Value
                End With

                With Frm.LblAutomaticValue
                    ' The label shows DeviceLng(18) for AutoState 1 and DeviceLng(19) otherwise.
                    ' The button below shows the opposite text of the label.
                    If DevicePara(ParaNames.AutoState).Value = 1 Then
                        .Text = PRFrmMain.DeviceLng(18)
                    Else
                        .Text = PRFrmMain.DeviceLng(19)
                    End If
                    .ForeColor = Color.Black
                End With
                With Frm.BtnAutomatic
                    If DevicePara(ParaNames.AutoState).Value = 1 Then
                        .Text = PRFrmMain.DeviceLng(19)
                    Else
                        .Text = PRFrmMain.DeviceLng(18)
                    End If
                    ' The automatic button is enabled only when the mode equals BIPAPS, and
                    ' disabled in the other two modes.
                    If DevicePara(ParaNames.Mode).Value = devicedef.DeviceMode.BIPAPS.Value Then .Enabled = True Else .Enabled = False
                End With

                With Frm.TxtPINCode
                    .Text = DevicePara(ParaNames.PinCode).Value
                    .ForeColor = Color.Black
                End With

                With Frm.CboThreshold
                    .ForeColor = Color.Black
                    ' The LCD value is the index directly: 0 → "50 %", 1 → "100 %".
                    .SelectedIndex = DevicePara(ParaNames.LCD).Value
                End With

                With Frm.CboDelay
                    .ForeColor = Color.Black
                    ' The mapping is inverted: MenuScroll 1 selects DeviceLng(18), and 0 selects
                    ' DeviceLng(19).
                    .SelectedIndex = 1 - DevicePara(ParaNames.MenuScroll).Value
                End With

                With Frm.CboAccuracy
                    .ForeColor = Color.Black
                    ' The mapping is inverted: DisplayAccuracy 1 selects "0.1 hPa", and 0 selects
                    ' "0.5 hPa".
                    .SelectedIndex = 1 - DevicePara(ParaNames.DisplayAccuracy).Value
                End With

                With Frm.CboHeating
                    .ForeColor = Color.Black
                    .SelectedIndex = DevicePara(ParaNames.HeatingDisplay).Value
                End With

                ' The two intro text boxes are written between the calls that set them to idle
                ' with True and then False.
                Frm.setIntroTextBoxesToIdle(True)
                ' The intro text is split into two 16-character lines, each with trailing spaces
                ' trimmed. A 20-character text puts characters 1–16 in TxtIntro1 and 17–20 in
                ' TxtIntro2. Characters after position 32 are not shown.
                If Len(DevicePara(ParaNames.IntroText).Value) > 16 Then
                    Dim intro As String
                    intro = Left(DevicePara(ParaNames.IntroText).Value, 16)
                    intro = intro.TrimEnd(" ")
                    Frm.TxtIntro1.Text = intro
                    intro = Mid(DevicePara(ParaNames.IntroText).Value, 17, 16)
                    intro = intro.TrimEnd(" ")
                    Frm.TxtIntro2.Text = intro
                Else
                    If Len(DevicePara(ParaNames.IntroText).Value) <= 16 Then
                        Dim intro As String
                        intro = Left(DevicePara(ParaNames.IntroText).Value, 16)
                        intro = intro.TrimEnd(" ")
                        Frm.TxtIntro1.Text = intro
                        Frm.TxtIntro2.Text = ""
                    Else
                        Frm.TxtIntro1.Text = ""
                        Frm.TxtIntro2.Text = ""
                    End If
                End If
                Frm.TxtIntro1.ForeColor = Color.Black
                Frm.TxtIntro2.ForeColor = Color.Black
                Frm.setIntroTextBoxesToIdle(False)

                Frm.CboIntroText.ForeColor = Color.Black
                ' Index 18 is the last entry, the DeviceLng(32) item appended after the eighteen
                ' "Intro" entries.
                Frm.CboIntroText.SelectedIndex = 18


                With Frm.CboSTime
                    .ForeColor = Color.Black
                    ' This inverts the list-building loop. For example, Value 50, Min 40 and VStep
                    ' 5 give index 2, the third entry. The quotient is converted to the integer
                    ' index, so a value off the VStep grid lands on a neighbouring entry.
                    .SelectedIndex = (DevicePara(ParaNames.SoftStartTime).Value - DevicePara(ParaNames.SoftStartTime).Min) / DevicePara(ParaNames.SoftStartTime).VStep
                End With

                With Frm.CboMaskTest
                    .ForeColor = Color.Black
                    .SelectedIndex = (DevicePara(ParaNames.MaskTestTime).Value - DevicePara(ParaNames.MaskTestTime).Min) / DevicePara(ParaNames.MaskTestTime).VStep
                End With

                With Frm.CboMaskAlertOnOff
                    ' MaskAlarmState is mapped the same way, using its own Min and VStep, onto the
                    ' two-entry on/off list.
                    .SelectedIndex = (DevicePara(ParaNames.MaskAlarmState).Value - DevicePara(ParaNames.MaskAlarmState).Min) / DevicePara(ParaNames.MaskAlarmState).VStep
                    .ForeColor = Color.Black
                End With

                With Frm.CboAlarmDelay
                    .ForeColor = Color.Black
                    .SelectedIndex = (DevicePara(ParaNames.MaskAlarmTime).Value - DevicePara(ParaNames.MaskAlarmTime).Min) / DevicePara(ParaNames.MaskAlarmTime).VStep
                End With

                With Frm.CboPressDiff
                    .ForeColor = Color.Black
                    ' Same mapping as the other lists. The entry it selects carries the "+/- "
                    ' prefix built above.
                    .SelectedIndex = (DevicePara(ParaNames.MaskAlarmPress).Value - DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).VStep
                End With

                With Frm.CboPress1
                    .ForeColor = Color.Black
                    .SelectedIndex = (DevicePara(ParaNames.PressureInsp).Value - DevicePara(ParaNames.PressureInsp).Min) / DevicePara(ParaNames.PressureInsp).VStep
                End With

                With Frm.CboPress2
                    .ForeColor = Color.Black
                    .SelectedIndex = (DevicePara(ParaNames.PressureExsp).Value - DevicePara(ParaNames.PressureExsp).Min) / DevicePara(ParaNames.PressureExsp).VStep
                End With


                With Frm.CboPress3
                    .ForeColor = Color.Black
                    .SelectedIndex = (DevicePara(ParaNames.SlopeInsp).Value - DevicePara(ParaNames.SlopeInsp).Min) / DevicePara(ParaNames.SlopeInsp).VStep
                End With

                With Frm.CboPress4
                    .ForeColor = Color.Black
                    .SelectedIndex = (DevicePara(ParaNames.SlopeExsp).Value - DevicePara(ParaNames.SlopeExsp).Min) / DevicePara(ParaNames.SlopeExsp).VStep
                End With

                With Frm.CboPress5
                    .ForeColor = Color.Black
                    ' The trigger index uses the same (Value − Min) / VStep mapping against the
                    ' list built from the Trigger parameter.
                    .SelectedIndex = (DevicePara(ParaNames.Trigger).Value - DevicePara(ParaNames.Trigger).Min) / DevicePara(ParaNames.Trigger).VStep
                End With

                With Frm.CboRsp1
                    .ForeColor = Color.Black
                    ' The respiration selections are set in every mode, even though the popup
                    ' hides these rows outside the timed modes.
                    .SelectedIndex = (DevicePara(ParaNames.Frequency).Value - DevicePara(ParaNames.Frequency).Min) / DevicePara(ParaNames.Frequency).VStep
                End With

                With Frm.CboRsp2
                    .ForeColor = Color.Black
                    .SelectedIndex = (DevicePara(ParaNames.InspirationPerCent).Value - DevicePara(ParaNames.InspirationPerCent).Min) / DevicePara(ParaNames.InspirationPerCent).VStep
                End With
                With Frm.CboRsp3
                    .ForeColor = Color.Black
                    .SelectedIndex = (DevicePara(ParaNames.DelayTime).Value - DevicePara(ParaNames.DelayTime).Min) / DevicePara(ParaNames.DelayTime).VStep
                End With
                With Frm.LblRsp4Value
                    Dim breath As Single
                    ' breath is the seconds per breath: 60 divided by the converted frequency. For
                    ' example, frequency 15 with Convert 1 gives 4 s.
                    breath = 60 / (DevicePara(ParaNames.Frequency).Value / DevicePara(ParaNames.Frequency).Convert)
                    ' Shows the inspiration-to-expiration ratio. With p = InspirationPerCent /
                    ' Convert / 100, the text is "1:" followed by (breath·(1−p)) / (breath·p).
                    ' breath cancels, leaving (1−p)/p. For example, 33 % gives 0.67 / 0.33 ≈ 2.03,
                    ' shown as "1:2.0".
                    .Text = "1:" & Format(((breath * (1 - (0.01 * DevicePara(ParaNames.InspirationPerCent).Value / DevicePara(ParaNames.InspirationPerCent).Convert))) / ((breath * 0.01) * DevicePara(ParaNames.InspirationPerCent).Value / DevicePara(ParaNames.InspirationPerCent).Convert)), "0.0")
                    .ForeColor = Color.Black
                End With
            End With
        Catch ex As Exception
            ' An exception stops the remaining assignments, so controls after the failing one keep
            ' their previous state.
            log.Error("error in write values of view in Class BilevelST", ex)
        End Try
    End Function

    ''' <summary>
    ''' Fills the patient form: the base class first, then the two pressure labels.
    ''' </summary>
    Public Overrides Function WriteValuesOfView(ByVal Frm As FrmPatient)
        ' The base call sits outside the Try block, so its exceptions reach the caller instead of
        ' being caught here.
        MyBase.WriteValuesOfView(Frm)
        Try
            ' The start-pressure label shows the inspiratory pressure, and the minimum-pressure
            ' label the expiratory pressure. Both are divided by Convert and shown without a fixed
            ' number format.
            Frm.LblStartPressureValue.Text = DevicePara(ParaNames.PressureInsp).Value / DevicePara(ParaNames.PressureInsp).Convert & " " & DevicePara(ParaNames.PressureInsp).Unit
            Frm.LblMinPressureValue.Text = DevicePara(ParaNames.PressureExsp).Value / DevicePara(ParaNames.PressureExsp).Convert & " " & DevicePara(ParaNames.PressureExsp).Unit
        Catch ex As Exception
            ' Errors are shown only when Debugvar is set. Otherwise they are dropped silently.
            If Debugvar Then ErrorMessage("WriteValuesOfView(FrmPatient), " & ex.ToString, "AutoTREND")
        End Try
    End Function
End Class
