' Writes an edited serial number to the device and then redraws the views, and fills the patient
' form from stored patient and device parameters, converting units and computing BMI.
' SendSerialNumber disables the main form. It builds the ParaSend buffer through IniParaSend(79),
' WriteParaSend and WriteServiceParaSend, and only then overlays the serial number. It sends the
' buffer with code 65 and, if the write returns 0, redraws the times/counters view and the patient
' header through WriteValuesOfView. WriteValuesOfView only reads parameters and sets controls.
Option Strict Off
Option Explicit On
Imports System.Timers
Imports System.Threading


Partial Public Class BiLevel
  Inherits Device

#Region "Public Methods"

  Public Overridable Function SendSerialNumber()
    Dim ISerial As Long
    Dim writeResult, II As Long
    Dim serialRest As String
    Dim serialNumberChanged, modeChanged As Boolean
    Try
      serialNumberChanged = True
      modeChanged = False
      ' The main form stays disabled until the write fails or the views are redrawn; DoEvents lets
      ' the disabled state paint before the blocking work.
      Deklarationen.PRFrmMain.Enabled = False
      System.Windows.Forms.Application.DoEvents()
      ' The serial number is placed in the buffer after these three calls, so it is what slots 40
      ' to 47 hold when the buffer is sent.
      prDeviceHandle.IniParaSend(79)
      WriteParaSend()
      WriteServiceParaSend()

      ISerial = Deklarationen.ParaNames.SerialNumber
      If Device.DevicePara(ISerial).Changed = "1" Then

        ' Write serial number to device
        II = 40
        serialRest = Device.DevicePara(ISerial).Value
        ' Copies one character code per slot into the eight slots 40 to 47, so a longer serial is
        ' cut to its first 8 characters and a shorter one is padded with spaces; "AB12" gives
        ' 65,66,49,50,32,32,32,32.
        Do While II < 48
          If Len(serialRest) > 0 Then
            Deklarationen.ParaSend(II) = Asc(Left(serialRest, 1))
            serialRest = Mid(serialRest, 2)
          Else
            Deklarationen.ParaSend(II) = 32 ' Asc(" ")
          End If
          II = II + 1
        Loop
      End If
      ' The flag is cleared whether or not it was set, and before the write, so a failed write
      ' still leaves it cleared.
      Device.DevicePara(ISerial).Changed = 0
      ' reset changed flag for serial number
      writeResult = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(65, Deklarationen.ParaSend)
      ' A non-zero result shows the error code, re-enables the form and returns without clearing
      ' TherapyData or refreshing any view.
      If writeResult <> 0 Then
        MsgBox(Deklarationen.PRFrmMain.IniLng(4) & CStr(writeResult) + vbCrLf + Deklarationen.PRFrmMain.IniLng(5) + vbCrLf +
               Deklarationen.PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
        Deklarationen.PRFrmMain.Enabled = True
        Exit Function
      End If
      TherapyData = False

      ' Update view
      Thread.Sleep(200)
      prDeviceHandle.writevaluesOfView(prFrmTimesCounters)
      Deklarationen.PRFrmMain.Enabled = True
      System.Windows.Forms.Application.DoEvents()

      ' redraw patient data in header
      prDeviceHandle.WriteValuesofView(prFrmPatient)

      ' Reports a serial number change and no mode change.
      Deklarationen.PRFrmMain.updateCurrentDeviceData(serialNumberChanged, modeChanged)
    Catch ex As Exception
      log.Error("error in Method SendSerialNumber", ex)
    End Try
  End Function

  ''' <summary>
  ''' Copies patient and device parameters into the patient form, resets each control to black, and
  ''' shows numeric values of 0 as empty text.
  ''' </summary>
  Public Overridable Overloads Function WriteValuesOfView(ByVal Frm As FrmPatient)
    Dim DateValue As Date
    Dim Height As Single
    Dim Weight As Single
    Try
      Frm.TxtPatID.Text = Device.PatientPara(PatientNames.ID).Value
      Frm.TxtPatID.ForeColor = System.Drawing.Color.Black
      Frm.TxtLName.Text = Device.PatientPara(PatientNames.LastName).Value
      Frm.TxtLName.ForeColor = System.Drawing.Color.Black
      Frm.TxtFName.Text = Device.PatientPara(PatientNames.FirstName).Value
      Frm.TxtFName.ForeColor = System.Drawing.Color.Black
      ' Any sex value other than Male or Female clears both radio buttons.
      If Device.PatientPara(PatientNames.Sex).Value = Sex.Male Then
        Frm.RBtnMale.Checked = True
      ElseIf Device.PatientPara(PatientNames.Sex).Value = Sex.Female Then
        Frm.RBtnFemale.Checked = True
      Else
        Frm.RBtnMale.Checked = False
        Frm.RBtnFemale.Checked = False
      End If
      Frm.RBtnMale.ForeColor = System.Drawing.Color.Black
      Frm.RBtnFemale.ForeColor = System.Drawing.Color.Black
      ' IsInitialized is inverted only while the birthday text is set and is inverted back
      ' afterwards, so its value is unchanged on return.
      Frm.IsInitialized = Not Frm.IsInitialized
      If Device.PatientPara(PatientNames.Birthday).Value <> 0 Then
        With Frm.TxtBirthday

          ' The birthday is packed as year * 65536 + month * 256 + day; 131138833 decodes to year
          ' 2001, month 5, day 17.
          DateValue = DateSerial( _
                                  Device.PatientPara(PatientNames.Birthday).Value \ 65536, _
                                  (Device.PatientPara(PatientNames.Birthday).Value \ 256) And 255, _
                                  Device.PatientPara(PatientNames.Birthday).Value And 255 _
                                )
          .Text = DateValue.ToShortDateString()
        End With
      Else
        Frm.TxtBirthday.Text = ""
      End If
      Frm.TxtBirthday.ForeColor = System.Drawing.Color.Black
      Frm.IsInitialized = Not Frm.IsInitialized
      Frm.TxtStreet.Text = Device.PatientPara(PatientNames.Street).Value
      Frm.TxtStreet.ForeColor = System.Drawing.Color.Black
      Frm.TxtCity.Text = Device.PatientPara(PatientNames.City).Value
      Frm.TxtCity.ForeColor = System.Drawing.Color.Black
      Frm.TxtZipCode.Text = Device.PatientPara(PatientNames.Zip).Value
      Frm.TxtZipCode.ForeColor = System.Drawing.Color.Black
      Frm.TxtPhone.Text = Device.PatientPara(PatientNames.Phone).Value
      Frm.TxtPhone.ForeColor = System.Drawing.Color.Black
      ' Only Unit.none selects the metric buttons and labels; any other value selects the imperial
      ' ones.
      If Deklarationen.UnitWeight = Unit.none Then
        Frm.RBtnKg.Checked = True
        Frm.RBtnLb.Checked = False
        Frm.LblWeightUnit.Text = "kg"
      Else
        Frm.RBtnKg.Checked = False
        Frm.RBtnLb.Checked = True
        Frm.LblWeightUnit.Text = "lb"
      End If
      If Deklarationen.UnitHeight = Unit.none Then
        Frm.RBtnCm.Checked = True
        Frm.RBtnIn.Checked = False
        Frm.LblHeightUnit.Text = "cm"
      Else
        Frm.RBtnCm.Checked = False
        Frm.RBtnIn.Checked = True
        Frm.LblHeightUnit.Text = "in"
      End If
      If Device.PatientPara(PatientNames.Weight).Value <> 0 Then
        If Deklarationen.UnitWeight = Unit.imp Then
          ' Value / Convert gives kilograms, which are multiplied by 2.204623 for pounds; with
          ' Value 750 and Convert 10 this gives 75 kg, shown as "165.3".
          Frm.TxtWeight.Text = Format((2.204623 * Device.PatientPara(PatientNames.Weight).Value) / Device.PatientPara(PatientNames.Weight).Convert, "0.0")
        Else
          Frm.TxtWeight.Text = Format(Device.PatientPara(PatientNames.Weight).Value / Device.PatientPara(PatientNames.Weight).Convert, "0.0")
        End If
      Else
        Frm.TxtWeight.Text = ""
      End If
      Frm.TxtWeight.ForeColor = System.Drawing.Color.Black
      If Device.PatientPara(PatientNames.Height).Value <> 0 Then
        If Deklarationen.UnitHeight = Unit.imp Then
          ' Centimetres times 0.393701 are rounded to whole inches; 180 cm becomes 71.
          Frm.TxtHeight.Text = Math.Round(Device.PatientPara(PatientNames.Height).Value * 0.393701, 0)
        Else
          Frm.TxtHeight.Text = Device.PatientPara(PatientNames.Height).Value
        End If
      Else
        Frm.TxtHeight.Text = ""
      End If
      Frm.TxtHeight.ForeColor = System.Drawing.Color.Black
      If Device.PatientPara(PatientNames.BPdias).Value <> 0 Then
        Frm.TxtMin.Text = Device.PatientPara(PatientNames.BPdias).Value
      Else
        Frm.TxtMin.Text = ""
      End If
      Frm.TxtMin.ForeColor = System.Drawing.Color.Black
      If Device.PatientPara(PatientNames.BPsys).Value <> 0 Then
        Frm.TxtMax.Text = Device.PatientPara(PatientNames.BPsys).Value
      Else
        Frm.TxtMax.Text = ""
      End If
      Frm.TxtMax.ForeColor = System.Drawing.Color.Black
      Frm.LblBMIValue.Text = ""
      ' BMI is computed only when both text boxes are filled, as kilograms divided by metres
      ' squared; 75 kg and 180 cm give 75 / 3.24, shown as "23.1".
      If (Frm.TxtWeight.Text <> "") And (Frm.TxtHeight.Text <> "") Then
        If Device.PatientPara(PatientNames.Height).Value <> 0 Then
          ' stored values are metric (kg, cm)
          Weight = Device.PatientPara(PatientNames.Weight).Value / Device.PatientPara(PatientNames.Weight).Convert
          Height = Device.PatientPara(PatientNames.Height).Value / Device.PatientPara(PatientNames.Height).Convert
          Height = Height / 100
          Frm.LblBMIValue.Visible = True
          Frm.LblBMIValue.Text = Format(Weight / Height ^ 2, "0.0")
        End If
      End If
      Frm.TxtInsurance.Text = Device.PatientPara(PatientNames.Insurance).Value
      Frm.TxtInsurance.ForeColor = System.Drawing.Color.Black
      Frm.TxtGP.Text = Device.PatientPara(PatientNames.Physician).Value
      Frm.TxtGP.ForeColor = System.Drawing.Color.Black
      Frm.TxtComment.Text = Device.PatientPara(PatientNames.Comment).Value
      Frm.TxtComment.ForeColor = System.Drawing.Color.Black

      Frm.LblModeValue.Text = getModeLabel()
      ' Each pressure is shown as Value / Convert followed by its unit text.
      Frm.LblStartPressureValue.Text = Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Value / Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Convert & " " & Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Unit
      Frm.LblMinPressureValue.Text = Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Value / Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Convert & " " & Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Unit
      ' The serial number label shows at most 16 characters.
      Frm.LblSNValue.Text = Left(Device.DevicePara(Deklarationen.ParaNames.SerialNumber).Value, 16)
      ' The fractional part is shown as three digits, so 3.5 becomes "3.500" and 2.015 becomes
      ' "2.015".
      Frm.LblSVersionValue.Text = Int(PrSWVersion) & "." & Format((1000 * (PrSWVersion - Int(PrSWVersion))), "000")

    Catch ex As Exception
      ' Errors are shown only when Debugvar is set; otherwise they are dropped, and the form keeps
      ' whatever was filled in before the error.
      If Debugvar Then ErrorMessage("WriteValuesOfView(FrmPatient), " & ex.ToString(), "AutoTREND")
    End Try
  End Function
#End Region

End Class
