''' <summary>
''' Constructor calls DefStructPara, then DefStructPatient, and overrides nothing from VETHST30.
''' </summary>
Public Class ICaratST30
    Inherits VETHST30

    Public Sub New()
        DefStructPara()
        DefStructPatient()
    End Sub

End Class
