' Event handlers that let the user edit four device parameters: filter cycle, blower cycle, filter
' age and standby time. Every edit is staged through prDeviceHandle.SaveParaChanges. Its control
' turns red when the staged value differs from the parameter's Saved value and black when it
' matches. Combo selections map to values as index times VStep plus Min, and text entries are
' hours turned into minutes. Errors are swallowed and reported through Deklarationen.ErrorMessage
' only when Debugvar is set.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms
Imports Microsoft.VisualBasic
Partial Public Class FrmTimesCounters
    Inherits System.Windows.Forms.Form

#Region "Form controls"

#End Region

#Region "Private Members"
#End Region

#Region "Properties"
    ''' <summary>
    ''' Plain read and write access to m_totalSecondCounter, with no range check.
    ''' </summary>
    Property TotalSecondCounter() As System.Int32
        Get
            Return m_totalSecondCounter
        End Get
        Set(ByVal Value As System.Int32)
            m_totalSecondCounter = Value
        End Set

    End Property

    ''' <summary>
    ''' Plain flag access to m_TimeWasManuallyChanged; nothing in these handlers reads or sets it.
    ''' </summary>
    Property TimeWasManuallyChanged() As System.Boolean
        Get
            Return m_TimeWasManuallyChanged
        End Get
        Set(ByVal Value As System.Boolean)
            m_TimeWasManuallyChanged = Value
        End Set
    End Property
