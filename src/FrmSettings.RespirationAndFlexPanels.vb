Option Strict Off
Option Explicit On 
Imports ObdeRa.devicedef
Imports log4net
Imports Tools.ExceptionTools
Imports FormatLibrary.Format
Imports ObdeRa.ParameterInterface
Imports ObdeRa.ParameterSetLibrary
Imports ObdeRa.ParameterConstants
Imports ObdeRa.devicelog

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

'    Private Shared ReadOnly log As ILog

'    Friend WithEvents PnlRespiration As System.Windows.Forms.Panel
'    Friend WithEvents LblRsp2 As System.Windows.Forms.Label
'    Friend WithEvents LblRsp1 As System.Windows.Forms.Label
'    Friend WithEvents LblRsp4 As System.Windows.Forms.Label
'    Friend WithEvents LblRsp3 As System.Windows.Forms.Label
'    Friend WithEvents PnlRsp1 As System.Windows.Forms.Panel
'    Friend WithEvents PnlRsp2 As System.Windows.Forms.Panel
'    Friend WithEvents PnlRsp3 As System.Windows.Forms.Panel
'    Friend WithEvents PnlRsp4 As System.Windows.Forms.Panel
'    Friend WithEvents LblRsp4Value As System.Windows.Forms.Label
'    Friend WithEvents PnlSafetyFrequency As System.Windows.Forms.Panel
'    Friend WithEvents LblSafetyFrequency As System.Windows.Forms.Label
'    Friend WithEvents PnlFLEXsettings As System.Windows.Forms.Panel
'    Friend WithEvents PnlIFlexResistance As System.Windows.Forms.Panel
'    Friend WithEvents LblIFlexResistance As System.Windows.Forms.Label
'    Friend WithEvents PnlEFlexResistance As System.Windows.Forms.Panel
'    Friend WithEvents LblEFlexResistance As System.Windows.Forms.Label

