' Five Carat classes, each subclassing a different VETH base; every constructor runs the base
' constructor, then DefStructPara, then DefStructPatient.
Imports AfitLibrary.PublicEnums

Public Class CaratAuto
    Inherits VETHAuto

    Public Sub New()
        MyBase.New()
        ' Runs only after MyBase.New has completed, because Visual Basic requires the base
        ' constructor call to come first.
        DefStructPara()
        DefStructPatient()
    End Sub
End Class

Public Class CaratFlex
    Inherits VETHFLEX

    Public Sub New()
        MyBase.New()
        DefStructPara()
        DefStructPatient()
    End Sub
End Class

Public Class CaratS20
    Inherits VETHS

    Public Sub New()
        MyBase.New()
        DefStructPara()
        DefStructPatient()
    End Sub
End Class

Public Class CaratST20
    Inherits VETHST20

    Public Sub New()
        MyBase.New()
        DefStructPara()
        DefStructPatient()
    End Sub
End Class

Public Class CaratST30
    Inherits VETHST30

    Public Sub New()
        MyBase.New()
        DefStructPara()
        DefStructPatient()
    End Sub
End Class
