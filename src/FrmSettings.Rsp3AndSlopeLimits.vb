' Reacts to the CboRsp3 selection and maps a pressure difference or the current timing settings to
' limit values, with the mapping chosen per device. The combo handler turns the selected index
' into a value as index times VStep plus Min, compares it with the saved value to mark the change,
' then hands the index to SaveParaChanges. ILimit and ELimit pick a device branch from the runtime
' type name of prDeviceHandle or from GetDeviceBigType. ILimitMax and ELimitMax derive bounds from
' the Frequency and Inspiration parameters. ELimit falls back to ELimitMax when the current device
' has software version 2.13 or higher and does not use the CI protocol.
#Region " Imports "

Imports System.ComponentModel
Imports Utils
Imports System.Resources
Imports valsavexTools.Utils
Imports valsavexTools
Imports ObdeRa.devicelog

#End Region

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

    Public Sub CboRsp3_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboRsp3.SelectedIndexChanged
        Try
            Dim tmp As ComboBox = CType(sender, ComboBox)
            ' When another ComboBox with the same Name raised the event, its index is copied into
            ' CboRsp3, and the handler then runs again with CboRsp3 as sender.
            If sender Is Me.CboRsp3 = False And tmp.Name = Me.CboRsp3.Name Then
                CboRsp3.SelectedIndex = tmp.SelectedIndex
            End If
            ' Example: index 3, VStep 2 and Min 10 give 16, so the text turns red unless Saved is
            ' 16.
            If CboRsp3.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.DelayTime).VStep + prDeviceHandle.DevicePara(ParaNames.DelayTime).Min <> prDeviceHandle.DevicePara(ParaNames.DelayTime).Saved Then
                Me.CboRsp3.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                Me.CboRsp3.ForeColor = Color.Black
            End If
            ' The raw index is stored, not the value computed above.
            prDeviceHandle.SaveParaChanges(ParaNames.DelayTime, Me.CboRsp3.SelectedIndex)
        Catch ex As Exception
            If Debugvar Then ErrorMessage("CboRsp3_SelectedIndexChanged, " & ex.ToString, "FrmSettins.vb")
        End Try
    End Sub

