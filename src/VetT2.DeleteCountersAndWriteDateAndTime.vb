' Resets the device's standby, blower, therapy and service hour counters from the
' times-and-counters form, and writes a changed date and time to the device. Each reset method
' sets a local value to zero and shows it as "0.0", either in an editable text box or in a label
' with an " h" unit, depending on ServiceMode and the device. It colors the matching controls red
' when zero differs from the saved value, then records the change through
' prDeviceHandle.SaveParaChanges. WriteDateAndTime may first ask the user and stop a running
' blower, then sends all pending parameters, writes auto mode back if it was on, and restarts the
' turbine when PrBlowerState is set.
Imports System
Imports System.ComponentModel

Imports log4net
Imports ObdeRa.devicelog


Partial Public Class VetT2

    Inherits Device
    
    '''<summary> Loescht Standbydauerzaehler im Geraet und Programm und speichert Änderungen </summary>
    Public Function SBDeleteClicked()
        Try
            ' The counter is always reset to zero; one variable feeds the display, the comparison
            ' and the save below, so they cannot disagree.
            Dim StandByTemp As Long
            StandByTemp = 0
            ' ServiceMode 2 fills the editable text box and every other mode fills the label, so
            ' only one of the two controls gets the new text.
            If ServiceMode = 2 Then
                prFrmTimesCounters.TxtStandby.Text = Format(StandByTemp, "0.0")
            Else
                prFrmTimesCounters.LblStandbyValue.Text = Format(StandByTemp, "0.0") & " h"

            End If
            ' Red marks an unsaved difference: the shown value is scaled by Convert and compared
            ' with Saved. With zero the product is 0, so a saved value of 1234 turns both controls
            ' red, while a saved 0 leaves them black.
            If StandByTemp * prDeviceHandle.DevicePara(ParaNames.StandByTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved Then
                prFrmTimesCounters.TxtStandby.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblStandbyValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtStandby.ForeColor = Color.Black
                prFrmTimesCounters.LblStandbyValue.ForeColor = Color.Black
            End If
            ' Records zero as the pending value; the comparison above read Saved before this call.
            prDeviceHandle.SaveParaChanges(ParaNames.StandByTime, StandByTemp)

        Catch ex As Exception
            ' Exceptions are swallowed and reported only when Debugvar is set, so in normal runs a
            ' failed reset gives no message.
            If Debugvar Then ErrorMessage("BtnSBDelete_Click, " & ex.ToString(), "FrmTimesCounters")
        End Try
    End Function

    '''<summary> Loescht Geblaesedauerzaehler im Geraet und Programm und speichert Änderungen </summary>
    Public Function BlowerDeleteClicked()
        Try
            Dim BlowerRTemp As Long
            BlowerRTemp = 0
            ' Besides ServiceMode 2, ServiceMode 1 also uses the editable text box for the five
            ' listed device IDs; all other cases show the label.
            If ServiceMode = 2 Or (ServiceMode = 1 And ((DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID) Or (DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETFLEX.ID) Or (DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETS20.ID) Or (DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID) Or (DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID))) Then
                prFrmTimesCounters.TxtBlowerR.Text = Format(BlowerRTemp, "0.0")
            Else
                prFrmTimesCounters.LblBlowerRValue.Text = Format(BlowerRTemp, "0.0") & " h"

            End If
            ' Same coloring rule as for standby, checked against the blower time's own Convert and
            ' Saved.
            If BlowerRTemp * prDeviceHandle.DevicePara(ParaNames.BlowerTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved Then
                prFrmTimesCounters.TxtBlowerR.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblBlowerRValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtBlowerR.ForeColor = Color.Black
                prFrmTimesCounters.LblBlowerRValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerTime, BlowerRTemp)

        Catch ex As Exception
            If Debugvar Then ErrorMessage("BtnBlowerRDelete_Click, " & ex.ToString(), "FrmTimesCounters")
        End Try
    End Function

    '''<summary> Loescht Therapydauerzaehler im Geraet und Programm und speichert Änderungen </summary>
    Public Function TherapyDeleteClicked()
        Try
            Dim TherapyTemp As Long
            TherapyTemp = 0
            ' Uses the same mode and device list as the blower reset, so both counters appear in
            ' the same kind of control.
            If ServiceMode = 2 Or (ServiceMode = 1 And ((DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID) Or (DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETFLEX.ID) Or (DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETS20.ID) Or (DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID) Or (DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID))) Then
                prFrmTimesCounters.TxtTherapy.Text = Format(TherapyTemp, "0.0")
            Else
                prFrmTimesCounters.LblTherapyValue.Text = Format(TherapyTemp, "0.0") & " h"

            End If
            If TherapyTemp * prDeviceHandle.DevicePara(ParaNames.TherapyTime).Convert <> prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved Then
                prFrmTimesCounters.TxtTherapy.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblTherapyValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtTherapy.ForeColor = Color.Black
                prFrmTimesCounters.LblTherapyValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.TherapyTime, TherapyTemp)

        Catch ex As Exception
            If Debugvar Then ErrorMessage("BtnTherapyDelete_Click, " & ex.ToString(), "FrmTimesCounters")
        End Try
    End Function

    '''<summary>  Loescht Servicezeitzaehler im Geraet und Programm und speichert Änderungen </summary>
    Public Function DeleteRSCounters()
        Try
            Dim BlowerTemp As Long
            BlowerTemp = 0

            ' Only ServiceMode 2 and 1 update any text here; in other modes neither control
            ' changes, though the coloring and both saves still run.
            If ServiceMode = 2 Then
                prFrmTimesCounters.TxtSStandby.Text = Format(BlowerTemp, "0.0")
                prFrmTimesCounters.TxtSBlowerR.Text = Format(BlowerTemp, "0.0")
            ElseIf ServiceMode = 1 Then
                prFrmTimesCounters.LblSStandbyValue.Text = Format(BlowerTemp, "0.0") & " h"
                prFrmTimesCounters.LblSBlowerRValue.Text = Format(BlowerTemp, "0.0") & " h"

            End If
            ' The standby and blower service counters are compared separately against their own
            ' Saved values, so one can turn red while the other stays black.
            If BlowerTemp * prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Saved Then
                prFrmTimesCounters.TxtSStandby.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblSStandbyValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtSStandby.ForeColor = Color.Black
                prFrmTimesCounters.LblSStandbyValue.ForeColor = Color.Black
            End If

            'setzt Standby- und Geblaesezaehler auf Null
            If BlowerTemp * prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Saved Then
                prFrmTimesCounters.TxtSBlowerR.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblSBlowerRValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtSBlowerR.ForeColor = Color.Black
                prFrmTimesCounters.LblSBlowerRValue.ForeColor = Color.Black
            End If
            ' Both service counters are saved as zero, standby first.
            prDeviceHandle.SaveParaChanges(ParaNames.StandByServiceTime, BlowerTemp)
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerServiceTime, BlowerTemp)
        Catch ex As Exception
            If Debugvar Then ErrorMessage("BtnSCDelete_Click, " & ex.ToString(), "FrmTimesCounters")
        End Try
    End Function

    ''' <summary>
    ''' Returns True only when every device write that set tempint reported 0. Declining the prompt
    ''' or a failed blower stop gives False, and so does an exception, because the function then
    ''' reaches its end without a Return and yields the default Boolean.
    ''' </summary>
    Public Function WriteDateAndTime() As Boolean
        ' Methode setzt Zeit und Datum im Geraet
        Dim StopBlower As Boolean = False
        Dim changed As Boolean = False
        Dim tempint As Integer = 0
        Try
            ' A change flag of 1 on any one of the six time and date parameters is enough to
            ' require the blower check below.
            If Device.DevicePara(ParaNames.TimeSecond).Changed = 1 _
            Or Device.DevicePara(ParaNames.TimeMinute).Changed = 1 _
            Or Device.DevicePara(ParaNames.TimeHour).Changed = 1 _
            Or Device.DevicePara(ParaNames.DateDay).Changed = 1 _
            Or Device.DevicePara(ParaNames.DateMonth).Changed = 1 _
            Or Device.DevicePara(ParaNames.DateYear).Changed = 1 _
            Then
                StopBlower = True
            End If
            ' Automodus verlassen, wenn aktiv und Zeit geändert wird
            If StopBlower = True And DeviceModel.getInstance.CurrentDevice.IsBlowerRunning = True Then
                ' DefaultButton2 preselects No, and answering No returns before anything is sent.
                If MsgBox(PRFrmMain.ServiceLng(38) & vbCrLf & PRFrmMain.IniLng(30), CType(CType(CType(MsgBoxStyle.Critical + MsgBoxStyle.YesNo, MsgBoxStyle) + MsgBoxStyle.Question, MsgBoxStyle) + MsgBoxStyle.DefaultButton2, MsgBoxStyle), ProgName) = MsgBoxResult.Yes Then
                    ' Remembers whether auto mode was saved as on, so it can be written back after
                    ' the parameters are sent.
                    If prDeviceHandle.DevicePara(ParaNames.AutoState).Saved = 1 Then
                        changed = True
                    End If
                    tempint = sendStopBlowerToDevice()
                Else
                    Return False
                End If

                ' A nonzero result from the stop command shows a message and returns, so no
                ' parameters are sent after a failed stop.
                If tempint <> 0 Then
                    MsgBox(PRFrmMain.IniLng(5), MsgBoxStyle.OkOnly, ProgName)
                    Return False
                End If
            End If

            'speichert alle aenderungen im dev
            SendParameters(False, True)

            'nur dann parameter setzen, wenn auto aus and Geraet, weil sonst code 5
            If changed = True Then
                ' This write runs after SendParameters and only when auto mode was on; its result
                ' replaces tempint and so decides the return value.
                IniParaSend()
                ParaSend(10) = 1
                tempint = DeviceModel.getInstance.PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
            End If

            ' The turbine is switched on whenever PrBlowerState is True, whether or not it was
            ' stopped here.
            If PrBlowerState = True Then
                TurbineOnOff(1) ' einschalten
            End If

            ' If neither the stop nor the auto write ran, tempint is still 0, so the method
            ' returns True; the result of SendParameters is not checked.
            If tempint = 0 Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            ' After logging, execution reaches End Function without a Return, so the caller gets
            ' False.
            log.Error("error in Method WriteDateAndTime", ex)
        End Try

    End Function
End Class
