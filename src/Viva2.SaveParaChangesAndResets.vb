' Records pending parameter edits for the device and performs a factory reset. The four
' saveParaChanges overloads take a parameter index and a value from the user interface. Indices
' below 256 address DevicePara and indices of 256 and above address PatientPara at the index minus
' 256. Each overload stores the value in Value and sets Changed to 1 when it differs from Saved,
' or to 0 when it matches. DeleteFactory clears memory and patient data, loads defaults into
' factory-flagged parameters, sends them with a timestamp block, reads them back and checks them,
' then refreshes the views. FADeleteClicked zeroes the filter age through SaveParaChanges.
Option Strict Off
Option Explicit On

Imports ObdeRa.common
Imports ObdeRa.interchange
Imports ObdeRa.devicelog
Imports ObdeRa.devicecom
Imports ObdeRa.parameters
Imports ObdeRa.MessageClass

Partial Public Class Viva2
 Inherits MonoLevel


#Region "Device specific Functions"


#Region "Save Parameter changes"


 ''' <summary>
 ''' Integer overload, where SelectedIndex is a list position rather than a value. Stepped
 ''' parameters become Min + SelectedIndex * VStep; for example Min 4, VStep 2 and index 3 give 10.
 ''' Indices not listed, and all indices of 256 and above, change nothing.
 ''' </summary>
 Public Overridable Shadows Function saveParaChanges(ByVal ParaIndex As Integer, ByVal SelectedIndex As Integer)
  Dim i, SubIndex As Integer
  Dim SerialNumber, IntroText As String
  Dim Langu As Integer

  If ParaIndex < 256 Then

   Select Case ParaIndex
    Case ParaNames.PressureInsp, ParaNames.PressureExsp, ParaNames.SoftPressBIPAP, ParaNames.SoftPressCPAP, ParaNames.PressCPAP, _
    ParaNames.SoftStartTime, ParaNames.MaskTestTime, ParaNames.MaskAlarmPress, ParaNames.MaskAlarmTime, ParaNames.MaskAlarmState, _
    ParaNames.AlarmClockSlumber, ParaNames.FilterCycle, ParaNames.BlowerCycle, _
    ParaNames.DisplayIntro, ParaNames.DisplaySWVersion, ParaNames.DisplayTherapy, ParaNames.EEPROMStorage, ParaNames.DisplayParameter, _
    ParaNames.StandByCycle, _
    ParaNames.AutoPress, ParaNames.AutoTime, ParaNames.AutoPress2, _
    ParaNames.SlopeExsp, ParaNames.SlopeInsp, ParaNames.Frequency, ParaNames.DelayTime, ParaNames.Trigger, ParaNames.InspirationPerCent, _
    ParaNames.PressFlex, ParaNames.FlexLevel

     ' The computed value is compared with Saved before Value is overwritten, so choosing the
     ' saved entry again clears the Changed flag.
     If DevicePara(ParaIndex).Min + SelectedIndex * DevicePara(ParaIndex).VStep = DevicePara(ParaIndex).Saved Then
      DevicePara(ParaIndex).Changed = 0
     Else
      DevicePara(ParaIndex).Changed = 1
     End If

     DevicePara(ParaIndex).Value = SelectedIndex * DevicePara(ParaIndex).VStep + DevicePara(ParaIndex).Min

    ' For these two parameters the list position itself is the stored value, with no Min or VStep
    ' scaling.
    Case ParaNames.Mode, ParaNames.MenuType
     If SelectedIndex <> DevicePara(ParaIndex).Saved Then
      DevicePara(ParaIndex).Changed = 1
     Else
      DevicePara(ParaIndex).Changed = 0
     End If
     DevicePara(ParaIndex).Value = SelectedIndex
   End Select
  Else
   SubIndex = ParaIndex - 256
  End If
 End Function

 ''' <summary>
 ''' Long overload for counters, times, states, PIN and date/time fields, compared directly with
 ''' Saved without any scaling.
 ''' </summary>
 Public Overridable Shadows Function saveParaChanges(ByVal ParaIndex As Integer, ByVal lValue As Long)
  Dim i, SubIndex As Integer

  If ParaIndex < 256 Then
   Select Case ParaIndex
    Case ParaNames.FilterTime, ParaNames.StandByTime, ParaNames.BlowerTime, ParaNames.TherapyTime, ParaNames.StandByServiceTime, ParaNames.BlowerServiceTime, ParaNames.StandByRealTime, ParaNames.BlowerRealTime, _
    ParaNames.AlarmClockState, ParaNames.MaskAlarmState, ParaNames.AutoState, _
    ParaNames.PinState, ParaNames.PinCode, _
    ParaNames.DateDay, ParaNames.DateMonth, ParaNames.DateYear, ParaNames.TimeHour, ParaNames.TimeMinute, ParaNames.TimeSecond, _
    ParaNames.AlarmClockHour, ParaNames.AlarmClockMinute

     If DevicePara(ParaIndex).Saved = lValue Then
      DevicePara(ParaIndex).Changed = 0
     Else
      DevicePara(ParaIndex).Changed = 1
     End If

     DevicePara(ParaIndex).Value = lValue
   End Select
  Else
   ' Patient parameters are offset by 256, so ParaIndex 262 selects PatientPara(6); only
   ' sub-indices 6 and 8 to 11 are handled here.
   SubIndex = ParaIndex - 256
   Select Case SubIndex
    Case 6, 8, 9, 10, 11

     If PatientPara(SubIndex).Saved = lValue Then
      PatientPara(SubIndex).Changed = 0
     Else
      PatientPara(SubIndex).Changed = 1
     End If

     PatientPara(SubIndex).Value = lValue
   End Select
  End If
 End Function

 ''' <summary>
 ''' String overload covering the serial number, intro text, language name and the text patient
 ''' fields.
 ''' </summary>
 Public Overridable Shadows Function saveParaChanges(ByVal ParaIndex As Integer, ByVal sValue As String)
  Dim i, SubIndex As Integer
  Dim SerialNumber, IntroText As String
  Dim Langu As Integer

  If ParaIndex < 256 Then
   Select Case ParaIndex
    Case ParaNames.SerialNumber
     If DevicePara(ParaIndex).Saved = sValue Then
      DevicePara(ParaIndex).Changed = 0
     Else
      DevicePara(ParaIndex).Changed = 1
     End If

     DevicePara(ParaIndex).Value = sValue

    Case ParaNames.IntroText

     ' Intro text counts as unchanged when both sides match after trimming, ignoring case.
     If StrComp(Trim(DevicePara(ParaIndex).Saved), Trim(sValue), CompareMethod.Text) = 0 Then
      DevicePara(ParaIndex).Changed = 0
     Else
      Dim changed0 As Char
      changed0 = Microsoft.VisualBasic.Left(DevicePara(ParaIndex).Saved, 1)
      Dim changed1 As Char
      changed1 = Microsoft.VisualBasic.Left(Trim(sValue), 1)
      ' Texts that still differ are treated as unchanged when both begin with Chr(0). An empty
      ' string converted to Char also yields Chr(0), so an empty entry matches a null-filled
      ' stored text.
      If changed0 = Chr(0) And changed1 = Chr(0) Then
       DevicePara(ParaIndex).Changed = 0
      Else
       DevicePara(ParaIndex).Changed = 1
      End If
     End If

     DevicePara(ParaIndex).Value = sValue

    Case ParaNames.Language
     Langu = 0
     ' The language is stored as its position in PRFrmMain.LngLng, found by a case-insensitive
     ' name match.
     For Langu = 0 To UBound(PRFrmMain.LngLng)
      If StrComp(sValue, PRFrmMain.LngLng(Langu), CompareMethod.Text) = 0 Then Exit For
     Next Langu

     ' With no match the loop leaves Langu one past the end; with three names (UBound 2) Langu is
     ' 3, so Value reverts to Saved and Changed is cleared.
     If Langu > UBound(PRFrmMain.LngLng) Then
      DevicePara(ParaIndex).Value = DevicePara(ParaIndex).Saved
      DevicePara(ParaIndex).Changed = 0
     Else
      If Langu <> DevicePara(ParaIndex).Saved Then
       DevicePara(ParaIndex).Changed = 1
      Else
       DevicePara(ParaIndex).Changed = 0
      End If
      DevicePara(ParaIndex).Value = Langu
     End If
   End Select
  Else
   SubIndex = ParaIndex - 256
   Select Case SubIndex
    ' Text patient fields; numeric sub-indices go through the Long overload and sub-index 7
    ' through the Date overload.
    Case 0, 1, 2, 3, 4, 5, 12, 13, 14, 15

     If PatientPara(SubIndex).Saved = sValue Then
      PatientPara(SubIndex).Changed = 0
     Else
      PatientPara(SubIndex).Changed = 1
     End If

     PatientPara(SubIndex).Value = sValue
   End Select
  End If

 End Function

 ''' <summary>
 ''' Date overload, used only for patient sub-index 7.
 ''' </summary>
 Public Overridable Shadows Function saveParaChanges(ByVal ParaIndex As Integer, ByVal dValue As Date)
  Dim i, SubIndex As Integer
  Dim lTemp As Integer

  If ParaIndex >= 256 Then
   SubIndex = ParaIndex - 256
   Select Case SubIndex
    Case 7
     ' Packs the date into one number as day + month*256 + year*65536; 15 March 2020 gives 15 +
     ' 768 + 132382720 = 132383503, which is then compared with Saved.
     lTemp = dValue.Day + dValue.Month * 256 + dValue.Year * 65536

     If PatientPara(SubIndex).Saved = lTemp Then
      PatientPara(SubIndex).Changed = 0
     Else
      PatientPara(SubIndex).Changed = 1
     End If

     PatientPara(SubIndex).Value = lTemp
   End Select
  End If

 End Function


