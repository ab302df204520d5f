' Lays out the times-and-counters service form for the INIT case. It hides the counter, serial and
' test panels and buttons, then stacks the remaining panels below PnlAlarm according to the
' service mode. StandardService and SVC_HIGH also right-align BtnSend and BtnReset. The alarm
' check box is then placed in PnlAlarm's corner, and its checked state decides whether the alarm
' detail panels show.
Option Strict On
Option Explicit On

Imports ObdeRa.Parser
Imports ObdeRa.Misc

Partial Public Class VetT2
    Inherits Device 'implement the "contract" to be met by all ventilators

#Region "private & protected members"


#End Region 'private & protected members

#Region "instance constructor and destructor and static constructor"
   
#End Region

#Region "public methods"

#End Region

#Region "private methods"
    ''' <summary>
    ''' Takes the vertical gap between stacked panels and the horizontal gap between buttons, both
    ''' in pixels.
    ''' </summary>
    Private Sub ChangeServiceFrameConstellationToINIT(ByVal PANEL_Y_DISTANCE As Integer, _
                                                      ByVal SpaceBetweenButtons As Integer)
        With Deklarationen.prFrmTimesCounters
            Try
                .PnlBlowerD.Visible = False
                .PnlFilterAge.Visible = False
                .PnlStandby.Visible = False
                .PnlBlowerR.Visible = False
                .PnlTherapy.Visible = False
                .PnlStandByD.Visible = False
                .PnlDTA.Visible = False
                .PnlSCounter.Visible = False
                .PnlSNSerivce.Visible = False
                .PnlSN.Visible = False
                .PnlIStandby.Visible = False
                .PnlIBlowerR.Visible = False
                .BtnADU.Visible = False
                .BtnCalibration.Visible = False
                .BtnEndcheck.Visible = False
                .BtnSensortest.Visible = False
                ' Only StandardService hides PnlInternal here; the other modes leave its
                ' visibility as it was.
                If Deklarationen.ServiceMode = ServiceType.StandardService Then
                    .PnlInternal.Visible = False
                End If
                'positioning of PnlAlarm independend of servicemode
                .PnlAlarm.Top = PANEL_Y_DISTANCE

                Select Case Deklarationen.ServiceMode
                    Case ServiceType.BasicServcie
                        ' Example: with a gap of 10 and PnlAlarm 200 high, PnlAlarm.Top is 10, so
                        ' PnlButtons.Top = 10 + 10 + 200 = 220.
                        .PnlButtons.Top = PANEL_Y_DISTANCE + .PnlAlarm.Top + .PnlAlarm.Height
                        .PnlCounter.Visible = False
                    Case ServiceType.StandardService
                        If (.PnlMenu.Visible) Then
                            ' CInt rounds to even, so an alarm height of 201 gives a counter
                            ' height of 100.
                            .PnlCounter.Height = CInt(.PnlAlarm.Height / 2)
                        Else
                            .PnlCounter.Height = .PnlAlarm.Height
                        End If

                        ' Because PnlAlarm.Top equals PANEL_Y_DISTANCE, this aligns the bottom of
                        ' PnlMenu with the bottom of PnlAlarm.
                        .PnlMenu.Top = PANEL_Y_DISTANCE + .PnlAlarm.Height - .PnlMenu.Height
                        .PnlButtons.Top = PANEL_Y_DISTANCE + .PnlMenu.Top + .PnlMenu.Height
                        .PnlCounter.Visible = True
                    Case Else
                        'all counter boxes should be shown
                        .PnlCounter.Height = .PnlAlarm.Height
                        ' PnlCounter.Top is not set in this branch, so PnlInternal and PnlButtons
                        ' follow wherever PnlCounter already sits.
                        .PnlInternal.Top = PANEL_Y_DISTANCE + .PnlCounter.Top + .PnlCounter.Height
                        .PnlButtons.Top = PANEL_Y_DISTANCE + .PnlInternal.Top + .PnlInternal.Height
                        .PnlCounter.Visible = True
                End Select
                If (Deklarationen.ServiceMode = ServiceType.StandardService) Or (Deklarationen.ServiceMode = ServiceType.SVC_HIGH) Then

                    ' Example: panel width 500, gap 10, button width 80 gives Send.Left 320 and
                    ' Reset.Left 410, leaving a 10-pixel right margin.
                    .BtnSend.Left = .PnlButtons.Width - (2 * SpaceBetweenButtons + 2 * .BtnSend.Width)
                    .BtnReset.Left = .BtnSend.Left + SpaceBetweenButtons + .BtnSend.Width
                End If

                'ChkChangeAlarmParas design in relation to the newly positioned PnlAlarm
                .ChkChangeAlarmParas.Text = common.ResourceTools.getResourceString(Deklarationen.PRFrmMain.ServiceLng, 61, "Change Alarm Parameters")
                ' Aligns the check box's bottom with LblAlarm's bottom and mirrors LblAlarm's left
                ' margin from PnlAlarm's right edge.
                .ChkChangeAlarmParas.Top = .LblAlarm.Bottom - .ChkChangeAlarmParas.Height
                .ChkChangeAlarmParas.Left = .PnlAlarm.Width - .LblAlarm.Left - .ChkChangeAlarmParas.Width
                ' The stored flag seeds the check state only before the form is initialized; after
                ' that the current state is kept.
                If Not .IsInitialized Then
                    .ChkChangeAlarmParas.Checked = .m_CheckBoxAlarmShowShouldBeChecked
                End If
                .ChkChangeAlarmParas.Visible = True
                .PnlActiveAlarm.Visible = .ChkChangeAlarmParas.Checked
                .PnlAlarmPara.Visible = .ChkChangeAlarmParas.Checked
                .PnlSlumber.Visible = .ChkChangeAlarmParas.Checked
            Catch ex As Exception
                ' The error is logged and not rethrown, so a failure leaves the form partly laid
                ' out.
                log.ErrorFormat("error while designing times and counters form " & _
                                "for SD-INIT case: " + ex.ToString, ex.StackTrace)
            End Try
        End With
    End Sub

#End Region
End Class
