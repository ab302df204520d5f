' Editor screen for patient data and for switching the blower of the connected device on or off.
' Most text boxes and the two sex buttons compare their value with the saved patient parameter in
' prDeviceHandle. They turn red while the value differs and black once it matches, and they pass
' each new value to SaveParaChanges with a numeric parameter id. The unit buttons convert a weight
' or height already typed between kg and lb or cm and in. When the converted value falls outside a
' fixed range, they call the matching LostFocus handler. Handlers are joined in Load, and the unit
' handlers do nothing until IsInitialized is True.
#Region "Imports"

Imports System.Math
Imports log4net
Imports System.Windows.Forms
Imports ObdeRa.devicedef

#End Region

Partial Public Class FrmPatient
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' While False, the four unit handlers return at once, so checking a unit button from code
    ''' neither converts the typed value nor calls WriteIniFile.
    ''' </summary>
    Friend IsInitialized As Boolean

    ''' <summary>
    ''' Reference text for the birthday box: TxtBirthday_TextChanged turns the box red whenever its
    ''' text differs from this string.
    ''' </summary>
    Private tmpBirthdayString As String

    ''' <summary>
    ''' Shared logger named after the declaring type; BtnOnoff_Click writes its start and error
    ''' entries here.
    ''' </summary>
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' Controls whose events are joined by AddHandler in registerListener, not by Handles clauses;
    ''' among the shown handlers, only BtnOnoff_Click uses Handles.
    ''' </summary>
    Friend WithEvents TxtPatID As System.Windows.Forms.TextBox
    Friend WithEvents TxtLName As System.Windows.Forms.TextBox
    Friend WithEvents TxtFName As System.Windows.Forms.TextBox
    Friend WithEvents RBtnMale As System.Windows.Forms.RadioButton
    Friend WithEvents RBtnFemale As System.Windows.Forms.RadioButton
    Friend WithEvents TxtBirthday As System.Windows.Forms.TextBox
    Friend WithEvents TxtStreet As System.Windows.Forms.TextBox
    Friend WithEvents TxtCity As System.Windows.Forms.TextBox
    Friend WithEvents TxtZipCode As System.Windows.Forms.TextBox
    Friend WithEvents TxtPhone As System.Windows.Forms.TextBox
    Friend WithEvents TxtWeight As System.Windows.Forms.TextBox
    Friend WithEvents LblWeightUnit As System.Windows.Forms.Label
    Friend WithEvents RBtnKg As System.Windows.Forms.RadioButton
    Friend WithEvents RBtnLb As System.Windows.Forms.RadioButton
    Friend WithEvents RBtnIn As System.Windows.Forms.RadioButton
    Friend WithEvents RBtnCm As System.Windows.Forms.RadioButton
    Friend WithEvents LblHeightUnit As System.Windows.Forms.Label
    Friend WithEvents TxtHeight As System.Windows.Forms.TextBox

