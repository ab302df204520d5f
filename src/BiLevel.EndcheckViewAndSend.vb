' Lays out the end-check dialog of a bi-level device from the main form's size, fills the six
' option rows and the close/send buttons, then copies each row's check-box state into
' EndcheckOptions. Every distance on the dialog is derived from FrameDist, a tenth of the dialog
' height, so the layout scales with the main window. A second method reads realtime values and
' decodes one status byte into a running/not running/read-failed code. A third fills the ParaSend
' buffer, pauses, writes it through the port-communication singleton and can then switch the
' turbine off.
Imports ObdeRa.devicelog

Partial Public Class BiLevel
    Inherits Device

    ''' <summary>
    ''' Builds the whole layout in one pass and ends by setting IsInitialized. Order matters: each
    ''' row's caption is measured before the shared check-box width is applied, and the serial boxes
    ''' are placed before the intro boxes that align to them.
    ''' </summary>
    Public Overridable Sub DesignViewEndcheck()

        Try

            With Deklarationen.prFrmEndcheck

                ' Example: a 1000 x 800 main form gives a 560 high, 800 wide dialog with Left =
                ' (1000 - 800) / 2 = 100 and Top = (800 - 560) / 2 = 120. The centring uses only
                ' the main form's dimensions.
                .Height = PRFrmMain.Height * 0.7
                .Width = PRFrmMain.Width * 0.8
                .Left = (PRFrmMain.Width - .Width) / 2
                .Top = (PRFrmMain.Height - .Height) / 2

                ' With a 560 high dialog, FrameDist = 56. The Double result is converted to
                ' Integer here, and many later positions are fractions of it.
                Dim FrameDist As Integer = 0.1 * .Height
                '________________________________________________________________________________________
                'PnlBase
                '----------------------------------------------------------------------------------------
                With .PnlBase
                    .BorderStyle = BorderStyle.FixedSingle
                    .BackColor = PRFrmMain.BackColor
                    .Top = 0
                    .Left = 0
                    ' The base panel covers the whole dialog and stays hidden until the layout
                    ' finishes without an exception.
                    .Height = prFrmEndcheck.Height
                    .Width = prFrmEndcheck.Width
                End With

                '________________________________________________________________________________________
                'PnlHead
                '----------------------------------------------------------------------------------------
                With .PnlHeadline
                    .BorderStyle = BorderStyle.None
                    .Top = 0.5 * FrameDist
                    .Left = FrameDist
                    .BackColor = PRFrmMain.BackColor
                End With
                With .LblHeadline
                    .BackColor = PRFrmMain.BackColor
                    .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                    .Top = 0
                    .Left = 0
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(47)
                End With

                ' The headline panel takes its size from the auto-sized label, so this must come
                ' after the label text is assigned.
                .PnlHeadline.Width = .LblHeadline.Width
                .PnlHeadline.Height = .LblHeadline.Height

                '________________________________________________________________________________________
                'PnlItems
                '----------------------------------------------------------------------------------------
                With .PnlItems
                    .BackColor = PRFrmMain.BackColor
                    .BorderStyle = BorderStyle.Fixed3D
                    ' With FrameDist = 56 and an 800 x 560 dialog, the item panel starts at 84 and
                    ' is 688 wide and 392 high.
                    .Top = 1.5 * FrameDist
                    .Left = FrameDist
                    .Width = prFrmEndcheck.Width - 2 * FrameDist
                    .Height = prFrmEndcheck.Height - 3 * FrameDist
                End With

                ' The six rows are five normal rows plus one row 1.5 times as high, hence 6.5
                ' units. Example: 392 / 6.5 - 11.2 gives a row height of about 49, and PnlWidth =
                ' 688 - 56 = 632.
                Dim PnlHeight As Integer = prFrmEndcheck.PnlItems.Height / 6.5 - 0.2 * FrameDist
                Dim PnlWidth As Integer = prFrmEndcheck.PnlItems.Width - FrameDist

                Dim ItemWidth As Integer
                With .PnlFactory
                    'Höhe der Items inklusive Abstand
                    .Height = PnlHeight
                    .Width = PnlWidth
                    ' Row n (counting from 1) starts at 0.17 * FrameDist * n + PnlHeight * (n -
                    ' 1). The first row starts near 10, and the second at 19.04 + 49, about 68.
                    .Top = 0.17 * FrameDist
                    .Left = 0.5 * FrameDist
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                ' Lbltest works as a measuring label. Each caption is assigned to it and its
                ' reported width is read back, so ItemWidth ends up as the widest caption among
                ' the six rows.
                prFrmEndcheck.Lbltest.Text = PRFrmMain.ServiceLng(8)
                ItemWidth = prFrmEndcheck.Lbltest.Width
                With .ChkFactory
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    ' Centres the check box vertically within its row.
                    .Top = (PnlHeight - .Height) / 2
                    .Left = 0.2 * FrameDist
                    .Text = PRFrmMain.ServiceLng(8)
                End With
                'PnlMemory
                '----------------------------------------------------------------------------------------
                With .PnlMemory
                    .Height = PnlHeight
                    .Width = PnlWidth
                    .Top = 0.17 * FrameDist * 2 + PnlHeight
                    .Left = 0.5 * FrameDist
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                prFrmEndcheck.Lbltest.Text = PRFrmMain.MnuLng(13)
                If ItemWidth < prFrmEndcheck.Lbltest.Width Then ItemWidth = prFrmEndcheck.Lbltest.Width
                With .ChkMemory
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = (PnlHeight - .Height) / 2
                    .Left = 0.2 * FrameDist
                    .Text = PRFrmMain.MnuLng(13)
                End With
                'PnlCounter
                '----------------------------------------------------------------------------------------
                With .PnlCounter
                    .Height = PnlHeight
                    .Width = PnlWidth
                    .Top = 0.17 * FrameDist * 3 + PnlHeight * 2
                    .Left = 0.5 * FrameDist
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                prFrmEndcheck.Lbltest.Text = PRFrmMain.IniLng(48)
                If ItemWidth < prFrmEndcheck.Lbltest.Width Then ItemWidth = prFrmEndcheck.Lbltest.Width
                With .ChkCounter
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = (PnlHeight - .Height) / 2
                    .Left = 0.2 * FrameDist
                    .Text = PRFrmMain.IniLng(48)
                End With
                'PnlLanguage
                '----------------------------------------------------------------------------------------
                With .PnlLanguage
                    .Height = PnlHeight
                    .Width = PnlWidth
                    .Top = 0.17 * FrameDist * 4 + PnlHeight * 3
                    .Left = 0.5 * FrameDist
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                prFrmEndcheck.Lbltest.Text = PRFrmMain.DeviceLng(10)
                If ItemWidth < prFrmEndcheck.Lbltest.Width Then ItemWidth = prFrmEndcheck.Lbltest.Width
                With .ChkLanguage
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = (PnlHeight - .Height) / 2
                    .Left = 0.2 * FrameDist
                    .Text = PRFrmMain.DeviceLng(10)
                End With
                'CboLanguage
                '----------------------------------------------------------------------------------------
                prFrmEndcheck.Lbltest.Text = "SAMPLE MEDICAL CORP     "
                ' The combo width comes from measuring a fixed sample string, not the language
                ' list. The serial and intro text boxes reuse this width.
                With .CboLanguage

                    .Top = (PnlHeight - .Height) / 2
                    .Width = prFrmEndcheck.Lbltest.Width
                    ' Right-aligns the combo with a 0.2 * FrameDist margin. With 632 and FrameDist
                    ' 56, the right edge falls near 621.
                    .Left = PnlWidth - 0.2 * FrameDist - .Width

                End With
                'PnlSerial
                '----------------------------------------------------------------------------------------
                With .PnlSerial
                    .Height = PnlHeight
                    .Width = PnlWidth
                    .Top = 0.17 * FrameDist * 5 + PnlHeight * 4
                    .Left = 0.5 * FrameDist
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                prFrmEndcheck.Lbltest.Text = PRFrmMain.ServiceLng(29) & " (" & PRFrmMain.DeviceLng(8) & " / " & PRFrmMain.ServiceLng(46) & ") "
                If ItemWidth < prFrmEndcheck.Lbltest.Width Then ItemWidth = prFrmEndcheck.Lbltest.Width
                With .ChkSerial
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = (PnlHeight - .Height) / 2
                    .Left = 0.2 * FrameDist
                    .Text = PRFrmMain.ServiceLng(29) & " (" & PRFrmMain.DeviceLng(8) & " / " & PRFrmMain.ServiceLng(46) & ") "
                End With
                ' The serial boxes copy the combo's height and width so both rows line up on the
                ' right side.
                .TxtSerial1.Height = .CboLanguage.Height
                .TxtSerial2.Height = .CboLanguage.Height
                .TxtSerial1.Top = (PnlHeight - .TxtSerial1.Height) / 2
                .TxtSerial2.Top = (PnlHeight - .TxtSerial2.Height) / 2
                .LblSeparate.Top = (PnlHeight - .LblSeparate.Height) / 2
                .TxtSerial1.Width = .CboLanguage.Width
                .TxtSerial2.Width = .CboLanguage.Width
                ' TxtSerial2 sits at the right margin, and TxtSerial1 sits to its left with a 0.3
                ' * FrameDist gap (about 17 for FrameDist 56).
                .TxtSerial2.Left = PnlWidth - 0.2 * FrameDist - .TxtSerial2.Width
                .TxtSerial1.Left = .TxtSerial2.Left - 0.3 * FrameDist - .TxtSerial1.Width
                ' Centres the separator label in that gap. Its centre is TxtSerial2.Left minus
                ' half the gap, and half the label width is then subtracted.
                .LblSeparate.Left = .TxtSerial2.Left - (.TxtSerial2.Left - .TxtSerial1.Left - .TxtSerial1.Width) / 2 - .LblSeparate.Width / 2
                .LblSeparate.BackColor = ColorTranslator.FromOle(COLOR_PANEL)

                'PnlIntro
                '----------------------------------------------------------------------------------------
                With .PnlIntro
                    ' The last row is 1.5 rows high so that it can hold two stacked inputs.
                    .Height = PnlHeight * 1.5
                    .Width = PnlWidth
                    .Top = 0.17 * FrameDist * 6 + PnlHeight * 5
                    .Left = 0.5 * FrameDist
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                prFrmEndcheck.Lbltest.Text = PRFrmMain.DeviceLng(17)
                If ItemWidth < prFrmEndcheck.Lbltest.Width Then ItemWidth = prFrmEndcheck.Lbltest.Width
                With .ChkIntro
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = (PnlHeight * 1.5 - .Height) / 2
                    .Left = 0.2 * FrameDist
                    .Text = PRFrmMain.DeviceLng(17)
                End With
                With .CboIntroText
                    ' The combo and TxtIntro1 share a top chosen so that two control heights are
                    ' centred in the tall row. TxtIntro2 starts at the row's vertical midpoint,
                    ' below them.
                    .Top = (PnlHeight * 1.5 - .Height * 2) / 2
                    .Width = prFrmEndcheck.CboLanguage.Width
                    .Left = PnlWidth - 0.2 * FrameDist - .Width
                End With
                With .TxtIntro1
                    .Height = prFrmEndcheck.CboIntroText.Height
                    .Top = (PnlHeight * 1.5 - prFrmEndcheck.CboIntroText.Height * 2) / 2
                    .Width = prFrmEndcheck.CboLanguage.Width
                    ' This row aligns with TxtSerial1 in the column, so it depends on the serial
                    ' row being laid out first.
                    .Left = prFrmEndcheck.TxtSerial1.Left
                End With
                With .TxtIntro2
                    .Height = prFrmEndcheck.CboIntroText.Height
                    .Top = (PnlHeight * 1.5) / 2
                    .Width = prFrmEndcheck.CboLanguage.Width
                    .Left = prFrmEndcheck.TxtSerial1.Left
                End With
                ' All six check boxes get the same width, the widest caption plus 0.3 * FrameDist.
                ' This must follow the last caption measurement.
                .ChkFactory.Width = ItemWidth + 0.3 * FrameDist
                .ChkMemory.Width = ItemWidth + 0.3 * FrameDist
                .ChkCounter.Width = ItemWidth + 0.3 * FrameDist
                .ChkLanguage.Width = ItemWidth + 0.3 * FrameDist
                .ChkSerial.Width = ItemWidth + 0.3 * FrameDist
                .ChkIntro.Width = ItemWidth + 0.3 * FrameDist

                'BtnClose
                '_______________________________________________________________________________________
                .Lbltest.Text = PRFrmMain.MnuLng(2)
                ' The button width is based on the wider of the two button captions, measured
                ' again through Lbltest.
                ItemWidth = prFrmEndcheck.Lbltest.Width
                .Lbltest.Text = PRFrmMain.BtnLng(0)
                If ItemWidth < prFrmEndcheck.Lbltest.Width Then ItemWidth = prFrmEndcheck.Lbltest.Width

                ' Both buttons are made three times that width so that they match.
                .BtnClose.Width = ItemWidth * 3
                .BtnSend.Width = ItemWidth * 3
                ' The button height is the larger of 0.5 * FrameDist and the combo height. With
                ' FrameDist 56 and a combo 21 high, the buttons become 28 high.
                If 0.5 * FrameDist > prFrmEndcheck.CboLanguage.Height Then
                    .BtnClose.Height = 0.5 * FrameDist
                    .BtnSend.Height = 0.5 * FrameDist
                Else
                    .BtnClose.Height = prFrmEndcheck.CboLanguage.Height
                    .BtnSend.Height = prFrmEndcheck.CboLanguage.Height
                End If
                .BtnClose.Text = PRFrmMain.MnuLng(2)
                .BtnSend.Text = PRFrmMain.BtnLng(0)

                ' Places the buttons symmetrically about the dialog's horizontal centre, leaving
                ' 0.4 * FrameDist between them. Their Top is not set here.
                .BtnClose.Left = .Width / 2 - .BtnClose.Width - 0.2 * FrameDist
                .BtnSend.Left = .Width / 2 + 0.2 * FrameDist


                ' The check boxes are read only after this call, so any state it gives them ends
                ' up in EndcheckOptions.
                EndcheckUpdateDisplayData()
                'Fülle Optionscheckboxen

                If .ChkFactory.Checked = True Then
                    ' Each EndcheckOptions entry mirrors one check box: Factory maps to Para,
                    ' Memory to Memory, Counter to TimeCounters, Language to Language, Serial to
                    ' SerialNumber and Intro to IntroText.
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

                .PnlBase.Visible = True
                ' This is reached only when no exception occurred, so a failed layout leaves the
                ' base panel hidden and IsInitialized untouched.
                .IsInitialized = True

            End With

        Catch ex As Exception
            ' An exception is reported only when Debugvar is set. Otherwise the method ends
            ' silently with whatever layout was already applied.
            If Debugvar Then ErrorMessage("DesignViewEndcheck, " & ex.ToString, "BiLevel.vb")
        End Try
    End Sub
    ''' <summary>
    ''' Therapy state is taken from bit 4 of the status byte CurrentValues(16), which is read fresh
    ''' from the device on every call.
    ''' </summary>
    Public Overridable Function ReturnTherapyRunningState() As Integer

        'return Value für die Therapie laufend oder nicht

        'Return Values:
        '--------------
        ' 0: Therapy not running
        ' 1: Therapy is running
        ' 2: Read data of the machine failed


        Dim RunningState(7) As Byte
        Dim Counter As Integer
        Dim MachineState As Byte

        Try

            ' Starts at 0, so the not-running result is the default.
            ReturnTherapyRunningState = 0
            If GetRealtimeDataCI() Then 'Current Values holen

                ' CurrentValues is only read after GetRealtimeDataCI has reported success.
                MachineState = CurrentValues(16)

                ' Splits the byte into bits, least significant first. Example: 19 (binary
                ' 00010011) gives RunningState = 1,1,0,0,1,0,0,0, so RunningState(4) = 1 and the
                ' result is 1. The value 15 gives 0 at index 4 and the result 0.
                For Counter = 0 To 7
                    RunningState(Counter) = MachineState Mod 2
                    MachineState = MachineState \ 2
                Next Counter

                ' Only bit 4 decides the result. The other decoded bits are not used.
                If RunningState(4) = 1 Then

                    ReturnTherapyRunningState = 1
                Else

                    ReturnTherapyRunningState = 0
                End If

            Else
                ' The warning box blocks until the user closes it, and only then is 2 returned.
                MsgBox(PRFrmMain.IniLng(8), MsgBoxStyle.Exclamation, ProgName)

                ' 2 is returned when the realtime read fails (the user has already been warned by
                ' the message box) or an exception is caught.
                ReturnTherapyRunningState = 2
                Exit Function
            End If

        Catch ex As Exception
            If Debugvar Then ErrorMessage("ReturnTherapyRunningState, " & ex.ToString, "BiLevel.vb")
            ' A caught exception also gives 2, so callers cannot tell it apart from a failed read.
            ReturnTherapyRunningState = 2
        End Try

    End Function
    ''' <summary>
    ''' Returns True when the write status is zero and no exception occurs. The send always runs in
    ''' the order IniParaSend, WriteParaSend, a pause, then WriteData with ParaSend. TurbineOff asks
    ''' for the turbine to be switched off afterwards.
    ''' </summary>
    Public Overridable Function EndcheckSendParameters(TurbineOff As Boolean) As Boolean

        Dim connectionStatus As Long

        ' The result starts True; a nonzero status from WriteData or a caught exception turns it
        ' False.
        EndcheckSendParameters = True
        '-----------------------------------------------------------------
        'Send Values for the Device
        '-----------------------------------------------------------------

        Try

            ' ParaSend is prepared here from the value 79 and then filled by WriteParaSend, so
            ' both calls must run before the write.
            IniParaSend(79)
            WriteParaSend()          '.ParaSend

            ' The fixed one-second pause blocks the calling thread before the write.
            System.Threading.Thread.Sleep(1000)

            ' Any nonzero status is treated as a failure, and its value is shown to the user.
            connectionStatus = DeviceModel.getInstance().PortCommunication.WriteData(65, ParaSend)

            If connectionStatus <> 0 Then

                ' The status number is joined to the first message text, followed by two more text
                ' lines.
                MsgBox(PRFrmMain.IniLng(4) & connectionStatus & ControlChars.NewLine & PRFrmMain.IniLng(5) & ControlChars.NewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)  '"Send of the data failed!"

                EndcheckSendParameters = False
            End If

            ' The turbine step runs whether or not the write succeeded, after a 50 ms pause. The
            ' result of TurbineOnOff does not affect the return value.
            If TurbineOff Then
                Threading.Thread.Sleep(50)
                TurbineOnOff(0)
            End If

        Catch ex As Exception
            ' An exception here also skips any remaining turbine step, because control jumps
            ' straight to this handler.
            EndcheckSendParameters = False
            If Debugvar Then ErrorMessage("EndcheckSendParameters, " & ex.ToString, "BiLevel.vb")
        End Try

    End Function

End Class
