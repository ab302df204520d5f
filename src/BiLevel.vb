' Sets up a bi-level device and reads its parameters. The constructor builds the views, the
' parameter names, the patient structures and the tab indices, then sets drawing and timing
' defaults. ReadParameters waits one second and asks the port for data. It keeps the data only if
' the reply code and array size fit, then checks plausibility and refreshes three views.
Imports FormatLibrary
Imports ObdeRa.FormatData
Imports log4net

Partial Public Class BiLevel
    Inherits Device


    Protected Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

#Region "Definitionen für Alles/Start"

    Public BeginMaskSoft As Boolean
    Public NightDaysUsage(,) As Object
    Public PnlPressureBar As PnlArray
    Public PnlPressureBack As PnlArray
    Public PnlADU As PnlArray
    Public FrequencyCount As Integer

#End Region

#Region "Daten Dekleration (wie auch immer)"

#End Region

#Region "Farben der Oberfläche"

#End Region

    Sub New()
        CreateViews()
        DefStructPara()
        DefStructPatient()
        DefViewIndex()

        ' 1 is the value DefViewIndex gives ViewSettings, so the settings tab is selected first.
        PRFrmMain.CurrentSelectedView = 1 'ViewSettings

        ' System
        FrequencyCount = 0
        WaitTime = 500
        Fonts = New System.Drawing.Font(System.Drawing.FontFamily.GenericSansSerif, 8, FontStyle.Regular)
        Brush = New SolidBrush(Color.Black)

        PatDataSave = True
        FileOpened = False
    End Sub

#Region "Subs für Page Index Tab Control"

    '''''''' NAMEN stehen für Pos. im Tab Control ''''''''
    Public Overrides Sub DefViewIndex()
        ' Each value is the view's position in the tab control, starting at 0 for the patient
        ' view.
        Try
            ViewPatient = 0
            ViewSettings = 1
            ViewTherapy = 2
            ViewDataEvents = 3
            ViewTimesCounters = 4
        Catch excep As Exception
            If Debugvar = True Then Call ErrorMessage("DefViewIndex, " & excep.ToString(), "BiLevel.vb")
        End Try
    End Sub
    ''' <summary>
    ''' A new collection replaces any earlier one on each call, and names are filled before the
    ''' parameters are initialized.
    ''' </summary>
    Public Overridable Function DefStructPara()
        ParaNames = New ParaNameCollection
        ParaNames.ParaNamesBiLevel()
        ParaNames.initializeBilevelParameter()
    End Function

#End Region

#Region "Handling Parameter"
    Overrides Function ReadParameters() As Boolean
        Dim lReply As Integer
        Try
            ' Set to False first, so an exception caught below also ends with False.
            ReadParameters = False

            System.Threading.Thread.Sleep(1000)

            ' A reply of 0 means success, but the data counts only if its upper bound equals
            ' Bound, which gives Bound + 1 elements for a zero-based array.
            lReply = devicelog.DeviceModel.getInstance().PortCommunication.ReadData(97, Bound + 1)

            If lReply = 0 Then
                If UBound(devicelog.DeviceModel.getInstance().PortCommunication.Data) = Bound Then

                    DeviceParameterData = devicelog.DeviceModel.getInstance().PortCommunication.Data
                    WriteDeviceParameters(ParaBlock.read, devicelog.DeviceModel.getInstance().PortCommunication.Data)


                    ' A failed plausibility check only warns the user: the views are still
                    ' refreshed and the function still returns True.
                    If Not PlausibilityPara() Then
                        MsgBox(PRFrmMain.IniLng(4) & "1060" & vbNewLine & PRFrmMain.IniLng(34) & vbNewLine & PRFrmMain.IniLng(35), MsgBoxStyle.Exclamation, ProgName)
                    End If

                    prDeviceHandle.WriteValuesOfView(prFrmPatient)
                    prDeviceHandle.WriteValuesOfView(prFrmSettings)
                    prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)

                    ReadParameters = True
                Else
                    MsgBox(PRFrmMain.IniLng(4) & "1090" & vbNewLine & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                    ReadParameters = False
                End If
            ElseIf lReply = 1111 Then
                'Nothing, kommunikations-FreeState 
                ReadParameters = False
                ' Reply 1111 returns False without showing any message.
                Exit Function
            Else
                ' Any other reply code is placed in the message after the text from IniLng(4).
                MsgBox(PRFrmMain.IniLng(4) & lReply & vbNewLine & PRFrmMain.IniLng(5), MsgBoxStyle.Exclamation, ProgName)
                ReadParameters = False
            End If
        Catch ex As Exception
            ' Exceptions are only logged, and the function returns False.
            log.Error("error while reading parameters from device in Method : ReadParameters", ex)
        End Try

    End Function


#End Region

    Public Overrides Function CreateViews()
        MyBase.CreateViews()
    End Function

End Class
