' Checks the patient form against per-field limits in prDeviceHandle.PatientPara and returns True
' only if every entry it recognises is within its Min..Max range. Each entry is matched by Name to
' one form control. Text fields are checked by character count. Numeric fields are parsed,
' converted to kg or cm when the imperial option is selected, scaled by the entry's Convert
' factor, and then compared. The first failing entry returns False at once. Any exception, such as
' unparsable text, also returns False, and it is reported through ErrorMessage only when Debugvar
' is set.
Imports CsvFile
Imports System.Text
Imports System.Resources
Imports FormatLibrary.FormatCheck


Partial Public Class FrmPatient
    Inherits System.Windows.Forms.Form

#Region "Methods"

    ''' <summary>
    ''' Walks the entries in array order. An entry whose Name matches none of the branches below is
    ''' passed over without any check.
    ''' </summary>
    Private Function PatientPlausibility_Check() As Boolean

        Dim j As Integer
        Dim upperIndex As Integer
        Dim enteredValue As Integer

        Try
            ' If PatientPara is Nothing, UBound throws before the result is set, and the handler
            ' returns False.
            upperIndex = UBound(prDeviceHandle.PatientPara)
            ' The result starts as True, so a PatientPara array with no elements (UBound gives -1)
            ' skips the loop and passes.
            PatientPlausibility_Check = True

            For j = 0 To upperIndex

                'ID
                If prDeviceHandle.PatientPara(j).Name = "ID" Then
                    ' Limits are inclusive. With Min 1 and Max 20, an empty ID fails and a
                    ' 20-character ID passes.
                    If TxtPatID.Text.Length < prDeviceHandle.PatientPara(j).Min _
                    Or TxtPatID.Text.Length > prDeviceHandle.PatientPara(j).Max Then
                        PatientPlausibility_Check = False
                        Exit Function
                    End If

                    'LastName
                ElseIf prDeviceHandle.PatientPara(j).Name = "LastName" Then
                    If TxtLName.Text.Length < prDeviceHandle.PatientPara(j).Min _
                    Or TxtLName.Text.Length > prDeviceHandle.PatientPara(j).Max Then
                        PatientPlausibility_Check = False
                        Exit Function
                    End If

                ElseIf prDeviceHandle.PatientPara(j).Name = "FirstName" Then
                    If TxtFName.Text.Length < prDeviceHandle.PatientPara(j).Min _
                    Or TxtFName.Text.Length > prDeviceHandle.PatientPara(j).Max Then
                        PatientPlausibility_Check = False
                        Exit Function
                    End If

                ElseIf prDeviceHandle.PatientPara(j).Name = "Street" Then
                    If TxtStreet.Text.Length < prDeviceHandle.PatientPara(j).Min _
                    Or TxtStreet.Text.Length > prDeviceHandle.PatientPara(j).Max Then
                        PatientPlausibility_Check = False
                        Exit Function
                    End If

                ElseIf prDeviceHandle.PatientPara(j).Name = "City" Then
                    If TxtCity.Text.Length < prDeviceHandle.PatientPara(j).Min _
                    Or TxtCity.Text.Length > prDeviceHandle.PatientPara(j).Max Then
                        PatientPlausibility_Check = False
                        Exit Function
                    End If

                ElseIf prDeviceHandle.PatientPara(j).Name = "Zip" Then
                    If TxtZipCode.Text.Length < prDeviceHandle.PatientPara(j).Min _
                    Or TxtZipCode.Text.Length > prDeviceHandle.PatientPara(j).Max Then
                        PatientPlausibility_Check = False
                        Exit Function
                    End If

                ElseIf prDeviceHandle.PatientPara(j).Name = "Sex" Then
                    ' Sex reads no control and tests the Value already stored in the entry, so
                    ' whatever set that Value must run before this check.
                    If prDeviceHandle.PatientPara(j).Value < prDeviceHandle.PatientPara(j).Min _
                    Or prDeviceHandle.PatientPara(j).Value > prDeviceHandle.PatientPara(j).Max Then
                        PatientPlausibility_Check = False
                        Exit Function
                    End If

                ElseIf prDeviceHandle.PatientPara(j).Name = "Birthday" Then
                    ' An empty birthday is accepted. Text that is filled in must parse as a date,
                    ' and the range test uses the entry's stored Value, not the typed text.
                    If TxtBirthday.Text <> "" Then
                        If Not IsDate(TxtBirthday.Text) _
                        Or prDeviceHandle.PatientPara(j).Value < prDeviceHandle.PatientPara(j).Min _
                        Or prDeviceHandle.PatientPara(j).Value > prDeviceHandle.PatientPara(j).Max Then
                            PatientPlausibility_Check = False
                            Exit Function
                        End If
                    End If

                ElseIf prDeviceHandle.PatientPara(j).Name = "Weight" Then
                    If TxtWeight.Text <> "" Then
                        If RBtnKg.Checked Then
                            ' Kilograms are scaled by Convert and rounded on the cast. For
                            ' example, "72.5" with Convert 10 gives 725.
                            enteredValue = CType(Single.Parse(TxtWeight.Text) * prDeviceHandle.PatientPara(j).Convert, Integer)
                        ElseIf RBtnLb.Checked Then
                            ' Pounds are first turned into kilograms. For example, 160 lb times
                            ' 0.45359237 is 72.57 kg, and with Convert 10 that rounds to 726.
                            enteredValue = CType(Math.Round(Single.Parse(TxtWeight.Text) * 0.45359237 * prDeviceHandle.PatientPara(j).Convert), Integer)
                        End If
                    Else : enteredValue = 0 : End If
                    ' An empty weight counts as 0, so it passes only when Min is 0 or less.
                    If enteredValue < prDeviceHandle.PatientPara(j).Min _
                    Or enteredValue > prDeviceHandle.PatientPara(j).Max Then
                        PatientPlausibility_Check = False : Exit Function
                    End If

                ElseIf prDeviceHandle.PatientPara(j).Name = "Height" Then
                    If TxtHeight.Text <> "" Then
                        If RBtnCm.Checked Then
                            ' Height is parsed as an Integer, so text such as "175.5" throws and
                            ' the whole check returns False.
                            enteredValue = CType(Integer.Parse(TxtHeight.Text) * prDeviceHandle.PatientPara(j).Convert, Integer)
                        ElseIf RBtnIn.Checked Then
                            ' Inches are converted to centimetres first. For example, 70 in is
                            ' 177.8 cm, which rounds to 178 with Convert 1.
                            enteredValue = CType(Math.Round((Integer.Parse(TxtHeight.Text) * 2.54) * prDeviceHandle.PatientPara(j).Convert), Integer)
                        End If
                    Else : enteredValue = 0 : End If
                    If enteredValue < prDeviceHandle.PatientPara(j).Min _
                    Or enteredValue > prDeviceHandle.PatientPara(j).Max Then
                        PatientPlausibility_Check = False : Exit Function
                    End If

                ElseIf prDeviceHandle.PatientPara(j).Name = "BPsys" Then
                    ' The systolic limit is applied to TxtMax, and the diastolic branch below
                    ' applies its limit to TxtMin. An empty box counts as 0.
                    If TxtMax.Text <> "" Then
                        ' Integer text is multiplied by Convert before the range test. For
                        ' example, "120" with Convert 1 stays 120.
                        enteredValue = CType(Integer.Parse(TxtMax.Text) * prDeviceHandle.PatientPara(j).Convert, Integer)
                    Else : enteredValue = 0 : End If
                    If enteredValue < prDeviceHandle.PatientPara(j).Min _
                    Or enteredValue > prDeviceHandle.PatientPara(j).Max Then
                        PatientPlausibility_Check = False : Exit Function
                    End If

                ElseIf prDeviceHandle.PatientPara(j).Name = "BPdias" Then
                    If TxtMin.Text <> "" Then
                        enteredValue = CType(Integer.Parse(TxtMin.Text) * prDeviceHandle.PatientPara(j).Convert, Integer)
                    Else : enteredValue = 0 : End If
                    If enteredValue < prDeviceHandle.PatientPara(j).Min _
                    Or enteredValue > prDeviceHandle.PatientPara(j).Max Then
                        PatientPlausibility_Check = False : Exit Function
                    End If

                ElseIf prDeviceHandle.PatientPara(j).Name = "Phone" Then
                    ' Phone, Insurance, Physician and Comment follow the same inclusive length
                    ' rule as ID.
                    If TxtPhone.Text.Length < prDeviceHandle.PatientPara(j).Min _
                    Or TxtPhone.Text.Length > prDeviceHandle.PatientPara(j).Max Then
                        PatientPlausibility_Check = False : Exit Function
                    End If

                ElseIf prDeviceHandle.PatientPara(j).Name = "Insurance" Then
                    If TxtInsurance.Text.Length < prDeviceHandle.PatientPara(j).Min _
                    Or TxtInsurance.Text.Length > prDeviceHandle.PatientPara(j).Max Then
                        PatientPlausibility_Check = False : Exit Function
                    End If

                ElseIf prDeviceHandle.PatientPara(j).Name = "Physician" Then
                    If TxtGP.Text.Length < prDeviceHandle.PatientPara(j).Min _
                    Or TxtGP.Text.Length > prDeviceHandle.PatientPara(j).Max Then
                        PatientPlausibility_Check = False : Exit Function
                    End If

                ElseIf prDeviceHandle.PatientPara(j).Name = "Comment" Then
                    If TxtComment.Text.Length < prDeviceHandle.PatientPara(j).Min _
                    Or TxtComment.Text.Length > prDeviceHandle.PatientPara(j).Max Then
                        PatientPlausibility_Check = False : Exit Function
                    End If

                End If
            Next

        Catch ex As Exception
            ' Any failure inside the loop means the form is treated as not plausible, including a
            ' parse error in one field.
            PatientPlausibility_Check = False
            ' The full exception text goes to ErrorMessage only in debug mode. Otherwise the
            ' caller sees just the False result.
            If Debugvar Then ErrorMessage("PatientPlausibility_Check, " & ex.ToString, "FrmPatient")
        End Try

    End Function

#End Region

End Class
