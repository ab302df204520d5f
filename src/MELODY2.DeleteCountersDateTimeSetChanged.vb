' Resets run-time and service counters on the times-and-counters form, writes a changed date and
' time to the device, and sets the Changed and Saved flags of single parameters. Each reset method
' puts zero into the text box or label that fits the current service mode. It colours both
' controls red when zero differs from the stored value and black otherwise, then passes the zero
' to SaveParaChanges. WriteDateAndTime can pause entries 15 and 10 of ParaSend with a block-16
' write, sends the parameters, and then writes those entries back to 1. The SetChanged overloads
' differ only in the type of the saved value.
Option Explicit On

Imports System.Threading
Imports log4net

Partial Public Class MELODY2
    Inherits ObdeRa.BiLevel

#Region "Delete Clicked"


    ' Inhalt: Löschen der Zeit mit dem Druckluftgerät,
    '         Wenn das gerät aktiv geht die Gerätelaufzeit wieder auf 0
    '---------------------------------------------------------------------------------------------------
    ' Parameter: keine
    '---------------------------------------------------------------------------------------------------
    ' Rückgabe : Nothing
    '---------------------------------------------------------------------------------------------------
    ' Änderungen: 04.10.07
    '---------------------------------------------------------------------------------------------------
    Public Overrides Function BlowerDeleteClicked()

        Dim Rdata As Long                'neuer Zählerstand

        Try
            Rdata = 0                'Neuer Zählerstand erhält den Wert 0
            ' Manufacturer mode shows the editable text box with the bare number, for example "0".
            ' Every other mode shows the label with one decimal and a unit, so 0 becomes "0.0 h".
            If ServiceMode = ServiceModes.Manufacturer Then
                prFrmTimesCounters.TxtBlowerR.Text = CStr(Rdata)
            Else
                prFrmTimesCounters.LblBlowerRValue.Text = Format(Rdata, "0.0") + " h"
            End If
            ' The new count is scaled by the parameter's Convert factor before it is compared with
            ' Saved. Since Rdata is 0 the product is 0, so both controls turn red whenever the
            ' stored blower time is not zero. Both controls are coloured, whichever one is on
            ' screen.
            If Rdata * prDeviceHandle.DevicePara(ParaNames.BlowerTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved Then
                prFrmTimesCounters.TxtBlowerR.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtBlowerR.ForeColor = Color.Black
                prFrmTimesCounters.LblBlowerRValue.ForeColor = Color.Black
            End If

            ' SaveParaChanges gets the unscaled 0, not the product used in the colour check above.
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerTime, Rdata)    'Speichern der Geräteszeit beim Schließen des Dialoges
        Catch exception As System.Exception
            ' Exceptions are shown only when Debugvar is set; otherwise they are swallowed and the
            ' function simply returns Nothing.
            If Debugvar Then
                ErrorMessage("BtnBlowerRDelete_Click, " + exception.ToString, "FrmTimesCounters")
            End If
        End Try

    End Function


    ' Inhalt: Löschen der Zeit mit der Therapie,
    '         Wenn die Therapieeinheit aktiv ist ist geht die Therapie Laufzeit wieder auf 0
    '---------------------------------------------------------------------------------------------------
    ' Parameter: keine
    '---------------------------------------------------------------------------------------------------
    ' Rückgabe : Nothing
    '---------------------------------------------------------------------------------------------------
    ' Änderungen: 04.10.07
    '---------------------------------------------------------------------------------------------------
    Public Overrides Function TherapyDeleteClicked()

        Dim Rdata As Long                'neuer Zählerstand

        Try
            Rdata = 0               'Neuer Zählerstand erhält den Wert 0

            ' Same mode split as the blower reset: the plain number goes in the text box, and "0.0
            ' h" goes in the label for non-manufacturer modes.
            If ServiceMode = ServiceModes.Manufacturer Then
                prFrmTimesCounters.TxtTherapy.Text = CStr(Rdata)
            Else
                prFrmTimesCounters.LblTherapyValue.Text = Format(Rdata, "0.0") + " h"
            End If
            ' With Rdata at 0, red marks a stored therapy time that is not yet zero, and black
            ' means it already is zero.
            If Rdata * prDeviceHandle.DevicePara(ParaNames.TherapyTime).Convert <> prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved Then
                prFrmTimesCounters.TxtTherapy.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblTherapyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtTherapy.ForeColor = Color.Black
                prFrmTimesCounters.LblTherapyValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.TherapyTime, Rdata)   'Speichern der Geräteszeit beim Schließen des Dialoges
        Catch exception As System.Exception
            If Debugvar Then
                ' The message names the button handler and form that this method serves, so logs
                ' can be traced to the control.
                ErrorMessage("BtnTherapyDelete_Click, " + exception.ToString, "FrmTimesCounters")
            End If
        End Try

    End Function


    ' Inhalt: Löschen der Servicezähler für Standby und Drucklufteinheit
    '---------------------------------------------------------------------------------------------------
    ' Parameter: keine
    '---------------------------------------------------------------------------------------------------
    ' Rückgabe : Nothing
    '---------------------------------------------------------------------------------------------------
    ' Änderungen: 04.10.07
    '---------------------------------------------------------------------------------------------------
    Public Overrides Function DeleteRSCounters()

        Dim Rdata As Long            'neuer Zählerstand

        Try
            Rdata = 0               'Neuer Zählerstand erhält den Wert 0
            ' Two counters are reset together. Manufacturer mode fills both text boxes, and
            ' Service mode fills both labels with "0 h", without the decimal the other resets use.
            ' In any other mode no text changes, but the colours and saved values below are still
            ' updated.
            If ServiceMode = ServiceModes.Manufacturer Then
                prFrmTimesCounters.TxtSStandby.Text = CStr(Rdata)
                prFrmTimesCounters.TxtSBlowerR.Text = CStr(Rdata)
            Else
                If ServiceMode = ServiceModes.Service Then
                    prFrmTimesCounters.LblSStandbyValue.Text = CStr(Rdata) + " h"
                    prFrmTimesCounters.LblSBlowerRValue.Text = CStr(Rdata) + " h"
                End If
            End If
            ' Each counter is checked against its own Saved value. So the standby entry can turn
            ' red while the blower entry stays black, if only the standby count was not zero.
            If Rdata * prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Saved Then
                prFrmTimesCounters.TxtSStandby.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblSStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtSStandby.ForeColor = Color.Black
                prFrmTimesCounters.LblSStandbyValue.ForeColor = Color.Black
            End If


            If Rdata * prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Saved Then
                prFrmTimesCounters.TxtSBlowerR.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblSBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtSBlowerR.ForeColor = Color.Black
                prFrmTimesCounters.LblSBlowerRValue.ForeColor = Color.Black
            End If
            ' Both service counters are stored as 0, standby first, and only after both colour
            ' checks have run.
            prDeviceHandle.SaveParaChanges(ParaNames.StandByServiceTime, Rdata)
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerServiceTime, Rdata)
        Catch exception As System.Exception
            If Debugvar Then
                ErrorMessage("BtnSCDelete_Click, " + exception.ToString, "FrmTimesCounters")
            End If
        End Try

    End Function
