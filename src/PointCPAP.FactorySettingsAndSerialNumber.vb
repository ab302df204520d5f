' Restores a PointCPAP device to its factory parameters, writes a new serial number to it, and
' fills the patient form from the device's patient parameters. SendFactorySettings runs
' SendFactory1502 and then refreshes the patient, settings and counter views. SendFactory1502
' resets factory-flagged entries of Device.DevicePara to their defaults. It then sends block 16
' with the PC clock, reads the parameters back and checks each one against its default.
' SendSerialNumber puts the serial number into the shared ParaSend buffer before sending. Device,
' ParaSend and prDeviceHandle are shared by all of these methods.
Imports System.Text
Imports System.Math
Imports System.IO.Ports
Imports System.Threading
Imports Microsoft.VisualBasic
Imports log4net
Imports ObdeRa.common
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog
Imports ObdeRa.devicemodels

Partial Public Class PointCPAP
    Inherits MonoLevel

    ''' <summary>
    ''' Errors are logged and not rethrown. SendFactory1502 handles its own failures and may exit
    ''' early, so the three views are refreshed even when the reset was not confirmed.
    ''' </summary>
    Public Overrides Function SendFactorySettings() As Object
        Try
            SendFactory1502()
            prDeviceHandle.WriteValuesOfView(prFrmPatient)
            prDeviceHandle.WriteValuesOfView(prFrmSettings)
            prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)
        Catch ex As Exception
            log.Error("error in Method SendFactorySettings", ex)
        End Try
    End Function


    ''' <summary>
    ''' Reads Device.PatientPara one entry at a time through the counter c. The order of the
    ''' statements must therefore match the parameter order: ID, last name, first name, street,
    ''' city, zip, sex, birthday, weight, height, max, min, phone, insurance, GP, comment. Inserting
    ''' or removing a field shifts every later index.
    ''' </summary>
    Public Function RefreshPatientData()
        Dim mWeight As Single
        Dim mSize As Single
        Dim c As Integer
        Try
            c = 0
            With PRFrmPatient
                .TxtPatID.ForeColor = Color.Black
                .TxtPatID.Text = Device.PatientPara(c).Value
                c = c + 1
                .TxtLName.ForeColor = Color.Black
                .TxtLName.Text = Device.PatientPara(c).Value
                c = c + 1
                .TxtFName.ForeColor = Color.Black
                .TxtFName.Text = Device.PatientPara(c).Value
                c = c + 1
                .TxtStreet.ForeColor = Color.Black
                .TxtStreet.Text = Device.PatientPara(c).Value
                c = c + 1
                .TxtCity.ForeColor = Color.Black
                .TxtCity.Text = Device.PatientPara(c).Value
                c = c + 1
                .TxtZipCode.ForeColor = Color.Black
                .TxtZipCode.Text = Device.PatientPara(c).Value
                c = c + 1
                .RBtnMale.ForeColor = Color.Black
                .RBtnMale.Text = PRFrmMain.PatLng(16)
                .RBtnFemale.ForeColor = Color.Black
                .RBtnFemale.Text = PRFrmMain.PatLng(17)
                ' Sex is coded 1 for male and 2 for female. Any other value leaves both buttons
                ' unchecked.
                If Device.PatientPara(c).Value = 1 Then
                    .RBtnMale.Checked = True
                ElseIf Device.PatientPara(c).Value = 2 Then
                    .RBtnFemale.Checked = True
                Else
                    .RBtnMale.Checked = False
                    .RBtnFemale.Checked = False
                End If
                c = c + 1
                If Device.PatientPara(c).Value <> 0 Then
                    ' The birthday is packed as year*65536 + month*256 + day. For example, a low
                    ' 16 bits of &H0C1F decode as month 12, day 31, and the bits above them hold
                    ' the year. Zero means no birthday is stored.
                    .TxtBirthday.Text = DateSerial(Device.PatientPara(c).Value \ 65536, (Device.PatientPara(c).Value \ 256) And 255, Device.PatientPara(c).Value And 255).ToShortDateString
                Else
                    .TxtBirthday.Text = ""
                End If
                c = c + 1
                .TxtWeight.ForeColor = Color.Black
                ' Weight is stored scaled by Convert. A value of 725 with Convert 10 shows as
                ' "72.5". Zero shows as an empty box.
                If Device.PatientPara(c).Value <> 0 Then .TxtWeight.Text = Format(Device.PatientPara(c).Value / Device.PatientPara(c).Convert, "0.0") Else .TxtWeight.Text = ""
                .RBtnKg.Checked = True
                c = c + 1
                If Device.PatientPara(c).Value <> 0 Then .TxtHeight.Text = Device.PatientPara(c).Value Else .TxtHeight.Text = ""
                .RBtnCm.Checked = True
                c = c + 1

                .TxtMax.ForeColor = Color.Black
                If Device.PatientPara(c).Value <> 0 Then .TxtMax.Text = Device.PatientPara(c).Value Else .TxtMax.Text = ""
                c = c + 1
                .TxtMin.ForeColor = Color.Black
                If Device.PatientPara(c).Value <> 0 Then .TxtMin.Text = Device.PatientPara(c).Value Else .TxtMin.Text = ""
                c = c + 1
                .TxtPhone.ForeColor = Color.Black
                .TxtPhone.Text = Device.PatientPara(c).Value
                c = c + 1
                .TxtInsurance.ForeColor = Color.Black
                .TxtInsurance.Text = Device.PatientPara(c).Value
                c = c + 1
                .TxtGP.ForeColor = Color.Black
                .TxtGP.Text = Device.PatientPara(c).Value
                c = c + 1
                .TxtComment.ForeColor = Color.Black
                .TxtComment.Text = Device.PatientPara(c).Value
                'BMI calculation
                If .TxtWeight.Text <> "" And .TxtHeight.Text <> "" Then
                    ' BMI is computed from the raw parameters, not from the text boxes. Pounds and
                    ' inches are converted to kg and metres first. For example, 72.5 kg and 170 cm
                    ' give 72.5 / 1.7^2 = 25.09, shown as "25.1". A height of zero skips the
                    ' calculation and leaves the old label text in place.
                    If Device.PatientPara(PatNames.Height).Value <> 0 Then
                        mWeight = Device.PatientPara(PatNames.Weight).Value / Device.PatientPara(PatNames.Weight).Convert
                        mSize = Device.PatientPara(PatNames.Height).Value
                        If .RBtnLb.Checked = True Then
                            mWeight = mWeight * 0.45359237
                        End If
                        If .RBtnIn.Checked = True Then
                            mSize = mSize * 0.0254
                        Else
                            mSize = mSize / 100
                        End If
                        .LblBMIValue.Text = Format(mWeight / (mSize ^ 2), "0.0")
                    End If
                Else
                    .LblBMIValue.Text = ""
                End If
            End With
        Catch ex As Exception
            ' Errors are only reported when Debugvar is set; otherwise they are swallowed.
            If Debugvar Then ErrorMessage("RefreshPatientData, " & ex.ToString, "AutoTREND1502.vb")
        End Try
    End Function

  
    ''' <summary>
    ''' Steps in order: delete patient data, reset the factory parameters, build and send block 16,
    ''' read it back, and verify. The method stops at the first communication error, after one
    ''' message box.
    ''' </summary>
    Public Function SendFactory1502()
        Dim i, j, PatientDataChanged As Integer
        Dim Changed, Flag, SerialNumberChanged, ModeChanged As Boolean
        SerialNumberChanged = False
        ModeChanged = False
        Try
            prDeviceHandle.DeletePatientData()

            ChangeProgressComment(ResourceTools.getResourceString(PRFrmMain.ServiceLng, 8, "Send Original Factory Parameters"))
            ' Each factory-flagged parameter is marked Changed = 1 and set to its Def value. This
            ' marking is what the verification loop below relies on.
            For j = 0 To UBound(Device.DevicePara)
                If Device.DevicePara(j).Factory Then
                    Device.DevicePara(j).Changed = 1
                    Device.DevicePara(j).Value = Device.DevicePara(j).Def
                End If
            Next

            IniParaSend()
            WriteParaSend()
            WriteServiceParaSend()
            ' Block 16 begins with seconds, minutes, hour, a fixed 255, day, month and the
            ' two-digit year (Year Mod 100), all taken from a single Now snapshot so the fields
            ' agree.
            ParaSend(0) = 0
            Dim dtNow As Date = Now
            i = Second(dtNow)
            ParaSend(1) = i
            i = Minute(dtNow)
            ParaSend(2) = i
            i = Hour(dtNow)
            ParaSend(3) = i
            ParaSend(4) = 255

            i = Day(dtNow)
            ParaSend(5) = i
            i = Month(dtNow)
            ParaSend(6) = i
            i = Year(dtNow)
            i = i Mod 100
            ParaSend(7) = i
            Flag = False
            ' WriteData returns a nonzero error code on failure. That code is shown in the
            ' message, and Flag blocks the steps that follow.
            i = DeviceModel.getInstance.PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
            If i <> 0 Then
                MsgBox(PRFrmMain.IniLng(4) & i & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation)
                Flag = True
            End If
            Thread.Sleep(50)
            ChangeProgressComment(ResourceTools.getResourceString(PRFrmMain.IniLng, 38, "Checking Parameters"))
            ' A failed read-back reports code 1070, but only if the write has not already shown a
            ' message. Either failure ends the method here.
            If DeviceModel.getInstance.PortCommunication.ReadData(0, RCISubCommand.EMPTY_COMMAND) <> 0 Then
                If Not Flag Then MsgBox(PRFrmMain.IniLng(4) & "1070" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation)
                Flag = True
            End If
            If Flag Then Exit Function
            DeviceParameterData = DeviceModel.getInstance.PortCommunication.Data
            WriteDeviceParameters(99, DeviceModel.getInstance.PortCommunication.Data)
            ' A failed plausibility check only warns. Verification still continues.
            If Not PlausibilityPara() Then MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine & PRFrmMain.IniLng(34) & vbNewLine & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation)

            ' Every factory parameter whose read-back value equals its default is cleared to
            ' Changed = 0. Any mismatch, except index &H12, sets Flag and stays marked as changed.
            ' Matches on the serial number and mode are recorded for updateCurrentDeviceData.
            For j = 0 To UBound(Device.DevicePara)
                If Device.DevicePara(j).Changed = 1 And Device.DevicePara(j).Factory Then
                    If Device.DevicePara(j).Def = Device.DevicePara(j).Value Then
                        ' patient data change only after blanking patient data
                        If _
                            j = ParaNames.SerialNumber OrElse
                                                             j = ParaNames.SerialNumber Then
                            SerialNumberChanged = True
                        End If
                        If j = ParaNames.Mode Then
                            ModeChanged = True
                        End If
                        Device.DevicePara(j).Changed = 0
                    Else
                        If j <> &H12 Then
                            Flag = True
                            Device.DevicePara(j).Changed = 1
                        End If
                    End If
                End If
            Next
            If Flag Then
                MsgBox(PRFrmMain.IniLng(4) & "1080" & vbNewLine & PRFrmMain.IniLng(5) & vbNewLine & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation)
            Else
                j = 0
                ' And does not short-circuit, so GetRealtimeDataRCI runs before j is tested. This
                ' gives at most four calls, for j = 0 to 3. updateCurrentDeviceData runs
                ' afterwards whether or not any call succeeded.
                While Not GetRealtimeDataRCI() And j <= 2
                    j = j + 1
                End While
                PRFrmMain.updateCurrentDeviceData(SerialNumberChanged, ModeChanged)
            End If
        Catch ex As Exception
            log.Error("error, while tried to send factory settings", ex)
        End Try
    End Function

    ''' <summary>
    ''' Only when the serial number parameter is marked changed is it copied into ParaSend slots
    ''' &amp;H71 to &amp;H90. Each slot takes one character code, and the remainder is zero-padded.
    ''' For example, "AB12" becomes 65, 66, 49, 50 followed by 28 zeros. Characters past the 32nd
    ''' are dropped.
    ''' </summary>
    Public Overrides Function SendSerialNumber()
        Dim i As Long
        Dim j As Integer
        Dim StrAscii As String
        Try
            ' The buffer is initialized before the serial bytes are written so that this step does
            ' not overwrite them.
            prDeviceHandle.IniParaSend()
            j = ParaNames.SerialNumber
            If Device.DevicePara(j).Changed = "1" Then
                i = &H71
                StrAscii = Device.DevicePara(j).Value
                While i < &H91
                    If Len(StrAscii) > 0 Then
                        ParaSend(i) = Asc(Left(StrAscii, 1))
                        StrAscii = Mid(StrAscii, 2)
                    Else
                        ParaSend(i) = 0
                    End If
                    i = i + 1
                End While
            End If
            ' The parameters are sent even when the serial number is unchanged.
            prDeviceHandle.SendParameters(False, True)
            ' Changed is cleared without checking the send result. identifyDevice then re-reads
            ' the device's identity, so the new serial number takes effect in the program.
            Device.DevicePara(ParaNames.SerialNumber).Changed = 0
            prDeviceHandle.WriteValuesofView(prFrmPatient)
            prDeviceHandle.WriteValuesofView(prFrmTimesCounters)
            identifyDevice()
        Catch ex As Exception
            log.Error("error in Method SendSerialNumber", ex)
        End Try
    End Function
End Class
