' Drives the device's final-check dialog and the commands that stop its turbine.
' DesignViewEndcheck sizes and places the controls of the shared end-check form relative to the
' main window. It then calls EndcheckUpdateDisplayData to fill the serial, sales version and intro
' fields from DevicePara, records the starting checkbox states in EndcheckOptions, and finally
' marks the form initialized. TurbineOFF, EndcheckSendParameters and sendStopBlowerToDevice each
' fill the ParaSend buffer and write it as block 16 through the shared port communication.
' PlausibilityPatientPara forces integer patient parameters into their range and step, and the
' SetChanged overloads record one parameter's changed flag and saved value.
Imports ObdeRa.common
Imports ObdeRa.gui
Imports ObdeRa.devicecom
Imports ObdeRa.devicegui
Imports ObdeRa.devicelog
Partial Public Class VetT2
    Inherits Device


    'Sendet ein erhaltenes Stopkommando an das Gerät
    Private Function sendStopBlowerToDevice() As Integer
        Try
            ' ParaSend is re-initialised from the device handle first, so only entries 10 and 15
            ' differ from its freshly prepared state when block 16 is written.
            prDeviceHandle.IniParaSend()
            ' Entry 10 is cleared only when the saved AutoState is 1. Entry 15 is the same entry
            ' that EndcheckSendParameters clears for turbine off.
            If prDeviceHandle.DevicePara(ParaNames.AutoState).Saved = 1 Then ParaSend(10) = 0
            ParaSend(15) = 0
            ' The write result is returned unchanged, so the caller sees the port layer's own
            ' status code.
            Return DeviceModel.getInstance.PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
        Catch exp As Exception
            ' The exception is logged and reported as a transfer error, so the caller does not
            ' write the time and date.
            log.Error("error, while sending command blower stop to device")
            Return RCI.ErrorCodes.APP_TRANSFER_ERROR
        End Try
    End Function

    'Changes the value of a parameter, that has been changed at the device
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As Integer, ByVal i As Integer)
        ' The flag selects the table: True writes into PatientPara, False into DevicePara, at the
        ' same index i. No bounds check is made here, so i must be valid for the chosen table.
        If pat Then
            PatientPara(i).Changed = Change
            PatientPara(i).Saved = Save
        Else
            DevicePara(i).Changed = Change
            DevicePara(i).Saved = Save
        End If
    End Function

    ''' <summary>
    ''' This overload does the same for a String saved value, and stores it into the same Saved
    ''' member as the Integer overload.
    ''' </summary>
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As String, ByVal i As Integer)
        If pat Then
            PatientPara(i).Changed = Change
            PatientPara(i).Saved = Save
        Else
            DevicePara(i).Changed = Change
            DevicePara(i).Saved = Save
        End If
    End Function

    ''' <summary>
    ''' This is the Long variant, with the same table selection and the same unchecked index i.
    ''' </summary>
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As Long, ByVal i As Integer)
        If pat Then
            PatientPara(i).Changed = Change
            PatientPara(i).Saved = Save
        Else
            DevicePara(i).Changed = Change
            DevicePara(i).Saved = Save
        End If
    End Function


    'Form zur Endkontrolle
    '*************************************************************************************
    'Name: DesignViewEndcheck
    '
    'Parameters: none
    '
    'Returnvalues: none
    '
    'Description: Form /controls for Endcheck
    '
    '*************************************************************************************
    Public Overridable Sub DesignViewEndcheck()

        Try
            ' The form instance is shared through Deklarationen. Later code mixes prForm and
            ' Deklarationen.prFrmEndcheck, and both refer to this one object.
            Dim prForm As FrmEndcheck = Deklarationen.prFrmEndcheck
            With prForm
                ' The dialog takes 70% of the main window's height and 80% of its width. It is
                ' centered using the main window's size only, not its position; for example, a
                ' main width of 1000 gives width 800 and Left 100.
                .Height = Deklarationen.PRFrmMain.Height * 0.7
                .Width = Deklarationen.PRFrmMain.Width * 0.8
                .Left = (Deklarationen.PRFrmMain.Width - .Width) / 2
                .Top = (Deklarationen.PRFrmMain.Height - .Height) / 2
            End With

            'Panel pnlBase
            Dim pnlBaseBorder As Integer = 0.1 * prForm.Height
            With prForm.PnlBase
                .BorderStyle = BorderStyle.FixedSingle
                .BackColor = Deklarationen.PRFrmMain.BackColor
                .Top = 0
                .Left = 0
                .Height = Deklarationen.prFrmEndcheck.Height
                .Width = Deklarationen.prFrmEndcheck.Width
            End With

            'Panel pnlHeadline
            With prForm.PnlHeadline
                .BorderStyle = BorderStyle.None
                .Top = 0.5 * pnlBaseBorder
                .Left = pnlBaseBorder
                .BackColor = Deklarationen.PRFrmMain.BackColor
            End With

            With prForm.LblHeadline
                .BackColor = Deklarationen.PRFrmMain.BackColor
                .ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                .Top = 0
                .Left = 0
                .AutoSize = True
                .Text = Deklarationen.PRFrmMain.ServiceLng(47)
            End With
            ' The headline panel is sized to the label after AutoSize and Text are set, because
            ' the label's size is only known once its text is in place.
            prForm.PnlHeadline.Width = prForm.LblHeadline.Width
            prForm.PnlHeadline.Height = prForm.LblHeadline.Height


            'Panel pnlItems
            Dim pnlItemsHeight, pnlItemsWidth, pnlItemsButtonHeight, itemCount As Integer
            With prForm.PnlItems
                .BackColor = Deklarationen.PRFrmMain.BackColor
                .BorderStyle = BorderStyle.Fixed3D
                .Top = 1.5 * pnlBaseBorder
                .Left = pnlBaseBorder
                .Width = Deklarationen.prFrmEndcheck.Width - 2 * pnlBaseBorder
                ' The item panel leaves one border on each side horizontally and three borders
                ' vertically: 1.5 above it and the rest below it, where the buttons sit.
                .Height = Deklarationen.prFrmEndcheck.Height - 3 * pnlBaseBorder

                ' Firmware version 3 and above adds a sales-version row, so the panel height is
                ' divided into more slots. Example: with an item height of 350 and a border of 50,
                ' the row height is 350/6.5 − 10 ≈ 44 below version 3, and 350/7.5 − 10 ≈ 37 from
                ' version 3.
                If DeviceModel.getInstance.CurrentDevice.SoftwareVersion < 3 Then
                    pnlItemsButtonHeight = .Height / 6.5 - 0.2 * pnlBaseBorder
                Else
                    pnlItemsButtonHeight = .Height / 7.5 - 0.2 * pnlBaseBorder
                End If

                pnlItemsWidth = .Width - pnlBaseBorder
            End With

            'Area for factorysettings
            With prForm.PnlFactory
                .Height = pnlItemsButtonHeight
                .Width = pnlItemsWidth
                ' Row n (counting from 1) has Top = 0.17·border·n + rowHeight·(n−1), which gives a
                ' gap of 0.17 border between rows. With a border of 50 and a row height of 44, row
                ' 1 starts at 8.5 and row 2 at 61.
                .Top = 0.17 * pnlBaseBorder
                .Left = 0.5 * pnlBaseBorder
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            ' Lbltest serves as a measuring label: its text is set to a caption and its Width is
            ' read back to track the widest caption in maxWidth.
            prForm.Lbltest.Text = Deklarationen.PRFrmMain.ServiceLng(8)
            Dim maxWidth As Integer = prForm.Lbltest.Width

            'CheckBox for factorysettings
            With prForm.ChkFactory
                .AutoSize = True
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                ' The checkbox is centred vertically in its row. It is measured after AutoSize is
                ' set but before its text is assigned.
                .Top = (pnlItemsButtonHeight - .Height) / 2
                .Left = 0.2 * pnlBaseBorder
                .Text = Deklarationen.PRFrmMain.ServiceLng(8)
            End With


            'Area for Memory Check
            With prForm.PnlMemory
                .Height = pnlItemsButtonHeight
                .Width = pnlItemsWidth
                .Top = 0.17 * pnlBaseBorder * 2 + pnlItemsButtonHeight
                .Left = 0.5 * pnlBaseBorder
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            prForm.Lbltest.Text = Deklarationen.PRFrmMain.MnuLng(13)
            If maxWidth < prForm.Lbltest.Width Then maxWidth = prForm.Lbltest.Width
            'CheckBox for Memory Check
            With prForm.ChkMemory
                .AutoSize = True
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Top = (pnlItemsButtonHeight - .Height) / 2
                .Left = 0.2 * pnlBaseBorder
                .Text = Deklarationen.PRFrmMain.MnuLng(13)
            End With


            'Area for Total Counters
            With prForm.PnlCounter
                .Height = pnlItemsButtonHeight
                .Width = pnlItemsWidth
                .Top = 0.17 * pnlBaseBorder * 3 + pnlItemsButtonHeight * 2
                .Left = 0.5 * pnlBaseBorder
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With


            prForm.Lbltest.Text = Deklarationen.PRFrmMain.IniLng(48)
            If maxWidth < prForm.Lbltest.Width Then maxWidth = prForm.Lbltest.Width
            'CheckBox for Total Counters
            With prForm.ChkCounter
                .AutoSize = True
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Top = (pnlItemsButtonHeight - .Height) / 2
                .Left = 0.2 * pnlBaseBorder
                .Text = Deklarationen.PRFrmMain.IniLng(48)
            End With


            'Area for language
            With prForm.PnlLanguage
                .Height = pnlItemsButtonHeight
                .Width = pnlItemsWidth
                .Top = 0.17 * pnlBaseBorder * 4 + pnlItemsButtonHeight * 3
                .Left = 0.5 * pnlBaseBorder
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With


            prForm.Lbltest.Text = Deklarationen.PRFrmMain.DeviceLng(10)
            If maxWidth < prForm.Lbltest.Width Then maxWidth = prForm.Lbltest.Width

            'CheckBox for language
            With prForm.ChkLanguage
                .AutoSize = True
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Top = (pnlItemsButtonHeight - .Height) / 2
                .Left = 0.2 * pnlBaseBorder
                .Text = Deklarationen.PRFrmMain.DeviceLng(10)
            End With
            ' A fixed sample string sets the measuring label's width, and that width becomes the
            ' common width for the language combo, the serial boxes and the intro fields.
            prForm.Lbltest.Text = "SAMPLEWORKS INC.        "

            'Combo for language
            With prForm.CboLanguage
                .Top = (pnlItemsButtonHeight - .Height) / 2
                .Width = Deklarationen.prFrmEndcheck.Lbltest.Width
                ' The combo is right-aligned inside the row, leaving 0.2 border to the panel's
                ' right edge.
                .Left = pnlItemsWidth - 0.2 * pnlBaseBorder - .Width
            End With


            'Area for serials
            With prForm.PnlSerial
                .Height = pnlItemsButtonHeight
                .Width = pnlItemsWidth
                .Top = 0.17 * pnlBaseBorder * 5 + pnlItemsButtonHeight * 4
                .Left = 0.5 * pnlBaseBorder
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            prForm.Lbltest.Text = Deklarationen.PRFrmMain.ServiceLng(29) & " (" & Deklarationen.PRFrmMain.DeviceLng(8) & " / " & Deklarationen.PRFrmMain.ServiceLng(46) & ") "
            If maxWidth < prForm.Lbltest.Width Then maxWidth = prForm.Lbltest.Width

            'Checkbox for serials
            With prForm.ChkSerial
                .AutoSize = True
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Top = (pnlItemsButtonHeight - .Height) / 2
                .Left = 0.2 * pnlBaseBorder
                .Text = Deklarationen.PRFrmMain.ServiceLng(29) & " (" & Deklarationen.PRFrmMain.DeviceLng(8) & " / " & Deklarationen.PRFrmMain.ServiceLng(46) & ") "
            End With

            'Textboxes for serials
            With prForm
                ' The serial text boxes copy the combo's height and width so that the right-hand
                ' controls of all rows line up.
                .TxtSerial1.Height = .CboLanguage.Height
                .TxtSerial2.Height = .CboLanguage.Height
                .TxtSerial1.Top = (pnlItemsButtonHeight - .TxtSerial1.Height) / 2
                .TxtSerial2.Top = (pnlItemsButtonHeight - .TxtSerial2.Height) / 2
                .LblSeparate.Top = (pnlItemsButtonHeight - .LblSeparate.Height) / 2
                .TxtSerial1.Width = .CboLanguage.Width
                .TxtSerial2.Width = .CboLanguage.Width
                ' TxtSerial2 is right-aligned and TxtSerial1 sits to its left with a 0.3-border
                ' gap. LblSeparate is centred in that gap.
                .TxtSerial2.Left = pnlItemsWidth - 0.2 * pnlBaseBorder - .TxtSerial2.Width
                .TxtSerial1.Left = .TxtSerial2.Left - 0.3 * pnlBaseBorder - .TxtSerial1.Width
                .LblSeparate.Left = .TxtSerial2.Left - (.TxtSerial2.Left - .TxtSerial1.Left - .TxtSerial1.Width) / 2 - .LblSeparate.Width / 2
                .LblSeparate.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            ' This is the slot number of the next optional row. The sales-version row takes slot 6
            ' and then moves the intro row to slot 7; without it, the intro row uses slot 6.
            Dim itemCounter As Integer = 6

            If DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= 3 Then

                'PnlSalesVersion
                With prForm.PnlSalesversion
                    .Visible = True
                    .Height = pnlItemsButtonHeight
                    .Width = pnlItemsWidth
                    .Top = 0.17 * pnlBaseBorder * itemCounter + pnlItemsButtonHeight * (itemCounter - 1)
                    .Left = 0.5 * pnlBaseBorder
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                'CheckBox for Salesversion
                With prForm.ChkSalesVersion
                    .AutoSize = True
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .Top = (pnlItemsButtonHeight - .Height) / 2
                    .Left = 0.2 * pnlBaseBorder
                    ' The caption comes from the service language table at index 57, with the
                    ' English text as a fallback.
                    .Text = ResourceTools.getResourceString(Deklarationen.PRFrmMain.ServiceLng, 57, "Sales Version Number")
                End With

                'TextBox for Salesversion
                With prForm
                    .NumSalesVersion.Height = .TxtSerial1.Height
                    .NumSalesVersion.Top = (pnlItemsButtonHeight - .NumSalesVersion.Height) / 2
                    .NumSalesVersion.Width = .TxtSerial1.Width
                    ' The sales-version box lines up under TxtSerial1, and the internal firmware
                    ' label starts at the box's right edge.
                    .NumSalesVersion.Left = .TxtSerial1.Left
                    .LblInternFirmwareNumber.Top = (pnlItemsButtonHeight - .LblInternFirmwareNumber.Height) / 2
                    .LblInternFirmwareNumber.Left = .NumSalesVersion.Right
                End With

                itemCounter += 1

            Else

                ' Below version 3 the sales row is only hidden. Its checkbox is still read into
                ' EndcheckOptions(6) at the end.
                prForm.PnlSalesversion.Visible = False

            End If

            'Area for Intro Text Setting
            With prForm.PnlIntro
                ' The intro row is 1.5 rows high so that it holds two stacked text lines.
                ' TxtIntro1 and the combo fill the upper part, and TxtIntro2 starts at the
                ' vertical middle.
                .Height = pnlItemsButtonHeight * 1.5
                .Width = pnlItemsWidth
                .Top = 0.17 * pnlBaseBorder * itemCounter + pnlItemsButtonHeight * (itemCounter - 1)
                .Left = 0.5 * pnlBaseBorder
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
            End With

            prForm.Lbltest.Text = Deklarationen.PRFrmMain.DeviceLng(17)
            If maxWidth < prForm.Lbltest.Width Then maxWidth = prForm.Lbltest.Width

            'CheckBox for Intro Text
            With prForm.ChkIntro
                .AutoSize = True
                .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                .Top = (pnlItemsButtonHeight * 1.5 - .Height) / 2
                .Left = 0.2 * pnlBaseBorder
                .Text = Deklarationen.PRFrmMain.DeviceLng(17)
            End With

            'ComboBox for Intro Text
            With prForm.CboIntroText
                .Top = (pnlItemsButtonHeight * 1.5 - .Height * 2) / 2
                .Width = Deklarationen.prFrmEndcheck.CboLanguage.Width
                .Left = pnlItemsWidth - 0.2 * pnlBaseBorder - .Width
            End With

            'TextBoxes for showing Intros
            With prForm.TxtIntro1
                .Height = Deklarationen.prFrmEndcheck.CboIntroText.Height()
                .Top = (pnlItemsButtonHeight * 1.5 - Deklarationen.prFrmEndcheck.CboIntroText.Height() * 2) / 2
                .Width = Deklarationen.prFrmEndcheck.CboLanguage.Width
                .Left = Deklarationen.prFrmEndcheck.TxtSerial1.Left
            End With

            With prForm.TxtIntro2
                .Height = Deklarationen.prFrmEndcheck.CboIntroText.Height()
                .Top = (pnlItemsButtonHeight * 1.5) / 2
                .Width = Deklarationen.prFrmEndcheck.CboLanguage.Width
                .Left = Deklarationen.prFrmEndcheck.TxtSerial1.Left
            End With


            'Button close/ok

            prForm.Lbltest.Text = Deklarationen.PRFrmMain.MnuLng(2)
            ' maxWidth starts again here, so the buttons depend only on the close and send
            ' captions: each button is three times the wider of the two.
            maxWidth = prForm.Lbltest.Width

            prForm.Lbltest.Text = Deklarationen.PRFrmMain.BtnLng(0)
            If maxWidth < prForm.Lbltest.Width Then maxWidth = prForm.Lbltest.Width

            prForm.BtnClose.Width = maxWidth * 3
            prForm.BtnSend.Width = maxWidth * 3
            ' The buttons get the larger of half a border and the combo height. With a border of
            ' 50 and a combo 21 high, they are 25 high.
            If pnlBaseBorder / 2 > Deklarationen.prFrmEndcheck.CboLanguage.Height Then
                prForm.BtnClose.Height = pnlBaseBorder / 2
                prForm.BtnSend.Height = pnlBaseBorder / 2
            Else
                prForm.BtnClose.Height = prForm.CboLanguage.Height
                prForm.BtnSend.Height = prForm.CboLanguage.Height
            End If

            prForm.BtnClose.Text = Deklarationen.PRFrmMain.MnuLng(2)
            prForm.BtnSend.Text = Deklarationen.PRFrmMain.BtnLng(0)

            ' The two buttons sit on either side of the form's horizontal centre, with 0.2 border
            ' between each button and the centre.
            prForm.BtnClose.Left = prForm.Width / 2 - prForm.BtnClose.Width - 0.2 * pnlBaseBorder
            prForm.BtnSend.Left = prForm.Width / 2 + 0.2 * pnlBaseBorder

            ' The fields must be filled before the checkbox states are copied below, and before
            ' the form is marked initialized.
            EndcheckUpdateDisplayData()

            prForm.EndcheckOptions(EndcheckSteps.Para) = prForm.ChkFactory.Checked
            prForm.EndcheckOptions(EndcheckSteps.Memory) = prForm.ChkMemory.Checked
            prForm.EndcheckOptions(EndcheckSteps.TimeCounters) = prForm.ChkCounter.Checked
            prForm.EndcheckOptions(EndcheckSteps.Language) = prForm.ChkLanguage.Checked
            prForm.EndcheckOptions(EndcheckSteps.SerialNumber) = prForm.ChkSerial.Checked
            prForm.EndcheckOptions(EndcheckSteps.IntroText) = prForm.ChkIntro.Checked
            ' Index 6 holds the sales-version option and is set directly by number, alongside the
            ' named EndcheckSteps entries.
            prForm.EndcheckOptions(6) = prForm.ChkSalesVersion.Checked
            prForm.PnlBase.Visible = True
            ' IsInitialized is only set when layout and data loading got this far without an
            ' exception.
            prForm.IsInitialized = True
        Catch exp As Exception
            log.ErrorFormat("Error in method DesignViewEndcheck" & exp.ToString, exp.StackTrace)
        End Try

    End Sub

    'Shuts off the turbine
    Public Function TurbineOFF() As Boolean

        Dim AutoState As Integer

        Try
            ' The result starts as True and becomes False when a send fails or an exception
            ' occurs.
            TurbineOFF = True

            'Read value from device
            AutoState = (DevicePara(ParaNames.AutoState).Saved)

            ' When AutoState is 1, turning the turbine off is done by sending parameters with
            ' AutoState 0 and entry 15 cleared. Otherwise TurbineOnOff(0) is used, and its outcome
            ' does not change the result.
            If (AutoState = 1) Then
                'Turn off
                saveParaChanges(ParaNames.AutoState, 0)
                TurbineOFF = EndcheckSendParameters(True)
            Else
                'Turn off
                TurbineOnOff(0)
            End If

            ' This lets the UI process pending messages before the optional second send and its
            ' one-second wait.
            Application.DoEvents()

            If (Not TurbineOFF) Then Exit Function
            ' After the AutoState path, the code waits one second, restores AutoState to 1 and
            ' sends again without forcing entry 15. The returned value then reflects only this
            ' second send.
            If (AutoState = 1) Then
                Threading.Thread.Sleep(1000)
                'second try
                saveParaChanges(ParaNames.AutoState, 1)
                TurbineOFF = EndcheckSendParameters(False)
            End If

        Catch exp As Exception
            If (Debugvar) Then Call ErrorMessage("TurbineOFF, " & exp.ToString, "AutoCPAP.vb")
            TurbineOFF = False
        End Try
    End Function

    Public Function EndcheckSendParameters(ByVal TurbineOff As Boolean) As Boolean

        Try
            ' A nonzero write result or an exception makes the function return False.
            EndcheckSendParameters = True

            Dim Result As Long

            ' The buffer is rebuilt from the current parameters, and then entry 15 is optionally
            ' overwritten, so the override always wins over the stored turbine state.
            IniParaSend()
            WriteParaSend()


            If TurbineOff Then ParaSend(15) = 0 'Turbine = off

            'first change parameters of type boolean
            Result = DeviceModel.getInstance.PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))

            'Change of parameter failed
            If Result <> 0 Then


                ' The message combines two language strings around the numeric write result, plus
                ' a third line, so the user sees the port status code.
                showErrorMessage(Deklarationen.PRFrmMain.IniLng(4) & Result & vbCrLf & Deklarationen.PRFrmMain.IniLng(5) & vbCrLf & Deklarationen.PRFrmMain.IniLng(39))


                EndcheckSendParameters = False

            End If


        Catch exp As Exception
            EndcheckSendParameters = False
            log.Error("error in Method EndcheckSendParameters", exp)

        End Try
    End Function

    Public Overridable Function PlausibilityPatientPara() As Boolean

        ' Changed marks a correction to the current parameter. It is reset after each correction
        ' so that the next check starts clean.
        Dim Std, i As Integer
        Dim Changed As Boolean

        Try
            PlausibilityPatientPara = True

            Changed = False

            ' Only integer-typed entries are checked; every other data type passes untouched.
            For i = 0 To UBound(PatientPara)

                If PatientPara(i).DataTyp = DataTypes.Int Then

                    ' A value outside Min..Max is replaced by the default value Def and not by the
                    ' nearest limit.
                    If PatientPara(i).Value < PatientPara(i).Min Then PatientPara(i).Value = PatientPara(i).Def : Changed = True
                    If PatientPara(i).Value > PatientPara(i).Max Then PatientPara(i).Value = PatientPara(i).Def : Changed = True
                    ' A value that is not a multiple of VStep is truncated toward zero to one.
                    ' Example: value 27 with step 5 gives 27 \ 5 = 5, so the value becomes 25.
                    If PatientPara(i).Value Mod PatientPara(i).VStep <> 0 Then Std = PatientPara(i).Value \ PatientPara(i).VStep : PatientPara(i).Value = PatientPara(i).VStep * Std : Changed = True
                    ' Stepping i back makes Next revisit the same parameter, so a corrected value
                    ' (for example a default that is off-step) is checked again. Any correction
                    ' makes the function return False.
                    If Changed Then i -= 1 : PlausibilityPatientPara = False : Changed = False

                End If
            Next

        Catch exp As Exception
            ' An exception ends the check early and keeps whatever result was set so far. The
            ' message is shown only when Debugvar is set.
            If (Debugvar) Then Call ErrorMessage("PlausibilityPatientPara, " & exp.ToString, "AutoTREND.vb")
        End Try

    End Function

    'Actualises the displayed eindchecking-data
    Public Overridable Function EndcheckUpdateDisplayData()
        Try
            Dim Intro1, Intro2 As String

            ' The language combo is refilled from the list of existing languages every time the
            ' display is refreshed.
            ViewUtils.initializeLanguageCombo(Deklarationen.prFrmEndcheck.CboLanguage, Device.getExistingLanguagesList())

            With Deklarationen.prFrmEndcheck

                .TxtSerial1.MaxLength = 16
                .TxtSerial2.MaxLength = 16
                ' The serial value is split into its first 16 and its last 16 characters. A
                ' 32-character serial fills both boxes without overlap, and a serial of 16
                ' characters or fewer appears whole in both boxes.
                .TxtSerial1.Text = Trim(Left(CStr(Device.DevicePara(ParaNames.SerialNumber).Value), 16))
                .TxtSerial2.Text = Trim(Right(CStr(Device.DevicePara(ParaNames.SerialNumber).Value), 16))

                If ParaNames.SalesVersion <> -1 Then
                    ' The culture's number format is briefly swapped for en-US so that the decimal
                    ' separator is a point, and is restored right after formatting.
                    Dim swp As System.Globalization.NumberFormatInfo = Application.CurrentCulture.NumberFormat
                    Application.CurrentCulture.NumberFormat = New System.Globalization.CultureInfo("en-US", False).NumberFormat
                    ' The stored sales version is in thousandths: a value of 1234 is shown as
                    ' 1.234.
                    .NumSalesVersion.Text = Format(Device.DevicePara(ParaNames.SalesVersion).Value / 1000, "###0.000")
                    .LblInternFirmwareNumber.Text = "/  intern:  " & Format(DeviceModel.getInstance.CurrentDevice.SoftwareVersion, "###0.000")
                    Application.CurrentCulture.NumberFormat = swp
                End If

                ' An intro text longer than 16 characters is split into characters 1–16 and 17–32,
                ' each with trailing spaces removed. A 20-character text puts 4 characters on the
                ' second line, and anything past 32 characters is not shown.
                If Len(Device.DevicePara(ParaNames.IntroText).Value) > 16 Then

                    Intro1 = Left(Device.DevicePara(ParaNames.IntroText).Value, 16)
                    Intro1 = Intro1.TrimEnd(" "c)
                    .TxtIntro1.Text = Intro1

                    Intro2 = Mid(Device.DevicePara(ParaNames.IntroText).Value, 17, 16)
                    Intro2 = Intro2.TrimEnd(" "c)
                    .TxtIntro2.Text = Intro2

                ElseIf Len(Device.DevicePara(ParaNames.IntroText).Value) <= 16 Then

                    Intro1 = Left(Device.DevicePara(ParaNames.IntroText).Value, 16)
                    Intro1 = Intro1.TrimEnd(" "c)
                    .TxtIntro1.Text = Intro1
                    .TxtIntro2.Text = ""

                Else
                    .TxtIntro1.Text = ""
                    .TxtIntro2.Text = ""
                End If

                .CboIntroText.Items.Clear()

                ' Items Intro1 to Intro18 take indices 0 to 17. The language entry added next
                ' takes index 18, which is selected by default.
                For Counter As Integer = 1 To 18
                    .CboIntroText.Items.Add("Intro" & Counter)
                Next

                .CboIntroText.Items.Add(Deklarationen.PRFrmMain.DeviceLng(32))
                .CboIntroText.SelectedIndex = 18

                ' All editable fields are reset to black text each time the data is reloaded.
                .TxtIntro1.ForeColor = Color.Black
                .TxtIntro2.ForeColor = Color.Black
                .CboIntroText.ForeColor = Color.Black
                .CboLanguage.ForeColor = Color.Black
                .TxtSerial1.ForeColor = Color.Black
                .TxtSerial2.ForeColor = Color.Black
                .NumSalesVersion.ForeColor = Color.Black
            End With
        Catch exp As Exception
            log.ErrorFormat("Error in Method EndcheckUpdateDisplayData" & exp.ToString, exp.StackTrace)
        End Try
    End Function

End Class
