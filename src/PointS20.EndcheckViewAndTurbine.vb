' Lays out the end-check dialog relative to the main window and provides the device operations
' used around it: reading whether therapy is running, switching the turbine off and sending the
' parameter block. DesignViewEndcheck sizes every control from one margin unit taken from the
' dialog height. It then calls EndcheckUpdateDisplayData and copies each checkbox state into
' EndcheckOptions before marking the dialog initialised. TurbineOFF uses EndcheckSendParameters
' when the saved AutoState is 1: it sends with AutoState 0 and the turbine flag, pauses, then
' restores 1 and sends again; otherwise it calls TurbineOnOff(0). Every method catches its own
' exceptions and reports them through Deklarationen.ErrorMessage only when Debugvar is set; the
' functions then return their failure value.
Partial Public Class PointS20
    Inherits MonoLevel

    ''' <summary>
    ''' Dialog size is 70% of the main window's height and 80% of its width. For a 1000 x 800 main
    ''' window that gives 800 x 560, with Left 100 and Top 120.
    ''' </summary>
    Public Overrides Sub DesignViewEndcheck()

        Try

            With Deklarationen.prFrmEndcheck

                .Height = Deklarationen.PRFrmMain.Height * 0.7
                .Width = Deklarationen.PRFrmMain.Width * 0.8


                ' Centring uses only the main window's size, so Left and Top are half of the spare
                ' width and height, not offsets added to the main window's own position.
                .Left = (Deklarationen.PRFrmMain.Width - .Width) / 2
                .Top = (Deklarationen.PRFrmMain.Height - .Height) / 2

                ' DesBorder is the single margin unit: 10% of the dialog height, stored as an
                ' Integer (560 gives 56). Every gap, inset and minimum button height below is a
                ' fraction or multiple of it, so changing this factor rescales the whole layout.
                Dim DesBorder As Integer = 0.1 * .Height

                'Baseframe
                With .PnlBase
                    .BorderStyle = BorderStyle.FixedSingle
                    .BackColor = Deklarationen.PRFrmMain.BackColor

                    .Top = 0
                    .Left = 0

                    ' The base panel covers the whole dialog. It stays hidden until the end of a
                    ' successful run, where it is made visible.
                    .Height = Deklarationen.prFrmEndcheck.Height
                    .Width = Deklarationen.prFrmEndcheck.Width


                End With

                'PnlHeadline
                With .PnlHeadline
                    .BorderStyle = BorderStyle.None
                    ' The headline sits half a margin below the top and one margin in from the
                    ' left, inside the 1.5-margin band above PnlItems.
                    .Top = 0.5 * DesBorder
                    .Left = DesBorder
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                End With

                'LblHeadline
                With .LblHeadline
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .ForeColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_FONT)
                    .Top = 0
                    .Left = 0
                    .AutoSize = True
                    .Text = Deklarationen.PRFrmMain.ServiceLng(47)
                End With

                Deklarationen.prFrmEndcheck.PnlHeadline.Width = Deklarationen.prFrmEndcheck.LblHeadline.Width
                Deklarationen.prFrmEndcheck.PnlHeadline.Height = Deklarationen.prFrmEndcheck.LblHeadline.Height


                'Panel
                With .PnlItems
                    .BackColor = Deklarationen.PRFrmMain.BackColor
                    .BorderStyle = BorderStyle.Fixed3D
                    ' The item area starts 1.5 margins down and is 3 margins shorter than the
                    ' dialog, leaving 1.5 margins free at the bottom for the buttons. With
                    ' DesBorder 56: Top 84, Height 560 - 168 = 392.
                    .Top = 1.5 * DesBorder
                    .Left = DesBorder
                    .Width = Deklarationen.prFrmEndcheck.Width - 2 * DesBorder
                    .Height = Deklarationen.prFrmEndcheck.Height - 3 * DesBorder
                End With

                'Panel1
                Dim PnlItemheight As Integer = Deklarationen.prFrmEndcheck.PnlItems.Height / 6.5 - 0.2 * DesBorder
                ' The item area holds five normal rows plus one intro row of 1.5 rows, which makes
                ' 6.5 row heights, and each row gives up 0.2 margin for gaps. Example: 392 / 6.5 =
                ' 60.3, minus 11.2 = 49.1, stored as 49. Rows are one margin narrower than the
                ' area, inset half a margin on the left.
                Dim PnlItemWidth As Integer = Deklarationen.prFrmEndcheck.PnlItems.Width - DesBorder


                'PnlFactory
                With .PnlFactory
                    .Height = PnlItemheight
                    .Width = PnlItemWidth
                    ' Row n (counting from 0) has Top = 0.17 * DesBorder * (n + 1) + PnlItemheight
                    ' * n. This is why the multipliers step 1..6 and 0..5 in the panels below.
                    ' With 56 and 49: row 0 at 10, row 1 at 19 + 49 = 68.
                    .Top = 0.17 * DesBorder
                    .Left = 0.5 * DesBorder
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                Dim Maxlabelwidth As Integer
                ' Lbltest serves as a measuring label: each caption is assigned to it and its
                ' Width is read back. Maxlabelwidth keeps the largest of the six checkbox
                ' captions, which is applied to all checkboxes once every row is laid out.
                Deklarationen.prFrmEndcheck.Lbltest.Text = Deklarationen.PRFrmMain.ServiceLng(8)
                Maxlabelwidth = Deklarationen.prFrmEndcheck.Lbltest.Width

                With .ChkFactory
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    ' Centres the checkbox vertically in its row using the checkbox's current
                    ' height.
                    .Top = (PnlItemheight - .Height) / 2
                    .Left = 0.2 * DesBorder
                    .Text = Deklarationen.PRFrmMain.ServiceLng(8)
                End With

                'PnlMemory
                With .PnlMemory
                    .Height = PnlItemheight
                    .Width = PnlItemWidth
                    .Top = 0.17 * DesBorder * 2 + PnlItemheight
                    .Left = 0.5 * DesBorder
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                ' The measured text must stay identical to the caption given to ChkMemory below;
                ' otherwise the common checkbox width no longer fits this caption.
                Deklarationen.prFrmEndcheck.Lbltest.Text = Deklarationen.PRFrmMain.MnuLng(13)
                If Maxlabelwidth < Deklarationen.prFrmEndcheck.Lbltest.Width Then Maxlabelwidth = Deklarationen.prFrmEndcheck.Lbltest.Width

                With .ChkMemory
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .Top = (PnlItemheight - .Height) / 2
                    .Left = 0.2 * DesBorder
                    .Text = Deklarationen.PRFrmMain.MnuLng(13)
                End With

                'PnlCounter
                With .PnlCounter
                    .Height = PnlItemheight
                    .Width = PnlItemWidth
                    .Top = 0.17 * DesBorder * 3 + PnlItemheight * 2
                    .Left = 0.5 * DesBorder
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                Deklarationen.prFrmEndcheck.Lbltest.Text = Deklarationen.PRFrmMain.IniLng(48)
                If Maxlabelwidth < Deklarationen.prFrmEndcheck.Lbltest.Width Then Maxlabelwidth = Deklarationen.prFrmEndcheck.Lbltest.Width

                With .ChkCounter
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .Top = (PnlItemheight - .Height) / 2
                    .Left = 0.2 * DesBorder
                    .Text = Deklarationen.PRFrmMain.IniLng(48)
                End With

                'PnlLanguage
                With .PnlLanguage
                    .Height = PnlItemheight
                    .Width = PnlItemWidth
                    .Top = 0.17 * DesBorder * 4 + PnlItemheight * 3
                    .Left = 0.5 * DesBorder
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                Deklarationen.prFrmEndcheck.Lbltest.Text = Deklarationen.PRFrmMain.DeviceLng(10)
                If Maxlabelwidth < Deklarationen.prFrmEndcheck.Lbltest.Width Then Maxlabelwidth = Deklarationen.prFrmEndcheck.Lbltest.Width

                With .ChkLanguage
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .Top = (PnlItemheight - .Height) / 2
                    .Left = 0.2 * DesBorder
                    .Text = Deklarationen.PRFrmMain.DeviceLng(10)
                End With

                ' A fixed sample string with trailing spaces is measured here to size CboLanguage.
                ' Its width is then reused for the serial text boxes and the intro controls, so
                ' editing this string changes all of their widths.
                Deklarationen.prFrmEndcheck.Lbltest.Text = "QUATENO GMBH        "
                With .CboLanguage
                    .Top = (PnlItemheight - .Height) / 2
                    .Width = Deklarationen.prFrmEndcheck.Lbltest.Width
                    ' Right-aligns the combo box 0.2 margin inside the row's right edge.
                    .Left = PnlItemWidth - 0.2 * DesBorder - .Width
                End With


                'PnlSerial
                With .PnlSerial
                    .Height = PnlItemheight
                    .Width = PnlItemWidth
                    .Top = 0.17 * DesBorder * 5 + PnlItemheight * 4
                    .Left = 0.5 * DesBorder
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                Deklarationen.prFrmEndcheck.Lbltest.Text = Deklarationen.PRFrmMain.ServiceLng(29) & " (" & Deklarationen.PRFrmMain.DeviceLng(8) & " / " & Deklarationen.PRFrmMain.ServiceLng(46) & ") "
                If Maxlabelwidth < Deklarationen.prFrmEndcheck.Lbltest.Width Then Maxlabelwidth = Deklarationen.prFrmEndcheck.Lbltest.Width

                With .ChkSerial
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    .Top = (PnlItemheight - .Height) / 2
                    .Left = 0.2 * DesBorder
                    .Text = Deklarationen.PRFrmMain.ServiceLng(29) & " (" & Deklarationen.PRFrmMain.DeviceLng(8) & " / " & Deklarationen.PRFrmMain.ServiceLng(46) & ") "
                End With

                ' The serial boxes copy the combo box's height and width, so CboLanguage must
                ' already be sized at this point. TxtSerial2 is right-aligned like the combo box,
                ' and TxtSerial1 sits 0.3 margin to its left.
                .TxtSerial1.Height = .CboLanguage.Height
                .TxtSerial2.Height = .CboLanguage.Height
                .TxtSerial1.Top = (PnlItemheight - .TxtSerial1.Height) / 2
                .TxtSerial2.Top = (PnlItemheight - .TxtSerial2.Height) / 2
                .LblSeparate.Top = (PnlItemheight - .LblSeparate.Height) / 2
                .TxtSerial1.Width = .CboLanguage.Width
                .TxtSerial2.Width = .CboLanguage.Width
                .TxtSerial2.Left = PnlItemWidth - 0.2 * DesBorder - .TxtSerial2.Width
                .TxtSerial1.Left = .TxtSerial2.Left - 0.3 * DesBorder - .TxtSerial1.Width
                ' Centres the separator label in the gap between the two boxes. Example:
                ' TxtSerial2.Left 500, TxtSerial1 width 100, gap 17, so TxtSerial1.Left is 383 and
                ' the label's left edge is 500 - 8.5 - half its width.
                .LblSeparate.Left = .TxtSerial2.Left - (.TxtSerial2.Left - .TxtSerial1.Left - .TxtSerial1.Width) / 2 - .LblSeparate.Width / 2
                .LblSeparate.BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)

                'PnlIntro
                With .PnlIntro
                    ' The intro row is 1.5 row heights tall so that it can hold two stacked inputs
                    ' on the right.
                    .Height = PnlItemheight * 1.5
                    .Width = PnlItemWidth
                    .Top = 0.17 * DesBorder * 6 + PnlItemheight * 5
                    .Left = 0.5 * DesBorder
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                End With

                Deklarationen.prFrmEndcheck.Lbltest.Text = Deklarationen.PRFrmMain.DeviceLng(17)
                If Maxlabelwidth < Deklarationen.prFrmEndcheck.Lbltest.Width Then Maxlabelwidth = Deklarationen.prFrmEndcheck.Lbltest.Width

                With .ChkIntro
                    .BackColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_PANEL)
                    ' Centring uses the taller intro row height rather than PnlItemheight.
                    .Top = (PnlItemheight * 1.5 - .Height) / 2
                    .Left = 0.2 * DesBorder
                    .Text = Deklarationen.PRFrmMain.DeviceLng(17)
                End With


                'CboIntroText
                With .CboIntroText
                    ' Starts the pair of stacked inputs so that two control heights are vertically
                    ' centred in the 1.5-row panel. TxtIntro1 uses the same Top, and TxtIntro2
                    ' starts at the panel's midpoint.
                    .Top = (PnlItemheight * 1.5 - .Height * 2) / 2
                    .Width = Deklarationen.prFrmEndcheck.CboLanguage.Width
                    .Left = PnlItemWidth - 0.2 * DesBorder - .Width
                End With

                With .TxtIntro1
                    .Height = Deklarationen.prFrmEndcheck.CboIntroText.Height
                    .Top = (PnlItemheight * 1.5 - Deklarationen.prFrmEndcheck.CboIntroText.Height * 2) / 2
                    .Width = Deklarationen.prFrmEndcheck.CboLanguage.Width
                    ' Aligns the intro text boxes with TxtSerial1, so the serial row must be laid
                    ' out before this point.
                    .Left = Deklarationen.prFrmEndcheck.TxtSerial1.Left
                End With

                With .TxtIntro2
                    .Height = Deklarationen.prFrmEndcheck.CboIntroText.Height
                    .Top = PnlItemheight * 1.5 / 2
                    .Width = Deklarationen.prFrmEndcheck.CboLanguage.Width
                    .Left = Deklarationen.prFrmEndcheck.TxtSerial1.Left
                End With

                'Erweitern der Options 
                Deklarationen.prFrmEndcheck.ChkFactory.Width = Maxlabelwidth + 0.3 * DesBorder
                ' All six checkboxes get the same width: the widest measured caption plus 0.3
                ' margin. This has to follow the last caption measurement.
                Deklarationen.prFrmEndcheck.ChkMemory.Width = Maxlabelwidth + 0.3 * DesBorder
                Deklarationen.prFrmEndcheck.ChkCounter.Width = Maxlabelwidth + 0.3 * DesBorder
                Deklarationen.prFrmEndcheck.ChkLanguage.Width = Maxlabelwidth + 0.3 * DesBorder
                Deklarationen.prFrmEndcheck.ChkSerial.Width = Maxlabelwidth + 0.3 * DesBorder
                Deklarationen.prFrmEndcheck.ChkIntro.Width = Maxlabelwidth + 0.3 * DesBorder


                'Buttons
                Deklarationen.prFrmEndcheck.Lbltest.Text = Deklarationen.PRFrmMain.MnuLng(2)
                ' Maxlabelwidth is reused here for the buttons: it restarts from the close caption
                ' and keeps the wider of the two button captions.
                Maxlabelwidth = Deklarationen.prFrmEndcheck.Lbltest.Width

                Deklarationen.prFrmEndcheck.Lbltest.Text = Deklarationen.PRFrmMain.BtnLng(0)
                If Maxlabelwidth < Deklarationen.prFrmEndcheck.Lbltest.Width Then Maxlabelwidth = Deklarationen.prFrmEndcheck.Lbltest.Width

                ' Both buttons are three times the wider caption, so they stay equal in size.
                Deklarationen.prFrmEndcheck.BtnClose.Width = Maxlabelwidth * 3
                Deklarationen.prFrmEndcheck.BtnSend.Width = Maxlabelwidth * 3

                ' Button height is at least the combo box height, or half a margin if that is
                ' larger. With DesBorder 56 and a combo height of 21, both buttons become 28 high.
                If DesBorder / 2 > Deklarationen.prFrmEndcheck.CboLanguage.Height Then
                    .BtnClose.Height = DesBorder / 2
                    .BtnSend.Height = DesBorder / 2
                Else
                    Deklarationen.prFrmEndcheck.BtnClose.Height = Deklarationen.prFrmEndcheck.CboLanguage.Height
                    Deklarationen.prFrmEndcheck.BtnSend.Height = Deklarationen.prFrmEndcheck.CboLanguage.Height
                End If

                Deklarationen.prFrmEndcheck.BtnClose.Text = Deklarationen.PRFrmMain.MnuLng(2)
                Deklarationen.prFrmEndcheck.BtnSend.Text = Deklarationen.PRFrmMain.BtnLng(0)
                ' The buttons sit on either side of the dialog's horizontal centre, each 0.2
                ' margin away from it.
                Deklarationen.prFrmEndcheck.BtnClose.Left = Deklarationen.prFrmEndcheck.Width / 2 - Deklarationen.prFrmEndcheck.BtnClose.Width - 0.2 * DesBorder
                Deklarationen.prFrmEndcheck.BtnSend.Left = Deklarationen.prFrmEndcheck.Width / 2 + 0.2 * DesBorder
            End With

            ' Checkbox states are read only after EndcheckUpdateDisplayData returns, so
            ' EndcheckOptions mirrors whatever the checkboxes hold at that point.
            EndcheckUpdateDisplayData()

            ' Each EndcheckSteps entry copies one checkbox: Factory to Para, Memory to Memory,
            ' Counter to TimeCounters, Language to Language, Serial to SerialNumber and Intro to
            ' IntroText.
            If Deklarationen.prFrmEndcheck.ChkFactory.Checked Then
                Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) = True
            Else
                Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) = False
            End If

            If Deklarationen.prFrmEndcheck.ChkMemory.Checked Then
                Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.Memory) = True
            Else
                Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.Memory) = False
            End If

            If Deklarationen.prFrmEndcheck.ChkCounter.Checked Then
                Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.TimeCounters) = True
            Else
                Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.TimeCounters) = False
            End If

            If Deklarationen.prFrmEndcheck.ChkLanguage.Checked Then
                Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.Language) = True
            Else
                Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.Language) = False
            End If

            If Deklarationen.prFrmEndcheck.ChkSerial.Checked Then
                Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.SerialNumber) = True
            Else
                Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.SerialNumber) = False
            End If

            If Deklarationen.prFrmEndcheck.ChkIntro.Checked Then
                Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.IntroText) = True
            Else
                Deklarationen.prFrmEndcheck.EndcheckOptions(EndcheckSteps.IntroText) = False
            End If

            ' These two flags are set only when every step above has completed. An exception
            ' leaves both as they were before this call.
            Deklarationen.prFrmEndcheck.PnlBase.Visible = True
            Deklarationen.prFrmEndcheck.IsInitialized = True


        Catch ex As Exception
            ' Errors are swallowed. They are only reported when Debugvar is set, and the dialog
            ' then stays without the visibility and initialisation flags.
            If Deklarationen.Debugvar Then
                Deklarationen.ErrorMessage("DesignViewEndcheck, " & ex.ToString, "AutoCPAP.vb")
            End If
        End Try

    End Sub


    ''' <summary>
    ''' Returns 1 when any of bits 2 to 5 of the status value is set, 0 when none is set, and 2
    ''' after a failed realtime read or a caught exception.
    ''' </summary>
    Public Overrides Function ReturnTherapyRunningState() As Integer

        Dim I As Integer
        ' TSTUFE receives the eight low bits of the status value, with index 0 as the least
        ' significant bit.
        Dim TSTUFE(7) As Byte

        Try

            ReturnTherapyRunningState = 0

            If GetRealtimeDataRCI() = True Then

                ' The source of the status depends on the device software version:
                ' CurrentValues(2) from 1.502 upward, CurrentValues(1) below that.
                If PrSWVersion >= 1.502F Then

                    For I = 0 To 7
                        ' Repeated Mod 2 and integer division by 2 extract the bits, lowest first,
                        ' and overwrite the shared CurrentValues entry, which ends up shifted
                        ' right by 8. Example: 20 (binary 10100) sets TSTUFE(2) and TSTUFE(4), so
                        ' the result is 1; 3 sets only bits 0 and 1, so the result is 0.
                        TSTUFE(I) = Deklarationen.CurrentValues(2) Mod 2
                        Deklarationen.CurrentValues(2) = Deklarationen.CurrentValues(2) \ 2
                    Next

                Else

                    For I = 0 To 7
                        TSTUFE(I) = Deklarationen.CurrentValues(1) Mod 2
                        Deklarationen.CurrentValues(1) = Deklarationen.CurrentValues(1) \ 2
                    Next

                End If

                If TSTUFE(2) = 1 Or TSTUFE(3) = 1 Or TSTUFE(4) = 1 Or TSTUFE(5) = 1 Then
                    ReturnTherapyRunningState = 1
                ElseIf TSTUFE(4) = 0 Then
                    ReturnTherapyRunningState = 0
                End If

            Else

                ' A failed realtime read is shown to the user and returns 2 without decoding any
                ' bits.
                MsgBox(Deklarationen.PRFrmMain.IniLng(8), MsgBoxStyle.Exclamation, Deklarationen.ProgName)
                ReturnTherapyRunningState = 2
                Exit Function

            End If


        Catch ex As Exception
            If Deklarationen.Debugvar Then
                Deklarationen.ErrorMessage("ReturnTherapyRunningState, " & ex.ToString, "AutoCPAP.vb")
            End If
            ReturnTherapyRunningState = 2
        End Try

    End Function

    ''' <summary>
    ''' Returns True unless a parameter send fails or an exception occurs. When the TurbineOnOff
    ''' path is taken, the result stays True because that call's outcome is not checked.
    ''' </summary>
    Public Overrides Function TurbineOFF() As Boolean

        Dim TempState As Integer
        Dim Help As Long

        Try

            TurbineOFF = True

            'Setzen und senden mit stoppen
            TempState = CInt(DevicePara(Deklarationen.ParaNames.AutoState).Saved)
            ' The saved AutoState value decides the path: 1 means the turbine is stopped through a
            ' parameter send, and any other value means TurbineOnOff(0) is called directly.
            If TempState = 1 Then
                Help = 0
                ' AutoState is stored as 0 first so that the block built by EndcheckSendParameters
                ' carries it. True also forces ParaSend(15) to 0 in that block.
                saveParaChanges(Deklarationen.ParaNames.AutoState, Help)
                TurbineOFF = EndcheckSendParameters(True)
            Else
                TurbineOnOff(0)
            End If

            ' Lets the UI process pending messages between the stop and the follow-up steps.
            Application.DoEvents()

            ' If the stop send failed, the saved AutoState stays at 0 and the restore below is
            ' skipped.
            If TurbineOFF = False Then Exit Function

            If TempState = 1 Then
                ' Blocks the calling thread for one second, then restores AutoState to 1 and sends
                ' again without forcing index 15. The result of this second send becomes the
                ' return value.
                System.Threading.Thread.Sleep(1000)
                Help = 1
                saveParaChanges(Deklarationen.ParaNames.AutoState, Help)
                TurbineOFF = EndcheckSendParameters(False)
            End If


        Catch ex As Exception
            If Deklarationen.Debugvar Then
                Deklarationen.ErrorMessage("TurbineOFF, " & ex.ToString, "AutoCPAP.vb")
            End If
            TurbineOFF = False
        End Try

    End Function

    ''' <summary>
    ''' Builds the parameter buffer with IniParaSend and then WriteParaSend, optionally overrides
    ''' one entry, and writes it to the device as block 16. Returns False when the write reports a
    ''' non-zero code or an exception occurs.
    ''' </summary>
    Public Overrides Function EndcheckSendParameters(ByVal TurbineOff As Boolean) As Boolean

        Dim Help As Long

        Try

            EndcheckSendParameters = True

            IniParaSend()
            WriteParaSend()

            ' The override must come after WriteParaSend; otherwise filling the buffer could
            ' replace the forced 0 at index 15.
            If TurbineOff Then Deklarationen.ParaSend(15) = 0

            ' WriteData's return value is handled as 0 on success and an error code otherwise. The
            ' block number for 16 comes from the device handle.
            Help = ObdeRa.devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, Deklarationen.ParaSend, Deklarationen.prDeviceHandle.GetBlockNumber(16))
            If Help <> 0 Then
                ' The message shows the returned code between two localised texts, followed by a
                ' further hint text.
                MsgBox(Deklarationen.PRFrmMain.IniLng(4) & Help & vbCrLf & Deklarationen.PRFrmMain.IniLng(5) & vbCrLf & Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, Deklarationen.ProgName)
                EndcheckSendParameters = False
            End If

        Catch ex As Exception
            EndcheckSendParameters = False
            If Deklarationen.Debugvar Then
                Deklarationen.ErrorMessage("EndcheckSendParameters, " & ex.ToString, "AutoTREND.vb")
            End If
            EndcheckSendParameters = False
        End Try

    End Function

End Class
