' Handles the device-side parts of the end check and of setting the clock for this device class.
' Changed date or time values are written while a running blower is paused, and the end-check
' dialog is laid out and its option flags are filled. The therapy state is read from status bits,
' and the blower is switched off through the auto-start setting. Most writes share the ParaSend
' buffer and go out as block 16. Slot 15 is cleared to stop the blower and set to 1 to restart it,
' and slot 10 carries the automatic-mode flag that is paused with it.
Imports System.Threading

Partial Public Class PointCPAP : Inherits MonoLevel

#Region " Variables / Declaration "

#End Region

#Region " Functions "
    ''' <summary>
    ''' Writes changed date and time values through SendParameters. When any of the six date or time
    ''' parameters is flagged as changed and the blower is running, the user is asked first. A No
    ''' answer returns False before anything is sent. A Yes answer pauses the blower, and automatic
    ''' mode too if it was saved as on, before the values are written. The paused states are
    ''' restored afterwards. The result is True only when every block-16 write returns 0.
    ''' </summary>
    Public Overrides Function WriteDateAndTime() As Boolean
        Dim ret As Integer
        Dim veryfy As Boolean
        Dim BlowerPrevOn As Boolean
        Dim BlowerSwitchedOff As Boolean
        Dim show As Boolean
        BlowerPrevOn = False
        Try
            'Via DLL schreiben
            show = False
            ' Or on these comparisons evaluates all six operands, so show is True if any single
            ' date or time field has Changed = 1.
            If Device.DevicePara(ParaNames.TimeSecond).Changed = 1 Or Device.DevicePara(ParaNames.TimeMinute).Changed = 1 Or Device.DevicePara(ParaNames.TimeHour).Changed = 1 _
           Or Device.DevicePara(ParaNames.DateDay).Changed = 1 Or Device.DevicePara(ParaNames.DateMonth).Changed = 1 _
           Or Device.DevicePara(ParaNames.DateYear).Changed = 1 Then
                show = True
            End If
            If show And prDeviceHandle.PrBlowerState = True Then
                If MsgBox(prFrmMain.ServiceLng(38) & vbNewLine & prFrmMain.IniLng(30), MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2 Or MsgBoxStyle.Critical, ProgName) = MsgBoxResult.Yes Then

                    ' ParaSend is refilled before slots 10 and 15 are edited, so this call cannot
                    ' overwrite the edits that follow.
                    prDeviceHandle.IniParaSend()

                    ' Automatic mode is only paused when its saved value is 1. BlowerPrevOn
                    ' records that so the restore path turns it back on.
                    If prDeviceHandle.DevicePara(ParaNames.AutoState).Saved = 1 Then
                        ParaSend(10) = 0
                        BlowerPrevOn = True
                    End If

                    ParaSend(15) = 0
                    BlowerSwitchedOff = True

                    ' The block number comes from the device handle for block 16, the same as in
                    ' every other block-16 write in this file.
                    ret = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                Else
                    veryfy = False
                    Return veryfy
                End If
            End If
            ' Each 200 ms pause separates the blower write, the parameter send and the restore
            ' writes on the port.
            Thread.Sleep(200)

            ' The Boolean returned by SendParameters is not read, so ret does not include its
            ' outcome.
            SendParameters(False, True)
            Thread.Sleep(200)

            ' The first PrBlowerState result is reused here. Slot 15 is set back to 1 only when
            ' the blower was running and was switched off above.
            If BlowerSwitchedOff Then
                ParaSend(15) = 1

                ' Or keeps any earlier non-zero code, so ret = 0 only if every write so far
                ' returned 0. For example, codes 0 and 4 give 4.
                ret = ret Or devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                Threading.Thread.Sleep(200)
                If BlowerPrevOn Then
                    ' ParaSend is refilled before slot 10 is set to 1. Slot 15 is not set again
                    ' after this refill, so its value here is whatever the refill leaves.
                    prDeviceHandle.IniParaSend()
                    ParaSend(10) = 1
                    ret = ret Or devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                End If
            End If

            ' ret is only assigned by the block-16 writes and stays non-zero if any failed. If
            ' none ran, it stays 0 and the function returns True.
            If ret = 0 Then
                veryfy = True
                Return veryfy
            Else
                ' veryfy falls through to the final Return as False when any write reported a
                ' non-zero code.
                veryfy = False
            End If

        Catch ex As Exception
            ' veryfy is still False at this point, so an exception always makes the function
            ' return False, even after the blower is restored.
            log.Error("error in Method WriteDateAndTime", ex)
            ' A blower and automatic mode paused above are switched on again.
            If BlowerSwitchedOff Then
                ' The restore writes are wrapped separately so a second failure is only logged and
                ' does not leave the Catch block. Their return codes are ignored.
                Try
                    ParaSend(15) = 1
                    devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                    Threading.Thread.Sleep(200)
                    If BlowerPrevOn Then
                        prDeviceHandle.IniParaSend()
                        ParaSend(10) = 1
                        devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                    End If
                Catch ex2 As Exception
                    log.Error("error in Method WriteDateAndTime", ex2)
                End Try
            End If
        End Try
        Return veryfy
    End Function
    ''' <summary>
    ''' Sets the Changed and Saved fields of one parameter entry at index i. pat chooses the patient
    ''' table over the device table. This overload takes an Integer saved value. The String and Long
    ''' overloads below do the same, and VB picks among them by the type of Save.
    ''' </summary>
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As Integer, ByVal i As Integer)
        If pat Then
            Device.PatientPara(i).Changed = Change
            Device.PatientPara(i).Saved = Save
        Else
            Device.DevicePara(i).Changed = Change
            Device.DevicePara(i).Saved = Save
        End If

    End Function
    ''' <summary>
    ''' String overload. Save is assigned to Saved unchanged, so any conversion depends on the
    ''' declared type of that field.
    ''' </summary>
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As String, ByVal i As Integer)
        If pat Then
            Device.PatientPara(i).Changed = Change
            Device.PatientPara(i).Saved = Save
        Else
            Device.DevicePara(i).Changed = Change
            Device.DevicePara(i).Saved = Save
        End If
    End Function
    ''' <summary>
    ''' Long overload, used when a saved value is held as Long, like the AutoState value passed in
    ''' TurbineOFF.
    ''' </summary>
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As Long, ByVal i As Integer)
        If pat Then
            Device.PatientPara(i).Changed = Change
            Device.PatientPara(i).Saved = Save
        Else
            Device.DevicePara(i).Changed = Change
            Device.DevicePara(i).Saved = Save
        End If
    End Function

    ''' <summary>
    ''' Sizes and positions every control of the end-check dialog relative to the main form. It then
    ''' copies each checkbox state into EndcheckOptions and finally marks the dialog initialized. An
    ''' exception stops the layout part way, leaves IsInitialized and PnlBase.Visible unset, and is
    ''' reported only when Debugvar is on.
    ''' </summary>
    Public Overrides Sub DesignViewEndcheck()
        Dim lMargin As Integer
        Dim lLeftPos As Integer
        Dim lWidth As Integer
        Dim lHeight As Integer

        Try
            With prFrmEndcheck
                'Size + Position
                .Height = 0.7 * PRFrmMain.Height
                .Width = 0.8 * PRFrmMain.Width
                If True Then .Left = (PRFrmMain.Width - .Width) / 2
                If True Then .Top = (PRFrmMain.Height - .Height) / 2

                ' lMargin drives every gap and offset below. With a height of 560 it is 56.
                lMargin = 0.1 * .Height

                'Panel Base
                With .PnlBase
                    .BorderStyle = BorderStyle.FixedSingle
                    .BackColor = PRFrmMain.BackColor
                    .Top = 0
                    .Left = 0
                    .Height = prFrmEndcheck.Height
                    .Width = prFrmEndcheck.Width
                End With

                'Panel Headline
                With .PnlHeadline
                    .BorderStyle = BorderStyle.None
                    .Top = 0.5 * lMargin
                    .Left = lMargin
                    .BackColor = PRFrmMain.BackColor
                End With

                'Label Headline
                With .LblHeadline
                    .BackColor = PRFrmMain.BackColor
                    .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                    .Top = 0
                    .Left = 0
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(47)
                End With
                .PnlHeadline.Width = .LblHeadline.Width
                .PnlHeadline.Height = .LblHeadline.Height

                'Panel Items
                With .PnlItems
                    .BackColor = PRFrmMain.BackColor
                    .BorderStyle = BorderStyle.Fixed3D
                    .Top = 1.5 * lMargin
                    .Left = lMargin
                    .Width = prFrmEndcheck.Width - 2 * lMargin
                    .Height = prFrmEndcheck.Height - 3 * lMargin

                    ' The divisor 6.5 covers five option rows of lHeight plus the intro row of 1.5
                    ' x lHeight. For example, an items panel 392 high and lMargin 56 give 392 /
                    ' 6.5 - 11.2 = 49.1, stored as 49, and lWidth is 688 - 56 = 632.
                    lHeight = (.Height / 6.5) - 0.2 * lMargin
                    lWidth = .Width - lMargin
                End With

                'Panel Factory
                With .PnlFactory
                    .Height = lHeight
                    .Width = lWidth
                    .Top = 0.17 * lMargin
                    .Left = 0.5 * lMargin
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                ' Lbltest serves as a measuring label. Its text is set to each checkbox caption in
                ' turn, and lLeftPos keeps the largest width read back, which later sets one
                ' common checkbox width.
                .Lbltest.Text = PRFrmMain.ServiceLng(8)
                lLeftPos = .Lbltest.Width

                'Checkbox Factory
                With .ChkFactory
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = (lHeight - .Height) / 2
                    .Left = 0.2 * lMargin
                    .Text = PRFrmMain.ServiceLng(8)
                End With

                'Panel Memory
                With .PnlMemory
                    .Height = lHeight
                    .Width = lWidth
                    ' Row k is placed at 0.17 x lMargin x k + lHeight x (k - 1), giving equal
                    ' gaps. With lMargin 56 and lHeight 49, this second row starts at about 19 +
                    ' 49 = 68.
                    .Top = 0.17 * lMargin * 2 + lHeight
                    .Left = 0.5 * lMargin
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                .Lbltest.Text = PRFrmMain.MnuLng(13)
                If lLeftPos < .Lbltest.Width Then
                    lLeftPos = .Lbltest.Width
                End If

                'Checkbox Memory
                With .ChkMemory
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = (lHeight - .Height) / 2
                    .Left = 0.2 * lMargin
                    .Text = PRFrmMain.MnuLng(13)
                End With

                'Panel Counter
                With .PnlCounter
                    .Height = lHeight
                    .Width = lWidth
                    .Top = 0.17 * lMargin * 3 + lHeight * 2
                    .Left = 0.5 * lMargin
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                .Lbltest.Text = PRFrmMain.IniLng(48)
                If lLeftPos < .Lbltest.Width Then
                    lLeftPos = .Lbltest.Width
                End If

                'Checkbox Counter
                With .ChkCounter
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = (lHeight - .Height) / 2
                    .Left = 0.2 * lMargin
                    .Text = PRFrmMain.IniLng(48)
                End With

                'Panel Language
                With .PnlLanguage
                    .Height = lHeight
                    .Width = lWidth
                    .Top = 0.17 * lMargin * 4 + lHeight * 3
                    .Left = 0.5 * lMargin
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                .Lbltest.Text = PRFrmMain.DeviceLng(10)
                If lLeftPos < .Lbltest.Width Then
                    lLeftPos = .Lbltest.Width
                End If

                'Checkbox Language
                With .ChkLanguage
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = (lHeight - .Height) / 2
                    .Left = 0.2 * lMargin
                    .Text = PRFrmMain.DeviceLng(10)
                End With

                'BoxCombo Language
                .Lbltest.Text = "EXAMPLE DEVICES         "
                With .CboLanguage
                    ' The language combo is right-aligned in its row and sized to a fixed sample
                    ' text measured with Lbltest. Its width is reused by the serial text boxes,
                    ' the intro combo and the intro text boxes, so it must be set before them.
                    .Top = (lHeight - .Height) / 2
                    .Width = prFrmEndcheck.Lbltest.Width
                    .Left = lWidth - 0.2 * lMargin - .Width
                End With

                'Panel
                With .PnlSerial
                    .Height = lHeight
                    .Width = lWidth
                    .Top = 0.17 * lMargin * 5 + lHeight * 4
                    .Left = 0.5 * lMargin
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                .Lbltest.Text = PRFrmMain.ServiceLng(29) & " (" & PRFrmMain.DeviceLng(8) & " / " & PRFrmMain.ServiceLng(46) & ") "
                If lLeftPos < .Lbltest.Width Then
                    lLeftPos = .Lbltest.Width
                End If

                'Checkbox 
                With .ChkSerial
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = (lHeight - .Height) / 2
                    .Left = 0.2 * lMargin
                    .Text = PRFrmMain.ServiceLng(29) & " (" & PRFrmMain.DeviceLng(8) & " / " & PRFrmMain.ServiceLng(46) & ") "
                End With


                'Textboxes Serial

                .TxtSerial1.Height = .CboLanguage.Height
                .TxtSerial2.Height = .CboLanguage.Height
                .TxtSerial1.Top = (lHeight - .TxtSerial1.Height) / 2
                .TxtSerial2.Top = (lHeight - .TxtSerial2.Height) / 2
                .LblSeparate.Top = (lHeight - .LblSeparate.Height) / 2
                .TxtSerial1.Width = .CboLanguage.Width
                .TxtSerial2.Width = .CboLanguage.Width
                ' The two serial boxes are right-aligned with a 0.3 x lMargin gap between them.
                ' LblSeparate is centred in that gap. For example, lWidth 632, lMargin 56 and
                ' width 150 give Left 471 and 304, a gap of 17, and a separator centred at 462.5.
                .TxtSerial2.Left = lWidth - 0.2 * lMargin - .TxtSerial2.Width
                .TxtSerial1.Left = .TxtSerial2.Left - 0.3 * lMargin - .TxtSerial1.Width
                .LblSeparate.Left = .TxtSerial2.Left - (.TxtSerial2.Left - .TxtSerial1.Left - .TxtSerial1.Width) / 2 - .LblSeparate.Width / 2
                .LblSeparate.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

                'Panel Intro

                With .PnlIntro
                    ' The intro row is 1.5 rows tall so it can hold two stacked controls.
                    .Height = lHeight * 1.5
                    .Width = lWidth
                    .Top = 0.17 * lMargin * 6 + lHeight * 5
                    .Left = 0.5 * lMargin
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                'Checkbox Intro
                .Lbltest.Text = PRFrmMain.DeviceLng(17)
                If lLeftPos < .Lbltest.Width Then
                    lLeftPos = .Lbltest.Width
                End If
                With .ChkIntro
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = (lHeight * 1.5 - .Height) / 2
                    .Left = 0.2 * lMargin
                    .Text = PRFrmMain.DeviceLng(17)
                End With

                'Combos Intro
                With .CboIntroText
                    ' The intro combo and TxtIntro1 start one control height above the row's
                    ' middle and TxtIntro2 starts at the middle, so the pair sits centred with no
                    ' gap.
                    .Top = (lHeight * 1.5 - (.Height * 2)) / 2
                    .Width = prFrmEndcheck.CboLanguage.Width
                    .Left = lWidth - 0.2 * lMargin - .Width

                End With
                'Text Boxes Intro

                With .TxtIntro1
                    .Height = prFrmEndcheck.CboIntroText.Height
                    .Top = ((lHeight * 1.5) - prFrmEndcheck.CboIntroText.Height * 2) / 2
                    .Width = prFrmEndcheck.CboLanguage.Width
                    ' The intro text boxes line up with TxtSerial1, so TxtSerial1.Left must
                    ' already be set here.
                    .Left = prFrmEndcheck.TxtSerial1.Left
                End With

                With .TxtIntro2
                    .Height = prFrmEndcheck.CboIntroText.Height
                    .Top = ((lHeight * 1.5)) / 2
                    .Width = prFrmEndcheck.CboLanguage.Width
                    .Left = prFrmEndcheck.TxtSerial1.Left
                End With
                '*******************************************************************************************


                .ChkFactory.Width = lLeftPos + 0.3 * lMargin
                .ChkMemory.Width = lLeftPos + 0.3 * lMargin
                .ChkCounter.Width = lLeftPos + 0.3 * lMargin
                .ChkLanguage.Width = lLeftPos + 0.3 * lMargin
                .ChkSerial.Width = lLeftPos + 0.3 * lMargin
                .ChkIntro.Width = lLeftPos + 0.3 * lMargin

                'Buttons
                .Lbltest.Text = PRFrmMain.MnuLng(2)
                lLeftPos = .Lbltest.Width
                .Lbltest.Text = PRFrmMain.BtnLng(0)
                If lLeftPos < .Lbltest.Width Then
                    lLeftPos = .Lbltest.Width
                End If

                ' Both buttons are three times the wider of the two captions. Their height is the
                ' larger of lMargin / 2 and the combo height.
                .BtnClose.Width = lLeftPos * 3
                .BtnSend.Width = lLeftPos * 3
                If lMargin / 2 > prFrmEndcheck.CboLanguage.Height Then
                    .BtnClose.Height = lMargin / 2
                    .BtnSend.Height = lMargin / 2
                Else
                    .BtnClose.Height = .CboLanguage.Height
                    .BtnSend.Height = .CboLanguage.Height
                End If

                .BtnClose.Text = PRFrmMain.MnuLng(2)
                .BtnSend.Text = PRFrmMain.BtnLng(0)
                ' The buttons sit either side of the dialog's centre line, with 0.2 x lMargin on
                ' each side of it.
                .BtnClose.Left = .Width / 2 - .BtnClose.Width - 0.2 * lMargin
                .BtnSend.Left = .Width / 2 + 0.2 * lMargin

                ' The display data is refreshed before the checkboxes are read, so EndcheckOptions
                ' mirrors the checkbox states as they stand after that refresh.
                EndcheckUpdateDisplayData()
                If .ChkFactory.Checked = True Then
                    .EndcheckOptions(EndcheckSteps.Para) = True
                Else
                    .EndcheckOptions(EndcheckSteps.Para) = False
                End If
                If .ChkMemory.Checked = True Then
                    .EndcheckOptions(EndcheckSteps.Memory) = True
                Else
                    .EndcheckOptions(EndcheckSteps.Memory) = False
                End If
                If .ChkCounter.Checked = True Then
                    .EndcheckOptions(EndcheckSteps.TimeCounters) = True
                Else
                    .EndcheckOptions(EndcheckSteps.TimeCounters) = False
                End If
                If .ChkLanguage.Checked = True Then
                    .EndcheckOptions(EndcheckSteps.Language) = True
                Else
                    .EndcheckOptions(EndcheckSteps.Language) = False
                End If
                If .ChkSerial.Checked = True Then
                    .EndcheckOptions(EndcheckSteps.SerialNumber) = True
                Else
                    .EndcheckOptions(EndcheckSteps.SerialNumber) = False
                End If
                If .ChkIntro.Checked = True Then
                    .EndcheckOptions(EndcheckSteps.IntroText) = True
                Else
                    .EndcheckOptions(EndcheckSteps.IntroText) = False
                End If

                ' The base panel is shown and IsInitialized set only after all layout and options
                ' succeed.
                .PnlBase.Visible = True
                .IsInitialized = True

            End With
        Catch ex As Exception
            If Debugvar Then
                ErrorMessage("DesignViewEndcheck, " & ex.ToString, "AutoCPAP.vb")
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Returns 1 when any of bits 2 to 5 of the status byte is set, 0 when none is, and 2 when
    ''' realtime data cannot be read (after a message box) or an exception is caught.
    ''' </summary>
    Public Overrides Function ReturnTherapyRunningState() As Integer
        ' iBit receives the eight bits of the status value, least significant first.
        Dim iBit() As Byte
        Dim iCount As Integer
        ReDim iBit(7)

        ReturnTherapyRunningState = 0
        Try
            If GetRealtimeDataRCI() Then
                ' From software version 1.502 on, the status is taken from CurrentValues(2), and
                ' before that from CurrentValues(1).
                If PrSWVersion >= 1.502F Then
                    For iCount = 0 To 7
                        ' Mod 2 and integer division peel off one bit per pass. The CurrentValues
                        ' element is shifted in place, so afterwards it holds the original value \
                        ' 256. For example, 20 yields bits 2 and 4, and the function returns 1.
                        iBit(iCount) = CurrentValues(2) Mod 2
                        CurrentValues(2) = CurrentValues(2) \ 2
                    Next
                Else
                    For iCount = 0 To 7
                        iBit(iCount) = CurrentValues(1) Mod 2
                        CurrentValues(1) = CurrentValues(1) \ 2
                    Next
                End If
                'Auto Ramp= 1 oder Auto Bubble = 1
                If iBit(2) = 1 Or iBit(3) = 1 Or iBit(4) = 1 Or iBit(5) = 1 Then
                    ReturnTherapyRunningState = 1
                ElseIf iBit(4) = 0 Then 'Blower AUS
                    ReturnTherapyRunningState = 0
                End If
            Else
                MsgBox(prFrmMain.IniLng(8), MsgBoxStyle.Exclamation, ProgName)
                ReturnTherapyRunningState = 2
                Exit Function
            End If
        Catch ex As Exception
            If Debugvar Then
                ErrorMessage("ReturnTherapyRunningState, " & ex.ToString, "AutoCPAP.vb")
            End If
            ReturnTherapyRunningState = 2
        End Try

    End Function
    ''' <summary>
    ''' With AutoState saved as 1, AutoState is sent as 0 with slot 15 cleared. After a 1 s pause,
    ''' AutoState 1 is sent again without clearing slot 15. Otherwise TurbineOnOff(0) is used, and
    ''' the result stays True. A caught exception returns False.
    ''' </summary>
    Public Overrides Function TurbineOFF() As Boolean
        Dim bResult As Boolean
        Dim currentAutoState As Integer
        Dim CPAPVariable As Long

        Try
            bResult = True
            'Autostart = RAMP, sonst AUS.
            currentAutoState = Device.DevicePara(ParaNames.AutoState).Saved
            If currentAutoState = 1 Then
                'Blower geht je nachdem aus, da jeder andere Modus als CPAP nicht autostart geht.
                'trotzdem blower AUS.
                CPAPVariable = 0
                ' AutoState is stored as 0 before the send, so the parameters built by
                ' EndcheckSendParameters carry it. The argument True also clears slot 15.
                saveParaChanges(ParaNames.AutoState, CPAPVariable)
                bResult = EndcheckSendParameters(True)
            Else
                TurbineOnOff(0)
            End If

            ' DoEvents lets the form process pending messages after the first send and before the
            ' pause.
            System.Windows.Forms.Application.DoEvents()
            ' When the first send failed, the send that sets AutoState back to 1 is skipped and
            ' False is returned.
            If Not bResult Then Return bResult
            'Autostart = RAMP, sonst AUS.
            If currentAutoState = 1 Then
                ' The 1 s pause gives the switch-off time before AutoState 1 is sent. That send
                ' passes False, so slot 15 is left as the buffer is built.
                System.Threading.Thread.Sleep(1000)
                CPAPVariable = 1
                saveParaChanges(ParaNames.AutoState, CPAPVariable)
                bResult = EndcheckSendParameters(False)
            End If

        Catch ex As Exception
            If Debugvar Then
                ErrorMessage("TurbineOFF, " & ex.ToString, "AutoCPAP.vb")
            End If
            bResult = False
        End Try
        Return bResult
    End Function
    ''' <summary>
    ''' Builds the parameter buffer and sends it as block 16. TurbineOff = True clears slot 15 in
    ''' the same write. A non-zero port result is shown with its code in a message box and makes the
    ''' function return False.
    ''' </summary>
    Public Overrides Function EndcheckSendParameters(ByVal TurbineOff As Boolean) As Boolean
        Dim ret As Long

        Try
            ' The result is set to True first; an exception sets it to False. Such an exception
            ' is only reported when Debugvar is set.
            EndcheckSendParameters = True
            ' IniParaSend and then WriteParaSend fill ParaSend. Slot 15 is edited after both, so
            ' neither call can undo the cleared value.
            IniParaSend()
            WriteParaSend()

            If TurbineOff Then ParaSend(15) = 0

            ret = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))

            ' ret is the port's result code, with 0 meaning success. Any other value, for example
            ' 3, appears after the first message text.
            If Not ret = 0 Then
                MsgBox(prFrmMain.IniLng(4) & ret & vbNewLine & prFrmMain.IniLng(5) & vbNewLine & prFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                EndcheckSendParameters = False
            End If
        Catch ex As Exception
            EndcheckSendParameters = False
            If Debugvar Then
                ErrorMessage("EndcheckSendParameters, " & ex.ToString, "AutoTREND.vb")
            End If
        End Try
    End Function


#End Region
End Class
