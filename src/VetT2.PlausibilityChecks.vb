' Checks device data before it is used. PlausibilityDevice checks the day records in Days and the
' pressure records that point into them. PlausibilityDeviceUsage applies the same day checks to
' DaysUsage. PlausibilityPara edits DevicePara in place, pulling integer values into range and
' onto their step grid and keeping related pressures ordered, and it returns False when it changed
' anything. The two record checks share the TherapyData flag and set it to True once their records
' pass.
Imports Tools
Imports System.Security.Cryptography
Imports System.Runtime.Serialization.Formatters.Binary
Imports FormatLibrary

Partial Public Class VetT2
    Inherits Device

    ''' <summary>
    ''' Each column of Days is one day record. Rows 2, 3 and 4 must lie in 0..23, 0..59 and 0..59,
    ''' and row 1 is not checked. The first failing check leaves at once with False.
    ''' </summary>
    Function PlausibilityDevice() As Boolean

        Dim i As Long = 0
        ' The result is True before the checks run, and an exception caught below returns
        ' False.
        Try
            PlausibilityDevice = True


            ' An empty first entry counts as no data, so TherapyData is cleared and the result is
            ' False.
            If Days(0, 0) <> "" Then
                For i = 0 To UBound(Days, 2)
                    ' Row 0 must equal the column index, so days are numbered 0, 1, 2 and so on
                    ' without gaps. For example, column 3 holding 4 fails.
                    If Days(0, i) <> i Then
                        PlausibilityDevice = False
                        Exit Function
                    End If
                    If Days(2, i) < 0 Or Days(2, i) > 23 Then
                        PlausibilityDevice = False
                        Exit Function
                    End If
                    If Days(3, i) < 0 Or Days(3, i) > 59 Then
                        PlausibilityDevice = False
                        Exit Function
                    End If
                    If Days(4, i) < 0 Or Days(4, i) > 59 Then
                        PlausibilityDevice = False
                        Exit Function
                    End If
                Next
                ' Row 0 of each pressure column names a day column, so a value above the last Days
                ' index, such as 7 when Days has columns 0..5, fails.
                For i = 0 To UBound(Pressure, 2)
                    If Pressure(0, i) > UBound(Days, 2) Then
                        PlausibilityDevice = False
                        Exit Function
                    End If
                Next
                TherapyData = True
                PlausibilityDevice = True
            Else
                ' für BorderEmpty
                TherapyData = False
                PlausibilityDevice = False
            End If


        Catch ex As Exception
            PlausibilityDevice = False
            ' The error is reported only when Debugvar is set. Otherwise the False result is the
            ' only sign of the failure.
            If Debugvar Then ErrorMessage("PlausibilityDevice, " & ex.ToString, "AutoTREND")
        End Try

    End Function

    ''' <summary>
    ''' Runs the same day checks as PlausibilityDevice, but on DaysUsage and with no empty-entry
    ''' test.
    ''' </summary>
    Function PlausibilityDeviceUsage() As Boolean

        Dim i As Long = 0
        Try
            PlausibilityDeviceUsage = True


            ' A missing usage array returns True and leaves TherapyData unchanged.
            If DaysUsage Is Nothing Then Exit Function
            For i = 0 To UBound(DaysUsage, 2)
                If DaysUsage(0, i) <> i Then
                    PlausibilityDeviceUsage = False
                    Exit Function
                End If
                If DaysUsage(2, i) < 0 Or DaysUsage(2, i) > 23 Then
                    PlausibilityDeviceUsage = False
                    Exit Function
                End If
                If DaysUsage(3, i) < 0 Or DaysUsage(3, i) > 59 Then
                    PlausibilityDeviceUsage = False
                    Exit Function
                End If
                If DaysUsage(4, i) < 0 Or DaysUsage(4, i) > 59 Then
                    PlausibilityDeviceUsage = False
                    Exit Function
                End If
            Next

            TherapyData = True

            PlausibilityDeviceUsage = True
        Catch ex As Exception
            PlausibilityDeviceUsage = False
            If Debugvar Then ErrorMessage("PlausibilityDeviceUsage, " & ex.ToString, "TREND210FDA")
        End Try

    End Function


    Function PlausibilityPara() As Boolean
        '----------------------------------------------------------

        Dim i As Long
        Dim change As Boolean
        Dim Temp As Long
        Try
            PlausibilityPara = True

            change = False
            ' Only parameters whose DataTyp is Int are corrected. Other types fall through the
            ' Select unchanged.
            For i = 0 To UBound(DevicePara)
                Select Case DevicePara(i).DataTyp
                    Case Device.DataTypes.Int

                        If DevicePara(i).Value < DevicePara(i).Min Then
                            DevicePara(i).Value = DevicePara(i).Min
                            change = True
                        End If
                        If DevicePara(i).Value > DevicePara(i).Max Then
                            DevicePara(i).Value = DevicePara(i).Max
                            change = True
                        End If
                        ' Integer division rounds toward zero onto the step grid counted from Min.
                        ' For example, Value 47 with Min 0 and VStep 5 gives 47 \ 5 = 9, so Value
                        ' becomes 45.
                        If ((DevicePara(i).Value - DevicePara(i).Min) Mod DevicePara(i).VStep) <> 0 Then
                            Temp = (DevicePara(i).Value - DevicePara(i).Min) \ DevicePara(i).VStep
                            DevicePara(i).Value = DevicePara(i).Min + DevicePara(i).VStep * Temp
                            change = True
                        End If
                        If change Then
                            ' Stepping i back makes Next revisit the same parameter, so it is
                            ' checked again after a correction. The loop moves on only once a pass
                            ' makes no change.
                            i = i - 1
                            PlausibilityPara = False
                            change = False
                        End If

                End Select
            Next


            ' Die Parameter Min- und Maxdruck werden geprüft und ggf. an den StartPress angepasst
            Select Case DevicePara(ParaNames.StartPress).Value
                ' Select Case takes only the first matching case, so each call adjusts at most one
                ' of MinPress, MaxPress and SoftPressAPAP. For example, with StartPress 4,
                ' MinPress 5 and SoftPressAPAP 6, only MinPress drops to 4.
                Case Is < DevicePara(ParaNames.MinPress).Value
                    DevicePara(ParaNames.MinPress).Value = DevicePara(ParaNames.StartPress).Value
                    PlausibilityPara = False
                Case Is > DevicePara(ParaNames.MaxPress).Value
                    DevicePara(ParaNames.MaxPress).Value = DevicePara(ParaNames.StartPress).Value
                    PlausibilityPara = False
                Case Is < DevicePara(ParaNames.SoftPressAPAP).Value
                    DevicePara(ParaNames.SoftPressAPAP).Value = DevicePara(ParaNames.StartPress).Value
                    PlausibilityPara = False
            End Select


            ' MinPress is lowered to MaxPress rather than MaxPress being raised, so the upper
            ' limit wins.
            If DevicePara(ParaNames.MinPress).Value > DevicePara(ParaNames.MaxPress).Value Then
                DevicePara(ParaNames.MinPress).Value = DevicePara(ParaNames.MaxPress).Value
                PlausibilityPara = False
            End If
            If DevicePara(ParaNames.SoftPressCPAP).Value > DevicePara(ParaNames.PressCPAP).Value Then
                DevicePara(ParaNames.SoftPressCPAP).Value = DevicePara(ParaNames.PressCPAP).Value
                PlausibilityPara = False
            End If

            If DevicePara(ParaNames.SoftPressFlex).Value > DevicePara(ParaNames.PressFlex).Value Then
                DevicePara(ParaNames.SoftPressFlex).Value = DevicePara(ParaNames.PressFlex).Value
                PlausibilityPara = False
            End If
            ' AutoPress is pulled down to AutoPress2, which keeps AutoPress no greater than
            ' AutoPress2.
            If DevicePara(ParaNames.AutoPress).Value > DevicePara(ParaNames.AutoPress2).Value Then
                DevicePara(ParaNames.AutoPress).Value = DevicePara(ParaNames.AutoPress2).Value
                PlausibilityPara = False
            End If
            If DevicePara(ParaNames.AutoPress2).Value < DevicePara(ParaNames.AutoPress).Value Then
                DevicePara(ParaNames.AutoPress2).Value = DevicePara(ParaNames.AutoPress).Value
                PlausibilityPara = False
            End If

        Catch ex As Exception
            ' The result is not reset here, so it keeps its last value, and any corrections
            ' already written to DevicePara stay in place.
            If Debugvar Then ErrorMessage("PlausibilityPara, " & ex.ToString, "AutoTREND.vb")
        End Try

    End Function

End Class
