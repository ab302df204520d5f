' Shows a print dialog where the user picks an installed printer, a copy count and the documents
' to print, then hands that choice to the Printer model. On load, arrangeDocuments takes the
' device's document arrangement from the Printer model. It moves only the matching panels and
' check boxes into PanelDokumente and ChkBoxPanel and records which check box stands for each
' document. translateNames, setCheckedStatusFromIni and setAbility then set texts, restore saved
' ticks and enable panels for the current device. On OK, tellPrintWithChecklist walks the same
' arrangement through that map and passes the ticked documents to Printer.print. Both buttons
' close through closeThisDialog, which saves the ticks into IniData as an array ordered like
' ChkBoxList.
Imports System.Drawing.Printing
Imports System.Reflection
Imports ObdeRa.common
Imports ObdeRa.Deklarationen
Imports ObdeRa.gui

Public Class FrmPrint
    ''' <summary>
    ''' Fixed order of every document check box. A box's index here is its slot in
    ''' IniData.PrintChkStates for both reading and writing, so reordering or inserting entries
    ''' shifts which saved tick lands on which box.
    ''' </summary>
    Private ChkBoxList() As CheckBox
    Private m_IniData As IniData
    Private m_PrinterModel As Printer
    ''' <summary>
    ''' Maps each Printer.Document of the current arrangement to the check box that decides whether
    ''' it is printed. It is filled by arrangeDocuments and read by tellPrintWithChecklist, and
    ''' stays Nothing when the device reports no arrangement.
    ''' </summary>
    Private m_DocumentChkBoxTable As Hashtable
    ''' <summary>
    ''' Document list from the Printer model. Its order drives both the layout in arrangeDocuments
    ''' and the order of documents handed to print.
    ''' </summary>
    Private m_curDocumentArrangement As IList
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(MethodBase.GetCurrentMethod.DeclaringType)

    Public Sub New(ByVal myIniData As IniData, ByVal myPrinterModel As Printer)
        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Initialisierungen, die nach dem InitializeComponent()-Aufruf hinzugefügt werden.
        Try
            Me.Icon = ViewUtils.GetEmbeddedIcon()

            ' Both setCheckedStatusFromIni and writeCheckStatesToIni index this array by position,
            ' so its order has to match the order of the saved state array.
            ChkBoxList = New CheckBox() {ChkPatientdata, ChkDeviceSettings, ChkTimesNCounters,
                                         ChkEvaluation, ChkTherapie, ChkTherapieProtocol, ChkDataNEvents, ChkAlertsNEvents, ChkTempPressureDistribution, ChkPressEffect,
                                         ChkCentralApnoeOccurrence, ChkObstructiveApnoeOccurrence, ChkMergedApnoeOccurrence, ChkHypopnoeOccurrence, ChkAirwayContractionOccurence,
                                         ChkDurationOfSnoring, ChkHyperventilationOccurence, ChkAdjustmentphaseOccurence, ChkLeakageOccurence, ChkCommonArtefactOccurence, ChkMouthexpirationOccurence, ChkCPAPBasepressureOccurence}

            m_IniData = myIniData
            m_PrinterModel = myPrinterModel

        Catch ex As Exception
            ' Errors are only logged, so the form can still open with fields left unset.
            log.ErrorFormat("FrmPrint-Dialog Initialisierung in constructor , " & ex.ToString, "FrmPrint.vb")
        End Try
    End Sub

    Private Sub FrmPrint_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            Dim printer As String

            ' Lists every printer installed on the machine by name, the same names
            ' PrinterSettings.PrinterName accepts.
            CboPrinterNames.Items.Clear()
            For Each printer In Printing.PrinterSettings.InstalledPrinters
                CboPrinterNames.Items.Add(printer)
            Next

            ' IndexOf gives -1 when the model's current printer is not in the list, which leaves
            ' the box empty and the model's printer unchanged. A match raises
            ' SelectedIndexChanged, which writes the same name back to the model.
            CboPrinterNames.SelectedIndex = CboPrinterNames.Items.IndexOf(m_PrinterModel.m_PrintDialog.PrinterSettings.PrinterName)

            ' Order matters here. Layout runs first, then texts, then saved ticks, and setAbility
            ' last, so the panel enabling it derives from ChkEvaluation sees the restored tick.
            arrangeDocuments()
            translateNames()
            setCheckedStatusFromIni()
            setAbility()
        Catch ex As Exception
            log.ErrorFormat("FrmPrint-Dialog Initialisierung in Method: FrmPrint_Load , " & ex.ToString, "FrmPrint.vb")
        End Try
    End Sub

    ''' <summary>
    ''' The dialog sizes itself (AutoSize, GrowAndShrink) to its top-docked panels. Windows gives it
    ''' the width of the widest such panel and never less than MinimumSize; Mono's layout counts no
    ''' width for top-docked panels and ignores a form's MinimumSize, so the same rule is kept here.
    ''' </summary>
    Protected Overrides Sub SetBoundsCore(ByVal x As Integer, ByVal y As Integer, ByVal width As Integer, ByVal height As Integer, ByVal specified As System.Windows.Forms.BoundsSpecified)
        ' Example: a requested width of 250 with a MinimumSize width of 300 becomes 300. A visible
        ' top-docked panel preferring a client width of 400 then raises it to 400 plus the window
        ' border width that SizeFromClientSize adds.
        width = Math.Max(width, Me.MinimumSize.Width)
        For Each curControl As Control In Me.Controls
            ' Only visible top- or bottom-docked children count, so hidden panels such as
            ' PnlMiddle without an IniData do not widen the dialog.
            If curControl.Visible And (curControl.Dock = DockStyle.Top Or curControl.Dock = DockStyle.Bottom) Then
                width = Math.Max(width, Me.SizeFromClientSize(curControl.PreferredSize).Width)
            End If
        Next
        MyBase.SetBoundsCore(x, y, width, height, specified)
    End Sub

    ''' <summary>
    ''' Cancel still stores the current ticks, because closeThisDialog writes them before closing.
    ''' </summary>
    Private Sub BtnCancel_Click(sender As Object, e As EventArgs) Handles BtnCancel.Click
        closeThisDialog()
    End Sub

    Private Sub BtnOK_Click(sender As Object, e As EventArgs) Handles BtnOK.Click
        ' Printing runs before closing, so the form and its controls are still live while the
        ' Printer model reads PanelImageCollection and the settings.
        tellPrintWithChecklist()
        closeThisDialog()
    End Sub

    Private Sub arrangeDocuments()
        Try
            ' Clearing removes the panels the designer placed. Afterwards only documents named in
            ' the device's arrangement reappear, in the arrangement's order.
            PanelDokumente.Controls.Clear()
            ChkBoxPanel.Controls.Clear()
            If (m_IniData IsNot Nothing) Then
                ' The arrangement comes from the Printer model, not from IniData. IniData only
                ' gates whether a document layout is shown at all.
                m_curDocumentArrangement = m_PrinterModel.DocumentarrangementOfDevice

                If (Not m_curDocumentArrangement Is Nothing) Then
                    PanelDokumente.Controls.Add(DocumentPanelDevider1)
                    ' A fresh table on each call. A document listed twice in the arrangement makes
                    ' Hashtable.Add throw, which is logged and leaves the remaining documents
                    ' unplaced.
                    m_DocumentChkBoxTable = New Hashtable

                    'jetzt die Papel-Dokumente 
                    For Each document As Printer.Document In m_curDocumentArrangement
                        Select Case document
                            Case Printer.Document.Patienhtendata
                                PanelDokumente.Controls.Add(DocumentPanelDevider2)
                                ' BringToFront gives each newly added divider the front z-order
                                ' slot. For docked controls this places it after the ones added
                                ' before it, so the list follows the arrangement order.
                                DocumentPanelDevider2.BringToFront()
                                m_DocumentChkBoxTable.Add(document, ChkPatientdata)

                            Case Printer.Document.DeviceSettings
                                PanelDokumente.Controls.Add(DocumentPanelDevider3)
                                DocumentPanelDevider3.BringToFront()
                                m_DocumentChkBoxTable.Add(document, ChkDeviceSettings)

                            Case Printer.Document.TimesNCounter
                                PanelDokumente.Controls.Add(DocumentPanelDevider4)
                                DocumentPanelDevider4.BringToFront()
                                m_DocumentChkBoxTable.Add(document, ChkTimesNCounters)

                            Case Printer.Document.Evaluation
                                PanelDokumente.Controls.Add(DocumentPanelDevider5)
                                DocumentPanelDevider5.BringToFront()
                                m_DocumentChkBoxTable.Add(document, ChkEvaluation)

                            Case Printer.Document.TherapiecalendarALL
                                ' The therapy calendar adds its whole panel, which holds more than
                                ' one control, and is not brought to front.
                                ChkBoxPanel.Controls.Add(PnlTherapiecalendar)
                                m_DocumentChkBoxTable.Add(document, ChkTherapie)

                            Case Printer.Document.TherapiecalendarProtocoll
                                ChkBoxPanel.Controls.Add(ChkTherapieProtocol)
                                ChkTherapieProtocol.BringToFront()

                                m_DocumentChkBoxTable.Add(document, ChkTherapieProtocol)

                            Case Printer.Document.DataNEvents
                                ChkBoxPanel.Controls.Add(ChkDataNEvents)
                                ChkDataNEvents.BringToFront()
                                m_DocumentChkBoxTable.Add(document, ChkDataNEvents)

                            Case Printer.Document.AlertNParameter
                                ' The alerts entry adds PnlPrintAPC, but its check box
                                ' ChkAlertsNEvents is what decides printing.
                                ChkBoxPanel.Controls.Add(PnlPrintAPC)
                                PnlPrintAPC.BringToFront()
                                m_DocumentChkBoxTable.Add(document, ChkAlertsNEvents)


                            Case Printer.Document.TimeDistibution
                                ChkBoxPanel.Controls.Add(ChkTempPressureDistribution)
                                ChkTempPressureDistribution.BringToFront()
                                m_DocumentChkBoxTable.Add(document, ChkTempPressureDistribution)

                            Case Printer.Document.PressEffects
                                ChkBoxPanel.Controls.Add(ChkPressEffect)
                                ChkPressEffect.BringToFront()

                                m_DocumentChkBoxTable.Add(document, ChkPressEffect)
                            Case Printer.Document.CentralApnoeOccurrence
                                ChkBoxPanel.Controls.Add(ChkCentralApnoeOccurrence)
                                ChkCentralApnoeOccurrence.BringToFront()

                                m_DocumentChkBoxTable.Add(document, ChkCentralApnoeOccurrence)

                            Case Printer.Document.ObstructiveApnoeOccurrence
                                ChkBoxPanel.Controls.Add(ChkObstructiveApnoeOccurrence)
                                ChkObstructiveApnoeOccurrence.BringToFront()

                                m_DocumentChkBoxTable.Add(document, ChkObstructiveApnoeOccurrence)

                            Case Printer.Document.MergedApnoeOccurrence
                                ChkBoxPanel.Controls.Add(ChkMergedApnoeOccurrence)
                                ChkMergedApnoeOccurrence.BringToFront()

                                m_DocumentChkBoxTable.Add(document, ChkMergedApnoeOccurrence)

                            ' Both hypopnoea variants share one check box, so ticking it selects
                            ' every variant present in the arrangement.
                            Case Printer.Document.HypopnoeOccurrence, Printer.Document.HypopnoeFromMergedApnoeOccurrence
                                ChkBoxPanel.Controls.Add(ChkHypopnoeOccurrence)
                                ChkHypopnoeOccurrence.BringToFront()

                                m_DocumentChkBoxTable.Add(document, ChkHypopnoeOccurrence)

                            Case Printer.Document.AirwayContractionOccurrence
                                ChkBoxPanel.Controls.Add(ChkAirwayContractionOccurence)
                                ChkAirwayContractionOccurence.BringToFront()

                                m_DocumentChkBoxTable.Add(document, ChkAirwayContractionOccurence)

                            Case Printer.Document.SnoringOccurence
                                ChkBoxPanel.Controls.Add(ChkDurationOfSnoring)
                                ChkDurationOfSnoring.BringToFront()

                                m_DocumentChkBoxTable.Add(document, ChkDurationOfSnoring)

                            Case Printer.Document.HyperventilationOccurence
                                ChkBoxPanel.Controls.Add(ChkHyperventilationOccurence)
                                ChkHyperventilationOccurence.BringToFront()

                                m_DocumentChkBoxTable.Add(document, ChkHyperventilationOccurence)

                            Case Printer.Document.AdjustmentphaseOccurence
                                ChkBoxPanel.Controls.Add(ChkAdjustmentphaseOccurence)
                                ChkAdjustmentphaseOccurence.BringToFront()

                                m_DocumentChkBoxTable.Add(document, ChkAdjustmentphaseOccurence)

                            Case Printer.Document.LeakageOccurence
                                ChkBoxPanel.Controls.Add(ChkLeakageOccurence)
                                ChkLeakageOccurence.BringToFront()

                                m_DocumentChkBoxTable.Add(document, ChkLeakageOccurence)

                            Case Printer.Document.CommonArtefactOccurence
                                ChkBoxPanel.Controls.Add(ChkCommonArtefactOccurence)
                                ChkCommonArtefactOccurence.BringToFront()

                                m_DocumentChkBoxTable.Add(document, ChkCommonArtefactOccurence)

                            Case Printer.Document.MouthexpirationOccurence
                                ChkBoxPanel.Controls.Add(ChkMouthexpirationOccurence)
                                ChkMouthexpirationOccurence.BringToFront()

                                m_DocumentChkBoxTable.Add(document, ChkMouthexpirationOccurence)

                            Case Printer.Document.CPAPBasepressureOccurence
                                ChkBoxPanel.Controls.Add(ChkCPAPBasepressureOccurence)
                                ChkCPAPBasepressureOccurence.BringToFront()

                                m_DocumentChkBoxTable.Add(document, ChkCPAPBasepressureOccurence)

                        End Select
                    Next
                End If

            Else
                ' Without IniData the document area is hidden, and tellPrintWithChecklist prints a
                ' fixed test document instead of a selection.
                PnlMiddle.Visible = False
            End If

        Catch ex As Exception
            log.ErrorFormat("Error in Method: arrangeDocuments , " & ex.ToString, "FrmPrint.vb")
        End Try

    End Sub

    Private Sub setCheckedStatusFromIni()
        Try
            If m_IniData IsNot Nothing Then
                If m_IniData.PrintChkStates IsNot Nothing Then
                    ' Saved states only ever set ticks. An entry of False leaves the box as the
                    ' designer made it. More saved entries than boxes make ChkBoxList(i) throw,
                    ' and the throw is logged, so the entries after it are ignored.
                    For i = 0 To m_IniData.PrintChkStates.Length - 1
                        ' Example: PrintChkStates(3) = True ticks ChkEvaluation, the fourth entry
                        ' of ChkBoxList. That in turn raises CheckedChanged and enables
                        ' ChkBoxPanel.
                        If m_IniData.PrintChkStates(i) = True Then
                            ChkBoxList(i).Checked = True
                        End If
                    Next
                End If
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in Method: setCheckedStatus , " & ex.ToString, "FrmPrint.vb")
        End Try
    End Sub

    Private Sub writeCheckStatesToIni()
        Try
            If m_IniData IsNot Nothing Then
                Dim CheckStates() As Boolean
                ' Sizes the array to exactly one entry per check box, so the stored array always
                ' has the length setCheckedStatusFromIni expects after the next start.
                ReDim Preserve CheckStates(ChkBoxList.Length - 1)
                For i = 0 To ChkBoxList.Length - 1
                    ' Every box is stored, including boxes not shown for the current device, so
                    ' their ticks survive a device that lacks those documents.
                    CheckStates(i) = ChkBoxList(i).Checked
                Next
                m_IniData.PrintChkStates = CheckStates
            End If
        Catch ex As Exception
            log.ErrorFormat("Error in Method: writeCheckStates , " & ex.ToString, "FrmPrint.vb")

        End Try

    End Sub

    Private Sub setAbility()

        Try
            ' Syncs ChkBoxPanel with ChkEvaluation first, since restored ticks may have changed it
            ' while the dialog was still loading.
            disableEvaluation()

            If devicelog.DeviceModel.getInstance.CurrentDevice IsNot Nothing Then

                ' Or, not OrElse, so all three device-log checks are evaluated. Any compliance
                ' day, any therapy day or any therapy data is enough to enable the evaluation
                ' panel.
                If devicelog.DeviceModel.getInstance.CurrentDevice.DeviceLogs.ComplianceDaysList.Count > 0 Or devicelog.DeviceModel.getInstance.CurrentDevice.DeviceLogs.THStherapyDaysList.Count > 0 Or devicelog.DeviceModel.getInstance.CurrentDevice.DeviceLogs.HasTherapyData Then
                    PnlEvaluation.Enabled = True

                Else
                    PnlEvaluation.Enabled = False

                End If

            Else
                PnlEvaluation.Enabled = False

            End If

            ' OrElse keeps the CanTherapyDataRecording access from running when there is no
            ' current device.
            If devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing OrElse devicelog.DeviceModel.getInstance.CurrentDevice.CanTherapyDataRecording = False Then
                chkPrintAllDays.Enabled = False
            Else
                chkPrintAllDays.Enabled = True
            End If

        Catch ex As Exception
            log.ErrorFormat("FrmPrint-Dialog,  Method: setAbility , " & ex.ToString, "FrmPrint.vb")
        End Try

    End Sub

    Private Sub ChkEvaluation_CheckedChanged(sender As Object, e As EventArgs) Handles ChkEvaluation.CheckedChanged
        disableEvaluation()
    End Sub

    ''' <summary>
    ''' Enabling follows the evaluation tick. While it is unchecked, every box inside ChkBoxPanel
    ''' reports Enabled = False and so drops out of tellPrintWithChecklist even if ticked.
    ''' </summary>
    Private Sub disableEvaluation()
        If ChkEvaluation.Checked = True Then
            ChkBoxPanel.Enabled = True
        Else
            ChkBoxPanel.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Only the OK and Cancel buttons route through here. Closing the window another way does not
    ''' write the ticks to IniData.
    ''' </summary>
    Private Sub closeThisDialog()
        Try
            writeCheckStatesToIni()
            Me.Close()
        Catch ex As Exception
            log.ErrorFormat("FrmPrint-Dialog,  Method: closeThisDialog , " & ex.ToString, "FrmPrint.vb")

        End Try
    End Sub

    ''' <summary>
    ''' Builds the list of documents to print, sets the copy count, and starts printing on the model
    ''' with the selected printer already in its settings.
    ''' </summary>
    Sub tellPrintWithChecklist()
        Try
            Dim checkedDocuments As New ArrayList
            Dim cb As CheckBox

            If Not m_IniData Is Nothing Then
                For Each doc As Printer.Document In m_curDocumentArrangement
                    ' The lookup uses the table from arrangeDocuments, so each document in the
                    ' arrangement needs an entry there.
                    cb = m_DocumentChkBoxTable(doc)

                    ' Both conditions are required. A ticked box inside a disabled panel counts as
                    ' not selected.
                    If cb.Checked And cb.Enabled Then
                        checkedDocuments.Add(doc)
                    End If
                Next

            Else
                'Ohne Ini-Datei zum Testen:
                checkedDocuments.Add(Printer.Document.ADU_test)


            End If
            ' Copies is a 16-bit value. A PageCount above 32767 makes the conversion throw, which
            ' is logged before print runs, so nothing is printed.
            m_PrinterModel.m_PrintDialog.PrinterSettings.Copies = Convert.ToInt16(PageCount.Value)
            ' The APC combo's index, not its text, is passed on: 0 for the "25" entry, 1 for "51"
            ' and 2 for the translated "all".
            m_PrinterModel.print(checkedDocuments, PanelImageCollection, chkPrintAllDays.Checked, cboAPCprint.SelectedIndex)

        Catch ex As Exception
            log.ErrorFormat("FrmPrint-Dialog,  Method: tellPrintWithChecklist , " & ex.ToString, "FrmPrint.vb")

        End Try
    End Sub

    Private Sub translateNames()
        Try
            ' Each text comes from a language table on PRFrmMain by a numeric key, with the
            ' English string as fallback.
            ChkPatientdata.Text = ResourceTools.getResourceString(PRFrmMain.MnuLng, 17, "Patient Data")
            ChkDeviceSettings.Text = ResourceTools.getResourceString(PRFrmMain.MnuLng, 18, "Device Settings")
            ChkTimesNCounters.Text = ResourceTools.getResourceString(PRFrmMain.MnuLng, 21, "Times and Counters")
            ChkEvaluation.Text = ResourceTools.getResourceString(PRFrmMain.PrintLng, 6, "Analysis")
            ChkTherapie.Text = ResourceTools.getResourceString(PRFrmMain.PrintLng, 7, "Therapy Calendar (Graphic)")
            chkPrintAllDays.Text = ResourceTools.getResourceString(PRFrmMain.PrintLng, 24, "print all Days")
            ChkTherapieProtocol.Text = ResourceTools.getResourceString(PRFrmMain.PrintLng, 8, "Protocol of the Therapy Calendar")
            ChkDataNEvents.Text = ResourceTools.getResourceString(PRFrmMain.MnuLng, 19, "Data and Events")
            ChkTempPressureDistribution.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 21, "Temporary Pressure Distribution")
            ChkPressEffect.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 29, "Effect of Therapy Pressure (without Snoring)")

            ChkCentralApnoeOccurrence.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 23, "Frequency of Central Sleep Apneas")
            ChkObstructiveApnoeOccurrence.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 24, "Frequency of Obstructive Sleep Apneas")
            ChkMergedApnoeOccurrence.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 25, "Frequency of Mixed Sleep Apneas")
            ChkHypopnoeOccurrence.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 26, "Frequency of Hypopneas")
            ChkAirwayContractionOccurence.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 27, "Frequency of Airway Constrictions")

            ChkDurationOfSnoring.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 28, "Duration of Snoring")
            ChkHyperventilationOccurence.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 73, "Frequency of Hyperventilations")
            ChkAdjustmentphaseOccurence.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 74, "Frequency of Adjustmentphases")
            ChkLeakageOccurence.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 75, "Frequency of Leakages")
            ChkCommonArtefactOccurence.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 76, "Frequency of Common Artefacts")
            ChkMouthexpirationOccurence.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 77, "Frequency of Mouthexpirations")
            ChkCPAPBasepressureOccurence.Text = ResourceTools.getResourceString(PRFrmMain.StatLng, 78, "Frequency of Basepressures")
            ChkAlertsNEvents.Text = ResourceTools.getResourceString(PRFrmMain.MnuLng, 40, "Alerts and Parameterchanges")

            Me.Text = ResourceTools.getResourceString(PRFrmMain.PrintLng, 0, "Print")
            LblPrinter.Text = ResourceTools.getResourceString(PRFrmMain.PrintLng, 1, "Printer")
            LblPrinterName.Text = ResourceTools.getResourceString(PRFrmMain.PrintLng, 2, "Name")
            LblCntDocus.Text = ResourceTools.getResourceString(PRFrmMain.PrintLng, 3, "Number of Copies")
            LabelDocu.Text = ResourceTools.getResourceString(PRFrmMain.PrintLng, 4, "Documents")

            LblAPCtext.Text = ResourceTools.getResourceString(PRFrmMain.PrintLng, 26, "events printing")
            ' The list is rebuilt and reset to index 0 on every load, so the events choice is not
            ' kept between openings.
            cboAPCprint.Items.Clear()
            cboAPCprint.Items.Add("25")
            cboAPCprint.Items.Add("51")
            cboAPCprint.Items.Add(ResourceTools.getResourceString(PRFrmMain.PrintLng, 27, "all"))
            cboAPCprint.SelectedIndex = 0

            BtnOK.Text = ResourceTools.getResourceString(PRFrmMain.BtnLng, 4, "OK")
            BtnCancel.Text = ResourceTools.getResourceString(PRFrmMain.BtnLng, 3, "Cancel")

        Catch ex As Exception
            log.ErrorFormat("FrmPrint-Dialog,  Method: translateNames , " & ex.ToString, "FrmPrint.vb")
        End Try

    End Sub

    Private Sub CboPrinterNames_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboPrinterNames.SelectedIndexChanged
        Try
            ' Writes the chosen name straight into the model's PrinterSettings, so the next print
            ' goes to that printer even if the dialog is cancelled.
            m_PrinterModel.m_PrintDialog.PrinterSettings.PrinterName = CboPrinterNames.SelectedItem
        Catch ex As Exception
            log.ErrorFormat("FrmPrint-Dialog,  Method: CboPrinterNames_SelectedIndexChanged , " & ex.ToString, "FrmPrint.vb")
        End Try
    End Sub
End Class
