''' <summary>
''' Declares FrmSettingsNew with an empty body that defines no members.
''' </summary>
Public Class FrmSettingsNew

End Class
