' Sets up a MonoLevel device and loads its parameter block from the device port. The constructor
' builds the views, parameter names, patient structure and view indexes, then sets default font,
' brush and state flags. ReadParameters reads the block, checks its length, stores it, runs a
' plausibility check and refreshes the patient, settings and times/counters views.
Imports log4net

Partial Public Class MonoLevel
    Inherits Device

#Region "Fields"
    Protected Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    Public BeginTherapy As Boolean
    Public BeginMaskSoft As Boolean
    Protected Difference As Int32
    Public NightDaysUsage As Object(,) 'All Daily Values
    Public PnlPressureBar As PnlArray 'Array of 18 interval of Panel-Instrument (with diameter of 20 pixels) spaced by 2 pixels , total = x*20 + y*2, P1 to Uses at the beginning
    Public PnlPressureBack As PnlArray
    Public PnlADU As PnlArray
    Public FrequencyCount As Integer
#End Region

#Region "Constructor"
    Public Sub New()
        CreateViews()
        DefStructPara()
        DefStructPatient()
        DefViewIndex()
        ' Value 1 is the index DefViewIndex assigns to ViewSettings.
        PRFrmMain.CurrentSelectedView = 1
        WaitTime = 500
        Fonts = New System.Drawing.Font(FontFamily.GenericSansSerif, 8, Drawing.FontStyle.Regular) 'generic document font
        Brush = New SolidBrush(Color.Black)
        PatDataSave = True
        FileOpened = False
    End Sub
#End Region

#Region "Method(s)"
    Public Overrides Sub DefViewIndex()
        Try
            ViewPatient = 0
            ViewSettings = 1
            ViewTherapy = 2
            ViewDataEvents = 3
            ViewTimesCounters = 4
        Catch ex As Exception
            If DEBUGVar Then ErrorMessage("DefViewIndex, " & ex.ToString(), "BiLevel.vb")
        End Try
    End Sub
    ''' <summary>
    ''' The name list is filled first, then the MonoLevel parameters are initialized on it.
    ''' </summary>
    Public Overridable Function DefStructPara()
        ParaNames = New ParaNameCollection
        ParaNames.ParaNamesMonoLevel()
        ParaNames.initializeMonoLevelParameter()
    End Function
    Overrides Function ReadParameters() As Boolean
        Dim returnVal As Int32 = 0
        Dim stBuffer As String
        ' Starting at False means the exception path and the early exits all report failure.
        ReadParameters = False
        Try
            ' sync dataendian
            System.Threading.Thread.Sleep(1000)

            ' Asks for Bound + 1 values using byte 97; a nonzero result is treated as an error
            ' code.
            returnVal = ObdeRa.devicelog.DeviceModel.getInstance().PortCommunication.ReadData(CByte(97), Bound + 1)
            If returnVal = 0 Then
                ' UBound equal to Bound means exactly Bound + 1 elements, as requested; for
                ' example, Bound 99 needs 100 values.
                If UBound(ObdeRa.devicelog.DeviceModel.getInstance().PortCommunication.Data) = Bound Then
                    DeviceParameterData = ObdeRa.devicelog.DeviceModel.getInstance().PortCommunication.Data  'Uses in other sub such as WriteValuesOfView
                    WriteDeviceParameters(0, ObdeRa.devicelog.DeviceModel.getInstance().PortCommunication.Data)
                    ' A failed plausibility check only warns: the data stays stored, the views are
                    ' still filled and the function returns True.
                    If PlausibilityPara() = False Then
                        stBuffer = PRFrmMain.IniLng(4) & "1060" & vbCrLf & PRFrmMain.IniLng(34) & vbCrLf & PRFrmMain.IniLng(35)
                        MsgBox(stBuffer, MsgBoxStyle.Exclamation, ProgName)
                    End If
                    prDeviceHandle.WriteValuesOfView(prFrmPatient)
                    prDeviceHandle.WriteValuesOfView(prFrmSettings)
                    prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)
                    ReadParameters = True
                Else
                    stBuffer = PRFrmMain.IniLng(4) & "1090" & vbCrLf & PRFrmMain.IniLng(5)
                    MsgBox(stBuffer, MsgBoxStyle.Exclamation, ProgName)
                    ReadParameters = False
                End If
            Else
                ' Code 1111 ends the read silently, with no message box.
                If returnVal = 1111 Then
                    ReadParameters = False
                    Exit Function
                End If

                stBuffer = PRFrmMain.IniLng(4) & returnVal & vbCrLf & PRFrmMain.IniLng(5)
                MsgBox(stBuffer, MsgBoxStyle.Exclamation, ProgName)
                ReadParameters = False
            End If
        Catch e As Exception
            ' Only logged, so the caller just sees False.
            log.Error("error while reading parameters from device in Method : ReadParameters", e)
        End Try
    End Function
    ''' <summary>
    ''' Adds nothing to the base view creation.
    ''' </summary>
    Public Overrides Function CreateViews()
        MyBase.CreateViews()
    End Function
#End Region
End Class