#Region " Windows Form Designer generated code "

    ''' <summary>
    ''' Builds the patient screen as a borderless MDI child that fills the main window, like the
    ''' settings and times views. The control handlers are joined in Load (registerListener).
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        ' The separator of the culture that Format and CDbl use for the weight.
        decimalChar = Threading.Thread.CurrentThread.CurrentCulture.NumberFormat.NumberDecimalSeparator

        ' The form needs PRFrmMain as its MDI parent; with no border and Fill docking it covers
        ' the parent's client area.
        MdiParent = PRFrmMain
        FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Dock = DockStyle.Fill
        IsInitialized = False

        ' Handlers are joined on Load, after InitializeComponent has already set initial texts and
        ' checks, so those designer assignments do not mark fields red or call SaveParaChanges.
        AddHandler Me.Load, AddressOf FrmPatient_Load
    End Sub

    Private Sub FrmPatient_Load(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' Listeners are joined before the patient fonts are written, so any text or check changes
        ' made from here on go through the handlers.
        registerListener()
        PRFrmMain.WriteFontPatient()
    End Sub

    ''' <summary>
    ''' Joins the handlers of the patient controls and of the form.
    ''' </summary>
    Private Sub registerListener()
        ' A CheckedChanged event fires for both the button that becomes checked and the one that
        ' is cleared; each handler below returns early for the cleared one, so one choice leads to
        ' one write.
        AddHandler RBtnFemale.CheckedChanged, AddressOf RBtnFemale_CheckedChanged
        AddHandler RBtnMale.CheckedChanged, AddressOf RBtnMale_CheckedChanged
        AddHandler RBtnKg.CheckedChanged, AddressOf RBtnKg_CheckedChanged
        AddHandler RBtnLb.CheckedChanged, AddressOf RBtnLb_CheckedChanged
        AddHandler RBtnCm.CheckedChanged, AddressOf RBtnCm_CheckedChanged
        AddHandler RBtnIn.CheckedChanged, AddressOf RBtnIn_CheckedChanged

        AddHandler TxtPatID.TextChanged, AddressOf TxtPatID_TextChanged
        AddHandler TxtLName.TextChanged, AddressOf TxtLName_TextChanged
        AddHandler TxtFName.TextChanged, AddressOf TxtFName_TextChanged
        AddHandler TxtBirthday.TextChanged, AddressOf TxtBirthday_TextChanged
        AddHandler TxtStreet.TextChanged, AddressOf TxtStreet_TextChanged
        AddHandler TxtCity.TextChanged, AddressOf TxtCity_TextChanged
        AddHandler TxtZipCode.TextChanged, AddressOf TxtZipCode_TextChanged
        AddHandler TxtPhone.TextChanged, AddressOf TxtPhone_TextChanged
        AddHandler TxtWeight.TextChanged, AddressOf TxtWeight_TextChanged
        AddHandler TxtHeight.TextChanged, AddressOf TxtHeight_TextChanged
        AddHandler TxtMin.TextChanged, AddressOf TxtMin_TextChanged
        AddHandler TxtMax.TextChanged, AddressOf TxtMax_TextChanged
        AddHandler TxtInsurance.TextChanged, AddressOf TxtInsurance_TextChanged
        AddHandler TxtGP.TextChanged, AddressOf TxtGP_TextChanged
        AddHandler TxtComment.TextChanged, AddressOf TxtComment_TextChanged

        ' The unit handlers also call TxtWeight_LostFocus and TxtHeight_LostFocus directly when a
        ' converted value is out of range.
        AddHandler TxtWeight.LostFocus, AddressOf TxtWeight_LostFocus
        AddHandler TxtHeight.LostFocus, AddressOf TxtHeight_LostFocus
        AddHandler TxtMin.LostFocus, AddressOf TxtMin_LostFocus
        AddHandler TxtMax.LostFocus, AddressOf TxtMax_LostFocus
        AddHandler TxtBirthday.LostFocus, AddressOf TxtBirthday_LostFocus

        AddHandler TxtMin.KeyPress, AddressOf TxtMin_KeyPress
        AddHandler TxtMax.KeyPress, AddressOf TxtMax_KeyPress
        AddHandler TxtHeight.KeyPress, AddressOf TxtHeight_KeyPress
        AddHandler TxtWeight.KeyPress, AddressOf TxtWeight_KeyPress
        AddHandler TxtBirthday.KeyPress, AddressOf TxtBirthday_KeyPress

        AddHandler BtnReset.Click, AddressOf BtnReset_Click
        AddHandler BtnAccept.Click, AddressOf BtnAccept_Click

        AddHandler Me.SizeChanged, AddressOf FrmPatient_SizeChanged
        AddHandler Me.VisibleChanged, AddressOf FrmPatient_VisibleChanged
    End Sub

#End Region

#Region "Radiobuttons"

#Region "RBtnFemale_CheckedChanged"

    Private Sub RBtnFemale_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim value As Long
        Try
            ' Only the newly checked button goes on; the cleared button's event ends here.
            If RBtnFemale.Checked = False Then Exit Sub

            ' Code 2 stands for female here and 1 for male in RBtnMale_CheckedChanged; the saved
            ' Sex parameter is compared with this code.
            value = 2

            ' Both sex buttons share one colour, because the choice is a single parameter: red
            ' while it differs from the saved value, black once it matches again.
            If prDeviceHandle.PatientPara(PatientNames.Sex).Saved <> value Then
                RBtnFemale.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                RBtnMale.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                RBtnFemale.ForeColor = Color.Black
                RBtnMale.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(262, value)
        Catch un As Exception
            ' Exceptions are swallowed, and they are only shown when Debugvar is True.
            If Debugvar = True Then ErrorMessage("RBtnFemale_CheckedChanged, " + un.ToString, "FrmPatient")
        End Try
    End Sub

