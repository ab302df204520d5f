' Sets the shared fonts FontNormal, FontNormalBold, FontHead and FontIntro on the controls of the
' patient, settings and times/counters panels. It also chooses which main view is visible and sets
' the headline text for it. It also writes the current patient's parameters into a new PAR file.
' For that write, the patient's memory sections are copied, and the device handle fills the shared
' ParaSend buffer twice: first with parameter values, then with patient values. Each fill is
' copied into its section before the file is saved, merged back and written out. Progress-dialog
' events bracket the save so the dialog opens, advances and closes around it.
#Region "Imports"

Imports System.Threading
Imports System.Resources
Imports Microsoft.Win32

Imports ObdeRa.devicelog
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog.IDeviceData
Imports ObdeRa.devicelog.DeviceModel
Imports ObdeRa.devicelog.DeviceData
Imports ObdeRa.devicelog.TherapyData
Imports ObdeRa.devicelog.PatientData
Imports tl = Tools.Language
Imports Tools.TrendsetParameters
Imports Tools.TrendsetDiagnosticData
Imports Tools.TrendsetDiagnosticTimesCounters

Imports ObdeRa.common
Imports ObdeRa.common.ResourceTools

#End Region


Partial Public Class FrmMain
    Inherits System.Windows.Forms.Form


#Region "Declarations"

