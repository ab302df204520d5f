Imports ObdeRa.devicedef
Imports ObdeRa.devicelog

' The patient record of the VetT2 family: ReadPatientData and SendPatientData (VetT2.PresetAndSendParameters.vb, VetT2.SendPatientDataAndDevicePower.vb)
' call WritePatientData, IniPatientSend and WritePatientSend, which the family did not hold. The
' record is the 2604-byte one of GetBlockNumber(128) (41 blocks of 64 bytes, the sixth of 44), the
' same record and block list as FlexTREND1700's, whose shared members serve both families.
Partial Public Class VetT2
    Inherits Device

    Public Overrides Sub WritePatientData(ByVal ChangeSavedValues As Boolean, ByVal PatientRawData As Byte())
        FlexTREND1700.WritePatientRecord(ChangeSavedValues, PatientRawData)
    End Sub

    Public Overrides Function IniPatientSend() As Object
        Return FlexTREND1700.IniPatientRecordSend()
    End Function

    Public Overrides Function WritePatientSend() As Object
        Return FlexTREND1700.WritePatientRecordSend()
    End Function

End Class
