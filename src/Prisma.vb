' Configures a BiLevel variant. The constructor sets flags, a two-by-one real-time array and a 500
' wait time. DefStructPara runs the base defaults first, then overrides both pressure minimums and
' the PIN default.
Option Explicit On
Option Strict On
Public Class Prisma
    Inherits BiLevel
    Public Sub New()
        ShowAll = True
        Bound = Deklarationen.EnumBounds.Bound95
        Device.RealTimeData = New Object(1, 0) {}
        Deklarationen.WaitTime = 500
    End Sub
    Public Overrides Function DefStructPara() As Object
        MyBase.DefStructPara()
        Device.DevicePara(Deklarationen.ParaNames.PressureInsp).Min = 40
        Device.DevicePara(Deklarationen.ParaNames.PressureExsp).Min = 40
        Device.DevicePara(Deklarationen.ParaNames.PinCode).Def = "3210"
    End Function
   
End Class
