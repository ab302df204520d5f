' Copies changed device settings into the ParaSend byte buffer at fixed offsets, and fills the
' patient form from PatientPara. WriteServiceParaSend reads each parameter's Changed flag and only
' then writes its value, so bytes of unchanged parameters keep whatever ParaSend already held. The
' writes fall into three groups: one written at any ServiceMode, one from Configuration mode
' upward, and a Service-mode group nested inside the second. RefreshPatientData reads PatientPara
' in a fixed index order into prFrmPatient's controls and then derives the BMI label from the
' stored weight and height.
Imports Microsoft.VisualBasic
Imports System.Text
Imports System.Drawing.Text
Imports FormatLibrary.ScreenName
Imports FormatLibrary.Utilities
Imports FormatLibrary.Utilities.Functions
Imports Tools.Logging


Partial Public Class VetT2
  Inherits Device

#Region "Deklarationen"   'Deklaration der Variablen, Enumns

#End Region

#Region "Methods"

#Region "Write Paras"   'Schreibparameter aktualisieren


  ''' <summary>
  ''' set 1, wenn parameter bereits schon bestaetigt
  ''' </summary>
  ''' <returns>anzahl der geschriebenen parameter</returns>
  ''' <remarks></remarks>
  Public Overridable Function WriteServiceParaSend()
    Try
      Dim Count As Integer
      Dim ValueCount As Integer
      Dim aLen As Long
      Dim a As String

      Count = ParaNames.FilterTime

      If DevicePara(Count).Changed = 1 Then
        ParaSend(57) = (DevicePara(Count).Value Mod (256))      'Filtertime low
        ValueCount = (DevicePara(Count).Value \ 256)
        ParaSend(58) = (ValueCount Mod (256))   'standbytime high
        ValueCount = ValueCount \ 256
        ParaSend(59) = (ValueCount Mod (256))   'standbytime high
        ParaSend(60) = (ValueCount \ 256)          'standbytime highest
      End If

      ' The four alarm values share two bytes, so a change to any one of them rewrites both bytes
      ' from all four current values.
      If DevicePara(ParaNames.AlarmClockState).Changed = 1 Or DevicePara(ParaNames.AlarmClockHour).Changed = 1 Or _
         DevicePara(ParaNames.AlarmClockMinute).Changed = 1 Or DevicePara(ParaNames.AlarmClock).Changed = 1 Then

        ' The minute sits in the low bits, AlarmClock is weighted 64 and AlarmClockState 128. For
        ' example, minute 30 with both flags at 1 gives 30 + 64 + 128 = 222. The flags are kept
        ' apart only while each is 0 or 1.
        ParaSend(39) = DevicePara(ParaNames.AlarmClock).Value * 64 + DevicePara(ParaNames.AlarmClockState).Value * 128 + DevicePara(ParaNames.AlarmClockMinute).Value
        ParaSend(40) = DevicePara(ParaNames.AlarmClockHour).Value

      End If

      If DevicePara(ParaNames.AlarmClockSlumber).Changed = 1 Then

        ParaSend(23) = DevicePara(ParaNames.AlarmClockSlumber).Value

      End If

      ' Bytes 0 to 7 are written as one block whenever any time or date part changes, so unchanged
      ' parts are resent with their current values. A change to TimeSecond alone does not trigger
      ' the block.
      If DevicePara(ParaNames.TimeMinute).Changed = 1 Or DevicePara(ParaNames.TimeHour).Changed = 1 Or _
         DevicePara(ParaNames.DateDay).Changed = 1 Or DevicePara(ParaNames.DateMonth).Changed = 1 Or _
         DevicePara(ParaNames.DateYear).Changed = 1 Then

        ParaSend(0) = 0    'automatisch laufende Uhr, sekunden spielen keien rolle -> auf 0 setzen
        ParaSend(1) = DevicePara(ParaNames.TimeSecond).Value
        ParaSend(2) = DevicePara(ParaNames.TimeMinute).Value
        ParaSend(3) = DevicePara(ParaNames.TimeHour).Value
        ParaSend(4) = 255               'Month high immer auf 255 rufen damit parameter ausgewertet wird
        ParaSend(5) = DevicePara(ParaNames.DateDay).Value
        ParaSend(6) = DevicePara(ParaNames.DateMonth).Value
        ' Only the two low decimal digits of the year fit the byte, so a year value of 123 is sent
        ' as 23.
        ParaSend(7) = (DevicePara(ParaNames.DateYear).Value Mod (100))
      End If

      '***************************Parameter nur für konfig Mode oder hoeher aendrbar******************************************

      If ServiceMode >= CInt(ServiceModes.Configuration) Then

        Count = ParaNames.StandByTime
        If DevicePara(Count).Changed = 1 Then
          ParaSend(45) = (DevicePara(Count).Value Mod (256))      'standbytime low
          ValueCount = (DevicePara(Count).Value \ 256)
          ParaSend(46) = (ValueCount Mod (256))   'standbytime high
          ValueCount = ValueCount \ 256
          ParaSend(47) = (ValueCount Mod (256))   'standbytime high
          ParaSend(48) = (ValueCount \ 256)          'standbytime highest
        End If

        Count = ParaNames.BlowerTime
        If DevicePara(Count).Changed = 1 Then
          ParaSend(49) = (DevicePara(Count).Value Mod (256))      'standbytime low
          ValueCount = (DevicePara(Count).Value \ 256)
          ParaSend(50) = (ValueCount Mod (256))   'standbytime high
          ValueCount = ValueCount \ 256
          ParaSend(51) = (ValueCount Mod (256))   'standbytime high
          ParaSend(52) = (ValueCount \ 256)          'standbytime highest
        End If


        Count = ParaNames.TherapyTime
        If DevicePara(Count).Changed = 1 Then
          ParaSend(53) = (DevicePara(Count).Value Mod (256))      'standbytime low
          ValueCount = (DevicePara(Count).Value \ 256)
          ParaSend(54) = (ValueCount Mod (256))   'standbytime high
          ValueCount = ValueCount \ 256
          ParaSend(55) = (ValueCount Mod (256))   'standbytime high
          ParaSend(56) = (ValueCount \ 256)          'standbytime highest
        End If


        Count = ParaNames.BlowerCycle
        If DevicePara(Count).Changed = 1 Then
          ParaSend(65) = (DevicePara(Count).Value Mod (256))      'standbytime low
          ValueCount = (DevicePara(Count).Value \ 256)
          ParaSend(66) = (ValueCount Mod (256))   'standbytime high
          ValueCount = ValueCount \ 256
          ParaSend(67) = (ValueCount Mod (256))   'standbytime high
          ParaSend(68) = (ValueCount \ 256)          'standbytime highest
        End If

        Count = ParaNames.FilterCycle
        If DevicePara(Count).Changed = 1 Then
          ParaSend(69) = (DevicePara(Count).Value Mod (256))      'standbytime low
          ValueCount = (DevicePara(Count).Value \ 256)
          ParaSend(70) = (ValueCount Mod (256))   'standbytime high
          ValueCount = ValueCount \ 256
          ParaSend(71) = (ValueCount Mod (256))   'standbytime high
          ParaSend(72) = (ValueCount \ 256)          'standbytime highest
        End If

        Count = ParaNames.StandByServiceTime
        If DevicePara(Count).Changed = 1 Then
          ParaSend(145) = (DevicePara(Count).Value Mod (256))      'standbytime low
          ValueCount = (DevicePara(Count).Value \ 256)
          ParaSend(146) = (ValueCount Mod (256))   'standbytime high
          ValueCount = ValueCount \ 256
          ParaSend(147) = (ValueCount Mod (256))   'standbytime high
          ParaSend(148) = (ValueCount \ 256)          'standbytime highest
        End If

        Count = ParaNames.BlowerServiceTime
        If DevicePara(Count).Changed = 1 Then
          ParaSend(149) = (DevicePara(Count).Value Mod (256))      'standbytime low
          ValueCount = (DevicePara(Count).Value \ 256)
          ParaSend(150) = (ValueCount Mod (256))   'standbytime high
          ValueCount = ValueCount \ 256
          ParaSend(151) = (ValueCount Mod (256))   'standbytime high
          ParaSend(152) = (ValueCount \ 256)          'standbytime highest
        End If

        ' In Configuration mode the serial number is written only while the serial number panel is
        ' shown. The Service branch below writes it again without checking the panel.
        If prFrmTimesCounters.PnlSNSerivce.Visible = True Then 'write serial number 

          Count = ParaNames.SerialNumber

          If DevicePara(Count).Changed = "1" Then

            ' Fills bytes 113 to 144, which is 32 bytes. Each one takes the character code of the
            ' next character of the serial number. Once the string runs out, the remaining bytes
            ' are set to 0, and characters past the 32nd are dropped. For example, "AB" gives 65,
            ' 66 followed by 30 zero bytes.
            aLen = 113
            a = DevicePara(Count).Value

            While aLen < 145
              If Len(a) > 0 Then
                ParaSend(aLen) = Asc(Left(a, 1))
                a = Mid(a, 2)
              Else
                ParaSend(aLen) = 0
              End If
              aLen += 1
            End While

          End If

        End If

        ' These two calls hand ParaSend to saveRCIParameter on every pass in Configuration mode or
        ' higher, whether or not the parameters are marked as changed.
        saveRCIParameter(ParaNames.MenuType, ParaSend)
        saveRCIParameter(ParaNames.MenuTypeChangeBlocked, ParaSend)

        ' This branch is nested in the Configuration check, so it runs only when ServiceMode is
        ' both Service and at least Configuration.
        If ServiceMode = CInt(ServiceModes.Service) Then

          'parameter für service mode

          Count = ParaNames.DisplayIntro
          ' Each display and storage switch takes one byte, at offsets 16 to 20, with the value
          ' written as is.
          If DevicePara(Count).Changed = 1 Then
            ParaSend(16) = (DevicePara(Count).Value)
          End If

          Count = ParaNames.DisplaySWVersion
          If DevicePara(Count).Changed = 1 Then
            ParaSend(17) = (DevicePara(Count).Value)
          End If

          Count = ParaNames.DisplayTherapy
          If DevicePara(Count).Changed = 1 Then
            ParaSend(18) = (DevicePara(Count).Value)
          End If

          Count = ParaNames.EEPROMStorage
          If DevicePara(Count).Changed = 1 Then
            ParaSend(19) = (DevicePara(Count).Value)
          End If

          Count = ParaNames.DisplayParameter
          If DevicePara(Count).Changed = 1 Then
            ParaSend(20) = (DevicePara(Count).Value)
          End If


          Count = ParaNames.StandByCycle
          If DevicePara(Count).Changed = 1 Then
            ParaSend(61) = (DevicePara(Count).Value Mod (256))
            ValueCount = (DevicePara(Count).Value \ 256)
            ParaSend(62) = (ValueCount Mod (256))
            ValueCount = ValueCount \ 256
            ParaSend(63) = (ValueCount Mod (256))
            ParaSend(64) = (ValueCount \ 256)
          End If

          Count = ParaNames.StandByRealTime
          If DevicePara(Count).Changed = 1 Then
            ParaSend(73) = (DevicePara(Count).Value Mod (256))
            ValueCount = (DevicePara(Count).Value \ 256)
            ParaSend(74) = (ValueCount Mod (256))
            ValueCount = ValueCount \ 256
            ParaSend(75) = (ValueCount Mod (256))
            ParaSend(76) = (ValueCount \ 256)
          End If

          Count = ParaNames.BlowerRealTime
          If DevicePara(Count).Changed = 1 Then
            ParaSend(77) = (DevicePara(Count).Value Mod (256))
            ValueCount = (DevicePara(Count).Value \ 256)
            ParaSend(78) = (ValueCount Mod (256))
            ValueCount = ValueCount \ 256
            ParaSend(79) = (ValueCount Mod (256))
            ParaSend(80) = (ValueCount \ 256)
          End If


          Count = ParaNames.SerialNumber

          If DevicePara(Count).Changed = "1" Then

            aLen = 113
            a = DevicePara(Count).Value

            While aLen < 145
              If Len(a) > 0 Then
                ParaSend(aLen) = Asc(Left(a, 1))
                a = Mid(a, 2)
              Else
                ParaSend(aLen) = 0
              End If
              aLen += 1
            End While

          End If

          ' An index of -1 means this parameter is absent, so the write is skipped. The same guard
          ' protects the three single-byte parameters below.
          If ParaNames.SalesVersion <> -1 Then

            If DevicePara(ParaNames.SalesVersion).Changed = "1" Then

              ' BitConverter.GetBytes on an Int32 yields four bytes in the machine's byte order,
              ' and all of them are copied to bytes 202 to 205. A value outside the Int32 range
              ' throws in Convert.ToInt32 and ends the method through the Catch.
              Dim buff() As Byte = BitConverter.GetBytes(Convert.ToInt32(DevicePara(ParaNames.SalesVersion).Value))

              If buff.Length >= 4 Then
                Array.Copy(buff, 0, ParaSend, 202, 4)  'cop first 4 bytes
              End If

            End If

          End If


          If ParaNames.IntroDeviceNameTimeout <> -1 Then

            If DevicePara(ParaNames.IntroDeviceNameTimeout).Changed = 1 Then
              ParaSend(217) = DevicePara(ParaNames.IntroDeviceNameTimeout).Value
            End If
          End If


          If ParaNames.BacteriaFilterUsage <> -1 Then

            If DevicePara(ParaNames.BacteriaFilterUsage).Changed = 1 Then
              ' Convert.ToByte throws for values below 0 or above 255. That ends the method
              ' through the Catch, so the ResistanceOscillation write below is also skipped.
              ParaSend(218) = Convert.ToByte(DevicePara(ParaNames.BacteriaFilterUsage).Value)
            End If

          End If


          If ParaNames.ResistanceOscillation <> -1 Then

            If DevicePara(ParaNames.ResistanceOscillation).Changed = 1 Then
              ParaSend(219) = Convert.ToByte(DevicePara(ParaNames.ResistanceOscillation).Value)
            End If

          End If

        End If

      End If



    Catch ex As Exception
      log.ErrorFormat("Error in method WriteSerivceParaSend" & ex.ToString, ex.StackTrace)
    End Try
  End Function


#End Region


#Region "PatientDate"

  ''' <summary>
  ''' Each PatientPara index is tied to one form field in this order: ID, last name, first name,
  ''' street, city, zip code, gender, birthday, weight, height, max, min, phone, insurance, GP,
  ''' comment. The index i is advanced after each field, so adding or moving a field shifts every
  ''' field after it.
  ''' </summary>
  Public Function RefreshPatientData()

    Try

      Dim i As Integer = 0
      Dim Weight, Heigth As Single


      With prFrmPatient

        .TxtPatID.ForeColor = System.Drawing.Color.Black
        .TxtPatID.Text = CStr(PatientPara(i).Value)
        i += 1

        .TxtLName.ForeColor = System.Drawing.Color.Black
        .TxtLName.Text = CStr(PatientPara(i).Value)
        i += 1

        .TxtFName.ForeColor = System.Drawing.Color.Black
        .TxtFName.Text = CStr(PatientPara(i).Value)
        i += 1

        .TxtStreet.ForeColor = System.Drawing.Color.Black
        .TxtStreet.Text = CStr(PatientPara(i).Value)
        i += 1

        .TxtCity.ForeColor = System.Drawing.Color.Black
        .TxtCity.Text = CStr(PatientPara(i).Value)
        i += 1

        .TxtZipCode.ForeColor = System.Drawing.Color.Black
        .TxtZipCode.Text = CStr(PatientPara(i).Value)
        i += 1

        .RBtnMale.ForeColor = System.Drawing.Color.Black
        .RBtnMale.Text = PRFrmMain.PatLng(EditPatient.rBtnMale)
        .RBtnFemale.ForeColor = System.Drawing.Color.Black
        .RBtnFemale.Text = PRFrmMain.PatLng(EditPatient.rBtnFemale)

        ' A stored 1 selects male and 2 selects female. Any other value clears both buttons.
        If PatientPara(i).Value = 1 Then
          .RBtnMale.Checked = True
        ElseIf PatientPara(i).Value = 2 Then
          .RBtnFemale.Checked = True
        Else
          .RBtnMale.Checked = False
          .RBtnFemale.Checked = False
        End If
        i += 1

        If PatientPara(i).Value <> 0 Then
          ' The birthday is stored packed as year * 65536 + month * 256 + day. The three parts are
          ' read back with integer division and masking with 255. A stored 0 means no birthday and
          ' leaves the box empty.
          .TxtBirthday.Text = DateSerial(PatientPara(i).Value \ 65536, (PatientPara(i).Value \ 256) And 255, PatientPara(i).Value And 255).ToShortDateString
        Else
          .TxtBirthday.Text = ""
        End If
        i += 1

        .TxtWeight.ForeColor = System.Drawing.Color.Black
        If PatientPara(i).Value <> 0 Then
          ' The stored weight is divided by its Convert factor and shown with one decimal. For
          ' example, a value of 755 with a factor of 10 shows "75.5". A zero weight shows an empty
          ' box.
          .TxtWeight.Text = Format(PatientPara(i).Value / PatientPara(i).Convert, "0.0")
        Else
          .TxtWeight.Text = ""
        End If
        ' The kg and cm buttons are always selected, because the values just shown are in those
        ' units.
        .RBtnKg.Checked = True

        i += 1
        If PatientPara(i).Value <> 0 Then
          .TxtHeight.Text = CStr(PatientPara(i).Value)
        Else
          .TxtHeight.Text = ""
        End If

        .RBtnCm.Checked = True

        i += 1
        .TxtMax.ForeColor = System.Drawing.Color.Black
        If PatientPara(i).Value <> 0 Then
          .TxtMax.Text = CStr(PatientPara(i).Value)
        Else
          .TxtMax.Text = ""
        End If

        i += 1
        .TxtMin.ForeColor = System.Drawing.Color.Black
        If PatientPara(i).Value <> 0 Then
          .TxtMin.Text = CStr(PatientPara(i).Value)
        Else
          .TxtMin.Text = ""
        End If


        i += 1
        .TxtPhone.ForeColor = System.Drawing.Color.Black
        .TxtPhone.Text = CStr(PatientPara(i).Value)
        i += 1
        .TxtInsurance.ForeColor = System.Drawing.Color.Black
        .TxtInsurance.Text = CStr(PatientPara(i).Value)
        i += 1
        .TxtGP.ForeColor = System.Drawing.Color.Black
        .TxtGP.Text = CStr(PatientPara(i).Value)
        i += 1
        .TxtComment.ForeColor = System.Drawing.Color.Black
        .TxtComment.Text = CStr(PatientPara(i).Value)


        'wenn größe und gewicht angegeben ist bmi berechnen
        If .TxtWeight.Text <> "" And .TxtHeight.Text <> "" Then

          If PatientPara(PatientNames.Height).Value <> 0 Then

            ' PatientPara(PatientNames.Weight) is stored in kg and PatientPara(PatientNames.Height) in cm, whatever unit is shown.
            Weight = PatientPara(PatientNames.Weight).Value / PatientPara(PatientNames.Weight).Convert
            Heigth = PatientPara(PatientNames.Height).Value

            Heigth = Heigth / 100               'Cm to m

            .LblBMIValue.Text = Format(Weight / Heigth ^ 2, "0.0")
          End If
        Else
          .LblBMIValue.Text = ""
        End If

      End With

    Catch ex As Exception

      ' Outside debug mode the exception is swallowed with no message, which can leave the form
      ' partly filled.
      If Debugvar Then
        ErrorMessage("RefreshPatientData, " & ex.ToString, "AutoTREND1502.vb")
      End If

    End Try

  End Function


#End Region


#End Region

End Class