#End Region

    ''' <summary>
    ''' Headings get FontHead, switch-like labels and most value labels get FontNormalBold, and
    ''' editable and caption controls get FontNormal. There is no Try here, so an exception (for
    ''' example PRFrmPatient being Nothing) goes to the caller after any fonts already assigned.
    ''' </summary>
    Public Function WriteFontPatient()
        With PRFrmPatient

            .BtnAccept.Font = FontNormal
            .BtnOnoff.Font = FontNormalBold

            .BtnReset.Font = FontNormal

            .LblAutomatic.Font = FontNormalBold
            .LblBirthday.Font = FontNormal
            .LblBlower.Font = FontNormalBold

            ' Unlike the pressure, mode, serial and version value labels below, LblBMIValue and
            ' the LblDisplayValue labels stay FontNormal rather than bold.
            .LblBMI.Font = FontNormal
            .LblBMIValue.Font = FontNormal
            .LblBP.Font = FontNormal

            .LblCharacter.Font = FontHead
            .LblCity.Font = FontNormal
            .LblComment.Font = FontHead

            .LblDisplay.Font = FontHead
            .LblDisplay1.Font = FontNormal
            .LblDisplay2.Font = FontNormal
            .LblDisplay3.Font = FontNormal

            .LblDisplayValue1.Font = FontNormal
            .LblDisplayValue2.Font = FontNormal
            .LblDisplayValue3.Font = FontNormal

            .LblEndPress.Font = FontNormal
            .LblFirstPress.Font = FontNormal

            .LblFName.Font = FontNormal

            .LblGP.Font = FontNormal

            .LblHeating.Font = FontNormalBold

            .LblHeight.Font = FontNormal
            .LblHeightUnit.Font = FontNormalBold

            .LblInsurance.Font = FontNormal

            .LblLeakage.Font = FontNormalBold
            .LblLName.Font = FontNormal

            .LblMasktest.Font = FontNormalBold
            .LblMaxPressure.Font = FontNormal
            .LblMaxPressureValue.Font = FontNormalBold

            .LblMiddlePress.Font = FontNormal
            .LblMinPressure.Font = FontNormal
            .LblMinPressureValue.Font = FontNormalBold
            .LblMode.Font = FontNormal
            .LblModeValue.Font = FontNormalBold

            .LblPatID.Font = FontNormal
            .LblPatient.Font = FontHead
            .LblPhone.Font = FontNormal

            .LblPressure.Font = FontNormalBold
            .LblPressureUnit.Font = FontNormalBold

            .LblSex.Font = FontNormal
            .LblSlash.Font = FontNormal
            .LblSN.Font = FontNormal
            .LblIFlexValue.Font = FontNormalBold
            .LblEFlexValue.Font = FontNormalBold
            .LblSNValue.Font = FontNormalBold
            .LblSoftstart.Font = FontNormalBold

            .LblStartPressure.Font = FontNormal
            .LblStartPressureValue.Font = FontNormalBold

            .LblStreet.Font = FontNormal
            .LblSVersion.Font = FontNormal
            .LblSVersionValue.Font = FontNormalBold
            .LblTest.Font = FontNormal
            .LblTherapy.Font = FontNormalBold

            .LblWeight.Font = FontNormal
            .LblWeightUnit.Font = FontNormalBold
            .LblZipCode.Font = FontNormal


            ' Unit and sex radio buttons use FontNormal, so they match the text boxes they sit
            ' beside.
            .RBtnCm.Font = FontNormal
            .RBtnFemale.Font = FontNormal
            .RBtnIn.Font = FontNormal
            .RBtnKg.Font = FontNormal
            .RBtnLb.Font = FontNormal
            .RBtnMale.Font = FontNormal

            .TxtBirthday.Font = FontNormal
            .TxtCity.Font = FontNormal
            .TxtComment.Font = FontNormal
            .TxtFName.Font = FontNormal
            .TxtGP.Font = FontNormal
            .TxtHeight.Font = FontNormal
            .TxtInsurance.Font = FontNormal

            .TxtLName.Font = FontNormal
            .TxtMax.Font = FontNormal
            .TxtMin.Font = FontNormal
            .TxtPatID.Font = FontNormal
            .TxtPhone.Font = FontNormal
            .TxtStreet.Font = FontNormal
            .TxtWeight.Font = FontNormal
            .TxtZipCode.Font = FontNormal


        End With

    End Function

    ''' <summary>
    ''' Applies the same heading, bold and normal scheme to the settings panel. Here a failure is
    ''' caught and only logged, so the caller never sees it, and every control after the failing
    ''' assignment keeps its old font.
    ''' </summary>
    Public Function WriteFontSettings()

        Try
            With PRFrmSettings

                .BtnAutomatic.Font = FontNormalBold
                .BtnReset.Font = FontNormal
                .BtnSend.Font = FontNormal

                .CboAccuracy.Font = FontNormal
                .CboAlarmDelay.Font = FontNormal

                .CboDelay.Font = FontNormal
                .CboHeating.Font = FontNormal


                ' Intro-text controls are the only ones in these methods that take FontIntro
                ' instead of FontNormal.
                .CboIntroText.Font = FontIntro
                .CboLanguage.Font = FontNormal

                .CboMaskTest.Font = FontNormal
                .CboMenuType.Font = FontNormal
                .CboMode.Font = FontNormal


                .CboPress1.Font = FontNormal
                .CboPress2.Font = FontNormal
                .CboPress3.Font = FontNormal
                .CboPress4.Font = FontNormal
                .CboPress5.Font = FontNormal

                .CboPressDiff.Font = FontNormal

                .CboRsp1.Font = FontNormal
                .CboRsp2.Font = FontNormal
                .CboRsp3.Font = FontNormal

                .LblRsp4Value.Font = FontNormal


                .CboSPress.Font = FontNormal
                .CboSTime.Font = FontNormal
                .CboThreshold.Font = FontNormal

                .ChkPINActive.Font = FontNormal

                .LblAccuracy.Font = FontNormal
                .LblAlarmDelay.Font = FontNormal
                .LblAutomatic.Font = FontNormal
                ' LblAutomaticValue is the one bold label on this panel; all other labels here are
                ' FontNormal or FontHead.
                .LblAutomaticValue.Font = FontNormalBold
                .LblDelay.Font = FontNormal
                .LblDevice.Font = FontHead
                .LblGraphic.Font = FontHead
                .LblHeating.Font = FontNormal


                .LblIntroText.Font = FontHead
                .LblAlarmParameters.Font = FontHead
                .LblAuto.Font = FontHead

                .LblLanguage.Font = FontNormal

                .LblMaskAlarm.Font = FontHead
                .LblMaskTest.Font = FontNormal
                .LblMASwitch.Font = FontNormal

                .LblMenuType.Font = FontNormal

                .LblMode.Font = FontNormal
                .LblPINCode.Font = FontNormal

                .LblPress1.Font = FontNormal
                .LblPress2.Font = FontNormal
                .LblPress3.Font = FontNormal
                .LblPress4.Font = FontNormal
                .LblPress5.Font = FontNormal

                .LblPressDiff.Font = FontNormal

                .LblPressure.Font = FontHead

                .LblRespiration.Font = FontHead
                .LblFLEXSettings.Font = FontHead

                .LblRsp1.Font = FontNormal
                .LblRsp2.Font = FontNormal
                .LblRsp3.Font = FontNormal
                .LblRsp4.Font = FontNormal

                .LblSoftstart.Font = FontHead
                .LblSPress.Font = FontNormal
                .LblSTime.Font = FontNormal
                .LblTest.Font = FontNormal
                .LblThreshold.Font = FontNormal


                .TxtIntro1.Font = FontIntro
                .TxtIntro2.Font = FontIntro

                .TxtPINCode.Font = FontNormal


                .LblDisplay.Font = FontHead
                .LblPin.Font = FontHead
                .LblMask.Font = FontHead

                .LblIntrotext1.Font = FontNormal
                .LblIntrotext2.Font = FontNormal

            End With
        Catch ex As Exception
            ' The exception text goes into the message, and the stack trace is passed as the
            ' format argument.
            log.ErrorFormat("Error in method WriteFontSettings " & ex.ToString, ex.StackTrace)

        End Try
    End Function

    ''' <summary>
    ''' Applies the font scheme to the times/counters panel. Every label here whose name ends in
    ''' Value gets FontNormalBold, and every button, combo box and text box gets FontNormal. As with
    ''' the patient panel, there is no Try, so exceptions reach the caller.
    ''' </summary>
    Public Function WriteFontTimes()
        With PRFrmTimesCounters

            .BtnADU.Font = FontNormal
            .BtnBlowerRDelete.Font = FontNormal

            .BtnEndcheck.Font = FontNormal

            .BtnFADelete.Font = FontNormal

            .BtnIBlowerR.Font = FontNormal
            .BtnIStandby.Font = FontNormal

            .BtnReset.Font = FontNormal

            .BtnSBDelete.Font = FontNormal
            .BtnSCDelete.Font = FontNormal

            .BtnSend.Font = FontNormal
            .BtnSendPCTime.Font = FontNormal

            .BtnTherapyDelete.Font = FontNormal

            .CboBlowerD.Font = FontNormal
            .CboDIntro.Font = FontNormal
            .CboDSVersion.Font = FontNormal
            .CboDTherapy.Font = FontNormal

            .CboFilterD.Font = FontNormal

            .CboIStandbyD.Font = FontNormal

            .CboMC.Font = FontNormal
            .CboPCancel.Font = FontNormal
            .CboSlumber.Font = FontNormal
            .CboStandByD.Font = FontNormal

            .ChkActiveAlarm.Font = FontNormal

            .DTPAlarm.Font = FontNormal

            .LblAlarm.Font = FontHead
            .LblAlarmTime.Font = FontNormal

            .LblBlowerD.Font = FontNormal
            .LblBlowerDS.Font = FontNormal
            .LblBlowerDValue.Font = FontNormalBold
            .LblBlowerR.Font = FontNormal

            .LblBlowerRValue.Font = FontNormalBold

            .LblController.Font = FontNormal
            .LblCounter.Font = FontHead
            .LblDate.Font = FontNormal
            .LblDIntro.Font = FontNormal
            .LblDSVersion.Font = FontNormal
            .LblDTA.Font = FontHead

            .LblDTherapy.Font = FontNormal
            .LblFilterAge.Font = FontNormal
            .LblFilterAgeValue.Font = FontNormalBold
            .LblFilterD.Font = FontNormal

            .LblFilterDValue.Font = FontNormalBold
            .LblIBlowerR.Font = FontNormal
            .LblIBlowerRValue.Font = FontNormalBold

            .LblInternal.Font = FontHead

            .LblIStandby.Font = FontNormal
            .LblIStandbyD.Font = FontNormal
            .LblIStandbyValue.Font = FontNormalBold
            .LblMC.Font = FontNormal

            .LblPCancel.Font = FontNormal
            .LblSBlowerR.Font = FontNormal
            .LblSBlowerRValue.Font = FontNormalBold
            .LblSCounter.Font = FontHead
            .LblSlumber.Font = FontNormal
            .LblSN.Font = FontNormal
            .LblSStandby.Font = FontNormal
            .LblSStandbyValue.Font = FontNormalBold
            .LblStandby.Font = FontNormal
            .LblStandbyValue.Font = FontNormalBold
            .LblStandByD.Font = FontNormal
            .LblTest.Font = FontNormal
            .LblTherapy.Font = FontNormal

            .LblTherapyValue.Font = FontNormalBold
            .LblTime.Font = FontNormal
            .TxtBlowerR.Font = FontNormal

            .TxtController.Font = FontNormal
            .TxtFilterAge.Font = FontNormal
            .TxtIBlowerR.Font = FontNormal
            .TxtIStandby.Font = FontNormal
            .TxtSBlowerR.Font = FontNormal
            .TxtSN.Font = FontNormal
            .TxtSStandby.Font = FontNormal
            .TxtStandby.Font = FontNormal

            .TxtTherapy.Font = FontNormal

            ' The serial-number panel and menu-active controls follow the same rule: headings use
            ' FontHead and the rest use FontNormal.
            .TxtSNPnl.Font = FontNormal
            .LblSNService.Font = FontHead
            .LblSNPnl.Font = FontNormal
            .BtnSNPnl.Font = FontNormal
            .LblMenuActive.Font = FontHead
            .ChkMenuActive.Font = FontNormal
        End With
    End Function

    Public Function WriteFontService()
        With PRFrmService

        End With
    End Function

    ''' <summary>
    ''' Hides every view that exists, then shows the one matching selectedView and sets the headline
    ''' from the MnuLng entry for that view. Patient, settings and diagnostics are shown directly
    ''' here. Statistic, information, cleaning and calendar are handed to showMainView with the same
    ''' enum value. Errors are caught and only written to Debug output, so the user gets no message.
    ''' </summary>
    Private Sub selectMainView(selectedView As MainViews)
        Try
            'hide all views
            If (Not (PRFrmPatient Is Nothing)) Then PRFrmPatient.Visible = False
            ' The Nothing checks let this run before every view has been created. Hiding
            ' everything first means each case below only has to make its own view visible.
            If (Not (PRFrmSettings Is Nothing)) Then PRFrmSettings.Visible = False
            If (Not (m_therapyCalendarView Is Nothing)) Then m_therapyCalendarView.Visible = False
            If (Not (m_therapyInformationsView Is Nothing)) Then m_therapyInformationsView.Visible = False
            If (Not (m_statisticView Is Nothing)) Then m_statisticView.Visible = False
            If (Not (m_APCView Is Nothing)) Then m_APCView.Visible = False
            If (Not (PRFrmTimesCounters Is Nothing)) Then PRFrmTimesCounters.Visible = False

            Select Case selectedView

                Case MainViews.PatientView
                    setHeadlineText(PRFrmMain.MnuLng(17))
                    ' DesignView receives the panel before it becomes visible. Without a device
                    ' handle that call is skipped and the panel is shown as it stands.
                    If prDeviceHandle IsNot Nothing Then prDeviceHandle.DesignView(PRFrmPatient)
                    ' No Nothing check is made on this show step, so a missing PRFrmPatient ends
                    ' in the Catch below.
                    PRFrmPatient.Visible = True

                Case MainViews.SettingsView
                    setHeadlineText(PRFrmMain.MnuLng(18))
                    ' The settings view gets no DesignView call, unlike the patient and
                    ' diagnostics views.
                    PRFrmSettings.Visible = True

                Case MainViews.StatisticView
                    setHeadlineText(PRFrmMain.MnuLng(15))
                    ' For these four views, only the headline is set here; making the view visible
                    ' is left to showMainView.
                    showMainView(selectedView)

                Case MainViews.InformationView
                    setHeadlineText(PRFrmMain.MnuLng(19))
                    showMainView(selectedView)

                Case MainViews.CleaningView
                    setHeadlineText(PRFrmMain.MnuLng(40))
                    showMainView(selectedView)

                Case MainViews.CalendarView
                    setHeadlineText(PRFrmMain.MnuLng(20))
                    showMainView(selectedView)

                Case MainViews.DiagnosticsView
                    setHeadlineText(PRFrmMain.MnuLng(21))
                    ' Same pattern as the patient view: DesignView on the times/counters panel
                    ' when a device handle exists, then it is shown.
                    If prDeviceHandle IsNot Nothing Then prDeviceHandle.DesignView(PRFrmTimesCounters)
                    PRFrmTimesCounters.Visible = True

                Case MainViews.NoDeviceView
                    ' A literal headline is used instead of a MnuLng entry, and every view stays
                    ' hidden.
                    setHeadlineText("Offline")

            End Select

        Catch ex2 As Exception
            ' Debug.WriteLine calls are compiled only when DEBUG is defined, so release builds
            ' drop this trace.
            Debug.WriteLine("error while update toolbar, ex: " & ex2.Message & ", stack: " & ex2.StackTrace)
        End Try


    End Sub

    ''' <summary>
    ''' Builds a new PAR file on the SD card from copies of the current patient's file-info,
    ''' device-info, parameter and patient sections. The parameter and patient sections are
    ''' overwritten with values the device handle collects into ParaSend. On a successful save, the
    ''' file is hidden, its path is recorded, the new parameters are merged into the patient, and
    ''' patient data and parameters are written through the handle. Change flags are then reset and
    ''' the selected mode is refreshed. The three panels are redrawn whether or not the save worked.
    ''' </summary>
    Public Sub SendParametersToSD()
        Dim memoryDeviceInfo() As Byte
        Dim memoryDevicePara() As Byte
        Dim memoryFileInfo() As Byte
        Dim memoryDumpFileTemp() As Byte
        Dim memoryPatientData() As Byte
        Dim file As String
        ' The order of Add calls below fixes the order of the sections handed to SaveFile: file
        ' info, device info, parameters, dump, then patient data.
        Dim filesAdded As New ArrayList
        Try
            '******************************************************************
            'Progress-Dialog Settings
            Dim title As String = ResourceTools.getResourceString(IniLng, 36, "Data Export")
            Dim status As String = ResourceTools.getResourceString(IniLng, 37, "Sending Parameters")
            Dim buttonText As String = ResourceTools.getResourceString(BtnLng, 3, "Cancel")
            ' Matches the progress events raised below: one RaiseProgressBar before the copies,
            ' one after the save, then RaiseProgressBarToMax.
            Dim numberOfSteps As Integer = 3
            Dim sameLine As Boolean = True
            '******************************************************************
            RaiseEvent SetProgressView(title, status, numberOfSteps, buttonText, sameLine)
            RaiseEvent ShowProgressView()

            ' Each Sleep blocks the calling thread for 200 ms between progress events.
            Threading.Thread.Sleep(200)
            'Refresh ProgressBar
            RaiseEvent RaiseProgressBar()
            Threading.Thread.Sleep(200)

            '-------------------------------------------------------
            'Prepare memory for device-file
            '-------------------------------------------------------
            file = m_deviceFileData.getNewPARPath()
            ' Each section is copied into a same-length local array (ReDim to the source's
            ' UBound), so the CurrentPatient buffers stay untouched until the merge after saving.
            ' A Nothing section makes UBound throw, which lands in the Catch.
            ReDim memoryFileInfo(UBound(m_deviceFileData.CurrentPatient.memoryFileInfo))
            m_deviceFileData.CurrentPatient.memoryFileInfo.CopyTo(memoryFileInfo, 0)
            ReDim memoryDeviceInfo(UBound(m_deviceFileData.CurrentPatient.memoryDeviceInfo))
            m_deviceFileData.CurrentPatient.memoryDeviceInfo.CopyTo(memoryDeviceInfo, 0)
            '-------------------------------------------------------
            ReDim memoryDevicePara(UBound(m_deviceFileData.CurrentPatient.memoryDevicePara))
            m_deviceFileData.CurrentPatient.memoryDevicePara.CopyTo(memoryDevicePara, 0)
            ReDim memoryPatientData(UBound(m_deviceFileData.CurrentPatient.memoryPatientData))
            m_deviceFileData.CurrentPatient.memoryPatientData.CopyTo(memoryPatientData, 0)

            ' The recorded change flags are read before anything is sent, so they reflect the
            ' state before this export.
            Dim paradiff As Boolean() = m_deviceFileData.CurrentPatient.DeviceParaChangedInfo
            If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                ' When the device is online with data source SD_INIT, every DevicePara entry is
                ' flagged as changed, so all of them are sent. Otherwise only the recorded
                ' differences are applied through setParaChanges. If there is no current device,
                ' neither branch runs.
                If DeviceModel.getInstance.CurrentDevice.OnlineState = OnlineState.ONLINE And DeviceModel.getInstance.CurrentDevice.DataSource Is DeviceGroup.SD_INIT Then
                    For index As Integer = 0 To Device.DevicePara.Length - 1
                        Device.DevicePara(index).Changed = 1
                    Next
                Else
                    prDeviceHandle.setParaChanges(paradiff)
                End If
            End If

            'Update Entries of the Dump by the panel values
            prDeviceHandle.IniParaSend()
            ' IniParaSend followed by WriteParaSend fills ParaSend with the parameter values, and
            ' writeServiceParasToPDB runs before those bytes are taken.
            prDeviceHandle.WriteParaSend()
            writeServiceParasToPDB()

            ' ParaSend is copied out now because IniPatientSend and WritePatientSend refill it
            ' next. The copy length is the smaller of the two arrays. For example, a 300-byte
            ' ParaSend into a 256-byte section copies 256 bytes. If ParaSend is the shorter one,
            ' the tail of the section keeps the bytes copied from the patient.
            Array.Copy(ParaSend, memoryDevicePara, IIf(ParaSend.Length <= memoryDevicePara.Length, ParaSend.Length, memoryDevicePara.Length))
            'Update Entries of the Dump by the panel values
            prDeviceHandle.IniPatientSend()
            prDeviceHandle.WritePatientSend()

            ' Same length rule, now taking the patient values from the refilled ParaSend.
            Array.Copy(ParaSend, memoryPatientData, IIf(ParaSend.Length <= memoryPatientData.Length, ParaSend.Length, memoryPatientData.Length))

            'add memory-parts to arraylist
            filesAdded.Add(memoryFileInfo)
            filesAdded.Add(memoryDeviceInfo)
            filesAdded.Add(memoryDevicePara)
            filesAdded.Add(memoryDumpFileTemp)
            filesAdded.Add(memoryPatientData)

            ' On a failed save only the message is shown: no path is recorded, no merge or write
            ' happens, and the change flags stay as they were.
            If Not SaveFile(file, filesAdded) Then
                MsgBox("error, couldn't save parameters to SD-Card", MsgBoxStyle.Exclamation)
            Else
                m_deviceFileData.setFileAttributesToHidden(file)

                'add path to pathList
                m_deviceFileData.CurrentPatient.addPathList(file)
                ' The patient's current parameter buffer and the newly built one go to
                ' mergeDevicePara. The Boolean array it returns is stored as the new change
                ' information.
                paradiff = (m_deviceFileData.mergeDevicePara(m_deviceFileData.CurrentPatient.memoryDevicePara, memoryDevicePara))
                m_deviceFileData.setParaChangeInfo(paradiff)

                ' Patient data is written from the local copy, but device parameters are written
                ' from CurrentPatient's buffer after the merge.
                prDeviceHandle.WritePatientData(False, memoryPatientData)     '*** Dies ist der für die SD-Karte notwendige Schritt, um die Werte aus der Dump-Datei in die PAR-Datei zu speichern !!!
                prDeviceHandle.WriteDeviceParameters(0, m_deviceFileData.CurrentPatient.memoryDevicePara)     '*** Dies ist der für die SD-Karte notwendige Schritt, um die Werte aus der Dump-Datei in die PAR-Datei zu speichern !!!

                ' Change flags are reset only on this successful-save path.
                setParasToUnchanged()

                ' The selected mode is read back from the merged parameter buffer, so it reflects
                ' what was just saved.
                DeviceModel.getInstance.CurrentDevice.selectedMode = m_deviceFileData.getSelectedMode(m_deviceFileData.CurrentPatient.memoryDevicePara)

            End If

            '******************************************************************
            'Refresh ProgressBar
            RaiseEvent RaiseProgressBar()

            ' All three panels are refreshed from the handle's values, including after a failed
            ' save.
            prDeviceHandle.WriteValuesofView(PRFrmPatient)
            prDeviceHandle.WriteValuesofView(PRFrmSettings)
            prDeviceHandle.WriteValuesofView(PRFrmTimesCounters)
            '******************************************************************
            'Stop ProgressView
            RaiseEvent RaiseProgressBarToMax()
            ' Holds the full progress bar for 200 ms before returning.
            Threading.Thread.Sleep(200)
            '******************************************************************
        Catch ex As Exception
            ' An exception anywhere after ShowProgressView skips the remaining steps. The user is
            ' told and the dialog is driven to its end here.
            log.ErrorFormat("sendParametersToPDB, " & ex.ToString, "FrmMain.vb")
            MsgBox("error, couldn't save parameters to SD-Card", MsgBoxStyle.Exclamation)
            RaiseEvent RaiseProgressBarToMax()
        End Try
    End Sub

#Region "set language"

#End Region


End Class
