' Two button handlers move patient data between this form and the current device. Reset refills
' each patient control from the last saved values in prDeviceHandle.PatientPara: it colours the
' text black, unpacks the birthday, converts weight and height to the selected units and
' recomputes BMI. Accept checks the device's state and data source. An online CPAP device gets a
' plausibility check and a progress view before prDeviceHandle.AcceptPatientDataClicked. An online
' PDB or SD device goes through SendParametersToSD, and an offline device prompts for a device
' search. Both handlers end with changeSendButtonFrame.
Imports System.Drawing
Imports ObdeRa.devicedef
Imports ObdeRa.common
Imports ObdeRa.common.ResourceTools
Imports ObdeRa.devicelog


Partial Public Class FrmPatient
    Inherits System.Windows.Forms.Form

#Region " Windows Form Designer generated code "

    Friend WithEvents TxtInsurance As System.Windows.Forms.TextBox
    Friend WithEvents TxtGP As System.Windows.Forms.TextBox
    Friend WithEvents TxtComment As System.Windows.Forms.TextBox
#End Region

    ' BtnReset click event (set last saved Patient data like current Patient data in current Device)
    Private Sub BtnReset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            ' Both hold metric values (kilograms and metres) and are used only for the BMI below.
            Dim Weight, Height As Single
            ' patient data: ID
            TxtPatID.ForeColor = Color.Black
            TxtPatID.Text = prDeviceHandle.PatientPara(PatientNames.ID).Saved
            ' patient data: last name
            TxtLName.ForeColor = Color.Black
            TxtLName.Text = prDeviceHandle.PatientPara(PatientNames.LastName).Saved
            ' patient data: first name
            TxtFName.ForeColor = Color.Black
            TxtFName.Text = prDeviceHandle.PatientPara(PatientNames.FirstName).Saved
            ' patient data: sex
            RBtnMale.ForeColor = Color.Black
            RBtnFemale.ForeColor = Color.Black
            ' A saved sex of 1 selects male and 2 selects female. Any other value, including 0,
            ' leaves both radio buttons unchecked.
            If prDeviceHandle.PatientPara(PatientNames.Sex).Saved = 1 Then
                RBtnMale.Checked = True
            ElseIf prDeviceHandle.PatientPara(PatientNames.Sex).Saved = 2 Then
                RBtnFemale.Checked = True
            Else
                RBtnFemale.Checked = False
                RBtnMale.Checked = False
            End If
            ' patient data: birthday
            TxtBirthday.ForeColor = Color.Black
            If (prDeviceHandle.PatientPara(PatientNames.Birthday).Saved <> 0) Then
                ' The birthday is packed into one integer: year times 65536, plus month times 256,
                ' plus day. For example, 2001*65536 + 3*256 + 15 unpacks to year 2001, month 3 and
                ' day 15, because \ binds tighter than And.
                TxtBirthday.Text = DateSerial(prDeviceHandle.PatientPara(PatientNames.Birthday).Saved \ 65536, prDeviceHandle.PatientPara(PatientNames.Birthday).Saved \ 256 And 255, prDeviceHandle.PatientPara(PatientNames.Birthday).Saved And 255).ToShortDateString
                ' The short date string is parsed back with CDate and stored under parameter 263,
                ' so the round trip depends on the current culture's date format.
                prDeviceHandle.SaveParaChanges(263, CDate((TxtBirthday.Text)))
            Else
                TxtBirthday.Text = ""
                ' A zero birthday shows an empty box and stores 0 under the same parameter.
                prDeviceHandle.SaveParaChanges(263, 0L)
            End If
            ' patient data: street
            TxtBirthday.ForeColor = Color.Black
            TxtStreet.ForeColor = Color.Black
            TxtStreet.Text = prDeviceHandle.PatientPara(PatientNames.Street).Saved
            ' patient data: city
            TxtCity.ForeColor = Color.Black
            TxtCity.Text = prDeviceHandle.PatientPara(PatientNames.City).Saved
            ' patient data: zipcode
            TxtZipCode.ForeColor = Color.Black
            TxtZipCode.Text = prDeviceHandle.PatientPara(PatientNames.Zip).Saved
            ' patient data: phone
            TxtPhone.ForeColor = Color.Black
            TxtPhone.Text = prDeviceHandle.PatientPara(PatientNames.Phone).Saved
            ' patient data: weight
            TxtWeight.ForeColor = Color.Black
            If (prDeviceHandle.PatientPara(PatientNames.Weight).Saved <> 0) Then
                ' Saved divided by Convert gives kilograms. In pound mode this is scaled by
                ' 2.204623, so 75.0 kg is shown as 165.3 with the "0.0" format.
                If (UnitWeight = 1) Then
                    RBtnLb.Checked = True
                    RBtnKg.Checked = False
                    TxtWeight.Text = Format(2.204623 * prDeviceHandle.PatientPara(PatientNames.Weight).Saved / prDeviceHandle.PatientPara(PatientNames.Weight).Convert, "0.0")
                Else
                    RBtnKg.Checked = True
                    RBtnLb.Checked = False
                    TxtWeight.Text = Format(prDeviceHandle.PatientPara(PatientNames.Weight).Saved / prDeviceHandle.PatientPara(PatientNames.Weight).Convert, "0.0")
                End If
            Else
                TxtWeight.Text = ""
            End If
            ' patient data: height
            TxtHeight.ForeColor = Color.Black
            If (prDeviceHandle.PatientPara(PatientNames.Height).Saved <> 0) Then
                If (UnitHeight = 1) Then
                    RBtnCm.Checked = False
                    RBtnIn.Checked = True
                    ' Inches come from Saved times 0.393701, rounded to whole units, without
                    ' dividing by Convert. For example, 180 gives 70.87 and is shown as 71.
                    TxtHeight.Text = Math.Round(prDeviceHandle.PatientPara(PatientNames.Height).Saved * 0.393701, 0)
                Else
                    RBtnCm.Checked = True
                    RBtnIn.Checked = False
                    TxtHeight.Text = prDeviceHandle.PatientPara(PatientNames.Height).Saved
                End If
            Else
                TxtHeight.Text = ""
            End If
            ' patient data: min
            TxtMin.ForeColor = Color.Black
            ' A zero diastolic or systolic value is shown as an empty box rather than 0.
            If (prDeviceHandle.PatientPara(PatientNames.BPdias).Saved <> 0) Then
                TxtMin.Text = prDeviceHandle.PatientPara(PatientNames.BPdias).Saved
            Else
                TxtMin.Text = ""
            End If
            ' patient data: max 

            TxtMax.ForeColor = Color.Black
            If (prDeviceHandle.PatientPara(PatientNames.BPsys).Saved <> 0) Then
                TxtMax.Text = prDeviceHandle.PatientPara(PatientNames.BPsys).Saved
            Else
                TxtMax.Text = ""
            End If
            ' patient data: BMI
            LblBMIValue.Text = ""
            ' BMI needs both boxes filled. The saved-height check keeps Height from being zero
            ' before the division. For example, 75 kg and 1.80 m give 75 / 3.24, shown as 23.1.
            If ((TxtWeight.Text <> "") And (TxtHeight.Text <> "")) Then
                If (prDeviceHandle.PatientPara(PatientNames.Height).Saved <> 0) Then
                    Weight = prDeviceHandle.PatientPara(PatientNames.Weight).Saved / prDeviceHandle.PatientPara(PatientNames.Weight).Convert
                    Height = prDeviceHandle.PatientPara(PatientNames.Height).Saved / prDeviceHandle.PatientPara(PatientNames.Height).Convert / 100
                    LblBMIValue.Text = Format((Weight / Height ^ 2), "0.0")
                End If
            End If

            ' patient data: health insurance
            TxtInsurance.ForeColor = Color.Black
            TxtInsurance.Text = prDeviceHandle.PatientPara(PatientNames.Insurance).Saved
            ' patient data: GP
            TxtGP.ForeColor = Color.Black
            TxtGP.Text = prDeviceHandle.PatientPara(PatientNames.Physician).Saved
            ' patient data: comment
            TxtComment.ForeColor = Color.Black
            TxtComment.Text = prDeviceHandle.PatientPara(PatientNames.Comment).Saved


            ' Called after every field is reloaded, so the send button reflects the restored
            ' values.
            changeSendButtonFrame()

        Catch ex As System.Exception
            ' Failures while reloading are swallowed. The message is shown only when Debugvar is
            ' set, and the controls keep whatever was filled before the error.
            If Debugvar Then
                ErrorMessage("BtnReset_Click, " & ex.ToString, "FrmPatient")
            End If
        End Try
    End Sub


    ' BtnAccept click event (set current Patient data in current Device)
    Private Sub BtnAccept_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        ' Read outside the Try blocks so that the Finally section can always reach the main form.
        Dim mainForm As FrmMain = CType(Me.MdiParent, FrmMain)
        Try
            Try
                If (DeviceModel.getInstance().CurrentDevice() IsNot Nothing) Then
                    Dim dev As BreathDevice = DeviceModel.getInstance().CurrentDevice()
                    ' The And here does not short-circuit, and DataSource is compared by reference
                    ' with the DeviceGroup members.
                    If (dev.OnlineState = OnlineState.ONLINE And dev.DataSource Is DeviceGroup.CPAP) Then
                        ' Exiting here still runs the Finally block, which closes the progress
                        ' view and disengages the port even though it was never engaged.
                        If mainForm.checkCalibrationAndShowMessage() Then
                            Exit Sub
                        End If
                        ' While realtime requests are running, no patient data is sent; only the
                        ' message is shown.
                        If (DeviceModel.getInstance().PortCommunication.RegularRequester.IsRealtimeRunning()) Then
                            MsgBox(PRFrmMain.DataLng(23), MsgBoxStyle.OkOnly, ProgName)
                        Else
                            If (PatientPlausibility_Check()) Then
                                ' The port is engaged before sending. The matching
                                ' disengageCurPort sits in Finally, so the port is released on
                                ' every exit path.
                                DeviceModel.getInstance().PortCommunication.engageCurPort()

                                Dim progtitle As String = getResourceString(mainForm.IniLng, 36, "Data Export")
                                Dim progdesc As String = getResourceString(mainForm.IniLng, 44, "Sending Patient Data")
                                Dim cancelbuttontitle As String = getResourceString(mainForm.BtnLng, 3, "Cancel")
                                Dim progtime As Integer = 120
                                Dim canceled As Boolean = True
                                ' The progress view is set up and shown before
                                ' AcceptPatientDataClicked starts, and it is closed in Finally.
                                mainForm.TryToInitProgressView(progtitle, progdesc, progtime, cancelbuttontitle, canceled)
                                mainForm.TryToShowProgressView()

                                prDeviceHandle.AcceptPatientDataClicked()
                                ' Runs only after AcceptPatientDataClicked has returned, so the
                                ' main form picks up the parameter state it left.
                                mainForm.catchParameterChangedStatus()
                            End If
                        End If
                    Else 'dev is sleepdisk
                        ' Online devices whose source is PDB, SD_Device or SD_INIT send their
                        ' parameters through the main form instead of the CPAP path.
                        If (dev.OnlineState = OnlineState.ONLINE And (dev.DataSource Is DeviceGroup.PDB Or dev.DataSource Is DeviceGroup.SD_Device Or dev.DataSource Is DeviceGroup.SD_INIT)) Then
                            mainForm.SendParametersToSD()
                        Else 'dev is offline
                            If (dev.OnlineState = OnlineState.OFFLINE) Then
                                ' For an offline device, answering Yes starts a device search by
                                ' calling the menu handler with this click's sender and arguments.
                                If (MsgBox(mainForm.IniLng(7) & vbNewLine & mainForm.IniLng(25), MsgBoxStyle.YesNo Or MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes) Then
                                    ' SD Device search
                                    mainForm.MnuASearch_Click(sender, e)
                                End If
                            End If
                        End If
                    End If
                    dev = Nothing
                End If
            Catch ex As Exception
                ' Errors in the handler are only logged. The outer Try exists so that the cleanup
                ' in Finally runs regardless.
                log.Error("error, while tried to handle event BtnAccept_Click", ex)
            End Try
        Finally
            ' The cleanup runs after every path, including Exit Sub and logged errors. It also
            ' re-enables the main form and refreshes the send button frame.
            mainForm.TryToCloseProgressView()
            DeviceModel.getInstance().PortCommunication.disengageCurPort()
            mainForm.Enabled = True
            changeSendButtonFrame()
        End Try
    End Sub
End Class
