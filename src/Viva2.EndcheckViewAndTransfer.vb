' Lays out the end-check dialog and runs the device steps around it: reading whether therapy is
' running, stopping the turbine and sending parameter blocks to the device. DesignViewEndcheck
' sizes every control of prFrmEndcheck relative to the main form and fills captions from the
' language tables. It then copies the check-box states into EndcheckOptions. TurbineOFF depends on
' EndcheckSendParameters, which packs changed parameters into ParaSend and writes block 16 over
' the port. SetChanged writes the Changed and Saved fields of one patient or device parameter
' entry.
Imports ObdeRa.devicelog

Partial Public Class Viva2
    Inherits ObdeRa.MonoLevel

    ''' <summary>
    ''' Picks the PatientPara table when pat is True and the DevicePara table otherwise, then stores
    ''' Change and Save at index i. The index is not range-checked here, so an index outside the
    ''' chosen table raises an exception in the caller.
    ''' </summary>
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As Int64, ByVal i As Integer)
        If pat Then
            Device.PatientPara(i).Changed = Change
            Device.PatientPara(i).Saved = Save
        Else
            Device.DevicePara(i).Changed = Change
            Device.DevicePara(i).Saved = Save
        End If
    End Function

    ''' <summary>
    ''' Every size is derived from the main form through the unit d, which is 10% of the dialog
    ''' height. The Integer variable Top is reused as the widest measured caption and does not hold
    ''' a vertical position.
    ''' </summary>
    Public Overrides Sub DesignViewEndcheck()
        Dim d As Integer
        Dim Top As Integer
        Dim height As Integer
        Dim textWidth As Integer
        Try

            With Deklarationen.prFrmEndcheck
                ' Example: a main form of 1000 x 800 gives a dialog of 800 x 560, centred at Left
                ' 100 and Top 120. d becomes 56.
                .Height = Deklarationen.PRFrmMain.Height * 0.7
                .Width = Deklarationen.PRFrmMain.Width * 0.8
                .Left = (Deklarationen.PRFrmMain.Width - .Width) / 2
                .Top = (Deklarationen.PRFrmMain.Height - .Height) / 2
                ' d is an Integer, so 0.1 * Height is rounded. All the fractions of d used below
                ' are rounded again when they are assigned to Integer control properties.
                d = 0.1 * .Height
                'Grundpanel
                With .PnlBase
                    .BorderStyle = BorderStyle.FixedSingle
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .Top = 0
                    .Left = 0
                    .Height = Deklarationen.prFrmEndcheck.Height
                    .Width = Deklarationen.prFrmEndcheck.Width
                End With
                'Panel Überschrift
                With .PnlHeadline
                    .BorderStyle = BorderStyle.None
                    .Top = 0.5 * d
                    .Left = d
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                End With
                With .LblHeadline
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .ForeColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                    .Top = 0
                    .Left = 0
                    .AutoSize = True
                    ' With AutoSize on, the label takes the width of the caption text, and the
                    ' panel is then fitted to that width.
                    .Text = Deklarationen.PRFrmMain.ServiceLng(47)
                End With
                .PnlHeadline.Width = .LblHeadline.Width
                .PnlHeadline.Height = .LblHeadline.Height
                'Panel Menupunkte
                With .PnlItems
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .BorderStyle = BorderStyle.Fixed3D
                    .Top = 1.5 * d
                    .Left = d
                    .Width = Deklarationen.prFrmEndcheck.Width - 2 * d
                    .Height = Deklarationen.prFrmEndcheck.Height - 3 * d
                    ' Leaves room for six rows, the last one 1.5 rows tall. With the example, the
                    ' panel is 688 x 392, height = CInt(392 / 6.5 - 11.2) = 49, and textWidth =
                    ' 632.
                    height = CInt(.Height / 6.5 - 0.2 * d)
                    textWidth = .Width - d
                End With
                'Panel Technikereinstellungen
                With .PnlFactory
                    .Height = height
                    .Width = textWidth
                    ' Rows stack as 0.17 * d * k + height * (k - 1) for row k. Row 1 starts at
                    ' about 10, and the Intro row (k = 6) starts at 302 and ends at 376, inside
                    ' the 392 high panel.
                    .Top = 0.17 * d
                    .Left = 0.5 * d
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                ' Lbltest is only a measuring tool. After each Text assignment its Width is read
                ' as that caption's width, and Top keeps the maximum across all six check-box
                ' captions.
                .Lbltest.Text = Deklarationen.PRFrmMain.ServiceLng(8)
                Top = .Lbltest.Width
                With .ChkFactory
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    ' Centres the check box vertically inside its row. The same formula is
                    ' repeated for each row.
                    .Top = (height - .Height) / 2
                    .Left = 0.2 * d
                    .Text = Deklarationen.PRFrmMain.ServiceLng(8)
                End With
                'Panel Memory
                With .PnlMemory
                    .Height = height
                    .Width = textWidth
                    .Top = 0.17 * d * 2 + height
                    .Left = 0.5 * d
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                .Lbltest.Text = Deklarationen.PRFrmMain.MnuLng(13)
                If Top < .Lbltest.Width Then Top = .Lbltest.Width
                With .ChkMemory
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .Top = (height - .Height) / 2
                    .Left = 0.2 * d
                    .Text = Deklarationen.PRFrmMain.MnuLng(13)
                End With
                'Panel Betriebsstunden
                With .PnlCounter
                    .Height = height
                    .Width = textWidth
                    .Top = 0.17 * d * 3 + height * 2
                    .Left = 0.5 * d
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                .Lbltest.Text = Deklarationen.PRFrmMain.IniLng(48)
                If Top < .Lbltest.Width Then Top = .Lbltest.Width
                With .ChkCounter
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .Top = (height - .Height) / 2
                    .Left = 0.2 * d
                    .Text = Deklarationen.PRFrmMain.IniLng(48)
                End With
                'Panel Sprache
                With .PnlLanguage
                    .Height = height
                    .Width = textWidth
                    .Top = 0.17 * d * 4 + height * 3
                    .Left = 0.5 * d
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                .Lbltest.Text = Deklarationen.PRFrmMain.DeviceLng(10)
                If Top < .Lbltest.Width Then Top = .Lbltest.Width
                With .ChkLanguage
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .Top = (height - .Height) / 2
                    .Left = 0.2 * d
                    .Text = Deklarationen.PRFrmMain.DeviceLng(10)
                End With
                ' The width of this fixed string becomes the width of CboLanguage and, through it,
                ' of the serial and intro text boxes. Changing the string resizes all of them.
                .Lbltest.Text = "QUATENO GMBH        " 'Die Combobox ist ein Offset länger...
                With .CboLanguage
                    .Top = (height - .Height) / 2
                    .Width = Deklarationen.prFrmEndcheck.Lbltest.Width
                    ' Right-aligns the combo box with a margin of 0.2 * d from the row's right
                    ' edge.
                    .Left = textWidth - d * 0.2 - .Width
                End With
                'Panel Seriennummer
                With .PnlSerial
                    .Height = height
                    .Width = textWidth
                    .Top = 0.17 * d * 5 + height * 4
                    .Left = 0.5 * d
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                .Lbltest.Text = Deklarationen.PRFrmMain.ServiceLng(29) & " (" & Deklarationen.PRFrmMain.DeviceLng(8) & " / " & Deklarationen.PRFrmMain.ServiceLng(46) & ") "
                If Top < .Lbltest.Width Then Top = .Lbltest.Width
                With .ChkSerial
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .Top = (height - .Height) / 2
                    .Left = 0.2 * d
                    .Text = Deklarationen.PRFrmMain.ServiceLng(29) & " (" & Deklarationen.PRFrmMain.DeviceLng(8) & " / " & Deklarationen.PRFrmMain.ServiceLng(46) & ") "
                End With
                'Die Seriennummer ist eine Eingabe des Technikers
                .TxtSerial1.Height = .CboLanguage.Height
                .TxtSerial2.Height = .CboLanguage.Height
                .TxtSerial1.Top = (height - .TxtSerial1.Height) / 2
                .TxtSerial2.Top = (height - .TxtSerial2.Height) / 2
                .LblSeparate.Top = (height - .LblSeparate.Height) / 2
                .TxtSerial1.Width = .CboLanguage.Width
                .TxtSerial2.Width = .CboLanguage.Width
                ' TxtSerial2 is right-aligned like the combo box, and TxtSerial1 sits 0.3 * d to
                ' its left.
                .TxtSerial2.Left = textWidth - d * 0.2 - .TxtSerial2.Width
                .TxtSerial1.Left = .TxtSerial2.Left - d * 0.3 - .TxtSerial1.Width
                ' Centres the separator label in the gap between the two serial boxes.
                .LblSeparate.Left = .TxtSerial2.Left - (.TxtSerial2.Left - .TxtSerial1.Left - .TxtSerial1.Width) / 2 - .LblSeparate.Width / 2
                .LblSeparate.BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                'Panel Intro
                With .PnlIntro
                    ' The Intro row is 1.5 rows tall to hold two stacked text lines. In the
                    ' example, 1.5 * 49 = 73.5 is rounded to 74.
                    .Height = height * 1.5
                    .Width = textWidth
                    .Top = 0.17 * d * 6 + height * 5
                    .Left = 0.5 * d
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With
                .Lbltest.Text = Deklarationen.PRFrmMain.DeviceLng(17)
                If Top < .Lbltest.Width Then Top = .Lbltest.Width
                With .ChkIntro
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .Top = (height * 1.5 - .Height) / 2
                    .Left = 0.2 * d
                    .Text = Deklarationen.PRFrmMain.DeviceLng(17)
                End With
                With .CboIntroText
                    ' Places the combo box so that it and the line below it together are centred
                    ' vertically in the taller row.
                    .Top = (height * 1.5 - .Height * 2) / 2
                    .Width = Deklarationen.prFrmEndcheck.CboLanguage.Width
                    .Left = textWidth - d * 0.2 - .Width
                End With
                With .TxtIntro1
                    .Height = Deklarationen.prFrmEndcheck.CboIntroText.Height
                    ' TxtIntro1 shares the combo box top. TxtIntro2 begins at the row's midpoint,
                    ' so the two lines stack.
                    .Top = (height * 1.5 - Deklarationen.prFrmEndcheck.CboIntroText.Height * 2) / 2
                    .Width = Deklarationen.prFrmEndcheck.CboLanguage.Width
                    ' Both intro text boxes align with TxtSerial1's left edge, so TxtSerial1 must
                    ' be positioned before this point.
                    .Left = Deklarationen.prFrmEndcheck.TxtSerial1.Left
                End With
                With .TxtIntro2
                    .Height = Deklarationen.prFrmEndcheck.CboIntroText.Height
                    .Top = height * 1.5 / 2
                    .Width = Deklarationen.prFrmEndcheck.CboLanguage.Width
                    .Left = Deklarationen.prFrmEndcheck.TxtSerial1.Left
                End With
                ' All six check boxes get the same width: the widest caption plus 0.3 * d. This
                ' keeps the captions clear of the inputs on the right.
                .ChkFactory.Width = Top + 0.3 * d
                .ChkMemory.Width = Top + 0.3 * d
                .ChkCounter.Width = Top + 0.3 * d
                .ChkLanguage.Width = Top + 0.3 * d
                .ChkSerial.Width = Top + 0.3 * d
                .ChkIntro.Width = Top + 0.3 * d
                'Buttons
                .Lbltest.Text = Deklarationen.PRFrmMain.MnuLng(2)
                ' Top is reset here and now measures the wider of the two button captions.
                Top = .Lbltest.Width
                .Lbltest.Text = Deklarationen.PRFrmMain.BtnLng(0)
                If Top < .Lbltest.Width Then Top = .Lbltest.Width
                ' Each button is three times the widest caption.
                .BtnClose.Width = Top * 3
                .BtnSend.Width = Top * 3
                ' The buttons use d / 2 as their height when that is taller than the combo box.
                ' Otherwise they use the combo box height, so they are never shorter than an input
                ' field.
                If (d / 2) > Deklarationen.prFrmEndcheck.CboLanguage.Height Then
                    .BtnClose.Height = CInt(d / 2)
                    .BtnSend.Height = CInt(d / 2)
                Else
                    .BtnClose.Height = .CboLanguage.Height
                    .BtnSend.Height = .CboLanguage.Height
                End If
                .BtnClose.Text = Deklarationen.PRFrmMain.MnuLng(2)
                .BtnSend.Text = Deklarationen.PRFrmMain.BtnLng(0)
                ' The buttons sit on either side of the dialog's centre line with a total gap of
                ' 0.4 * d. Close is on the left and Send on the right.
                .BtnClose.Left = .Width / 2 - .BtnClose.Width - (0.2 * d)
                .BtnSend.Left = .Width / 2 + (0.2 * d)
                ' This call runs before the check boxes are read. EndcheckOptions therefore
                ' mirrors the boxes as that call leaves them.
                EndcheckUpdateDisplayData()
                ' Each option flag is a direct copy of its check box's Checked state, indexed by
                ' EndcheckSteps.
                If .ChkFactory.Checked Then
                    .EndcheckOptions(EndcheckSteps.Para) = True
                Else
                    .EndcheckOptions(EndcheckSteps.Para) = False
                End If
                If .ChkMemory.Checked Then
                    .EndcheckOptions(EndcheckSteps.Memory) = True
                Else
                    .EndcheckOptions(EndcheckSteps.Memory) = False
                End If
                If .ChkCounter.Checked Then
                    .EndcheckOptions(EndcheckSteps.TimeCounters) = True
                Else
                    .EndcheckOptions(EndcheckSteps.TimeCounters) = False
                End If
                If .ChkLanguage.Checked Then
                    .EndcheckOptions(EndcheckSteps.Language) = True
                Else
                    .EndcheckOptions(EndcheckSteps.Language) = False
                End If
                If .ChkSerial.Checked Then
                    .EndcheckOptions(EndcheckSteps.SerialNumber) = True
                Else
                    .EndcheckOptions(EndcheckSteps.SerialNumber) = False
                End If
                If .ChkIntro.Checked Then
                    .EndcheckOptions(EndcheckSteps.IntroText) = True
                Else
                    .EndcheckOptions(EndcheckSteps.IntroText) = False
                End If
                .PnlBase.Visible = True
                ' IsInitialized is set only when the whole layout completes. After an exception
                ' this step is skipped, and the error is reported only when Debugvar is True.
                .IsInitialized = True
            End With
        Catch ex As Exception
            If Debugvar = True Then Call ErrorMessage("DesignViewEndcheck, " & ex.ToString, "AutoCPAP.vb")
        End Try
    End Sub


