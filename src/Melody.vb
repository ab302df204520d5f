''' <summary>
''' Melody reuses the BiLevelST20 layout and only changes the defaults set below.
''' </summary>
Public Class Melody
    Inherits ObdeRa.BiLevelST20

#Region "Vorgaben"

    Public Sub New()
        'Ueberschreibe Vorgaben die durch die Grundklasse gesetzt werden
        Me.ShowAll = True
        Me.Bound = Deklarationen.EnumBounds.Bound95
        ' Two rows and one column of real-time values.
        Device.RealTimeData = New Object(1, 0) {}
        Deklarationen.WaitTime = 500
    End Sub

#Region "Enclosing Functions Area"

    Public Overrides Function DefStructPara() As Object
       ' The base layout must be built first, or the PinCode entry set below would not exist or
       ' would be overwritten.
       MyBase.DefStructPara()
       'definiert den Aufbau der Parameterstruktur für Melody
       Device.DevicePara(Deklarationen.ParaNames.PinCode).Def = "3210"
    End Function

#End Region

#Region "Private Zusatz Methoden"

#End Region

#End Region

End Class
