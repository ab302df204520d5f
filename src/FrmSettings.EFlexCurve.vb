' Models the curve y = ra·x² + rz·x, where the profile percentage splits the resistance parameter
' into a squared part ra and a linear part rz. CalcEFlexCurvePoint_Y evaluates the curve and
' CalcEFlexCurvePoint_X inverts it. Both reread the two device parameters on every call and return
' 0 after logging any exception. getEFlexCurvePointList samples the curve and maps each value to
' picture coordinates around the centre of prFrmSettings.
Option Explicit On

Imports System.IO.Ports
Imports System.ComponentModel

Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

#Region "Declaration"

#Region "Common"
    'For the curve

#End Region

#End Region

#Region "Calculations for the IFlexProfile Curve"

    Public Function CalcEFlexCurvePoint_Y(ByVal curXValue As Single) As Single
        Dim tmp_Y As Single = 0

        Dim _EFlexProfile, _EFlexResistance As Integer
        Dim ra, rz As Single
        Try
            ' Value divided by Convert is rounded into an Integer, so fractional profile or
            ' resistance values are lost.
            _EFlexProfile = prDeviceHandle.DevicePara(ParaNames.EFlexProfile).Value / prDeviceHandle.DevicePara(ParaNames.EFlexProfile).Convert
            _EFlexResistance = prDeviceHandle.DevicePara(ParaNames.EFlexResistance).Value / prDeviceHandle.DevicePara(ParaNames.EFlexResistance).Convert
            ' For example, profile 50 and resistance 10 give ra = 5 and rz = 5, so x = 2 yields
            ' 5·4 + 5·2 = 30.
            ra = _EFlexProfile / 100 * _EFlexResistance
            rz = (1 - _EFlexProfile / 100) * _EFlexResistance
            tmp_Y = ra * curXValue ^ 2 + rz * curXValue
        Catch ex As Exception
            log.ErrorFormat("Error in calculation YCurveValue in method CalcEFlexCurvePoint_Y." & ex.ToString, ex.StackTrace)
        End Try
        Return tmp_Y
    End Function

    Public Function CalcEFlexCurvePoint_X(ByVal curYValue As Single) As Single
        Dim tmp_X As Single = 0

        Dim _EFlexProfile, _EFlexResistance As Integer
        Dim ra, rz As Single
        Try
            _EFlexProfile = prDeviceHandle.DevicePara(ParaNames.EFlexProfile).Value / prDeviceHandle.DevicePara(ParaNames.EFlexProfile).Convert
            _EFlexResistance = prDeviceHandle.DevicePara(ParaNames.EFlexResistance).Value / prDeviceHandle.DevicePara(ParaNames.EFlexResistance).Convert
            ra = _EFlexProfile / 100 * _EFlexResistance
            rz = (1 - _EFlexProfile / 100) * _EFlexResistance
            ' With ra = 0 the curve is linear. If rz is also 0, the Single division gives NaN or
            ' Infinity instead of throwing.
            If ra = 0 Then
                tmp_X = curYValue / rz
            Else
                ' This is the positive root of ra·x² + rz·x − y = 0. With ra = 5, rz = 5 and y =
                ' 30, it gives (−5 + √625)/10 = 2.
                tmp_X = (-1 * rz + Math.Sqrt(rz ^ 2 - 4 * ra * -1 * curYValue)) / (2 * ra)
            End If
        Catch ex As Exception
            log.ErrorFormat("Error while calculating the XCurveValue in method CalcEFlexCurvePoint_X." & ex.ToString, ex.StackTrace)
        End Try
        Return tmp_X
    End Function

    Public Function getEFlexCurvePointList(ByVal Xfrom As Single, ByVal Xto As Single, ByVal stepvalue As Single) As System.Collections.Generic.List(Of PointF)
        Dim pointList As New System.Collections.Generic.List(Of PointF)
        Dim curYValue As Single
        Dim xpos, ypos As Single
        Dim zeroPoint As Point
        Try
            With prFrmSettings
                zeroPoint = New Point(CInt(.PicWidth / 2), CInt(.PicHeight / 2))
                ' Accumulating a Single step may stop short of Xto.
                For curX As Single = Xfrom To Xto Step stepvalue
                    curYValue = CalcEFlexCurvePoint_Y(curX)
                    ' Larger x moves left of centre and larger y moves down, scaled by StepX and
                    ' StepY.
                    xpos = zeroPoint.X - .StepX * curX
                    ypos = zeroPoint.Y + .StepY * curYValue
                    pointList.Add(New PointF(xpos, ypos))
                Next
                ' Xto is always appended, so the curve reaches its end point, though that point is
                ' duplicated when the loop already hit it.
                curYValue = CalcEFlexCurvePoint_Y(Xto)
                xpos = zeroPoint.X - .StepX * Xto
                ypos = zeroPoint.Y + .StepY * curYValue
                pointList.Add(New PointF(xpos, ypos))
            End With
        Catch ex As Exception
            MsgBox("Error while calculating IFlex curve points" & ex.ToString)
        End Try
        Return pointList
    End Function

#End Region

End Class
