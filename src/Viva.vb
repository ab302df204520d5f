''' <summary>
''' Configures a MonoLevel device variant. The constructor sets the display, bound and wait settings
''' and a two-by-one real-time data array. DefStructPara applies the base definitions first, then
''' lifts both pressure minimums to 40 and sets the defaults.
''' </summary>
Public Class Viva
    Inherits MonoLevel

    Public Sub New()
        ShowAll = True
        Bound = Deklarationen.EnumBounds.Bound95
        Device.RealTimeData = New Object(1, 0) {}
        WaitTime = 500
    End Sub

    Public Overrides Function DefStructPara() As Object
        MyBase.DefStructPara()
        Device.DevicePara(ParaNames.PressureInsp).Min = 40
        Device.DevicePara(ParaNames.PressureExsp).Min = 40
        Device.DevicePara(ParaNames.PressureInsp).Def = 60
        Device.DevicePara(ParaNames.PinCode).Def = "3210"
        Device.DevicePara(ParaNames.Language).Def = 1
        Device.DevicePara(ParaNames.Language).Saved = 1
        Device.DevicePara(ParaNames.Language).Value = 1
    End Function
End Class