#Region "AutoCPAP Therapy"
    Public Overrides Function ReturnTherapyRunningState() As Integer
        Dim i As Integer
        'functionReturnValue:   1 = Therapie läuft
        '                       0 = Therapie läuft nicht
        '                       2 = Kommunikationsfehler
        Dim bits(7) As Byte
        Try
            ' Result codes: 1 means running, 0 means not running, 2 means the realtime data could
            ' not be read or an exception is caught.
            ReturnTherapyRunningState = 0
            ' If the realtime read fails, the user sees a warning and the function returns 2
            ' without decoding any bits.
            If GetRealtimeDataRCI = False Then
                MsgBox(PRFrmMain.IniLng(8), MsgBoxStyle.Exclamation, ProgName)
                ReturnTherapyRunningState = 2
                Exit Function
            End If

            ' Devices with software version 1.502 or later report the status byte in
            ' CurrentValues(2), and older ones in CurrentValues(1).
            If PrSWVersion >= 1.502F Then
                ' Splits the low 8 bits into bits(0) to bits(7), lowest bit first. Example: a
                ' value of 20 (binary 10100) gives bits(2) = 1 and bits(4) = 1, so the therapy
                ' counts as running. The loop divides the array element in place, so after this
                ' call it no longer holds the original status value.
                For i = 0 To 7
                    bits(i) = CurrentValues(2) Mod 2
                    CurrentValues(2) = CurrentValues(2) \ 2
                Next
            Else
                For i = 0 To 7
                    bits(i) = CurrentValues(1) Mod 2
                    CurrentValues(1) = CurrentValues(1) \ 2
                Next
            End If


            'Überprüfen, ob der Motor läuft
            If bits(2) = 1 Or bits(3) = 1 Or bits(4) = 1 Or bits(5) = 1 Then
                'Signalisieren, daß Therapie läuft, d.h. Motor dreht sich und jemand atmet das Gerät an
                ReturnTherapyRunningState = 1
            Else
                'Wenn der Motor dreht mit PEEP Drehzahl muß unterschieden werden zwischen
                'PE=PEEP Betrieb, d.h. keine Anatmung
                'BP=Überdruck aktiv, d.h. Benutzer atmet an
                If bits(4) = 0 Then                     'Überdruck aktiv
                    'Atmung erkannt, das Gerät unter Überdruck
                    ReturnTherapyRunningState = 0
                End If
            End If

        Catch ex As Exception
            ' Any exception is reported as a communication result (2), the same as a failed
            ' realtime read.
            If Debugvar = True Then Call ErrorMessage("ReturnTherapyRunningState, " & ex.ToString, "AutoCPAP.vb")
            ReturnTherapyRunningState = 2
        End Try
    End Function

    ''' <summary>
    ''' Returns True when the turbine stop was sent successfully. The path depends on the saved
    ''' AutoState value, and only the value 1 takes the auto path.
    ''' </summary>
    Public Overrides Function TurbineOFF() As Boolean 'Turbine muss im Auto, nicht jedoch im Bi-Mode runtergefahren werden
        Dim mode As Integer
        Dim dummy As Int64

        Try
            TurbineOFF = True
            ' The Saved value is used, so the mode reflects what was last stored rather than any
            ' pending change.
            mode = Device.DevicePara(ParaNames.AutoState).Saved
            If mode = 1 Then
                dummy = 0
                ' In auto mode, AutoState is set to 0 and sent with the turbine flag cleared.
                ' After one second, AutoState is restored to 1 and sent again.
                saveParaChanges(ParaNames.AutoState, dummy)
                TurbineOFF = EndcheckSendParameters(True)
            Else
                TurbineOnOff(0)
            End If
            ' Lets the UI process pending messages between the send and the wait.
            Application.DoEvents()
            ' If the first send fails, the function returns False at this point, and the restore
            ' send to AutoState 1 never happens.
            If Not (TurbineOFF) Then Exit Function
            If mode = 1 Then
                ' Blocks the calling thread, including the UI, for one second before the restoring
                ' send.
                Threading.Thread.Sleep(1000)
                dummy = 1
                saveParaChanges(ParaNames.AutoState, dummy)
                TurbineOFF = EndcheckSendParameters(False)
            End If

        Catch ex As Exception
            If Debugvar = True Then Call ErrorMessage("TurbineOFF, " & ex.ToString, "AutoCPAP.vb")
            TurbineOFF = False
        End Try
    End Function


    'German   [AUTO/ST/ASV/CPAP:  Soft: "Suchdruck" Disposable: "AOM-SD 5 cmH20, DriveOn Min"]
    'English  [AUTO/ST/ASV/CPAP:  Soft: "Search-mode" Disposable: "AOM-SD 5 cmH20, DriveOn Min"]
    'Spanish  [AUTO/ST/ASV/CPAP:  Soft: "Presion de búsqueda" Disposable: "AOM-SD 5 cmH20, DriveOn Min"]

    'Autosuchdruck bewirkt Drehzahlminimalstart
    Public Overrides Function EndcheckSendParameters(ByVal TurbineOff As Boolean) As Boolean
        Dim err As Int64
        Try
            ' True unless WriteData reports an error or an exception is thrown.
            EndcheckSendParameters = True
            ' The order matters. IniParaSend gathers the changed parameters first, and
            ' WriteParaSend then fills ParaSend from them. Only after that can entry 15 be
            ' overridden.
            IniParaSend(Bound)                                      'Veränderte Parameter holen
            WriteParaSend()

            ' Clearing entry 15 of ParaSend is the turbine-off request. When TurbineOff is False,
            ' the entry keeps the value WriteParaSend gave it.
            If TurbineOff Then ParaSend(15) = False 'Turbine runterfahren
            'Daten an das Gerät senden
            err = DeviceModel.getInstance.PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
            ' Any nonzero err counts as a failure. The code is shown to the user between two
            ' language strings, and the function returns False.
            If err Then
                MsgBox(PRFrmMain.IniLng(4) & (err) & vbCrLf & _
                       PRFrmMain.IniLng(5) & vbCrLf & _
                       PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                EndcheckSendParameters = False
                Exit Function
            End If

        Catch ex As Exception
            ' Exceptions also return False, but they are reported only when Debugvar is True, so
            ' without debugging the failure is silent apart from the return value.
            EndcheckSendParameters = False
            If Debugvar = True Then Call ErrorMessage("EndcheckSendParameters, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function

#End Region

End Class