#End Region

#Region "Write Date and Time to Device"

    ' Inhalt: Datum und Zeit schreiben
    '---------------------------------------------------------------------------------------------------
    ' Parameter: keine
    '---------------------------------------------------------------------------------------------------
    ' Rückgabe : Success
    '---------------------------------------------------------------------------------------------------
    ' Änderungen: 04.07.07
    '---------------------------------------------------------------------------------------------------
    Public Overrides Function WriteDateAndTime() As Boolean
        ' These flags remember which device functions were paused, so that both the normal path
        ' and the Catch block can switch back on exactly those.
        Dim AutoModeStopped As Boolean = False, DateTimeChanged As Boolean = False, BlowerStopped As Boolean = False
        Dim ResultS As Integer
        Dim WriteOk As Boolean = True

        Try
            ' Or evaluates all six conditions. A Changed value of 1 on any date or time field
            ' marks the whole date and time as changed.
            If Device.DevicePara(ParaNames.TimeSecond).Changed = 1 Or
                Device.DevicePara(ParaNames.TimeMinute).Changed = 1 Or
                Device.DevicePara(ParaNames.TimeHour).Changed = 1 Or
                Device.DevicePara(ParaNames.DateDay).Changed = 1 Or
                Device.DevicePara(ParaNames.DateMonth).Changed = 1 Or
                Device.DevicePara(ParaNames.DateYear).Changed = 1 Then
                DateTimeChanged = True
            End If
            AutoModeStopped = False

            ' The prompt and the pause of entry 15 happen only when the date or time changed and
            ' PrBlowerState is True. In every other case the method goes straight to
            ' SendParameters.
            If DateTimeChanged = True And prDeviceHandle.PrBlowerState = True Then                      'Para Nr. = 0 
                ' DefaultButton2 makes No the default. Any answer other than Yes returns False
                ' before anything is sent to the device.
                If MsgBox(PRFrmMain.ServiceLng(38) + vbCr + vbLf + PRFrmMain.IniLng(30), CType(MsgBoxStyle.Exclamation + MsgBoxStyle.YesNo + MsgBoxStyle.DefaultButton2, MsgBoxStyle), ProgName) = vbYes Then
                    ' ParaSend is prepared by IniParaSend before entries 10 and 15 are edited and
                    ' block 16 is written from it.
                    prDeviceHandle.IniParaSend()
                    ' If auto mode is saved as on, entry 10 is cleared for this write, and AutoModeStopped
                    ' remembers to switch auto mode back on afterwards.
                    If prDeviceHandle.DevicePara(ParaNames.AutoState).Saved = 1 Then
                        ParaSend(10) = 0
                        AutoModeStopped = True
                    End If
                    ' Entry 15 is cleared here and set back to 1 after the parameters are sent.
                    ParaSend(15) = 0
                    BlowerStopped = True
                    ' A non-zero result from WriteData marks the write as failed but does not stop
                    ' the method. The parameters are still sent and entry 15 is still set back to
                    ' 1.
                    ResultS = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                    If ResultS <> 0 Then WriteOk = False
                Else
                    WriteDateAndTime = False
                    Exit Function
                End If
            End If
            ' SendParameters(False, True) runs on every path that was not cancelled, even when no
            ' date or time field changed. The two 200 ms sleeps block the calling thread around
            ' it.
            Thread.Sleep(200)
            SendParameters(False, True)
            Thread.Sleep(200)

            ' Entry 15 only goes back to 1 when it was cleared above.
            If BlowerStopped Then
                ParaSend(15) = 1
                ' Entry 15 is written back with the same ParaSend array, which still holds any 0
                ' in entry 10 from the pause above.
                ResultS = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                If ResultS <> 0 Then WriteOk = False
                Thread.Sleep(200)
                ' Restoring auto mode takes a new IniParaSend, entry 10 set to 1, and its own
                ' block-16 write. The AutoState parameter is then marked as saved on, valued 1 and
                ' not changed.
                If AutoModeStopped = True Then
                    prDeviceHandle.IniParaSend()
                    ParaSend(10) = 1
                    ResultS = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                    If ResultS <> 0 Then WriteOk = False
                    Device.DevicePara(ParaNames.AutoState).Saved = 1
                    Device.DevicePara(ParaNames.AutoState).Value = 1
                    Device.DevicePara(ParaNames.AutoState).Changed = 0
                End If
            End If

            ' WriteOk is False if any block-16 write failed. SendParameters reports its own errors.
            If WriteOk Then
                WriteDateAndTime = True
            Else
                WriteDateAndTime = False
            End If
        Catch ex As Exception
            ' The Boolean result is never assigned on this path, so an exception makes the method
            ' return False.
            log.Error("error in Method WriteDateAndTime", ex)
            ' A blower and automatic mode paused above are switched on again.
            If BlowerStopped Then
                Try
                    ' WriteData results are ignored in this recovery path, and the AutoState flags
                    ' are not updated as they are on the normal path.
                    ParaSend(15) = 1
                    devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                    Thread.Sleep(200)
                    If AutoModeStopped Then
                        prDeviceHandle.IniParaSend()
                        ParaSend(10) = 1
                        devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                    End If
                Catch ex2 As Exception
                    ' A failure during recovery is logged only; the outer call still returns
                    ' False.
                    log.Error("error in Method WriteDateAndTime", ex2)
                End Try
            End If
        End Try
    End Function
