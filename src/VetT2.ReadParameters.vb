' Reads the device's parameter block over the port, stores it and writes it into the device
' parameters, then refreshes the patient, settings and times/counters views from those values. Any
' failed read yields False.
Option Strict Off
Option Explicit On


Imports ObdeRa.comport
Imports ObdeRa.devicecom
Imports FormatLibrary
Imports ObdeRa.comport.ReadData
Imports ObdeRa.comport.SendData
Imports ObdeRa.devicelog
Imports System.Windows.Forms
Imports System.Drawing
Imports log4net
Partial Public Class VetT2
    Inherits Device


#Region "Generic Parameter"

#Region "Read"

    ''' <summary>
    ''' reads all parameters from a medical device
    ''' </summary>
    ''' <returns>succeeded or not</returns>
    ''' <remarks></remarks>
    Public Overrides Function ReadParameters() As Boolean

        Try

            ReadParameters = False

            Dim ret As Integer = DeviceModel.getInstance.PortCommunication.ReadData(0, RCISubCommand.EMPTY_COMMAND)

            If ret = 0 Then

                ' Data shorter than RCIParameterSize counts as a failed read and gets the same
                ' 1090 message as a non-zero return code.
                If (DeviceModel.getInstance.PortCommunication.Data.Length >= DeviceModel.getInstance.CurrentDevice.RCIParameterSize) Then

                    '*** Parameter-Werte anzeigen ***

                    DeviceParameterData = DeviceModel.getInstance.PortCommunication.Data
                    WriteDeviceParameters(0, DeviceModel.getInstance.PortCommunication.Data)

                    ' A failed plausibility check only shows a warning; the views are still
                    ' refreshed and True is still returned.
                    If Not PlausibilityPara() Then
                        showErrorMessage(PRFrmMain.IniLng(4) & " 1060" & vbNewLine & PRFrmMain.IniLng(34) & vbNewLine & PRFrmMain.IniLng(35))
                    End If

                    prDeviceHandle.WriteValuesOfView(prFrmPatient)

                    prDeviceHandle.WriteValuesOfView(prFrmSettings)

                    prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)

                    ReadParameters = True

                Else

                    showErrorMessage(PRFrmMain.IniLng(4) & " 1090" & vbNewLine & PRFrmMain.IniLng(5))
                    ReadParameters = False

                End If

            ElseIf ret = 1111 Then

                ' Return code 1111 ends with False but, unlike other non-zero codes, shows no
                ' message.
                ReadParameters = False
                Exit Function
            Else

                showErrorMessage(PRFrmMain.IniLng(4) & "  1090" & vbNewLine & PRFrmMain.IniLng(5))
                ReadParameters = False

            End If

        Catch ex As Exception

            ' The exception is logged and swallowed, so the caller gets the False set at the
            ' start.
            log.ErrorFormat("error while reading parameters from device in Method : ReadParameters" & ex.ToString, ex.StackTrace)
        End Try

    End Function

#End Region

#End Region

End Class
