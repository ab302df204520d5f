' Builds the device settings page of a printout. A read-only property picks an ordered list of
' settings parameters for the current device, based on its ID, software version, processor type,
' selected mode and protocol. The print routine walks that list and asks a helper for each entry's
' caption and value, read from the settings form. It lays them out as caption/value label pairs in
' two column pairs, then paints them and adds date and signature. The property rebuilds its whole
' lookup table on every read, so the list always matches the device that is current at that
' moment. With no device, an unmapped device or an error while building, it yields Nothing and the
' page gets no parameter rows.
Imports System.Text

Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports ObdeRa.printerdef

Partial Public Class Printer
    Partial Public Class Printsession
        ''' <summary>
        ''' Ist die Reihenfolge der auszudruckenden geräteabhängigen Parameter
        ''' </summary>
        Private ReadOnly Property PrintingOfDeviceSpecificParameters() As ArrayList
            Get
                ' Any exception while building the table is logged by the Catch below and turns
                ' into a Nothing result instead of reaching the print routine. This includes a
                ' duplicate key in Hashtable.Add.
                Try
                    ' Without a current device there is nothing to look up, so the Else branch
                    ' returns Nothing; the print routine then skips the parameter loop.
                    If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                        ' Taken once so that most conditions below test the same device object;
                        ' the Atemstatus and efficiency checks still read CurrentDevice through
                        ' the singleton.
                        Dim currentDevice As BreathDevice = DeviceModel.getInstance.CurrentDevice

                        ' The order of Add calls is the print order: entry 0 is printed first, at
                        ' the top of the left column pair. modePara is VIVA's own list and also
                        ' the source that specificPara_1 is cloned from.
                        Dim modePara As New ArrayList
                        ' jedes Gerät hat einen Modus (Modus)
                        modePara.Add(Printsession.PrintDeviceParameters.Modus)

                        ' Sprache is inserted only for versions in the closed range 4 to 4.6. For
                        ' example, 4.3 prints Modus, Sprache, Menueart; 3.9 or 4.7 go straight
                        ' from Modus to Menueart. Both sides of And are evaluated, which has no
                        ' effect here.
                        If ((currentDevice.SoftwareVersion >= 4) And (currentDevice.SoftwareVersion <= 4.6F)) Then
                            modePara.Add(Printsession.PrintDeviceParameters.Sprache)
                        End If
                        modePara.Add(Printsession.PrintDeviceParameters.Menueart)
                        modePara.Add(Printsession.PrintDeviceParameters.Pincode)
                        modePara.Add(Printsession.PrintDeviceParameters.AnzeigeHelligkeit)
                        modePara.Add(Printsession.PrintDeviceParameters.Softstartzeit)
                        modePara.Add(Printsession.PrintDeviceParameters.Maskentest)
                        modePara.Add(Printsession.PrintDeviceParameters.AutomatikEinAus)
                        modePara.Add(Printsession.PrintDeviceParameters.Maskenalarm)
                        modePara.Add(Printsession.PrintDeviceParameters.Alarmverzoegerung)
                        modePara.Add(Printsession.PrintDeviceParameters.Druckdifferenz)


                        ' ArrayList.Clone gives a separate list holding the same entries. The
                        ' additions and the Remove below therefore change only specificPara_1, and
                        ' modePara for VIVA stays as built. The New ArrayList on this line is
                        ' replaced by the clone on the next.
                        Dim specificPara_1 As New ArrayList
                        specificPara_1 = CType(modePara.Clone(), ArrayList)
                        'Monolevel (Trend)
                        If (currentDevice.ProcessorType <> ProcessorType.Atmel) Then
                            ' Non-Atmel processors get menu scrolling and pressure display
                            ' appended after Druckdifferenz; Atmel ones lose the brightness row
                            ' instead. From modePara's 10 entries (11 with Sprache), MONOLEVEL
                            ' prints 12 or 13 rows on non-Atmel and 9 or 10 on Atmel.
                            specificPara_1.Add(Printsession.PrintDeviceParameters.MenueScrollingOnOff)
                            specificPara_1.Add(Printsession.PrintDeviceParameters.Druckanzeige)
                        Else
                            'Atmels verfügen nicht über eine helligkeitsanzeige
                            specificPara_1.Remove(Printsession.PrintDeviceParameters.AnzeigeHelligkeit)
                        End If

                        ' A short four-row list shared by TRENDLIFE and CALYPSO, with no version
                        ' or processor condition.
                        Dim specificPara_2 As New ArrayList
                        specificPara_2.Add(Printsession.PrintDeviceParameters.Modus)
                        specificPara_2.Add(Printsession.PrintDeviceParameters.AutomatikEinAus)
                        specificPara_2.Add(Printsession.PrintDeviceParameters.Pincode)
                        specificPara_2.Add(Printsession.PrintDeviceParameters.Softstartzeit)

                        'Device: Viva
                        Dim specificPara_4 As New ArrayList
                        ' Fourteen fixed rows used by VIVA2 and, through the clone in
                        ' specificPara_8, by PRISMA2 and MELODY2.
                        specificPara_4.Add(Printsession.PrintDeviceParameters.Modus)
                        specificPara_4.Add(Printsession.PrintDeviceParameters.Sprache)
                        specificPara_4.Add(Printsession.PrintDeviceParameters.PincodeEinAus)
                        specificPara_4.Add(Printsession.PrintDeviceParameters.Pincode)
                        specificPara_4.Add(Printsession.PrintDeviceParameters.Menueart)
                        specificPara_4.Add(Printsession.PrintDeviceParameters.Softstartzeit)
                        specificPara_4.Add(Printsession.PrintDeviceParameters.Maskentest)
                        specificPara_4.Add(Printsession.PrintDeviceParameters.AutomatikEinAus)
                        specificPara_4.Add(Printsession.PrintDeviceParameters.DruckschwelleEin)
                        specificPara_4.Add(Printsession.PrintDeviceParameters.DruckschwelleAus)
                        specificPara_4.Add(Printsession.PrintDeviceParameters.Automatikverzoegerung)
                        specificPara_4.Add(Printsession.PrintDeviceParameters.Maskenalarm)
                        specificPara_4.Add(Printsession.PrintDeviceParameters.Alarmverzoegerung)
                        specificPara_4.Add(Printsession.PrintDeviceParameters.Druckdifferenz)

                        Dim specificPara_3 As New ArrayList
                        ' Used by POINT and POINTS20. Two rows depend on the software version, so
                        ' the list has 17 entries below version 2 and 15 from version 2 upward.
                        With specificPara_3

                            'Device: Point, Point S20

                            .Add(Printsession.PrintDeviceParameters.Modus)
                            .Add(Printsession.PrintDeviceParameters.Sprache)
                            .Add(Printsession.PrintDeviceParameters.PincodeEinAus)
                            .Add(Printsession.PrintDeviceParameters.Pincode)
                            .Add(Printsession.PrintDeviceParameters.Softstartzeit)
                            .Add(Printsession.PrintDeviceParameters.AnfangsdruckSoftstart)
                            .Add(Printsession.PrintDeviceParameters.Maskentest)
                            .Add(Printsession.PrintDeviceParameters.AutomatikEinAus)
                            .Add(Printsession.PrintDeviceParameters.DruckschwelleEin)

                            'bei neuerer Software sind die Prexura und die Viva gleich, das Druckschwelle aus wird HIER nur Point und S20 benötigt
                            If currentDevice.SoftwareVersion < 2 Then
                                ' Below version 2 the off-threshold row directly follows the
                                ' on-threshold row; from 2 upward it is left out entirely.
                                .Add(Printsession.PrintDeviceParameters.DruckschwelleAus)
                            End If

                            .Add(Printsession.PrintDeviceParameters.Automatikverzoegerung)
                            .Add(Printsession.PrintDeviceParameters.Maskenalarm)
                            .Add(Printsession.PrintDeviceParameters.Alarmverzoegerung)

                            'bei neuerer Software sind die Prexura und die VivaS20 gleich, das Druckdifferenz wird HIER nur Point und S20 benötigt
                            If currentDevice.SoftwareVersion < 2 Then
                                ' Same version limit as above: at 1.9 Druckdifferenz sits between
                                ' Alarmverzoegerung and Menueart, at 2.0 Alarmverzoegerung is
                                ' followed directly by Menueart.
                                .Add(Printsession.PrintDeviceParameters.Druckdifferenz)
                            End If
                            ' Menu type, pressure unit and brightness close this list, unlike the
                            ' other lists, where the mode and display rows come first.
                            .Add(Printsession.PrintDeviceParameters.Menueart)
                            .Add(Printsession.PrintDeviceParameters.Druckeinheit)


                            .Add(Printsession.PrintDeviceParameters.AnzeigeHelligkeit)

                        End With

                        Dim specificPara_5 As New ArrayList

                        'Device AutoPoint
                        With specificPara_5

                            ' Shared by the Point2, Cara and AtmoVital IDs mapped below. It opens
                            ' with the display rows (mode, language, menu, unit, brightness)
                            ' before the therapy rows.
                            .Add(Printsession.PrintDeviceParameters.Modus)
                            .Add(Printsession.PrintDeviceParameters.Sprache)
                            .Add(Printsession.PrintDeviceParameters.Menueart)
                            .Add(Printsession.PrintDeviceParameters.Druckeinheit)
                            .Add(Printsession.PrintDeviceParameters.AnzeigeHelligkeit)

                            ' The six IDs tested here are exactly the S20, ST20 and ST25 IDs
                            ' mapped to this list below. The seven CPAP-type IDs also mapped to it
                            ' print without the AutomatikAktivieren row.
                            If currentDevice.ID = devicedef.AcceptedDevices.POINT2ST20.ID _
                            Or currentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST20.ID _
                            Or currentDevice.ID = devicedef.AcceptedDevices.ATMOVITALS20.ID _
                            Or currentDevice.ID = devicedef.AcceptedDevices.POINT2S20.ID _
                            Or currentDevice.ID = devicedef.AcceptedDevices.POINT2ST25.ID _
                            Or currentDevice.ID = devicedef.AcceptedDevices.ATMOVITALST25.ID Then

                                .Add(Printsession.PrintDeviceParameters.AutomatikAktivieren)
                            End If

                            ' Automatic on/off, its delay and the breath volume follow the
                            ' optional activation row, so AutomatikAktivieren, when present, is
                            ' always printed just before them.
                            .Add(Printsession.PrintDeviceParameters.AutomatikEinAus)
                            .Add(Printsession.PrintDeviceParameters.Automatikverzoegerung)
                            .Add(Printsession.PrintDeviceParameters.Atemzugvolumen)
                            .Add(Printsession.PrintDeviceParameters.PincodeEinAus)
                            .Add(Printsession.PrintDeviceParameters.Pincode)
                            .Add(Printsession.PrintDeviceParameters.Softstartzeit)
                            .Add(Printsession.PrintDeviceParameters.AnfangsdruckSoftstart)
                            .Add(Printsession.PrintDeviceParameters.Maskentest)
                            .Add(Printsession.PrintDeviceParameters.Maskenalarm)
                            .Add(Printsession.PrintDeviceParameters.Alarmverzoegerung)


                        End With


                        Dim specificPara_6 As New ArrayList
                        With specificPara_6
                            ' FLEXTREND's list and the source of specificPara_7 for AUTOTREND and
                            ' TREND_EVENT: fifteen rows with no conditions.
                            .Add(Printsession.PrintDeviceParameters.Modus)
                            .Add(Printsession.PrintDeviceParameters.Sprache)
                            .Add(Printsession.PrintDeviceParameters.PincodeEinAus)
                            .Add(Printsession.PrintDeviceParameters.Pincode)
                            .Add(Printsession.PrintDeviceParameters.Softstartzeit)
                            .Add(Printsession.PrintDeviceParameters.AnfangsdruckSoftstart)
                            .Add(Printsession.PrintDeviceParameters.Maskentest)
                            .Add(Printsession.PrintDeviceParameters.AutomatikEinAus)
                            .Add(Printsession.PrintDeviceParameters.DruckschwelleEin)
                            .Add(Printsession.PrintDeviceParameters.DruckschwelleAus)
                            .Add(Printsession.PrintDeviceParameters.Automatikverzoegerung)
                            .Add(Printsession.PrintDeviceParameters.Maskenalarm)
                            .Add(Printsession.PrintDeviceParameters.Alarmverzoegerung)
                            .Add(Printsession.PrintDeviceParameters.Druckdifferenz)
                            .Add(Printsession.PrintDeviceParameters.Menueart)
                        End With

                        '(TREND)
                        Dim specificPara_7 As New ArrayList
                        ' A clone, so FLEXTREND and the two trend IDs get equal but separate list
                        ' objects; the New ArrayList above it is replaced at once.
                        specificPara_7 = CType(specificPara_6.Clone(), ArrayList)

                        Dim specificPara_8 As New ArrayList
                        ' PRISMA2 and MELODY2 get a copy of the VIVA2 rows; later changes to
                        ' specificPara_4 would not reach this copy.
                        specificPara_8 = CType(specificPara_4.Clone(), ArrayList)

                        Dim specificPara_9 As New ArrayList
                        With specificPara_9
                            ' The largest list, shared by the Auto, Flex, S20/ST20 and ST30
                            ' families. Rows are switched by device ID, selected mode, software
                            ' version and protocol, always for the current device only.
                            .Add(Printsession.PrintDeviceParameters.Modus)
                            .Add(Printsession.PrintDeviceParameters.Sprache)
                            ' The two PIN rows are omitted for the four VECTORET IDs named here
                            ' (Auto, Flex, S20, ST20); every other device using this list prints
                            ' them.
                            If Not (currentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID Or currentDevice.ID = devicedef.AcceptedDevices.VECTORETFLEX.ID Or currentDevice.ID = devicedef.AcceptedDevices.VECTORETS20.ID Or currentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID) Then
                                .Add(Printsession.PrintDeviceParameters.PincodeEinAus)
                                .Add(Printsession.PrintDeviceParameters.Pincode)
                            End If
                            .Add(Printsession.PrintDeviceParameters.Druckeinheit)
                            .Add(Printsession.PrintDeviceParameters.AnzeigeHelligkeit)

                            ' The pressure ramp row appears only when the selected mode equals the
                            ' CPAP, APAP or FPAP mode value; in any BiPAP mode it is absent.
                            If (currentDevice.selectedMode = devicedef.DeviceMode.CPAP.Value) Or (currentDevice.selectedMode = devicedef.DeviceMode.APAP.Value) Or (currentDevice.selectedMode = devicedef.DeviceMode.FPAP.Value) Then
                                .Add(Printsession.PrintDeviceParameters.Druckrampe)
                            End If


                            .Add(Printsession.PrintDeviceParameters.Softstartzeit)
                            .Add(Printsession.PrintDeviceParameters.AnfangsdruckSoftstart)
                            .Add(Printsession.PrintDeviceParameters.Maskentest)

                            ' Only the listed ST20 and ST30 IDs get the activation row. It is
                            ' placed before AutomatikEinAus, matching its position in
                            ' specificPara_5.
                            If (currentDevice.ID = devicedef.AcceptedDevices.VECTORETST20.ID Or currentDevice.ID = devicedef.AcceptedDevices.CARATETIST20.ID Or currentDevice.ID = devicedef.AcceptedDevices.VECTORETIST20.ID Or currentDevice.ID = devicedef.AcceptedDevices.TREND2ST20.ID Or currentDevice.ID = devicedef.AcceptedDevices.MELODY4ST20.ID Or currentDevice.ID = devicedef.AcceptedDevices.ATMOIVORYST20.ID Or currentDevice.ID = devicedef.AcceptedDevices.ICARATETIST20.ID Or currentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID Or currentDevice.ID = devicedef.AcceptedDevices.CARATETIST30.ID Or currentDevice.ID = devicedef.AcceptedDevices.VECTORETIST30.ID Or currentDevice.ID = devicedef.AcceptedDevices.TREND2ST30.ID Or currentDevice.ID = devicedef.AcceptedDevices.MELODY4ST30.ID Or currentDevice.ID = devicedef.AcceptedDevices.ICARATETIST30.ID Or currentDevice.ID = devicedef.AcceptedDevices.ATMOIVORYST30.ID) Then
                                .Add(Printsession.PrintDeviceParameters.AutomatikAktivieren)
                            End If

                            .Add(Printsession.PrintDeviceParameters.AutomatikEinAus)
                            .Add(Printsession.PrintDeviceParameters.DruckschwelleEin)
                            .Add(Printsession.PrintDeviceParameters.DruckschwelleAus)
                            .Add(Printsession.PrintDeviceParameters.Automatikverzoegerung)
                            .Add(Printsession.PrintDeviceParameters.Maskenalarm)
                            .Add(Printsession.PrintDeviceParameters.Alarmverzoegerung)
                            .Add(Printsession.PrintDeviceParameters.Druckdifferenz)
                            .Add(Printsession.PrintDeviceParameters.Heizstufe)

                            ' Maskentyp needs both an Auto ID from this list and version 1.77 or
                            ' higher. For example, VIVA4AUTO at 1.80 prints it and at 1.76 does
                            ' not. Flex and S20 devices never get it, whatever their version.
                            If (currentDevice.ID = devicedef.AcceptedDevices.VECTORETAUTO.ID Or currentDevice.ID = devicedef.AcceptedDevices.CARATETIAUTO.ID Or currentDevice.ID = devicedef.AcceptedDevices.TREND2AUTO.ID Or currentDevice.ID = devicedef.AcceptedDevices.ICARATETIAUTO.ID Or currentDevice.ID = devicedef.AcceptedDevices.VECTORETIAUTO.ID Or currentDevice.ID = devicedef.AcceptedDevices.VIVA4AUTO.ID Or currentDevice.ID = devicedef.AcceptedDevices.ATMOIVORYAUTO.ID) Then
                                If currentDevice.SoftwareVersion >= 1.77F Then
                                    .Add(Printsession.PrintDeviceParameters.Maskentyp)
                                End If
                            End If

                            ' Breath status needs version 2.13 or higher and a device that does
                            ' not use the CI protocol.
                            If currentDevice.SoftwareVersion >= 2.13F And Not DeviceModel.getInstance.CurrentDevice.IsCIProtocoll Then
                                .Add(Printsession.PrintDeviceParameters.Atemstatus)
                            End If

                            ' One version step above the previous check: 2.13 prints breath status
                            ' only, while 2.14 and higher print both breath status and the
                            ' efficiency data row.
                            If currentDevice.SoftwareVersion >= 2.14F And Not DeviceModel.getInstance.CurrentDevice.IsCIProtocoll Then
                                .Add(Printsession.PrintDeviceParameters.AnzeigeEffizienzdaten)
                            End If

                            'Vierstufige Geräte
                            If (currentDevice.ID = devicedef.AcceptedDevices.VECTORETST30.ID Or currentDevice.ID = devicedef.AcceptedDevices.CARATETIST30.ID Or currentDevice.ID = devicedef.AcceptedDevices.VECTORETIST30.ID Or currentDevice.ID = devicedef.AcceptedDevices.TREND2ST30.ID Or currentDevice.ID = devicedef.AcceptedDevices.MELODY4ST30.ID Or currentDevice.ID = devicedef.AcceptedDevices.ICARATETIST30.ID Or currentDevice.ID = devicedef.AcceptedDevices.ATMOIVORYST30.ID) Then

                                ' For the seven ST30 IDs, the air outlet and low volume alarm rows
                                ' are printed only in the BiPAP ST, T or S mode.
                                If (currentDevice.selectedMode = devicedef.DeviceMode.BIPAPST.Value) Or (currentDevice.selectedMode = devicedef.DeviceMode.BIPAPT.Value) Or (currentDevice.selectedMode = devicedef.DeviceMode.BIPAPS.Value) Then
                                    .Add(Printsession.PrintDeviceParameters.AlarmGeringerLuftauslass)
                                    .Add(Printsession.PrintDeviceParameters.AlarmNiedrigesVolumen)

                                    ' The apnea alarm row additionally needs S mode and a saved
                                    ' SafetyFrequency value of 0 in the device handle's
                                    ' parameters. The devicePara lookup runs in all three BiPAP
                                    ' modes, because And does not short-circuit.
                                    If ((currentDevice.selectedMode = devicedef.DeviceMode.BIPAPS.Value) And prDeviceHandle.devicePara(ParaNames.SafetyFrequency).Saved = 0) Then
                                        .Add(Printsession.PrintDeviceParameters.AlarmApnoe)
                                    End If
                                End If

                            End If

                        End With

                        'Device CPAP Vivafamilie, Melodyfamilie, Prismafamilie
                        Dim specificPara_10 As New ArrayList
                        With specificPara_10

                            ' Never mapped itself. It is only the common base that specificPara_11
                            ' to specificPara_14 are cloned from before their version-dependent
                            ' rows are appended.
                            .Add(Printsession.PrintDeviceParameters.Modus)
                            .Add(Printsession.PrintDeviceParameters.Menueart)

                            .Add(Printsession.PrintDeviceParameters.Pincode)
                            .Add(Printsession.PrintDeviceParameters.Softstartzeit)
                            .Add(Printsession.PrintDeviceParameters.Maskentest)
                            .Add(Printsession.PrintDeviceParameters.AnzeigeHelligkeit)
                            .Add(Printsession.PrintDeviceParameters.MenueScrollingOnOff)

                            .Add(Printsession.PrintDeviceParameters.AutomatikEinAus)
                            .Add(Printsession.PrintDeviceParameters.Maskenalarm)
                            .Add(Printsession.PrintDeviceParameters.Alarmverzoegerung)

                            .Add(Printsession.PrintDeviceParameters.Druckdifferenz)

                        End With


                        Dim specificPara_11 As New ArrayList
                        specificPara_11 = CType(specificPara_10.Clone(), ArrayList)
                        ' BILEVELST33: Sprache for 6 to 6.6 and Heizungsanzeige for 6 to 6.2, both
                        ' appended after Druckdifferenz. For example, 6.1 gets both rows, 6.4 only
                        ' Sprache, and 7 neither.
                        If ((currentDevice.SoftwareVersion >= 6) And (currentDevice.SoftwareVersion <= 6.6F)) Then
                            specificPara_11.Add(Printsession.PrintDeviceParameters.Sprache)
                        End If
                        If ((currentDevice.SoftwareVersion >= 6) And (currentDevice.SoftwareVersion <= 6.2F)) Then
                            specificPara_11.Add(Printsession.PrintDeviceParameters.Heizungsanzeige)
                        End If

                        Dim specificPara_12 As New ArrayList
                        specificPara_12 = CType(specificPara_10.Clone(), ArrayList)
                        ' BILEVELST25 gets Sprache only when the version equals 7 exactly; 7.1 or
                        ' 6.9 print without it.
                        If (currentDevice.SoftwareVersion = 7) Then
                            specificPara_12.Add(Printsession.PrintDeviceParameters.Sprache)
                        End If

                        Dim specificPara_13 As New ArrayList
                        specificPara_13 = CType(specificPara_10.Clone(), ArrayList)
                        ' MELODY and BILEVELST20: Sprache for 5.1 to 5.5, Heizungsanzeige for 5.1
                        ' to 5.2. Druckanzeige is appended last whatever the version.
                        If ((currentDevice.SoftwareVersion >= 5.1F) And (currentDevice.SoftwareVersion <= 5.5F)) Then
                            specificPara_13.Add(Printsession.PrintDeviceParameters.Sprache)
                        End If
                        If ((currentDevice.SoftwareVersion >= 5.1F) And (currentDevice.SoftwareVersion <= 5.2F)) Then
                            specificPara_13.Add(Printsession.PrintDeviceParameters.Heizungsanzeige)
                        End If
                        specificPara_13.Add(Printsession.PrintDeviceParameters.Druckanzeige)

                        Dim specificPara_14 As New ArrayList
                        specificPara_14 = CType(specificPara_10.Clone(), ArrayList)
                        ' BILEVEL and PRISMA follow the same pattern with ranges 4 to 4.6 for
                        ' Sprache and 4 to 4.4 for Heizungsanzeige; Druckanzeige again comes last
                        ' unconditionally.
                        If ((currentDevice.SoftwareVersion >= 4) And (currentDevice.SoftwareVersion <= 4.6F)) Then
                            specificPara_14.Add(Printsession.PrintDeviceParameters.Sprache)
                        End If
                        If ((currentDevice.SoftwareVersion >= 4) And (currentDevice.SoftwareVersion <= 4.4F)) Then
                            specificPara_14.Add(Printsession.PrintDeviceParameters.Heizungsanzeige)
                        End If
                        specificPara_14.Add(Printsession.PrintDeviceParameters.Druckanzeige)

                        ' Maps device ID to parameter list. Several IDs share one list object,
                        ' which is harmless because only one list is returned per read and the
                        ' print routine only reads it. Hashtable.Add rejects a repeated key, so
                        ' every ID added below must be distinct or the Catch makes the whole
                        ' property return Nothing.
                        Dim result As New Hashtable

                        result.Add(devicedef.AcceptedDevices.AUTOTREND.ID, specificPara_7)
                        result.Add(devicedef.AcceptedDevices.TREND_EVENT.ID, specificPara_7)

                        result.Add(devicedef.AcceptedDevices.VECTORETIAUTO.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.VECTORETAUTO.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.CARATETIAUTO.ID, specificPara_9) 'Auto
                        result.Add(devicedef.AcceptedDevices.TREND2AUTO.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.VIVA4AUTO.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.ICARATETIAUTO.ID, specificPara_9) 'AUTO
                        result.Add(devicedef.AcceptedDevices.ATMOIVORYAUTO.ID, specificPara_9) 'Auto

                        result.Add(devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, specificPara_5)
                        result.Add(devicedef.AcceptedDevices.PRUEFENPOINT2.ID, specificPara_5)
                        result.Add(devicedef.AcceptedDevices.CARAAUTOCPAP.ID, specificPara_5)
                        result.Add(devicedef.AcceptedDevices.POINT2CPAP.ID, specificPara_5)
                        result.Add(devicedef.AcceptedDevices.CARACPAP.ID, specificPara_5)
                        result.Add(devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, specificPara_5)
                        result.Add(devicedef.AcceptedDevices.ATMOVITALCPAP.ID, specificPara_5)


                        result.Add(devicedef.AcceptedDevices.POINT2ST20.ID, specificPara_5)
                        result.Add(devicedef.AcceptedDevices.POINT2S20.ID, specificPara_5)

                        result.Add(devicedef.AcceptedDevices.POINT2ST25.ID, specificPara_5)

                        result.Add(devicedef.AcceptedDevices.ATMOVITALS20.ID, specificPara_5)
                        result.Add(devicedef.AcceptedDevices.ATMOVITALST20.ID, specificPara_5)
                        result.Add(devicedef.AcceptedDevices.ATMOVITALST25.ID, specificPara_5)


                        ' FLEXTREND gets specificPara_6 itself, while AUTOTREND and TREND_EVENT
                        ' get its clone.
                        result.Add(devicedef.AcceptedDevices.FLEXTREND.ID, specificPara_6)

                        result.Add(devicedef.AcceptedDevices.VECTORETIFLEX.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.VECTORETFLEX.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.CARATETIFLEX.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.TREND2FLEX.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.VIVA4FLEX.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.ATMOIVORYFLEX.ID, specificPara_9)

                        ' POINT and POINTS20 share the version-dependent Point list. VIVA2,
                        ' PRISMA2 and MELODY2 get the same rows as two separate lists.
                        result.Add(devicedef.AcceptedDevices.POINT.ID, specificPara_3)
                        result.Add(devicedef.AcceptedDevices.POINTS20.ID, specificPara_3)
                        result.Add(devicedef.AcceptedDevices.VIVA2.ID, specificPara_4)
                        result.Add(devicedef.AcceptedDevices.PRISMA2.ID, specificPara_8)
                        result.Add(devicedef.AcceptedDevices.MELODY2.ID, specificPara_8)

                        result.Add(devicedef.AcceptedDevices.VECTORETIS20.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.VECTORETIST20.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.VECTORETS20.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.VECTORETST20.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.CARATETIS20.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.CARATETIST20.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.TREND2S20.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.TREND2ST20.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.PRISMA4S20.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.MELODY4ST20.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.ICARATETIS20.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.ICARATETIST20.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.ATMOIVORYS20.ID, specificPara_9) 'S20
                        result.Add(devicedef.AcceptedDevices.ATMOIVORYST20.ID, specificPara_9) 'ST20

                        result.Add(devicedef.AcceptedDevices.VECTORETIST30.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.VECTORETST30.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.CARATETIST30.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.TREND2ST30.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.MELODY4ST30.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.ICARATETIST30.ID, specificPara_9)
                        result.Add(devicedef.AcceptedDevices.ATMOIVORYST30.ID, specificPara_9)


                        ' The BiLevel variants each take a different clone of specificPara_10, so
                        ' the current version selects the appended rows.
                        result.Add(devicedef.AcceptedDevices.MELODY.ID, specificPara_13)
                        result.Add(devicedef.AcceptedDevices.BILEVELST20.ID, specificPara_13)
                        result.Add(devicedef.AcceptedDevices.BILEVELST25.ID, specificPara_12)
                        result.Add(devicedef.AcceptedDevices.BILEVELST33.ID, specificPara_11)

                        ' MONOLEVEL is the only ID whose list depends on the processor type.
                        result.Add(devicedef.AcceptedDevices.MONOLEVEL.ID, specificPara_1)

                        result.Add(devicedef.AcceptedDevices.BILEVEL.ID, specificPara_14)
                        result.Add(devicedef.AcceptedDevices.PRISMA.ID, specificPara_14)

                        ' VIVA uses modePara directly; its rows therefore also depend on the 4 to
                        ' 4.6 language check at the top.
                        result.Add(devicedef.AcceptedDevices.VIVA.ID, modePara)
                        result.Add(devicedef.AcceptedDevices.TRENDLIFE.ID, specificPara_2)
                        result.Add(devicedef.AcceptedDevices.CALYPSO.ID, specificPara_2)


                        ' The indexer returns Nothing for an ID that was never added. An unmapped
                        ' device therefore yields Nothing, not an exception, and CType leaves
                        ' Nothing as Nothing.
                        Return CType(result(currentDevice.ID), ArrayList)

                    Else
                        Return Nothing
                    End If

                Catch exc As Exception
                    log.ErrorFormat("Error in Property: PriningOfDeviceSpecificParameters , " & exc.ToString, "PrinterModel.vb")
                    ' Same result as for a missing device, so the print routine cannot tell a
                    ' failure from an empty case; only the log shows it.
                    Return Nothing
                End Try
            End Get

        End Property

        ''' <summary>
        ''' Prints the device settings page: each parameter of PrintingOfDeviceSpecificParameters
        ''' with its caption and value as the settings view shows them, in two columns.
        ''' </summary>
        Private Sub printDocumentDeviceSettings(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            ' Unlike the list property, this routine logs and then rethrows, so the printing
            ' caller sees any failure while drawing the page.
            Try
                log.DebugFormat(">begin print device settings")

                ' The header row starts 15 units below the top of the content frame.
                Dim textStart As Single = m_ContentFrame.Y + 15

                ' The icon is 25 by 25 at the frame's left edge. The title starts 27 units right
                ' of the frame's X, which leaves a 2-unit gap after the icon, and 2 units lower.
                e.Graphics.DrawImage(getImage(ImageCollection.PicSettings), CSng(m_ContentFrame.X), textStart, 25.0F, 25.0F)
                e.Graphics.DrawString(m_FormMain.MnuLng(18), FontBig, Brushes.Black, m_ContentFrame.X + 27, textStart + 2)
                ' BlackPen is a shared object, so its width is raised by one only for the header
                ' rule and then restored. Without the restore, every later line drawn with it
                ' would be thicker.
                BlackPen.Width = BlackPen.Width + 1
                ' The rule runs across the full frame width 27 units below the header top, just
                ' under the 25-unit icon.
                e.Graphics.DrawLine(BlackPen, m_ContentFrame.X, textStart + 27, m_ContentFrame.Right, textStart + 27)
                BlackPen.Width = BlackPen.Width - 1

                ' The parameter blocks start 60 units below the frame top: 15 for the header plus
                ' 45.
                textStart += 45

                ' Four panels hold caption and value for the first half of the parameters, then
                ' caption and value for the second half; paintTextBlocks receives them in that
                ' order.
                Dim tbLeft As New FlowLayoutPanel
                tbLeft = initializeFlowLayoutPanel(tbLeft)
                Dim tbMiddle As New FlowLayoutPanel
                tbMiddle = initializeFlowLayoutPanel(tbMiddle)
                Dim tbMiddleRight As New FlowLayoutPanel
                tbMiddleRight = initializeFlowLayoutPanel(tbMiddleRight)
                Dim tbRight As New FlowLayoutPanel
                tbRight = initializeFlowLayoutPanel(tbRight)

                ' Read once, because each read of the property rebuilds the whole device table.
                Dim parameters As ArrayList = PrintingOfDeviceSpecificParameters
                If Not parameters Is Nothing Then
                    ' the first half goes to the left columns, the rest to the right ones
                    Dim leftCount As Integer = (parameters.Count + 1) \ 2
                    ' leftCount = (Count + 1) \ 2 rounds up. Fifteen parameters put indexes 0 to 7
                    ' on the left and 8 to 14 on the right; one parameter goes left only. An empty
                    ' list is never reached here, because Nothing skips the loop.
                    For i As Integer = 0 To parameters.Count - 1
                        ' These empty strings are what gets printed if getDeviceSettingTexts has
                        ' no case for the parameter.
                        Dim caption As String = ""
                        Dim value As String = ""
                        ' The list holds boxed enum values; CType unboxes them for the Select
                        ' Case. Caption and value come back through ByRef.
                        getDeviceSettingTexts(CType(parameters(i), PrintDeviceParameters), caption, value)
                        ' Caption and value of one parameter go into the paired panels at the same
                        ' index, so row n of a caption panel belongs to row n of its value panel.
                        If i < leftCount Then
                            tbLeft.Controls.Add(Me.createIndicationLabel(caption, 9.0F))
                            tbMiddle.Controls.Add(Me.createIndicationLabel(value, 9.0F))
                        Else
                            tbMiddleRight.Controls.Add(Me.createIndicationLabel(caption, 9.0F))
                            tbRight.Controls.Add(Me.createIndicationLabel(value, 9.0F))
                        End If
                    Next
                End If

                ' textStart is converted with CInt, which rounds to the nearest integer.
                Me.paintTextBlocks(e, tbLeft, tbMiddle, tbMiddleRight, tbRight, CInt(textStart))

                ' Date and signature are added after the blocks, just before the closing log line.
                writeDateAndSignature(e)
                log.DebugFormat("<end print device settings")
            Catch ex As Exception
                log.Error("error while print device settings ", ex)
                Throw
            End Try
        End Sub

        ''' <summary>
        ''' Caption and value text of one device parameter, read from the settings view. CI devices
        ''' show brightness, menu scrolling, pressure display and heating display in the controls
        ''' that RCI devices use for brightness, the automatic thresholds and the automatic delay.
        ''' </summary>
        Private Sub getDeviceSettingTexts(ByVal parameter As PrintDeviceParameters, ByRef caption As String, ByRef value As String)
            ' Every text comes from the controls of prFrmSettings. The page therefore shows what
            ' the settings form displays at print time, not values read from the device.
            Dim frm As FrmSettings = prFrmSettings
            ' The protocol decides which controls carry brightness and the automatic on/off value
            ' below.
            Dim isCI As Boolean = DeviceModel.getInstance.CurrentDevice.IsCIProtocoll
            ' Resource entries 18 and 19 of DeviceLng give the texts for checkbox-based rows; "On"
            ' and "Off" are passed as the last argument.
            Dim textOn As String = common.ResourceTools.getResourceString(m_FormMain.DeviceLng, 18, "On")
            Dim textOff As String = common.ResourceTools.getResourceString(m_FormMain.DeviceLng, 19, "Off")

            ' Each parameter that the list property can produce has a case here. Any other value
            ' leaves caption and value as the caller passed them.
            Select Case parameter
                Case PrintDeviceParameters.Modus
                    caption = frm.LblMode.Text : value = frm.CboMode.Text
                Case PrintDeviceParameters.Sprache
                    caption = frm.LblLanguage.Text : value = frm.CboLanguage.Text
                Case PrintDeviceParameters.Menueart
                    caption = frm.LblMenuType.Text : value = frm.CboMenuType.Text
                Case PrintDeviceParameters.Druckeinheit
                    caption = frm.LblUnit.Text : value = frm.CboUnit.Text
                Case PrintDeviceParameters.AnzeigeHelligkeit
                    ' For CI devices the brightness row reads the threshold controls. For other
                    ' devices it reads the heating controls.
                    If isCI Then
                        caption = frm.LblThreshold.Text : value = frm.CboThreshold.Text
                    Else
                        caption = frm.LblHeating.Text : value = frm.CboHeating.Text
                    End If
                Case PrintDeviceParameters.Druckrampe
                    caption = frm.LblRampP.Text : value = frm.CboRampP.Text
                Case PrintDeviceParameters.PincodeEinAus
                    caption = frm.LblPin.Text
                    ' A checkbox has no text value, so its checked state is printed as the on or
                    ' off resource text.
                    If frm.ChkPINActive.Checked Then value = textOn Else value = textOff
                Case PrintDeviceParameters.Pincode
                    caption = frm.LblPINCode.Text : value = frm.TxtPINCode.Text
                Case PrintDeviceParameters.Softstartzeit
                    caption = frm.LblSTime.Text : value = frm.CboSTime.Text
                Case PrintDeviceParameters.AnfangsdruckSoftstart
                    caption = frm.LblSPress.Text : value = frm.CboSPress.Text
                Case PrintDeviceParameters.Maskentest
                    caption = frm.LblMaskTest.Text : value = frm.CboMaskTest.Text
                Case PrintDeviceParameters.AutomatikAktivieren
                    caption = frm.LblAuto.Text
                    If frm.ChkAuto.Checked Then value = textOn Else value = textOff
                Case PrintDeviceParameters.AutomatikEinAus
                    caption = frm.LblAutomatic.Text
                    ' For CI devices the automatic value is read from a label, not from the combo
                    ' box.
                    If isCI Then value = frm.LblAutomaticValue.Text Else value = frm.CboAutomatic.Text
                Case PrintDeviceParameters.DruckschwelleEin
                    ' The same controls as the CI brightness row. Which meaning is printed depends
                    ' only on which parameter the device's list contains.
                    caption = frm.LblThreshold.Text : value = frm.CboThreshold.Text
                ' The off threshold and the pressure display share the accuracy controls; likewise
                ' the next case maps the automatic delay and menu scrolling to the delay controls.
                Case PrintDeviceParameters.DruckschwelleAus, PrintDeviceParameters.Druckanzeige
                    caption = frm.LblAccuracy.Text : value = frm.CboAccuracy.Text
                Case PrintDeviceParameters.Automatikverzoegerung, PrintDeviceParameters.MenueScrollingOnOff
                    caption = frm.LblDelay.Text : value = frm.CboDelay.Text
                Case PrintDeviceParameters.Maskenalarm
                    caption = frm.LblMaskAlarm.Text : value = frm.CboMaskAlertOnOff.Text
                Case PrintDeviceParameters.Alarmverzoegerung
                    caption = frm.LblAlarmDelay.Text : value = frm.CboAlarmDelay.Text
                Case PrintDeviceParameters.Druckdifferenz
                    caption = frm.LblPressDiff.Text : value = frm.CboPressDiff.Text
                Case PrintDeviceParameters.Heizungsanzeige
                    ' The same controls that non-CI devices use for the brightness row.
                    caption = frm.LblHeating.Text : value = frm.CboHeating.Text
                Case PrintDeviceParameters.Heizstufe
                    caption = frm.LblHeatingStep.Text : value = frm.CboHeatingStep.Text
                Case PrintDeviceParameters.Maskentyp
                    caption = frm.LblMaskType.Text : value = frm.CboMaskType.Text
                Case PrintDeviceParameters.Atemstatus
                    caption = frm.LblAZV.Text : value = frm.CboAZV.Text
                Case PrintDeviceParameters.AlarmGeringerLuftauslass
                    caption = frm.LblAlarmAirOutlet.Text : value = frm.CboAlarmAirOutlet.Text
                Case PrintDeviceParameters.AlarmNiedrigesVolumen
                    ' The low volume alarm row reads the LMinVolume controls.
                    caption = frm.LblLMinVolume.Text : value = frm.CboLMinVolume.Text
                Case PrintDeviceParameters.AlarmApnoe
                    caption = frm.LblAlarmApnea.Text : value = frm.CboAlarmApnea.Text
                Case PrintDeviceParameters.AnzeigeEffizienzdaten
                    caption = frm.LblEDS.Text : value = frm.CboEDS.Text
                Case PrintDeviceParameters.Atemzugvolumen
                    ' Only used by specificPara_5, where it follows the automatic delay row.
                    caption = frm.LblTVolume.Text : value = frm.CboTVolume.Text
            End Select
        End Sub

    End Class
End Class