#End Region


    ''' <summary>
    ''' Calls WriteFontTimes on the main form held in Deklarationen each time this form loads.
    ''' </summary>
    Private Sub FrmTimesCounters_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Deklarationen.PRFrmMain.WriteFontTimes()
    End Sub

    Private Sub CboFilterD_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboFilterD.SelectedIndexChanged
        Try
            ' With ServiceMode 0 a selection change is ignored completely: the colour stays as it
            ' was and nothing is staged.
            If Deklarationen.ServiceMode = 0 Then Exit Sub
            ' The index is turned into a parameter value before comparing. For example, Min 2,
            ' VStep 2 and index 3 give 3*2+2 = 8; if Saved is not 8, the combo turns red to mark
            ' an unsaved change.
            If CboFilterD.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.FilterCycle).VStep + prDeviceHandle.DevicePara(ParaNames.FilterCycle).Min <> prDeviceHandle.DevicePara(ParaNames.FilterCycle).Saved Then
                CboFilterD.ForeColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_RED)
            Else
                CboFilterD.ForeColor = System.Drawing.Color.Black
            End If
            ' The raw selected index is staged, not the value derived above.
            prDeviceHandle.SaveParaChanges(ParaNames.FilterCycle, CboFilterD.SelectedIndex)
        Catch exp As System.Exception
            ' Exceptions never reach the user unless Debugvar is on.
            If Deklarationen.Debugvar Then
                Call Deklarationen.ErrorMessage("CboFilterD_SelectedIndexChanged, " & exp.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub

    Private Sub CboBlowerD_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboBlowerD.SelectedIndexChanged
        Try
            If Deklarationen.ServiceMode = 0 Then Exit Sub

            ' Same index-to-value mapping and comparison as the filter cycle, using the
            ' BlowerCycle parameter.
            If CboBlowerD.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.BlowerCycle).VStep + prDeviceHandle.DevicePara(ParaNames.BlowerCycle).Min <> prDeviceHandle.DevicePara(ParaNames.BlowerCycle).Saved Then
                CboBlowerD.ForeColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_RED)
            Else
                CboBlowerD.ForeColor = System.Drawing.Color.Black
            End If
            prDeviceHandle.SaveParaChanges(ParaNames.BlowerCycle, CboBlowerD.SelectedIndex)
        Catch exp As System.Exception
            If Deklarationen.Debugvar Then
                Call Deklarationen.ErrorMessage("CboBlowerD_SelectedIndexChanged, " & exp.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub

    Private Sub BtnFADelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnFADelete.Click
        prDeviceHandle.FADeleteClicked()
    End Sub

    Private Sub TxtFilterAge_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtFilterAge.TextChanged
        Dim y As Single
        Dim ResultOfFilterAgeChangedInMin As Long
        Dim FilterAgeTimeHigh As Single
        Try
            ' An empty box stages nothing. LostFocus later writes 0, which raises this handler
            ' again.
            If Len(TxtFilterAge.Text) = 0 Then Exit Sub

            ' The conversion follows the current culture. The key filter lets through only digits,
            ' comma and backspace, so a fraction parses only where comma is the decimal separator.
            ' Text that fails to convert throws, turns the field red and stages the saved value
            ' again.
            FilterAgeTimeHigh = CType(TxtFilterAge.Text, Single)

            ' These two lines build a tolerance band in minutes around the typed hours. Input 2.5
            ' gives an upper bound of 2.55*60+1 = 154 and a lower bound of 2.451*60-1 = 146.06. A
            ' Saved value of, say, 148 minutes therefore counts as unchanged.
            y = (FilterAgeTimeHigh + 0.05) * 60 + 1
            FilterAgeTimeHigh = (FilterAgeTimeHigh - 0.049) * 60 - 1

            ' Outside the band, the typed hours times 60 are staged. Inside it, Saved is staged
            ' again, so a near match never replaces the stored minutes.
            If (prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved < FilterAgeTimeHigh) Or (prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved > y) Then
                LblFilterAgeValue.ForeColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_RED)
                TxtFilterAge.ForeColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_RED)

                ' Option Strict Off lets the Double product narrow into the Long implicitly, with
                ' rounding. With a comma culture, "2,5" becomes 150.
                ResultOfFilterAgeChangedInMin = CType(TxtFilterAge.Text, Double) * 60
                prDeviceHandle.SaveParaChanges(ParaNames.FilterTime, ResultOfFilterAgeChangedInMin)
            Else
                LblFilterAgeValue.ForeColor = System.Drawing.Color.Black
                TxtFilterAge.ForeColor = System.Drawing.Color.Black

                ResultOfFilterAgeChangedInMin = prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved
                prDeviceHandle.SaveParaChanges(ParaNames.FilterTime, ResultOfFilterAgeChangedInMin)
            End If
        Catch exp As System.Exception
            ' Any failure marks both controls red. Only a failed conversion re-stages Saved; other
            ' exceptions, such as an overflow, leave whatever was staged before.
            LblFilterAgeValue.ForeColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_RED)
            TxtFilterAge.ForeColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_RED)
            If TypeOf exp Is InvalidCastException Then
                prDeviceHandle.SaveParaChanges(ParaNames.FilterTime, CLng(prDeviceHandle.DevicePara(ParaNames.FilterTime).Saved))
            End If
            If Deklarationen.Debugvar Then
                Call Deklarationen.ErrorMessage("TxtFilterAge_TextChanged, " & exp.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub

    Private Sub TxtFilterAge_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtFilterAge.KeyPress
        Try
            ' Only digits, comma and backspace (Chr 8) pass; any other key beeps and is dropped.
            ' Pasted text does not go through KeyPress, so TextChanged still has to cope with bad
            ' input.
            If InStr("1234567890," & Chr(&H8S), e.KeyChar) = 0 Then
                Beep()
                e.Handled = True
            End If
        Catch exp As System.Exception
            If Deklarationen.Debugvar Then
                Call Deklarationen.ErrorMessage("TxtFilterAge_KeyPress, " & exp.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub

    Private Sub TxtFilterAge_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtFilterAge.LostFocus
        'very important to define begining LOWER range otherwise an overflow can happen. also no 
        'text entered results in an overflow. 0 is assumed if no value was typed in and the user clicks on the screen.
        Try
            If Len(TxtFilterAge.Text) = 0 Then
                ' Under Option Strict Off the integer 0 becomes the text "0". Setting it raises
                ' TextChanged, which then compares zero hours against Saved.
                TxtFilterAge.Text = 0
            End If
        Catch exp As System.Exception
            If Deklarationen.Debugvar Then
                Call Deklarationen.ErrorMessage("TxtFilterAge_LostFocus, " & exp.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub

    Private Sub BtnSBDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSBDelete.Click
        ' Passes the button press straight to the device handle.
        prDeviceHandle.SBDeleteClicked()
    End Sub

    Private Sub TxtStandby_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtStandby.TextChanged
        Dim y As Single
        Dim ResultOfStandbyTimeChangedInMin As Long
        Dim StandbyTimeHigh As Single
        Try
            ' An empty standby box exits without staging or recolouring.
            If Len(TxtStandby.Text) = 0 Then Exit Sub

            StandbyTimeHigh = CType(TxtStandby.Text, Single) 'read in standby time in hours
            ' Same tolerance band as the filter age, but scaled by the StandByTime parameter's
            ' Convert factor instead of a fixed 60. With Convert 60, input 1 gives a band of 56.06
            ' to 64.
            y = (StandbyTimeHigh + 0.05) * prDeviceHandle.DevicePara(ParaNames.StandByTime).Convert + 1
            StandbyTimeHigh = (StandbyTimeHigh - 0.049) * prDeviceHandle.DevicePara(ParaNames.StandByTime).Convert - 1

            If (prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved < StandbyTimeHigh) Or (prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved > y) Then
                LblStandbyValue.ForeColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_RED)
                TxtStandby.ForeColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_RED)

                ' The text is multiplied directly by Convert, relying on implicit string-to-number
                ' conversion under Option Strict Off. The product is then narrowed into the Long.
                ResultOfStandbyTimeChangedInMin = TxtStandby.Text * prDeviceHandle.DevicePara(ParaNames.StandByTime).Convert
                prDeviceHandle.SaveParaChanges(ParaNames.StandByTime, ResultOfStandbyTimeChangedInMin)
            Else
                LblStandbyValue.ForeColor = System.Drawing.Color.Black
                TxtStandby.ForeColor = System.Drawing.Color.Black

                ResultOfStandbyTimeChangedInMin = prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved
                prDeviceHandle.SaveParaChanges(ParaNames.StandByTime, ResultOfStandbyTimeChangedInMin)
            End If
        Catch exp As System.Exception
            LblStandbyValue.ForeColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_RED)
            TxtStandby.ForeColor = System.Drawing.ColorTranslator.FromOle(Deklarationen.COLOR_RED)
            ' As for the filter age, only a failed conversion restores the Saved value; other
            ' exceptions just turn the controls red.
            If TypeOf exp Is InvalidCastException Then
                prDeviceHandle.SaveParaChanges(ParaNames.StandByTime, CLng(prDeviceHandle.DevicePara(ParaNames.StandByTime).Saved))
            End If
            If Deklarationen.Debugvar Then
                Call Deklarationen.ErrorMessage("TxtStandby_TextChanged, " & exp.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub

    Private Sub TxtStandby_KeyPress(ByVal sender As System.Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtStandby.KeyPress
        Try
            ' Same key filter as the filter age box, so a fraction parses only where comma is the
            ' decimal separator.
            If InStr("1234567890," & Chr(&H8S), e.KeyChar) = 0 Then
                Beep()
                e.Handled = True
            End If
        Catch exp As System.Exception
            If Deklarationen.Debugvar Then
                Call Deklarationen.ErrorMessage("TxtStandby_KeyPress, " & exp.ToString, "FrmTimesCounters")
            End If
        End Try
    End Sub
End Class
