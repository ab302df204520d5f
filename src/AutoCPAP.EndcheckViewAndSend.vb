' Lays out the end-check dialog relative to the main form and drives the device side of the end
' check. DesignViewEndcheck sizes and positions the panels, checkboxes, text boxes, combos and
' buttons of PRFrmEndcheck from one margin derived from the dialog height. It then refreshes the
' combos through EndcheckUpdateDisplayData, copies the checkbox states into EndcheckOptions, and
' marks the form initialized last. ReturnTherapyRunningState reads realtime data to report whether
' therapy or an alarm is active. TurbineOFF stops the blower by sending parameter blocks through
' EndcheckSendParameters, which builds ParaSend and writes it as block 16.
#Region "Imports"

Imports System.Threading
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog
Imports Tools

#End Region

Partial Public Class AutoCPAP
    Inherits Device

#Region "Endcheck"

    ''' <summary>
    ''' Builds the whole end-check layout in one pass. Later controls copy sizes and positions
    ''' computed earlier (combo width, TxtSerial1.Left, minwidth), so the order of the blocks must
    ''' be kept when moving code. Example with a 1250x1000 main form: the dialog becomes 1000x700,
    ''' is placed at left 125 and top 150, and mainMargin is 70.
    ''' </summary>
    Public Overridable Sub DesignViewEndcheck()
        'General variables
        Dim mainMargin As Integer
        '_Content
        Dim pnlheight As Integer
        Dim pnlwidth As Integer
        ' minwidth collects the widest checkbox caption, and sizeitem holds the wider of the two
        ' button captions.
        Dim minwidth, sizeitem As Integer

        Dim parentform = PRFrmEndcheck 'FrmEndcheck

        Try
            '_mainProperties   ' first element!
            parentform.Height = PRFrmMain.Height * 0.7
            parentform.Width = PRFrmMain.Width * 0.8
            parentform.Left = (PRFrmMain.Width - parentform.Width) / 2
            parentform.Top = (PRFrmMain.Height - parentform.Height) / 2
            ' mainMargin is 10 percent of the dialog height and is the unit for all gaps below.
            mainMargin = 0.1 * parentform.Height

            '_pnlBase
            With parentform.PnlBase
                .BorderStyle = BorderStyle.FixedSingle
                .BackColor = PRFrmMain.BackColor
                .Top = 0
                .Left = 0
                ' The base panel covers the whole dialog.
                .Height = PRFrmEndcheck.Height
                .Width = PRFrmEndcheck.Width
            End With

            '_pnlHeadline
            With parentform.PnlHeadline
                .BorderStyle = BorderStyle.None
                .Top = 0.5 * mainMargin
                .Left = mainMargin
                .BackColor = PRFrmMain.BackColor
            End With

            '_lblHeadline
            With parentform.LblHeadline
                .BackColor = PRFrmMain.BackColor
                .ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_FONT)
                .Top = 0
                .Left = 0
                .AutoSize = True
                .Text = PRFrmMain.ServiceLng(47)
            End With
            ' The headline panel is shrunk to the auto-sized label, so the label's text must be
            ' set before these lines.
            parentform.PnlHeadline.Width = parentform.LblHeadline.Width
            parentform.PnlHeadline.Height = parentform.LblHeadline.Height

            '_ContentProperties
            Dim PnlItems As Panel = parentform.PnlItems
            PnlItems.BackColor = PRFrmMain.BackColor
            PnlItems.BorderStyle = BorderStyle.Fixed3D
            ' The items area leaves one and a half margins above for the headline and one and a
            ' half below for the buttons. With mainMargin 70 and a 1000x700 dialog it sits at
            ' 70,105 and measures 860x490.
            PnlItems.Top = 1.5 * mainMargin
            PnlItems.Left = mainMargin
            PnlItems.Width = prFrmEndcheck.Width - (2 * mainMargin)
            PnlItems.Height = prFrmEndcheck.Height - (3 * mainMargin)

            'calculating sizes
            pnlheight = PnlItems.Height / 6.5 - 0.2 * mainMargin
            pnlwidth = PnlItems.Width - mainMargin

            '_PnlFactorySetting
            With parentform.PnlFactory
                .Height = pnlheight
                .Width = pnlwidth
                ' Each row's top is its row number times 0.17 margin plus the heights of the rows
                ' above. The first row starts at 0.17*70 = 11.9, stored as 12.
                .Top = 0.17 * mainMargin
                .Left = 0.5 * mainMargin
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With
            'ChkFactory
            'CheckBox needs more space to fit to the space on both sides (margin)
            parentform.Lbltest.Text = PRFrmMain.ServiceLng(8)
            minwidth = parentform.Lbltest.Width
            With parentform.ChkFactory
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                ' Vertically centers the checkbox in its row panel; the same pattern repeats for
                ' each row.
                .Top = (pnlheight - .Height) / 2
                .Left = 0.2 * mainMargin
                .Text = PRFrmMain.ServiceLng(8)
            End With
            '_pnlmemory
            With parentform.PnlMemory
                .Height = pnlheight
                .Width = pnlwidth
                ' The second row's top is two gaps plus one row height: 23.8 + 61 = 84.8, stored
                ' as 85 in the example.
                .Top = 0.17 * mainMargin * 2 + pnlheight
                .Left = 0.5 * mainMargin
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With
            'ChkMemory
            'CheckBox needs more space than Label to fit the space on both sides (margin)
            parentform.Lbltest.Text = PRFrmMain.MnuLng(13)
            ' Keeps the largest caption width seen so far; the final value sizes all six
            ' checkboxes together further down.
            If minwidth < parentform.Lbltest.Width Then minwidth = parentform.Lbltest.Width
            With parentform.ChkMemory
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Top = (pnlheight - .Height) / 2
                .Left = 0.2 * mainMargin
                .Text = PRFrmMain.MnuLng(13)
            End With
            '_pnlcount
            With parentform.PnlCounter
                .Height = pnlheight
                .Width = pnlwidth
                .Top = 0.17 * mainMargin * 3 + pnlheight * 2
                .Left = 0.5 * mainMargin
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With
            'ChkCounter
            'CheckBox needs more space than Label to fit the space on both sides (margin)
            parentform.Lbltest.Text = PRFrmMain.IniLng(48)
            If minwidth < parentform.Lbltest.Width Then minwidth = parentform.Lbltest.Width
            With parentform.ChkCounter
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Top = (pnlheight - .Height) / 2
                .Left = 0.2 * mainMargin
                .Text = PRFrmMain.IniLng(48)
            End With
            '_pnllanguage
            With parentform.PnlLanguage
                .Height = pnlheight
                .Width = pnlwidth
                .Top = 0.17 * mainMargin * 4 + pnlheight * 3
                .Left = 0.5 * mainMargin
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With
            'ChkLanguage
            'CheckBox needs more space than Label to fit the space on both sides (margin)
            parentform.Lbltest.Text = PRFrmMain.DeviceLng(10)
            If minwidth < parentform.Lbltest.Width Then minwidth = parentform.Lbltest.Width
            With parentform.ChkLanguage
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Top = (pnlheight - .Height) / 2
                .Left = 0.2 * mainMargin
                .Text = PRFrmMain.DeviceLng(10)
            End With
            'CboLanguage
            parentform.Lbltest.Text = "QUATENO GMBH        "
            With parentform.CboLanguage
                .Top = (pnlheight - .Height) / 2
                .Width = prFrmEndcheck.Lbltest.Width
                ' Right-aligns the combo 0.2 margin inside the row panel, at 790 - 14 - width in
                ' the example.
                .Left = pnlwidth - (0.2 * mainMargin) - .Width
            End With

            '_pnlserial
            With parentform.PnlSerial
                .Height = pnlheight
                .Width = pnlwidth
                .Top = 0.17 * mainMargin * 5 + pnlheight * 4
                .Left = 0.5 * mainMargin
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With
            'ChkSerial
            'CheckBox needs more space than Label to fit the space on both sides (margin)
            parentform.Lbltest.Text = PRFrmMain.ServiceLng(29) & " (" & PRFrmMain.DeviceLng(8) & " / " & PRFrmMain.ServiceLng(46) & ") "
            If minwidth < parentform.Lbltest.Width Then minwidth = parentform.Lbltest.Width
            With parentform.ChkSerial
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Top = (pnlheight - .Height) / 2
                .Left = 0.2 * mainMargin
                .Text = PRFrmMain.ServiceLng(29) & " (" & PRFrmMain.DeviceLng(8) & " / " & PRFrmMain.ServiceLng(46) & ") "
            End With
            'TxtSerial1() / Separtor / TxtSerial2()
            With parentform
                ' The serial boxes take their height and width from CboLanguage, so the combo must
                ' be sized before this block.
                .TxtSerial1.Height = .CboLanguage.Height
                .TxtSerial2.Height = .CboLanguage.Height
                .TxtSerial1.Top = (pnlheight - .TxtSerial1.Height) / 2
                .TxtSerial2.Top = (pnlheight - .TxtSerial2.Height) / 2
                .LblSeparate.Top = (pnlheight - .LblSeparate.Height) / 2
                .TxtSerial1.Width = .CboLanguage.Width
                .TxtSerial2.Width = .CboLanguage.Width
                ' TxtSerial2 is placed first at the right edge, then TxtSerial1 0.3 margin to its
                ' left. LblSeparate is centered in that gap: with margin 70 the gap is 21, so the
                ' label's left is TxtSerial2.Left - 10.5 - half the label width.
                .TxtSerial2.Left = pnlwidth - (0.2 * mainMargin) - .TxtSerial2.Width
                .TxtSerial1.Left = .TxtSerial2.Left - (0.3 * mainMargin) - .TxtSerial1.Width
                .LblSeparate.Left = .TxtSerial2.Left - (.TxtSerial2.Left - .TxtSerial1.Left - .TxtSerial1.Width) / 2 - (.LblSeparate.Width / 2)
                .LblSeparate.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With

            '_pnlintro
            With parentform.PnlIntro
                ' The intro row is 1.5 rows tall to hold two stacked lines. Its bottom in the
                ' example is 71.4 + 305 + 91.5 = 467.9, inside the 490 items height.
                .Height = pnlheight * 1.5
                .Width = pnlwidth
                .Top = 0.17 * mainMargin * 6 + pnlheight * 5
                .Left = 0.5 * mainMargin
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            End With
            'ChkIntro
            'CheckBox needs more space than Label to fit the space on both sides (margin)
            parentform.Lbltest.Text = PRFrmMain.DeviceLng(17)
            If minwidth < parentform.Lbltest.Width Then minwidth = parentform.Lbltest.Width
            With parentform.ChkIntro
                .BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                .Top = (pnlheight * 1.5 - .Height) / 2
                .Left = 0.2 * mainMargin
                .Text = PRFrmMain.DeviceLng(17)
            End With
            'CboIntroText
            With parentform.CboIntroText
                ' CboIntroText and TxtIntro1 form the upper of two stacked lines, centered as a
                ' pair in the intro row; TxtIntro2 starts at the row's midline below them.
                .Top = (pnlheight * 1.5 - (.Height * 2)) / 2
                .Width = prFrmEndcheck.CboLanguage.Width
                .Left = pnlwidth - (0.2 * mainMargin) - .Width
            End With
            'TxtIntro1 / TxtIntro2
            With parentform
                .TxtIntro1.Height = prFrmEndcheck.CboIntroText.Height
                .TxtIntro1.Top = (pnlheight * 1.5 - (prFrmEndcheck.CboIntroText.Height * 2)) / 2
                .TxtIntro1.Width = prFrmEndcheck.CboLanguage.Width
                ' The intro text boxes align with TxtSerial1, so the serial layout must run before
                ' this.
                .TxtIntro1.Left = prFrmEndcheck.TxtSerial1.Left
                .TxtIntro2.Height = prFrmEndcheck.CboIntroText.Height
                .TxtIntro2.Top = pnlheight * 1.5 / 2
                .TxtIntro2.Width = prFrmEndcheck.CboLanguage.Width
                .TxtIntro2.Left = prFrmEndcheck.TxtSerial1.Left
            End With

            '_Checkboxes
            'Ajust all checkboxes to the same length
            parentform.ChkFactory.Width = minwidth + (0.3 * mainMargin)
            parentform.ChkMemory.Width = minwidth + (0.3 * mainMargin)
            parentform.ChkCounter.Width = minwidth + (0.3 * mainMargin)
            parentform.ChkLanguage.Width = minwidth + (0.3 * mainMargin)
            parentform.ChkSerial.Width = minwidth + (0.3 * mainMargin)
            parentform.ChkIntro.Width = minwidth + (0.3 * mainMargin)
            '_Buttons
            'Ajust all buttons to length of longest text
            'get size of longest text
            parentform.Lbltest.Text = PRFrmMain.MnuLng(2)
            sizeitem = parentform.Lbltest.Width
            parentform.Lbltest.Text = PRFrmMain.BtnLng(0)
            If sizeitem < parentform.Lbltest.Width Then sizeitem = parentform.Lbltest.Width
            ' Both buttons are three times as wide as the wider of their two captions.
            parentform.BtnClose.Width = sizeitem * 3
            parentform.BtnSend.Width = sizeitem * 3
            'get heigth
            If (mainMargin / 2) > prFrmEndcheck.CboLanguage.Height Then
                parentform.BtnClose.Height = mainMargin / 2
                parentform.BtnSend.Height = mainMargin / 2
            Else
                parentform.BtnClose.Height = parentform.CboLanguage.Height
                parentform.BtnSend.Height = parentform.CboLanguage.Height
            End If
            parentform.BtnClose.Text = PRFrmMain.MnuLng(2)
            parentform.BtnSend.Text = PRFrmMain.BtnLng(0)
            ' The buttons sit side by side, centered on the dialog's midline with 0.2 margin on
            ' each side of it; their Top is not set here.
            parentform.BtnClose.Left = (parentform.Width / 2) - parentform.BtnClose.Width - (0.2 * mainMargin)
            parentform.BtnSend.Left = (parentform.Width / 2) + (0.2 * mainMargin)

            'Update all combos
            EndcheckUpdateDisplayData()

            'Set chosen view options in array
            If parentform.ChkFactory.Checked = True Then
                parentform.EndcheckOptions(EndcheckSteps.Para) = True
            Else
                parentform.EndcheckOptions(EndcheckSteps.Para) = False
            End If
            If parentform.ChkMemory.Checked = True Then
                parentform.EndcheckOptions(EndcheckSteps.Memory) = True
            Else
                parentform.EndcheckOptions(EndcheckSteps.Memory) = False
            End If
            If parentform.ChkCounter.Checked = True Then
                parentform.EndcheckOptions(EndcheckSteps.TimeCounters) = True
            Else
                parentform.EndcheckOptions(EndcheckSteps.TimeCounters) = False
            End If
            If parentform.ChkLanguage.Checked = True Then
                parentform.EndcheckOptions(EndcheckSteps.Language) = True
            Else
                parentform.EndcheckOptions(EndcheckSteps.Language) = False
            End If
            If parentform.ChkSerial.Checked = True Then
                parentform.EndcheckOptions(EndcheckSteps.SerialNumber) = True
            Else
                parentform.EndcheckOptions(EndcheckSteps.SerialNumber) = False
            End If
            If parentform.ChkIntro.Checked = True Then
                parentform.EndcheckOptions(EndcheckSteps.IntroText) = True
            Else
                parentform.EndcheckOptions(EndcheckSteps.IntroText) = False
            End If

            parentform.PnlBase.Visible = True

            ' Set last, so IsInitialized stays unchanged if any step above throws.
            parentform.IsInitialized = True

        Catch ex As Exception
            ' Exceptions are only reported when Debugvar is True; otherwise the layout stops at
            ' the failing step without notice.
            If Debugvar = True Then Call ErrorMessage("DesignViewEndcheck, " & ex.ToString, "AutoCPAP.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Decodes eight alarm bits from the realtime values into BinVal, low bit first. Example: a
    ''' value of 12 (binary 00001100) sets BinVal(2) and BinVal(3), so the result is 1.
    ''' </summary>
    Public Overridable Function ReturnTherapyRunningState() As Integer
        'Return values 
        '0 ... OK, therapy not running
        '1 ... therapy is running/a alarm is running
        '2 ... Problems with the communication
        Dim BinVal(7) As Byte
        Dim i As Int32

        Try
            ' The default result 0 holds when data was read and none of bits 2 to 5 is set.
            ReturnTherapyRunningState = 0

            If GetRealtimeDataRCI() Then
                ' When PrSWVersion is 1.502 or higher the alarm bits come from CurrentValues(2);
                ' below that they come from CurrentValues(1).
                If PrSWVersion >= 1.502F Then
                    For i = 0 To 7                                  '8 Bit for alarm states
                        ' The source element is divided in place, so after the loop it holds the
                        ' value shifted right by eight bits.
                        BinVal(i) = CurrentValues(2) Mod 2          'BinVal
                        CurrentValues(2) = CurrentValues(2) \ 2
                    Next
                Else
                    For i = 0 To 7                                  '8 Bit for alarm states
                        BinVal(i) = (CurrentValues(1) Mod 2)            'BinVal
                        CurrentValues(1) = CurrentValues(1) \ 2
                    Next
                End If
                ' Any one of bits 2 to 5 counts as therapy running.
                If BinVal(2) = 1 Or BinVal(3) = 1 Or BinVal(4) = 1 Or _
                BinVal(5) = 1 Then
                    ReturnTherapyRunningState = 1                   'A ventilation alarm means: therapy is running
                ElseIf BinVal(4) = 0 Then
                    ReturnTherapyRunningState = 0                   'no therapy running
                End If
            Else                                                    'communication has failed
                ' A failed realtime read shows a message to the user before returning 2.
                MsgBox(PRFrmMain.IniLng(8), MsgBoxStyle.Exclamation, ProgName)
                ReturnTherapyRunningState = 2
            End If
        Catch ex As Exception
            If Debugvar = True Then Call ErrorMessage("ReturnTherapyRunningState, " & ex.ToString, "AutoCPAP.vb")
            ' Any exception also yields 2.
            ReturnTherapyRunningState = 2
        End Try
    End Function

    ''' <summary>
    ''' Stops the blower. A running therapy is switched off and then the auto state is restored.
    ''' Otherwise Autotrend is turned off. Returns False when a parameter send fails or an error occurs.
    ''' </summary>
    Public Function TurbineOFF() As Boolean
        'switch off Turbine via RCI
        'switch off via therapy off (current (02.10.2013) therapy off via rci is not possible. No answer comes
        '-------------------------------------------------------------------------------
        'Local variables
        '---------------
        Dim lNewValue As Long
        Dim StartState As Integer
        '___________________________________________________________________

        Try
            TurbineOFF = True
            ' The saved AutoState value picks the path: 1 means therapy is on. On the other path
            ' TurbineOnOff(0) is called, and the return value stays True whatever it does.
            StartState = devicepara(ParaNames.AutoState).Saved
            'start state = 1 -> on
            If StartState = 1 Then                                  'therapy off
                'turn off therapy
                lNewValue = 0                                       'auto state
                ' AutoState 0 is staged and sent with TurbineOff True, which also forces
                ' ParaSend(15) to 0 in the sent block.
                saveParaChanges(ParaNames.AutoState, lNewValue)
                TurbineOFF = EndcheckSendParameters(True)                                'Parameter to device

            Else                                                    'therapy is not running
                'change to apnoea state 0 ->switch of Autotrend
                TurbineOnOff(0)                                     'Autotrend off
            End If
            ' Lets pending UI messages run between the two sends.
            Application.DoEvents()
            ' If the first send fails, the function returns False without restoring AutoState.
            If Not TurbineOFF Then Exit Function                    'set parameter failed
            If StartState = 1 Then
                ' One second passes between the off block and the block that sets AutoState back
                ' to 1. This second send uses TurbineOff False, so ParaSend(15) keeps the value
                ' WriteParaSend gives it.
                Thread.Sleep(1000)
                lNewValue = 1                                       'auto state
                saveParaChanges(ParaNames.AutoState, lNewValue)
                TurbineOFF = EndcheckSendParameters(False)          'Parameter to device
            End If

        Catch ex As Exception
            If Debugvar = True Then Call ErrorMessage("TurbineOFF, " & ex.ToString, "AutoCPAP.vb")
            TurbineOFF = False
        End Try
    End Function

    ''' <summary>
    ''' Builds the outgoing parameter block and writes it to the device as block 16. It returns
    ''' False on a nonzero result from WriteData or on an exception.
    ''' </summary>
    Public Function EndcheckSendParameters(ByVal TurbineOff As Boolean) As Boolean
        EndcheckSendParameters = True
        Try
            ' IniParaSend runs before WriteParaSend, and the override at index 15 comes after both
            ' so it is not overwritten.
            IniParaSend()
            WriteParaSend()
            If TurbineOff Then ParaSend(15) = 0 ' switches to 0

            ' The WriteData result is converted to Long. 0 means success; any other value is shown
            ' in the message and makes the function return False.
            Dim iblocknr As Long = CType(DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16)), Long) 'Send data to device 
            If iblocknr <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & iblocknr & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), _
                       MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ProgName)
                EndcheckSendParameters = False
            End If


        Catch ex As Exception
            If Debugvar = True Then Call ErrorMessage("EndcheckSendParameters, " & ex.ToString, "AutoTREND.vb")
            EndcheckSendParameters = False
        End Try
    End Function

#End Region
End Class
