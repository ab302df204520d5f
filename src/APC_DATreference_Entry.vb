''' <summary>
''' Wraps one APC entry together with a raw parameter byte array and exposes a default indexed
''' property that turns a parameter ID into a value read from a fixed offset in that array. One
''' constructor passes raw entry bytes to the base class; the other builds a new DATfileSaved entry
''' stamped with the current time. Most IDs read one byte, a two-byte unsigned field or a four-byte
''' signed field. A few IDs are read only when the device held by the DeviceModel singleton reports
''' a high enough software or RCI protocol version, and those also check the array length first.
''' </summary>
Public Class APC_DATreference_Entry
    Inherits ObdeRa.APC_Entry

    ''' <summary>
    ''' Holds the array reference exactly as the caller passed it, with no copy, so later changes
    ''' the caller makes to that array show up in the values read here.
    ''' </summary>
    Private parameterSet() As Byte
    ''' <summary>
    ''' The raw entry bytes go to the base constructor; the parameter set is kept separately and is
    ''' only read by the indexer below.
    ''' </summary>
    Public Sub New(ByVal APC_rawData() As Byte, ByVal aPrameterSet() As Byte)
        MyBase.New(APC_rawData)
        parameterSet = aPrameterSet
    End Sub

    ''' <summary>
    ''' Creates a DATfileSaved entry timestamped with DateTime.Now, passing 0 and the reference
    ''' number on to the base constructor.
    ''' </summary>
    Public Sub New(ByVal ReferenzNumber As Integer, ByVal aPrameterSet() As Byte)
        MyBase.New(APC_Entry_ID.DATfileSaved, DateTime.Now, 0, ReferenzNumber)
        parameterSet = aPrameterSet
    End Sub


    ''' <summary>
    ''' Being Default, this lets callers write entry(id). Single-byte reads give 0 to 255, and
    ''' ToUInt16 reads give 0 to 65535. Ungated cases do no length check, so an array too short for
    ''' an offset throws from the array index or from BitConverter.
    ''' </summary>
    Default Public ReadOnly Property getParaValue(ByVal curParaID As APC_Entry_ID) As Integer
        Get
            Select Case curParaID
                Case APC_Entry_ID.PARA_StimulationLevel_I1 : Return Convert.ToInt32(parameterSet(9))
                ' ToUInt16 reads the byte at the offset and the one after it in BitConverter's
                ' platform byte order; on a little-endian machine, bytes 25 = 16 and 26 = 1 give
                ' 256 + 16 = 272.
                Case APC_Entry_ID.PARA_StimulationLevel_A1 : Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 25))
                Case APC_Entry_ID.PARA_StimulationLevel_V1 : Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 159))
                Case APC_Entry_ID.PARA_V1A1delay : Return Convert.ToInt32(parameterSet(158))
                Case APC_Entry_ID.PARA_ARPleng : Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 33))
                Case APC_Entry_ID.PARA_PVARPleng : Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 31))
                Case APC_Entry_ID.PARA_AVIleng : Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 29))
                Case APC_Entry_ID.PARA_PulseWidth_A1 : Return Convert.ToInt32(parameterSet(24))
                Case APC_Entry_ID.PARA_Tachy_V1_VT1_Detection_NumEventsForOnset : Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 165))
                Case APC_Entry_ID.PARA_Tachy_V1_VT1_RateCutoff_Min : Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 167))
                Case APC_Entry_ID.PARA_Tachy_V1_VT2_RateCutoff_Min : Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 171))
                Case APC_Entry_ID.PARA_Tachy_V1_VT3_RateCutoff_Min : Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 173))
                Case APC_Entry_ID.PARA_Tachy_V1_VT1_OnsetStabilityCutoff : Return Convert.ToInt32(parameterSet(187))
                Case APC_Entry_ID.PARA_Tachy_V1_VT1_RateStabilityCutoff : Return Convert.ToInt32(parameterSet(184))
                Case APC_Entry_ID.PARA_Tachy_V1_VF_RateStabilityCutoff : Return Convert.ToInt32(parameterSet(185))
                Case APC_Entry_ID.PARA_Template_VT1 : Return Convert.ToInt32(parameterSet(193))
                Case APC_Entry_ID.PARA_Template_VT2 : Return Convert.ToInt32(parameterSet(194))
                Case APC_Entry_ID.PARA_Template_VT3 : Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 179))
                Case APC_Entry_ID.PARA_Template_VF : Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 181))
                Case APC_Entry_ID.PARA_Template_VS : Return Convert.ToInt32(parameterSet(192))
                Case APC_Entry_ID.PARA_Tachy_V1_Detection_VTVFsplit : Return Convert.ToInt32(parameterSet(176))
                Case APC_Entry_ID.PARA_Tachy_V1_Detection_VFonset : Return Convert.ToInt32(parameterSet(191))
                Case APC_Entry_ID.PARA_Tachy_V1_Detection_VSonset : Return Convert.ToInt32(parameterSet(178))
                Case APC_Entry_ID.PARA_StimulationLevel_A2 : Return Convert.ToInt32(parameterSet(12))
                Case APC_Entry_ID.PARA_PulseWidth_A2 : Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 27))
                Case APC_Entry_ID.PARA_AEIleng : Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 35))
                Case APC_Entry_ID.PARA_StimulationLevel_V2 : Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 161))
                Case APC_Entry_ID.PARA_Tachy_V1_VF_RateCutoff_Min : Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 169))
                Case APC_Entry_ID.PARA_AutoAdjustZone : Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 43))
                Case APC_Entry_ID.PARA_DATugcatOn : Return Convert.ToInt32(parameterSet(22))
                ' Mod 128 drops the top bit of the byte, so a stored 200 is returned as 72 and a
                ' stored 5 stays 5.
                Case APC_Entry_ID.PARA_Model : Return Convert.ToInt32(parameterSet(10) Mod 128)
                Case APC_Entry_ID.PARA_DDDRmodeOn : Return Convert.ToInt32(parameterSet(21))
                Case APC_Entry_ID.PARA_MTR : Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 41))
                Case APC_Entry_ID.PARA_Template_VS2 : Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 163))
                Case APC_Entry_ID.PARA_Tachy_V1_VT3_Template_AVDiffMax : Return Convert.ToInt32(parameterSet(189))
                Case APC_Entry_ID.PARA_SearchBack : Return Convert.ToInt32(parameterSet(195))
                Case APC_Entry_ID.PARA_BackupAVIleng : Return Convert.ToInt32(parameterSet(196))
                Case APC_Entry_ID.PARA_VoltageThreshold : Return Convert.ToInt32(parameterSet(197))
                ' The four-byte reads at 45, 49, 53 and 57 sit back to back and are returned as
                ' signed Int32 without conversion, so a set top bit gives a negative value.
                Case APC_Entry_ID.PARA_LowEnergy_Recharge_Amplitude : Return BitConverter.ToInt32(parameterSet, 57)
                Case APC_Entry_ID.PARA_LowEnergy_Recharge_PulseWidth : Return BitConverter.ToInt32(parameterSet, 45)
                Case APC_Entry_ID.PARA_LowEnergy_Recharge_Rate : Return BitConverter.ToInt32(parameterSet, 49)
                Case APC_Entry_ID.PARA_LowEnergy_Recharge_DegreesC : Return BitConverter.ToInt32(parameterSet, 53)
                ' Read only when the current device's software version is at least 3. A length of
                ' 201 is the minimum that makes index 200 valid. With an older version the case
                ' exits the Select without returning and ends at the final Return 0.
                Case APC_Entry_ID.PARA_IFlex
                    If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= Convert.ToSingle(3) Then
                        If parameterSet.Length >= 201 Then
                            Return Convert.ToInt32(parameterSet(200))
                        Else
                            Throw New InsufficientMemoryException("The raw data array is not big enough to assign the parameter IFlex.")
                        End If
                    End If
                ' Same gating as IFlex; a length of 202 is needed so that index 201 exists.
                Case APC_Entry_ID.PARA_EFlex
                    If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.SoftwareVersion >= Convert.ToSingle(3) Then
                        If parameterSet.Length >= 202 Then
                            Return Convert.ToInt32(parameterSet(201))
                        Else
                            Throw New InsufficientMemoryException("The raw data array is not big enough to assign the parameter EFlex.")
                        End If
                    End If
                ' Gated on RCI protocol version 1 or higher. A length of 210 covers both bytes 208
                ' and 209 of the two-byte read; with protocol 0 the result is 0 from the end of
                ' the property.
                Case APC_Entry_ID.PARA_MaxBurst
                    If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.RCIprotocolVersion >= 1 Then
                        If parameterSet.Length >= 210 Then
                            Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 208))
                        Else
                            Throw New InsufficientMemoryException("The raw data array is not big enough to assign the parameter EFlex.")
                        End If
                    End If
                ' The two-byte read at 213 needs bytes 213 and 214, so the length must reach 215.
                Case APC_Entry_ID.PARA_MinBurst
                    If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.RCIprotocolVersion >= 1 Then
                        If parameterSet.Length >= 215 Then
                            Return Convert.ToInt32(BitConverter.ToUInt16(parameterSet, 213))
                        Else
                            Throw New InsufficientMemoryException("The raw data array is not big enough to assign the parameter EFlex.")
                        End If
                    End If
                ' Single byte at 217, so a length of 218 is the minimum.
                Case APC_Entry_ID.PARA_MaxTime
                    If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.RCIprotocolVersion >= 1 Then
                        If parameterSet.Length >= 218 Then
                            Return Convert.ToInt32(parameterSet(217))
                        Else
                            Throw New InsufficientMemoryException("The raw data array is not big enough to assign the parameter EFlex.")
                        End If
                    End If
                ' Single byte at 218; needs a length of at least 219.
                Case APC_Entry_ID.PARA_Increment
                    If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.RCIprotocolVersion >= 1 Then
                        If parameterSet.Length >= 219 Then
                            Return Convert.ToInt32(parameterSet(218))
                        Else
                            Throw New InsufficientMemoryException("The raw data array is not big enough to assign the parameter EFlex.")
                        End If
                    End If
                ' Single byte at 219; needs a length of at least 220.
                Case APC_Entry_ID.PARA_SilentThreshold
                    If ObdeRa.devicelog.DeviceModel.getInstance().CurrentDevice.RCIprotocolVersion >= 1 Then
                        If parameterSet.Length >= 220 Then
                            Return Convert.ToInt32(parameterSet(219))
                        Else
                            Throw New InsufficientMemoryException("The raw data array is not big enough to assign the parameter EFlex.")
                        End If
                    End If
                Case APC_Entry_ID.PARA_AutomaticEFlexControl
                    ' Only bit 7 of byte 157 is tested: 133 And 128 = 128 gives 1, while 127 And
                    ' 128 = 0 gives 0.
                    If Convert.ToByte(parameterSet(157) And 128) > 0 Then Return 1
                    Return 0
                Case APC_Entry_ID.PARA_BackupEndOfLife : Return Convert.ToInt32(parameterSet(177))
                ' Any ID without a case here throws a general Exception that names the enum value,
                ' so a newly added parameter ID fails loudly until it is mapped.
                Case Else
                    Throw New Exception("Couldn't assign the Enum: " & curParaID.ToString)
            End Select
            ' Reached only when a version-gated case skips its read, so callers get 0 and cannot
            ' tell it apart from a stored zero.
            Return 0
        End Get
    End Property


End Class