#Region "Eventhandling"
   
    ''' <summary>
    ''' Recolours and enables the four respiration fields (Rsp1 to Rsp4) and, for some types, the
    ''' safety frequency field, depending on the device big type and the current mode parameter.
    ''' Only big types 2, 6, 7, 13 and 15 are handled, and any other type leaves every control as it
    ''' was. The body is compiled only when none of the _DOC_TRAFO_ symbols in the directive below
    ''' are defined, and otherwise the handler does nothing.
    ''' </summary>
    Private Sub PnlRespiration_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PnlRespiration.EnabledChanged
#If Not _DOC_TRAFO_GLOBAL_VAR _
 AndAlso Not _DOC_TRAFO_GLOBAL_VAR_ASSIGN _
 AndAlso Not _DOC_TRAFO_GLOBAL_VAR_REDIR _
 AndAlso Not _DOC_TRAFO_PARAMETER_STRUCT_ACCESS _
 AndAlso Not _DOC_TRAFO_PARAMETER_STRUCT_ASSIGN Then
        Dim DeviceType As Integer

        Try
            ' Without a device handle the mode cannot be read, so the handler leaves before
            ' touching any control and the fields keep their previous colours and Enabled states.
            If prDeviceHandle Is Nothing Then Exit Sub

            ' The big type is read once and reused for both branch tests below.
            DeviceType = GetDeviceBigType()

            ' Big type 2 compares the mode against the DeviceMode.BIPAPS and BIPAPT values, while
            ' the other handled types compare it against plain numbers. The safety frequency field
            ' is never touched for type 2.
            If DeviceType = 2 Then
                If PnlRespiration.Enabled Then
                    ' In BIPAPS mode all four respiration fields are greyed and disabled,
                    ' including the value label of Rsp4.
                    If prDeviceHandle.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPS.Value Then
                        PnlRsp1.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                        LblRsp1.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                        PnlRsp2.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                        LblRsp2.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                        PnlRsp3.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                        LblRsp3.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                        PnlRsp4.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                        LblRsp4.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                        LblRsp4Value.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)

                        PnlRsp1.Enabled = False
                        PnlRsp2.Enabled = False
                        PnlRsp3.Enabled = False
                        PnlRsp4.Enabled = False
                    Else
                        ' In BIPAPT mode Rsp1, Rsp2 and Rsp4 are highlighted and enabled, and only
                        ' Rsp3 is greyed and disabled.
                        If prDeviceHandle.DevicePara(ParaNames.Mode).Value = DeviceMode.BIPAPT.Value Then
                            PnlRsp1.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            LblRsp1.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            PnlRsp2.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            LblRsp2.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            PnlRsp1.Enabled = True
                            PnlRsp2.Enabled = True

                            PnlRsp3.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                            LblRsp3.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                            PnlRsp3.Enabled = False
                            PnlRsp4.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            LblRsp4.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            LblRsp4Value.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            PnlRsp4.Enabled = True
                        Else
                            ' Any mode that is neither BIPAPS nor BIPAPT highlights and enables
                            ' all four fields, so a new mode value falls into this case unless it
                            ' gets its own branch above.
                            PnlRsp1.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            LblRsp1.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            PnlRsp2.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            LblRsp2.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            PnlRsp3.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            LblRsp3.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            PnlRsp3.Enabled = True
                            PnlRsp1.Enabled = True
                            PnlRsp2.Enabled = True

                            PnlRsp4.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            LblRsp4.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            LblRsp4Value.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            PnlRsp4.Enabled = True
                        End If
                    End If
                Else
                    ' With the respiration panel disabled only the colours change. The Enabled
                    ' flags of PnlRsp1 to PnlRsp4 keep whatever the last enabled pass set, and the
                    ' next enabled pass sets them again.
                    PnlRsp1.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblRsp1.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    PnlRsp2.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblRsp2.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    PnlRsp3.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblRsp3.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    PnlRsp4.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblRsp4.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblRsp4Value.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                End If
            ElseIf (DeviceType = 6) Or (DeviceType = 7) Or _
                (DeviceType = 13) Or (DeviceType = 15) Then
                ' Types 6, 7, 13 and 15 share one numbering of modes. Modes 0 and 3 grey
                ' everything, modes 5 and 6 use the Rsp3-off pattern, and mode 4 enables all
                ' fields. Any other mode value, such as 1, 2 or 7, changes nothing here, so the
                ' fields keep their previous state.
                If PnlRespiration.Enabled Then

                    ' Modes 0 and 3 first grey and disable every respiration field and the safety
                    ' frequency field. The check below can then re-enable only the safety
                    ' frequency field.
                    If (prDeviceHandle.DevicePara(ParaNames.Mode).Value = 0 Or prDeviceHandle.DevicePara(ParaNames.Mode).Value = 3) Then
                        PnlRsp1.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                        LblRsp1.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                        PnlRsp2.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                        LblRsp2.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                        PnlRsp3.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                        LblRsp3.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                        PnlRsp4.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                        LblRsp4.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                        LblRsp4Value.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)

                        ' The safety frequency field is greyed here before the version check, so
                        ' mode 0, a missing current device or older software all leave it greyed
                        ' and disabled.
                        PnlSafetyFrequency.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblSafetyFrequency.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)

                    PnlSafetyFrequency.Enabled = False
                        PnlRsp1.Enabled = False
                        PnlRsp2.Enabled = False
                        PnlRsp3.Enabled = False
                        PnlRsp4.Enabled = False

                        ' If CurrentDevice is Nothing the version cannot be read and the safety
                        ' frequency field stays greyed.
                        If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                            ' The software version is compared with 2.13 as a Single. For example,
                            ' version 2.2 in mode 3 re-enables the safety frequency field, while
                            ' version 2.1 in mode 3 or any version in mode 0 keeps it greyed.
                            If DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.13) Then
                                If prDeviceHandle.DevicePara(ParaNames.Mode).Value = 3 Then
                                    PnlSafetyFrequency.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                                    LblSafetyFrequency.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                                    PnlSafetyFrequency.Enabled = True
                                End If
                            End If
                        End If

                    Else  '' VS-HFO
                        ' Modes 5 and 6 highlight and enable Rsp1, Rsp2 and Rsp4 and grey and
                        ' disable Rsp3. Neither this branch nor the mode 4 branch touches the
                        ' safety frequency field, so it keeps the colour and Enabled state it had
                        ' from an earlier call.
                        If prDeviceHandle.DevicePara(ParaNames.Mode).Value = 5 Or _
                           prDeviceHandle.DevicePara(ParaNames.Mode).Value = 6 Then
                            PnlRsp1.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            LblRsp1.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            PnlRsp2.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            LblRsp2.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            PnlRsp1.Enabled = True
                            PnlRsp2.Enabled = True

                            PnlRsp3.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                            LblRsp3.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                            PnlRsp3.Enabled = False
                            PnlRsp4.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            LblRsp4.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            LblRsp4Value.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            PnlRsp4.Enabled = True
                        ElseIf prDeviceHandle.DevicePara(ParaNames.Mode).Value = 4 Then   ''HFOT
                            ' Mode 4 highlights and enables all four respiration fields.
                            PnlRsp1.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            LblRsp1.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            PnlRsp2.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            LblRsp2.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            PnlRsp3.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            LblRsp3.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            PnlRsp3.Enabled = True
                            PnlRsp1.Enabled = True
                            PnlRsp2.Enabled = True
                            PnlRsp4.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            LblRsp4.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            LblRsp4Value.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                            PnlRsp4.Enabled = True
                        End If

                    End If
                Else
                    ' For these types the disabled branch also greys the safety frequency field.
                    ' As in the type 2 branch, only colours change and every Enabled flag is left
                    ' as it was.
                    PnlRsp1.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblRsp1.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    PnlRsp2.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblRsp2.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    PnlRsp3.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblRsp3.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    PnlRsp4.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblRsp4.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblRsp4Value.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    PnlSafetyFrequency.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                    LblSafetyFrequency.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)

                End If
            End If
        Catch ex As Exception
            ' Exceptions are logged and swallowed, so a failure part-way through, for example
            ' while reading a device parameter, can leave the section partly recoloured and partly
            ' enabled.
            log.ErrorFormat("Error in eventhandler PnlRespiration_EnabledChanged " + ex.ToString, ex.StackTrace)
        End Try
#End If
    End Sub
    ''' <summary>
    ''' Mirrors the Enabled state of the FLEX settings panel onto the colours of the inspiratory and
    ''' expiratory FLEX resistance fields. No device type or mode is checked, and no Enabled flag of
    ''' the inner panels is changed.
    ''' </summary>
    Private Sub PnlFLEXsettings_EnabledChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles PnlFLEXsettings.EnabledChanged
        Try
            If PnlFLEXsettings.Enabled Then
                PnlIFlexResistance.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                LblIFlexResistance.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                PnlEFlexResistance.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
                LblEFlexResistance.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_PANEL)
            Else
                ' When disabled, both resistance fields get the background colour and only their
                ' appearance changes.
                PnlIFlexResistance.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                LblIFlexResistance.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                PnlEFlexResistance.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
                LblEFlexResistance.BackColor = System.Drawing.ColorTranslator.FromOle(COLOR_BACKGROUND)
            End If

        Catch ex As Exception
            ' As in the respiration handler, an error is logged and not rethrown, so the two
            ' fields can end up with different colours.
            log.ErrorFormat("Error in eventhandler PnlFLEXsettings_EnabledChanged " + ex.ToString, ex.StackTrace)
        End Try
    End Sub

#End Region
End Class
