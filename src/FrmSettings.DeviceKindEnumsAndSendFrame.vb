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
        ' Up and Down are only Select Case keys of getMaxPossibleFLEXvalue, appended after the
        ' two existing members.
        Up
        Down

    End Enum

    ''' <summary>
    ''' Device kinds compared with GetDeviceBigType in the pressure handlers (FrmSettings.Press1Changed.vb);
    ''' the numbers are those GetDeviceBigType gives (Deklarationen.vb), matched by what each
    ''' branch of the handler sets: Iridium/iVent201ST the auto CPAP devices (0 AutoTREND, 12 the
    ''' Point2/VET auto and flex models: start pressure in APAP mode), PremiumPC the BiLevel (2:
    ''' inspiration pressure and slopes), Concerto/span/LODEM the CPAP and Flex devices (3
    ''' FlexTREND, 4 TRENDevent, 5 PointCPAP: PressCPAP or PressFlex), the ATMO group the S/ST
    ''' devices (13 S/ST20, 14 PointS20, 15 ST30 = Fund30 with its ST30 slope rule) and the other
    ''' bilevel families (6, 7, 11), VarioSoft the MonoLevel family (1: PressureInsp alone).
    ''' </summary>
    Enum devType
        Iridium = 0
        iVent201ST = 12
        PremiumPC = 2
        VarioSoft = 1
        Concerto = 4
        span = 3
        LODEM = 5
        ATMOSTDSV1 = 6
        ATMOST20 = 13
        ATMOIVORYS20 = 14
        Fund25 = 7
        Beta = 11
        Fund30 = 15
    End Enum

    ''' <summary>
    ''' Device kinds compared with GetDeviceBigType in FrmSettings.HeatingCombos.vb and FrmSettings.Rsp1Changed.vb.
    ''' No source gives their numbers; they are matched by what the brightness handler
    ''' (CboHeating_SelectedIndexChanged) saves: LCD for the first six, the kinds whose parameter
    ''' tables hold it (0 AutoTREND, 12 to 15 the VET, Point2 and S/ST devices, 5 PointCPAP), and
    ''' HeatingDisplay for the others (1 MonoLevel, 2 BiLevel, the tables that hold it). VCO, SVOM
    ''' and PCO keep 6 to 8.
    ''' </summary>
    Enum DeviceBigType
        ColorAnalyzer
        UnitComOnBox = 12
        Refractometer
        SEditor
        Polarimeter
        PlusPoStar = 5
        VCO
        SVOM
        PCO
    End Enum

    ''' <summary>
    ''' Product kinds compared with GetDeviceBigType in FrmSettings.Press4Changed.vb. No source gives their
    ''' numbers, so the members are appended in order of use.
    ''' </summary>
    Enum ePRODTYP
        eDEVICE_ABGS_ATMO_EPAP
        eDEVICE_ABGS
        eDEVICE_SELECTA_NIGHT
        eDEVICE_ESPRIT
        eDEVICE_ABGS_MIT_FLEX
        eDEVICE_WAT
    End Enum


    Private Sub changeSendButtonFrame()
        Try

            ' Without a current device nothing can be checked, so the frame stays as it was.
            If DeviceModel.getInstance.CurrentDevice Is Nothing Then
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

Namespace devicedef

    ''' <summary>
    ''' Device kinds compared with GetDeviceBigType in FrmSettings.Press2Changed.vb. No source gives their
    ''' numbers, so the members are appended in order of use.
    ''' </summary>
    Public Enum EnDeviceBigType
        ATMOCOR_Z2C
        ATMOCOR_S2C_COMP
        ATMOCOR_S21_COMP
        ATMODUSTY
        ATMOSTAR_S
        ATMOCOR_M
        ATMOSTAR_SL
        ATMOSTAR_Z1Z2
        ATMOLOG_AL
    End Enum

End Namespace
