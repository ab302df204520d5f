Imports ObdeRa.CustomControls
Imports ObdeRa.devicedef
Imports System.Drawing.Printing
Imports ObdeRa.Tools
Imports ObdeRa.Connection
Imports ObdeRa.Language
Imports ObdeRa.devicelog
Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form


    Enum FlexValues

        MaxIFLEXvalue
        MaxEFLEXvalue


    End Enum


    Private Sub changeSendButtonFrame()
        Try

            ' Without a current device nothing can be checked, so the frame stays as it was.
            Dim e As Boolean = DeviceModel.getInstance.CurrentDevice Is Nothing
            If e Then
                Exit Sub
            End If


            Select Case DeviceModel.getInstance.CurrentDevice.ID

                ' These models do nothing here, so their button keeps whatever frame it already
                ' has.
                Case AcceptedDevices.AUTOTREND.ID, AcceptedDevices.TREND_EVENT.ID, AcceptedDevices.FLEXTREND.ID, _
                AcceptedDevices.POINT.ID, AcceptedDevices.POINTS20.ID, _
                AcceptedDevices.VIVA2.ID, AcceptedDevices.PRISMA2.ID, AcceptedDevices.MELODY2.ID, AcceptedDevices.BILEVELST20.ID, AcceptedDevices.BILEVELST25.ID, AcceptedDevices.BILEVELST33.ID, AcceptedDevices.MONOLEVEL.ID, _
                AcceptedDevices.BILEVEL.ID, AcceptedDevices.MELODY.ID, AcceptedDevices.PRISMA.ID, AcceptedDevices.VIVA.ID, AcceptedDevices.TRENDLIFE.ID, AcceptedDevices.CALYPSO.ID

                Case Else
                    Dim found As Boolean = False
                    ' An empty DevicePara skips the loop and resets the frame. Nothing throws into
                    ' the catch.
                    For i = 0 To UBound(prDeviceHandle.DevicePara)
                        If (prDeviceHandle.DevicePara(i).Changed = 1 And prDeviceHandle.DevicePara(i).Form = 0) Then
                            found = True
                            Exit For
                        End If
                    Next
                    If found Then
                        SetButtonToRedFrame()
                    Else
                        BtnSend.FlatStyle = FlatStyle.Standard
                    End If

            End Select

        Catch ex As Exception
            ' Errors are only logged and the button keeps its previous frame.
            log.ErrorFormat("Error in method :  changeSendButtonFrame" & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    Private Sub SetButtonToRedFrame()
        ' Border colour and size show only while FlatStyle is Flat, so switching back to Standard
        ' hides them.
        BtnSend.FlatStyle = FlatStyle.Flat
        BtnSend.FlatAppearance.BorderColor = Color.Red
        BtnSend.FlatAppearance.BorderSize = 2
    End Sub


End Class
