' Builds a VETHST30 whose constructor runs DefStructPara, then DefStructPatient, after base
' construction.
Option Explicit On
Option Strict On
Public Class VETST30
Inherits VETHST30
    Public Sub New()
        MyBase.New()
        Me.DefStructPara()
        Me.DefStructPatient()
    End Sub

End Class
