' Three combo-box handlers on the settings form turn a user's choice into a pending device
' parameter change. Each one branches on GetDeviceBigType and compares the choice with the
' parameter's Saved value. The box turns red when they differ and black when they match, and the
' value then goes to prDeviceHandle.SaveParaChanges. The language handler stores either the
' matched language text or the index plus a logo text offset. The menu-type handler stores a menu
' type, an inverted menu type, or a pressure unit followed by a unit and display refresh. The
' threshold handler stores an auto pressure index clamped to the accuracy combo, or an LCD value.
Option Strict Off
Option Explicit On
Imports log4net

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form


    '****************************************************************
    'Programmname:  SUB CboLanguage_SelectedIndexChanged
    '
    'Beschreibung   Wird beim auswählen eines Menüeintrages ausgelöst.
    '               Die Auswahl wird auf dem Ger#t gespeichert.
    '****************************************************************
    Public Sub CboLanguage_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CboLanguage.SelectedIndexChanged
        Try

            Dim languageIndex As Long 'Hilfsvariable vom Typ Long
            Dim textOffset As Long
            ' The big types listed in the first case store the language by its text; every other
            ' type stores the combo index and a matching text offset.
            Select Case GetDeviceBigType()
                Case 0, 3, 4, 5, 6, 7, 11, 12, 13, 14, 15
                    ' If no entry matches, the loop ends with languageIndex one past UBound, which the
                    ' check below detects.
                    For languageIndex = 0 To UBound(PRFrmMain.LngLng)
                        ' CompareMethod.Text makes the match case-insensitive, so a combo text of
                        ' "english" would match a LngLng entry "English".
                        If StrComp(CboLanguage.Text, PRFrmMain.LngLng(languageIndex), CompareMethod.Text) = 0 Then
                            Exit For
                        End If
                    Next
                    'Wenn kein Wort gefunden, dann nichts speichern.
                    If languageIndex > UBound(PRFrmMain.LngLng) Then
                        Exit Sub
                    End If
                    ' The red or black decision uses the position found in LngLng, while the call
                    ' below stores the combo text itself rather than that position.
                    If languageIndex <> prDeviceHandle.DevicePara(ParaNames.Language).Saved Then
                        CboLanguage.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                    Else
                        'color normal
                        CboLanguage.ForeColor = System.Drawing.Color.Black
                    End If
                    prDeviceHandle.SaveParaChanges(ParaNames.Language, CboLanguage.Text)
                Case Else
                    'Die Index von der ComboBox und das bekommene Sprachthreed vom Ger#t sind immer
                    'gleich. Daher kann das Threed ohne weiteres, als Index für die Sprachumstellung,
                    'verwendet werden.
                    '***********************************************************************************
                    If CboLanguage.SelectedIndex <> prDeviceHandle.DevicePara(ParaNames.Language).Saved Then
                        CboLanguage.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                    Else
                        'color normal
                        CboLanguage.ForeColor = System.Drawing.Color.Black
                    End If
                    prDeviceHandle.SaveParaChanges(ParaNames.Language, CboLanguage.SelectedIndex)
                    'Mit der Sprache wird auch das Offset des Logotextes neu abgelgt.
                    '####################################################################
                    Select Case CboLanguage.SelectedIndex
                        ' Index 1 gives offset 248; index 0, any other index and -1 (nothing
                        ' selected) all fall to 242.
                        Case 0
                            textOffset = 242
                        Case 1
                            textOffset = 248
                        Case Else
                            textOffset = 242
                    End Select
                    ' The offset is saved on every language change, even when it equals the value
                    ' already pending.
                    prDeviceHandle.SaveParaChanges(ParaNames.TxtOffset, textOffset)
            End Select

        Catch ex As Exception
            ' Exceptions are swallowed; the message box appears only when Debugvar is set, so
            ' failures are otherwise silent.
            If Debugvar Then : ErrorMessage("CboLanguage_SelectedIndexChanged, " & ex.ToString, "FrmSettins.vb")
            End If
        End Try
    End Sub

    '****************************************************************
    'Programmname:  CboMenuType_SelectedIndexChanged
    '
    'Beschreibung:  Je nach Deviceconfig besteht die Möglichkeit:
    '               * einfach, auf Standard oder
    '               * auf Fachkraft
    '               umzuschalten.
    '
    '****************************************************************
    Private Sub CboMenuType_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CboMenuType.SelectedIndexChanged

        Dim bigType As Integer

        Try
            ' The device type is read before the IsInitialized check. Until the form is
            ' initialized, index changes, such as those while the combo is being filled, record
            ' nothing.
            bigType = GetDeviceBigType()
            If Not IsInitialized Then
                Exit Sub
            End If
            'Desired or Used MODE #############################################

            If bigType = 0 Or _
                bigType = 3 Or bigType = 4 Or bigType = 5 Or _
                bigType = 14 Or (bigType = 12 And _
                                  (devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2AUTOCPAP.ID Or _
                                   devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2CPAP.ID Or _
                                   devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.PRUEFENPOINT2.ID Or _
                                   devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID Or _
                                   devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALCPAP.ID)) Or _
                (bigType = 13 And (devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST20.ID Or _
                                    devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST20.ID Or _
                                    devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALS20.ID Or _
                                    devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST25.ID Or _
                                    devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2S20.ID Or _
                                    devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST25.ID)) Then


                ' For these types and device IDs the combo index is the menu type value itself.
                If CboMenuType.SelectedIndex <> prDeviceHandle.DevicePara(ParaNames.MenuType).Saved Then
                    CboMenuType.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                Else
                    'color normal
                    CboMenuType.ForeColor = System.Drawing.Color.Black
                End If
                prDeviceHandle.SaveParaChanges(ParaNames.MenuType, CboMenuType.SelectedIndex)
            ElseIf bigType = 12 Or bigType = 13 Or bigType = 15 Then
                'Desired or Used UNIT ##############################################
                If CboMenuType.SelectedIndex <> prDeviceHandle.DevicePara(ParaNames.PressureUnit).Saved Then
                    ' For big types 12, 13 and 15 whose device ID is not listed above, the same
                    ' combo selects the pressure unit instead of the menu type.
                    CboMenuType.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                Else
                    'color normal
                    CboMenuType.ForeColor = System.Drawing.Color.Black
                End If

                prDeviceHandle.SaveParaChanges(ParaNames.PressureUnit, CboMenuType.SelectedIndex)

                ' The unit conversion and the settings graphic redraw are called only after the
                ' new unit has been passed to SaveParaChanges.
                prDeviceHandle.changeAllPressureUnits()
                prDeviceHandle.UpdateSettingsGraphicDisplay()
            Else
                'Desired MODE #############################################
                If 1 - CboMenuType.SelectedIndex <> prDeviceHandle.DevicePara(ParaNames.MenuType).Saved Then
                    CboMenuType.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                Else
                    'color normal
                    CboMenuType.ForeColor = System.Drawing.Color.Black
                End If
                ' The remaining types list the menu choices in reverse order, so the value is
                ' inverted. Index 0 stores 1 and index 1 stores 0, and the colour check above uses
                ' the same inversion.
                prDeviceHandle.SaveParaChanges(ParaNames.MenuType, 1 - CboMenuType.SelectedIndex)
            End If

        Catch ex As Exception
            If Debugvar Then : ErrorMessage("CboMenuType_SelectedIndexChanged, " & ex.ToString, "FrmSettins.vb")
            End If
        End Try
    End Sub

    Private Sub CboThreshold_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles CboThreshold.SelectedIndexChanged
        Try

            Select Case GetDeviceBigType()
                Case 0, 3, 4, 5, 6, 7, 11, 12, 13, 14, 15

                    ' With AutoState at 0 the threshold choice is ignored: no colour change and no
                    ' saved value.
                    If prDeviceHandle.DevicePara(ParaNames.AutoState).Value = 0 Then Exit Sub
                    'Auflösung prüfen. Die Auflösung darf nich kleiner sein als der Druckwert beim Therapie Via Druck
                    If CboThreshold.SelectedIndex > CboAccuracy.SelectedIndex And CboAccuracy.SelectedIndex >= 0 Then
                        ' The threshold may not exceed the accuracy index. For example, accuracy 3
                        ' and threshold 5 reset the threshold to 3. Assigning SelectedIndex raises
                        ' this event again, so the handler reruns with the clamped index before
                        ' this run continues. When accuracy is -1, no clamp applies.
                        CboThreshold.SelectedIndex = CboAccuracy.SelectedIndex
                    End If
                    ' The index is turned into a pressure before comparing: index × VStep + Min.
                    ' For example, VStep 0.5, Min 4 and index 2 give 5, which is checked against
                    ' AutoPress Saved.
                    If CboThreshold.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.AutoPress).VStep + prDeviceHandle.DevicePara(ParaNames.AutoPress).Min <> prDeviceHandle.DevicePara(ParaNames.AutoPress).Saved Then
                        'Change color of the Therapie Via Druck
                        CboThreshold.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                    Else
                        'color normal
                        CboThreshold.ForeColor = System.Drawing.Color.Black
                    End If
                    ' Unlike the comparison above, the raw combo index is passed here, not the
                    ' computed pressure.
                    prDeviceHandle.SaveParaChanges(ParaNames.AutoPress, CboThreshold.SelectedIndex)
                Case Else
                    ' For big types outside the first case, this combo drives the LCD parameter,
                    ' compared and stored as the plain index.
                    If CboThreshold.SelectedIndex <> prDeviceHandle.DevicePara(ParaNames.LCD).Saved Then
                        CboThreshold.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                    Else
                        'color normal
                        CboThreshold.ForeColor = System.Drawing.Color.Black
                    End If
                    prDeviceHandle.SaveParaChanges(ParaNames.LCD, CboThreshold.SelectedIndex)
            End Select

        Catch ex As Exception
            ' This handler also writes the error through the log4net logger, whatever the Debugvar
            ' setting.
            log.Error("error while changed index of threshold combo", ex)
            If Debugvar Then : ErrorMessage("CboThreshold_SelectedIndexChanged, " & ex.ToString, "FrmSettins.vb")
            End If
        End Try

    End Sub

End Class
