' Builds and fills the statistical protocol window for the device currently selected in the device
' model. The constructor runs a fixed sequence: it stores the owning main form, then hides or
' shows table rows and settings panels for the device type and data source, then loads localized
' label texts and the pressure unit, then calls getDataAndRefresh, and finally centers the table
' labels. Because the row visibility and m_PressureUnit are set before getDataAndRefresh runs,
' that call sees the final layout and unit. Both setup methods catch and log their own exceptions,
' so a failure there does not stop the form from being constructed.
Imports System.Reflection
Imports log4net
Imports System.ComponentModel
Imports ObdeRa.common
Partial Public Class FrmStatisticProtocol
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One logger is shared by all instances and is named after the declaring type, which is found
    ''' through reflection.
    ''' </summary>
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod.DeclaringType)

    ''' <summary>
    ''' InitializeComponent must run first, because every later step uses the designer-created
    ''' panels and labels.
    ''' </summary>
    Public Sub New(ByVal mainProg As Form)

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()
        Me.Icon = gui.ViewUtils.GetEmbeddedIcon
        ' The owning main form is kept in m_FrmMain before any other setup step runs.
        m_FrmMain = mainProg
        ' Layout is decided before the texts and data are loaded. Rows are only toggled through
        ' Visible, so they keep their place in the control tree.
        setDeviceSpecificBody()
        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        refreshTexts()
        getDataAndRefresh()
        'Alle Labels im Table zentrieren
        centralizeAllTableLabels(PnlTable)
    End Sub

    ''' <summary>
    ''' The apnea row and its filler start hidden. Only the flex-device branch can show them again,
    ''' so devices outside that list never show them.
    ''' </summary>
    Private Sub setDeviceSpecificBody()
        Try
            PnlTableRowApnoe.Visible = False
            PnlTableRowFillerApnoe.Visible = False

            ' Device IDs in neither Case list skip the Select completely. For those devices only
            ' the apnea rows and the PDB-dependent rows further down can be hidden.
            Select Case devicelog.DeviceModel.getInstance().CurrentDevice.ID
                Case devicedef.AcceptedDevices.CARATETIFLEX.ID, _
                devicedef.AcceptedDevices.VECTORETIFLEX.ID, _
                devicedef.AcceptedDevices.VECTORETFLEX.ID, _
                devicedef.AcceptedDevices.TREND2FLEX.ID, _
                devicedef.AcceptedDevices.VIVA4FLEX.ID, _
                devicedef.AcceptedDevices.ATMOIVORYFLEX.ID

                    ' When ParaNames.IFlex is -1, the third current-settings panel is disposed
                    ' instead of hidden. It therefore cannot be shown again on this form instance.
                    If ParaNames.IFlex = -1 Then PnlActualSettingsPart3.Dispose()
                    PnlTableRowFiller2.Visible = False
                    PnlTableRow3.Visible = False
                    PnlTableRowFiller3.Visible = False

                    PnlTableRow4.Visible = False
                    PnlTableRowFiller4.Visible = False

                    PnlTableRow5.Visible = False
                    PnlTableRowFiller5.Visible = False

                    PnlTableRow6.Visible = False
                    PnlTableRowFiller6.Visible = False

                    PnlTableRow7.Visible = False
                    PnlTableRowFiller7.Visible = False

                    PnlTableRow8.Visible = False
                    PnlTableRowFiller8.Visible = False

                    PnlTableRow9.Visible = False
                    Lbl90percentOfEventUnderSomePRessure.Visible = False

                    ' Both conditions are evaluated because And does not short-circuit. For
                    ' example, an SD device with IFlex = 3 shows the apnea rows again, along with
                    ' rows 6 and 9 and the event-pressure label.
                    If (devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID = devicedef.DeviceGroupId.SD_Device) And Not (ParaNames.IFlex = -1) Then
                        '*** Show Apnea Infos ***
                        PnlTableRowFillerApnoe.Visible = True
                        PnlTableRowApnoe.Visible = True
                        '*** for having also an Event Info for Cumulative Apnoea in Table ***
                        PnlTableRowFiller5.Visible = True
                        PnlTableRow6.Visible = True
                        '*** another Event Info ***
                        PnlTableRowFiller8.Visible = True
                        PnlTableRow9.Visible = True
                        Lbl90percentOfEventUnderSomePRessure.Visible = True
                    End If

                ' This device group hides only filler 6, row 7 and the event-pressure label, and
                ' keeps rows 2 to 6, 8 and 9.
                Case devicedef.AcceptedDevices.POINT2AUTOCPAP.ID, _
                devicedef.AcceptedDevices.POINT2CPAP.ID, _
                devicedef.AcceptedDevices.PRUEFENPOINT2.ID, _
                devicedef.AcceptedDevices.ATMOVITALAUTOCPAP.ID, _
                devicedef.AcceptedDevices.ATMOVITALCPAP.ID, _
                devicedef.AcceptedDevices.POINT2ST20.ID, _
                devicedef.AcceptedDevices.ATMOVITALST20.ID, _
                devicedef.AcceptedDevices.ATMOVITALST25.ID, _
                devicedef.AcceptedDevices.POINT2S20.ID, _
                devicedef.AcceptedDevices.ATMOVITALS20.ID, _
                devicedef.AcceptedDevices.POINT2ST25.ID


                    PnlTableRowFiller6.Visible = False
                    PnlTableRow7.Visible = False
                    Lbl90percentOfEventUnderSomePRessure.Visible = False


            End Select

            ' This check runs for every device after the Select. Rows 10 and 11 and fillers 9 and
            ' 10 stay visible only when the data source is PDB.
            If devicelog.DeviceModel.getInstance().CurrentDevice.DataSource.ID <> devicedef.DeviceGroupId.PDB Then
                PnlTableRowFiller9.Visible = False
                PnlTableRow10.Visible = False
                PnlTableRowFiller10.Visible = False
                PnlTableRow11.Visible = False

            End If

        Catch ex As Exception
            ' An exception stops the remaining visibility changes. The form then opens with
            ' whatever layout was set up to that point.
            log.ErrorFormat("Error in Method: setDeviceSpecificBody " + ex.ToString, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Each label gets its text from a resource table (StatLng, NightLng, DeviceLng or DataLng) and
    ''' an index, with an English fallback string passed as the third argument.
    ''' </summary>
    Private Sub refreshTexts()
        Try
            Me.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 0, "Statistical Analysis")
            '****************************************************************************************
            LblRecordingPeriod.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 1, "Recording Period")
            LblTherapeuticUsedDays.Text = ResourceTools.getResourceString(PRFrmMain.NightLng, 12, "Therapy Days")
            LblCountOfSelectedDays.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 2, "Number of selected Days")
            LblActualSettings.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 70, "Current Settings")
            LblMode.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 69, "Mode")
            LblBottomPressureBorder.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 4, "Min. Pressure")
            LblPressureRising.Text = ResourceTools.getResourceString(PRFrmMain.DeviceLng, 4, "Pressure Steepness")
            LblBorderForEvents.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, StatResourcesIndex.THRESHOLD, "Lower Event Threshold")
            LblStartPressureText.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 3, "Start Pressure")

            LblTopPressureBorder.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 5, " Max. Pressure")
            LblTableAverage.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 8, "Average ")
            LblTableMinimum.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 9, "Min.")
            LblTableMaximum.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 10, "Max.")
            LblTablePressure.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 11, "Pressure")
            LblTableApnoe.Text = ResourceTools.getResourceString(PRFrmMain.DataLng, 18, "Apnea")
            LblTableZentralApnoe.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 12, "Central Sleep Apnea")
            LblTableObstructiveApnoe.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 13, "Obstructive Sleep Apnea")
            LblTableMergedApnoe.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 14, "Mixed Sleep Apnea")
            LblTableHypopnoe.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 15, "Hypopnea")
            LblTableRespiration.Text = ResourceTools.getResourceString(PRFrmMain.DataLng, 13, "Airway Constriction")
            LblTableSnoringPhase.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 16, "Snoring")
            LblTableAHI.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 17, "RDI")
            '****************************************************************************************
            LblTableOxigen.Text = ResourceTools.getResourceString(PRFrmMain.DataLng, 33, "Oxygen")
            LblTablePulse.Text = ResourceTools.getResourceString(PRFrmMain.DataLng, 34, "Pulse")
            '****************************************************************************************
            Lbl90percentUnderSomePressure.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, StatResourcesIndex.PERCENT_OF_TIME_WAS_BELOW_THERAPY_PRESSURE_OF, "??A % of Time Therapy Pressure was below ??C ??D.")
            Lbl90percentOfEventUnderSomePRessure.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, StatResourcesIndex.PERCENT_OF_EVENTS_OCCURRED_AT_A_THERAPY_PRESSURE_OF_LESS_THAN, "??A % of Events occurred at a Therapy Pressure of less than ??C ??D.")

            ' hPa is the default unit. It is replaced only when Device.DevicePara exists and
            ' ParaNames.PressureUnit is not -1; in that case the saved value of that parameter is
            ' converted to a unit string.
            m_PressureUnit = "hPa"
            If Not Device.DevicePara Is Nothing Then
                If Not ParaNames.PressureUnit = -1 Then m_PressureUnit = gui.ViewUtils.getUnitString(prDeviceHandle.DevicePara(ParaNames.PressureUnit).Saved)
            End If

        Catch ex As Exception
            ' When an exception is caught here, the labels not yet assigned keep their designer
            ' text. m_PressureUnit keeps its last assigned value.
            log.Error("error while tried to update Text in Statistic Protocol", ex)
        End Try

    End Sub

End Class
