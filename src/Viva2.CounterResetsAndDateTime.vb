' The Viva2 partial class resets the device's hour counters and writes a changed date and time to
' the device. Each reset method sets its counter to 0 and shows it in a text box in manufacturer
' mode or in a label otherwise. It colours the field red when the new value, scaled by Convert,
' differs from the Saved device value, then records the change through SaveParaChanges.
' WriteDateAndTime may pause the blower and automatic mode through writes of block 16, sends the
' parameters, then switches both back in reverse order. SetChanged sets the Changed and Saved
' flags of one patient or device parameter.
Imports System.Text
Imports System.Windows.Forms

Imports ObdeRa.devicecom

Partial Public Class Viva2
    Inherits MonoLevel


    ''' <summary>
    ''' Value is always 0, so the product with Convert is 0 and the fields turn red whenever Saved
    ''' is non-zero. For example, Saved 1234 gives 0 &lt;&gt; 1234, so the field is red; Saved 0
    ''' leaves it black.
    ''' </summary>
    Public Overrides Function SBDeleteClicked()
        Dim Value As Long

        Try
            Value = 0
            ' In manufacturer mode the editable text box shows "0". Otherwise the label shows "0.0
            ' h" through the "0.0" format.
            If ServiceMode = ServiceModes.Manufacturer Then
                prFrmTimesCounters.TxtStandby.Text = Value
            Else
                prFrmTimesCounters.LblStandbyValue.Text = Format(Value, "0.0") & " h"
            End If
            If Value * prDeviceHandle.DevicePara(ParaNames.StandByTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved Then
                prFrmTimesCounters.TxtStandby.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblStandbyValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtStandby.ForeColor = Drawing.Color.Black
                prFrmTimesCounters.LblStandbyValue.ForeColor = Drawing.Color.Black
            End If
            ' The zero is recorded whatever colour was chosen, so an unchanged counter is also
            ' stored again as 0.
            prDeviceHandle.SaveParaChanges(ParaNames.StandByTime, Value)
        Catch ex As Exception
            ' Exceptions are swallowed; they are reported only when Debugvar is set, so with it
            ' off a failed reset is silent.
            If (Debugvar) Then
                ErrorMessage("BtnSBDelete_Click, " & ex.ToString, "FrmTimesCounters")
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same steps as the standby reset, applied to BlowerTime and the BlowerR controls.
    ''' </summary>
    Public Overrides Function BlowerDeleteClicked()
        Dim Value As Long

        Try
            Value = 0
            If ServiceMode = ServiceModes.Manufacturer Then
                prFrmTimesCounters.TxtBlowerR.Text = Value
            Else
                prFrmTimesCounters.LblBlowerRValue.Text = Format(Value, "0.0") & " h"
            End If
            If Value * prDeviceHandle.DevicePara(ParaNames.BlowerTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved Then
                prFrmTimesCounters.TxtBlowerR.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblBlowerRValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtBlowerR.ForeColor = Drawing.Color.Black
                prFrmTimesCounters.LblBlowerRValue.ForeColor = Drawing.Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerTime, Value)
        Catch ex As Exception
            If (Debugvar) Then
                ErrorMessage("BtnBlowerRDelete_Click, " & ex.ToString, "FrmTimesCounters")
            End If
        End Try
    End Function

    ''' <summary>
    ''' Same steps as the standby reset, applied to TherapyTime and the Therapy controls.
    ''' </summary>
    Public Overrides Function TherapyDeleteClicked()
        Dim Value As Long

        Try
            Value = 0
            If ServiceMode = ServiceModes.Manufacturer Then
                prFrmTimesCounters.TxtTherapy.Text = Value
            Else
                prFrmTimesCounters.LblTherapyValue.Text = Format(Value, "0.0") & " h"
            End If
            If Value * prDeviceHandle.DevicePara(ParaNames.TherapyTime).Convert <> prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved Then
                prFrmTimesCounters.TxtTherapy.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblTherapyValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtTherapy.ForeColor = Drawing.Color.Black
                prFrmTimesCounters.LblTherapyValue.ForeColor = Drawing.Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.TherapyTime, Value)
        Catch ex As Exception
            If (Debugvar) Then
                ErrorMessage("BtnTherapyDelete_Click, " & ex.ToString, "FrmTimesCounters")
            End If
        End Try
    End Function

    ''' <summary>
    ''' Resets both service counters in one action, and each gets its own red or black check against
    ''' its own Saved value.
    ''' </summary>
    Public Overrides Function DeleteRSCounters()
        Dim Value As Long

        Try
            Value = 0
            If ServiceMode = ServiceModes.Manufacturer Then
                prFrmTimesCounters.TxtSStandby.Text = Value
                prFrmTimesCounters.TxtSBlowerR.Text = Value
            ElseIf ServiceMode = ServiceModes.Service Then
                ' This label is not passed through Format, so it shows "0 h" rather than "0.0 h".
                prFrmTimesCounters.LblSStandbyValue.Text = Value & " h"
                prFrmTimesCounters.LblSBlowerRValue.Text = Value & " h"
            End If
            If Value * prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Saved Then
                prFrmTimesCounters.TxtSStandby.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblSStandbyValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtSStandby.ForeColor = Drawing.Color.Black
                prFrmTimesCounters.LblSStandbyValue.ForeColor = Drawing.Color.Black
            End If
            If Value * prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Saved Then
                prFrmTimesCounters.TxtSBlowerR.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblSBlowerRValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtSBlowerR.ForeColor = Drawing.Color.Black
                prFrmTimesCounters.LblSBlowerRValue.ForeColor = Drawing.Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.StandByServiceTime, Value)
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerServiceTime, Value)
        Catch ex As Exception
            If (Debugvar) Then
                ErrorMessage("BtnSCDelete_Click, " & ex.ToString, "FrmTimesCounters")
            End If
        End Try
    End Function

    ''' <summary>
    ''' Returns True only if every block write reported length 0. It returns False if the user
    ''' declines the prompt, if a block write fails, or if an exception occurs, because the Catch
    ''' has no Return and the Boolean defaults to False.
    ''' </summary>
    Public Overrides Function WriteDateAndTime() As Boolean
        Dim ret As Boolean = False
        Dim Autosetting As Boolean = False
        Dim BlowerStopped As Boolean = False
        Try

            Dim length As Integer
            Dim WriteOk As Boolean = True
            Dim BlowerState As Boolean = False
            ' BlowerState becomes True when any of the six date or time fields has Changed = 1;
            ' the name is kept as it stands.
            If (Device.DevicePara(ParaNames.TimeSecond).Changed = 1) Or (Device.DevicePara(ParaNames.TimeMinute).Changed = 1) _
                Or (Device.DevicePara(ParaNames.TimeHour).Changed = 1) Or (Device.DevicePara(ParaNames.DateDay).Changed = 1) _
                Or (Device.DevicePara(ParaNames.DateMonth).Changed = 1) Or (Device.DevicePara(ParaNames.DateYear).Changed = 1) Then BlowerState = True
            AutoSetting = False
            ' The prompt appears only when a date or time field changed and PrBlowerState is True;
            ' otherwise parameters are sent without pausing anything.
            If BlowerState And prDeviceHandle.PrBlowerState = True Then
                If MsgBox(PRFrmMain.ServiceLng(38) & vbCrLf & PRFrmMain.IniLng(30), MsgBoxStyle.YesNo + MsgBoxStyle.Exclamation + MsgBoxStyle.DefaultButton2, ProgName) = MsgBoxResult.Yes Then
                    ' IniParaSend runs before elements 10 and 15 are cleared, so the block written
                    ' below comes from that call plus these edits.
                    prDeviceHandle.IniParaSend()
                    ' Element 10 is cleared only if AutoState is saved as 1, and Autosetting
                    ' records this so it is restored afterwards.
                    If prDeviceHandle.DevicePara(ParaNames.AutoState).Saved = 1 Then
                        ParaSend(10) = 0
                        Autosetting = True
                    End If
                    ParaSend(15) = 0
                    BlowerStopped = True
                    ' WriteData's return is treated as a failure when non-zero; WriteOk is cleared
                    ' but the sequence continues.
                    length = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                    If length <> 0 Then WriteOk = False

                Else
                    ' Declining returns False before anything is sent to the device.
                    Return (False)
                End If
            End If
            ' The 200 ms pauses on each side of SendParameters space the block writes apart.
            System.Threading.Thread.Sleep(200)
            SendParameters(False, True)
            System.Threading.Thread.Sleep(200)
            ' Restoring runs in reverse order: element 15 is set back to 1 first, then automatic
            ' mode after a further 200 ms.
            If BlowerStopped Then
                ParaSend(15) = 1
                length = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                If length <> 0 Then WriteOk = False
                System.Threading.Thread.Sleep(200)
                If Autosetting = True Then
                    ' ParaSend is prepared again by IniParaSend before element 10 is set to 1, so
                    ' this write does not reuse the earlier edited block.
                    prDeviceHandle.IniParaSend()
                    ParaSend(10) = 1
                    length = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                    If length <> 0 Then WriteOk = False
                    ' The local AutoState is set to Saved = Value = 1 with Changed = 0, so it
                    ' matches what was just written and does not appear as a pending change.
                    Device.DevicePara(ParaNames.AutoState).Saved = 1
                    Device.DevicePara(ParaNames.AutoState).Value = 1
                    Device.DevicePara(ParaNames.AutoState).Changed = 0
                End If
            End If
            ' WriteOk is False if any block write failed.
            If WriteOk Then Return (True) Else Return (False)
        Catch ex As Exception
            log.Error("error in Method WriteDateAndTime", ex)
            ' A blower and automatic mode paused above are switched on again.
            If BlowerStopped Then
                ' The restore writes are inside their own Try so a second failure is only logged.
                ' Their lengths are not checked, and the method still returns False.
                Try
                    ParaSend(15) = 1
                    devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                    System.Threading.Thread.Sleep(200)
                    If Autosetting = True Then
                        prDeviceHandle.IniParaSend()
                        ParaSend(10) = 1
                        devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                    End If
                Catch ex2 As Exception
                    log.Error("error in Method WriteDateAndTime", ex2)
                End Try
            End If
        End Try
    End Function
    'Added for Outputbits
    Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As Integer, ByVal i As Integer)
        ' pat selects PatientPara when True or DevicePara when False at index i. Both flags are
        ' overwritten and no bounds check is made on i.
        If pat = True Then
            Device.PatientPara(i).Changed = Change
            Device.PatientPara(i).Saved = Save
        Else
            Device.DevicePara(i).Changed = Change
            Device.DevicePara(i).Saved = Save
        End If
    End Function
    ''' <summary>
    ''' String overload for parameters whose Saved value is text; the selection by pat and the index
    ''' use are the same as the Integer overload.
    ''' </summary>
    Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As String, ByVal i As Integer)
        If pat = True Then
            Device.PatientPara(i).Changed = Change
            Device.PatientPara(i).Saved = Save
        Else
            Device.DevicePara(i).Changed = Change
            Device.DevicePara(i).Saved = Save
        End If
    End Function
End Class
