' Handles a change of the CboPress3 selection on the settings form. Depending on the current
' device's big type, it limits the selection against CboPress1 and CboPress2, and in one case
' CboRsp2. It then turns the box red when the chosen value differs from the saved device parameter
' and records the pending change through prDeviceHandle. Finally it redraws the preview canvas.
#Region " Imports "

Imports System.ComponentModel
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Runtime.InteropServices.Marshal
Imports System.Windows.Forms

Imports log4net

#End Region ' Imports

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

#Region " Fields "

#End Region ' Fields

#Region " Windows Form Designer generated code "

#End Region ' Windows Form Designer generated code

#Region " Eventhandlers "


    Public Sub CboPress3_SelectedIndexChanged(ByVal sender As System.Object, _
                        ByVal e As System.EventArgs) _
                        Handles CboPress3.SelectedIndexChanged
        Try

            ' Returns early until the form is initialized, so values set while the form is being
            ' filled are neither checked nor recorded.
            If Not Me.IsInitialized Then
                Return
            End If
            If devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then Exit Sub

            Dim cboSender As ComboBox
            cboSender = sender

            ' Copies the index across when a combo box other than CboPress3 but with the same name
            ' raises this event.
            If Not sender Is CboPress3 And cboSender.Name = CboPress3.Name Then
                CboPress3.SelectedIndex = cboSender.SelectedIndex
            End If

            Dim bigType As Integer
            bigType = GetDeviceBigType()
            If bigType = 0 Or bigType = 12 Then
                ' For these types only Mode 1 is handled, and the selection is treated as the
                ' MaxPress parameter.
                If prDeviceHandle.DevicePara(ParaNames.Mode).Value = 0 Then Exit Sub
                If prDeviceHandle.DevicePara(ParaNames.Mode).Value = 1 Then
                    ' Keeps CboPress3 from going below CboPress1, and otherwise from going below
                    ' CboPress2. Assigning SelectedIndex raises this handler again, which repeats
                    ' the checks on the new index.
                    If CboPress3.SelectedIndex < CboPress1.SelectedIndex Then
                        CboPress3.SelectedIndex = CboPress1.SelectedIndex
                    ElseIf CboPress3.SelectedIndex < CboPress2.SelectedIndex Then
                        CboPress3.SelectedIndex = CboPress2.SelectedIndex
                    End If
                    ' Converts the index to a parameter value as index*VStep+Min, e.g. Min 10,
                    ' VStep 5, index 3 gives 25. Red shows that this value differs from the Saved
                    ' one.
                    If CboPress3.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.MaxPress).VStep + prDeviceHandle.DevicePara(ParaNames.MaxPress).Min <> prDeviceHandle.DevicePara(ParaNames.MaxPress).Saved Then
                        CboPress3.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                    Else : CboPress3.ForeColor = Color.Black
                    End If
                    prDeviceHandle.SaveParaChanges(ParaNames.MaxPress, CboPress3.SelectedIndex)
                End If

            ElseIf bigType = 2 Then
                'Used for 0.63 pulse table Inspir/Slope Insp
                'names CboSlopeInsp /Maximum Effluent Pressure
                Dim I As Integer
                ' Derives a lower bound for SlopeInsp from the gap between the CboPress1 and
                ' CboPress2 indexes, passed through ILimit.
                I = ILimit(CboPress1.SelectedIndex - CboPress2.SelectedIndex)

                ' The bound is compared against index+Min without VStep, e.g. Min 2, bound 5,
                ' index 1: 3<5, so the index becomes 3.
                If CboPress3.SelectedIndex + prDeviceHandle.DevicePara(ParaNames.SlopeInsp).Min < I Then
                    CboPress3.SelectedIndex = I - prDeviceHandle.DevicePara(ParaNames.SlopeInsp).Min
                End If
                If CboPress3.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.SlopeInsp).VStep + prDeviceHandle.DevicePara(ParaNames.SlopeInsp).Min <> prDeviceHandle.DevicePara(ParaNames.SlopeInsp).Saved Then
                    CboPress3.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                Else : CboPress3.ForeColor = Color.Black
                End If
                prDeviceHandle.SaveParaChanges(ParaNames.SlopeInsp, CboPress3.SelectedIndex)
            ElseIf bigType = 6 Or bigType = 7 _
            Or bigType = 13 Or bigType = 14 Or bigType = 15 Then
                'Insrirationsleistung Effluentendruck Volumen
                'Menge Verschluss 
                If devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST20.ID Or _
                devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALS20.ID Or _
                 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST20.ID Or _
                 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST25.ID Or _
                 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2S20.ID Or _
                 devicelog.DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2ST25.ID Then
                    ' For these listed device IDs, the dependent limits are worked out by
                    ' Calcpoint2IslopeAndEslopeDependencys instead of the checks below.
                    Calcpoint2IslopeAndEslopeDependencys()
                Else

                    Dim i, k As Integer
                    'Limit RSP3
                    k = ILimit(CboPress1.SelectedIndex - CboPress2.SelectedIndex)
                    If CboPress3.SelectedIndex + prDeviceHandle.DevicePara(ParaNames.SlopeInsp).Min < k Then
                        CboPress3.SelectedIndex = k - prDeviceHandle.DevicePara(ParaNames.SlopeInsp).Min
                        ' Leaves early because setting SelectedIndex re-enters this handler, and
                        ' that second pass does the colouring and saving.
                        Exit Sub
                    End If

                    ' ILimitMax gives an upper bound, and a result of -1 skips every check that
                    ' uses it.
                    i = ILimitMax()
                    If Not devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
                        ' On devices with software version 2.13 or later, when the lower bound
                        ' exceeds the upper bound, CboRsp2 is moved to the index of the lower
                        ' bound in InspirationPerTime terms.
                        If devicelog.DeviceModel.getInstance.CurrentDevice.SoftwareVersion >= Convert.ToSingle(2.13) Then
                            If i <> -1 AndAlso k > i Then
                                CboRsp2.SelectedIndex = k - prDeviceHandle.DevicePara(ParaNames.InspirationPerTime).Min
                            End If
                        End If
                    End If

                    If i <> -1 Then
                        If CboPress3.SelectedIndex + prDeviceHandle.DevicePara(ParaNames.SlopeInsp).Min > i Then
                            CboPress3.SelectedIndex = i - prDeviceHandle.DevicePara(ParaNames.SlopeInsp).Min
                            Exit Sub
                        End If
                    End If
                End If

                ' Reached by the type 6, 7, 13, 14 and 15 devices from both paths above. It uses
                ' the same index-to-value comparison with the SlopeInsp step and minimum.
                If CboPress3.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.SlopeInsp).VStep + prDeviceHandle.DevicePara(ParaNames.SlopeInsp).Min <> prDeviceHandle.DevicePara(ParaNames.SlopeInsp).Saved Then
                    CboPress3.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                Else : CboPress3.ForeColor = Color.Black
                End If
                prDeviceHandle.SaveParaChanges(ParaNames.SlopeInsp, CboPress3.SelectedIndex)
            End If

            ' Invalidating the canvas makes it repaint with the updated parameters.
            PicDrawCanvas.Invalidate()


        Catch ex As Exception
            ' Exceptions are logged and not rethrown, so a failure leaves the form open with
            ' whatever state was already set.
            log.ErrorFormat("Error in Eventhandler CboPress3_SelectedIndexChanged" + ex.ToString, ex.StackTrace)

        End Try
    End Sub

#End Region ' Eventhandlers

End Class
