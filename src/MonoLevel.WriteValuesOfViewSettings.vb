' Fills the settings form for this device family from its parameter table, and sends the current
' clock and the automatic on/off state to the device. WriteValuesOfView builds the combo box lists
' only while the form is not yet initialized. Many of those lists are stepped ranges built from
' each parameter's Min, Max, VStep, Convert and Unit. It then selects entries by mapping each
' stored Value back to a list index, so each list's order and its selection formula must stay in
' step. Some rows appear only for certain PrSWVersion ranges or for the current device ID and
' protocol. WriteDateTimeNow queues date and time values through prDeviceHandle.
' sendAutomaticONOFF queues AutoState and BlowerState, writes ParaSend to the port, and marks
' AutoState as saved only when the write returns zero.
#Region " Imports "


Imports ObdeRa.FormatLibrary.BitLibrary

#End Region

Partial Public Class MonoLevel
    Inherits Device

#Region " Private Fields "

#End Region

#Region " Public Methods "

    ''' <summary>
    ''' this Sub writes data an the actual values of the device.
    ''' </summary>
    Public Overloads Overrides Function WriteValuesOfView(ByVal Frm As FrmSettings)

        ' Any exception in the fill or selection is caught below and reported only when Debugvar
        ' is set, so a failure can leave the form partly filled.
        Try
            Dim i As Integer

            ' Holds each intro display line in turn before it is trimmed and written into its text
            ' box.
            Dim GraphicStr As String

            ' The boxes, the popup's rows (mode, pressure) and Send/Reset are shown as for the
            ' families without an own view; soft start pressure and PIN switch, which this family
            ' neither fills nor sends, are hidden.
            showSettingsBoxes(Frm)
            Frm.PnlSPress.Visible = False
            Frm.PnlPINActive.Visible = False

            ' Lists are built only on the first call for a form. Later calls only reselect
            ' entries, so every list indexed further down must be created in this block.
            If Not Frm.IsInitialized Then

                With Frm.CboMode
                    .Items.Clear()
                    .Items.Add("Monolevel")
                End With

                ' The language list exists only for software versions from 4 up to below 4.7. The
                ' selection further down is guarded by the same range.
                If (PrSWVersion < 4.7F) And (PrSWVersion >= 4) Then
                    With Frm.CboLanguage
                        .Items.Clear()
                        ' lng taken from langeugeCombobox in devicelanguage.lng from mainform of obdera
                        .Items.Add(PRFrmMain.LngLng(0)) ' German
                        .Items.Add(PRFrmMain.LngLng(1)) ' English
                    End With
                End If

                If Not devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then
                    ' For the VIVA device on the CI protocol the language list is rebuilt whatever
                    ' the version. Its selection below uses the same test.
                    If ((devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.VIVA.ID) And (devicelog.DeviceModel.getInstance().CurrentDevice.IsCIProtocoll)) Then

                        With Frm.CboLanguage 'In the Rainbow only complete change over is possible
                            .Items.Clear()
                            ' lng taken from langeugeCombobox in devicelanguage.lng from mainform of obdera
                            .Items.Add(PRFrmMain.LngLng(0)) ' German
                            .Items.Add(PRFrmMain.LngLng(1)) ' English
                        End With

                    End If
                End If

                ' Index 0 is advanced and index 1 is basic. The selection uses 1 minus MenuType,
                ' so MenuType 1 selects advanced and 0 selects basic.
                With Frm.CboMenuType
                    .Items.Clear()
                    .Items.Add(PRFrmMain.DeviceLng(35)) ' advanced
                    .Items.Add(PRFrmMain.DeviceLng(34)) ' basic
                End With

                With Frm.CboThreshold ' LCD Backlight
                    .Items.Clear()
                    .Items.Add("50 %")
                    .Items.Add("100 %")
                End With

                ' The selection uses 1 minus MenuScroll, so value 1 picks index 0, the
                ' DeviceLng(18) entry, and value 0 picks the DeviceLng(19) entry.
                With Frm.CboDelay ' Menu Scroll
                    .Items.Clear()
                    .Items.Add(PRFrmMain.DeviceLng(18)) ' AUS OFF
                    .Items.Add(PRFrmMain.DeviceLng(19)) ' EIN ON
                End With

                ' The selection uses 1 minus DisplayAccuracy, so value 1 shows 0.1 hPa and value 0
                ' shows 0.5 hPa.
                With Frm.CboAccuracy ' Display Accuracy
                    .Items.Clear()
                    .Items.Add(Format(0.1, "0.0") & " hPa")
                    .Items.Add(Format(0.5, "0.0") & " hPa")
                End With

                ' The heating list is built only for versions from 4 up to below 4.5, matching the
                ' guard on its selection.
                If (PrSWVersion >= 4) And (PrSWVersion < 4.5) Then
                    With Frm.CboHeating
                        .Items.Clear()
                        .Items.Add(PRFrmMain.DeviceLng(51)) ' AUS OFF
                        .Items.Add(PRFrmMain.DeviceLng(52)) ' EIN ON
                    End With
                End If

                With Frm.CboIntroText
                    .Items.Clear()
                    ' Intro1 to Intro18 fill indices 0 to 17, and the free entry lands at index
                    ' 18, which the selection further down always picks.
                    For i = 1 To 18
                        .Items.Add("Intro" & CStr(i))
                    Next i
                    .Items.Add(PRFrmMain.DeviceLng(32)) ' Free (frei)
                End With

                With Frm.CboSTime
                    .Items.Clear()
                    i = 0
                    ' Item i shows (i·VStep + Min)/Convert followed by the unit, up to and
                    ' including Max. For example, Min 0, VStep 5, Max 20 and Convert 1 give 0, 5,
                    ' 10, 15 and 20, which is five items.
                    Do While i * DevicePara(ParaNames.SoftStartTime).VStep + DevicePara(ParaNames.SoftStartTime).Min <= DevicePara(ParaNames.SoftStartTime).Max
                        .Items.Add((i * DevicePara(ParaNames.SoftStartTime).VStep + DevicePara(ParaNames.SoftStartTime).Min) / DevicePara(ParaNames.SoftStartTime).Convert & " " & DevicePara(ParaNames.SoftStartTime).Unit)
                        i = i + 1
                    Loop
                End With

                With Frm.CboMaskTest
                    .Items.Clear()
                    i = 0
                    Do While i * DevicePara(ParaNames.MaskTestTime).VStep + DevicePara(ParaNames.MaskTestTime).Min <= DevicePara(ParaNames.MaskTestTime).Max
                        .Items.Add((i * DevicePara(ParaNames.MaskTestTime).VStep + DevicePara(ParaNames.MaskTestTime).Min) / DevicePara(ParaNames.MaskTestTime).Convert & " " & DevicePara(ParaNames.MaskTestTime).Unit)
                        i = i + 1
                    Loop
                End With

                With Frm.CboMaskAlertOnOff
                    .Items.Clear()
                    .Items.Add(PRFrmMain.DeviceLng(19)) ' EIN ON
                    .Items.Add(PRFrmMain.DeviceLng(18)) ' AUS OFF
                End With

                With Frm.CboAlarmDelay
                    .Items.Clear()
                    i = 0
                    Do While i * DevicePara(ParaNames.MaskAlarmTime).VStep + DevicePara(ParaNames.MaskAlarmTime).Min <= DevicePara(ParaNames.MaskAlarmTime).Max
                        .Items.Add((i * DevicePara(ParaNames.MaskAlarmTime).VStep + DevicePara(ParaNames.MaskAlarmTime).Min) / DevicePara(ParaNames.MaskAlarmTime).Convert & " " & DevicePara(ParaNames.MaskAlarmTime).Unit)
                        i = i + 1
                    Loop
                End With

                With Frm.CboPressDiff
                    .Items.Clear()
                    i = 0
                    Do While i * DevicePara(ParaNames.MaskAlarmPress).VStep + DevicePara(ParaNames.MaskAlarmPress).Min <= DevicePara(ParaNames.MaskAlarmPress).Max
                        ' Same stepped list, shown with one decimal and a +/- prefix. For example,
                        ' a raw 5 with Convert 10 shows as "+/- 0.5" followed by the unit.
                        .Items.Add("+/- " & Format(((i * DevicePara(ParaNames.MaskAlarmPress).VStep + DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).Convert), "0.0") & " " & DevicePara(ParaNames.MaskAlarmPress).Unit)
                        i = i + 1
                    Loop
                End With

                With Frm.CboPress1 ' PressureInsp
                    .Items.Clear()
                    i = 0
                    Do While i * DevicePara(ParaNames.PressureInsp).VStep + DevicePara(ParaNames.PressureInsp).Min <= DevicePara(ParaNames.PressureInsp).Max
                        ' Inspiratory pressure uses the same stepped list with one decimal and no
                        ' prefix.
                        .Items.Add(Format(((i * DevicePara(ParaNames.PressureInsp).VStep + DevicePara(ParaNames.PressureInsp).Min) / DevicePara(ParaNames.PressureInsp).Convert), "0.0") & " " & DevicePara(ParaNames.PressureInsp).Unit)
                        i = i + 1
                    Loop
                End With

            End If

            ' Mode is used directly as an index, and the list has only the Monolevel entry, so
            ' only a Mode of 0 maps onto it.
            With Frm.CboMode
                .ForeColor = Color.Black
                .SelectedIndex = CInt(DevicePara(ParaNames.Mode).Value)
            End With

            If (PrSWVersion < 4.7F) And (PrSWVersion >= 4) Then
                With Frm.CboLanguage
                    .ForeColor = Color.Black
                    .SelectedIndex = CInt(DevicePara(ParaNames.Language).Value)
                End With
            End If

            If Not devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then
                If ((devicelog.DeviceModel.getInstance().CurrentDevice.ID = devicedef.AcceptedDevices.VIVA.ID) And (devicelog.DeviceModel.getInstance().CurrentDevice.IsCIProtocoll)) Then
                    With Frm.CboLanguage 'In the Rainbow only complete change over is possible
                        .ForeColor = Color.Black
                        .SelectedIndex = CInt(DevicePara(ParaNames.Language).Value)
                    End With
                End If
            End If

            ' When menu type changes are blocked, the box keeps whatever selection and colour it
            ' already had.
            If Not CBool(DevicePara(ParaNames.MenuTypeChangeBlocked).Value) Then
                With Frm.CboMenuType
                    .ForeColor = Color.Black
                    .SelectedIndex = CInt(1 - DevicePara(ParaNames.MenuType).Value)
                End With
            End If

            With Frm.LblAutomaticValue
                If (DevicePara(ParaNames.AutoState).Value = 1) Then
                    .Text = PRFrmMain.DeviceLng(18) ' down because Automatic=1 means that automatic is OFF
                Else
                    .Text = PRFrmMain.DeviceLng(19) ' down because Automatic=0 means that automatic is ON
                End If
                .ForeColor = Color.Black
            End With

            ' The button text is always the opposite of the label text set just above.
            With Frm.BtnAutomatic
                If (DevicePara(ParaNames.AutoState).Value = 1) Then
                    .Text = PRFrmMain.DeviceLng(19) ' up because Automatic=1 means that automatic is OFF
                Else
                    .Text = PRFrmMain.DeviceLng(18) ' up because Automatic=0 means that automatic is ON
                End If
            End With

            With Frm.TxtPINCode
                .Text = CStr(DevicePara(ParaNames.PinCode).Value)
                .ForeColor = Color.Black
            End With

            With Frm.CboThreshold
                .ForeColor = Color.Black
                .SelectedIndex = CInt(DevicePara(ParaNames.LCD).Value)
            End With

            With Frm.CboDelay
                .ForeColor = Color.Black
                .SelectedIndex = CInt(1 - DevicePara(ParaNames.MenuScroll).Value)
            End With

            With Frm.CboAccuracy
                .ForeColor = Color.Black
                .SelectedIndex = CInt(1 - DevicePara(ParaNames.DisplayAccuracy).Value)
            End With

            If (PrSWVersion >= 4) And (PrSWVersion < 4.5) Then
                With Frm.CboHeating
                    .ForeColor = Color.Black
                    .SelectedIndex = CInt(DevicePara(ParaNames.HeatingDisplay).Value)
                End With
            End If

            ' The two intro text boxes are written only between the True and False calls of
            ' setIntroTextBoxesToIdle.
            Frm.setIntroTextBoxesToIdle(True)
            ' Characters 1 to 16 go to line one and characters 17 to 32 to line two, each with
            ' trailing spaces trimmed, and anything past 32 is not shown. For example, a
            ' 20-character text gives 16 characters on line one and the last 4 on line two.
            If Len(DevicePara(ParaNames.IntroText).Value) > 16 Then
                'Intro wird unter 2 Zeilen geschrieben
                GraphicStr = Left(CStr(DevicePara(ParaNames.IntroText).Value), 16)
                GraphicStr = GraphicStr.TrimEnd(" "c)
                Frm.TxtIntro1.Text = GraphicStr
                GraphicStr = Mid(CStr(DevicePara(ParaNames.IntroText).Value), 17, 16)
                GraphicStr = GraphicStr.TrimEnd(" "c)
                Frm.TxtIntro2.Text = GraphicStr
            ElseIf Len(DevicePara(ParaNames.IntroText).Value) <= 16 Then
                'Intro wird in eine lange Zeile geschrieben
                GraphicStr = Left(CStr(DevicePara(ParaNames.IntroText).Value), 16)
                GraphicStr = GraphicStr.TrimEnd(" "c)
                Frm.TxtIntro1.Text = GraphicStr
                Frm.TxtIntro2.Text = ""
            Else
                Frm.TxtIntro1.Text = ""
                Frm.TxtIntro2.Text = ""
            End If

            Frm.TxtIntro1.ForeColor = Color.Black
            Frm.TxtIntro2.ForeColor = Color.Black
            Frm.setIntroTextBoxesToIdle(False)


            Frm.CboIntroText.ForeColor = Color.Black
            ' Index 18 is the free entry, since the actual intro text is shown in the two boxes
            ' rather than as a preset.
            Frm.CboIntroText.SelectedIndex = 18

            With Frm.CboSTime
                .ForeColor = Color.Black
                ' This is the inverse of the list formula. For example, Value 15, Min 0 and VStep
                ' 5 give index 3, the "15" item. An index outside the list throws, and the outer
                ' Catch then skips all remaining selections.
                .SelectedIndex = CInt((DevicePara(ParaNames.SoftStartTime).Value - DevicePara(ParaNames.SoftStartTime).Min) / DevicePara(ParaNames.SoftStartTime).VStep)
            End With

            With Frm.CboMaskTest
                .ForeColor = Color.Black
                .SelectedIndex = CInt((DevicePara(ParaNames.MaskTestTime).Value - DevicePara(ParaNames.MaskTestTime).Min) / DevicePara(ParaNames.MaskTestTime).VStep)
            End With

            'DevicePara(ParaNames.MaskAlarmState).Value kann die Werte 0, 1 und 2 annehmen!
            'CboMaskAlertOnOff kann nur 0 oder 1 annehmen
            Frm.CboMaskAlertOnOff.SelectedIndex = CInt((DevicePara(ParaNames.MaskAlarmState).Value - DevicePara(ParaNames.MaskAlarmState).Min) / DevicePara(ParaNames.MaskAlarmState).VStep)
            ' Index 0 is the ON entry and index 1 the OFF entry, so the computed index picks ON or
            ' OFF in that order.
            Frm.CboMaskAlertOnOff.ForeColor = Color.Black

            With Frm.CboAlarmDelay
                .ForeColor = Color.Black
                .SelectedIndex = CInt((DevicePara(ParaNames.MaskAlarmTime).Value - DevicePara(ParaNames.MaskAlarmTime).Min) / DevicePara(ParaNames.MaskAlarmTime).VStep)
            End With

            With Frm.CboPressDiff
                .ForeColor = Color.Black
                .SelectedIndex = CInt((DevicePara(ParaNames.MaskAlarmPress).Value - DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).VStep)
            End With

            With Frm.CboPress1
                .ForeColor = Color.Black
                .SelectedIndex = CInt((DevicePara(ParaNames.PressureInsp).Value - DevicePara(ParaNames.PressureInsp).Min) / DevicePara(ParaNames.PressureInsp).VStep)
            End With


        Catch ex As Exception
            ' The error is shown only in debug mode. Otherwise the method ends silently with the
            ' form as far as it got.
            If (Debugvar) Then
                ErrorMessage("WriteValuesOfView(FrmSettings), " & ex.ToString, "MonoLevel")
            End If
        End Try
    End Function

    ''' <summary>
    ''' Write Day, Month, Year, WeekDay, Minute, Hour to Device
    ''' </summary>
    Public Overridable Function WriteDateTimeNow()
        ' Date einschreiben
        Dim dtNow As Date = Now
        ' Every field comes from the single dtNow snapshot, so the date and time cannot straddle a
        ' midnight or minute rollover between reads. Year is stored as two digits and the weekday
        ' as 0 for Sunday through 6 for Saturday. The values are only handed to SaveParaChanges,
        ' and nothing in this method writes to the port.
        prDeviceHandle.SaveParaChanges(ParaNames.DateDay, CLng(DateAndTime.Day(dtNow)))
        prDeviceHandle.SaveParaChanges(ParaNames.DateMonth, CLng(Month(dtNow)))
        ' Mod 100 keeps the last two digits, so a year ending in 07 is stored as 7.
        prDeviceHandle.SaveParaChanges(ParaNames.DateYear, CLng(Year(dtNow) Mod 100))

        ' Wochentag einschreiben
        ' Return value of function Weekday is between 1 and 7 depending on  
        ' the value of vfdfWeekStarts, 1 being the first day of the week.  
        ' Vb: the week starts with Sunday if vfdfWeekStarts is omitted.
        prDeviceHandle.SaveParaChanges(ParaNames.WeekDay, CLng(Weekday(dtNow) - 1))

        ' Zeit einschreiben
        prDeviceHandle.SaveParaChanges(ParaNames.TimeMinute, CLng(Minute(dtNow)))
        prDeviceHandle.SaveParaChanges(ParaNames.TimeHour, CLng(Hour(dtNow)))
    End Function

    ''' <summary>
    ''' sends command for switching on / off automatic mode.
    ''' </summary>
    ''' <returns>true if command successfully send</returns>
    Public Function sendAutomaticONOFF(ByVal activateAutomatic As Boolean) As Boolean

        ' Any exception is logged, and the function then returns its default False because it
        ' never reaches a Return.
        Try

            If activateAutomatic Then
                ' AutoState is queued through saveParaChanges. BlowerState is set directly to the
                ' same on/off value and flagged Changed so it goes out with it.
                saveParaChanges(ParaNames.AutoState, System.Convert.ToInt64(1))
                'added 20090306 nur bei acapella(Szenarienerweiterung)
                DevicePara(ParaNames.BlowerState).Value = 1
                DevicePara(ParaNames.BlowerState).Changed = ParaChangedState.Changed
            Else
                saveParaChanges(ParaNames.AutoState, System.Convert.ToInt64(0))
                'added 20090306 nur bei acapella(Szenarienerweiterung)
                DevicePara(ParaNames.BlowerState).Value = 0
                DevicePara(ParaNames.BlowerState).Changed = ParaChangedState.Changed
            End If
            ' ParaSend is prepared by these two calls and then passed to WriteData, so the
            ' parameter values above must be set before them.
            IniParaSend(79)
            WriteParaSend()
            ' A return code of zero means success. Any other code is shown to the user together
            ' with the code.
            Dim Error_code As Integer = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(65, ParaSend) 'SwitchONOFF
            ' On failure the method returns False before the block below runs, so AutoState is
            ' never marked as saved.
            If Error_code <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & Error_code & vbCr + vbLf & PRFrmMain.IniLng(5) & vbCr + vbLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                Return False
            End If

            'added 20090306 device geht automatisch auf full circle!
            If activateAutomatic Then
                ' Only after a successful write are Value and Saved set to the requested state and
                ' Changed cleared, so the parameter counts as matching the device.
                DevicePara(ParaNames.AutoState).Value = 1
                DevicePara(ParaNames.AutoState).Saved = 1
            Else
                DevicePara(ParaNames.AutoState).Value = 0
                DevicePara(ParaNames.AutoState).Saved = 0
            End If
            DevicePara(ParaNames.AutoState).Changed = ParaChangedState.NotChanged
            Return True
        Catch ex As Exception
            ' The exception is only logged with no message box, and the caller receives False.
            log.Error("error in Method sendAutomaticONOFF", ex)
        End Try
    End Function

#End Region

End Class
