' Specializes VETHST30, with a constructor that calls DefStructPara and DefStructPatient after the
' base constructor.
Option Explicit On 
Imports AllesClasses
Public Class Trend2ST30
    Inherits VETHST30

    Public Sub New()
        MyBase.New()

        DefStructPara()
        DefStructPatient()

    End Sub

End Class
