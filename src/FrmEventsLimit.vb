Imports log4net.Config
Imports System.Reflection

Public Class FrmEventsLimit
#Region "Private - Members"
    Private Shared ReadOnly log As log4net.ILog = log4net.LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)
#End Region

    Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        'set Icon
        Me.Icon = gui.ViewUtils.GetEmbeddedIcon

        'Form initialisieren
        Me.InitControls()

    End Sub

    ''' <summary>
    ''' Funktion die Oberflächenelemente mit dem entsprechnden Text belegt.
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub InitControls()
        ' If any lookup throws, the remaining texts and the radio selection are skipped. The error
        ' is logged and the dialog still opens.
        Try
            Me.BtnOK.Text = common.ResourceTools.getResourceString(PRFrmMain.BtnLng, 4, "OK")
            Me.BtnCancel.Text = common.ResourceTools.getResourceString(PRFrmMain.BtnLng, 3, "Cancel")
            Me.LblEventsLimitHeadline.Text = common.ResourceTools.getResourceString(PRFrmMain.MnuLng, 27, "Displayed Events")
            ' This reads the headline panel's current size, so it must run after
            ' InitializeComponent. The gradient bitmap keeps that size.
            paintHeadLinePanelBackground()
            Me.TextBoxInfo.Text = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 45, "Period of time as of the events are included in the statistics.")
            Me.RdBtnZeroSeconds.Text = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 92, "(0 sec) Events used for device responses.")
            Me.RdBtnTenSeconds.Text = common.ResourceTools.getResourceString(PRFrmMain.StatLng, 93, "(10 sec) Events used for scoring.")

            'Initialisiere den Event Timer
            Select Case EventLimit
                Case 0
                    Me.RdBtnZeroSeconds.Checked = True
                Case 10
                    Me.RdBtnTenSeconds.Checked = True
                ' The dialog only offers 0 and 10, so any other stored value is reset to 0 here
                ' and the zero-seconds option is shown.
                Case Else
                    'Falls der Wert nicht bekannt ist kann EventLimit nur 0 oder 10 sein. Fallback auf 0.
                    EventLimit = 0
                    Me.RdBtnZeroSeconds.Checked = True
            End Select


        Catch ex As Exception
            log.ErrorFormat("Error in method  InitControls " & ex.ToString(), ex.StackTrace)
        End Try
    End Sub


    ''' <summary>
    ''' Designelement für Dialogfenster für die Filterzeiten für Endenliste
    ''' </summary>
    ''' <remarks>
    ''' Methode ist eine Kopir aus der Frm_Main
    ''' </remarks>
    Private Sub paintHeadLinePanelBackground()
        'Rückgabe Wert
        Dim bmpHL As Bitmap
        'create bitmap as much as big as Panel2
        bmpHL = New Bitmap(Me.PnlEventThresholdHeadLine.Width, Me.PnlEventThresholdHeadLine.Height)
        Dim g As Graphics 'paint graphics
        g = Graphics.FromImage(bmpHL) 'generate graphics from Image Bitmap
        'fill Rectangle from left to right as much as the images Width, and the images height
        Dim br As New System.Drawing.Drawing2D.LinearGradientBrush(New PointF(0, 0), New PointF(g.VisibleClipBounds.Width, g.VisibleClipBounds.Height), Me.PnlBackground.BackColor, Color.White)
        Try
            g.FillRectangle(br, g.VisibleClipBounds) 'fills GraDi; Rechteck; from point(0,0) to end of Width and Height
            Me.PnlEventThresholdHeadLine.BackgroundImage = bmpHL
        Catch ex As Exception
            MsgBox("Error while painting HeadLinePanelBackground" & ex.ToString)
        Finally
            ' The bitmap is not released here because it stays in use as the panel background.
            br.Dispose() 'brush immer gleich disposen und z.B. nur das bmp gefüllt lassen
            g.Dispose() 'ebenso immer disposen
        End Try
    End Sub

    ''' <summary>
    ''' This runs before the form closes with DialogResult.OK. Cancel leaves EventLimit, the filter
    ''' mode and the settings file unchanged.
    ''' </summary>
    Private Sub BtnOK_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BtnOK.Click
        If Me.RdBtnZeroSeconds.Checked Then
            'sets the Event Filter Limit to 0 Seconds and saves the setting 
            EventLimit = 0
            ' EventLimit and EventFilterMode are always set as a pair: 0 seconds means no time
            ' filter, 10 seconds means TenSeconds.
            devicelog.DeviceLogs.EventFilterMode = devicelog.EnumEventTimeFilter.None
        Else
            'sets the Event Filter Limit to 10 Seconds and saves the setting
            EventLimit = 10
            devicelog.DeviceLogs.EventFilterMode = devicelog.EnumEventTimeFilter.TenSeconds
        End If

        'Write to .ini, to save the Event Filter Limit & Event Filter Time
        PRFrmMain.WriteIniFile()
    End Sub
End Class