#End Region

#Region "RBtnMale_CheckedChanged"
    Private Sub RBtnMale_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim value As Long
        Try
            ' Mirror of RBtnFemale_CheckedChanged with code 1; the early exit keeps the cleared
            ' button from writing.
            If RBtnMale.Checked = False Then Exit Sub

            value = 1

            If prDeviceHandle.PatientPara(PatientNames.Sex).Saved <> value Then
                RBtnMale.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                RBtnFemale.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                RBtnMale.ForeColor = Color.Black
                RBtnFemale.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(262, value)
        Catch un As Exception
            If Debugvar = True Then ErrorMessage("RBtnMale_CheckedChanged, " + un.ToString, "FrmPatient")
        End Try
    End Sub

#End Region

#Region "RBtnKg_CheckedChanged"
    Private Sub RBtnKg_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim WeightValue As Double
        If IsInitialized = False Then Exit Sub
        If RBtnKg.Checked = True Then
            UnitWeight = 0
            LblWeightUnit.Text = "kg"
            If TxtWeight.Text <> "" Then
                ' The text is read as pounds and multiplied by the lb-to-kg factor, e.g. 150 lb
                ' gives 68.0388555, shown as 68. CDbl follows the current culture, so the decimal
                ' separator must match decimalChar.
                WeightValue = (CDbl(TxtWeight.Text) * 0.45359237)
                TxtWeight.Text = CStr(Round(WeightValue, 1))
                ' The range test uses the unrounded value, so a result such as 0.06 fails even
                ' though Round shows it as 0.1.
                If WeightValue < 0.1 Or WeightValue > 6553.4 Then
                    TxtWeight_LostFocus(sender, e)
                End If
            End If
            ' Runs after UnitWeight and the label have been updated, each time kg becomes checked,
            ' even when the weight box is empty.
            PRFrmMain.WriteIniFile()
        End If
    End Sub

#End Region

#Region "RBtnLB_CheckedChanged"
    Private Sub RBtnLb_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim WeightValue As Double
        If IsInitialized = False Then Exit Sub
        If RBtnLb.Checked = True Then
            UnitWeight = 1
            LblWeightUnit.Text = "lb"
            If TxtWeight.Text <> "" Then
                ' The kg value is multiplied by the kg-to-lb factor: 68 kg gives 149.914364, shown
                ' as 149.9.
                WeightValue = (CDbl(TxtWeight.Text) * 2.204623)
                TxtWeight.Text = CStr(Round(WeightValue, 1))
                If WeightValue < 0.3 Or WeightValue > 14447.7 Then
                    TxtWeight_LostFocus(sender, e)
                End If
            End If
            PRFrmMain.WriteIniFile()

        End If
    End Sub
#End Region

#Region "RBtnCM_CheckedChanged"
    Private Sub RBtnCm_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim HeightValue As Double
        If IsInitialized = False Then Exit Sub

        If RBtnCm.Checked = True Then
            UnitHeight = 0
            LblHeightUnit.Text = "cm"
            If TxtHeight.Text <> "" Then
                ' Inches are multiplied by 2.54 and rounded to whole centimetres: 70 in gives
                ' 177.8, shown as 178. Math.Round rounds midpoints to even by default, so 172.5
                ' would show 172.
                HeightValue = (CDbl(TxtHeight.Text) * 2.54)
                TxtHeight.Text = CStr(Round(HeightValue, 0))
                If HeightValue < 1 Or HeightValue > 254 Then
                    TxtHeight_LostFocus(sender, e)
                End If
            End If
            PRFrmMain.WriteIniFile()
        End If
    End Sub

#End Region

#Region "RBtnIN_CheckedChanged"
    Private Sub RBtnIn_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Dim HeightValue As Double
        If IsInitialized = False Then Exit Sub

        If RBtnIn.Checked = True Then
            UnitHeight = 1
            LblHeightUnit.Text = "in"
            If TxtHeight.Text <> "" Then
                ' Centimetres are multiplied by 0.393701 and rounded to whole inches: 178 cm gives
                ' 70.078778, shown as 70. The check below accepts 1 to 100 in.
                HeightValue = CDbl(TxtHeight.Text) * 0.393701
                TxtHeight.Text = CStr(Round(HeightValue, 0))
                If HeightValue < 1 Or HeightValue > 100 Then
                    TxtHeight_LostFocus(sender, e)
                End If
            End If
            PRFrmMain.WriteIniFile()
        End If
    End Sub
