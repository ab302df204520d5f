' Turns the mode and accuracy combo selections into device parameter values, colours each combo
' red when that value differs from the saved value and black when it matches, and then passes a
' value to prDeviceHandle.SaveParaChanges. Which parameter is used, and how an index maps to a
' value, depends on GetDeviceBigType and on Device.isOnlyCpapAndFlexUsed. Both combo handlers do
' nothing until IsInitialized is True, and they log or swallow exceptions rather than passing them
' to the form. The mouse and rectangle helpers are small accessors that return 0 when something
' fails.
Imports System.Math
Imports FormatLibrary
Imports System.Net.Configuration
Imports log4net
Imports Tools

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Joins the mode combo (and the popup's mode combo, which forwards here) to
    ''' handleModeComboSelectionChanging.
    ''' </summary>
    Public Sub CboMode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboMode.SelectedIndexChanged
        Try
            ' Index changes are ignored until IsInitialized is True, as in the other combos.
            If IsInitialized = False Then Exit Sub
            ' Without a current device there is no mode parameter to compare against, so the
            ' handler stops before touching either combo.
            If devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then Exit Sub
            Dim cmb As ComboBox = CType(sender, ComboBox)

            ' Called with the popup's combo of the same name: its index is copied first, because
            ' the handling below reads CboMode.
            If sender Is CboMode = False And cmb.Name = CboMode.Name Then
                ' Assigning a different index raises SelectedIndexChanged for CboMode itself, so
                ' the handling also runs from that nested call.
                CboMode.SelectedIndex = cmb.SelectedIndex
            End If

            handleModeComboSelectionChanging()
        Catch ex As Exception
            ' Exceptions are logged and swallowed, so a failed update leaves the combo colour and
            ' the stored mode as they were when the error occurred.
            log.ErrorFormat("Error in method CboMode_SelectedIndexChanged " & ex.ToString(), ex.StackTrace)
        End Try
    End Sub

    '/// <summary>
    '/// Handler for the SelectionChanged Event for the mode Combobox.
    '/// </summary>
    Public Sub handleModeComboSelectionChanging()


        Try
            ' The device type chooses the offset between the combo index and the stored mode
            ' value, in both the colouring pass and the saving pass below.
            Dim DeviceBigType As Integer = GetDeviceBigType()

            If Device.isOnlyCpapAndFlexUsed() Then
                ' Index 0 is compared with the saved mode unchanged. Any other index is compared
                ' after adding 1, so index 1 matches a saved mode of 2.
                If (CboMode.SelectedIndex = 0) Then
                    If (CboMode.SelectedIndex <> prDeviceHandle.DevicePara(Deklarationen.ParaNames.Mode).Saved) Then
                        CboMode.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                    Else
                        CboMode.ForeColor = Color.Black
                    End If
                Else
                    If (CboMode.SelectedIndex + 1 <> prDeviceHandle.DevicePara(Deklarationen.ParaNames.Mode).Saved) Then
                        CboMode.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                    Else
                        CboMode.ForeColor = Color.Black
                    End If
                End If
            Else
                ' For types 2, 6 and 7 the list starts at mode 3, so index 0 matches 3 and index 2
                ' matches 5.
                If (DeviceBigType = 2 Or DeviceBigType = 6 Or DeviceBigType = 7) Then
                    If (CboMode.SelectedIndex + 3 <> prDeviceHandle.DevicePara(Deklarationen.ParaNames.Mode).Saved) Then
                        CboMode.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                    Else
                        CboMode.ForeColor = Color.Black
                    End If
                Else
                    If (DeviceBigType = 13 Or DeviceBigType = 14 Or DeviceBigType = 15) Then

                        ' For types 13 to 15, index 0 stands for mode 0 and later indices are
                        ' shifted by 2, so index 1 matches mode 3.
                        If (CboMode.SelectedIndex = 0) Then
                            If (CboMode.SelectedIndex <> prDeviceHandle.DevicePara(Deklarationen.ParaNames.Mode).Saved) Then
                                CboMode.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                            Else
                                CboMode.ForeColor = Color.Black
                            End If
                        Else
                            If (CboMode.SelectedIndex + 2 <> prDeviceHandle.DevicePara(Deklarationen.ParaNames.Mode).Saved) Then
                                CboMode.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                            Else
                                CboMode.ForeColor = Color.Black
                            End If
                        End If

                    Else
                        ' For every other type the combo index and the mode value are the same.
                        If (CboMode.SelectedIndex <> prDeviceHandle.DevicePara(Deklarationen.ParaNames.Mode).Saved) Then
                            CboMode.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                        Else
                            CboMode.ForeColor = Color.Black
                        End If
                    End If
                End If
            End If

            ' The second pass repeats the device-type checks to choose the value that is stored.
            ' Changing an offset in only one pass would make the red or black marking disagree
            ' with what is saved.
            If Device.isOnlyCpapAndFlexUsed() Then

                If (CboMode.SelectedIndex = 1) Then
                    ' Only index 1 is shifted here, so it is stored as mode 2. Every other index
                    ' is stored unchanged.
                    prDeviceHandle.SaveParaChanges(Deklarationen.ParaNames.Mode, (CboMode.SelectedIndex + 1))
                Else
                    prDeviceHandle.SaveParaChanges(Deklarationen.ParaNames.Mode, CboMode.SelectedIndex)
                End If

            Else
                If (DeviceBigType = 2 Or DeviceBigType = 6 Or DeviceBigType = 7) Then
                    ' Matches the colouring offset of 3 above: index 1 is stored as mode 4.
                    prDeviceHandle.SaveParaChanges(Deklarationen.ParaNames.Mode, (CboMode.SelectedIndex + 3))
                Else
                    If (DeviceBigType = 13 Or DeviceBigType = 14 Or DeviceBigType = 15) Then
                        ' Index 0 is stored as 0, and any other index gets the offset of 2.
                        If (CboMode.SelectedIndex <> 0) Then
                            prDeviceHandle.SaveParaChanges(Deklarationen.ParaNames.Mode, (CboMode.SelectedIndex + 2))
                        Else
                            prDeviceHandle.SaveParaChanges(Deklarationen.ParaNames.Mode, CboMode.SelectedIndex)
                        End If
                    Else
                        prDeviceHandle.SaveParaChanges(Deklarationen.ParaNames.Mode, CboMode.SelectedIndex)
                    End If
                End If
            End If

        Catch ex As Exception
            log.ErrorFormat("Error in method handleModeComboSelectionChanging " & ex.ToString(), ex.StackTrace)
        End Try

    End Sub

    Function GetMousePointX() As Single
        Try
            ' If reading MousePoint throws, the function returns 0, the default for Single, and a
            ' message appears only when Debugvar is set.
            GetMousePointX = MousePoint.X
        Catch ex As Exception
            If Debugvar Then ErrorMessage("GetMousePointX, " & ex.ToString(), "FrmSettins.vb")
        End Try
    End Function

    Function GetMousePointY() As Single
        Try
            GetMousePointY = MousePoint.Y
        Catch ex As Exception
            If Debugvar Then ErrorMessage("GetMousePointX, " & ex.ToString(), "FrmSettins.vb")
        End Try
    End Function

    '/// <summary>
    '/// Function to find out which attribute  as Intger fom a Rectangle.
    '/// </summary>
    '/// <param name="aRect">the rectangle</param>
    '/// <param name="i">1=left, 2=top, 3=rectangle.widht, 4 = rectangle.height</param>
    '/// <returns></returns>
    Function GetRectangleAttr(ByVal aRect As Rectangle, ByVal i As Integer) As Integer
        Try
            ' i selects the field: 1 is X, 2 is Y, 3 is Width and 4 is Height. Any other value,
            ' for example 5, returns 0.
            Select Case i
                Case 1
                    GetRectangleAttr = aRect.X
                    ' Every case jumps to ENDE, which sits just before End Function, so the jump
                    ' has the same effect as leaving the Select.
                    GoTo ENDE
                Case 2
                    GetRectangleAttr = aRect.Y
                    GoTo ENDE
                Case 3
                    GetRectangleAttr = aRect.Width
                    GoTo ENDE
                Case 4
                    GetRectangleAttr = aRect.Height
                    GoTo ENDE
                Case Else
                    GetRectangleAttr = 0
                    GoTo ENDE
            End Select
        Catch ex As Exception
            If Debugvar Then ErrorMessage("GetRectangleAttr, " & ex.ToString(), "FrmSettins.vb")
        End Try
' Also reached after a caught exception, in which case the result stays 0.
ENDE:
    End Function

    '/// <summary>
    '/// Function to set the VAlue  for the Accuracy of the Device
    '/// </summary>
    '/// <param name="sender">the object which raised the event</param>
    '/// <param name="e">Arguments of the Event</param>
    Private Sub CboAccuracy_SelectedIndexChanged(ByVal sender As Object,  ByVal e As System.EventArgs) Handles CboAccuracy.SelectedIndexChanged
        Try
            If Not IsInitialized Then
                Exit Sub
            End If
            ' These device types use the AutoPress2 parameter, gated by AutoState. All other types
            ' use DisplayAccuracy.
            Dim DeviceBigType As Integer = GetDeviceBigType()
            Dim objType As Type = prDeviceHandle.GetType()
            If (DeviceBigType = 0 Or DeviceBigType = 3 Or DeviceBigType = 4 Or DeviceBigType = 5 Or DeviceBigType = 6 Or DeviceBigType = 7 Or DeviceBigType = 11 Or DeviceBigType = 12 Or DeviceBigType = 13 Or DeviceBigType = 14 Or DeviceBigType = 15) Then
                ' When AutoState is 0, the combo is neither recoloured nor saved.
                If (prDeviceHandle.DevicePara(Deklarationen.ParaNames.AutoState).Value = 0) Then
                    Exit Sub
                End If

                ' Accuracy may not be below the threshold index. Raising it raises
                ' SelectedIndexChanged again, which reruns this handler with the new index before
                ' this call continues.
                If (CboAccuracy.SelectedIndex < CboThreshold.SelectedIndex) Then
                    CboAccuracy.SelectedIndex = CboThreshold.SelectedIndex
                End If

                ' The index is turned into a pressure as index × VStep + Min before it is compared
                ' with the saved value. For example, index 2 with VStep 1 and Min 4 gives 6.
                ' SaveParaChanges below receives the raw index instead.
                If (CboAccuracy.SelectedIndex * prDeviceHandle.DevicePara(Deklarationen.ParaNames.AutoPress2).VStep + prDeviceHandle.DevicePara(Deklarationen.ParaNames.AutoPress2).Min <> prDeviceHandle.DevicePara(Deklarationen.ParaNames.AutoPress2).Saved) Then
                    CboAccuracy.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                Else
                    CboAccuracy.ForeColor = Color.Black
                End If

                prDeviceHandle.SaveParaChanges(Deklarationen.ParaNames.AutoPress2, CboAccuracy.SelectedIndex)
            Else
                ' IsClass holds for any class instance, so the choice rests on the type name. For
                ' handles whose name does not start with MonoLevel, the index is inverted.
                If (objType.IsClass And Not objType.Name Like "MonoLevel*") Then
                    ' Inverted mapping: index 0 matches a saved 1 and index 1 matches a saved 0.
                    If ((1 - CboAccuracy.SelectedIndex) <> prDeviceHandle.DevicePara(Deklarationen.ParaNames.DisplayAccuracy).Saved) Then
                        CboAccuracy.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                    Else
                        CboAccuracy.ForeColor = Color.Black
                    End If
                    prDeviceHandle.SaveParaChanges(Deklarationen.ParaNames.DisplayAccuracy, 1 - CboAccuracy.SelectedIndex)
                Else
                    ' For handles whose type name starts with MonoLevel, the index is compared and
                    ' stored unchanged.
                    If (CboAccuracy.SelectedIndex <> prDeviceHandle.DevicePara(Deklarationen.ParaNames.DisplayAccuracy).Saved) Then
                        CboAccuracy.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                    Else
                        CboAccuracy.ForeColor = Color.Black
                    End If
                    prDeviceHandle.SaveParaChanges(Deklarationen.ParaNames.DisplayAccuracy, CboAccuracy.SelectedIndex)
                End If
            End If
        Catch ex As Exception
            ' The error is always logged, and a message is also shown when Debugvar is set.
            log.Error("error while changed index of accurac combo", ex)
            If Debugvar Then ErrorMessage("CboAccuracy_SelectedIndexChanged, " & ex.ToString(), "FrmSettins.vb")
        End Try


    End Sub

End Class
