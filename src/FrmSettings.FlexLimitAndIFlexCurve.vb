' Works out pressure-dependent values for the settings form: how far a flex offset may move up or
' down from the chosen pressure without leaving the device's pressure range, and points on a
' quadratic IFlex curve y = a·x² + b·x. The curve coefficients are derived from the device's IFlex
' profile and resistance parameters, so CalcIFlexCurvePoint_Y and its inverse
' CalcIFlexCurvePoint_X always agree for the same device state. getIFlexCurvePointList samples the
' curve and maps it to pixel coordinates. All methods read the shared device handle in
' Deklarationen, and on an exception they report it and return a default result.
Imports ObdeRa.devicedef
Imports System.IO.Ports

Imports ObdeRa.modFehlerbehandlung.ErrorHandler
Imports log4net

Imports ObdeRa.modPrintout

Imports ObdeRa.mdlFormatLibrary.FormatLibrary
Imports ObdeRa.Tools
Imports ObdeRa.modDeclarations

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

#Region "Logging"
#End Region

    Public Function getMaxPossibleFLEXvalue(ByVal enum_SuspectedValue As FlexValues) As Single
        Dim retvalue As Single
        Dim SetPress As Single
        Dim FlexValue As Single
        Dim UpperMaxLimit As Integer
        Dim LowerMinLimit As Integer

        Try

            'div. Limits für die Flex-Bestimmung sowie eingestellten Therapiedruck für device auslesen
            If Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.CPAP.Value Then
                ' The selected combo index is scaled back to a pressure: (index · VStep + Min) /
                ' Convert; e.g. index 4, VStep 5, Min 40, Convert 10 gives 6. The limits are
                ' stored in Integer variables, so a fractional Max/Convert is rounded.
                SetPress = (CboPress1.SelectedIndex * Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.PressCPAP).VStep + Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.PressCPAP).Min) / Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.PressCPAP).Convert
                UpperMaxLimit = Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.PressCPAP).Max / Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.PressCPAP).Convert
                LowerMinLimit = Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.PressCPAP).Min / Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.PressCPAP).Convert

            Else
                ' Only CPAP and APAP set the pressure and limits; in any other mode all three stay
                ' 0, so both the Up and Down results come out as 0.
                If Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.Mode).Value = DeviceMode.APAP.Value Then
                    SetPress = (CboPress1.SelectedIndex * Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.StartPress).VStep + Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.StartPress).Min) / Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.StartPress).Convert
                    UpperMaxLimit = Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.StartPress).Max / Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.StartPress).Convert
                    LowerMinLimit = Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.StartPress).Min / Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.StartPress).Convert

                End If
            End If

            'Der FlexValue wird um 3 cmH20 nach unten oder oben verschoben, je nach dem ob gerade Flex errechnet wird oder der
            'nächstmögliche FlexValue (Up & Down)
            FlexValue = 3

            'suspectedValue is larger than maximalMax - FlexValue, this is only possible, if setpress is nearly maximalMax 
            If SetPress + FlexValue > UpperMaxLimit Then
                ' The upward offset is clipped to the room left below the maximum; e.g. limit 20
                ' and pressure 18.5 give 1.5 instead of 3.
                FlexValue = UpperMaxLimit - SetPress
            End If

            Dim FlexValueDown As Single = 3
            If SetPress - FlexValueDown < LowerMinLimit Then
                ' The downward offset is clipped the same way against the minimum; e.g. pressure 5
                ' and minimum 4 give 1.
                FlexValueDown = SetPress - LowerMinLimit
            End If

            ' An enum value other than Up or Down leaves the result at 0.
            Select Case enum_SuspectedValue
                Case FlexValues.Up
                    retvalue = FlexValue
                Case FlexValues.Down
                    retvalue = FlexValueDown
            End Select

        Catch ex As Exception
            log.ErrorFormat("Error during calculating MaxPossibleFLEXvalue " & ex.ToString, ex.StackTrace)
        End Try

        Return retvalue
    End Function

    Public Function CalcIFlexCurvePoint_Y(ByVal curXValue As Single) As Single
        Dim curYValue As Single = 0

        Dim percentageStart As Integer
        Dim IflexResistance As Integer
        Dim x2factor, x1factor As Single
        Try

            'Anteil der Kurven ermitteln
            percentageStart = Convert.ToInt32(Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.IFlexProfile).Value / Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.IFlexProfile).Convert)
            ' Convert.ToInt32 rounds half values to the nearest even integer.
            IflexResistance = Convert.ToInt32(Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.IFlexResistance).Value / Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.IFlexResistance).Convert)
            ' The profile value acts as the percentage of the resistance given to the quadratic
            ' term, and the rest goes to the linear term; profile 40 and resistance 5 give a = 2
            ' and b = 3, so x = 2 yields 2·4 + 3·2 = 14.
            x2factor = (percentageStart / 100) * IflexResistance
            x1factor = (1 - (percentageStart / 100)) * IflexResistance
            curYValue = x2factor * (curXValue ^ 2) + x1factor * curXValue

        Catch ex As Exception
            log.ErrorFormat("Error while calculation YCurveValue." & ex.ToString, ex.StackTrace)
        End Try

        Return curYValue
    End Function

    Public Function CalcIFlexCurvePoint_X(ByVal curYValue As Single) As Single
        Dim curXValue As Single = 0

        Dim percentageStart As Integer
        Dim IflexResistance As Integer
        Dim x2factor, x1factor As Single
        Try
            percentageStart = Convert.ToInt32(Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.IFlexProfile).Value / Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.IFlexProfile).Convert)
            IflexResistance = Convert.ToInt32(Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.IFlexResistance).Value / Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.IFlexResistance).Convert)

            x2factor = (percentageStart / 100) * IflexResistance
            x1factor = (1 - (percentageStart / 100)) * IflexResistance

            ' With a zero quadratic factor the curve is linear, so x = y / b. If b is also 0,
            ' Single division gives Infinity or NaN instead of throwing.
            If x2factor = 0 Then
                curXValue = curYValue / x1factor
            Else
                ' Takes the positive root of a·x² + b·x − y = 0 with the quadratic formula; for a
                ' = 2, b = 3 and y = 14, the root is (−3 + √121) / 4 = 2, which matches the
                ' forward calculation.
                curXValue = (-1 * x1factor + Math.Sqrt(x1factor ^ 2 - 4 * x2factor * -1 * curYValue)) / (2 * x2factor)
            End If
        Catch ex As Exception
            log.ErrorFormat("Error while calculating the XCurveValue." & ex.ToString, ex.StackTrace)
        End Try

        Return curXValue
    End Function

    Public Function getIFlexCurvePointList(ByVal Xfrom As Single, ByVal Xto As Single, ByVal stepvalue As Single) As List(Of PointF)
        Dim curXValue As Single
        Dim curYValue As Single
        Dim curPointX, curPointY As Single
        Dim centerPoint As Point
        Dim PointList As List(Of PointF) = New List(Of PointF)

        Try
            With Deklarationen.prFrmSettings
                ' The origin of the curve is the centre of the picture size kept on the shared
                ' settings form instance, and StepX and StepY give pixels per unit.
                centerPoint = New Point(CInt(.PicWidth / 2), CInt(.PicHeight / 2))

                For curXValue = Xfrom To Xto Step stepvalue
                    curYValue = CalcIFlexCurvePoint_Y(curXValue)
                    curPointX = centerPoint.X + (.StepX * curXValue)
                    ' Screen y grows downward, so positive curve values are subtracted to draw
                    ' them upward.
                    curPointY = centerPoint.Y - (.StepY * curYValue)

                    PointList.Add(New PointF(curPointX, curPointY))

                Next
                'Für den letzten Pressure noch einen Punkt hinzufügen, ggf. bei stepvalue landet man nicht automatisch auf den eigentlichen Wert
                curYValue = CalcIFlexCurvePoint_Y(Xto)
                ' When the step lands exactly on Xto, that point is added twice; e.g. 0 to 1 in
                ' steps of 0.3 samples 0, 0.3, 0.6 and 0.9 before this final point at 1.
                curPointX = centerPoint.X + (.StepX * Xto)
                curPointY = centerPoint.Y - (.StepY * curYValue)

                PointList.Add(New PointF(curPointX, curPointY))
            End With

        Catch ex As Exception
            ' On an error, a message box is shown and the points gathered so far are still
            ' returned.
            MsgBox("Error while calculating IFlex curve points" & ex.ToString)
        End Try

        Return PointList
    End Function


End Class
