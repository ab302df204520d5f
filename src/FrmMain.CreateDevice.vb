Option Strict Off
Option Explicit On

Imports ObdeRa.devicedef
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports log4net
Imports ObdeRa.DeviceActions
Imports ObdeRa.devicelog
Imports ObdeRa.Delegates

Partial Public Class FrmMain
    Inherits Form

    ''' <summary>
    ''' Chooses the driver for the identified device from its ID and, for some models, its software
    ''' version or processor type. It stores the driver in prDeviceHandle and hooks up its events
    ''' through addCurrentDeviceEvents. On return, either a handle exists and CurrentDevice holds
    ''' the clone, or both are Nothing and Online is False; Protokoll_PDA tells a PDA-protocol
    ''' device apart from an unknown one.
    ''' </summary>
    Public Sub CreateDevice(ByVal aDeviceIdentity As BreathDevice)
        ' Any exception, whether from the clone, a driver constructor or addCurrentDeviceEvents,
        ' ends in the Catch below, which puts the handle, current device and Online into the
        ' offline state.
        Try
            ' Online is set before the driver is chosen and set back to False below only when no
            ' driver is found, so every exit from the Select leaves it consistent with
            ' prDeviceHandle.
            Online = True
            prDeviceHandle = Nothing
            ' The handle and the PDA flag are cleared first so that nothing from an earlier device
            ' survives a model that matches no case.
            Protokoll_PDA = False
            If aDeviceIdentity IsNot Nothing Then
                ' All later tests, and the version handed to the driver, read CurrentDevice rather
                ' than the parameter. CType raises an exception if Clone returns something that is
                ' not a BreathDevice, and the Catch turns that into the offline state.
                DeviceModel.GetInstance.CurrentDevice = CType(aDeviceIdentity.Clone, BreathDevice)

                ' An ID that matches no case leaves prDeviceHandle Nothing, so the device is
                ' treated as unsupported below.
                Select Case DeviceModel.GetInstance.CurrentDevice.ID

                    ' AUTOTREND is the only ID in this Select whose driver depends on the software
                    ' version.
                    Case AcceptedDevices.AUTOTREND.ID
                        ' Cases are tested top to bottom and the first match wins, so ">= 1.7"
                        ' must stay first. Versions matching no case (for example 1.6, 1.306 or
                        ' anything below 1.3) leave the handle Nothing, and the device goes
                        ' offline.
                        Select Case DeviceModel.GetInstance.CurrentDevice.SoftwareVersion
                            ' For example 1.7 and 1.8 both take the 1700 driver.
                            Case Is >= 1.7
                                prDeviceHandle = New AutoTREND1700()
                            ' Both this range and the three listed versions below use the 1502
                            ' driver; only 1.501 has its own.
                            Case 1.505 To 1.599
                                prDeviceHandle = New AutoTREND1502()
                            Case 1.502, 1.503, 1.504
                                prDeviceHandle = New AutoTREND1502()
                            Case 1.501
                                prDeviceHandle = New AutoTREND1501()
                            Case 1.305
                                prDeviceHandle = New AutoTREND1305()
                            ' Two versions share the 1303 driver here, as 1.3 and 1.301 share the
                            ' 1300 driver further down.
                            Case 1.304, 1.303
                                prDeviceHandle = New AutoTREND1303()
                            Case 1.302
                                prDeviceHandle = New AutoTREND1302()
                            Case 1.301, 1.3
                                prDeviceHandle = New AutoTREND1300()

                        End Select
                    ' Unlike AUTOTREND, the following models get one driver each whatever their
                    ' software version, which still reaches the driver through PrSWVersion below.
                    Case AcceptedDevices.FLEXTREND.ID
                        prDeviceHandle = New FlexTREND1700()
                    Case AcceptedDevices.TREND_EVENT.ID
                        prDeviceHandle = New TRENDevent()
                    Case AcceptedDevices.POINT.ID
                        prDeviceHandle = New PointCPAP()
                    Case AcceptedDevices.POINTS20.ID
                        prDeviceHandle = New PointS20()


                    Case AcceptedDevices.VIVA2.ID
                        prDeviceHandle = New Viva2()
                    Case AcceptedDevices.PRISMA2.ID
                        prDeviceHandle = New PRISMA2()
                    Case AcceptedDevices.MELODY2.ID
                        prDeviceHandle = New MELODY2()


                    Case AcceptedDevices.VECTORETIAUTO.ID
                        prDeviceHandle = New VETHAuto()
                    Case AcceptedDevices.VECTORETIFLEX.ID
                        prDeviceHandle = New VETHFLEX()
                    Case AcceptedDevices.VECTORETIS20.ID
                        prDeviceHandle = New VETHS()
                    Case AcceptedDevices.VECTORETIST20.ID
                        prDeviceHandle = New VETHST20()
                    Case AcceptedDevices.VECTORETIST30.ID
                        prDeviceHandle = New VETHST30()


                    Case AcceptedDevices.CARATETIAUTO.ID
                        prDeviceHandle = New CaratAuto()
                    Case AcceptedDevices.CARATETIFLEX.ID
                        prDeviceHandle = New CaratFlex()
                    Case AcceptedDevices.CARATETIS20.ID
                        prDeviceHandle = New CaratS20()
                    Case AcceptedDevices.CARATETIST20.ID
                        prDeviceHandle = New CaratST20()
                    Case AcceptedDevices.CARATETIST30.ID
                        prDeviceHandle = New CaratST30()


                    Case AcceptedDevices.VECTORETAUTO.ID
                        prDeviceHandle = New VETAuto()
                    Case AcceptedDevices.VECTORETFLEX.ID
                        prDeviceHandle = New VETFLEX()
                    Case AcceptedDevices.VECTORETS20.ID
                        prDeviceHandle = New VETS()
                    Case AcceptedDevices.VECTORETST20.ID
                        prDeviceHandle = New VETST20()
                    Case AcceptedDevices.VECTORETST30.ID
                        prDeviceHandle = New VETST30()


                    ' Paired IDs share one driver, so adding a model to an existing family only
                    ' needs its ID added to the Case list.
                    Case AcceptedDevices.TREND2AUTO.ID, AcceptedDevices.ATMOIVORYAUTO.ID
                        prDeviceHandle = New Trend2Auto()
                    Case AcceptedDevices.TREND2FLEX.ID, AcceptedDevices.ATMOIVORYFLEX.ID
                        prDeviceHandle = New Trend2Flex()
                    Case AcceptedDevices.TREND2S20.ID, AcceptedDevices.ATMOIVORYS20.ID
                        prDeviceHandle = New Trend2S20()
                    Case AcceptedDevices.TREND2ST20.ID, AcceptedDevices.ATMOIVORYST20.ID
                        prDeviceHandle = New Trend2ST20()
                    Case AcceptedDevices.TREND2ST30.ID, AcceptedDevices.ATMOIVORYST30.ID
                        prDeviceHandle = New Trend2ST30()


                    Case AcceptedDevices.VIVA4FLEX.ID
                        prDeviceHandle = New Viva4Flex()
                    Case AcceptedDevices.VIVA4AUTO.ID
                        prDeviceHandle = New Viva4Auto()


                    Case AcceptedDevices.PRISMA4S20.ID
                        prDeviceHandle = New Prisma4S20()


                    Case AcceptedDevices.MELODY4ST20.ID
                        prDeviceHandle = New Melody4ST20()
                    Case AcceptedDevices.MELODY4ST30.ID
                        prDeviceHandle = New Melody4ST30()


                    Case AcceptedDevices.ICARATETIAUTO.ID
                        prDeviceHandle = New ICaratAuto()
                    Case AcceptedDevices.ICARATETIS20.ID
                        prDeviceHandle = New ICaratS20()
                    Case AcceptedDevices.ICARATETIST20.ID
                        prDeviceHandle = New ICaratST20()
                    Case AcceptedDevices.ICARATETIST30.ID
                        prDeviceHandle = New ICaratST30()

                    ' The CARA IDs are kept apart from the POINT2 groups and each get their own
                    ' driver.
                    Case AcceptedDevices.POINT2AUTOCPAP.ID, AcceptedDevices.ATMOVITALAUTOCPAP.ID
                        prDeviceHandle = New Point2AutoCPAP()
                    Case AcceptedDevices.CARAAUTOCPAP.ID
                        prDeviceHandle = New CARAAutoCPAP()
                    Case AcceptedDevices.POINT2CPAP.ID, AcceptedDevices.PRUEFENPOINT2.ID, AcceptedDevices.ATMOVITALCPAP.ID
                        prDeviceHandle = New Point2CPAP()
                    Case AcceptedDevices.CARACPAP.ID
                        prDeviceHandle = New CARACPAP()
                    ' Six IDs, covering the S20, ST20 and ST25 variants under both names, all get
                    ' the ST20 driver, so a new variant of this group only needs its ID added
                    ' here.
                    Case AcceptedDevices.POINT2ST20.ID, AcceptedDevices.ATMOVITALST20.ID, AcceptedDevices.ATMOVITALS20.ID, AcceptedDevices.POINT2S20.ID, AcceptedDevices.POINT2ST25.ID, AcceptedDevices.ATMOVITALST25.ID
                        prDeviceHandle = New Point2ST20()

                    Case AcceptedDevices.CALYPSO.ID
                        prDeviceHandle = New Calypso()
                    Case AcceptedDevices.TRENDLIFE.ID
                        prDeviceHandle = New TRENDlife()

                        '*********ATMEL AND MOTOROLA************

                    Case AcceptedDevices.VIVA.ID
                        ' Processor types other than Atmel and Motorola get no driver here, as in
                        ' the MELODY, PRISMA and MONOLEVEL cases.
                        If (DeviceModel.GetInstance.CurrentDevice.ProcessorType = ProcessorType.Atmel) Then
                            ' Only a version equal to 4.8 takes the PDA path; any other Atmel
                            ' version, for example 4.7 or 4.9, gets the VivaATMEL driver.
                            If (DeviceModel.GetInstance.CurrentDevice.SoftwareVersion = Convert.ToSingle(4.8)) Then
                                ' Devices flagged for the PDA protocol get no handle, so the check
                                ' below also clears CurrentDevice and sets Online to False.
                                ' Callers must read Protokoll_PDA to tell this apart from an
                                ' unsupported device.
                                Protokoll_PDA = True
                            Else
                                prDeviceHandle = New VivaATMEL()
                            End If

                        ElseIf (DeviceModel.GetInstance.CurrentDevice.ProcessorType = ProcessorType.Motorola) Then
                            prDeviceHandle = New Viva()
                        End If

                    ' Unlike VIVA, an Atmel MELODY is flagged for the PDA protocol whatever its
                    ' software version, and so is an Atmel PRISMA below.
                    Case AcceptedDevices.MELODY.ID
                        If (DeviceModel.GetInstance.CurrentDevice.ProcessorType = ProcessorType.Atmel) Then
                            Protokoll_PDA = True
                        ElseIf (DeviceModel.GetInstance.CurrentDevice.ProcessorType = ProcessorType.Motorola) Then
                            prDeviceHandle = New Melody()
                        End If

                    Case AcceptedDevices.PRISMA.ID
                        If (DeviceModel.GetInstance.CurrentDevice.ProcessorType = ProcessorType.Atmel) Then
                            Protokoll_PDA = True
                        ElseIf (DeviceModel.GetInstance.CurrentDevice.ProcessorType = ProcessorType.Motorola) Then
                            prDeviceHandle = New Prisma()
                        End If

                    ' MONOLEVEL never sets the PDA flag: both processor types get a driver of
                    ' their own.
                    Case AcceptedDevices.MONOLEVEL.ID
                        If (DeviceModel.GetInstance.CurrentDevice.ProcessorType = ProcessorType.Motorola) Then
                            prDeviceHandle = New Trend200()
                        ElseIf (DeviceModel.GetInstance.CurrentDevice.ProcessorType = ProcessorType.Atmel) Then
                            prDeviceHandle = New Trend200ATMEL()
                        End If

                    ' The BILEVEL models below take neither processor type nor version into
                    ' account.
                    Case AcceptedDevices.BILEVEL.ID
                        prDeviceHandle = New Trend300()

                    Case AcceptedDevices.BILEVELST20.ID
                        prDeviceHandle = New BiLevelST20()

                    Case AcceptedDevices.BILEVELST25.ID
                        prDeviceHandle = New BiLevelST25()

                    Case AcceptedDevices.BILEVELST33.ID
                        prDeviceHandle = New BiLevelST33()
                End Select
            End If

            ' The driver takes its software version from the cloned device, which is the same
            ' value the version cases above tested.
            If (prDeviceHandle IsNot Nothing) Then
                prDeviceHandle.PrSWVersion = DeviceModel.GetInstance.CurrentDevice.SoftwareVersion
            Else
                ' This also covers a Nothing aDeviceIdentity, since no case ran and the handle is
                ' still Nothing.
                DeviceModel.GetInstance.CurrentDevice = Nothing
                Online = False
            End If
            ' This is called even when prDeviceHandle is Nothing.
            addCurrentDeviceEvents(prDeviceHandle)
        Catch ex As Exception
            ' ex.ToString already holds the exception type, message and stack trace.
            log.Error("error in Method: createDevice" & ex.ToString)
            ' Protokoll_PDA is not reset here, so it keeps whatever value it had when the
            ' exception was raised, and addCurrentDeviceEvents is not called for the cleared
            ' handle.
            prDeviceHandle = Nothing
            DeviceModel.GetInstance.CurrentDevice = Nothing
            Online = False
        End Try
    End Sub

    Public Function GetProductVersion() As String
        ' A missing version also yields an empty string, so callers see one result for both
        ' failures.
        If Application.ProductVersion Is Nothing Then
            Return String.Empty
        End If
        ' Splits on dots only and keeps empty parts, so 1..2.3 still yields four parts and becomes
        ' 1..23.
        Dim lstrVersionNumber() As String = Application.ProductVersion.Split(New [Char]() {"."c})
        Dim strAufbereiteteVersion As String = String.Empty

        ' Exactly four parts are needed; 1.2.3 or 1.2.3.4.5 give an empty result.
        If lstrVersionNumber.Length = 4 Then
            strAufbereiteteVersion = lstrVersionNumber(0) & "." & lstrVersionNumber(1) & "." & lstrVersionNumber(2) & lstrVersionNumber(3)
        End If

        ' Empty here means the version had the wrong number of parts or was missing, not that the
        ' result is a valid short version.
        Return strAufbereiteteVersion
    End Function

End Class
