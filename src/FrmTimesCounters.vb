' Defines the borderless, full-size child window that shows the counter, standby, blower, therapy
' and filter values and offers buttons to send, reset and delete them. The constructor runs
' InitializeComponent, attaches the form to PRFrmMain and adds two MyDateTimePicker instances to
' PnlDate, one built with False and one with True. Instance fields hold flags and a seconds total
' that event handlers elsewhere in the class can share. IsInitialized starts False on every new
' instance. Dispose releases the designer component container before handing off to the base form.
Imports System.Windows.Forms.DateTimePicker

Partial Public Class FrmTimesCounters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared across all instances, and named after the declaring type found through reflection, so
    ''' log output is tagged with FrmTimesCounters without a hard-coded type name.
    ''' </summary>
    Protected Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)


    Dim IsFocusAlarm As Boolean ' used, if change from alarmtime to alarmminute
    Dim m_totalSecondCounter As Integer ' total seconds from last cykle of aging and selftest
    Dim m_SerialnumberWasChanged As Boolean ' serialnumber of panel is manual changed or not
    Dim m_TimeWasManuallyChanged As Boolean
    ''' <summary>
    ''' Public so code outside the form can read or set the picker; it is never Nothing once the
    ''' constructor has finished.
    ''' </summary>
    Public m_TimePicker As MyDateTimePicker
    Public m_DatePicker As MyDateTimePicker
    ''' <summary>
    ''' Starts False; other code can set it before the form acts on the related check box.
    ''' </summary>
    Public m_CheckBoxAlarmShowShouldBeChecked As Boolean = False

    ''' <summary>
    ''' Friend so other code in the same assembly can read or change it; the constructor resets it
    ''' to False.
    ''' </summary>
    Friend IsInitialized As Boolean

#Region " Windows Form Designer generated code "


    ''' <summary>
    ''' InitializeComponent must run before the pickers are created, because PnlDate only exists
    ''' after that call; adding the pickers earlier would raise a NullReferenceException.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
        MdiParent = PRFrmMain
        ' With no border and Dock set to Fill, the form takes up the whole client area of its MDI
        ' parent instead of floating as a normal window.
        FormBorderStyle = FormBorderStyle.None
        Dock = DockStyle.Fill
        ' Assigned explicitly so the form always begins uninitialized, whatever field initializers
        ' run first.
        IsInitialized = False

        ' The date picker and the time picker differ only in this Boolean argument (False here,
        ' True below); the form is passed as the owner.
        m_DatePicker = New MyDateTimePicker(Me, False)
        ' Both pickers share PnlDate, so their order in its Controls collection decides how they
        ' stack and dock.
        PnlDate.Controls.Add(Me.m_DatePicker)

        m_TimePicker = New MyDateTimePicker(Me, True)
        PnlDate.Controls.Add(Me.m_TimePicker)
    End Sub

    ''' <summary>
    ''' Follows the standard dispose pattern: components is released only when disposing is True,
    ''' not during finalization.
    ''' </summary>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        ' Always called, so the base form disposes its child controls, including the two pickers
        ' inside PnlDate.
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declared WithEvents so handlers can bind to these controls through Handles clauses;
    ''' InitializeComponent creates and lays them out.
    ''' </summary>
    Friend WithEvents LblTest As System.Windows.Forms.Label
    Friend WithEvents PnlCounter As System.Windows.Forms.Panel
    Friend WithEvents LblCounter As System.Windows.Forms.Label
    Friend WithEvents PnlFilterD As System.Windows.Forms.Panel
    Friend WithEvents LblFilterD As System.Windows.Forms.Label
    Friend WithEvents LblFilterDValue As System.Windows.Forms.Label
    Friend WithEvents CboFilterD As System.Windows.Forms.ComboBox
    Friend WithEvents PnlBlowerD As System.Windows.Forms.Panel
    Friend WithEvents CboBlowerD As System.Windows.Forms.ComboBox
    Friend WithEvents LblBlowerDValue As System.Windows.Forms.Label
    Friend WithEvents LblBlowerD As System.Windows.Forms.Label
    Friend WithEvents PnlFilterAge As System.Windows.Forms.Panel
    Friend WithEvents LblFilterAge As System.Windows.Forms.Label
    Friend WithEvents LblFilterAgeValue As System.Windows.Forms.Label
    Friend WithEvents BtnFADelete As System.Windows.Forms.Button
    Friend WithEvents PnlStandby As System.Windows.Forms.Panel
    Friend WithEvents BtnSBDelete As System.Windows.Forms.Button
    Friend WithEvents LblStandbyValue As System.Windows.Forms.Label
    Friend WithEvents LblStandby As System.Windows.Forms.Label
    Friend WithEvents PnlBlowerR As System.Windows.Forms.Panel
    Friend WithEvents BtnBlowerRDelete As System.Windows.Forms.Button
    Friend WithEvents LblBlowerRValue As System.Windows.Forms.Label
    Friend WithEvents LblBlowerR As System.Windows.Forms.Label
    Friend WithEvents PnlTherapy As System.Windows.Forms.Panel
    Friend WithEvents BtnTherapyDelete As System.Windows.Forms.Button
    Friend WithEvents LblTherapyValue As System.Windows.Forms.Label
    Friend WithEvents LblTherapy As System.Windows.Forms.Label
    Friend WithEvents PnlDTA As System.Windows.Forms.Panel
    Friend WithEvents LblDTA As System.Windows.Forms.Label
    Friend WithEvents BtnSendPCTime As System.Windows.Forms.Button
    Friend WithEvents LblBlowerDS As System.Windows.Forms.Label
    Friend WithEvents TxtFilterAge As System.Windows.Forms.TextBox
    Friend WithEvents TxtStandby As System.Windows.Forms.TextBox
    Friend WithEvents TxtBlowerR As System.Windows.Forms.TextBox
    Friend WithEvents TxtTherapy As System.Windows.Forms.TextBox
    Friend WithEvents PnlButtons As System.Windows.Forms.Panel
    Friend WithEvents BtnSend As System.Windows.Forms.Button
    Friend WithEvents BtnReset As System.Windows.Forms.Button
    Friend WithEvents BtnADU As System.Windows.Forms.Button
    Friend WithEvents BtnEndcheck As System.Windows.Forms.Button
    Friend WithEvents PnlSCounter As System.Windows.Forms.Panel
    Friend WithEvents LblSCounter As System.Windows.Forms.Label
    Friend WithEvents PnlSStandby As System.Windows.Forms.Panel
    Friend WithEvents LblSStandby As System.Windows.Forms.Label
    Friend WithEvents LblSStandbyValue As System.Windows.Forms.Label
    Friend WithEvents TxtSStandby As System.Windows.Forms.TextBox
    Friend WithEvents PnlSBlowerR As System.Windows.Forms.Panel
    Friend WithEvents LblSBlowerR As System.Windows.Forms.Label
    Friend WithEvents LblSBlowerRValue As System.Windows.Forms.Label
    Friend WithEvents TxtSBlowerR As System.Windows.Forms.TextBox
    Friend WithEvents BtnSCDelete As System.Windows.Forms.Button
    Friend WithEvents PnlInternal As System.Windows.Forms.Panel
    Friend WithEvents LblInternal As System.Windows.Forms.Label
    Friend WithEvents PnlIStandby As System.Windows.Forms.Panel
    Friend WithEvents TxtIStandby As System.Windows.Forms.TextBox
    Friend WithEvents BtnIStandby As System.Windows.Forms.Button
    Friend WithEvents LblIStandbyValue As System.Windows.Forms.Label
    Friend WithEvents LblIStandby As System.Windows.Forms.Label
    Friend WithEvents PnlIBlowerR As System.Windows.Forms.Panel
    Friend WithEvents TxtIBlowerR As System.Windows.Forms.TextBox
    Friend WithEvents BtnIBlowerR As System.Windows.Forms.Button
    Friend WithEvents LblIBlowerRValue As System.Windows.Forms.Label
    Friend WithEvents LblIBlowerR As System.Windows.Forms.Label
    Friend WithEvents PnlDIntro As System.Windows.Forms.Panel
    Friend WithEvents CboDIntro As System.Windows.Forms.ComboBox
    Friend WithEvents LblDIntro As System.Windows.Forms.Label
    Friend WithEvents PnlDSVersion As System.Windows.Forms.Panel
    Friend WithEvents CboDSVersion As System.Windows.Forms.ComboBox
    Friend WithEvents LblDSVersion As System.Windows.Forms.Label
    Friend WithEvents PnlDTherapy As System.Windows.Forms.Panel
    Friend WithEvents CboDTherapy As System.Windows.Forms.ComboBox
    Friend WithEvents LblDTherapy As System.Windows.Forms.Label
    Friend WithEvents PnlMC As System.Windows.Forms.Panel
    Friend WithEvents CboMC As System.Windows.Forms.ComboBox
    Friend WithEvents LblMC As System.Windows.Forms.Label
#End Region

End Class
