' Keeps the settings form's slope, trigger, pressure-unit and PIN controls in step with the
' connected device's parameter table, prDeviceHandle.DevicePara. The CboPress5, CboUnit and TxtPIN
' handlers read the device family from GetDeviceBigType. They turn their control red when the
' chosen value differs from the parameter's Saved value and black when it matches, then record the
' choice through SaveParaChanges. CheckI_ESlopes records nothing itself; it moves the CboPress3
' and CboPress4 selections into limits derived from the CboPress1 and CboPress2 selections.
' Timer1_Tick polls the same table and colors the send button red while any Form 0 parameter is
' flagged as changed, so the button reflects edits from all the handlers. Every method catches its
' exceptions and reports them only when Debugvar is set.
#Region "Imports"

Imports System
Imports System.Drawing
Imports System.Windows.Forms

Imports ObdeRa.Devices
Imports ObdeRa.Com
Imports ObdeRa.GMA
Imports ObdeRa.devicelog
Imports ObdeRa.devicedef
Imports ObdeRa.Tools

#End Region

''' --- Device Checking ---
Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form

#Region "Members"

#End Region

#Region "Private Methods"

    ''' --- Device Checking   ---
#Region "Private Methods - ATMo I Controls"
    ''' -----------------------------------------------------------------------------
    ''' <func>CheckI_ESlopes</func> 
    ''' <summary>
    '''     CheckI_ESlopes checks the MaxLimit Values of the two different Press-Value ComboBoxes for 
    '''     <br/>   ATMo I
    ''' </summary>
    ''' -----------------------------------------------------------------------------
    Public Sub CheckI_ESlopes()
        ' A combo's index plus the parameter's Min is treated as its value, so a value v maps back
        ' to index v - Min when a selection is adjusted.
        Try

            Dim smin As Integer
            Dim emin As Integer

            Dim ekomp As Integer

            Dim ena As Integer

            'Calculate -limit
            smin = CboPress1.SelectedIndex
            ekomp = CboPress2.SelectedIndex
            ' The difference is clamped at zero: indices 5 and 2 give smin 3, while 2 and 5, or
            ' equal indices, give 0, so ILimit and ELimit never receive a negative argument.
            If smin > ekomp Then
                smin -= ekomp
            Else
                smin = 0
            End If

            ena = ILimit(smin)

            'Change elow value if neccessary
            If CboPress3.SelectedIndex + prDeviceHandle.DevicePara(ParaNames.SlopeInsp).Min < ena Then
                ' This only ever raises CboPress3. With Min 2 and ena 7, index 3 (value 5) becomes
                ' index 5 (value 7), and the assignment raises CboPress3's SelectedIndexChanged
                ' event.
                CboPress3.SelectedIndex = ena - prDeviceHandle.DevicePara(ParaNames.SlopeInsp).Min
            End If

            'Calculate e-limit
            emin = ELimit(smin)

            Dim mydeviceBigtype As Integer
            mydeviceBigtype = GetDeviceBigType()
            'Change ehigh value if neccessary
            If mydeviceBigtype = 2 Or mydeviceBigtype = 14 Then
                'PA2 /ST
                If emin <> -1 And CboPress4.SelectedIndex + prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min < emin Then
                    ' For families 2 and 14, emin is a floor for CboPress4. An ELimit result of -1
                    ' skips the adjustment entirely.
                    CboPress4.SelectedIndex = emin - prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min
                End If
            End If

            If mydeviceBigtype = 6 Or mydeviceBigtype = 7 Or mydeviceBigtype = 13 Then
                'PA2 S20
                If emin <> -1 And CboPress4.SelectedIndex + prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min > emin Then
                    ' For families 6, 7 and 13, the same emin acts as a ceiling instead and lowers
                    ' CboPress4 when its value exceeds it.
                    CboPress4.SelectedIndex = emin - prDeviceHandle.DevicePara(ParaNames.SlopeExsp).Min
                End If
            End If

        Catch ex As Exception
            If Debugvar Then ErrorMessage("ELimit, " & ex.ToString, "FrmSettings.vb")
        End Try
    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <func>CboPress5_SelectedIndexChanged</func> 
    ''' <summary>
    '''     Parameter change of the trigger value; a ComboBox of the same name passes 
    '''     its selection on to CboPress5.
    ''' </summary>
    ''' <param name="sender">Changing ComboBox</param>
    ''' <param name="e">EventArgs</param>
    ''' -----------------------------------------------------------------------------
    Public Sub CboPress5_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboPress5.SelectedIndexChanged
        Try
            Dim helpCbo As ComboBox

            helpCbo = sender

            ' Another ComboBox named CboPress5 mirrors its index here. Assigning a different index
            ' re-enters this handler with CboPress5 as sender before this call continues, so
            ' coloring and saving run in both calls.
            If sender IsNot CboPress5 And helpCbo.Name = CboPress5.Name Then
                CboPress5.SelectedIndex = helpCbo.SelectedIndex
            End If

            ' Families 13, 14 and 15 use the ITrigger parameter, all others use Trigger. The
            ' compared value is index times VStep plus Min; for example, index 4, VStep 2 and Min
            ' 10 give 18, which is checked against Saved.
            Select Case GetDeviceBigType()
                Case 13, 14, 15
                    If (CboPress5.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.ITrigger).VStep) + prDeviceHandle.DevicePara(ParaNames.ITrigger).Min <> prDeviceHandle.DevicePara(ParaNames.ITrigger).Saved Then
                        CboPress5.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                    Else
                        CboPress5.ForeColor = Color.Black
                    End If

                    ' SaveParaChanges receives the index, not the derived value used in the
                    ' comparison above.
                    prDeviceHandle.SaveParaChanges(ParaNames.ITrigger, CboPress5.SelectedIndex)
                Case Else
                    If (CboPress5.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.Trigger).VStep) + prDeviceHandle.DevicePara(ParaNames.Trigger).Min <> prDeviceHandle.DevicePara(ParaNames.Trigger).Saved Then
                        CboPress5.ForeColor = ColorTranslator.FromOle(COLOR_RED)

                    Else
                        CboPress5.ForeColor = Color.Black

                    End If

                    prDeviceHandle.SaveParaChanges(ParaNames.Trigger, CboPress5.SelectedIndex)

            End Select

        Catch ex As Exception
            If Debugvar Then ErrorMessage("CboPress5_SelectedIndexChanged, " & ex.ToString, "FrmSettings.vb")
        End Try
    End Sub

