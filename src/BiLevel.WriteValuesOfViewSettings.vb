' Loads a BiLevel device's parameter values into the settings form. If the form is not yet
' initialized, it first builds each combo box's item list, many of them by stepping a parameter
' from Min to Max by VStep. Then, on every call, it selects the entry that matches each current
' DevicePara value and sets the text fields and colours. List position and selected index are
' linked by the same Min/VStep arithmetic, so building and presetting must stay in step. Some
' controls are filled or preset only for certain PrSWVersion ranges, and any error is passed to
' Deklarationen.ErrorMessage instead of being thrown.
#Region "Imports"

Imports ObdeRa.Deklarationen


#End Region

Partial Public Class BiLevel
    Inherits Device

#Region "Properties"

#End Region


#Region "Write Values of View to Device-Parameters"

    ''' <summary>
    ''' Writes the Values of the view to all Device-parameters of BiLevel
    ''' </summary>
    ''' <param name="Frm">The Frm View</param>
    Public Overloads Overrides Function WriteValuesOfView(ByVal Frm As FrmSettings) As Object
        Dim ValueStringFormat As New System.Drawing.StringFormat()
        '********************************************************
        '***                                                  ***
        '***       parameters shared with other devices       ***
        '***                                                  ***
        '********************************************************
        Try
            'initialization done before: checking readout or begin of new readout
            If Not Frm.IsInitialized Then
                'cboMode-box
                With Frm.CboMode
                    ' Each list is cleared before it is filled, so a repeated first-time pass does
                    ' not stack duplicate entries.
                    .Items.Clear()
                    .Items.Add("Bilevel S")
                End With

                'cboLanguage-box
                If PrSWVersion < 4.7F And PrSWVersion >= 4 Then
                    ' The language list exists only for software from 4.0 up to, but not
                    ' including, 4.7. The preset below uses the same range, so outside it the box
                    ' keeps whatever items and selection it already had.
                    With Frm.CboLanguage
                        .Items.Clear()
                        'Language from resource-file has to be used
                        .Items.Add(PRFrmMain.LngLng(0))
                        .Items.Add(PRFrmMain.LngLng(1))
                    End With
                End If
                'cboMenuType-box
                With Frm.CboMenuType
                    .Items.Clear()
                    ' Entries go in the order DeviceLng(35), DeviceLng(34). The preset later maps
                    ' MenuType 1 to index 0 and MenuType 0 to index 1.
                    .Items.Add(PRFrmMain.DeviceLng(35))
                    .Items.Add(PRFrmMain.DeviceLng(34))
                End With
                'cboThreshold-box
                With Frm.CboThreshold
                    .Items.Clear()
                    ' The index equals the LCD parameter value: 0 selects 50 % and 1 selects 100
                    ' %.
                    .Items.Add("50 %")
                    .Items.Add("100 %")
                End With
                'cboDelay-box
                With Frm.CboDelay
                    .Items.Clear()
                    ' Through the 1 - value mapping below, index 0 stands for MenuScroll 1 and
                    ' index 1 for MenuScroll 0.
                    .Items.Add(PRFrmMain.DeviceLng(18))
                    .Items.Add(PRFrmMain.DeviceLng(19))
                End With
                'cboAccuracy-box
                With Frm.CboAccuracy
                    .Items.Clear()
                    ' Format follows the current culture, so the decimal separator may be a comma.
                    ' Index 0 (0.1 hPa) is chosen when DisplayAccuracy is 1 and index 1 (0.5 hPa)
                    ' when it is 0.
                    .Items.Add(Format(0.1, "0.0") & " hPa")
                    .Items.Add(Format(0.5, "0.0") & " hPa")
                End With
                ' The heating choice exists only for software from 4.0 up to, but not including,
                ' 4.5, a narrower range than the language box.
                If PrSWVersion >= 4 And PrSWVersion < 4.5F Then
                    'cboHeating-box
                    With Frm.CboHeating
                        .Items.Clear()
                        .Items.Add(PRFrmMain.DeviceLng(51))
                        .Items.Add(PRFrmMain.DeviceLng(52))
                    End With
                End If
                'cboIntroText-box
                With Frm.CboIntroText
                    Dim i As Integer
                    .Items.Clear()
                    ' Fills indices 0 to 17 with Intro1 to Intro18, so the entry added after the
                    ' loop lands at index 18, the one the preset selects.
                    For i = 1 To 18
                        .Items.Add("Intro" & i)
                    Next i
                    .Items.Add(PRFrmMain.DeviceLng(32))
                End With
                'cboSTime-box
                With Frm.CboSTime
                    .Items.Clear()
                    Dim Cnt As Integer = 0
                    ' Builds one entry per allowed raw value: Min, Min+VStep and so on, up to and
                    ' including Max. Example with Min 0, VStep 5 and Max 20: the raw values 0, 5,
                    ' 10, 15 and 20 give five entries at indices 0 to 4. The loop needs a positive
                    ' VStep to pass Max and stop.
                    While ((Cnt * DevicePara(ParaNames.SoftStartTime).VStep) + DevicePara(ParaNames.SoftStartTime).Min) <= DevicePara(ParaNames.SoftStartTime).Max
                        ' The shown text is the raw value divided by Convert, followed by the
                        ' unit. For example, raw 40 with Convert 10 reads as 4 plus the unit. No
                        ' number format is applied to this list.
                        .Items.Add((((Cnt * DevicePara(ParaNames.SoftStartTime).VStep) + DevicePara(ParaNames.SoftStartTime).Min) / DevicePara(ParaNames.SoftStartTime).Convert) & " " & DevicePara(ParaNames.SoftStartTime).Unit)
                        Cnt += 1
                    End While
                End With
                'cboMaskTest-box
                With Frm.CboMaskTest
                    .Items.Clear()
                    Dim Cnt As Integer = 0
                    ' Uses the same Min-to-Max stepping as the soft start list, so list position n
                    ' always stands for the raw value Min + n*VStep.
                    While ((Cnt * DevicePara(ParaNames.MaskTestTime).VStep) + DevicePara(ParaNames.MaskTestTime).Min) <= DevicePara(ParaNames.MaskTestTime).Max
                        .Items.Add((((Cnt * DevicePara(ParaNames.MaskTestTime).VStep) + DevicePara(ParaNames.MaskTestTime).Min) / DevicePara(ParaNames.MaskTestTime).Convert) & " " & DevicePara(ParaNames.MaskTestTime).Unit)
                        Cnt += 1
                    End While
                End With
                'cboMaskAlertOnOff-box
                With Frm.CboMaskAlertOnOff
                    .Items.Clear()
                    ' The order is DeviceLng(19) then DeviceLng(18), the opposite of the delay
                    ' box. The selection later comes from MaskAlarmState through (Value -
                    ' Min)/VStep, not from a fixed mapping.
                    .Items.Add(PRFrmMain.DeviceLng(19))
                    .Items.Add(PRFrmMain.DeviceLng(18))
                End With
                'cboAlarmDelay-box
                With Frm.CboAlarmDelay
                    .Items.Clear()
                    Dim Cnt As Integer = 0
                    While ((Cnt * DevicePara(ParaNames.MaskAlarmTime).VStep) + DevicePara(ParaNames.MaskAlarmTime).Min) <= DevicePara(ParaNames.MaskAlarmTime).Max
                        .Items.Add((((Cnt * DevicePara(ParaNames.MaskAlarmTime).VStep) + DevicePara(ParaNames.MaskAlarmTime).Min) / DevicePara(ParaNames.MaskAlarmTime).Convert) & " " & DevicePara(ParaNames.MaskAlarmTime).Unit)
                        Cnt += 1
                    End While
                End With
                'cboPressDiff-box
                With Frm.CboPressDiff
                    .Items.Clear()
                    Dim Cnt As Integer = 0
                    While ((Cnt * DevicePara(ParaNames.MaskAlarmPress).VStep) + DevicePara(ParaNames.MaskAlarmPress).Min) <= DevicePara(ParaNames.MaskAlarmPress).Max
                        ' Entries are prefixed with +/- and forced to one decimal place; for
                        ' example, raw 15 with Convert 10 shows +/- 1.5 before the unit.
                        .Items.Add("+/- " & Format((((Cnt * DevicePara(ParaNames.MaskAlarmPress).VStep) + DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).Convert), "0.0") & " " & DevicePara(ParaNames.MaskAlarmPress).Unit)
                        Cnt += 1
                    End While
                End With
                'cboPress1-box
                With Frm.CboPress1
                    .Items.Clear()
                    Dim Cnt As Integer = 0
                    While ((Cnt * DevicePara(ParaNames.PressureInsp).VStep) + DevicePara(ParaNames.PressureInsp).Min) <= DevicePara(ParaNames.PressureInsp).Max
                        ' This pressure list and the three after it use the 0.0 format, so whole
                        ' values still show one decimal place.
                        .Items.Add(Format((((Cnt * DevicePara(ParaNames.PressureInsp).VStep) + DevicePara(ParaNames.PressureInsp).Min) / DevicePara(ParaNames.PressureInsp).Convert), "0.0") & " " & DevicePara(ParaNames.PressureInsp).Unit)
                        Cnt += 1
                    End While
                End With
                'cboPress2-box
                With Frm.CboPress2
                    .Items.Clear()
                    Dim Cnt As Integer = 0
                    While ((Cnt * DevicePara(ParaNames.PressureExsp).VStep) + DevicePara(ParaNames.PressureExsp).Min) <= DevicePara(ParaNames.PressureExsp).Max
                        .Items.Add(Format((((Cnt * DevicePara(ParaNames.PressureExsp).VStep) + DevicePara(ParaNames.PressureExsp).Min) / DevicePara(ParaNames.PressureExsp).Convert), "0.0") & " " & DevicePara(ParaNames.PressureExsp).Unit)
                        Cnt += 1
                    End While
                End With
                'cboPress3-box
                With Frm.CboPress3
                    .Items.Clear()
                    Dim Cnt As Integer = 0
                    While ((Cnt * DevicePara(ParaNames.SlopeInsp).VStep) + DevicePara(ParaNames.SlopeInsp).Min) <= DevicePara(ParaNames.SlopeInsp).Max
                        .Items.Add(Format((((Cnt * DevicePara(ParaNames.SlopeInsp).VStep) + DevicePara(ParaNames.SlopeInsp).Min) / DevicePara(ParaNames.SlopeInsp).Convert), "0.0") & " " & DevicePara(ParaNames.SlopeInsp).Unit)
                        Cnt += 1
                    End While
                End With
                'cboPress4-box
                With Frm.CboPress4
                    .Items.Clear()
                    Dim Cnt As Integer = 0
                    While ((Cnt * DevicePara(ParaNames.SlopeExsp).VStep) + DevicePara(ParaNames.SlopeExsp).Min) <= DevicePara(ParaNames.SlopeExsp).Max
                        .Items.Add(Format((((Cnt * DevicePara(ParaNames.SlopeExsp).VStep) + DevicePara(ParaNames.SlopeExsp).Min) / DevicePara(ParaNames.SlopeExsp).Convert), "0.0") & " " & DevicePara(ParaNames.SlopeExsp).Unit)
                        Cnt += 1
                    End While
                End With
                'cboPress5 box
                If PrSWVersion <= 4.9F And PrSWVersion >= 4.7F Then
                    With Frm.CboPress5
                        .Items.Clear()
                        Dim Cnt As Integer = 0
                        While ((Cnt * DevicePara(ParaNames.Trigger).VStep) + DevicePara(ParaNames.Trigger).Min) <= DevicePara(ParaNames.Trigger).Max
                            ' Unlike the pressure lists, no 0.0 format is applied, so the quotient
                            ' appears in its default string form.
                            .Items.Add(((Cnt * DevicePara(ParaNames.Trigger).VStep) + DevicePara(ParaNames.Trigger).Min) / DevicePara(ParaNames.Trigger).Convert & " " & DevicePara(ParaNames.Trigger).Unit)
                            Cnt += 1
                        End While
                    End With
                End If

            End If 'initialization done before

            'Preset controls 
            If PrSWVersion < 4.7F And PrSWVersion >= 4 Then
                'cboLanguage-box
                With Frm.CboLanguage
                    .ForeColor = Color.Black
                    ' The Language value is used directly as the index into the two resource-file
                    ' language names.
                    .SelectedIndex = DevicePara(ParaNames.Language).Value
                End With
            End If
            ' While menu type changes are blocked, the box keeps its previous selection and colour
            ' untouched.
            If Not DevicePara(ParaNames.MenuTypeChangeBlocked).Value Then
                'cboMenyType-box
                With Frm.CboMenuType
                    .ForeColor = Color.Black
                    ' 1 - value reverses the item order: MenuType 1 selects index 0
                    ' (DeviceLng(35)) and MenuType 0 selects index 1 (DeviceLng(34)).
                    .SelectedIndex = 1 - DevicePara(ParaNames.MenuType).Value
                End With
            End If
            'lblAutomaticValue-lable
            With Frm.LblAutomaticValue
                ' The label and the button always take opposite texts from the
                ' DeviceLng(18)/DeviceLng(19) pair. With AutoState 1 the label shows 18 and the
                ' button 19; with any other value it is the reverse.
                If DevicePara(ParaNames.AutoState).Value = 1 Then
                    .Text = PRFrmMain.DeviceLng(18)
                Else
                    .Text = PRFrmMain.DeviceLng(19)
                End If
                .ForeColor = Color.Black
            End With
            'btnAutomatic-button
            With Frm.BtnAutomatic
                If DevicePara(ParaNames.AutoState).Value = 1 Then
                    .Text = PRFrmMain.DeviceLng(19)
                Else
                    .Text = PRFrmMain.DeviceLng(18)
                End If
            End With
            'txtPINCode-box
            With Frm.TxtPINCode
                ' The PIN code value is placed into the text box as it is, through the implicit
                ' conversion to String.
                .Text = DevicePara(ParaNames.PinCode).Value
                .ForeColor = Color.Black
            End With
            'cboThreshold-box
            With Frm.CboThreshold
                .ForeColor = Color.Black
                .SelectedIndex = DevicePara(ParaNames.LCD).Value
            End With
            'cboDelay-box
            With Frm.CboDelay
                .ForeColor = Color.Black
                ' Same reversed mapping as the menu type: MenuScroll 1 gives index 0 and
                ' MenuScroll 0 gives index 1.
                .SelectedIndex = 1 - (DevicePara(ParaNames.MenuScroll).Value)
            End With
            'cboAccuracy-box
            With Frm.CboAccuracy
                .ForeColor = Color.Black
                .SelectedIndex = 1 - DevicePara(ParaNames.DisplayAccuracy).Value
            End With
            If PrSWVersion >= 4 And PrSWVersion < 4.5F Then
                With Frm.CboHeating
                    .ForeColor = Color.Black
                    .SelectedIndex = DevicePara(ParaNames.HeatingDisplay).Value
                End With
            End If
            'txtIntro1-box, txtIntro2-box, cboIntroText-box
            Frm.setIntroTextBoxesToIdle(True)
            ' The intro text is split into two display lines of up to 16 characters each:
            ' characters 1 to 16 go to TxtIntro1 and 17 to 32 to TxtIntro2, and anything past 32
            ' is not shown. Example: a 20-character text gives one line of 16 characters and one
            ' of 4.
            If Len(DevicePara(ParaNames.IntroText).Value) > 16 Then
                Dim strLeft As String = Left(DevicePara(ParaNames.IntroText).Value, 16)
                ' Trailing spaces are trimmed from each half so that space-padded text does not
                ' fill the boxes, while leading spaces are kept.
                strLeft = strLeft.TrimEnd(" "c)
                Frm.TxtIntro1.Text = strLeft

                Dim strRight As String = Mid(DevicePara(ParaNames.IntroText).Value, 17, 16)
                strRight = strRight.TrimEnd(" "c)
                Frm.TxtIntro2.Text = strRight
            ElseIf Len(DevicePara(ParaNames.IntroText).Value) <= 16 Then
                ' A text of 16 characters or fewer, including an empty one, fills only the first
                ' line and clears the second.
                Dim strLeft As String = Left(DevicePara(ParaNames.IntroText).Value, 16)
                strLeft = strLeft.TrimEnd(" "c)
                Frm.TxtIntro1.Text = strLeft
                Frm.TxtIntro2.Text = ""
            Else
                Frm.TxtIntro1.Text = ""
                Frm.TxtIntro2.Text = ""
            End If
            Frm.TxtIntro1.ForeColor = Color.Black
            Frm.TxtIntro2.ForeColor = Color.Black

            Frm.setIntroTextBoxesToIdle(False)
            Frm.CboIntroText.ForeColor = Color.Black
            ' Index 18 is the DeviceLng(32) entry appended after Intro1 to Intro18, so every call
            ' resets the combo to it rather than to a stored intro.
            Frm.CboIntroText.SelectedIndex = 18
            'cboSTime-box
            With Frm.CboSTime
                .ForeColor = Color.Black
                ' This inverts the list build: index = (Value - Min) / VStep. With Min 0, VStep 5
                ' and Value 15 the index is 3, the fourth entry. An off-step value is rounded by
                ' the implicit conversion to Integer. Because the lists are built only on the
                ' first pass, Min and VStep must not have changed since then for the index to
                ' match.
                .SelectedIndex = (DevicePara(ParaNames.SoftStartTime).Value - DevicePara(ParaNames.SoftStartTime).Min) / DevicePara(ParaNames.SoftStartTime).VStep
            End With
            'cboMaskTest-box
            With Frm.CboMaskTest
                .ForeColor = Color.Black
                .SelectedIndex = _
                    (DevicePara(ParaNames.MaskTestTime).Value - DevicePara(ParaNames.MaskTestTime).Min) / DevicePara(ParaNames.MaskTestTime).VStep
            End With
            'cboMaskAlertOnOff-box
            Frm.CboMaskAlertOnOff.SelectedIndex = _
                (DevicePara(ParaNames.MaskAlarmState).Value - DevicePara(ParaNames.MaskAlarmState).Min) / DevicePara(ParaNames.MaskAlarmState).VStep
            ' Here the colour is set after the selection, so if that assignment fails, this box
            ' keeps its previous colour.
            Frm.CboMaskAlertOnOff.ForeColor = Color.Black
            'cboAlarmDelay-box
            With Frm.CboAlarmDelay
                .ForeColor = Color.Black
                .SelectedIndex = _
                    (DevicePara(ParaNames.MaskAlarmTime).Value - DevicePara(ParaNames.MaskAlarmTime).Min) / DevicePara(ParaNames.MaskAlarmTime).VStep
            End With
            'cboPressDiff-box
            With Frm.CboPressDiff
                .ForeColor = Color.Black
                .SelectedIndex = _
                    (DevicePara(ParaNames.MaskAlarmPress).Value - DevicePara(ParaNames.MaskAlarmPress).Min) / DevicePara(ParaNames.MaskAlarmPress).VStep
            End With
            'cboPress1-box
            With Frm.CboPress1
                .ForeColor = Color.Black
                ' The pressure and slope presets use the same (Value - Min)/VStep index as the
                ' lists built above for each parameter. Example: Min 40, VStep 5 and Value 60 give
                ' index 4.
                .SelectedIndex = _
                    (DevicePara(ParaNames.PressureInsp).Value - DevicePara(ParaNames.PressureInsp).Min) / DevicePara(ParaNames.PressureInsp).VStep
            End With
            'cboPress2-box
            With Frm.CboPress2
                .ForeColor = Color.Black
                .SelectedIndex = _
                    (DevicePara(ParaNames.PressureExsp).Value - DevicePara(ParaNames.PressureExsp).Min) / DevicePara(ParaNames.PressureExsp).VStep
            End With
            'cboPress3-box
            With Frm.CboPress3
                .ForeColor = Color.Black
                .SelectedIndex = _
                    (DevicePara(ParaNames.SlopeInsp).Value - DevicePara(ParaNames.SlopeInsp).Min) / DevicePara(ParaNames.SlopeInsp).VStep
            End With
            'cboPress4-box
            With Frm.CboPress4
                .ForeColor = Color.Black
                .SelectedIndex = _
                    (DevicePara(ParaNames.SlopeExsp).Value - DevicePara(ParaNames.SlopeExsp).Min) / DevicePara(ParaNames.SlopeExsp).VStep
            End With
            'cboPress5 box
            If PrSWVersion <= 4.9F And PrSWVersion >= 4.7F Then
                With Frm.CboPress5
                    .ForeColor = Color.Black
                    ' The trigger selection is made only within the same 4.7 to 4.9 range that
                    ' built its list, so other versions leave CboPress5 untouched.
                    .SelectedIndex = _
                        (DevicePara(ParaNames.Trigger).Value - DevicePara(ParaNames.Trigger).Min) / DevicePara(ParaNames.Trigger).VStep
                End With
            End If

        Catch ex As Exception
            ' Any exception, including a bad SelectedIndex, is swallowed here and leaves every
            ' later control unset. It is always reported through ErrorMessage.
            Deklarationen.ErrorMessage("WriteValuesOfView(FrmSettings), " & ex.ToString, "BiLevel")
        End Try

    End Function

#End Region


End Class
