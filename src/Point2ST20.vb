' Adapts the inherited VETHST20 parameter table to one device. The constructor rebuilds the
' parameter and patient fields, and the DefStructPara override runs the base setup before
' overwriting selected fields. When the selected device matches either ST25 ID, pressure limits
' are raised. DesignView ignores its form argument and uses the shared counters layout.
Imports ObdeRa.devicedef.AcceptedDevices

Public Class Point2ST20
    Inherits VETHST20

#Region "constructor"
    Public Sub New()
        MyBase.New()
        '*** device specifier
        DefStructPara()
        '*** initialize patient data fields
        DefStructPatient()
    End Sub
#End Region

#Region "properties"

#End Region

#Region "methods"
    Public Overrides Function DefStructPara()

        ' The base values must be set first, because the assignments below overwrite only the
        ' fields they name.
        MyBase.DefStructPara()

        ' Def, Saved and Value all start at 200, inside the 100 to 300 range.
        Device.DevicePara(ParaNames.SlopeInsp).Min = 100
        Device.DevicePara(ParaNames.SlopeInsp).Max = 300
        Device.DevicePara(ParaNames.SlopeInsp).Convert = 100
        Device.DevicePara(ParaNames.SlopeInsp).Def = 200
        Device.DevicePara(ParaNames.SlopeInsp).Unit = ""
        Device.DevicePara(ParaNames.SlopeInsp).Saved = 200
        Device.DevicePara(ParaNames.SlopeInsp).Value = 200

        Device.DevicePara(ParaNames.SlopeExsp).Min = 100
        Device.DevicePara(ParaNames.SlopeExsp).Max = 300
        Device.DevicePara(ParaNames.SlopeExsp).Convert = 100
        Device.DevicePara(ParaNames.SlopeExsp).Def = 200
        Device.DevicePara(ParaNames.SlopeExsp).Unit = ""
        Device.DevicePara(ParaNames.SlopeExsp).Saved = 200
        Device.DevicePara(ParaNames.SlopeExsp).Value = 200

        ' Only the default, stored and current values and VStep change here; Min, Max and Convert
        ' keep their base values.
        Device.DevicePara(ParaNames.InspirationPerCent).Def = 35
        Device.DevicePara(ParaNames.InspirationPerCent).Saved = 35
        Device.DevicePara(ParaNames.InspirationPerCent).Value = 35


        Device.DevicePara(ParaNames.InspirationPerCent).VStep = 5

        Device.DevicePara(ParaNames.AutoActive).Def = 0
        Device.DevicePara(ParaNames.AutoActive).Saved = 0
        Device.DevicePara(ParaNames.AutoActive).Value = 0

        ' The device model is read when this method runs, so the raised limits apply only if an
        ' ST25 is already selected. A match on either ID sets all eleven pressure maxima to 2500.
        If (devicelog.DeviceModel.getInstance().CurrentDevice.ID = POINT2ST25.ID) Or (devicelog.DeviceModel.getInstance().CurrentDevice.ID = ATMOVITALST25.ID) Then
            Device.DevicePara(ParaNames.PressureInsp).Max = 2500
            Device.DevicePara(ParaNames.PressureExsp).Max = 2500
            Device.DevicePara(ParaNames.SoftPressBIPAP).Max = 2500
            Device.DevicePara(ParaNames.SoftPressCPAP).Max = 2500
            Device.DevicePara(ParaNames.PressCPAP).Max = 2500
            Device.DevicePara(ParaNames.StartPress).Max = 2500
            Device.DevicePara(ParaNames.MinPress).Max = 2500
            Device.DevicePara(ParaNames.MaxPress).Max = 2500
            Device.DevicePara(ParaNames.PressFlex).Max = 2500
            Device.DevicePara(ParaNames.SoftPressAPAP).Max = 2500
            Device.DevicePara(ParaNames.SoftPressFlex).Max = 2500


        End If


    End Function


    ''' <summary>
    ''' Frm is not read; the layout comes from the shared counters routine.
    ''' </summary>
    Public Overrides Function DesignView(ByVal Frm As FrmTimesCounters)
        designCountersFormOfPritelix()


    End Function
#End Region

End Class