#End Region


#End Region


#Region "BtnOnoff_Click"
    Public Sub BtnOnoff_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BtnOnoff.Click
        Dim Onoff As Byte
        Try

            ' With no current device, nothing happens and no message is shown.
            If devicelog.DeviceModel.getInstance().CurrentDevice Is Nothing Then Return

            ' The blower is only switched for an online CPAP device; any other state leads to the
            ' offer to search for devices in the Else branch.
            If devicelog.DeviceModel.getInstance().CurrentDevice.OnlineState = OnlineState.ONLINE And devicelog.DeviceModel.getInstance().CurrentDevice.DataSource Is DeviceGroup.CPAP Then
                Dim cpap = DirectCast(devicelog.DeviceModel.getInstance().CurrentDevice, BreathDevice)
                ' Calibration and firmware checks apply only to devices that do not use the CI
                ' protocol.
                If (Not cpap.IsCIProtocoll) Then

                    If PRFrmMain.checkCalibrationAndShowMessage() Then
                        Return
                    End If

                    ' Devices with firmware below 1.77 that are not the POINT model are refused
                    ' while the saved AutoState is 1. For example, version 1.70 with AutoState 1
                    ' shows message 41 and stops before the port is touched.
                    If Not (cpap.SoftwareVersion >= Convert.ToSingle(1.77) Or cpap.ID.Equals(AcceptedDevices.POINT.ID)) Then ' Software version < 1.77
                        Dim para As Device.Parameter = prDeviceHandle.DevicePara(ParaNames.AutoState)
                        If para.Saved = 1 Then
                            MsgBox(PRFrmMain.IniLng(41), MsgBoxStyle.Exclamation + MsgBoxStyle.OkOnly, ProgName)
                            BtnOnoff.Enabled = True
                            Exit Sub
                        End If
                    End If

                End If

                cpap = Nothing

                ' The button stays disabled while the port is engaged, so a second click cannot
                ' send another toggle before this one ends.
                BtnOnoff.Enabled = False
                devicelog.DeviceModel.getInstance().PortCommunication.engageCurPort()
                Try
                    Onoff = 1
                    ' Onoff is a toggle: 1 switches on, and it becomes 0 when PrBlowerState
                    ' reports the blower running.
                    If prDeviceHandle.PrBlowerState = True Then Onoff = 0 'Wenn Gerät an, dann ausstellen

                    ' IIf maps 0 to False and 1 to True only for the log text.
                    log.InfoFormat(">> start blower: {0}", Convert.ToBoolean(IIf(Onoff = 0, False, True)))

                    prDeviceHandle.TurbineONOFF(Onoff)

                    ' The port is released once TurbineONOFF returns or throws.
                Finally
                    ' Runs on success or failure, so the port is always disengaged and the button
                    ' re-enabled after the toggle attempt.
                    devicelog.DeviceModel.getInstance().PortCommunication.disengageCurPort()

                    BtnOnoff.Enabled = True
                End Try
            Else

                ' The prompt joins two language strings; only a Yes answer starts the device
                ' search and re-enables the button.
                If MsgBox(PRFrmMain.IniLng(7) + vbCrLf + PRFrmMain.IniLng(25), MsgBoxStyle.YesNo + MsgBoxStyle.Question, ProgName) = MsgBoxResult.Yes Then
                    PRFrmMain.MnuASearch_Click(sender, e)
                    BtnOnoff.Enabled = True
                End If

            End If
        Catch ex As Exception
            ' Any exception from the checks or the toggle is logged and not passed on to the
            ' caller.
            log.ErrorFormat("Error in Method BtnOnoff_Click " & ex.ToString(), ex.StackTrace)
        End Try
    End Sub

#End Region

#Region "Textboxevents"

#Region "TxtPatID_TextChanged"
    Private Sub TxtPatID_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String
        Try
            txt = TxtPatID.Text

            ' Red marks a value that differs from the saved ID. Every keystroke also passes the
            ' current text to SaveParaChanges, so the pending value always follows the box.
            If txt <> prDeviceHandle.PatientPara(PatientNames.ID).Saved Then
                TxtPatID.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                TxtPatID.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(256, txt)
        Catch un As Exception
            If Debugvar = True Then ErrorMessage("TxtPatID_TextChanged, " + un.ToString, "FrmPatient")
        End Try
    End Sub