#End Region

#End Region

#Region " Alles functions "
 ''' <summary>
 ''' Define the numbers of the views
 ''' </summary>
 ''' <remarks>needs to be overloaded due to special views</remarks>
 Public Overrides Sub DefViewIndex()

  Try

   ' The view numbers must run consecutively from 0.
   ViewPatient = 0    'must start with 0
   ViewSettings = 1    '             n+1
   ViewTherapy = 2    '             n+1
   ViewDataEvents = 3    '             n+1
   ViewTimesCounters = 4    '             n+1

  Catch ex As Exception
   If Debugvar = True Then ErrorMessage("DefViewIndex, " + ex.ToString, "AutoTREND.vb")
  End Try

 End Sub

 ''' <summary>
 ''' Deletes the memory and transmitts the original factory settings to the device
 ''' </summary>
 ''' <remarks>Is called from the serviceview. The defined original factory parameters are restored. (No Device pin is required for this function)</remarks>
 Public Overrides Function DeleteFactory()
  ' Runs the whole reset in sequence, and any device error jumps to Ext0 so the views are not
  ' refreshed.
  Dim m_lLoop As Integer
  Dim iTemp As Integer
  Dim Status As Integer
  Dim bError As Boolean = False
  Dim SerialNumber As Boolean = False
  Dim Mode As Boolean = False
  Dim sStatus As String
  Dim t0 As New Exception

  Try

   prDeviceHandle.DeleteMemory()

   ' Waits 500 ms after the memory delete before patient data is deleted.
   System.Threading.Thread.Sleep(500)

   sStatus = getResourceString(PRFrmMain.IniLng, 36, "Data Export")
   ChangeProgressCaption(sStatus)

   sStatus = getResourceString(PRFrmMain.IniLng, 47, "Deleting Patient Data")
   ChangeProgressComment(sStatus)

   prDeviceHandle.DeletePatientData()

   sStatus = getResourceString(PRFrmMain.ServiceLng, 8, "Send Original Factory Parameters")
   ChangeProgressComment(sStatus)

   ' read original factory parameters from handle object
   ' send original factory parameters to device

   For m_lLoop = 0 To UBound(DevicePara)
    ' Only factory-flagged parameters are reset to Def; they are marked Changed so that the
    ' readback check below knows which ones to verify.
    If DevicePara(m_lLoop).Factory = True Then
     DevicePara(m_lLoop).Changed = 1
     DevicePara(m_lLoop).Value = DevicePara(m_lLoop).Def
    End If
   Next m_lLoop

   IniParaSend(Bound)
   WriteParaSend()
   WriteServiceParaSend()

   'Kommando 16: Block Nummer Senden
   ParaSend(0) = 0
   iTemp = Now.Second()
   ParaSend(1) = CByte(iTemp)
   iTemp = Now.Minute()
   ParaSend(2) = CByte(iTemp)
   iTemp = Now.Hour()
   ParaSend(3) = CByte(iTemp)
   ParaSend(4) = 255
   iTemp = Now.Day()
   ParaSend(5) = CByte(iTemp)
   iTemp = Now.Month()
   ParaSend(6) = CByte(iTemp)
   iTemp = Now.Year()
   iTemp = iTemp Mod 100
   ParaSend(7) = CByte(iTemp)

   Status = DeviceModel.getInstance.PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))

   bError = False
   ' A nonzero write status is shown to the user with its code and marks the run as failed.
   If Not Status = 0 Then
    MsgBox(PRFrmMain.IniLng(4) & Status & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), 48, ProgName)
    bError = True
   End If

   System.Threading.Thread.Sleep(50)

   sStatus = getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters")
   ChangeProgressComment(sStatus)
   ' The parameters are read back; code 1070 is shown only when the write has not already reported
   ' an error, so at most one message appears.
   If Not DeviceModel.getInstance.PortCommunication.ReadData(0, RCISubCommand.EMPTY_COMMAND) = 0 Then
    If bError = False Then
     MsgBox(PRFrmMain.IniLng(4) & "1070" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), 48, ProgName)
    End If
    bError = True
   End If

   If bError = True Then GoTo Ext0

   DeviceParameterData = DeviceModel.getInstance.PortCommunication.Data
   WriteDeviceParameters(99, DeviceModel.getInstance.PortCommunication.Data)

   ' Check that values are within limits
   If PlausibilityPara() = False Then
    ' A failed plausibility check only warns the user; the reset still continues.
    MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine & PRFrmMain.IniLng(34) & vbNewLine & PRFrmMain.IniLng(35), 48, ProgName)
   End If


   ' set parameter to changed to rewrite original values
   For m_lLoop = 0 To UBound(DevicePara)
    ' Each parameter still flagged after the readback is compared with its default. A match clears
    ' the flag and notes whether the serial number or mode was involved.
    If DevicePara(m_lLoop).Changed = 1 And DevicePara(m_lLoop).Factory = True Then
     If DevicePara(m_lLoop).Def = DevicePara(m_lLoop).Value Then
      If m_lLoop = ParaNames.SerialNumber Then SerialNumber = True
      If m_lLoop = ParaNames.SerialNumber Then SerialNumber = True
      If m_lLoop = ParaNames.Mode Then Mode = True
      DevicePara(m_lLoop).Changed = 0
     Else
      ' A mismatch on index 18 is tolerated. Any other mismatch fails the reset with code 1080.
      If Not m_lLoop = 18 Then        'no setting of default language
       bError = True
       DevicePara(m_lLoop).Changed = 1
      End If
     End If
    End If
   Next m_lLoop

   If bError = True Then
    MsgBox(PRFrmMain.IniLng(4) & "1080" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), 48, ProgName)
    GoTo Ext0
   End If

   m_lLoop = 0
   ' Calls GetRealtimeDataRCI until it succeeds or m_lLoop passes 2, which allows at most four
   ' attempts.
   Do Until GetRealtimeDataRCI() Or m_lLoop > 2
    m_lLoop += 1
   Loop

   ' changes in View, is for update of current displayed data

   PRFrmMain.updateCurrentDeviceData(SerialNumber, Mode)

   ' Pushes the refreshed values into the patient, settings and times/counters views.
   prDeviceHandle.WriteValuesOfView(prFrmPatient)
   prDeviceHandle.WriteValuesOfView(prFrmSettings)
   prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)

  Catch t0
   ' Exceptions are logged and shown to the user.
   log.Error("error, while tried to delete memory and send factory settings", t0)
   ' Any exception in the sequence is logged and shown, and the views are not refreshed.
   MsgBox(t0.Message & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
  End Try
Ext0:
 End Function

 ''' <summary>
 ''' Resets the filter age to zero. In manufacturer service mode the editable text box is set;
 ''' otherwise the label shows "0.0 h".
 ''' </summary>
 Public Overrides Function FADeleteClicked()
  Dim iTemp As Long
  Dim t As New Exception

  Try
   iTemp = 0
   If ServiceMode = ServiceModes.Manufacturer Then
    prFrmTimesCounters.TxtFilterAge.Text = iTemp
   Else
    prFrmTimesCounters.LblFilterAgeValue.Text = Format(iTemp, "0.0") + " h"
   End If

   ' check for changes in FilterAge
   If iTemp * 60 <> prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved Then
    ' The zero age is multiplied by 60 before comparison with Saved. The label turns red whenever
    ' the stored filter time is not zero, marking a pending change.
    prFrmTimesCounters.LblFilterAgeValue.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
   Else
    prFrmTimesCounters.LblFilterAgeValue.ForeColor = System.Drawing.Color.Black
   End If

   ' Records the zero filter time as a pending change, so Changed follows the same comparison
   ' against Saved.
   prDeviceHandle.SaveParaChanges(ParaNames.FilterTime, iTemp)
  Catch t
   If Debugvar = True Then ErrorMessage("FADeleteClicked, " + t.ToString, "AutoCPAP")
  End Try

 End Function

#End Region

End Class