#Region "calculate pressure parameter depending on device"

    Public Function ILimit(ByVal PDiff As Integer) As Integer
        Try
            Dim handleType As System.Type = prDeviceHandle.GetType
            Dim bigType As Integer = GetDeviceBigType()
            If handleType.IsClass And (handleType.Name Like "BiLevelST25*" Or handleType.Name Like "BiLevelST33*") Then
                ' Scaling by 10 makes every input a multiple of 10, so the ranges leave no gaps.
                ' For example, 5 becomes 50 and gives level 1. Inputs below 0 or above 30 match no
                ' case, and the function then returns the Integer default 0.
                PDiff = PDiff * 10
                Select Case PDiff
                    Case 0 To 30
                        Return 0
                    Case 40 To 70
                        Return 1
                    Case 80 To 110
                        Return 2
                    Case 120 To 150
                        Return 3
                    Case 160 To 190
                        Return 4
                    Case 200 To 230
                        Return 5
                    Case 240 To 270
                        Return 6
                    Case 280 To 300
                        Return 7
                End Select
            ElseIf handleType.IsClass And (handleType.Name Like "PRISMA2*" Or handleType.Name Like "MELODY2*" Or bigType = 13 Or bigType = 15) Then
                ' Example: PDiff 10 gives 10/2*100/4+50 = 175, and 175 \ 100 gives level 1. For
                ' big type 15 the level is capped at 6.
                Dim Scaled As Long = CDbl(PDiff) / 2 * 100.0# / 4 + 50
                Dim Level As Integer = Scaled \ 100
                If bigType = 15 And Level > 6 Then Return 6
                Return Level
            ElseIf handleType.IsClass And bigType = 14 Then
                'Phillips Resp = 22 bis 30[cmH2O] (d.h. der Bereich A entspricht lediglich 8[cmH2O])
                'Resp:Bereich = (PDiff/2 * 100 / 2 + 50)/100          _ mathematisches auf-gerundetes _
                '                                                   Ergebnis
                Dim Scaled As Long = CDbl(PDiff) / 2 * 100.0# / 2 + 50
                ' Example: PDiff 10 gives 10/2*100/2+50 = 300, which is level 3.
                Return Scaled \ 100
            Else
                ' Multiples of 5 map inputs 0–6 to 0, 7–13 to 1, 14–19 to 2, 20–26 to 3 and 27–40
                ' to 4. Larger inputs fall through and return 0.
                PDiff = PDiff * 5
                Select Case PDiff
                    Case 0 To 30
                        Return 0
                    Case 35 To 65
                        Return 1
                    Case 70 To 95
                        Return 2
                    Case 100 To 130
                        Return 3
                    Case 135 To 200
                        Return 4
                End Select
            End If
        Catch ex As Exception
            If Debugvar Then
                ErrorMessage("ILimit, " & ex.ToString, "FrmSettings.vb")
            End If
        End Try
    End Function

    Public Function ILimitMax() As Integer
        Dim TmpILIMITMAX As Integer
        Try

            Dim Show_IPP As Boolean = True
            If devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.13) And devicelog.DeviceModel.getInstance.CurrentDevice.IsCIProtocoll = False Then
                Show_IPP = False
            End If

            ' The comparison parses as (ID = POINTS20.ID) = False, so for POINTS20 the result is
            ' -1.
            If devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINTS20.ID = False Then
                If Show_IPP Then
                    ' Example: Frequency 20 and InspirationPerCent 40 give 60000/20 = 3000, then
                    ' 3000*40 \ 100 = 1200, then 1200 \ 100 = 12.
                    TmpILIMITMAX = (60000 / prDeviceHandle.devicepara(ParaNames.Frequency).value * prDeviceHandle.devicepara(ParaNames.InspirationPerCent).value \ 100) \ 100
                Else
                    TmpILIMITMAX = prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).Value
                End If
            Else
                ILimitMax = -1
                Exit Function
            End If

        Catch ex As Exception
            If Debugvar Then
                ErrorMessage("ILimitMax, " & ex.ToString, "FrmSettings.vb")
            End If
        End Try
        Return TmpILIMITMAX
    End Function

    Public Function ELimitMax() As Integer
        Dim TmpELimitMax, Tmp_ELimitHZ_MAX, Tmp_ELimit_IPT As Integer
        Try

            ' Example: Value 200 with Convert 10 gives 20, and 600/20 = 30. With
            ' InspirationPerTime 12 the result is 18.
            Tmp_ELimitHZ_MAX = Math.Floor(600 / (prDeviceHandle.DevicePara(ParaNames.Frequency).Value / prDeviceHandle.DevicePara(ParaNames.Frequency).Convert))
            Tmp_ELimit_IPT = prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).Value
            TmpELimitMax = Tmp_ELimitHZ_MAX - Tmp_ELimit_IPT
        Catch ex As Exception
            ' On an exception, 0 is returned.
            log.ErrorFormat("error in method ELimitMax " & ex.ToString, ex.StackTrace)
        End Try
        Return TmpELimitMax
    End Function

    Public Function ELimitMin(ByVal PressureDifference As Integer) As Integer
        Try
            ' Uses the same level mapping as ILimit.
            Return ILimit(PressureDifference)
        Catch ex As Exception
            log.ErrorFormat("error in method ELimitMin " & ex.ToString, ex.StackTrace)
        End Try
    End Function

    Public Function ELimit(ByVal PDiff As Integer) As Integer
        Try
            Dim handleType As System.Type = prDeviceHandle.GetType
            Dim bigType As Integer = GetDeviceBigType()
            ' -1 stays the result when no device branch or range matches.
            ELimit = -1

            Dim Show_IPP As Boolean = True
            ' CurrentDevice is checked for Nothing here, unlike in ILimitMax. When it is missing,
            ' Show_IPP stays True.
            If Not devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
                If devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.13) And devicelog.DeviceModel.getInstance.CurrentDevice.IsCIProtocoll = False Then
                    Show_IPP = False
                End If
            End If

            If Show_IPP = False Then
                ELimit = ELimitMax()
            Else
                If handleType.IsClass And (handleType.Name Like "PRISMA2*" Or handleType.Name Like "MELODY2*" Or bigType = 13) Then
                    ' Each assignment to the Integer result rounds. Example: Frequency 20 and
                    ' InspirationPerCent 40 give 1200, then 3000-1200 = 1800, then 1800/100 = 18.
                    ELimit = 60000 / prDeviceHandle.devicepara(ParaNames.Frequency).value * prDeviceHandle.devicepara(ParaNames.InspirationPerCent).value / 100
                    ELimit = 60000 / prDeviceHandle.devicepara(ParaNames.Frequency).value - ELimit
                    ELimit = ELimit / 100
                ElseIf handleType.IsClass And (handleType.Name Like "BiLevelST20*" Or handleType.Name Like "BiLevelST25*" Or handleType.Name Like "BiLevelST33*" Or handleType.Name Like "Melody*") Then
                    ' Example: PDiff 5 becomes 50 and gives 1. Values outside 0–300 leave -1.
                    PDiff = PDiff * 10
                    Select Case PDiff
                        Case 0 To 90
                            ELimit = 1
                        Case 100 To 190
                            ELimit = 2
                        Case 200 To 300
                            ELimit = 3
                    End Select
                Else
                    If bigType = 14 Then
                        ' Example: PDiff 16 gives 8*100/8+25 = 125, and 125 \ 100 gives 1. Any
                        ' other big type in this branch leaves -1.
                        ELimit = CLng(CDbl(PDiff) / 2 * 100.0# / 8 + 25) \ 100
                    End If
                End If
            End If
            Return ELimit
        Catch ex As Exception
            If Debugvar Then
                ErrorMessage("ELimit, " & ex.ToString, "FrmSettings.vb")
            End If
        End Try
    End Function 'Bereich anzeigen nach Druckdifferenz

#End Region

End Class
