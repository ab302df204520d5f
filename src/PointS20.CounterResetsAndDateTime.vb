' Resets the therapy, standby and blower service counters in the times and counters form, and
' writes the date and time parameters to the device. The two reset methods show zero in the
' control that the current service mode uses. They colour the controls red when zero differs from
' the saved value and pass the zero on through SaveParaChanges. WriteDateAndTime checks the six
' date and time parameters for pending changes and may pause a running blower and automatic mode
' around SendParameters, switching them back on afterwards, also after an exception. The
' SetChanged overloads set a parameter's Changed flag and Saved value in either the patient table
' or the device table.
Partial Public Class PointS20
    Inherits MonoLevel

#Region "Receipt Menu"
    'doppeltest
    Public Overrides Function TherapyDeleteClicked()

        Try
            Dim ft As Long
            ft = 0
            ' ServiceMode 2 shows the editable text box. Every other mode gets the label with one
            ' decimal, for example "0.0 h".
            If Deklarationen.ServiceMode = 2 Then
                Deklarationen.prFrmTimesCounters.txtTherapy.Text = ft
            Else
                Deklarationen.prFrmTimesCounters.lblTherapyValue.Text = Format(ft, "0.0") & " h"
            End If
            ' Because ft is zero, the product is always zero, so the controls turn red exactly
            ' when the saved value is not zero. For example, Saved 120 gives 0 <> 120 and red,
            ' while Saved 0 leaves them black. Both controls are coloured whichever one is
            ' visible.
            If ft * prDeviceHandle.DevicePara(ParaNames.TherapyTime).Convert <> prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved Then
                Deklarationen.prFrmTimesCounters.txtTherapy.ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_RED)
                Deklarationen.prFrmTimesCounters.lblTherapyValue.ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_RED)
            Else
                Deklarationen.prFrmTimesCounters.txtTherapy.ForeColor = Color.Black
                Deklarationen.prFrmTimesCounters.lblTherapyValue.ForeColor = Color.Black
            End If
            ' The colouring above runs first and is compared against the Saved value as it stood
            ' before this call.
            prDeviceHandle.SaveParaChanges(ParaNames.TherapyTime, ft)
        Catch ex As Exception
            ' Errors are reported to the user only when Debugvar is set, and they are logged in
            ' every case.
            If Deklarationen.Debugvar Then
                Deklarationen.ErrorMessage("BtnTherapyDelete_Click, " & ex.ToString, "FrmTimesCounters")
            End If
            log.Error("error in Method TherapyDeleteClicked", ex)
        End Try

    End Function

    'doppeltest
    ''' <summary>
    ''' Beim Löschen der restlichen Zeit werden bei der S20 die StandBy und Blower Zeiten gelöscht.
    ''' </summary>
    Public Overrides Function DeleteRSCounters()

        Try
            Dim fst As Long
            fst = 0
            ' Unlike TherapyDeleteClicked, the labels are updated only in ServiceMode 1, as "0 h"
            ' with no decimal. In any other mode neither control's text changes, yet the colouring
            ' and the saved changes below still apply.
            If Deklarationen.ServiceMode = 2 Then
                Deklarationen.prFrmTimesCounters.txtSStandby.Text = fst
                Deklarationen.prFrmTimesCounters.txtSBlowerR.Text = fst
            Else
                If Deklarationen.ServiceMode = 1 Then
                    Deklarationen.prFrmTimesCounters.lblSStandbyValue.Text = fst & " h"
                    Deklarationen.prFrmTimesCounters.lblSBlowerRValue.Text = fst & " h"
                End If
            End If
            ' Each counter is compared with its own saved value, so one can turn red while the
            ' other stays black.
            If fst * prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Saved Then
                Deklarationen.prFrmTimesCounters.txtSStandby.ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_RED)
                Deklarationen.prFrmTimesCounters.lblSStandbyValue.ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_RED)
            Else
                Deklarationen.prFrmTimesCounters.txtSStandby.ForeColor = Color.Black
                Deklarationen.prFrmTimesCounters.lblSStandbyValue.ForeColor = Color.Black
            End If

            If fst * prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Saved Then
                Deklarationen.prFrmTimesCounters.txtSBlowerR.ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_RED)
                Deklarationen.prFrmTimesCounters.lblSBlowerRValue.ForeColor = ColorTranslator.FromOle(Deklarationen.COLOR_RED)
            Else
                Deklarationen.prFrmTimesCounters.txtSBlowerR.ForeColor = Color.Black
                Deklarationen.prFrmTimesCounters.lblSBlowerRValue.ForeColor = Color.Black
            End If
            ' Both counters are passed on as zero, the standby counter first.
            prDeviceHandle.SaveParaChanges(ParaNames.StandByServiceTime, fst)
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerServiceTime, fst)
        Catch ex As Exception
            If Deklarationen.Debugvar Then
                Deklarationen.ErrorMessage("BtnSCDelete_Click, " & ex.ToString, "FrmTimesCounters")
            End If
            log.Error("error in Method DeleteRSCounters", ex)
        End Try

    End Function
#End Region

#Region "support functions"
    ''' <summary>
    ''' Write Time from EEPROM to controller
    ''' </summary>
    Public Overrides Function WriteDateAndTime() As Boolean
        Dim ErrCode As Integer
        Dim Res As Boolean
        Dim AutoRunValueChanged As Boolean = False
        Dim DateTimeValueChanged As Boolean = False
        Dim BlowerSwitchedOff As Boolean = False

        Try

            ' Any one of the six fields with Changed = 1 counts as a date or time change. Or
            ' evaluates all six without short-circuiting.
            If Device.DevicePara(ParaNames.TimeSecond).Changed = 1 Or _
               Device.DevicePara(ParaNames.TimeMinute).Changed = 1 Or _
               Device.DevicePara(ParaNames.TimeHour).Changed = 1 Or _
               Device.DevicePara(ParaNames.DateDay).Changed = 1 Or _
               Device.DevicePara(ParaNames.DateMonth).Changed = 1 Or _
               Device.DevicePara(ParaNames.DateYear).Changed = 1 Then
                DateTimeValueChanged = True
            End If

            ' The user is asked only when the date or time changed while the blower is running,
            ' and answering No returns False before anything is sent. With no date or time change,
            ' or with the blower off, the parameters are sent directly.
            If DateTimeValueChanged = True And prDeviceHandle.PrBlowerState = True Then
                If MsgBox(PRFrmMain.ServiceLng(38) & vbCrLf & PRFrmMain.IniLng(30), vbCritical + vbDefaultButton2 + vbYesNo, ProgName) = vbYes Then
                    ' After IniParaSend, entry 10 is cleared only when AutoState was saved as 1,
                    ' and the flag records that it must be set again later. Entry 15 is always
                    ' cleared before block 16 is written.
                    prDeviceHandle.IniParaSend()
                    If prDeviceHandle.DevicePara(ParaNames.AutoState).Saved = 1 Then
                        Deklarationen.ParaSend(10) = 0
                        AutoRunValueChanged = True
                    End If
                    Deklarationen.ParaSend(15) = 0
                    BlowerSwitchedOff = True
                    ErrCode = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                Else
                    WriteDateAndTime = False
                    Exit Function
                End If
            End If
            Threading.Thread.Sleep(200)
            ' The result of SendParameters does not enter ErrCode, so only the WriteData calls
            ' decide the returned value.
            SendParameters(False, True)
            Threading.Thread.Sleep(200)
            ' The restore runs in the reverse order of the pause: entry 15 goes back to 1 first,
            ' then entry 10, after a fresh IniParaSend, if it was cleared. Each WriteData result
            ' is ORed in, so for example codes 0, 0 and 4 leave ErrCode at 4 and the result False.
            If BlowerSwitchedOff Then
                Deklarationen.ParaSend(15) = 1
                ErrCode = ErrCode Or devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                Threading.Thread.Sleep(200)
                If AutoRunValueChanged Then
                    prDeviceHandle.IniParaSend()
                    Deklarationen.ParaSend(10) = 1
                    ErrCode = ErrCode Or devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                End If
            End If
            ' ErrCode stays non-zero if any WriteData call failed. When no write ran, it stays 0 and
            ' the result is True.
            If ErrCode = 0 Then
                Res = True
            Else
                Res = False
            End If

        Catch ex As Exception
            ' Res keeps its default of False here, so any exception makes the method return False.
            log.Error("error in Method WriteDateAndTime", ex)
            ' A blower and automatic mode paused above are switched on again.
            If BlowerSwitchedOff Then
                ' The restore has its own Try, so a second failure is only logged and the method
                ' still returns.
                Try
                    Deklarationen.ParaSend(15) = 1
                    devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                    Threading.Thread.Sleep(200)
                    If AutoRunValueChanged Then
                        prDeviceHandle.IniParaSend()
                        Deklarationen.ParaSend(10) = 1
                        devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                    End If
                Catch ex2 As Exception
                    log.Error("error in Method WriteDateAndTime", ex2)
                End Try
            End If
        End Try

        Return Res

    End Function

    ''' <summary>
    ''' Writes the flag and the value into PatientPara(i) when pat is True, otherwise into
    ''' DevicePara(i). The three overloads differ only in the type of the value, which overload
    ''' resolution picks from the argument's type.
    ''' </summary>
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal [Save] As Integer, ByVal i As Integer)
        If pat Then
            Device.PatientPara(i).Changed = Change
            Device.PatientPara(i).Saved = [Save]
        Else
            Device.DevicePara(i).Changed = Change
            Device.DevicePara(i).Saved = [Save]
        End If
    End Function

    ''' <summary>
    ''' A String argument binds to this overload and is assigned to Saved unchanged.
    ''' </summary>
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal [Save] As String, ByVal i As Integer)
        If pat Then
            Device.PatientPara(i).Changed = Change
            Device.PatientPara(i).Saved = [Save]
        Else
            Device.DevicePara(i).Changed = Change
            Device.DevicePara(i).Saved = [Save]
        End If
    End Function

    ''' <summary>
    ''' A Long argument, such as a variable declared As Long, binds here rather than to the Integer
    ''' overload.
    ''' </summary>
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal [Save] As Long, ByVal i As Integer)
        If pat Then
            Device.PatientPara(i).Changed = Change
            Device.PatientPara(i).Saved = [Save]
        Else
            Device.DevicePara(i).Changed = Change
            Device.DevicePara(i).Saved = [Save]
        End If
    End Function

#End Region

End Class
