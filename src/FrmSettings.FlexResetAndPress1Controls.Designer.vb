Partial Class FrmSettings
    Inherits System.Windows.Forms.Form

    Friend WithEvents LblEFlexResistance As System.Windows.Forms.Label
    Friend WithEvents CboEFlexResistance As System.Windows.Forms.ComboBox
    Friend WithEvents PnlFlexReset As System.Windows.Forms.Panel
    Friend WithEvents BtnFlexReset As System.Windows.Forms.Button
    Friend WithEvents LblFlexReset As System.Windows.Forms.Label
    Public WithEvents CboPress1 As System.Windows.Forms.ComboBox
End Class