#End Region

#Region "TxtLName_TextChanged"
    Private Sub TxtLName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String
        Try
            txt = TxtLName.Text

            ' Same pattern as the ID box: red while the text differs from the saved last name, and
            ' each change goes to SaveParaChanges.
            If txt <> prDeviceHandle.PatientPara(PatientNames.LastName).Saved Then
                TxtLName.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                TxtLName.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(257, txt)
        Catch un As Exception
            If Debugvar = True Then ErrorMessage("TxtLName_TextChanged, " + un.ToString, "FrmPatient")
        End Try
    End Sub

#End Region

#Region "TxtFName_TextChanged"
    Private Sub TxtFName_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String
        Try
            txt = TxtFName.Text

            If txt <> prDeviceHandle.PatientPara(PatientNames.FirstName).Saved Then
                TxtFName.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                TxtFName.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(258, txt)
        Catch un As Exception
            If Debugvar = True Then ErrorMessage("TxtFName_TextChanged, " + un.ToString, "FrmPatient")
        End Try
    End Sub
#End Region

#Region "TxtBirthday_TextChanged"
    Private Sub TxtBirthday_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' A Static local keeps its value between calls, so only the first TextChanged after the
        ' handlers are joined is skipped, and later edits are coloured.
        Static BirthdayInitialized As Boolean
        Dim txt As String

        Try
            If Not BirthdayInitialized Then
                BirthdayInitialized = True
                Exit Sub 'abort if this event only caused by initialisation
            End If
            txt = TxtBirthday.Text

            ' Birthday is compared with tmpBirthdayString instead of a saved patient parameter,
            ' and this handler passes nothing to SaveParaChanges.
            If txt <> tmpBirthdayString Then
                TxtBirthday.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                TxtBirthday.ForeColor = Color.Black
            End If
            BirthdayInitialized = True
        Catch un As Exception
            If Debugvar = True Then ErrorMessage("TxtBirthday_TextChanged, " + un.ToString, "FrmPatient")
        End Try
    End Sub
#End Region

#Region "TxtStreet_TextChanged"
    Private Sub TxtStreet_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String
        Try
            txt = TxtStreet.Text

            ' Street, city, zip and phone follow the ID box pattern: recolour against the saved
            ' parameter, then send the text under their own parameter id.
            If txt <> prDeviceHandle.PatientPara(PatientNames.Street).Saved Then
                TxtStreet.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                TxtStreet.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(259, txt)
        Catch un As Exception
            If Debugvar = True Then ErrorMessage("TxtStreet_TextChanged, " + un.ToString, "FrmPatient")
        End Try
    End Sub
#End Region

#Region "TxtCity_TextChanged"
    Private Sub TxtCity_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String
        Try
            txt = TxtCity.Text

            If txt <> prDeviceHandle.PatientPara(PatientNames.City).Saved Then
                TxtCity.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                TxtCity.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(260, txt)
        Catch un As Exception
            If Debugvar = True Then ErrorMessage("TxtCity_TextChanged, " + un.ToString, "FrmPatient")
        End Try
    End Sub
#End Region

#Region "TxtZipCode_TextChanged"
    Private Sub TxtZipCode_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String
        Try
            txt = TxtZipCode.Text

            If txt <> prDeviceHandle.PatientPara(PatientNames.Zip).Saved Then
                TxtZipCode.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                TxtZipCode.ForeColor = Color.Black
            End If
            prDeviceHandle.SaveParaChanges(261, txt)
        Catch un As Exception
            If Debugvar = True Then ErrorMessage("TxtZipCode_TextChanged, " + un.ToString, "FrmPatient")
        End Try
    End Sub
#End Region

#Region "TxtPhone_TextChanged"
    Private Sub TxtPhone_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim txt As String
        Try
            txt = TxtPhone.Text

            If txt <> prDeviceHandle.PatientPara(PatientNames.Phone).Saved Then
                TxtPhone.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                TxtPhone.ForeColor = Color.Black
            End If
            ' The phone id does not follow on from the zip code id, so each id has to be taken as
            ' it stands.
            prDeviceHandle.SaveParaChanges(268, txt)
        Catch un As Exception
            If Debugvar = True Then ErrorMessage("TxtPhone_TextChanged, " + un.ToString, "FrmPatient")
        End Try
    End Sub
#End Region

#End Region

End Class
