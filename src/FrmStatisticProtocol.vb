' Declares the designer-managed fields of a Windows form made of panels that each hold a label:
' table rows for apnoe and pulse statistics, and a settings area showing IFLEX and EFLEX captions
' with their values. Besides the controls, it keeps a reference to a FrmMain instance and a string
' holding the pressure unit. Declaring the controls WithEvents lets Handles clauses in the class
' bind event handlers to them.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmStatisticProtocol
    Inherits System.Windows.Forms.Form

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    Friend WithEvents PnlTableFiller31 As System.Windows.Forms.Panel
    Friend WithEvents PnlTablePulse As System.Windows.Forms.Panel
    Friend WithEvents LblTablePulse As System.Windows.Forms.Label
    Friend WithEvents PnlTableRowFiller10 As System.Windows.Forms.Panel
    Friend WithEvents PnlActualSettingsRow4 As System.Windows.Forms.Panel
    Friend WithEvents PnlActualSettingsPart8 As System.Windows.Forms.Panel
    ''' <summary>
    ''' The EFLEX value and its caption sit in separate panels, each with its own label, and IFLEX
    ''' follows the same pairing.
    ''' </summary>
    Friend WithEvents PnlEFlexValue As System.Windows.Forms.Panel
    Friend WithEvents LblEFlexValue As System.Windows.Forms.Label
    Friend WithEvents PnlEFlex As System.Windows.Forms.Panel
    Friend WithEvents LblEFLEX As System.Windows.Forms.Label
    Friend WithEvents PnlActualSettingsPart7 As System.Windows.Forms.Panel
    Friend WithEvents PnlActualSettingsHoriFiller4 As System.Windows.Forms.Panel
    Friend WithEvents PnlIFlexValue As System.Windows.Forms.Panel
    Friend WithEvents LblIFlexValue As System.Windows.Forms.Label
    Friend WithEvents PnlIFLEX As System.Windows.Forms.Panel
    Friend WithEvents LblIFLEX As System.Windows.Forms.Label
    Friend WithEvents PnlActualSettingsFiller3 As System.Windows.Forms.Panel
    Friend WithEvents PnlTableRowApnoe As System.Windows.Forms.Panel
    ''' <summary>
    ''' The apnoe minimum and maximum cells each carry a top and a bottom label, while the apnoe
    ''' average cell declared below holds a single label.
    ''' </summary>
    Friend WithEvents PnlTableDataApnoeMax As System.Windows.Forms.Panel
    Friend WithEvents LblTableDataTopApnoeMaximum As System.Windows.Forms.Label
    Friend WithEvents LblTableDataBottomApnoeMaximum As System.Windows.Forms.Label
    Friend WithEvents PnlTableFiller36 As System.Windows.Forms.Panel
    Friend WithEvents PnlTableDataApnoeMin As System.Windows.Forms.Panel
    Friend WithEvents LblTableDataTopApnoeMinimum As System.Windows.Forms.Label
    Friend WithEvents LblTableDataBottomApnoeMinimum As System.Windows.Forms.Label
    Friend WithEvents PnlTableFiller35 As System.Windows.Forms.Panel
    Friend WithEvents PnlTableDataApnoeAverage As System.Windows.Forms.Panel
    Friend WithEvents LblTableDataApnoeAverage As System.Windows.Forms.Label
    Friend WithEvents PnlTableFiller34 As System.Windows.Forms.Panel
    Friend WithEvents PnlTableApnoe As System.Windows.Forms.Panel
    Friend WithEvents LblTableApnoe As System.Windows.Forms.Label
    Friend WithEvents PnlTableRowFillerApnoe As System.Windows.Forms.Panel

    ' Die Variablen
    Private m_FrmMain As FrmMain
    Private m_PressureUnit As String    ' hold always the actual pressure unit

End Class
