' Resets service time counters shown on the times-and-counters form, and writes a changed date and
' time to the device while managing the blower. Each delete method sets its counter to zero, shows
' the zero in a text box (developer mode) or a label, colours both controls by comparing the new
' value with the stored one, and hands the zero to SaveParaChanges. WriteDateAndTime may stop the
' blower and automatic mode through block 16 of the shared ParaSend buffer, then send parameters,
' then switch them back on. The SetChanged overloads set the Changed and Saved fields on a patient
' or device parameter.
Imports System.Threading

Partial Public Class PRISMA2
    Inherits BiLevel

#Region "delete"
    ''' <summary>
    ''' Resets the blower running time. Because Counter is zero, the product with Convert is always
    ''' 0, so the controls turn red only when Saved is not 0 (Saved 1200 gives red, Saved 0 gives
    ''' black). Both the text box and the label are coloured, so the one visible in the current mode
    ''' shows the right colour.
    ''' </summary>
    Public Overrides Function BlowerDeleteClicked()
        Try
            Dim Counter As Long = 0
            If ServiceMode = eSERVICEMODE.SM_DEVELOPER Then
                prFrmTimesCounters.TxtBlowerR.Text = Counter
            Else
                ' Format with "0.0" gives the label text "0.0 h".
                prFrmTimesCounters.LblBlowerRValue.Text = Format(Counter, "0.0") & " h"
            End If
            If Counter * prDeviceHandle.DevicePara(ParaNames.BlowerTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerTime).Saved Then
                prFrmTimesCounters.TxtBlowerR.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtBlowerR.ForeColor = Color.Black
                prFrmTimesCounters.LblBlowerRValue.ForeColor = Color.Black
            End If
            ' The colour above is decided from Saved as it was read before this call.
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerTime, Counter)
        Catch Ex As Exception
            If Debugvar Then ErrorMessage("BtnBlowerRDelete_Click, " & Ex.ToString, "FrmTimesCounters")
        End Try
    End Function

    ''' <summary>
    ''' Resets the therapy time in the same way as the blower time: zero is shown, the controls are
    ''' coloured by comparison with Saved, and zero is passed to SaveParaChanges.
    ''' </summary>
    Public Overrides Function TherapyDeleteClicked()
        Try
            Dim Counter As Long = 0
            If ServiceMode = eSERVICEMODE.SM_DEVELOPER Then
                prFrmTimesCounters.TxtTherapy.Text = Counter
            Else
                prFrmTimesCounters.LblTherapyValue.Text = Format(Counter, "0.0") & " h"
            End If
            If Counter * prDeviceHandle.DevicePara(ParaNames.TherapyTime).Convert <> prDeviceHandle.DevicePara(ParaNames.TherapyTime).Saved Then
                prFrmTimesCounters.TxtTherapy.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblTherapyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtTherapy.ForeColor = Color.Black
                prFrmTimesCounters.LblTherapyValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.TherapyTime, Counter)
        Catch Ex As Exception
            If Debugvar Then ErrorMessage("BtnTherapyDelete_Click, " & Ex.ToString, "FrmTimesCounters")
        End Try
    End Function

    ''' <summary>
    ''' Resets the standby service time and the blower service time together. The text is set only
    ''' in developer or service mode, and the labels show "0 h" without the one-decimal format. The
    ''' colouring and both saves run in every mode.
    ''' </summary>
    Public Overrides Function DeleteRSCounters()
        Try
            Dim Counter As Long = 0
            If ServiceMode = eSERVICEMODE.SM_DEVELOPER Then
                prFrmTimesCounters.TxtSStandby.Text = Counter
                prFrmTimesCounters.TxtSBlowerR.Text = Counter
            ElseIf ServiceMode = eSERVICEMODE.SM_SERVICE Then
                prFrmTimesCounters.LblSStandbyValue.Text = Counter & " h"
                prFrmTimesCounters.LblSBlowerRValue.Text = Counter & " h"
            End If
            If Counter * prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Convert <> prDeviceHandle.DevicePara(ParaNames.StandByServiceTime).Saved Then
                prFrmTimesCounters.TxtSStandby.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblSStandbyValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtSStandby.ForeColor = Color.Black
                prFrmTimesCounters.LblSStandbyValue.ForeColor = Color.Black
            End If
            If Counter * prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Convert <> prDeviceHandle.DevicePara(ParaNames.BlowerServiceTime).Saved Then
                prFrmTimesCounters.TxtSBlowerR.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                prFrmTimesCounters.LblSBlowerRValue.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmTimesCounters.TxtSBlowerR.ForeColor = Color.Black
                prFrmTimesCounters.LblSBlowerRValue.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.StandByServiceTime, Counter)
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerServiceTime, Counter)
        Catch Ex As Exception
            If Debugvar Then ErrorMessage("BtnSCDelete_Click, " & Ex.ToString, "FrmTimesCounters")
        End Try
    End Function
#End Region

#Region "Para"

    ''' <summary>
    ''' Returns True only when each block-16 write returned 0. It returns False when the user
    ''' declines the prompt, when any of those writes fails, or when an exception is caught.
    ''' </summary>
    Public Overrides Function WriteDateAndTime() As Boolean
        Dim STMRES As Integer
        Dim WriteOk As Boolean = True
        Dim BlowerOnBefore As Boolean = False
        Dim AutoReset As Boolean = False
        Dim BlowerStopped As Boolean = False
        Try
            ' Or does not short-circuit, so all six clock and date flags are read. A change to any
            ' one of them sets AutoReset.
            If Device.DevicePara(ParaNames.TimeSecond).Changed = 1 Or Device.DevicePara(ParaNames.TimeMinute).Changed = 1 Or _
              Device.DevicePara(ParaNames.TimeHour).Changed = 1 Or Device.DevicePara(ParaNames.DateDay).Changed = 1 Or _
              Device.DevicePara(ParaNames.DateMonth).Changed = 1 Or Device.DevicePara(ParaNames.DateYear).Changed = 1 Then
                AutoReset = True
            End If
            BlowerOnBefore = False
            ' The prompt runs only when the clock changed and the blower is on. Otherwise nothing
            ' is stopped, and parameters are sent straight away.
            If AutoReset And prDeviceHandle.PrBlowerState = True Then
                ' DefaultButton2 makes No the default answer. Choosing No returns False before
                ' anything is sent to the device.
                If MsgBox(PRFrmMain.ServiceLng(38) & vbNewLine & PRFrmMain.IniLng(30), MsgBoxStyle.YesNo + MsgBoxStyle.Critical + MsgBoxStyle.DefaultButton2, ProgName) = MsgBoxResult.Yes Then
                    ' IniParaSend is called before any ParaSend entries are edited for block 16.
                    prDeviceHandle.IniParaSend()
                    If prDeviceHandle.DevicePara(ParaNames.AutoState).Saved = 1 Then
                        ' Automatic mode is cleared only when its saved state is 1, and
                        ' BlowerOnBefore records this so that it is restored later.
                        ParaSend(10) = 0
                        BlowerOnBefore = True
                    End If
                    ' BlowerStopped is set before the write. If WriteData throws, the catch block
                    ' still attempts the restart.
                    ParaSend(15) = 0
                    BlowerStopped = True
                    ' A non-zero result from WriteData counts as a failure but does not stop the
                    ' sequence.
                    STMRES = devicelog.DeviceModel.getInstance.PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                    If STMRES <> 0 Then WriteOk = False
                Else
                    Return False
                End If
            End If
            ' The 200 ms pauses space the stop write, the parameter send and the restart write
            ' apart.
            Thread.Sleep(200)
            ' The parameters are sent after the stop write and before the restart.
            SendParameters(False, True)
            Thread.Sleep(200)
            ' The restart runs only when the blower was stopped above.
            If BlowerStopped Then
                ParaSend(15) = 1
                STMRES = devicelog.DeviceModel.getInstance.PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                If STMRES <> 0 Then WriteOk = False
                Thread.Sleep(200)
                If BlowerOnBefore Then
                    ' IniParaSend runs again here, before entry 10 is set for the second block-16
                    ' write.
                    prDeviceHandle.IniParaSend()
                    ParaSend(10) = 1
                    STMRES = devicelog.DeviceModel.getInstance.PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                    If STMRES <> 0 Then WriteOk = False
                    ' The local AutoState record is set to on with no pending change, even if the
                    ' write above failed.
                    Device.DevicePara(ParaNames.AutoState).Saved = 1
                    Device.DevicePara(ParaNames.AutoState).Value = 1
                    Device.DevicePara(ParaNames.AutoState).Changed = 0
                End If
            End If
            ' Any failed block-16 write makes the return value False. An exception is logged and
            ' the function returns False.
            If WriteOk Then
                Return True
            End If
            Return False
        Catch ex As Exception
            ' After logging, control falls out of the function, which returns the Boolean default,
            ' False.
            log.Error("error in Method WriteDateAndTime", ex)
            ' A blower and automatic mode paused above are switched on again.
            If BlowerStopped Then
                ' The restart has its own Try so that a second failure is only logged and does not
                ' escape. Return codes are ignored here.
                Try
                    ParaSend(15) = 1
                    devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
                    Thread.Sleep(200)
                    If BlowerOnBefore Then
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

    ''' <summary>
    ''' The overload is chosen by the type of Save: Integer, String or Long. If pat is True, the
    ''' fields of PatientPara(i) are set; otherwise those of DevicePara(i) are set.
    ''' </summary>
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As Integer, ByVal i As Integer)
        If pat Then
            Device.PatientPara(i).Changed = Change
            Device.PatientPara(i).Saved = Save
        Else
            Device.DevicePara(i).Changed = Change
            Device.DevicePara(i).Saved = Save
        End If
    End Function

    ''' <summary>
    ''' String overload. It sets Changed and Saved on the same patient or device entry.
    ''' </summary>
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As String, ByVal i As Integer)
        If pat Then
            Device.PatientPara(i).Changed = Change
            Device.PatientPara(i).Saved = Save
        Else
            Device.DevicePara(i).Changed = Change
            Device.DevicePara(i).Saved = Save
        End If
    End Function

    ''' <summary>
    ''' Long overload. It behaves like the Integer and String overloads.
    ''' </summary>
    Public Function SetChanged(ByVal pat As Boolean, ByVal Change As Integer, ByVal Save As Long, ByVal i As Integer)
        If pat Then
            Device.PatientPara(i).Changed = Change
            Device.PatientPara(i).Saved = Save
        Else
            Device.DevicePara(i).Changed = Change
            Device.DevicePara(i).Saved = Save
        End If
    End Function
#End Region

End Class
