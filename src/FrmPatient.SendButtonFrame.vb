' Frames the accept button in red while device parameters hold unsaved changes, and restores its
' standard style otherwise. A changed parameter sets the frame directly. An unchanged one triggers
' a rescan of the device handle's patient parameters for the current device, which also runs
' whenever the form becomes visible. Exceptions are logged and not rethrown.
Imports TRENDAPI

Imports log4net
Imports Gui_Tools.Utils.ComboBoxList
Imports Gui_Tools.Utils
Imports FormatLibrary
Imports ObdeRa.devicedef

Partial Public Class FrmPatient
    Inherits System.Windows.Forms.Form

    Friend WithEvents BtnAccept As System.Windows.Forms.Button

    Private Sub FrmPatient_SizeChanged(ByVal sender As Object, ByVal e As EventArgs)
        'neu aufbauen des DrawCtrls
        If Not Deklarationen.prDeviceHandle Is Nothing And Not Deklarationen.prFrmPatient Is Nothing Then
            ' Both the device handle and the patient form must exist before the layout is rebuilt,
            ' so resizes before either is set are ignored.
            Deklarationen.prDeviceHandle.DesignView(Deklarationen.prFrmPatient)
        End If
    End Sub

    'Change the BtnSend Button-color if any param is changed 
    Public Sub changeSendButtonFrame(ByVal curParameter As Device.Parameter)
        Try
            If curParameter.Changed = 1 Then
                SetButtonToRedFrame()
            Else
                ' An unchanged parameter does not clear the frame by itself, because another
                ' parameter may still be changed, so the full scan decides.
                changeSendButtonFrame()
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in method :  changeSendButtonFrame(:Device.Parameter)" & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    'Change the BtnSend Button-color if any param is changed
    Private Sub changeSendButtonFrame()
        Try
            If devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then
                Exit Sub
            End If


            'Gerätespezifische Prüfungen
            Select Case devicelog.DeviceModel.getInstance().CurrentDevice.ID
                ' For these devices the case is empty, so the button keeps whatever style it
                ' already has.
                Case AcceptedDevices.AUTOTREND.ID, AcceptedDevices.TREND_EVENT.ID, AcceptedDevices.FLEXTREND.ID,
                     AcceptedDevices.POINT.ID, AcceptedDevices.POINTS20.ID,
                     AcceptedDevices.VIVA2.ID, AcceptedDevices.PRISMA2.ID, AcceptedDevices.MELODY2.ID,
                     AcceptedDevices.BILEVELST20.ID, AcceptedDevices.BILEVELST25.ID, AcceptedDevices.BILEVELST33.ID, AcceptedDevices.MONOLEVEL.ID,
                     AcceptedDevices.BILEVEL.ID, AcceptedDevices.MELODY.ID, AcceptedDevices.PRISMA.ID, AcceptedDevices.VIVA.ID, AcceptedDevices.TRENDLIFE.ID, AcceptedDevices.CALYPSO.ID

                Case Else
                    Dim isChanged As Boolean = False
                    'Version ab 1.5.02 verwenden
                    If Not devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing AndAlso devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= Convert.ToSingle(1.502) Then
                        For i As Integer = 0 To UBound(Deklarationen.prDeviceHandle.PatientPara)
                            ' The first parameter with Changed = 1 is enough, and the loop stops
                            ' there.
                            If Deklarationen.prDeviceHandle.PatientPara(i).Changed = 1 Then
                                isChanged = True
                                Exit For
                            End If
                        Next
                    End If
                    If isChanged Then
                        SetButtonToRedFrame()
                    Else
                        ' Standard style hides the red border without clearing its color or size.
                        Me.BtnAccept.FlatStyle = Windows.Forms.FlatStyle.Standard
                    End If

            End Select

        Catch ex As Exception
            log.ErrorFormat("Error in method :  changeSendButtonFrame" & ex.ToString, ex.StackTrace)
        End Try

    End Sub

    Private Sub SetButtonToRedFrame()
        ' FlatAppearance settings only take effect while FlatStyle is Flat.
        Me.BtnAccept.FlatStyle = Windows.Forms.FlatStyle.Flat
        Me.BtnAccept.FlatAppearance.BorderColor = System.Drawing.Color.Red
        Me.BtnAccept.FlatAppearance.BorderSize = 2
    End Sub

    Private Sub FrmPatient_VisibleChanged(ByVal sender As Object, ByVal e As EventArgs)
        ' Hiding the form leaves the button as it is.
        If Me.Visible Then
            changeSendButtonFrame()
        End If
    End Sub


End Class