#End Region

#Region "Set Change - Para.Changed und Para.Save, Value"

    ' Inhalt: Ändert die Changed und Saved Eigenschaft eines Parameters
    '---------------------------------------------------------------------------------------------------
    ' Parameter:    pat         - bestimmt ob patienten- oder devicePara
    '               Change      - Changed-Eigenschaft
    '               Save        - Wert für Saved-Eigenschaft
    '               i           - Indexnr. des Parameters
    '---------------------------------------------------------------------------------------------------
    ' Rückgabe : nix
    '---------------------------------------------------------------------------------------------------
    ' Änderungen: 15.10.07
    '---------------------------------------------------------------------------------------------------
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As Integer, _
                                ByVal i As Integer)

        ' pat chooses the patient table over the device table, and i indexes that table. Both
        ' Changed and Saved are overwritten without any range check on i.
        If pat = True Then                                                    'Patient
            Device.PatientPara(i).Changed = Change
            Device.PatientPara(i).Saved = Save
        Else                                                                  'Device
            Device.DevicePara(i).Changed = Change
            Device.DevicePara(i).Saved = Save
        End If

    End Function
    ''' <summary>
    ''' Overload for text values. A String argument for Save selects this version, and the rest
    ''' behaves as in the Integer overload.
    ''' </summary>
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As String, _
                                ByVal i As Integer)

        If pat = True Then                                                    'Patient
            Device.PatientPara(i).Changed = Change
            Device.PatientPara(i).Saved = Save

        Else                                                                  'Device
            Device.DevicePara(i).Changed = Change
            Device.DevicePara(i).Saved = Save
        End If
    End Function
    ''' <summary>
    ''' Overload for Long values. A Long argument such as a counter reading selects this version,
    ''' while an Integer literal selects the first one.
    ''' </summary>
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As Long, _
                                ByVal i As Integer)

        If pat = True Then                                                    'Patient
            Device.PatientPara(i).Changed = Change
            Device.PatientPara(i).Saved = Save
        Else                                                                  'Device
            Device.DevicePara(i).Changed = Change
            Device.DevicePara(i).Saved = Save
        End If
    End Function

#End Region
End Class
