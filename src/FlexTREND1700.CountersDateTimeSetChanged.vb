Imports log4net

Imports System.Threading
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog
Imports ObdeRa.exc

Partial Public Class FlexTREND1700
    Inherits Device

    'Alle Geraetezeiten und Zaehlerstaende werden vom FlexTREND geloescht 
    Public Function DeleteRSCounters()
        Try
            Dim k As Long = 0

            ' Any other ServiceMode updates neither display but still colours and saves the
            ' values.
            If ServiceMode = 2 Then
                prFrmTimesCounters.TxtSStandby.Text = k
                prFrmTimesCounters.TxtSBlowerR.Text = k
            ElseIf ServiceMode = 1 Then
                prFrmTimesCounters.LblSStandbyValue.Text = k & " " & "h"
                prFrmTimesCounters.LblSBlowerRValue.Text = k & " " & "h"
            End If

            ' k is always 0 here, so the product is 0 and the field turns red whenever the stored
            ' Saved value is not 0 (for example, Saved 1500 gives 0 <> 1500, so red). This must
            ' run before SaveParaChanges below, which changes what is compared.
            If k * prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Saved Then
                prFrmTimesCounters.TxtSStandby.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblSStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtSStandby.ForeColor = Color.Black
                prFrmTimesCounters.LblSStandbyValue.ForeColor = Color.Black
            End If

            If k * prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Saved Then
                prFrmTimesCounters.TxtSBlowerR.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblSBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtSBlowerR.ForeColor = Color.Black
                prFrmTimesCounters.LblSBlowerRValue.ForeColor = Color.Black
            End If

            prDeviceHandle.SaveParaChanges(ParaNames.StandByServiceTime, k)
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerServiceTime, k)

        Catch ex As Exception
            If Debugvar Then ErrorMessage("BtnSCDelete_Click, " & ex.ToString, "FrmTimesCounters")
        End Try

    End Function

    ''' <summary>
    ''' Setzt das aktuelle Datum und die Zeit im Geraet
    ''' </summary>
    ''' <returns>
    ''' True - Datum wurde erfolgreich gesetzt, False fehlgeschlagen
    ''' </returns>
    ''' <remarks>
    ''' Es wird mit folgenden Nutzeraktione weitergearbeitet:
    ''' Yes  - Bestaetigung der Aenderung.
    ''' No   - Zurueckweisung, Datum wird in das alte Format gesetzt (muss von Aufrufer frisch eingelesen werden)
    ''' </remarks>
    Public Function WriteDateAndTime() As Boolean
        Try
            Dim DeviceState As Boolean = False
            Dim BlowerSwitchedOff As Boolean = False

            Dim ChangeDate As Boolean = False
            Dim rtn As Integer
            Dim WriteOk As Boolean = True
            ' Any one of the six date or time fields with Changed = 1 is enough.
            If (DevicePara(ParaNames.TimeSecond).Changed = 1 Or DevicePara(ParaNames.TimeMinute).Changed = 1 Or DevicePara(ParaNames.TimeHour).Changed = 1 Or _
            DevicePara(ParaNames.DateDay).Changed = 1 Or DevicePara(ParaNames.DateMonth).Changed = 1 Or DevicePara(ParaNames.DateYear).Changed = 1) Then
                ChangeDate = True
            End If

            'Falls Geraet am Blasen ist sollte zuerst abgefragt werden, ob dieser Auftrag wirklich ausgefuehrt werden soll
            If ChangeDate And (prDeviceHandle.PrBlowerState = True) Then
                ' DefaultButton2 makes No the default, so pressing Enter does not confirm. No
                ' returns False before anything is sent.
                If MsgBox(PRFrmMain.ServiceLng(38) & vbNewLine & PRFrmMain.IniLng(30), MsgBoxStyle.Exclamation Or MsgBoxStyle.YesNo Or MsgBoxStyle.DefaultButton2, ProgName) = MsgBoxResult.Yes Then
                    'Yes - Uebertragung wird ausgefuehrt
                    'Bei Ueberschneidungen mit Spirometriemodulen wird das Blasen nach Meldung immer abgebrochen!!!!
                    'Soll Automodus und Beatmung aktiviert werden, so ist das Blasen zuerst zu beenden bevor der AUTOSTART gesendet wird, da dieser das
                    'NIBP Modul startet und die Spir den Block abweist (Analog onClick Schreib und mess Buttons)

                    If (prDeviceHandle.DevicePara(ParaNames.AutoState).Saved = 1) Then
                        'Send INI Block zusammenbauen
                        IniParaSend()
                        ' Index 10 is cleared here and set back to 1 on restart, together with
                        ' AutoState.
                        ParaSend(10) = 0
                        DeviceState = True
                        rtn = DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                        If rtn <> ComResult.Ok Then WriteOk = False
                        Thread.Sleep(200)
                    End If

                    ParaSend(15) = 0
                    BlowerSwitchedOff = True
                    rtn = DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                    If rtn <> ComResult.Ok Then WriteOk = False
                    Thread.Sleep(200)
                Else
                    Return False
                End If
            End If

            ' This runs whether or not the date changed or the device is blowing.
            SendParameters(False, True)            ' Sollte das Gerät nicht geblasen haben oder vorsorglich zuerst die Blowerparameter senden!

            Thread.Sleep(200)

            ' The first blower state is reused here, so the restart runs only if the blower was
            ' switched off above.
            If BlowerSwitchedOff Then
                IniParaSend()
                ParaSend(15) = 1
                rtn = DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                If rtn <> ComResult.Ok Then WriteOk = False
                Thread.Sleep(200)


                ' DeviceState is True only if auto mode was paused above. Blowing is restored
                ' first and auto mode last, the reverse of the pausing order.
                If DeviceState Then
                    IniParaSend()
                    ParaSend(10) = 1
                    rtn = DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                    If rtn <> ComResult.Ok Then WriteOk = False
                    ' The device state is marked as saved and unchanged, so it does not show as a
                    ' pending change after the restart.
                    DevicePara(ParaNames.AutoState).Saved = 1
                    DevicePara(ParaNames.AutoState).Value = 1
                    DevicePara(ParaNames.AutoState).Changed = 0
                End If
            End If

            ' WriteOk is False if any WriteData call in this method failed.
            If WriteOk Then
                Return True
            Else
                Return False
            End If
        Catch e As Exception
            ' After logging, the function falls through and returns False, the Boolean default.
            log.Error("error in Method WriteDateAndTime", e)
        End Try
    End Function

    ''' <summary>
    ''' pat chooses PatientPara, otherwise DevicePara; Changed and Saved are both set at index i.
    ''' </summary>
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As Integer, ByVal i As Integer)
        If pat = True Then
            PatientPara(i).Changed = Change
            PatientPara(i).Saved = Save
        Else
            DevicePara(i).Changed = Change
            DevicePara(i).Saved = Save
        End If
    End Function

    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As String, ByVal i As Integer)
        If pat = True Then
            PatientPara(i).Changed = Change
            PatientPara(i).Saved = Save
        Else
            DevicePara(i).Changed = Change
            DevicePara(i).Saved = Save
        End If
    End Function

    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As Long, ByVal i As Integer)
        If pat = True Then
            PatientPara(i).Changed = Change
            PatientPara(i).Saved = Save
        Else
            DevicePara(i).Changed = Change
            DevicePara(i).Saved = Save
        End If
    End Function
End Class
