' Draws the statistics table and the conclusion texts of an evaluation onto one print page, then
' prints the attachment and the date/signature area. The current device from the DeviceModel
' singleton decides by its ID which rows appear. Rows are built in four FlowLayoutPanels (row
' captions, average, minimum, maximum) from labels made by createIndicationLabel, with values read
' from the Hashtable returned by getStatisticData, and are handed to paintTableAndText. The same
' four panels are then cleared and refilled for paintTextBlocks. A local vertical cursor moves
' down by fixed amounts, which are larger when the device save type is COS_EDS or THS_COS_EDS.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.Windows.Forms.Control
Imports ObdeRa.FormatLibrary
Imports ObdeRa.devicelog


Imports log4net

Partial Public Class Printer


    Partial Public Class Printsession
        ''' <summary>
        ''' prints the statistics table and the conclusion texts of the evaluation
        ''' </summary>
        ''' <param name="e">drawing area object</param>
        Private Sub printAnalyseAndConclusion(ByVal e As Drawing.Printing.PrintPageEventArgs, ByVal PrintCursorY As Single)
            ' Any exception from here on is logged in the Catch and rethrown to the caller. Whatever was
            ' already drawn stays on the page, and the attachment and signature below are
            ' skipped.
            Try
                ' Start marker; it pairs with the end marker logged just before the Catch, so the
                ' two bracket this section in the debug log.
                log.DebugFormat(">begin Printing Evaluation Analyse & Fazit")


                ' Cleared on every call. No path in this method sets it back to True.
                m_printAdditionalEvaluationPage = False
                ' Leaves a 15-unit gap below whatever the caller printed before this section.
                PrintCursorY += 15
                ' "hPa" stays in place when the device has no parameter set or when the
                ' PressureUnit index is -1.
                Dim PressureUnitDescription As String = "hPa"
                If Device.DevicePara IsNot Nothing Then
                    ' An index of -1 marks the parameter as absent. The parameter table is indexed
                    ' only when the index is something else.
                    If Deklarationen.ParaNames.PressureUnit <> -1 Then
                        Dim Para = prDeviceHandle.devicePara(Deklarationen.ParaNames.PressureUnit)
                        ' The unit text comes from the parameter's Saved value, not from a value
                        ' that is still being edited.
                        PressureUnitDescription = gui.ViewUtils.getUnitString(Para.Saved)
                    End If
                End If
                ' Both COS_EDS and THS_COS_EDS set the flag, but plain COS does not. Every spacing
                ' step below uses the larger value when it is set. For example, the gap under the
                ' table heading is 45 instead of 35.
                Dim hasCosEds As Boolean = False
                If DeviceModel.getInstance.CurrentDevice IsNot Nothing Then
                    ' VB's Or does not short-circuit, so both comparisons always run. This is
                    ' harmless here because both only read EEPROMsaveType.
                    If DeviceModel.getInstance.CurrentDevice.EEPROMsaveType = devicedef.Enum_EEPROMsavingType.COS_EDS Or
                        DeviceModel.getInstance.CurrentDevice.EEPROMsaveType = devicedef.Enum_EEPROMsavingType.THS_COS_EDS Then
                        hasCosEds = True
                    End If
                End If
                ' This panel holds the row captions, and the other three hold the average, minimum
                ' and maximum columns. For each row, the code below adds exactly two labels to
                ' every panel so that the panels keep the same number of entries. Any new row must
                ' be added to all four panels.
                Dim FlowLayoutLabelInputFirstColumn As New System.Windows.Forms.FlowLayoutPanel
                ' The variable is replaced by the panel that initializeFlowLayoutPanel returns, so
                ' later code uses the returned instance.
                FlowLayoutLabelInputFirstColumn = initializeFlowLayoutPanel(FlowLayoutLabelInputFirstColumn)

                Dim FlowLayoutLabelInputMinimum As New System.Windows.Forms.FlowLayoutPanel
                FlowLayoutLabelInputMinimum = initializeFlowLayoutPanel(FlowLayoutLabelInputMinimum)

                Dim FlowLayoutLabelInputAverage As New System.Windows.Forms.FlowLayoutPanel
                FlowLayoutLabelInputAverage = initializeFlowLayoutPanel(FlowLayoutLabelInputAverage)

                Dim FlowLayoutLabelInputMaximum As New System.Windows.Forms.FlowLayoutPanel
                FlowLayoutLabelInputMaximum = initializeFlowLayoutPanel(FlowLayoutLabelInputMaximum)

                ' CurrentDevice.ID is read here without the Nothing check used earlier. If there
                ' is no current device, the exception goes to the Catch. A device ID that matches
                ' neither Case draws no table and no conclusion, and only the cursor step of 15
                ' separates the attachment from the caller's content.
                Select Case DeviceModel.getInstance.CurrentDevice.ID
                    ' First group of device IDs. These get the full table: pressure, central,
                    ' obstructive and mixed apnoea, hypopnoea, an optional respiration row,
                    ' snoring and AHI, then one or two conclusion blocks.
                    Case devicedef.AcceptedDevices.AUTOTREND.ID, devicedef.AcceptedDevices.TREND_EVENT.ID, _
                                                                 devicedef.AcceptedDevices.VECTORETAUTO.ID,
                        devicedef.AcceptedDevices.VECTORETIAUTO.ID, _
                                                             devicedef.AcceptedDevices.CARATETIAUTO.ID, _
                                                             devicedef.AcceptedDevices.TREND2AUTO.ID, _
                                                                 devicedef.AcceptedDevices.VIVA4AUTO.ID, _
                                                                 devicedef.AcceptedDevices.ICARATETIAUTO.ID, _
                                                                  devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, _
                                                             devicedef.AcceptedDevices.POINT2CPAP.ID, _
                                                             devicedef.AcceptedDevices.ATMOIVORYAUTO.ID, _
                                                              devicedef.AcceptedDevices.CARAAUTOCPAP.ID, _
                                                    devicedef.AcceptedDevices.CARACPAP.ID, _
                                                   devicedef.AcceptedDevices.PRUEFENPOINT2.ID, devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, devicedef.AcceptedDevices.ATMOVITALCPAP.ID


                        ' Only the seven IDs listed here go through the extra save-type and
                        ' data-source check below. The other IDs in this Case always print.
                        If (DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2AUTOCPAP.ID Or
                            DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.POINT2CPAP.ID Or
                            DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.CARAAUTOCPAP.ID Or
                            DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.CARACPAP.ID Or
                                DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.PRUEFENPOINT2.ID Or
                                DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID Or
                                 DeviceModel.getInstance.CurrentDevice.ID = devicedef.AcceptedDevices.ATMOVITALCPAP.ID) Then


                            ' For those seven IDs, the save type must be COS or COS_EDS and the
                            ' data source must be neither SD_Device nor PDB. When both hold, Exit
                            ' Select leaves the outer Select, so no table or conclusion is drawn,
                            ' but the attachment and signature still print. For example, one of
                            ' these IDs with save type COS read from any other source jumps
                            ' straight to printAttachment.
                            If (DeviceModel.getInstance.CurrentDevice.EEPROMsaveType = devicedef.Enum_EEPROMsavingType.COS Or
                                 DeviceModel.getInstance.CurrentDevice.EEPROMsaveType = devicedef.Enum_EEPROMsavingType.COS_EDS) And
                         Not (DeviceModel.getInstance.CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.SD_Device Or
                              DeviceModel.getInstance.CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.PDB) Then
                                Exit Select
                            End If

                        End If
                        ' Statistics are fetched once and then read by StatisticEntries key into
                        ' String locals. A missing key returns Nothing, which is passed to
                        ' createIndicationLabel unchanged.
                        Dim StatisticData As Hashtable = getStatisticData()
                        ' The section heading is drawn at the cursor, with an underline 23 units
                        ' below it across the full content frame width.
                        e.Graphics.DrawString(m_FormMain.PrintLng(13), FontMiddle, Brushes.Black, m_ContentFrame.X, PrintCursorY)
                        e.Graphics.DrawLine(BlackPen, m_ContentFrame.X, PrintCursorY + 23, m_ContentFrame.Right, PrintCursorY + 23)
                        ' This moves the cursor past the heading and underline before the table
                        ' starts.
                        If hasCosEds Then
                            PrintCursorY += 45
                        Else
                            PrintCursorY += 35
                        End If
                        ' Header row: an empty caption cell in the first column, then StatLng
                        ' entries 8, 9 and 10 as the headings of the average, minimum and maximum
                        ' columns. All of these use the second argument 9, while data rows use 7
                        ' and 5.
                        FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel("", 9))
                        FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(m_FormMain.StatLng(8), 9))
                        FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(m_FormMain.StatLng(9), 9))
                        FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(m_FormMain.StatLng(10), 9))

                        ' Each data row follows the same pattern. The caption column gets the name
                        ' and a blank, and the average column gets the value and a blank. The
                        ' minimum and maximum columns get the value and the date on which it
                        ' occurred.
                        FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(m_FormMain.StatLng(11), 7))
                        FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(" ", 5))
                        ' Pressure row. Only the minimum and maximum have dates; the average is
                        ' paired with a blank.
                        Dim PressureAverageString As String = StatisticData(StatisticEntries.PressureAverage)
                        Dim MinimumPressureValueString As String = StatisticData(StatisticEntries.PressureMinimum)
                        Dim MinimumPressureDateString As String = StatisticData(StatisticEntries.PressureMinimumDate)
                        Dim MaximumPressureValueString As String = StatisticData(StatisticEntries.PressureMaximum)
                        Dim MaximumPressureDateString As String = StatisticData(StatisticEntries.PressureMaximumDate)

                        FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(PressureAverageString, 7))
                        FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(" ", 5))

                        FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(MinimumPressureValueString, 7))
                        FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(MinimumPressureDateString, 5))

                        FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(MaximumPressureValueString, 7))
                        FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(MaximumPressureDateString, 5))

                        ' Central apnoea row, read from the CApnoe keys.
                        FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(m_FormMain.StatLng(12), 7))
                        FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(" ", 5))
                        Dim CentralApnoeAverageString As String = StatisticData(StatisticEntries.CApnoeAverage)
                        Dim CentralApnoeMinimumString As String = StatisticData(StatisticEntries.CApnoeMinimum)
                        Dim CentralApnoeMinimumDateString As String = StatisticData(StatisticEntries.CApnoeMinimumDate)
                        Dim CentralApnoeMaximumString As String = StatisticData(StatisticEntries.CApnoeMaximum)
                        Dim CentralApnoeMaximumDateString As String = StatisticData(StatisticEntries.CApnoeMaximumDate)

                        FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(CentralApnoeAverageString, 7))
                        FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(" ", 5))

                        FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(CentralApnoeMinimumString, 7))
                        FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(CentralApnoeMinimumDateString, 5))

                        FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(CentralApnoeMaximumString, 7))
                        FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(CentralApnoeMaximumDateString, 5))



                        ' Obstructive apnoea row. Its minimum and maximum keys are ObstructMinimum
                        ' and ObstructMaximum, not ObstructApnoe keys.
                        FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(m_FormMain.StatLng(13), 7))
                        FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(" ", 5))
                        Dim ObstructApnoeAverageString As String = StatisticData(StatisticEntries.ObstructApnoeAverage)
                        Dim ObstructApnoeMinimumString As String = StatisticData(StatisticEntries.ObstructMinimum)
                        Dim ObstructApnoeMinimumDateString As String = StatisticData(StatisticEntries.ObstructMinimumDate)

                        Dim ObstructApnoeMaximumString As String = StatisticData(StatisticEntries.ObstructMaximum)
                        Dim ObstructApnoeMaximumDateString As String = StatisticData(StatisticEntries.ObstructMaximumDate)

                        FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(ObstructApnoeAverageString, 7))
                        FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(" ", 5))

                        FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(ObstructApnoeMinimumString, 7))
                        FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(ObstructApnoeMinimumDateString, 5))

                        FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(ObstructApnoeMaximumString, 7))
                        FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(ObstructApnoeMaximumDateString, 5))


                        ' The mixed apnoea row takes its values from the MergedApnoe keys.
                        FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(m_FormMain.StatLng(14), 7))
                        FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(" ", 5))
                        Dim MixedApnoeAverageString As String = StatisticData(StatisticEntries.MergedApnoeAverage)
                        Dim MixedApnoeAverageMinimumString As String = StatisticData(StatisticEntries.MergedApnoeMinimum)
                        Dim MixedApnoeAverageMinimumDateString As String = StatisticData(StatisticEntries.MergedApnoeMinimumDate)
                        Dim MixedApnoeAverageMaximumString As String = StatisticData(StatisticEntries.MergedApnoeMaximum)
                        Dim MixedApnoeAverageMaximumDateString As String = StatisticData(StatisticEntries.MergedApnoeMaximumDate)

                        FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(MixedApnoeAverageString, 7))
                        FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(" ", 5))

                        FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(MixedApnoeAverageMinimumString, 7))
                        FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(MixedApnoeAverageMinimumDateString, 5))


                        FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(MixedApnoeAverageMaximumString, 7))
                        FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(MixedApnoeAverageMaximumDateString, 5))


                        ' The hypopnoea row has two sources. IDs listed in the first Case use the
                        ' ObstructiveHypopnoe keys and a resource caption. All other IDs use the
                        ' Hypopnoe keys and StatLng(15) as the caption.
                        If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                            Select Case DeviceModel.getInstance.CurrentDevice.ID

                                Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, devicedef.AcceptedDevices.POINT2CPAP.ID,
                                 devicedef.AcceptedDevices.CARAAUTOCPAP.ID, devicedef.AcceptedDevices.CARACPAP.ID, devicedef.AcceptedDevices.PRUEFENPOINT2.ID, _
                                 devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, devicedef.AcceptedDevices.ATMOVITALCPAP.ID, devicedef.AcceptedDevices.POINT2ST20.ID, _
                                 devicedef.AcceptedDevices.ATMOVITALST20.ID, devicedef.AcceptedDevices.ATMOVITALST25.ID, devicedef.AcceptedDevices.POINT2S20.ID, _
                                 devicedef.AcceptedDevices.POINT2ST25.ID, devicedef.AcceptedDevices.ATMOVITALS20.ID
                                    ' The caption is entry 15 of the StatLng resource, with
                                    ' "Hypopnoe" passed as the default text.
                                    FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(
common.ResourceTools.getResourceString(PRFrmMain.StatLng, 15, "Hypopnoe"), 7))
                                    FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(" ", 5))

                                    FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(StatisticData(StatisticEntries.ObstructiveHypopnoeAverage), 7))
                                    FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(" ", 5))

                                    FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(StatisticData(StatisticEntries.ObstructiveHypopnoeMinimum), 7))
                                    FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(StatisticData(StatisticEntries.ObstructiveHypopnoeMinimumDate), 5))

                                    FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(StatisticData(StatisticEntries.ObstructiveHypopnoeMaximum), 7))
                                    FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(StatisticData(StatisticEntries.ObstructiveHypopnoeMaximumDate), 5))
                                Case Else
                                    FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(m_FormMain.StatLng(15), 7))
                                    FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(" ", 5))
                                    Dim HypopnoeAverageString As String = StatisticData(StatisticEntries.HypopnoeAverage)
                                    Dim HypopnoeMinimumString As String = StatisticData(StatisticEntries.HypopnoeMinimum)
                                    Dim HypopnoeMinimumDateString As String = StatisticData(StatisticEntries.HypopnoeMinimumDate)
                                    Dim HypopnoeMaximumString As String = StatisticData(StatisticEntries.HypopnoeMaximum)
                                    Dim HypopnoeMaximumDateString As String = StatisticData(StatisticEntries.HypopnoeMaximumDate)


                                    FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(HypopnoeAverageString, 7))
                                    FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(" ", 5))

                                    FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(HypopnoeMinimumString, 7))
                                    FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(HypopnoeMinimumDateString, 5))

                                    FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(HypopnoeMaximumString, 7))
                                    FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(HypopnoeMaximumDateString, 5))
                            End Select
                        End If
                        ' The respiration row is optional. The listed IDs fall into an empty Case
                        ' and print no respiration row. Every other ID in this group gets the
                        ' DataLng(13) row. This means the table can have one row fewer for those
                        ' devices.
                        If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                            Select Case DeviceModel.getInstance.CurrentDevice.ID
                                Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, devicedef.AcceptedDevices.POINT2CPAP.ID,
                                        devicedef.AcceptedDevices.POINT2ST20.ID, devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID,
                                    devicedef.AcceptedDevices.ATMOVITALCPAP.ID, devicedef.AcceptedDevices.ATMOVITALST20.ID, devicedef.AcceptedDevices.POINT2S20.ID, _
                                    devicedef.AcceptedDevices.POINT2ST25.ID, devicedef.AcceptedDevices.ATMOVITALST25.ID, devicedef.AcceptedDevices.ATMOVITALS20.ID
                                Case Else
                                    FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(m_FormMain.DataLng(13), 7))
                                    FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(" ", 5))
                                    ' Respiration values are read into locals like the other rows,
                                    ' and only the minimum and maximum carry dates.
                                    Dim RespirationAverage As String = StatisticData(StatisticEntries.RespirationAverage)
                                    Dim RespirationMinimum As String = StatisticData(StatisticEntries.RespirationMinimum)
                                    Dim RespirationMinimumDate As String = StatisticData(StatisticEntries.RespirationMinimumDate)
                                    Dim RespirationMaximum As String = StatisticData(StatisticEntries.RespirationMaximum)
                                    Dim RespirationMaximumDate As String = StatisticData(StatisticEntries.RespirationMaximumDate)

                                    FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(RespirationAverage, 7))
                                    FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(" ", 5))

                                    FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(RespirationMinimum, 7))
                                    FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(RespirationMinimumDate, 5))

                                    FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(RespirationMaximum, 7))
                                    FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(RespirationMaximumDate, 5))
                            End Select
                        End If

                        ' The snoring row is printed for every device in this group.
                        FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(m_FormMain.StatLng(16), 7))
                        FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(" ", 5))
                        Dim SnoringAverageString As String = StatisticData(StatisticEntries.SnoringAverage)
                        Dim SnoringMinimumString As String = StatisticData(StatisticEntries.SnoringMinimum)
                        Dim SnoringMinimumDateString As String = StatisticData(StatisticEntries.SnoringMinimumDate)
                        Dim SnoringMaximumString As String = StatisticData(StatisticEntries.SnoringMaximum)
                        Dim SnoringMaximumDateString As String = StatisticData(StatisticEntries.SnoringMaximumDate)


                        FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(SnoringAverageString, 7))
                        FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(" ", 5))

                        FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(SnoringMinimumString, 7))
                        FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(SnoringMinimumDateString, 5))

                        FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(SnoringMaximumString, 7))
                        FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(SnoringMaximumDateString, 5))

                        ' The AHI row is printed for every device in this group and is the last
                        ' fixed row of the table.
                        FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(m_FormMain.StatLng(17), 7))
                        FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(" ", 5))
                        Dim ApnoeHypopnoeIndexAverageString As String = StatisticData(StatisticEntries.AHIAverage)
                        Dim ApnoeHypopnoeIndexMinimumString As String = StatisticData(StatisticEntries.AHIMinimum)
                        Dim ApnoeHypopnoeIndexMinimumDateString As String = StatisticData(StatisticEntries.AHIMinimumDate)
                        Dim ApnoeHypopnoeIndexMaximumString As String = StatisticData(StatisticEntries.AHIMaximum)
                        Dim ApnoeHypopnoeIndexMaximumDateString As String = StatisticData(StatisticEntries.AHIMaximumDate)

                        FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(ApnoeHypopnoeIndexAverageString, 7))
                        FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(" ", 5))

                        FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(ApnoeHypopnoeIndexMinimumString, 7))
                        FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(ApnoeHypopnoeIndexMinimumDateString, 5))

                        FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(ApnoeHypopnoeIndexMaximumString, 7))
                        FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(ApnoeHypopnoeIndexMaximumDateString, 5))

                        ' For the PDB data source, paintPulseOxigeneData appends further rows to
                        ' the same four panels using the same statistics. It runs before the table
                        ' is painted so that those rows are drawn with it.
                        If DeviceModel.getInstance.CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.PDB Then
                            paintPulseOxigeneData(FlowLayoutLabelInputFirstColumn,
                                       FlowLayoutLabelInputAverage,
                                       FlowLayoutLabelInputMinimum,
                                       FlowLayoutLabelInputMaximum, StatisticData)
                        End If


                        ' paintTableAndText draws the four filled panels as a table starting at
                        ' the current cursor. The final True is the only variable part of the
                        ' call, and this group and the flex group both pass True.
                        paintTableAndText(e, FlowLayoutLabelInputFirstColumn,
                                          FlowLayoutLabelInputAverage,
                                          FlowLayoutLabelInputMinimum,
                                          FlowLayoutLabelInputMaximum, PrintCursorY, True)
                        ' This gives 25 extra units for the pulse oximetry rows that were added
                        ' only for PDB.
                        If DeviceModel.getInstance.CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.PDB Then
                            PrintCursorY += 25
                        End If

                        ' The table height is a fixed reservation, not measured from the rows. For
                        ' example, a PDB source without COS_EDS moves the cursor 25 + 200 = 225
                        ' below the table start, and the same source with COS_EDS moves it 25 +
                        ' 225 = 250.
                        If hasCosEds Then
                            PrintCursorY += 225
                        Else
                            PrintCursorY += 200
                        End If

                        ' The panels are emptied so the conclusion blocks can reuse them.
                        ' Otherwise the table labels would be handed to paintTextBlocks again
                        ' together with the new text.
                        FlowLayoutLabelInputFirstColumn.Controls.Clear()
                        FlowLayoutLabelInputMinimum.Controls.Clear()
                        FlowLayoutLabelInputAverage.Controls.Clear()
                        FlowLayoutLabelInputMaximum.Controls.Clear()
                        ' The conclusion heading uses PrintLng(22) and the same
                        ' heading-and-underline layout as the table heading.
                        e.Graphics.DrawString(m_FormMain.PrintLng(22), FontMiddle, Brushes.Black, m_ContentFrame.X, PrintCursorY)
                        e.Graphics.DrawLine(BlackPen, m_ContentFrame.X, PrintCursorY + 23, m_ContentFrame.Right, PrintCursorY + 23)
                        ' The step under the conclusion heading is 10 units smaller than under the
                        ' table heading, which is 35/25 instead of 45/35.
                        If hasCosEds Then
                            PrintCursorY += 35
                        Else
                            PrintCursorY += 25
                        End If
                        Dim analyseList = m_FormMain.StatLng(18)
                        Dim analyseString = analyseList.Split("?")
                        ' The first conclusion text is the pressure distribution percentage from
                        ' the statistics. It goes only into the first-column panel, and the other
                        ' three panels stay empty.
                        FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(StatisticData(StatisticEntries.PercentageAddictedPressureDistiribution), 9))

                        ' Every ID except the four listed also gets a second text block with the
                        ' evaluation distribution percentage.
                        If Not DeviceModel.getInstance.CurrentDevice Is Nothing Then
                            Select Case DeviceModel.getInstance.CurrentDevice.ID
                                Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, devicedef.AcceptedDevices.POINT2CPAP.ID,
                                 devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, devicedef.AcceptedDevices.ATMOVITALCPAP.ID
                                Case Else
                                    ' StatLng(19) is split at each "?" in the same way as
                                    ' StatLng(18) above.
                                    analyseList = m_FormMain.StatLng(19)
                                    analyseString = analyseList.Split("?")
                                    FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(StatisticData(StatisticEntries.PercentageAddictedEvaluationDistribution), 9))
                            End Select
                        End If

                        ' The text blocks are drawn at the current cursor from whatever the four
                        ' panels now hold.
                        paintTextBlocks(e, FlowLayoutLabelInputFirstColumn,
                                       FlowLayoutLabelInputAverage,
                                       FlowLayoutLabelInputMinimum,
                                       FlowLayoutLabelInputMaximum, PrintCursorY)


                        ' This reserves space below the conclusion text before the attachment,
                        ' with 65 for COS_EDS and 50 otherwise.
                        If hasCosEds Then
                            PrintCursorY += 65
                        Else
                            PrintCursorY += 50
                        End If

                    ' Second group of device IDs. The pressure row is always shown. Apnoea,
                    ' hypopnoea and AHI rows, plus the second conclusion block, appear only for an
                    ' SD_Device data source where ParaNames.IFlex is defined. There are no
                    ' separate central, obstructive or mixed apnoea rows, and no snoring or
                    ' respiration rows.
                    Case devicedef.AcceptedDevices.TREND2FLEX.ID, devicedef.AcceptedDevices.VECTORETIFLEX.ID, _
                                                     devicedef.AcceptedDevices.VECTORETFLEX.ID, devicedef.AcceptedDevices.VIVA4FLEX.ID, _
                                                     devicedef.AcceptedDevices.CARATETIFLEX.ID, devicedef.AcceptedDevices.ATMOIVORYFLEX.ID

                        ' The statistics fetch, heading, underline and cursor steps are the same
                        ' as in the first group.
                        Dim StatisticData As Hashtable = getStatisticData()
                        e.Graphics.DrawString(m_FormMain.PrintLng(13), FontMiddle, Brushes.Black, m_ContentFrame.X, PrintCursorY)
                        e.Graphics.DrawLine(BlackPen, m_ContentFrame.X, PrintCursorY + 23, m_ContentFrame.Right, PrintCursorY + 23)
                        If hasCosEds Then
                            PrintCursorY += 45
                        Else
                            PrintCursorY += 35
                        End If
                        ' The header row is identical to the first group, so the column headings
                        ' match across both layouts.
                        FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel("", 9))
                        FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(m_FormMain.StatLng(8), 9))
                        FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(m_FormMain.StatLng(9), 9))
                        FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(m_FormMain.StatLng(10), 9))

                        FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(m_FormMain.StatLng(11), 7))
                        FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(" ", 5))
                        ' The pressure row uses the same keys and the same label pattern as the
                        ' first group.
                        Dim PressureAverageString As String = StatisticData(StatisticEntries.PressureAverage)
                        Dim MinimumPressureValueString As String = StatisticData(StatisticEntries.PressureMinimum)
                        Dim MinimumPressureDateString As String = StatisticData(StatisticEntries.PressureMinimumDate)
                        Dim MaximumPressureValueString As String = StatisticData(StatisticEntries.PressureMaximum)
                        Dim MaximumPressureDateString As String = StatisticData(StatisticEntries.PressureMaximumDate)

                        FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(PressureAverageString, 7))
                        FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(" ", 5))

                        FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(MinimumPressureValueString, 7))
                        FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(MinimumPressureDateString, 5))

                        FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(MaximumPressureValueString, 7))
                        FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(MaximumPressureDateString, 5))

                        ' VB evaluates Not before And, so this reads as "data source is SD_Device
                        ' and IFlex is not -1". For example, an SD_Device source with IFlex equal
                        ' to -1 prints only the pressure row, plus pulse oximetry rows if the
                        ' source is PDB.
                        If DeviceModel.getInstance.CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.SD_Device And Not ParaNames.IFlex = -1 Then

                            ' The apnoea row here is a single combined row captioned DataLng(18)
                            ' and read from the Apnoe keys.
                            FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(m_FormMain.DataLng(18), 7))
                            FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(" ", 5))
                            Dim ApnoeAverageString As String = StatisticData(StatisticEntries.ApnoeAverage)
                            Dim ApnoeMinimumString As String = StatisticData(StatisticEntries.ApnoeMinimum)
                            Dim ApnoeMinimumDateString As String = StatisticData(StatisticEntries.ApnoeMinimumDate)
                            Dim ApnoeMaximumString As String = StatisticData(StatisticEntries.ApnoeMaximum)
                            Dim ApnoeMaximumDateString As String = StatisticData(StatisticEntries.ApnoeMaximumDate)

                            FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(ApnoeAverageString, 7))
                            FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(" ", 5))

                            FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(ApnoeMinimumString, 7))
                            FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(ApnoeMinimumDateString, 5))

                            FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(ApnoeMaximumString, 7))
                            FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(ApnoeMaximumDateString, 5))

                            ' Hypopnoea row from the Hypopnoe keys, with the same caption that the
                            ' first group uses for its default case.
                            FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(m_FormMain.StatLng(15), 7))
                            FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(" ", 5))
                            Dim HypopnoeAverageString As String = StatisticData(StatisticEntries.HypopnoeAverage)
                            Dim HypopnoeMinimumString As String = StatisticData(StatisticEntries.HypopnoeMinimum)
                            Dim HypopnoeMinimumDateString As String = StatisticData(StatisticEntries.HypopnoeMinimumDate)
                            Dim HypopnoeMaximumString As String = StatisticData(StatisticEntries.HypopnoeMaximum)
                            Dim HypopnoeMaximumDateString As String = StatisticData(StatisticEntries.HypopnoeMaximumDate)


                            FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(HypopnoeAverageString, 7))
                            FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(" ", 5))

                            FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(HypopnoeMinimumString, 7))
                            FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(HypopnoeMinimumDateString, 5))

                            FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(HypopnoeMaximumString, 7))
                            FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(HypopnoeMaximumDateString, 5))

                            ' AHI row, which completes the three optional rows of this group.
                            FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(m_FormMain.StatLng(17), 7))
                            FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(" ", 5))
                            Dim ApnoeHypopnoeIndexAverageString As String = StatisticData(StatisticEntries.AHIAverage)
                            Dim ApnoeHypopnoeIndexMinimumString As String = StatisticData(StatisticEntries.AHIMinimum)
                            Dim ApnoeHypopnoeIndexMinimumDateString As String = StatisticData(StatisticEntries.AHIMinimumDate)
                            Dim ApnoeHypopnoeIndexMaximumString As String = StatisticData(StatisticEntries.AHIMaximum)
                            Dim ApnoeHypopnoeIndexMaximumDateString As String = StatisticData(StatisticEntries.AHIMaximumDate)

                            FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(ApnoeHypopnoeIndexAverageString, 7))
                            FlowLayoutLabelInputAverage.Controls.Add(createIndicationLabel(" ", 5))

                            FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(ApnoeHypopnoeIndexMinimumString, 7))
                            FlowLayoutLabelInputMinimum.Controls.Add(createIndicationLabel(ApnoeHypopnoeIndexMinimumDateString, 5))

                            FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(ApnoeHypopnoeIndexMaximumString, 7))
                            FlowLayoutLabelInputMaximum.Controls.Add(createIndicationLabel(ApnoeHypopnoeIndexMaximumDateString, 5))
                        End If
                        ' The PDB pulse oximetry rows are appended before painting, as in the
                        ' first group.
                        If DeviceModel.getInstance.CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.PDB Then
                            paintPulseOxigeneData(FlowLayoutLabelInputFirstColumn,
                                       FlowLayoutLabelInputAverage,
                                       FlowLayoutLabelInputMinimum,
                                       FlowLayoutLabelInputMaximum, StatisticData)
                        End If


                        ' The whole table is painted in one call, after all optional rows have
                        ' been added.
                        paintTableAndText(e, FlowLayoutLabelInputFirstColumn,
                                          FlowLayoutLabelInputAverage,
                                          FlowLayoutLabelInputMinimum,
                                          FlowLayoutLabelInputMaximum, PrintCursorY, True)
                        ' This makes room for the PDB rows, as in the first group.
                        If DeviceModel.getInstance.CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.PDB Then
                            PrintCursorY += 25
                        End If
                        ' The height reserved for the table depends on the optional rows only when
                        ' COS_EDS is set. In that case it is 120 with the three extra rows and 75
                        ' without them. Without COS_EDS it is always 50. For example, COS_EDS with
                        ' a PDB source reserves 25 + 75 = 100.
                        If hasCosEds Then
                            If DeviceModel.getInstance.CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.SD_Device And Not ParaNames.IFlex = -1 Then
                                PrintCursorY += 120
                            Else
                                PrintCursorY += 75
                            End If

                        Else
                            PrintCursorY += 50
                        End If
                        ' The panels are cleared before the conclusion texts for the same reason
                        ' as in the first group.
                        FlowLayoutLabelInputFirstColumn.Controls.Clear()
                        FlowLayoutLabelInputMinimum.Controls.Clear()
                        FlowLayoutLabelInputAverage.Controls.Clear()
                        FlowLayoutLabelInputMaximum.Controls.Clear()
                        ' Conclusion heading, laid out the same way as in the first group.
                        e.Graphics.DrawString(m_FormMain.PrintLng(22), FontMiddle, Brushes.Black, m_ContentFrame.X, PrintCursorY)
                        e.Graphics.DrawLine(BlackPen, m_ContentFrame.X, PrintCursorY + 23, m_ContentFrame.Right, PrintCursorY + 23)
                        If hasCosEds Then
                            PrintCursorY += 35
                        Else
                            PrintCursorY += 25
                        End If
                        Dim analyseList = m_FormMain.StatLng(18)
                        Dim analyseString = analyseList.Split("?")
                        ' The pressure distribution text is always the first block.
                        FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(StatisticData(StatisticEntries.PercentageAddictedPressureDistiribution), 9))

                        ' The evaluation distribution block uses the same SD_Device and IFlex
                        ' condition as the optional table rows, so it appears only when those rows
                        ' were printed.
                        If DeviceModel.getInstance.CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.SD_Device And Not ParaNames.IFlex = -1 Then
                            analyseList = m_FormMain.StatLng(19)
                            analyseString = analyseList.Split("?")
                            FlowLayoutLabelInputFirstColumn.Controls.Add(createIndicationLabel(StatisticData(StatisticEntries.PercentageAddictedEvaluationDistribution), 9))
                        End If
                        ' The conclusion blocks are drawn at the cursor reached after the heading.
                        paintTextBlocks(e, FlowLayoutLabelInputFirstColumn,
                                       FlowLayoutLabelInputAverage,
                                       FlowLayoutLabelInputMinimum,
                                       FlowLayoutLabelInputMaximum, PrintCursorY)
                        ' The gap before the attachment is the same as in the first group.
                        If hasCosEds Then
                            PrintCursorY += 65
                        Else
                            PrintCursorY += 50
                        End If
                End Select

                ' The attachment starts at the cursor reached above. After an Exit Select or an
                ' unmatched device ID, this is only 15 units below the caller's position.
                printAttachment(e, PrintCursorY)
                ' The cursor is not passed here, so the date and signature position does not
                ' depend on how much was printed above.
                writeDateAndSignature(e)

                ' End marker, logged only on success. On failure the Catch writes an error entry
                ' instead.
                log.DebugFormat("<end print Analye and Fazit ")
            Catch ex As Exception
                ' Both the full exception text and its stack trace are sent to the error log
                ' before rethrowing.
                log.ErrorFormat("Error while print Analye and Fazit in method printAnalyseAndConclusion " & ex.ToString, ex.StackTrace)
                ' A bare Throw rethrows the same exception object with its original stack trace,
                ' so the caller sees where it was raised.
                Throw
            End Try
        End Sub


    End Class
End Class
