' Keeps the minimum and maximum inspiration-time combo boxes consistent with each other and with
' the device parameters. Each combo index stands for the value index * VStep + Min. A box's text
' turns red while that value differs from the parameter's Saved value. Each handler moves its own
' box so it stays below or above the other parameter's current Value, then stores the final index
' through SaveParaChanges. Setting SelectedIndex inside a handler raises SelectedIndexChanged
' again, so the handler reruns on the corrected index.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Microsoft.VisualBasic.FileIO
Imports log4net
Partial Public Class FrmSettings
	Inherits System.Windows.Forms.Form
    Public Sub CboMinInspTime_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboMinInspTime.SelectedIndexChanged
        Dim lTIndex As Integer
        Dim lNewIndex As Integer
        Try

            Dim lCBOBOX As System.Windows.Forms.ComboBox

            lCBOBOX = CType(sender, System.Windows.Forms.ComboBox)


            
                ' A different combo box whose Tag names this parameter has its selection copied
                ' here.
                If Not sender Is CboMinInspTime _
                    And (prDeviceHandle.DevicePara(ParaNames.MinimumInspirationTime).Name = Convert.ToString(lCBOBOX.Tag)) Then
                    CboMinInspTime.SelectedIndex = lCBOBOX.SelectedIndex
                End If


                ' Example: VStep 2, Min 4 and index 3 give 10; if Saved is not 10, the entry shows
                ' red as unsaved.
                If CboMinInspTime.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.MinimumInspirationTime).VStep _
                + prDeviceHandle.DevicePara(ParaNames.MinimumInspirationTime).Min <> prDeviceHandle.DevicePara(ParaNames.MinimumInspirationTime).Saved Then
                    CboMinInspTime.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                Else
                    CboMinInspTime.ForeColor = System.Drawing.Color.Black
                End If

                lTIndex = CboMinInspTime.SelectedIndex _
                * prDeviceHandle.DevicePara(ParaNames.MinimumInspirationTime).VStep _
                + prDeviceHandle.DevicePara(ParaNames.MinimumInspirationTime).Min

                ' The minimum must stay below the maximum's Value. The new index is one below the
                ' position of that Value, computed with the maximum parameter's Min and VStep, and
                ' is clamped to 0. Example: Value 20, Min 4, VStep 2 gives (20 - 4) / 2 - 1 = 7.
                If lTIndex >= prDeviceHandle.DevicePara(ParaNames.MaximumInspirationTime).Value Then
                    lNewIndex = (prDeviceHandle.DevicePara(ParaNames.MaximumInspirationTime).Value - prDeviceHandle.DevicePara(ParaNames.MaximumInspirationTime).Min) / prDeviceHandle.DevicePara(ParaNames.MaximumInspirationTime).VStep - 1
                    If lNewIndex < 0 Then
                        CboMinInspTime.SelectedIndex = 0
                    Else
                        CboMinInspTime.SelectedIndex = lNewIndex
                    End If
                End If

                ' Saves the index rather than the derived value, after any correction.
                prDeviceHandle.SaveParaChanges(ParaNames.MinimumInspirationTime, CboMinInspTime.SelectedIndex)

        Catch lException As System.Exception
            ' Failures, including an InvalidCastException from a sender that is not a ComboBox,
            ' are logged and not rethrown.
            log.ErrorFormat("error in Eventhandler :  CboMinInspTime_SelectedIndexChanged" + lException.ToString, lException.StackTrace)
        End Try

    End Sub
    Public Sub CboMaxInspTime_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboMaxInspTime.SelectedIndexChanged
        Dim lTIndex As Integer
        Try

            Dim lCBOBOX As System.Windows.Forms.ComboBox

            lCBOBOX = CType(sender, System.Windows.Forms.ComboBox)

         
            If Not sender Is CboMaxInspTime _
                    And (prDeviceHandle.DevicePara(ParaNames.MaximumInspirationTime).Name = Convert.ToString(lCBOBOX.Tag)) Then
                CboMaxInspTime.SelectedIndex = lCBOBOX.SelectedIndex
            End If

            
            If CboMaxInspTime.SelectedIndex _
                * prDeviceHandle.DevicePara(ParaNames.MaximumInspirationTime).VStep _
                + prDeviceHandle.DevicePara(ParaNames.MaximumInspirationTime).Min _
                <> prDeviceHandle.DevicePara(ParaNames.MaximumInspirationTime).Saved Then
                CboMaxInspTime.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                CboMaxInspTime.ForeColor = System.Drawing.Color.Black
            End If

            lTIndex = CboMaxInspTime.SelectedIndex _
            * prDeviceHandle.DevicePara(ParaNames.MaximumInspirationTime).VStep _
            + prDeviceHandle.DevicePara(ParaNames.MaximumInspirationTime).Min

            ' When the maximum's value is 0 and the minimum box is at index 0, the upward push is
            ' skipped.
            If Not (lTIndex = 0 And CboMinInspTime.SelectedIndex = 0) Then
                If lTIndex <= prDeviceHandle.DevicePara(ParaNames.MinimumInspirationTime).Value Then
                    ' Moves to one step above the minimum's position, using the minimum
                    ' parameter's Min and VStep. Example: Value 10, Min 4, VStep 2 gives (10 - 4)
                    ' / 2 + 1 = 4.
                    CboMaxInspTime.SelectedIndex = ((prDeviceHandle.DevicePara(ParaNames.MinimumInspirationTime).Value - prDeviceHandle.DevicePara(ParaNames.MinimumInspirationTime).Min) / prDeviceHandle.DevicePara(ParaNames.MinimumInspirationTime).VStep) + 1
                End If
            End If


            prDeviceHandle.SaveParaChanges(ParaNames.MaximumInspirationTime, CboMaxInspTime.SelectedIndex)

        Catch lException As System.Exception
            log.ErrorFormat("error in Eventhandler :  CboMaxInspTime_SelectedIndexChanged" + lException.ToString, lException.StackTrace)
        End Try

    End Sub
End Class
