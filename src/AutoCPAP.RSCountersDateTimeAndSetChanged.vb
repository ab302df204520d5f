Option Explicit On

Imports System.IO.Ports
Imports System.Threading
Imports System.Math
Imports System.Drawing
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports AUTOCPAPLibraries
Imports ObdeRa.data
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog
Imports ObdeRa.errors

Partial Public Class AutoCPAP
    Inherits Device

#Region " fields "

#End Region

#Region " functions "

    Public Function DeleteRSCounters()

        'Delete Blower and StandBy Counter
        Dim i As Long

        Try
            i = 0

            ' Mode 2 fills the text boxes and mode 1 fills the labels with an " h" suffix. Any
            ' other mode updates neither display but still colours and saves.
            If ServiceMode = ServiceModes.PHTController Then

                prFrmTimesCounters.TxtSStandby.Text = CStr(i)
                prFrmTimesCounters.TxtSBlowerR.Text = CStr(i)

            ElseIf ServiceMode = ServiceModes.CONTROLLER Then

                prFrmTimesCounters.LblSStandbyValue.Text = CStr(i) & " h"
                prFrmTimesCounters.LblSBlowerRValue.Text = CStr(i) & " h"

            End If

            ' Because i is 0 the product is always 0, so a field turns red whenever its saved
            ' counter is not already zero; for example, Saved 120 shows red and Saved 0 shows
            ' black.
            If i * prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Saved Then
                prFrmTimesCounters.TxtSStandby.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblSStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtSStandby.ForeColor = Color.Black
                prFrmTimesCounters.LblSStandbyValue.ForeColor = Color.Black
            End If

            If i * prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Saved Then
                prFrmTimesCounters.TxtSBlowerR.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblSBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtSBlowerR.ForeColor = Color.Black
                prFrmTimesCounters.LblSBlowerRValue.ForeColor = Color.Black
            End If

            ' Both counters are recorded as 0 after the colour checks above have run.
            prDeviceHandle.SaveParaChanges(ParaNames.StandByServiceTime, i)
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerServiceTime, i)


        Catch ex As Exception
            If Debugvar Then ErrorMessage("BtnSCDelete_Click, " & ex.ToString, "FrmTimesCounters")
        End Try
    End Function

    ''' <summary>
    ''' set the time and the date from pc to the device
    ''' </summary>
    ''' <returns>
    ''' true, if the time and the date is correctly set; false, otherwise.
    ''' </returns>
    Public Function WriteDateAndTime() As Boolean
        Dim ret As Integer

        Dim RSflag As Boolean = False
        Dim BlowerSwitchedOff As Boolean = False
        Dim redoubleFlag As Boolean = False  'is to ensure that even if the RS Flag is not set, or no change, that it is overwritten

        Try
            'Bediener wird gefragt, ob wirklich ein StandBy gefahren werden soll
            If DevicePara(ParaNames.TimeSecond).Changed = ParaChangedState.Changed Or _
               DevicePara(ParaNames.TimeMinute).Changed = ParaChangedState.Changed Or _
               DevicePara(ParaNames.TimeHour).Changed = ParaChangedState.Changed Or _
               DevicePara(ParaNames.DateDay).Changed = ParaChangedState.Changed Or _
               DevicePara(ParaNames.DateMonth).Changed = ParaChangedState.Changed Or _
               DevicePara(ParaNames.DateYear).Changed = ParaChangedState.Changed Then
                redoubleFlag = True
            End If

            'Wenn das Gerät sowieso an ist -> abfrage entfällt
            If redoubleFlag = True And prDeviceHandle.PrBlowerState = True Then
                If MsgBox(PRFrmMain.ServiceLng(38) & vbCrLf & PRFrmMain.IniLng(30), vbCritical + vbYesNo + vbDefaultButton2, ProgName) = vbYes Then
                    'Standby-Timer resetten
                    If prDeviceHandle.DevicePara(ParaNames.AutoState).Saved = 1 Then
                        ' The standby timer is paused only when AutoState is saved as 1; RSflag
                        ' records this so the timer is switched back on after the time is sent.
                        IniParaSend()
                        ParaSend(10) = 0        '11
                        RSflag = True
                        ret = CInt(devicelog.DeviceModel.getInstance.PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16)))
                        Thread.Sleep(200)
                    End If
                    'Neue Zeit setzen
                    IniParaSend()
                    ParaSend(15) = 0        '16
                    BlowerSwitchedOff = True
                    ' ParaSend is reset here, so this block carries index 15 as 0 without values
                    ' left over from an earlier command.
                    ret = CInt(devicelog.DeviceModel.getInstance.PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16)))
                    Thread.Sleep(200)
                Else : Return False
                End If
            End If

            'jetzt mit senden fortfahren
            SendParameters(False, True)
            ' Each block write is followed by a 200 ms wait before the next one.
            Thread.Sleep(200)

            'gerät wird später wieder angeschaltet -> (z.B. wenn sowohl Zeitstempel (AutoStan, alle 15 sec.) als auch Zeit gesendet wird)
            If BlowerSwitchedOff Then
                'Neue Zeit setzen
                IniParaSend()
                ' This reverses the index 15 pause from before the send, starting again from a
                ' fresh ParaSend block.
                ParaSend(15) = 1        '16
                ret = CInt(devicelog.DeviceModel.getInstance.PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16)))
                Thread.Sleep(200)
                'Standby Timer anstellen
                If RSflag = True Then
                    IniParaSend()
                    ParaSend(10) = 1        '11
                    ret = CInt(devicelog.DeviceModel.getInstance.PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16)))
                    ' The local AutoState is marked saved and unchanged so it matches what was
                    ' just written to the device.
                    DevicePara(ParaNames.AutoState).Saved = 1
                    DevicePara(ParaNames.AutoState).Value = 1
                    DevicePara(ParaNames.AutoState).Changed = ParaChangedState.NotChanged
                End If
            End If
            ' ret holds only the result of the last WriteData call. When no write ran (nothing
            ' changed, or the blower was off), it stays 0 and the method returns True whatever
            ' SendParameters did.
            If ret = 0 Then
                Return True
            Else
                Return False
            End If

        Catch ex As Exception
            ' After an exception the function falls through without a Return, so the caller gets
            ' False.
            log.Error("error in Method WriteDateAndTime", ex)
        End Try

    End Function

    ''' <summary>
    ''' PatientPara.Save when Para change is saved of RAM, set Changed as not saved at all.
    ''' </summary>
    ''' <param name="pat">Pat if parameter is patient dependent</param>
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As Integer, ByVal i As Integer)
        ' pat selects the patient table, otherwise the device table at index i. The String and
        ' Long overloads do the same.
        If pat = True Then
            PatientPara(i).Changed = Change
            PatientPara(i).Saved = Save
        Else
            DevicePara(i).Changed = Change
            DevicePara(i).Saved = Save
        End If
    End Function

    ''' <summary>
    ''' PatientPara.Save when Para change is saved of RAM, set Changed as not saved at all.
    ''' </summary>
    ''' <param name="pat">Pat if parameter is patient dependent</param>
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As String, ByVal i As Integer)
        If pat = True Then
            PatientPara(i).Changed = Change
            PatientPara(i).Saved = Save
        Else
            DevicePara(i).Changed = Change
            DevicePara(i).Saved = Save
        End If
    End Function

    ''' <summary>
    ''' PatientPara.Save when Para change is saved of RAM, set Changed as not saved at all.
    ''' </summary>
    ''' <param name="pat">Pat if parameter is patient dependent</param>
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As Long, ByVal i As Integer)
        If pat = True Then
            PatientPara(i).Changed = Change
            PatientPara(i).Saved = Save
        Else
            DevicePara(i).Changed = Change
            DevicePara(i).Saved = Save
        End If
    End Function

#End Region


End Class
