' Builds the endcheck window and provides the helpers that stop therapy during the endcheck.
' DesignViewEndcheck sizes the window from the main form. It stacks six option panels vertically,
' each with a checkbox. A hidden label, Lbltest, is used to measure caption widths so that all
' checkboxes and buttons get matching sizes. At the end it copies the checkbox states into
' EndcheckOptions. ReturnTherapyRunningState decodes status bits from realtime data. TurbineOFF
' either calls TurbineOnOff(0) or, when the saved auto state is 1, sends the parameters twice
' through EndcheckSendParameters. The first send has the auto state cleared and the second
' restores it one second later.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Threading
Imports VB = Microsoft.VisualBasic

Partial Public Class FlexTREND1700
    Inherits ObdeRa.Device
	
	#Region "Endcheck"
    ''' <summary>
    ''' Endcheck window definiton and preparation
    ''' </summary>
    ''' <remarks></remarks>
    Public Overridable Sub DesignViewEndcheck()
        ' The window gets 70% of the main form's height and 80% of its width, centred within those
        ' dimensions. For a main form 1000 high and 1200 wide, the window is 700 by 960, with Top
        ' (1000-700)/2 = 150 and Left (1200-960)/2 = 120.
        Try
            With Deklarationen.prFrmEndcheck
                .Height = Deklarationen.PRFrmMain.Height * 0.7
                .Width = Deklarationen.PRFrmMain.Width * 0.8
                .Left = (Deklarationen.PRFrmMain.Width - .Width) / 2
                .Top = (Deklarationen.PRFrmMain.Height - .Height) / 2

                Dim lngBorder As Integer            'border for the parts of endcheck window
                Dim lngMax As Integer               'width of longest text
                Dim lngPnlH As Integer              'current start high of panel
                Dim lngPnlW As Integer              'width of panel
                ' Every margin and gap below is a multiple of lngBorder, which is 10% of the
                ' window height. A height of 700 gives 70. The result is assigned to an Integer,
                ' so fractional products are rounded.
                lngBorder = 0.1 * .Height

                With .PnlBase : .BorderStyle = BorderStyle.FixedSingle
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Top = 0
                    .Left = 0
                    .Height = Deklarationen.prFrmEndcheck.Height
                    .Width = Deklarationen.prFrmEndcheck.Width
                End With

                With .PnlHeadline : .BorderStyle = BorderStyle.None
                    .Top = 0.5 * lngBorder
                    .Left = lngBorder
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                End With

                With .LblHeadline
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                    .Top = 0
                    .Left = 0
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(47)
                End With
                ' The headline panel copies the size of the autosized label, so this must run
                ' after the label text is set.
                .PnlHeadline.Width = .LblHeadline.Width
                .PnlHeadline.Height = .LblHeadline.Height

                With .PnlItems : .BackColor = Deklarationen.PRFrmMain.BackColor
                    .BorderStyle = BorderStyle.Fixed3D
                    .Top = 1.5 * lngBorder
                    .Left = lngBorder
                    .Width = Deklarationen.prFrmEndcheck.Width - 2 * lngBorder
                    .Height = Deklarationen.prFrmEndcheck.Height - 3 * lngBorder
                    ' The divisor 6.5 leaves room for five single-height panels plus the
                    ' 1.5-height intro panel. Subtracting 0.2 border per panel leaves room for the
                    ' 0.17-border gaps between them. With an item panel 490 high and a border of
                    ' 70: 490/6.5 = 75.4, minus 14, gives 61. lngPnlW leaves a half-border margin
                    ' on each side.
                    lngPnlH = .Height / 6.5 - 0.2 * lngBorder
                    lngPnlW = .Width - lngBorder

                End With

                'factory setting
                With .PnlFactory
                    .Height = lngPnlH
                    .Width = lngPnlW
                    .Top = 0.17 * lngBorder
                    .Left = 0.5 * lngBorder
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                ' Lbltest is only a measuring tool: its text is set and its Width read back.
                ' lngMax restarts here and keeps the widest checkbox caption across the six
                ' panels.
                .Lbltest.Text = Deklarationen.PRFrmMain.ServiceLng(8)
                lngMax = .Lbltest.Width
                With .ChkFactory
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .Top = (lngPnlH - .Height) / 2
                    .Left = 0.2 * lngBorder
                    .Text = Deklarationen.PRFrmMain.ServiceLng(8)
                End With

                'memory state
                With .PnlMemory
                    .Height = lngPnlH
                    .Width = lngPnlW
                    ' Panel n (counting from 1) sits at 0.17*border*n + lngPnlH*(n-1). With a
                    ' border of 70 and a panel height of 61, this second panel starts at 23.8 + 61
                    ' = 84.8, stored as 85.
                    .Top = 0.17 * lngBorder * 2 + lngPnlH
                    .Left = 0.5 * lngBorder
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                .Lbltest.Text = Deklarationen.PRFrmMain.MnuLng(13)
                If lngMax < .Lbltest.Width Then lngMax = .Lbltest.Width
                With .ChkMemory
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .Top = (lngPnlH - .Height) / 2
                    .Left = 0.2 * lngBorder
                    .Text = Deklarationen.PRFrmMain.MnuLng(13)
                End With

                'counters
                With .PnlCounter
                    .Height = lngPnlH
                    .Width = lngPnlW
                    .Top = 0.17 * lngBorder * 3 + lngPnlH * 2
                    .Left = 0.5 * lngBorder
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                .Lbltest.Text = Deklarationen.PRFrmMain.IniLng(48)
                If lngMax < .Lbltest.Width Then lngMax = .Lbltest.Width
                With .ChkCounter
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .Top = (lngPnlH - .Height) / 2
                    .Left = 0.2 * lngBorder
                    .Text = Deklarationen.PRFrmMain.IniLng(48)
                End With

                'language
                With .PnlLanguage
                    .Height = lngPnlH
                    .Width = lngPnlW
                    .Top = 0.17 * lngBorder * 4 + lngPnlH * 3
                    .Left = 0.5 * lngBorder
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                .Lbltest.Text = Deklarationen.PRFrmMain.DeviceLng(10)
                If lngMax < .Lbltest.Width Then lngMax = .Lbltest.Width
                With .ChkLanguage
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .Top = (lngPnlH - .Height) / 2
                    .Left = 0.2 * lngBorder
                    .Text = Deklarationen.PRFrmMain.DeviceLng(10)
                End With
                ' A fixed sample text sets the combo width. The serial text boxes, intro combo and
                ' intro text boxes all copy this width, so changing the sample resizes them too.
                .Lbltest.Text = "QUATENO GMBH        "
                With .CboLanguage
                    .Top = (lngPnlH - .Height) / 2
                    ' Lbltest now holds the sample text, so this width is the sample's width, not
                    ' a caption width.
                    .Width = Deklarationen.prFrmEndcheck.Lbltest.Width
                    .Left = lngPnlW - 0.2 * lngBorder - .Width
                End With

                'serial number
                With .PnlSerial
                    .Height = lngPnlH
                    .Width = lngPnlW
                    .Top = 0.17 * lngBorder * 5 + lngPnlH * 4
                    .Left = 0.5 * lngBorder
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                .Lbltest.Text = Deklarationen.PRFrmMain.ServiceLng(29) & " (" & Deklarationen.PRFrmMain.DeviceLng(8) & " / " & Deklarationen.PRFrmMain.ServiceLng(46) & ") "
                If lngMax < .Lbltest.Width Then lngMax = .Lbltest.Width
                With .ChkSerial
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .Top = (lngPnlH - .Height) / 2
                    .Left = 0.2 * lngBorder
                    .Text = Deklarationen.PRFrmMain.ServiceLng(29) & " (" & Deklarationen.PRFrmMain.DeviceLng(8) & " / " & Deklarationen.PRFrmMain.ServiceLng(46) & ") "
                End With
                ' The serial text boxes take their height and width from the language combo and
                ' are centred vertically in the panel. TxtSerial2 is right-aligned like the combo,
                ' and TxtSerial1 sits 0.3 border to its left.
                .TxtSerial1.Height = .CboLanguage.Height
                .TxtSerial2.Height = .CboLanguage.Height
                .TxtSerial1.Top = (lngPnlH - .TxtSerial1.Height) / 2
                .TxtSerial2.Top = (lngPnlH - .TxtSerial2.Height) / 2
                .LblSeparate.Top = (lngPnlH - .LblSeparate.Height) / 2
                .TxtSerial1.Width = .CboLanguage.Width
                .TxtSerial2.Width = .CboLanguage.Width
                .TxtSerial2.Left = lngPnlW - 0.2 * lngBorder - .TxtSerial2.Width
                .TxtSerial1.Left = .TxtSerial2.Left - 0.3 * lngBorder - .TxtSerial1.Width
                ' The gap between the two boxes is TxtSerial2.Left - TxtSerial1.Left -
                ' TxtSerial1.Width, which equals 0.3 border. The separator label is centred at
                ' half that gap to the left of TxtSerial2. With a border of 70 the gap is 21, so
                ' the label's centre is 10.5 left of TxtSerial2.
                .LblSeparate.Left = .TxtSerial2.Left - (.TxtSerial2.Left - .TxtSerial1.Left - .TxtSerial1.Width) / 2 - .LblSeparate.Width / 2
                .LblSeparate.BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

                'intro
                With .PnlIntro
                    ' The intro panel is 1.5 panel heights so it can hold two rows. The combo and
                    ' TxtIntro1 fill the upper row, and TxtIntro2 starts at the vertical middle.
                    .Height = lngPnlH * 1.5
                    .Width = lngPnlW
                    .Top = 0.17 * lngBorder * 6 + lngPnlH * 5
                    .Left = 0.5 * lngBorder
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                .Lbltest.Text = Deklarationen.PRFrmMain.DeviceLng(17)
                If lngMax < .Lbltest.Width Then lngMax = .Lbltest.Width
                With .ChkIntro
                    .BackColor = ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .Top = (lngPnlH * 1.5 - .Height) / 2
                    .Left = 0.2 * lngBorder
                    .Text = Deklarationen.PRFrmMain.DeviceLng(17)
                End With
                With .CboIntroText
                    .Top = (lngPnlH * 1.5 - .Height * 2) / 2
                    .Width = Deklarationen.prFrmEndcheck.CboLanguage.Width
                    .Left = lngPnlW - 0.2 * lngBorder - .Width
                End With
                With .TxtIntro1
                    .Height = Deklarationen.prFrmEndcheck.CboIntroText.Height
                    .Top = (lngPnlH * 1.5 - Deklarationen.prFrmEndcheck.CboIntroText.Height * 2) / 2
                    .Width = Deklarationen.prFrmEndcheck.CboLanguage.Width
                    ' The intro text boxes align with TxtSerial1, so the serial layout above must
                    ' already be done.
                    .Left = Deklarationen.prFrmEndcheck.TxtSerial1.Left
                End With
                With .TxtIntro2
                    .Height = Deklarationen.prFrmEndcheck.CboIntroText.Height
                    .Top = lngPnlH * 1.5 / 2
                    .Width = Deklarationen.prFrmEndcheck.CboLanguage.Width
                    .Left = Deklarationen.prFrmEndcheck.TxtSerial1.Left
                End With

                'equate width of checkboxes for design purpose
                .ChkFactory.Width = lngMax + 0.3 * lngBorder
                .ChkMemory.Width = lngMax + 0.3 * lngBorder
                .ChkCounter.Width = lngMax + 0.3 * lngBorder
                .ChkLanguage.Width = lngMax + 0.3 * lngBorder
                .ChkSerial.Width = lngMax + 0.3 * lngBorder
                .ChkIntro.Width = lngMax + 0.3 * lngBorder

                'prepare of buttons
                .Lbltest.Text = Deklarationen.PRFrmMain.MnuLng(2)
                ' Both buttons become three times the wider of their two captions. Their height is
                ' half a border or the combo height, whichever is larger.
                lngMax = .Lbltest.Width
                .Lbltest.Text = Deklarationen.PRFrmMain.BtnLng(0)
                If lngMax < .Lbltest.Width Then lngMax = .Lbltest.Width
                .BtnClose.Width = lngMax * 3
                .BtnSend.Width = lngMax * 3
                If 0.5 * lngBorder > Deklarationen.prFrmEndcheck.CboLanguage.Height Then
                    .BtnClose.Height = 0.5 * lngBorder
                    .BtnSend.Height = 0.5 * lngBorder
                Else
                    .BtnClose.Height = .CboLanguage.Height
                    .BtnSend.Height = .CboLanguage.Height
                End If
                .BtnClose.Text = Deklarationen.PRFrmMain.MnuLng(2)
                .BtnSend.Text = Deklarationen.PRFrmMain.BtnLng(0)
                ' Here .Width is the window's width. The buttons sit symmetrically about the
                ' centre with a 0.4-border gap between them.
                .BtnClose.Left = .Width / 2 - .BtnClose.Width - 0.2 * lngBorder
                .BtnSend.Left = .Width / 2 + 0.2 * lngBorder

                'section to write the options in an array for easy access
                EndcheckUpdateDisplayData()
                If .ChkFactory.Checked Then .EndcheckOptions(EndcheckSteps.Para) = True Else .EndcheckOptions(EndcheckSteps.Para) = False
                If .ChkMemory.Checked Then .EndcheckOptions(EndcheckSteps.Memory) = True Else .EndcheckOptions(EndcheckSteps.Memory) = False
                If .ChkCounter.Checked Then .EndcheckOptions(EndcheckSteps.TimeCounters) = True Else .EndcheckOptions(EndcheckSteps.TimeCounters) = False
                If .ChkLanguage.Checked Then .EndcheckOptions(EndcheckSteps.Language) = True Else .EndcheckOptions(EndcheckSteps.Language) = False
                If .ChkSerial.Checked Then .EndcheckOptions(EndcheckSteps.SerialNumber) = True Else .EndcheckOptions(EndcheckSteps.SerialNumber) = False
                If .ChkIntro.Checked Then .EndcheckOptions(EndcheckSteps.IntroText) = True Else .EndcheckOptions(EndcheckSteps.IntroText) = False


                .PnlBase.Visible = True

                ' IsInitialized is reached only if no exception occurred during the layout.
                .IsInitialized = True
            End With
        Catch ex As Exception
            ' Exceptions are swallowed; a message appears only when Debugvar is set.
            If Debugvar Then ErrorMessage("DesignViewEndcheck, " & ex.ToString, "AutoCPAP.vb")
        End Try
    End Sub

    'Routine return the therapy state of the connected device
    'returns 0 = off, 1 = on, 2 = error during read out
    Public Overridable Function ReturnTherapyRunningState() As Integer
        ' Returns 0 when no monitored status bit is set, 1 when any of bits 2 to 5 is set, and 2
        ' on a read failure or exception.
        Try
            Dim lngTempCount As Integer         'temorary count variable
            Dim lngByte(7) As Byte              'collects corrisponding byte 
            'init state
            ReturnTherapyRunningState = 0

            'get rci data from device
            If GetRealtimeDataRCI() Then

                'conversion from real time values to shown values
                'device specific
                If PrSWVersion >= 1.502F Then
                    ' The loop splits the low eight bits of the status value into lngByte, least
                    ' significant bit first. Software 1.502 or later uses CurrentValues(2); older
                    ' versions use CurrentValues(1). The loop overwrites that element, leaving it
                    ' shifted right by eight bits. For example, 20 (binary 10100) yields
                    ' lngByte(2) = 1 and lngByte(4) = 1.
                    For lngTempCount = 0 To 7
                        lngByte(lngTempCount) = CurrentValues(2) Mod 2
                        CurrentValues(2) = CurrentValues(2) \ 2
                    Next lngTempCount
                Else
                    'first byte
                    For lngTempCount = 0 To 7
                        lngByte(lngTempCount) = CurrentValues(1) Mod 2
                        CurrentValues(1) = CurrentValues(1) \ 2
                    Next lngTempCount
                End If

                ' The ElseIf is reached only when bits 2 to 5 are all 0, so the result stays 0 as
                ' initialised. With the value 20 traced above, bits 2 and 4 are set and the result
                ' is 1.
                If lngByte(2) = 1 Or lngByte(3) = 1 Or lngByte(4) = 1 Or lngByte(5) = 1 Then
                    ReturnTherapyRunningState = 1
                ElseIf lngByte(4) = 0 Then
                    ReturnTherapyRunningState = 0
                End If
            Else
                ' A failed realtime read shows a warning and returns 2, the same value the Catch
                ' block returns.
                MsgBox(PRFrmMain.IniLng(8), MsgBoxStyle.Exclamation, ProgName)
                ReturnTherapyRunningState = 2
                Exit Function
            End If
        Catch ex As Exception
            If Debugvar Then ErrorMessage("ReturnTherapyRunningState, " & ex.ToString, "AutoCPAP.vb")
            ReturnTherapyRunningState = 2
        End Try
    End Function

    'routine to turn off turbine during endcheck process
    'return false, there is an comm, error and set turbine always off is not in device parameter
    Public Function TurbineOFF() As Boolean
        Try
            ' The result starts as True. It only becomes False through EndcheckSendParameters or
            ' an exception; the TurbineOnOff(0) branch never changes it.
            TurbineOFF = True

            ' Turning the turbine off takes two paths. With a saved auto state of 1, the state is
            ' set to 0 and the parameters are sent with ParaSend(15) forced to 0. With any other
            ' state, TurbineOnOff(0) is called directly.
            Dim lngAutoState As Integer = DevicePara(ParaNames.AutoState).Saved
            If lngAutoState = 1 Then
                'set of auto state is cancelled, then turbine is set on normal pressure
                'if set off is stop therapy
                Dim lngValue As Long = 0
                saveParaChanges(ParaNames.AutoState, lngValue)
                TurbineOFF = EndcheckSendParameters(True)
            Else
                'turbine can only be turned off if there is no parameter set
                'with change active status
                'autostreet, ring adjust etc. 
                TurbineOnOff(0)
            End If
            ' DoEvents lets pending window messages run before the result is checked and the
            ' one-second wait begins.
            Application.DoEvents()

            'TurbineOnOff return false, stop all other activity
            If Not TurbineOFF Then Exit Function

            'wait for 1s  before reset
            If lngAutoState = 1 Then
                ' Sleep blocks the calling thread for one second between the two parameter sends.
                ' The saved auto state is then set back to 1 and sent without the ParaSend(15)
                ' override. The function returns the result of this second send.
                Thread.Sleep(1000)
                Dim lngValue As Long = 1
                saveParaChanges(ParaNames.AutoState, lngValue)
                'set parameter with false to prevent the activaiton of actstate timer 
                'status will be reseted at this place
                TurbineOFF = EndcheckSendParameters(False)
            End If
        Catch ex As Exception
            If Debugvar Then ErrorMessage("TurbineOFF, " & ex.ToString, "AutoCPAP.vb")
            TurbineOFF = False
        End Try
    End Function

    'control ventilation parameter for endcheck
    'return false, there is an comm, error. therapy is stoped
    Public Function EndcheckSendParameters(ByVal TurbineOff As Boolean) As Boolean
        ' Each call rebuilds the send buffer: IniParaSend runs first, then WriteParaSend fills it.
        ' The buffer is written as block 16 through the port communication object, using the block
        ' number the device handle gives for 16.
        Try
            EndcheckSendParameters = True

            'initialized ipap and epap values
            IniParaSend()

            'delivers ventilation parameter to break system
            WriteParaSend()

            'switch off auto state
            If TurbineOff Then
                ' The override comes after WriteParaSend so the buffer builders cannot overwrite
                ' it. Only the transmitted buffer changes; DevicePara is left untouched.
                ParaSend(15) = 0
            End If

            'write settings in device
            Dim lngTempLong As Long = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
            ' A nonzero return from WriteData is an error code. It is shown inside the localized
            ' warning text, and the function returns False.
            If lngTempLong <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & lngTempLong & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                EndcheckSendParameters = False
                Exit Function
            End If
        Catch ex As Exception
            ' Any exception also yields False; a message appears only when Debugvar is set.
            EndcheckSendParameters = False
            If Debugvar Then ErrorMessage("EndcheckSendParameters, " & ex.ToString, "AutoTREND.vb")
            EndcheckSendParameters = False
        End Try
    End Function
    #End Region

End Class
