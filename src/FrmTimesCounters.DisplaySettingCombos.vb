' Six SelectedIndexChanged handlers on the form share one pattern, each tied to one display or
' storage parameter of prDeviceHandle. Each turns the combo's SelectedIndex into a device value as
' index × VStep + Min and compares it with that parameter's Saved value. The combo turns red when
' the value differs and black when it matches. Each then passes the raw index to SaveParaChanges.
' This only works if each combo lists its items in step order starting at Min, so that index 0
' maps to Min.
Partial Public Class FrmTimesCounters

    Inherits System.Windows.Forms.Form

	Private Sub CboDIntro_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboDIntro.SelectedIndexChanged

		Try

			'2019-04-02 new: compare the selected value with the temporarily saved one
			If Not (CboDIntro.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.DisplayIntro).VStep) + prDeviceHandle.DevicePara(ParaNames.DisplayIntro).Min = prDeviceHandle.DevicePara(ParaNames.DisplayIntro).Saved Then
				' FromOle converts the OLE-style integer constant into a .NET Color, because
				' ForeColor needs a Color value.
				CboDIntro.ForeColor = ColorTranslator.FromOle(COLOR_RED)
			Else
				CboDIntro.ForeColor = System.Drawing.Color.Black
			End If

			' SaveParaChanges receives the index, not the computed value. It runs on every
			' selection change, whether or not the value matches Saved.
			prDeviceHandle.SaveParaChanges(ParaNames.DisplayIntro, CboDIntro.SelectedIndex)

		Catch ex As Exception
			If Debugvar Then ErrorMessage("CboDIntro_SelectedIndexChanged, " & ex.ToString, "FrmTimesCounters")
		End Try

	End Sub

	Private Sub CboInternDauerDeviceName_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboInternDauerDeviceName.SelectedIndexChanged

		Try

			'2019-04-02 new: compare the selected value with the temporarily saved one
			If Not (CboInternDauerDeviceName.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.IntroDeviceNameTimeout).VStep) + prDeviceHandle.DevicePara(ParaNames.IntroDeviceNameTimeout).Min = prDeviceHandle.DevicePara(ParaNames.IntroDeviceNameTimeout).Saved Then
				CboInternDauerDeviceName.ForeColor = ColorTranslator.FromOle(COLOR_RED)
			Else
				CboInternDauerDeviceName.ForeColor = System.Drawing.Color.Black
			End If

			' The index goes to the same parameter name used for the colour check, so both steps
			' stay in sync.
			prDeviceHandle.SaveParaChanges(ParaNames.IntroDeviceNameTimeout, CboInternDauerDeviceName.SelectedIndex)

		Catch ex As Exception
			If Debugvar Then ErrorMessage("CboInternDauerDeviceName_SelectedIndexChanged, " & ex.ToString, "FrmTimesCounters")
		End Try

	End Sub

	Private Sub CboDSVersion_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboDSVersion.SelectedIndexChanged

		Try

			'2019-04-02 new: compare the selected value with the temporarily saved one
			If Not (CboDSVersion.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.DisplaySWVersion).VStep) + prDeviceHandle.DevicePara(ParaNames.DisplaySWVersion).Min = prDeviceHandle.DevicePara(ParaNames.DisplaySWVersion).Saved Then
				CboDSVersion.ForeColor = ColorTranslator.FromOle(COLOR_RED)
			Else
				CboDSVersion.ForeColor = System.Drawing.Color.Black
			End If

			prDeviceHandle.SaveParaChanges(ParaNames.DisplaySWVersion, CboDSVersion.SelectedIndex)

		Catch ex As Exception
			If Debugvar Then ErrorMessage("CboDSVersion_SelectedIndexChanged, " & ex.ToString, "FrmTimesCounters")
		End Try

	End Sub

    Private Sub CboDTherapy_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboDTherapy.SelectedIndexChanged

        Try

			'2019-04-02 new: compare the selected value with the temporarily saved one
			If Not (CboDTherapy.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.DisplayTherapy).VStep) + prDeviceHandle.DevicePara(ParaNames.DisplayTherapy).Min = prDeviceHandle.DevicePara(ParaNames.DisplayTherapy).Saved Then
				CboDTherapy.ForeColor = ColorTranslator.FromOle(COLOR_RED)
			Else
				CboDTherapy.ForeColor = System.Drawing.Color.Black
			End If

			prDeviceHandle.SaveParaChanges(ParaNames.DisplayTherapy, CboDTherapy.SelectedIndex)

		Catch ex As Exception
			If Debugvar Then ErrorMessage("CboDTherapy_SelectedIndexChanged, " & ex.ToString, "FrmTimesCounters")
		End Try

	End Sub

    Private Sub CboMC_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboMC.SelectedIndexChanged

        Try

			'2019-04-02 new: compare the selected value with the temporarily saved one
			If Not (CboMC.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.EEPROMStorage).VStep) + prDeviceHandle.DevicePara(ParaNames.EEPROMStorage).Min = prDeviceHandle.DevicePara(ParaNames.EEPROMStorage).Saved Then
				CboMC.ForeColor = ColorTranslator.FromOle(COLOR_RED)
			Else
				CboMC.ForeColor = System.Drawing.Color.Black
			End If

			prDeviceHandle.SaveParaChanges(ParaNames.EEPROMStorage, CboMC.SelectedIndex)

		Catch ex As Exception
			If Debugvar Then ErrorMessage("CboMC_SelectedIndexChanged, " & ex.ToString, "FrmTimesCounters")
		End Try

	End Sub

    Private Sub CboPCancel_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CboPCancel.SelectedIndexChanged

        Try

			'2019-04-02 new: compare the selected value with the temporarily saved one
			If Not (CboPCancel.SelectedIndex * prDeviceHandle.DevicePara(ParaNames.DisplayParameter).VStep) + prDeviceHandle.DevicePara(ParaNames.DisplayParameter).Min = prDeviceHandle.DevicePara(ParaNames.DisplayParameter).Saved Then
				CboPCancel.ForeColor = ColorTranslator.FromOle(COLOR_RED)
			Else
				CboPCancel.ForeColor = System.Drawing.Color.Black
			End If

			prDeviceHandle.SaveParaChanges(ParaNames.DisplayParameter, CboPCancel.SelectedIndex)

		Catch ex As Exception
			' As in the other handlers, the method name is put in the message so the log shows
			' which combo failed.
			If Debugvar Then ErrorMessage("CboPCancel_SelectedIndexChanged, " & ex.ToString, "FrmTimesCounters")
		End Try

	End Sub

End Class
