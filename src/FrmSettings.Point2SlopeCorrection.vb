' Moves the ramp choices in CboPress3 and CboPress4 one step toward a larger divisor when their
' ramp time exceeds the inspiration or expiration share of one breath cycle.
' Calcpoint2IslopeAndEslopeDependencys derives those shares from the device frequency and
' inspiration percentage. getCurrentSlopeTimeForPoint2 gives the ramp time as the pressure gap set
' by CboPress1 and CboPress2, divided by the chosen divisor. Both methods swallow exceptions.
Imports System.Collections.Generic
Imports System.Windows.Forms
Partial Public Class FrmSettings
    Inherits System.Windows.Forms.Form
	
' Extra auto correct for Point 2 and Point4
' -----------------------------------------
Private Sub Calcpoint2IslopeAndEslopeDependencys()
Dim breathCycleTime, AutoCorrectTimeOfEndPressureExsp, AutoCorrectTimeOfEndPressureInsp As Single
Dim maxPressureTimeSlope As Single
try	

	' Cycle length from breaths per minute, so a frequency of 15 gives 4.
	breathCycleTime = 60 / Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.Frequency).value
	
	' With 50 percent inspiration, a cycle of 4 gives 2 for inspiration and leaves 2 for
	' expiration.
	AutoCorrectTimeOfEndPressureInsp = breathCycleTime * Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.InspirationPerCent).value / 100  
	maxPressureTimeSlope = getCurrentSlopeTimeForPoint2(CboPress3.SelectedIndex)
	' Moves at most one step per call and never past index 2. For example, a pressure gap of 30 at
	' index 0 gives 30/10 = 3, which exceeds 2, so the index moves to 1, giving 1.5.
	If maxPressureTimeSlope > AutoCorrectTimeOfEndPressureInsp And CboPress3.SelectedIndex < 2 Then  CboPress3.SelectedIndex = CboPress3.SelectedIndex + 1
	
	AutoCorrectTimeOfEndPressureExsp = breathCycleTime - AutoCorrectTimeOfEndPressureInsp
	maxPressureTimeSlope = getCurrentSlopeTimeForPoint2(CboPress4.SelectedIndex)
	If maxPressureTimeSlope > AutoCorrectTimeOfEndPressureExsp And CboPress4.SelectedIndex < 2 Then  CboPress4.SelectedIndex = CboPress4.SelectedIndex + 1
catch ex as Exception
End Try
	
End Sub
Private Function getCurrentSlopeTimeForPoint2(selectedSlopeIndex as Integer) As single
	Dim MinPressureExsp, MinPressureInsp As Integer
	Dim VoltageSlopExspiration_mV, VoltageSlopInspiration_mV As Single
	Dim DiffPresByVoltage, PressureExspByVoltage, PressureInspByVoltage As Single
	
	' Indexes 0, 1 and 2 select divisors 10, 20 and 40. Any other index, including -1 for no
	' selection, throws KeyNotFoundException, which is caught and leaves the result 0.
	Dim slopeIndex2Slope As Dictionary(Of Integer, Integer) = New Dictionary(Of Integer, Integer)
	slopeIndex2Slope.Add(0, 10)
	slopeIndex2Slope.Add(1, 20)
	slopeIndex2Slope.Add(2, 40)
	
	Try
		' Assigning to an Integer rounds the scaled minimum pressure.
		MinPressureInsp = Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.PressureInsp).Min / Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.PressureInsp).Convert
		VoltageSlopInspiration_mV = Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.PressureInsp).VStep / Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.PressureInsp).Convert
		MinPressureExsp = Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.PressureExsp).Min / Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.PressureExsp).Convert
		VoltageSlopExspiration_mV = Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.PressureExsp).VStep / Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.PressureExsp).Convert
		' Insp pressure and it's slop
		PressureInspByVoltage = MinPressureInsp + CboPress1.SelectedIndex * VoltageSlopInspiration_mV
		' Exsp pressure and it's slop
		PressureExspByVoltage = MinPressureExsp + CboPress2.SelectedIndex * VoltageSlopExspiration_mV
		DiffPresByVoltage = PressureInspByVoltage - PressureExspByVoltage
		getCurrentSlopeTimeForPoint2 = DiffPresByVoltage / slopeIndex2Slope(selectedSlopeIndex)

	Catch ex As Exception

	End Try

End Function

End Class
