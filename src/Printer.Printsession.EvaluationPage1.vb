' Draws the first page of the daily evaluation printout onto the print page's Graphics, moving one
' running vertical position down the content frame section by section. Rows of text are staged as
' labels in four FlowLayoutPanels, two label columns and two value columns. paintTextBlocks or
' paintTableAndText then renders them at the current position, and the panels are cleared before
' the next section reuses them. Values come from the main form's protocol view, the current device
' in DeviceModel, and saved device parameters divided by their convert factors. Whether the device
' saves EDS data decides the spacing, whether an efficiency table appears, and how the page ends;
' the date and signature are always drawn last.
Imports log4net
Imports System.Drawing
Imports System.Drawing.Printing
Imports System.Drawing.Text
Imports System.Windows.Forms
Imports System.Linq
Imports ObdeRa.common
Imports ObdeRa.common.ResourceTools
Imports ObdeRa.gui.ViewUtils
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog
Imports System.Drawing.Drawing2D

Partial Public Class Printer
    Partial Public Class Printsession

#Region "print daily evaluation"

#Region "print Evaluation Page 1"

        ''' <summary>
        ''' This draws page 1 of the evaluation: usage, settings, an optional efficiency table, then
        ''' conclusion or attachment. Any exception is logged and rethrown, so the caller does not
        ''' treat a partly drawn page as complete.
        ''' </summary>
        Private Sub printDocumentEvaluation1(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
            Try
                ' The begin and end debug messages bracket the whole page, so a log with a begin
                ' entry and no end entry points to a failure inside this method.
                log.DebugFormat(">begin print Evaluation Page 1")

                ' Running top edge, in page units, of the next thing to draw. Each section draws
                ' at this value and then adds a fixed offset to it.
                Dim m_startPositionY As Single
                ' The pressure unit stays "hPa" unless device parameters exist and the
                ' PressureUnit index is not -1. Here -1 marks a parameter this device does not
                ' have; the same check is used later for IFlex.
                Dim pressureUnitAsText As String = "hPa"
                If Not Device.DevicePara Is Nothing Then
                    If (Deklarationen.ParaNames.PressureUnit <> -1) Then
                        pressureUnitAsText = getUnitString(Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.PressureUnit).Saved)
                    End If
                End If

                ' True when the EEPROM save type is COS_EDS or THS_COS_EDS. This flag picks the
                ' larger vertical offsets, enables the efficiency table and chooses how the page
                ' ends.
                Dim m_bStatistik As Boolean = False
                If (DeviceModel.getInstance().CurrentDevice IsNot Nothing) Then
                    If (DeviceModel.getInstance().CurrentDevice.EEPROMsaveType = Enum_EEPROMsavingType.COS_EDS) _
                            Or (DeviceModel.getInstance().CurrentDevice.EEPROMsaveType = Enum_EEPROMsavingType.THS_COS_EDS) Then
                        m_bStatistik = True
                    End If
                End If
                ' The first section starts 15 units below the top of the content frame.
                m_startPositionY = m_ContentFrame.Y + 15

                'header
                e.Graphics.DrawImage(getImage(ImageCollection.PicStatistics), m_ContentFrame.X, m_startPositionY, 25, 25)
                e.Graphics.DrawString(m_FormMain.PrintLng(6), FontBig, Brushes.Black, m_ContentFrame.X + 27, m_startPositionY + 2)
                ' BlackPen is shared by every line on the page. It is widened by one for the
                ' header rule and narrowed straight back, so later separator lines keep their
                ' normal width.
                BlackPen.Width = BlackPen.Width + 1
                e.Graphics.DrawLine(BlackPen, m_ContentFrame.X, m_startPositionY + 27, m_ContentFrame.Right, m_startPositionY + 27)
                BlackPen.Width = BlackPen.Width - 1
                ' Statistic devices get 5 more units below the header (45 instead of 40). The same
                ' pattern of slightly larger offsets repeats for each section.
                If m_bStatistik Then m_startPositionY = m_startPositionY + 45 Else m_startPositionY = m_startPositionY + 40

                'initialize flowlayoutpanel for printing of device parameters
                Dim flowLayoutPanelLabel1 As New System.Windows.Forms.FlowLayoutPanel
                ' initializeFlowLayoutPanel returns the configured panel, and that result replaces
                ' the local variable. The same is done for all four panels.
                flowLayoutPanelLabel1 = Me.initializeFlowLayoutPanel(flowLayoutPanelLabel1)
                Dim flowLayoutPanelLabel2 As New System.Windows.Forms.FlowLayoutPanel
                flowLayoutPanelLabel2 = Me.initializeFlowLayoutPanel(flowLayoutPanelLabel2)
                Dim flowLayoutPanelValue1 As New System.Windows.Forms.FlowLayoutPanel
                flowLayoutPanelValue1 = Me.initializeFlowLayoutPanel(flowLayoutPanelValue1)
                Dim flowLayoutPanelValue2 As New System.Windows.Forms.FlowLayoutPanel
                flowLayoutPanelValue2 = Me.initializeFlowLayoutPanel(flowLayoutPanelValue2)

                ' Usage section: a title with a rule 23 units below it. After this, each label
                ' added to a label panel gets its matching value added to the paired value panel,
                ' so the two stay in step by index.
                e.Graphics.DrawString(m_FormMain.PrintLng(5), FontMiddle, Brushes.Black, m_ContentFrame.X, m_startPositionY)
                e.Graphics.DrawLine(BlackPen, m_ContentFrame.X, m_startPositionY + 23, m_ContentFrame.Right, m_startPositionY + 23)
                If m_bStatistik Then m_startPositionY = m_startPositionY + 35 Else m_startPositionY = m_startPositionY + 25

                flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(m_FormMain.NightLng(11), 9))
                Dim TimeRange As String = m_FormMain.m_therapyCalendarView.m_protocolView.TimeRangeOfUsage
                ' An empty time range prints as "-" so the value column does not lose a row
                ' against its label.
                If TimeRange = String.Empty Then TimeRange = "-"
                flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(TimeRange, 9))
                flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(m_FormMain.NightLng(12), 9))

                Dim UsedDays As String = m_FormMain.m_therapyCalendarView.m_protocolView.UsedTherapyDays
                ' The localized plural day word (resource 13, default "Tage") is also used for the
                ' statistics row below when the count is not 1.
                Dim unitDay As String = ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 13, "Tage")
                ' With no used-days text, the fallback reads, for example, "0 Tage (0 %)", which
                ' keeps the same shape as a real value.
                If UsedDays = String.Empty Then UsedDays = String.Format("0 {0} (0 %)", unitDay)
                flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(UsedDays, 9))

                ' The statistics-days row appears only when the device records therapy data or
                ' reads from an SD card, and then only for the device IDs listed in the Case.
                If DeviceModel.getInstance().CurrentDevice.CanTherapyDataRecording Or DeviceModel.getInstance().CurrentDevice.DataSource.ID = DeviceGroupId.SD_Device Then
                    Select Case (DeviceModel.getInstance().CurrentDevice.ID)

                        Case AcceptedDevices.AUTOTREND.ID, AcceptedDevices.TREND_EVENT.ID,
                            AcceptedDevices.VECTORETIAUTO.ID, AcceptedDevices.VIVA4AUTO.ID, AcceptedDevices.VECTORETAUTO.ID, AcceptedDevices.CARATETIAUTO.ID, AcceptedDevices.ICARATETIAUTO.ID,
                            AcceptedDevices.TREND2AUTO.ID,
                            AcceptedDevices.VECTORETIFLEX.ID, AcceptedDevices.VECTORETFLEX.ID, AcceptedDevices.CARATETIFLEX.ID, AcceptedDevices.TREND2FLEX.ID,
                            AcceptedDevices.VIVA4FLEX.ID,
                            AcceptedDevices.POINT2AUTOCPAP.ID, AcceptedDevices.CARAAUTOCPAP.ID, AcceptedDevices.POINT2CPAP.ID, AcceptedDevices.CARACPAP.ID,
                            AcceptedDevices.PRUEFENPOINT2.ID,
                            AcceptedDevices.ATMOVITALAUTOCPAP.ID, AcceptedDevices.ATMOVITALCPAP.ID, AcceptedDevices.ATMOIVORYAUTO.ID, AcceptedDevices.ATMOIVORYFLEX.ID,
                            AcceptedDevices.POINT2ST20.ID, AcceptedDevices.ATMOVITALST20.ID, AcceptedDevices.POINT2S20.ID, AcceptedDevices.POINT2ST25.ID, AcceptedDevices.ATMOVITALST25.ID, AcceptedDevices.ATMOVITALS20.ID

                            flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(m_FormMain.StatLng(2), 9))
                            ' Both values default to 0, so a missing device or statistic still
                            ' prints "0 ... (0 %)".
                            Dim iUsedDaysOfStatistic As Integer = 0
                            Dim iPercentageToAllTD As Double = 0
                            If (DeviceModel.getInstance().CurrentDevice IsNot Nothing) Then
                                Dim m_currentStatistics As TherapyStatistics = DeviceModel.getInstance().CurrentDevice.DeviceLogs.StatisticModel
                                iPercentageToAllTD = m_currentStatistics.PercentageToAllTherapyDays
                                ' The number of statistic days is the length of
                                ' TherapyDaysOfStatistic. When that array is Nothing, the count
                                ' stays 0.
                                If (Not (m_currentStatistics.TherapyDaysOfStatistic Is Nothing)) Then iUsedDaysOfStatistic = m_currentStatistics.TherapyDaysOfStatistic.Length
                                m_currentStatistics = Nothing
                            End If
                            Dim iUnitDay As String = ResourceTools.getResourceString(Deklarationen.PRFrmMain.NightLng, 14, "Tag")
                            ' IIf returns Object, and it is stored into a String here, which
                            ' relies on late conversion. Exactly one day uses the singular word
                            ' (resource 14, default "Tag"); any other count uses the plural.
                            Dim m_unit As String = IIf(iUsedDaysOfStatistic = 1, iUnitDay, unitDay)
                            ' For example, 3 days at 42.6 % gives "3 Tage (43 %)". Math.Round uses
                            ' banker's rounding, so 42.5 becomes 42 and 43.5 becomes 44.
                            Dim strUsedDaysOfStatistic As String = String.Concat(iUsedDaysOfStatistic.ToString(), " ", m_unit, " (", Math.Round(iPercentageToAllTD).ToString(), " %)")
                            flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(strUsedDaysOfStatistic, 9))

                    End Select

                End If

                flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(m_FormMain.NightLng(8), 9))
                Dim m_DurationOfUsage As String = m_FormMain.m_therapyCalendarView.m_protocolView.DurationOfUsage
                flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(m_DurationOfUsage, 9))
                flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(m_FormMain.NightLng(9), 9))
                Dim AverageDayUsage As String = m_FormMain.m_therapyCalendarView.m_protocolView.AverageDayUsage
                flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(AverageDayUsage, 9))

                ' Draws the staged usage rows at the current Y. The next offset (125 or 110) is
                ' fixed no matter how many rows were added.
                paintTextBlocks(e, flowLayoutPanelLabel1, flowLayoutPanelValue1, flowLayoutPanelLabel2, flowLayoutPanelValue2, m_startPositionY)
                If m_bStatistik Then m_startPositionY = m_startPositionY + 125 Else m_startPositionY = m_startPositionY + 110

                'Clear Flowlayoutpanels for the setting values of the following part
                flowLayoutPanelLabel1.Controls.Clear()
                flowLayoutPanelLabel2.Controls.Clear()
                flowLayoutPanelValue1.Controls.Clear()
                flowLayoutPanelValue2.Controls.Clear()

                ' Settings section: the title is from StatLng(70), underlined like the usage
                ' title.
                e.Graphics.DrawString(m_FormMain.StatLng(70), FontMiddle, Brushes.Black, m_ContentFrame.X, m_startPositionY)
                e.Graphics.DrawLine(BlackPen, m_ContentFrame.X, m_startPositionY + 23, m_ContentFrame.Right, m_startPositionY + 23)
                If m_bStatistik Then m_startPositionY = m_startPositionY + 45 Else m_startPositionY = m_startPositionY + 40

                flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(m_FormMain.DeviceLng(9), 9)) 'mode
                ' The mode row always comes first. The rows after it depend on the selected mode
                ' value.
                Dim modeText As String = DeviceMode.getMode(DeviceModel.getInstance().CurrentDevice.selectedMode).DisplayValue
                flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(modeText, 9))

                ' CPAP and FPAP show one pressure, APAP shows start, minimum and maximum pressure
                ' and the step, and every other mode shows inspiratory and expiratory pressure and
                ' slopes.
                Select Case DeviceModel.getInstance().CurrentDevice.selectedMode

                    Case DeviceMode.CPAP.Value

                        flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(m_FormMain.DeviceLng(7), 9))

                        ' These four device IDs hold the CPAP pressure in PressureInsp rather than
                        ' PressCPAP. Either way the shown value is Saved / convert, so a saved 100
                        ' with convert 10 prints "10 hPa".
                        If DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.TRENDLIFE.ID _
                                Or DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VIVA.ID _
                                Or DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.MONOLEVEL.ID _
                                Or DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.CALYPSO.ID Then

                            Dim m_Param As String = CStr(Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.PressureInsp).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.PressureInsp).convert) & " " & pressureUnitAsText
                            flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(m_Param, 9))

                        Else
                            Dim m_Param As String = CStr(Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.PressCPAP).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.PressCPAP).convert) & " " & pressureUnitAsText
                            flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(m_Param, 9))

                        End If

                        'nach COS
                        Select Case (DeviceModel.getInstance().CurrentDevice.ID)

                            ' For these device IDs, the I-FLEX and E-FLEX rows go to the
                            ' right-hand columns. They take their values from the IFlexResistance
                            ' and EFlexResistance parameters, printed with no unit.
                            Case AcceptedDevices.POINT2AUTOCPAP.ID, AcceptedDevices.CARAAUTOCPAP.ID, AcceptedDevices.POINT2CPAP.ID, AcceptedDevices.CARACPAP.ID,
                                AcceptedDevices.PRUEFENPOINT2.ID,
                                AcceptedDevices.ATMOVITALAUTOCPAP.ID, AcceptedDevices.ATMOVITALCPAP.ID,
                                AcceptedDevices.POINT2ST20.ID, AcceptedDevices.ATMOVITALST20.ID, AcceptedDevices.ATMOVITALS20.ID,
                                AcceptedDevices.POINT2S20.ID,
                                AcceptedDevices.POINT2ST25.ID, AcceptedDevices.ATMOVITALST25.ID
                                Dim unit As String = getResourceString(Deklarationen.PRFrmMain.DeviceLng, 89, "I-FLEX")
                                flowLayoutPanelLabel2.Controls.Add(Me.createIndicationLabel(unit, 9))
                                unit = getResourceString(Deklarationen.PRFrmMain.DeviceLng, 90, "E-FLEX")
                                flowLayoutPanelLabel2.Controls.Add(Me.createIndicationLabel(unit, 9))
                                Dim m_Param As String = Convert.ToString(Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.IFlexResistance).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.IFlexResistance).convert)
                                Dim m_Param2 As String = Convert.ToString(Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.EFlexResistance).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.EFlexResistance).convert)
                                flowLayoutPanelValue2.Controls.Add(Me.createIndicationLabel(m_Param, 9))
                                flowLayoutPanelValue2.Controls.Add(Me.createIndicationLabel(m_Param2, 9))

                        End Select

                    Case DeviceMode.APAP.Value

                        flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(m_FormMain.DeviceLng(1), 9))
                        ' Start and minimum pressure fill the left column, and maximum pressure
                        ' and step fill the right one. All four are Saved divided by convert.
                        Dim m_Pmin As String = CStr(Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.StartPress).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.StartPress).convert) & " " & pressureUnitAsText
                        flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(m_Pmin, 9))
                        flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(m_FormMain.DeviceLng(2), 9))
                        Dim m_mnPressure As String = CStr(Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.MinPress).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.MinPress).convert) & " " & pressureUnitAsText
                        flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(m_mnPressure, 9))
                        flowLayoutPanelLabel2.Controls.Add(Me.createIndicationLabel(m_FormMain.DeviceLng(3), 9))
                        Dim maxDruck As String = Format(Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.MaxPress).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.MaxPress).convert, "") & " " & pressureUnitAsText
                        flowLayoutPanelValue2.Controls.Add(Me.createIndicationLabel(maxDruck, 9))
                        flowLayoutPanelLabel2.Controls.Add(Me.createIndicationLabel(m_FormMain.DeviceLng(4), 9))
                        ' The step uses the parameter's own unit field instead of the pressure
                        ' unit shown on the other pressure rows.
                        Dim m_dsStep As String = Format(Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.PressStep).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.PressStep).convert, "") + " " + Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.PressStep).unit
                        flowLayoutPanelValue2.Controls.Add(Me.createIndicationLabel(m_dsStep, 9))

                        ' The flex rows appear only when the IFlex parameter exists. The labels
                        ' are always I-FLEX and E-FLEX, but the values come from the resistance
                        ' parameters for the listed CPAP IDs and from IFlex and EFlex for all
                        ' other devices.
                        If Deklarationen.ParaNames.IFlex <> -1 Then
                            Dim unit As String = getResourceString(Deklarationen.PRFrmMain.DeviceLng, 89, "I-FLEX")
                            flowLayoutPanelLabel2.Controls.Add(Me.createIndicationLabel(unit, 9))
                            unit = getResourceString(Deklarationen.PRFrmMain.DeviceLng, 90, "E-FLEX")
                            flowLayoutPanelLabel2.Controls.Add(Me.createIndicationLabel(unit, 9))

                            Dim m_Param As String
                            Dim m_Param2 As String
                            'nach COS
                            Select Case (DeviceModel.getInstance().CurrentDevice.ID)

                                Case AcceptedDevices.POINT2AUTOCPAP.ID, AcceptedDevices.CARAAUTOCPAP.ID, AcceptedDevices.POINT2CPAP.ID, AcceptedDevices.CARACPAP.ID,
                                    AcceptedDevices.PRUEFENPOINT2.ID, AcceptedDevices.ATMOVITALAUTOCPAP.ID, AcceptedDevices.ATMOVITALCPAP.ID
                                    m_Param = Convert.ToString(Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.IFlexResistance).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.IFlexResistance).convert)
                                    m_Param2 = Convert.ToString(Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.EFlexResistance).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.EFlexResistance).convert)
                                Case Else
                                    m_Param = Convert.ToString(Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.IFlex).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.IFlex).convert)
                                    m_Param2 = Convert.ToString(Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.EFlex).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.EFlex).convert)
                            End Select
                            flowLayoutPanelValue2.Controls.Add(Me.createIndicationLabel(m_Param, 9))
                            flowLayoutPanelValue2.Controls.Add(Me.createIndicationLabel(m_Param2, 9))
                        End If


                    Case DeviceMode.FPAP.Value

                        flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(m_FormMain.DeviceLng(7), 9))
                        ' In FPAP mode, the single pressure row is read from the PressFlex
                        ' parameter.
                        Dim m_Pmin As String = CStr(Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.PressFlex).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.PressFlex).convert) & " " & pressureUnitAsText
                        flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(m_Pmin, 9))

                        ' Without an IFlex parameter, one flex-level row is printed with the
                        ' FlexLevel parameter's own unit. VIVA2 gets the fixed label
                        ' "Vario-Level", and other devices use DeviceLng(53).
                        If Deklarationen.ParaNames.IFlex = -1 Then

                            If (DeviceModel.getInstance().CurrentDevice.ID = AcceptedDevices.VIVA2.ID) Then
                                flowLayoutPanelLabel2.Controls.Add(Me.createIndicationLabel("Vario-Level", 9))
                            Else
                                flowLayoutPanelLabel2.Controls.Add(Me.createIndicationLabel(m_FormMain.DeviceLng(53), 9))
                            End If

                            Dim m_Pmax As String = CStr(Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.FlexLevel).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.FlexLevel).convert) + " " + Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.FlexLevel).unit
                            flowLayoutPanelValue2.Controls.Add(Me.createIndicationLabel(m_Pmax, 9))
                        Else

                            ' With IFlex present, two rows replace the flex level: IFlex and
                            ' EFlex, each Saved / convert with no unit.
                            Dim unit As String = getResourceString(Deklarationen.PRFrmMain.DeviceLng, 89, "I-FLEX")
                            flowLayoutPanelLabel2.Controls.Add(Me.createIndicationLabel(unit, 9))
                            unit = getResourceString(Deklarationen.PRFrmMain.DeviceLng, 90, "E-FLEX")
                            flowLayoutPanelLabel2.Controls.Add(Me.createIndicationLabel(unit, 9))

                            Dim m_Param As String = Convert.ToString(Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.IFlex).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.IFlex).convert)
                            flowLayoutPanelValue2.Controls.Add(Me.createIndicationLabel(m_Param, 9))
                            Dim m_Param2 As String = Convert.ToString(Deklarationen.prDeviceHandle.DevicePara(Deklarationen.ParaNames.EFlex).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.EFlex).convert)
                            flowLayoutPanelValue2.Controls.Add(Me.createIndicationLabel(m_Param2, 9))
                        End If


                    Case Else
                        'nach COS
                        Select Case (DeviceModel.getInstance().CurrentDevice.ID)

                            ' These device IDs take the two pressure labels from resources 99 and
                            ' 100 (defaults "IPAP" and "EPAP"). Every other device uses
                            ' DeviceLng(41) and DeviceLng(42).
                            Case AcceptedDevices.POINT2ST20.ID, AcceptedDevices.ATMOVITALST20.ID, AcceptedDevices.ATMOVITALS20.ID,
                                AcceptedDevices.POINT2S20.ID, AcceptedDevices.POINT2ST25.ID, AcceptedDevices.ATMOVITALST25.ID
                                Dim unit As String = getResourceString(Deklarationen.PRFrmMain.DeviceLng, 99, "IPAP")
                                flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(unit, 9))
                                unit = getResourceString(Deklarationen.PRFrmMain.DeviceLng, 100, "EPAP")
                                flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(unit, 9))
                            Case Else
                                flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(m_FormMain.DeviceLng(41), 9))
                                flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(m_FormMain.DeviceLng(42), 9))
                        End Select

                        ' Unlike the other pressures, these add ConvertAdd after dividing. For
                        ' example, Saved 80, convert 10 and ConvertAdd 2 print "10" followed by
                        ' the pressure unit.
                        Dim Pressure As String = CStr(Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.PressureInsp).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.PressureInsp).convert + Deklarationen.prDeviceHandle.devicepara(Deklarationen.ParaNames.PressureInsp).ConvertAdd) & " " & pressureUnitAsText
                        flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(Pressure, 9))

                        Dim PressureE As String = CStr(Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.PressureExsp).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.PressureExsp).convert + Deklarationen.prDeviceHandle.devicepara(Deklarationen.ParaNames.PressureExsp).ConvertAdd) & " " & pressureUnitAsText
                        flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(PressureE, 9))

                        flowLayoutPanelLabel2.Controls.Add(Me.createIndicationLabel(m_FormMain.DeviceLng(43), 9))
                        ' The inspiratory and expiratory slopes go to the right-hand columns, each
                        ' with its parameter's own unit.
                        Dim SlopeI As String = CStr(Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.SlopeInsp).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.SlopeInsp).convert) + " " + Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.SlopeInsp).unit
                        flowLayoutPanelValue2.Controls.Add(Me.createIndicationLabel(SlopeI, 9))
                        flowLayoutPanelLabel2.Controls.Add(Me.createIndicationLabel(m_FormMain.DeviceLng(44), 9))
                        Dim SlopeE As String = CStr(Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.SlopeExsp).Saved / Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.SlopeExsp).convert) + " " + Deklarationen.prDeviceHandle.devicePara(Deklarationen.ParaNames.SlopeExsp).unit
                        flowLayoutPanelValue2.Controls.Add(Me.createIndicationLabel(SlopeE, 9))

                End Select

                ' The event-limit row uses the same condition as the statistics-days row above.
                ' Its value is Deklarationen.EventLimit followed by DeviceLng(36).
                If DeviceModel.getInstance().CurrentDevice.CanTherapyDataRecording Or DeviceModel.getInstance().CurrentDevice.DataSource.ID = DeviceGroupId.SD_Device Then
                    flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(m_FormMain.StatLng(7), 9))
                    Dim m_EventLimit As String = Deklarationen.EventLimit & " " & m_FormMain.DeviceLng(36)
                    flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(m_EventLimit, 9))

                End If

                paintTextBlocks(e, flowLayoutPanelLabel1, flowLayoutPanelValue1, flowLayoutPanelLabel2, flowLayoutPanelValue2, m_startPositionY)
                ' After the settings block, flex-type statistic devices and non-statistic devices
                ' advance 85. Other statistic devices advance 133.
                If m_bStatistik Then
                    Select Case DeviceModel.getInstance().CurrentDevice.ID
                        Case AcceptedDevices.TREND2FLEX.ID, AcceptedDevices.VECTORETIFLEX.ID, AcceptedDevices.VECTORETFLEX.ID, AcceptedDevices.VIVA4FLEX.ID, AcceptedDevices.CARATETIFLEX.ID, AcceptedDevices.ATMOIVORYFLEX.ID
                            m_startPositionY = m_startPositionY + 85
                        Case Else
                            m_startPositionY = m_startPositionY + 133
                    End Select
                Else
                    m_startPositionY = m_startPositionY + 85
                End If

                'clear flowlayoutpanel
                flowLayoutPanelLabel1.Controls.Clear()
                flowLayoutPanelLabel2.Controls.Clear()
                flowLayoutPanelValue1.Controls.Clear()
                flowLayoutPanelValue2.Controls.Clear()

                ' The efficiency table and the page ending below run only for statistic devices.
                ' Other devices go straight to analysis and conclusion.
                If m_bStatistik Then
                    Dim dataeffectivity As Hashtable = Me.getEDSdataTable()
                    If Not dataeffectivity Is Nothing Then
                        ' Five rows are read by key: Day, Week, Month, HalfYear and Year. A table
                        ' with fewer than five entries skips the title and every row, leaving the
                        ' panels empty.
                        If dataeffectivity.Count >= 5 Then

                            e.Graphics.DrawString(getResourceString(Deklarationen.PRFrmMain.PrintLng, 25, "Efficiency data"), FontMiddle, Brushes.Black, m_ContentFrame.X, m_startPositionY)
                            e.Graphics.DrawLine(BlackPen, m_ContentFrame.X, m_startPositionY + 23, m_ContentFrame.Right, m_startPositionY + 23)
                            m_startPositionY = m_startPositionY + 45

                            Dim headerObjects As String
                            Dim headerSubObjects As String
                            Dim bEds_average As String
                            Dim bEds_week As String
                            Dim bEds_halfyear As String

                            ' Table columns are row name, leakage, AHI or AI, and usage. The four
                            ' panels act as these columns rather than as label/value pairs.
                            headerSubObjects = getResourceString(Deklarationen.PRFrmMain.DataLng, 25, "Leakage")
                            ' The index column is titled AHI by default and for the listed IDs.
                            ' Other devices are titled AHI only when the IFlex parameter exists,
                            ' and AI otherwise.
                            Dim strAHI As String = getResourceString(Deklarationen.PRFrmMain.StatLng, 17, "AHI") 'AHI AI
                            If (DeviceModel.getInstance().CurrentDevice IsNot Nothing) Then

                                Select Case DeviceModel.getInstance().CurrentDevice.ID

                                    Case AcceptedDevices.CARATETIAUTO.ID, AcceptedDevices.ICARATETIAUTO.ID, AcceptedDevices.TREND2AUTO.ID,
                                        AcceptedDevices.VECTORETAUTO.ID, AcceptedDevices.VECTORETIAUTO.ID, AcceptedDevices.VIVA4AUTO.ID,
                                        AcceptedDevices.POINT2AUTOCPAP.ID, AcceptedDevices.CARAAUTOCPAP.ID, AcceptedDevices.POINT2CPAP.ID, AcceptedDevices.CARACPAP.ID,
                                        AcceptedDevices.PRUEFENPOINT2.ID,
                                        AcceptedDevices.ATMOVITALAUTOCPAP.ID, AcceptedDevices.ATMOVITALCPAP.ID, AcceptedDevices.ATMOIVORYAUTO.ID,
                                        AcceptedDevices.POINT2ST20.ID, AcceptedDevices.ATMOVITALST20.ID, AcceptedDevices.ATMOVITALST25.ID, AcceptedDevices.POINT2S20.ID, AcceptedDevices.POINT2ST25.ID, AcceptedDevices.ATMOVITALS20.ID

                                        strAHI = getResourceString(Deklarationen.PRFrmMain.StatLng, 17, "AHI") 'AHI AI
                                    Case Else
                                        If (Deklarationen.ParaNames.IFlex <> -1) Then
                                            strAHI = getResourceString(Deklarationen.PRFrmMain.StatLng, 17, "AHI") 'AHI AI
                                        Else
                                            strAHI = getResourceString(Deklarationen.PRFrmMain.NightLng, 23, "AI")
                                        End If
                                End Select
                            End If
                            Dim strUsage As String = getResourceString(Deklarationen.PRFrmMain.NightLng, 19, "Usage")

                            'header
                            flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(String.Empty, 9))
                            flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(headerSubObjects, 9))
                            flowLayoutPanelLabel2.Controls.Add(Me.createIndicationLabel(strAHI, 9))
                            flowLayoutPanelValue2.Controls.Add(Me.createIndicationLabel(strUsage, 9))

                            'day
                            headerObjects = getResourceString(Deklarationen.PRFrmMain.NightLng, 14, "Day")
                            flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(headerObjects, 9))

                            ' Hashtable.Item returns Object, which is assigned straight to
                            ' EDS_Entry. Each row reads leakage percent, apnea-hypopnea index and
                            ' average usage hours as display strings, whatever the variable names
                            ' suggest.
                            Dim eds_entry_average As EDS_Entry = dataeffectivity.Item(EDS_Entry.AverageEnum.Day)
                            bEds_average = eds_entry_average.LeckageInPercentString
                            bEds_week = eds_entry_average.ApnoeHypopnoeIndexString
                            bEds_halfyear = eds_entry_average.AverageUsageHoursString
                            flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(bEds_average, 9))
                            flowLayoutPanelLabel2.Controls.Add(Me.createIndicationLabel(bEds_week, 9))
                            flowLayoutPanelValue2.Controls.Add(Me.createIndicationLabel(bEds_halfyear, 9))

                            'week
                            headerObjects = getResourceString(Deklarationen.PRFrmMain.NightLng, 20, "Week")
                            flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(headerObjects, 9))

                            Dim eds_entry_week As EDS_Entry = dataeffectivity.Item(EDS_Entry.AverageEnum.Week)
                            bEds_average = eds_entry_week.LeckageInPercentString
                            bEds_week = eds_entry_week.ApnoeHypopnoeIndexString
                            bEds_halfyear = eds_entry_week.AverageUsageHoursString
                            flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(bEds_average, 9))
                            flowLayoutPanelLabel2.Controls.Add(Me.createIndicationLabel(bEds_week, 9))
                            flowLayoutPanelValue2.Controls.Add(Me.createIndicationLabel(bEds_halfyear, 9))

                            'month
                            headerObjects = "1 " & getResourceString(Deklarationen.PRFrmMain.NightLng, 16, "Month")
                            flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(headerObjects, 9))

                            Dim eds_entry_month As EDS_Entry = dataeffectivity.Item(EDS_Entry.AverageEnum.Month)
                            bEds_average = eds_entry_month.LeckageInPercentString
                            bEds_week = eds_entry_month.ApnoeHypopnoeIndexString
                            bEds_halfyear = eds_entry_month.AverageUsageHoursString
                            flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(bEds_average, 9))
                            flowLayoutPanelLabel2.Controls.Add(Me.createIndicationLabel(bEds_week, 9))
                            flowLayoutPanelValue2.Controls.Add(Me.createIndicationLabel(bEds_halfyear, 9))

                            'half year
                            headerObjects = "6 " & getResourceString(Deklarationen.PRFrmMain.NightLng, 15, "Months")
                            flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(headerObjects, 9))

                            Dim eds_entry_halfYear As EDS_Entry = dataeffectivity.Item(EDS_Entry.AverageEnum.HalfYear)
                            bEds_average = eds_entry_halfYear.LeckageInPercentString
                            bEds_week = eds_entry_halfYear.ApnoeHypopnoeIndexString
                            bEds_halfyear = eds_entry_halfYear.AverageUsageHoursString
                            flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(bEds_average, 9))
                            flowLayoutPanelLabel2.Controls.Add(Me.createIndicationLabel(bEds_week, 9))
                            flowLayoutPanelValue2.Controls.Add(Me.createIndicationLabel(bEds_halfyear, 9))

                            'year
                            headerObjects = getResourceString(Deklarationen.PRFrmMain.NightLng, 21, "Year")
                            flowLayoutPanelLabel1.Controls.Add(Me.createIndicationLabel(headerObjects, 9))

                            Dim eds_entry_year As EDS_Entry = dataeffectivity.Item(EDS_Entry.AverageEnum.Year)
                            bEds_average = eds_entry_year.LeckageInPercentString
                            bEds_week = eds_entry_year.ApnoeHypopnoeIndexString
                            bEds_halfyear = eds_entry_year.AverageUsageHoursString
                            flowLayoutPanelValue1.Controls.Add(Me.createIndicationLabel(bEds_average, 9))
                            flowLayoutPanelLabel2.Controls.Add(Me.createIndicationLabel(bEds_week, 9))
                            flowLayoutPanelValue2.Controls.Add(Me.createIndicationLabel(bEds_halfyear, 9))
                        End If
                    End If
                    ' Called for every statistic device even if the table was skipped, and Y then
                    ' always advances 145.
                    paintTableAndText(e, flowLayoutPanelLabel1, flowLayoutPanelValue1, flowLayoutPanelLabel2, flowLayoutPanelValue2, m_startPositionY, False)
                    m_startPositionY = m_startPositionY + 145
                    'clear flowlayoutpanel
                    flowLayoutPanelLabel1.Controls.Clear()
                    flowLayoutPanelLabel2.Controls.Clear()
                    flowLayoutPanelValue1.Controls.Clear()
                    flowLayoutPanelValue2.Controls.Clear()
                    ' The ending applies when the data source is not CPAP or the save type is
                    ' THS_COS_EDS. Auto devices mark an additional evaluation page, flex devices
                    ' print analysis and conclusion 30 units higher, and every other device prints
                    ' an attachment.
                    If (DeviceModel.getInstance().CurrentDevice.DataSource.ID <> DeviceGroupId.CPAP) Or (DeviceModel.getInstance().CurrentDevice.EEPROMsaveType = Enum_EEPROMsavingType.THS_COS_EDS) Then
                        Select Case DeviceModel.getInstance().CurrentDevice.ID
                            Case AcceptedDevices.AUTOTREND.ID, AcceptedDevices.TREND_EVENT.ID,
                                AcceptedDevices.VECTORETAUTO.ID, AcceptedDevices.VECTORETIAUTO.ID, AcceptedDevices.CARATETIAUTO.ID, AcceptedDevices.TREND2AUTO.ID, AcceptedDevices.VIVA4AUTO.ID,
                                AcceptedDevices.ICARATETIAUTO.ID, AcceptedDevices.ATMOIVORYAUTO.ID
                                ' Auto devices draw nothing more below the table on this page.
                                ' They set m_printAdditionalEvaluationPage and add one to
                                ' m_additionalDocumentCnt.
                                m_printAdditionalEvaluationPage = True
                                m_additionalDocumentCnt = m_additionalDocumentCnt + 1
                            Case AcceptedDevices.TREND2FLEX.ID, AcceptedDevices.VECTORETIFLEX.ID, AcceptedDevices.VECTORETFLEX.ID, AcceptedDevices.VIVA4FLEX.ID, AcceptedDevices.CARATETIFLEX.ID,
                                AcceptedDevices.ATMOIVORYFLEX.ID
                                m_startPositionY = m_startPositionY - 30
                                printAnalyseAndConclusion(e, m_startPositionY)
                            Case Else
                                printAttachment(e, m_startPositionY)
                        End Select
                    Else
                        ' CPAP data sources that are not THS_COS_EDS always end with the
                        ' attachment.
                        printAttachment(e, m_startPositionY)
                    End If

                Else
                    printAnalyseAndConclusion(e, m_startPositionY)
                End If


                ' The date and signature are drawn on every path through the method, after
                ' whatever ending was chosen.
                writeDateAndSignature(e)
                log.DebugFormat("<end print Evaluation Page 1 ")
            Catch ex As Exception
                log.Error("error while print Evaluation Page 1", ex)
                ' A bare Throw rethrows the same exception with its original stack trace, after it
                ' has been logged.
                Throw
            End Try
        End Sub

#End Region

#End Region

    End Class

End Class