#End Region

#Region "Private Methods - Common"
    ''' <summary>
    ''' Timer1_Tick
    ''' </summary>
    ''' <param name="sender">Calling Control</param>
    ''' <param name="e">EventArgs</param>
    ''' -----------------------------------------------------------------------------
    Private Sub Timer1_Tick(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Timer1.Tick
        Try
            Dim mychanged As Boolean

            mychanged = False

            ' UBound is inclusive, so the last entry is checked too. Only entries with Form 0
            ' count, and further hits just set mychanged to True again.
            For i As Integer = 0 To UBound(prDeviceHandle.DevicePara)
                If prDeviceHandle.DevicePara(i).Form = 0 Then
                    If prDeviceHandle.devicepara(i).changed = 1 Then
                        mychanged = True
                    End If
                End If
            Next

            If mychanged Then
                ' This writes through prFrmSettings rather than Me, so the send button of that
                ' instance is recolored on each tick.
                prFrmSettings.BtnSend.ForeColor = ColorTranslator.FromOle(COLOR_RED)
            Else
                prFrmSettings.BtnSend.ForeColor = Color.Black
            End If

        Catch ex As Exception
            If Debugvar Then ErrorMessage("Timer1_Tick, " & ex.ToString, "FrmSettings.vb")
        End Try

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <func>CboUnit_SelectedIndexChanged</func> 
    ''' <summary>
    '''     Pressure unit change, marks a changed value and updates all pressure units.
    ''' </summary>
    ''' <param name="sender">Changing ComboBox</param>
    ''' <param name="e">EventArgs</param>
    ''' -----------------------------------------------------------------------------
    Private Sub CboUnit_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboUnit.SelectedIndexChanged

        Try
            Dim specialdevice As Boolean = False
            Dim mydeviceBigtype As Integer

            mydeviceBigtype = GetDeviceBigType()

            ' Until IsInitialized is set, the handler returns without coloring or storing
            ' anything; GetDeviceBigType has already run by this point.
            If Not IsInitialized Then
                Return
            End If

            If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                ' These six accepted device IDs get unit handling whatever their family number is.
                If DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.POINT2ST20.ID _
                     Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOVITALS20.ID _
                     Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOVITALST20.ID _
                     Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.ATMOVITALST25.ID _
                     Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.POINT2S20.ID _
                     Or DeviceModel.getInstance.CurrentDevice.ID = AcceptedDevices.POINT2ST25.ID _
                     Then
                    specialdevice = True
                End If
            End If

            ' Outside families 5, 12 and 14 and the devices above, a unit change is neither
            ' colored nor stored.
            If mydeviceBigtype = 5 Or _
                                mydeviceBigtype = 14 Or _
                                mydeviceBigtype = 12 Or _
                                specialdevice = True Then

                If CboUnit.SelectedIndex <> prDeviceHandle.DevicePara(ParaNames.PressureUnit).Saved Then
                    CboUnit.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                Else
                    CboUnit.ForeColor = Color.Black
                End If

                ' The new unit is stored first, so changeAllPressureUnits and
                ' UpdateSettingsGraphicDisplay run only after the parameter table holds the new
                ' selection.
                prDeviceHandle.SaveParaChanges(ParaNames.PressureUnit, CboUnit.SelectedIndex)

                prDeviceHandle.changeAllPressureUnits()

                prDeviceHandle.UpdateSettingsGraphicDisplay()
            End If

        Catch ex As Exception
            If Debugvar Then ErrorMessage("CboUnit_SelectedIndexChanged, " & ex.ToString, "FrmSettins.vb")
        End Try

    End Sub

    Private Sub TxtPIN_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtPIN.TextChanged
        Try
            Dim newval As Long

            Dim mydevicebigtype As Integer

            mydevicebigtype = GetDeviceBigType()

            ' PIN edits are recorded only for these families; for any other family the text can
            ' change without being marked or stored.
            If mydevicebigtype = 0 Or mydevicebigtype = 3 _
                Or mydevicebigtype = 4 Or mydevicebigtype = 5 _
                Or mydevicebigtype = 6 Or mydevicebigtype = 7 _
                Or mydevicebigtype = 11 Or mydevicebigtype = 12 _
                Or mydevicebigtype = 13 Or mydevicebigtype = 14 _
                Or mydevicebigtype = 15 Then
                ' Empty text is skipped, leaving the previously recorded value in place.
                ' Non-numeric text makes CLng throw, and the exception is caught below, so nothing
                ' is stored for it.
                If TxtPIN.Text <> "" Then
                    newval = CLng(TxtPIN.Text)


                    ' The parsed number is compared with Saved as a whole, so leading zeros in the
                    ' text do not count as a change.
                    If newval <> prDeviceHandle.DevicePara(ParaNames.PinCode).Saved Then
                        TxtPIN.ForeColor = ColorTranslator.FromOle(COLOR_RED)
                    Else
                        TxtPIN.ForeColor = Color.Black
                    End If

                    prDeviceHandle.SaveParaChanges(ParaNames.PinCode, newval)
                End If
            End If
        Catch ex As Exception
            If Debugvar Then ErrorMessage("TxtPIN_TextChanged, " & ex.ToString, "FrmSettins.vb")
        End Try

    End Sub


#End Region
#End Region

End Class
