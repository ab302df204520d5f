' Handles selection changes on four combo boxes tied to the IFlex, EFlex, IFlexResistance and
' EFlexResistance device parameters. Each handler follows the same steps: it returns early until
' IsInitialized is set, copies a selection from another combo box with the matching name, and
' turns the selected index into a parameter value. It colours the text red when that value differs
' from the saved one, then passes the index to prDeviceHandle.SaveParaChanges. The two resistance
' handlers also invalidate PicDrawCanvas so it repaints after the change.
Option Explicit On

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

    Public Sub CboIFLEX_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles CboIFLEX.SelectedIndexChanged
        Dim tempCombobox As ComboBox

        Try
            ' Selection changes raised while the form is still being filled in are ignored, so
            ' nothing is coloured or sent to SaveParaChanges during setup.
            If Not IsInitialized Then Exit Sub
            tempCombobox = DirectCast(sender, ComboBox)
            ' When the event comes from a different ComboBox object with the same name, its index
            ' is copied onto CboIFLEX. If that changes the index, this handler is raised again
            ' with CboIFLEX as sender.
            If sender IsNot CboIFLEX And tempCombobox.Name = CboIFLEX.Name Then
                CboIFLEX.SelectedIndex = tempCombobox.SelectedIndex
            End If
            ' The index becomes a parameter value as index * VStep + Min. For example, Min 5,
            ' VStep 2 and index 3 give 11. The text stays black only if Saved is 11; otherwise it
            ' turns red to mark an unsaved change.
            If CboIFLEX.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.IFlex).VStep + _
                prDeviceHandle.DevicePara(ParaNames.IFlex).Min <> (prDeviceHandle.DevicePara(ParaNames.IFlex).Saved) Then
                CboIFLEX.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                CboIFLEX.ForeColor = Color.Black
            End If
            ' The raw list index, not the computed value, is passed on.
            prDeviceHandle.SaveParaChanges(ParaNames.IFlex, CboIFLEX.SelectedIndex)


        Catch ex As Exception
            ' Errors are only logged, and the event returns normally with whatever colour and
            ' selection had been reached.
            log.ErrorFormat("Error in Eventhandler CboIFLEX_SelectedIndexChanged" & _
                ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Public Sub CboEFLEX_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles CboEFLEX.SelectedIndexChanged
        Dim tempCombobox As ComboBox

        Try
            If Not IsInitialized Then Exit Sub
            tempCombobox = DirectCast(sender, ComboBox)
            If sender IsNot CboEFLEX And tempCombobox.Name = CboEFLEX.Name Then
                CboEFLEX.SelectedIndex = tempCombobox.SelectedIndex
            End If
            ' Same index-to-value check as the IFlex handler, made against the EFlex parameter's
            ' step, minimum and saved value.
            If CboEFLEX.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.EFlex).VStep + _
                prDeviceHandle.DevicePara(ParaNames.EFlex).Min <> (prDeviceHandle.DevicePara(ParaNames.EFlex).Saved) Then
                CboEFLEX.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                CboEFLEX.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.EFlex, CboEFLEX.SelectedIndex)


        Catch ex As Exception
            log.ErrorFormat("Error in Eventhandler CboEFLEX_SelectedIndexChanged" & _
                ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Public Sub CboIFlexResistance_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles CboIFlexResistance.SelectedIndexChanged
        Dim tempCombobox As ComboBox

        Try
            If Not IsInitialized Then Exit Sub
            tempCombobox = DirectCast(sender, ComboBox)
            If sender IsNot CboIFlexResistance And tempCombobox.Name = CboIFLEX.Name Then
                CboIFlexResistance.SelectedIndex = tempCombobox.SelectedIndex
            End If
            If CboIFlexResistance.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.IFlexResistance).VStep + _
                prDeviceHandle.DevicePara(ParaNames.IFlexResistance).Min <> (prDeviceHandle.DevicePara(ParaNames.IFlexResistance).Saved) Then
                CboIFlexResistance.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                CboIFlexResistance.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.IFlexResistance, CboIFlexResistance.SelectedIndex)
            ' Invalidate queues a repaint of the canvas once the new resistance index has been
            ' passed on.
            PicDrawCanvas.Invalidate()

        Catch ex As Exception
            log.ErrorFormat("Error in Eventhandler CboIFlexResistance_SelectedIndexChanged" & _
                ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Public Sub CboEFlexResistance_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) _
    Handles CboEFlexResistance.SelectedIndexChanged
        Dim tempCombobox As ComboBox

        Try
            If Not IsInitialized Then Exit Sub
            tempCombobox = DirectCast(sender, ComboBox)
            If sender IsNot CboEFlexResistance And tempCombobox.Name = CboEFLEX.Name Then
                CboEFlexResistance.SelectedIndex = tempCombobox.SelectedIndex
            End If
            If CboEFlexResistance.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.EFlexResistance).VStep + _
                prDeviceHandle.DevicePara(ParaNames.EFlexResistance).Min <> (prDeviceHandle.DevicePara(ParaNames.EFlexResistance).Saved) Then
                CboEFlexResistance.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                CboEFlexResistance.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.EFlexResistance, CboEFlexResistance.SelectedIndex)
            ' As with the IFlex resistance handler, the canvas repaint is requested only after
            ' SaveParaChanges has run.
            PicDrawCanvas.Invalidate()

        Catch ex As Exception
            log.ErrorFormat("Error in Eventhandler CboEFlexResistance_SelectedIndexChanged" & _
                ex.ToString, ex.StackTrace)
        End Try
    End Sub

End Class
