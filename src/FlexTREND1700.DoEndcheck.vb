' Runs the end check on a FlexTREND1700 from the options ticked in the end-check form, and fills
' that form's fields from the current device parameters. With only the memory option ticked, the
' device memory is erased and nothing else happens. Otherwise, chosen parameters are preset in the
' shared DevicePara array (Value, Changed, Saved, Def) and packed into ParaSend with a clock
' stamp. ParaSend is written to the device, read back and compared with a snapshot; on firmware
' 1.502 or newer, patient data is also reset and checked. DevicePara and ParaSend are shared with
' the Ini/Write send helpers, so the presets must be finished before WriteParaSend packs the
' buffer.
Option Explicit On
Imports System.ComponentModel
Imports System.Threading
Imports ObdeRa.common
Imports ObdeRa.common.Tools
Imports ObdeRa.devicecom
Imports ObdeRa.devicecom.protocol
Imports ObdeRa.devicelog
Imports ObdeRa.gui
Imports ObdeRa.gui.util

Partial Public Class FlexTREND1700
  Inherits Device

#Region "DoEndcheck"
  ''' <summary>
  ''' Returns True only when the end of the Try block is reached. It returns False when no option is
  ''' ticked, when the parameter or patient write fails, when the patient readback fails, or when an
  ''' exception is thrown.
  ''' </summary>
  Public Function DoEndcheck() As Boolean
    Dim CompInx As Integer, EndcheckOption2 As Boolean
    Dim index As Integer
    Dim dateTimePart As Integer
    Dim ParaBefore() As Object
    Dim Errormessage As String
    Dim EraseMemoryWithFactorySettings As Boolean
    Dim SerialNumberWritten As Boolean = False
    Dim ModeWritten As Boolean = False
    Dim BusyComment As String
    Dim wantToContinue As Boolean
    Dim FormEndcheck As FrmEndcheck
    Dim j As Integer

    Try
      DoEndcheck = False

      EraseMemoryWithFactorySettings = False
      EndcheckOption2 = False

      FormEndcheck = prFrmEndcheck
      ' The Memory option sets the erase flag and any other ticked option sets EndcheckOption2.
      ' For example, Memory plus Language sets both flags, then the erase flag is cleared below,
      ' so the memory is deleted in the Else branch before parameters are sent.
      For index = 0 To UBound(FormEndcheck.EndcheckOptions)
        If index = EndcheckSteps.Memory And FormEndcheck.EndcheckOptions(index) Then
          EraseMemoryWithFactorySettings = True
        ElseIf FormEndcheck.EndcheckOptions(index) Then
          EndcheckOption2 = True
        End If
      Next


      If EndcheckOption2 Then            ' 20.09.05
        EraseMemoryWithFactorySettings = False
      End If

      ' With nothing ticked, this exits before the forms are disabled, returning False.
      If Not EndcheckOption2 And Not EraseMemoryWithFactorySettings Then Exit Function

      ' Both forms stay disabled while the device is busy; every later exit path, including the
      ' Catch, enables them again.
      PRFrmMain.Enabled = False
      prFrmEndcheck.Enabled = False

      If EraseMemoryWithFactorySettings Then

        prDeviceHandle.DeleteMemory()

      Else

        If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Memory) Then
          prDeviceHandle.DeleteMemory()
          ' The 4-second pause separates the memory deletion from the parameter traffic that
          ' follows in this branch.
          System.Threading.Thread.Sleep(4000)
        End If

        If EndcheckOption2 Then 'endcheck option2 required

          'Load Progress view
          Dim progTitle As String = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 36, "Data export")
          Dim progCaption As String = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 37, "Sending Parameters")
          Dim progCancelBtnText As String = common.ResourceTools.getResourceString(PRFrmMain.BtnLng, 3, "Cancel")
          Dim progMax As Int32
          ' The larger range of 120 matches the case where the patient-data step further down also
          ' runs, since it uses the same condition.
          If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) And PrSWVersion >= 1.502F Then '1700 synchronize clock for checking time parameter
            progMax = 120
          Else
            progMax = 12
          End If
          Dim progIsMarquee As Boolean = False
          PRFrmMain.TryToInitProgressView(progTitle, progCaption, progMax, progCancelBtnText, progIsMarquee)
          PRFrmMain.TryToShowProgressView()

          IniParaSend()


          ' Parameters flagged Factory get their default value and Changed = 1, so they are sent
          ' and later verified against the readback.
          If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) Then
            For index = 0 To UBound(DevicePara)
              If DevicePara(index).Factory Then
                DevicePara(index).Changed = 1
                DevicePara(index).Value = DevicePara(index).Def
              End If
            Next
          End If

          If prFrmEndcheck.EndcheckOptions(EndcheckSteps.TimeCounters) Then
            'reset Paras, even if it is already zero
            'because the write of SSP1500 parameter lacks of the phase values
            DevicePara(ParaNames.FilterTime).Value = 0 : DevicePara(ParaNames.FilterTime).Changed = 1
            DevicePara(ParaNames.StandByTime).Value = 0 : DevicePara(ParaNames.StandByTime).Changed = 1
            DevicePara(ParaNames.BlowerTime).Value = 0 : DevicePara(ParaNames.BlowerTime).Changed = 1
            DevicePara(ParaNames.TherapyTime).Value = 0 : DevicePara(ParaNames.TherapyTime).Changed = 1
            DevicePara(ParaNames.BlowerServiceTime).Value = 0 : DevicePara(ParaNames.BlowerServiceTime).Changed = 1
            DevicePara(ParaNames.StandByServiceTime).Value = 0 : DevicePara(ParaNames.StandByServiceTime).Changed = 1
          Else
            ' Counters that are not being reset go back to their saved values with Changed = 0,
            ' which keeps them out of the verification loop.
            DevicePara(ParaNames.FilterTime).Value = DevicePara(ParaNames.FilterTime).Saved : DevicePara(ParaNames.FilterTime).Changed = 0
            DevicePara(ParaNames.StandByTime).Value = DevicePara(ParaNames.StandByTime).Saved : DevicePara(ParaNames.StandByTime).Changed = 0
            DevicePara(ParaNames.BlowerTime).Value = DevicePara(ParaNames.BlowerTime).Saved : DevicePara(ParaNames.BlowerTime).Changed = 0
            DevicePara(ParaNames.TherapyTime).Value = DevicePara(ParaNames.TherapyTime).Saved : DevicePara(ParaNames.TherapyTime).Changed = 0
            DevicePara(ParaNames.BlowerServiceTime).Value = DevicePara(ParaNames.BlowerServiceTime).Saved : DevicePara(ParaNames.BlowerServiceTime).Changed = 0
            DevicePara(ParaNames.StandByServiceTime).Value = DevicePara(ParaNames.StandByServiceTime).Saved : DevicePara(ParaNames.StandByServiceTime).Changed = 0
          End If

          If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Language) Then
            DevicePara(ParaNames.Language).Changed = 1
            DevicePara(ParaNames.Language).Value = prFrmEndcheck.SavedLanguageIndex
          End If

          ' Unless the serial option is ticked, any edit is discarded and the serial is not
          ' verified, so SerialNumberWritten stays False.
          If Not prFrmEndcheck.EndcheckOptions(EndcheckSteps.SerialNumber) Then
            DevicePara(ParaNames.SerialNumber).Changed = 0
            DevicePara(ParaNames.SerialNumber).Value = DevicePara(ParaNames.SerialNumber).Saved
          End If

          If Not prFrmEndcheck.EndcheckOptions(EndcheckSteps.IntroText) Then
            DevicePara(ParaNames.IntroText).Changed = 0
            DevicePara(ParaNames.IntroText).Value = DevicePara(ParaNames.IntroText).Saved
          End If

          WriteParaSend()
          WriteServiceParaSend()

          ' The first eight entries of ParaSend are overwritten with a clock stamp after the Write
          ' helpers fill the buffer: 0, second, minute, hour, 255, day, month and year Mod 100.
          ' For 14:05:09, entries 1 to 3 become 9, 5 and 14.
          ParaSend(0) = 0
          Dim dtNow As Date = Now
          dateTimePart = Second(dtNow)
          ParaSend(1) = dateTimePart
          dateTimePart = Minute(dtNow)
          ParaSend(2) = dateTimePart
          dateTimePart = Hour(dtNow)
          ParaSend(3) = dateTimePart
          ParaSend(4) = 255
          dateTimePart = DateAndTime.Day(dtNow)
          ParaSend(5) = dateTimePart
          dateTimePart = Month(dtNow)
          ParaSend(6) = dateTimePart
          dateTimePart = Year(dtNow)
          dateTimePart = dateTimePart Mod 100
          ParaSend(7) = dateTimePart

          ' The snapshot holds the values that were meant to be sent; the loop after the readback
          ' compares DevicePara values against it.
          ReDim ParaBefore(UBound(DevicePara))
          For index = 0 To UBound(DevicePara)
            ParaBefore(index) = DevicePara(index).Value
          Next

          Thread.Sleep(3000)


          ' Block 16 is written with ParaSend. A nonzero result is shown as the error code, and
          ' the function exits with False after enabling the forms again.
          CompInx = DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, GetBlockNumber(16))

          ' wantToContinue acts as an error flag here: True means a readback or comparison failed.
          wantToContinue = False
          If CompInx <> 0 Then
            Errormessage = PRFrmMain.IniLng(4) + CStr(CompInx) + vbCrLf + PRFrmMain.IniLng(5) + vbCrLf + PRFrmMain.IniLng(39)
            MsgBox(Errormessage, vbExclamation, ProgName)
            PRFrmMain.Enabled = True
            prFrmEndcheck.Enabled = True       '10.02.2009
            prFrmEndcheck.Activate()
            Exit Function
          Else
            Thread.Sleep(500)

            BusyComment = common.ResourceTools.getResourceString(PRFrmMain.ServiceLng, 38, "Checking Parameters")
            ChangeProgressComment(BusyComment)

            ' Command 0 reads the parameters back. On failure, error 1070 is shown and
            ' verification and the realtime refresh are skipped, but the function carries on to
            ' the patient step.
            If DeviceModel.getInstance().PortCommunication.ReadData(0, RCISubCommand.EMPTY_COMMAND) <> 0 Then
              If Not wantToContinue Then
                Errormessage = PRFrmMain.IniLng(4) + "1070" + vbCrLf + PRFrmMain.IniLng(5) + vbCrLf + PRFrmMain.IniLng(39)
                MsgBox(Errormessage, vbExclamation, ProgName)
              End If
              wantToContinue = True
            End If

            If Not wantToContinue Then
              DeviceParameterData = DeviceModel.getInstance().PortCommunication.Data
              WriteDeviceParameters(0, DeviceModel.getInstance().PortCommunication.Data)
              If Not PlausibilityPara() Then
                Errormessage = PRFrmMain.IniLng(4) + "1060" + vbCrLf + PRFrmMain.IniLng(34) + vbCrLf + PRFrmMain.IniLng(35)
                MsgBox(Errormessage, vbExclamation, ProgName)
              End If

              For index = 0 To UBound(ParaBefore)

                If DevicePara(index).Changed = 1 Then
                  If DevicePara(index).Value = ParaBefore(index) Then
                    If index = ParaNames.SerialNumber Then
                      SerialNumberWritten = True
                    End If
                    If index = ParaNames.Mode Then
                      ModeWritten = True
                    End If
                    DevicePara(index).Changed = 0
                  Else
                    wantToContinue = True
                    DevicePara(index).Changed = 1
                  End If
                End If

              Next index

              If wantToContinue Then
                Errormessage = PRFrmMain.IniLng(4) + "1080" + vbCrLf + PRFrmMain.IniLng(5) + vbCrLf + PRFrmMain.IniLng(39)
                MsgBox(Errormessage, vbExclamation, ProgName)
              End If

              index = 0
              ' Or does not short-circuit, so GetRealtimeDataRCI is called for index 0 through 3:
              ' at most four attempts, stopping at the first True.
              Do Until GetRealtimeDataRCI() Or index > 2
                index += 1
              Loop
              PRFrmMain.updateCurrentDeviceData(SerialNumberWritten, ModeWritten)
            End If 'If Not wantToContinue
          End If


          ' The flag is cleared so that a parameter-stage failure does not stop the patient step.
          wantToContinue = False

          ' Patient data is reset only when the parameter option is ticked and the firmware
          ' version is at least 1.502.
          If prFrmEndcheck.EndcheckOptions(EndcheckSteps.Para) And PrSWVersion >= 1.502F Then

            'patient_data

            Dim ProgressCaption As String

            ProgressCaption = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 36, "Data Export")
            ChangeProgressCaption(ProgressCaption)

            BusyComment = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 47, "Deleting Patient Data")
            ChangeProgressComment(BusyComment)

            Dim patientIndex As Integer
            ' Value and Saved are both set to the default with Changed = 1. The later check of
            ' Value against Saved therefore confirms that the device returned the defaults.
            For patientIndex = 0 To UBound(PatientPara)
              PatientPara(patientIndex).Value = PatientPara(patientIndex).Def
              PatientPara(patientIndex).Saved = PatientPara(patientIndex).Def
              PatientPara(patientIndex).Changed = 1
            Next

            IniPatientSend()              ' Sendepuffer anlegen
            WritePatientSend()

            ' Block 128 is written. A result of 99999 is not treated as a failure; any other
            ' nonzero result aborts with False.
            CompInx = _
              DeviceModel.getInstance().PortCommunication.WriteData(128, ParaSend, prDeviceHandle.GetBlockNumber(128))
            wantToContinue = False
            If CompInx <> 0 And CompInx <> 99999 Then
              Errormessage = PRFrmMain.IniLng(4) + CStr(CompInx) + vbCrLf + PRFrmMain.IniLng(5) + vbCrLf + PRFrmMain.IniLng(39)
              MsgBox(Errormessage, vbExclamation, ProgName)
              PRFrmMain.Enabled = True
              prFrmEndcheck.Enabled = True
              prFrmEndcheck.Activate()
              Exit Function
            ElseIf CompInx = 99999 Then

              'MANUAL SENDING (was done in the old code) !
              Dim data(15) As Integer
              For index = 0 To 15
                data(index) = 0
              Next

              Thread.Sleep(50)
              ' In the 99999 case, command 112 is read at once, and on success the patient data is
              ' stored and checked for plausibility.
              If DeviceModel.getInstance().PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND) _
              = 0 Then
                Dim index_i As Integer
                For index_i = 0 To 40
                  If index_i <= LastReadSequenz Then
                    Select Case index_i
                      Case 0 To 4
                        If index_i <= 2 Then data(index_i) = 1
                        If index_i = 3 Then data(5) = 1
                        If index_i = 4 Then data(6) = 1
                      Case 5
                        data(7) = 1
                        data(3) = 1
                        data(4) = 1
                        data(9) = 1
                        data(10) = 1
                        data(11) = 1
                        data(12) = 1
                      Case 6 To 8
                        If index_i = 6 Then data(8) = 1
                        If index_i = 7 Then data(13) = 1
                        If index_i = 8 Then data(14) = 1
                      Case 40
                        data(15) = 1
                    End Select

                  End If
                Next index_i


                PatientData = DeviceModel.getInstance().PortCommunication.Data
                WritePatientData(False, DeviceModel.getInstance().PortCommunication.Data)
                If Not PlausibilityPatientPara() Then
                  Errormessage = PRFrmMain.IniLng(4) + "1060" + vbCrLf + PRFrmMain.IniLng(5) + vbCrLf + PRFrmMain.IniLng(39)
                  MsgBox(Errormessage, vbExclamation, ProgName)
                End If
              End If
            End If
            Thread.Sleep(50)

            BusyComment = common.ResourceTools.getResourceString(PRFrmMain.IniLng, 45, "Checking Patient Data")
            ChangeProgressComment(BusyComment)

            ' testen ob read erfolgreich
            If DeviceModel.getInstance().PortCommunication.ReadData(112, RCISubCommand.EMPTY_COMMAND) <> 0 Then
              If Not wantToContinue Then
                Errormessage = PRFrmMain.IniLng(4) + "1070" + vbCrLf + PRFrmMain.IniLng(5) + vbCrLf + PRFrmMain.IniLng(39)
                MsgBox(Errormessage, vbExclamation, ProgName)
              End If
              wantToContinue = True
            End If
            If wantToContinue Then
              PRFrmMain.Enabled = True
              prFrmEndcheck.Enabled = True
              prFrmEndcheck.Activate()
              Exit Function
            End If


            ' The readback replaces PatientData, and WritePatientData is given the same buffer
            ' before the plausibility check.
            PatientData = DeviceModel.getInstance().PortCommunication.Data
            WritePatientData(False, DeviceModel.getInstance().PortCommunication.Data)
            If Not PlausibilityPatientPara() Then
              Errormessage = PRFrmMain.IniLng(4) + "1060" + vbCrLf + PRFrmMain.IniLng(5) + vbCrLf + PRFrmMain.IniLng(39)
              MsgBox(Errormessage, vbExclamation, ProgName)
            End If

            ' zu vergleichende Parameter auf ursprünglichen Zustand 
            For j = 0 To UBound(PatientPara)
              If PatientPara(j).Changed = 1 Then
                If PatientPara(j).Value = PatientPara(j).Saved Then
                  PatientPara(j).Changed = 0
                Else
                  wantToContinue = True
                  PatientPara(j).Changed = 1
                End If
              End If
            Next
            If wantToContinue Then
              Errormessage = PRFrmMain.IniLng(4) + "1080" + vbCrLf + PRFrmMain.IniLng(5) + vbCrLf + PRFrmMain.IniLng(39)
              MsgBox(Errormessage, vbExclamation, ProgName)
            End If

            prDeviceHandle.RefreshPatientData()

          End If

          ' After the checks, the settings form is marked not initialized, the patient view values
          ' are written through the device handle, and identifyDevice runs.
          prFrmSettings.IsInitialized = False
          prDeviceHandle.WriteValuesOfView(prFrmPatient)
          identifyDevice()

        End If   'Endcheck Option 2 etc.
      End If
      ' Normal completion, reached from the erase-only path too. It returns True even when 1060,
      ' 1070 or 1080 messages were shown before reaching this point.
      PRFrmMain.Enabled = True
      prFrmEndcheck.Enabled = True       '10.02.2009
      prFrmEndcheck.Activate()
      DoEndcheck = True

    Catch ex As Exception
      ' DoEndcheck was set to False at the start, so an exception returns False after logging and
      ' enabling the forms again.
      log.Error("error in Method DoEndcheck", ex)
      PRFrmMain.Enabled = True
      If prFrmEndcheck IsNot Nothing Then prFrmEndcheck.Enabled = True
    End Try

  End Function


    ''' <summary>
    ''' Fills the end-check form: the language combo, two 16-character serial boxes, two
    ''' 16-character intro lines, and an intro preset combo that defaults to a no-change entry. Text
    ''' colours are reset to black. Errors are reported only when Debugvar is set.
    ''' </summary>
    Public Overridable Function EndcheckUpdateDisplayData()

        Dim index As Integer
        Dim Intro1, Intro2 As String

        Try
            Dim frmEndcheckTemp As FrmEndcheck = prFrmEndcheck

            ' The combo is filled through a local reference and assigned back to the form.
            Dim cboLanguageTemp As ComboBox = frmEndcheckTemp.CboLanguage
            gui.ViewUtils.initializeLanguageCombo(cboLanguageTemp, Device.getExistingLanguagesList())
            frmEndcheckTemp.CboLanguage = cboLanguageTemp

            With prFrmEndcheck
                .TxtSerial1.MaxLength = 16
                .TxtSerial2.MaxLength = 16
                ' Left and Right each take up to 16 characters. A serial of 16 or fewer characters
                ' appears in both boxes; a 20-character one shows characters 1–16 in the first box
                ' and 5–20 in the second.
                .TxtSerial1.Text = Trim(Left(DevicePara(ParaNames.SerialNumber).Value, 16))
                .TxtSerial2.Text = Trim(Right(DevicePara(ParaNames.SerialNumber).Value, 16))

                ' Intro text longer than 16 characters is split into characters 1–16 and 17–32,
                ' each with trailing spaces trimmed; anything past 32 is not shown.
                If Len(DevicePara(ParaNames.IntroText).Value) > 16 Then
                    Intro1 = Left(DevicePara(ParaNames.IntroText).Value, 16)
                    Intro1 = Intro1.TrimEnd(" "c)
                    .TxtIntro1.Text = Intro1
                    Intro2 = Mid(DevicePara(ParaNames.IntroText).Value, 17, 16)
                    Intro2 = Intro2.TrimEnd(" "c)
                    .TxtIntro2.Text = Intro2
                ElseIf Len(DevicePara(ParaNames.IntroText).Value) <= 16 Then
                    Intro1 = Left(DevicePara(ParaNames.IntroText).Value, 16)
                    Intro1 = Intro1.TrimEnd(" "c)
                    .TxtIntro1.Text = Intro1
                    .TxtIntro2.Text = ""
                Else
                    .TxtIntro1.Text = ""
                    .TxtIntro2.Text = ""
                End If

                .CboIntroText.Items.Clear()
                ' Intro1 to Intro18 take indexes 0–17, so the appended entry sits at index 18,
                ' which is selected.
                For index = 1 To 18
                    .CboIntroText.Items.Add("Intro" & index)
                Next
                .CboIntroText.Items.Add(PRFrmMain.DeviceLng(32)) 'don´t change any value
                .CboIntroText.SelectedIndex = 18

                ' Black foreground resets any highlight colour the fields may carry from earlier
                ' use.
                .TxtIntro1.ForeColor = Color.Black
                .TxtIntro2.ForeColor = Color.Black
                .CboIntroText.ForeColor = Color.Black
                .CboLanguage.ForeColor = Color.Black
                .TxtSerial1.ForeColor = Color.Black
                .TxtSerial2.ForeColor = Color.Black

            End With

        Catch ex As Exception
            If Debugvar Then
                ErrorMessage("EndcheckUpdateDisplayData, " & ex.ToString(), "AutoTREND.vb")
            End If
        End Try

    End Function
#End Region

End Class
