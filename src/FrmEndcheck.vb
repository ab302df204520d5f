' Lets the user choose which end-check steps to run on the connected device, edit the values those
' steps write, and start the run. The values are two intro lines, the language, the serial number
' and the sales version. Each editor handler normalizes its input and colors the control red when
' it differs from the saved parameter. It then stores the pending value through
' prDeviceHandle.SaveParaChanges, so the values to send live in prDeviceHandle, not in the form.
' The check boxes fill EndcheckOptions. BtnSend_Click guards the run, wraps
' prDeviceHandle.DoEndcheck in port engagement and a progress view, and keeps the result that
' BtnClose_Click later reads.
Imports System.Globalization
Imports System.Reflection
Imports log4net

Imports ObdeRa.gui
Imports ObdeRa.common
Imports ObdeRa.devicedef
Imports ObdeRa.devicelog

Public Class FrmEndcheck

#Region "class members"
    ''' <summary>
    ''' Set to False in the constructor. The intro text handlers ignore every change until it
    ''' becomes True.
    ''' </summary>
    Friend IsInitialized As Boolean
    ''' <summary>
    ''' Drag state for moving the form by its base panel: whether the button is held, and the grab
    ''' point in panel coordinates.
    ''' </summary>
    Private MDown As Boolean, AMausX As Single, AMausY As Single
    ''' <summary>
    ''' Scratch buffer the intro handlers fill with the two displayed lines before joining them into
    ''' one parameter string.
    ''' </summary>
    Private IntroInfo(2) As String
    ''' <summary>
    ''' Set by CboIntroText for the preset entries and cleared for entry 18. While True, the intro
    ''' KeyPress handlers swallow typed characters, so only the combo can change a preset text.
    ''' </summary>
    Private IntroReadOnly As Boolean
    ''' <summary>
    ''' One flag per end-check step. Each is indexed by a Device.EndcheckSteps member, except index
    ''' 6, which the sales version check box sets. BtnSend_Click sends nothing while all seven are
    ''' False.
    ''' </summary>
    Public EndcheckOptions(6) As Boolean

    ''' <summary>
    ''' Outcome of the last prDeviceHandle.DoEndcheck call. It is reset on load and at the start of
    ''' each send, and BtnClose_Click reads it to decide whether counters are written back.
    ''' </summary>
    Private EndCheckResult As Boolean
    ''' <summary>
    ''' Copied from the Language parameter's current Value after every language selection change.
    ''' </summary>
    Public SavedLanguageIndex As Integer
    ''' <summary>
    ''' Number format saved on entering NumSalesVersion and restored on leaving it. Leave relies on
    ''' Enter having run first.
    ''' </summary>
    Private _BackupNumberFormatInfo As NumberFormatInfo
    ''' <summary>
    ''' True when the first serial number box no longer matches the saved serial.
    ''' </summary>
    Private SerialnumberWasChanged As Boolean

    ' Logger
    Private Shared ReadOnly log As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

#End Region

    Public Sub New()

        'Dieser Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

        'Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        IsInitialized = False
        ' The icon comes from an embedded resource, so the form needs no icon file on disk.
        Me.Icon = ViewUtils.GetEmbeddedIcon()

    End Sub

    Private Sub FrmEndcheck_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Lets prDeviceHandle lay out the form for the current device before the drag and result
        ' state is reset.
        prDeviceHandle.DesignViewEndcheck()
        MDown = False 'womöglich sind die Für unsere Sache überflüssig...
        EndCheckResult = False

    End Sub

    ''' <summary>
    ''' Pressing on the base panel records where the form was grabbed. Without this point, MouseMove
    ''' could not keep the cursor at the same spot on the panel.
    ''' </summary>
    Private Sub PnlBase_MouseDown(ByVal sender As Object, _
     ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlBase.MouseDown
        MDown = True
        AMausX = e.X
        AMausY = e.Y

    End Sub

    Private Sub PnlBase_MouseMove(ByVal sender As Object, _
     ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlBase.MouseMove

        Try
            If MDown Then
                ' e.X and e.Y are relative to the panel, which moves with the form. Adding the
                ' offset from the grab point moves the form by the cursor's travel. Grabbing at
                ' (10,5) and moving to (14,5) shifts Left by 4.
                Left = CInt(Left + e.X - AMausX)
                Top = CInt(Top + e.Y - AMausY)
            End If
        Catch ex As Exception
            log.ErrorFormat("PnlBase_MouseMove, " & ex.ToString, "FrmEndcheck.vb")

        End Try

    End Sub

    Private Sub PnlBase_MouseUp(ByVal sender As Object, _
     ByVal e As System.Windows.Forms.MouseEventArgs) Handles PnlBase.MouseUp
        MDown = False

    End Sub

#Region "Item 1: Intro"

    ''' <summary>
    ''' Each index from 0 to 17 fills both intro lines with a fixed text and locks typing. Index 18
    ''' unlocks the boxes and keeps their current text, so the user can enter a free text. Setting
    ''' the text here fires the TextChanged handlers, which store the new value.
    ''' </summary>
    Private Sub CboIntroText_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboIntroText.SelectedIndexChanged
        Try
            Select Case CboIntroText.SelectedIndex
                Case 0
                    Me.TxtIntro1.Text = "Schlafen Sie gut"
                    Me.TxtIntro2.Text = "QUATENO GmbH"
                    IntroReadOnly = True

                Case 1
                    Me.TxtIntro1.Text = "  SLEEP WELL!   "
                    Me.TxtIntro2.Text = "QUATENO GmbH"
                    IntroReadOnly = True

                Case 2
                    Me.TxtIntro1.Text = "   SydaRia    "
                    Me.TxtIntro2.Text = " Atmen Sie auf. "
                    IntroReadOnly = True

                Case 3
                    Me.TxtIntro1.Text = "  Buona Notte!  "
                    Me.TxtIntro2.Text = " WELRAVAN ITALIA "
                    IntroReadOnly = True

                Case 4
                    Me.TxtIntro1.Text = "Schlafen Sie gut"
                    Me.TxtIntro2.Text = "  Demo Medical  "
                    IntroReadOnly = True

                Case 5
                    Me.TxtIntro1.Text = "CALTARO wuenscht"
                    Me.TxtIntro2.Text = "  guten Schlaf  "
                    IntroReadOnly = True

                Case 6
                    Me.TxtIntro1.Text = "  Welterusten   "
                    Me.TxtIntro2.Text = "ElbeVo Medical "
                    IntroReadOnly = True

                Case 7
                    Me.TxtIntro1.Text = "QUAVANEX WENST U "
                    Me.TxtIntro2.Text = "  GOEDE NACHT   "
                    IntroReadOnly = True
                Case 8
                    Me.TxtIntro1.Text = "QUAVANEX SOUHAITE"
                    Me.TxtIntro2.Text = " UNE BONNE NUIT "
                    IntroReadOnly = True
                Case 9
                    Me.TxtIntro1.Text = "   Durma Bem    "
                    Me.TxtIntro2.Text = "  QUATENO   "
                    IntroReadOnly = True
                Case 10
                    Me.TxtIntro1.Text = "Que duerma bien "
                    Me.TxtIntro2.Text = "  QUATENO   "
                    IntroReadOnly = True

                Case 11
                    Me.TxtIntro1.Text = "Schlafen Sie gut"
                    Me.TxtIntro2.Text = "      VELLATIX       "
                    IntroReadOnly = True

                Case 12
                    Me.TxtIntro1.Text = "Schlafen Sie gut"
                    Me.TxtIntro2.Text = " Ihr Mellebex Team "
                    IntroReadOnly = True

                Case 13
                    Me.TxtIntro1.Text = "Schlafen Sie gut"
                    Me.TxtIntro2.Text = "     selnetix     "
                    IntroReadOnly = True

                Case 14
                    Me.TxtIntro1.Text = "SCHLAFEN SIE GUT"
                    Me.TxtIntro2.Text = " dalterio GMBH! "
                    IntroReadOnly = True

                Case 15
                    Me.TxtIntro1.Text = "Schlafen Sie gut"
                    Me.TxtIntro2.Text = "   mit Jalrefen!   "
                    IntroReadOnly = True

                Case 16
                    Me.TxtIntro1.Text = "Schlafen Sie gut"
                    Me.TxtIntro2.Text = "  mit QUAVANEX!  "
                    IntroReadOnly = True

                Case 17
                    Me.TxtIntro1.Text = "   SLEEP WELL!  "
                    Me.TxtIntro2.Text = "    JALTERIX    "
                    IntroReadOnly = True

                Case 18
                    IntroReadOnly = False
            End Select
        Catch ex As Exception
            log.ErrorFormat("CboIntroText_SelectedIndexChanged, " & ex.ToString, "FrmEndcheck.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Joins both displayed lines into one intro parameter, each line padded with trailing spaces
    ''' to 16 characters. An 11-character line gains 5 spaces. Comparing the 32-character result
    ''' with the saved value picks red or black for both boxes.
    ''' </summary>
    Private Sub TxtIntro1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtIntro1.TextChanged
        Dim introText As String
        Try
            If Not IsInitialized Then Exit Sub

            IntroInfo(0) = Me.TxtIntro1.Text
            IntroInfo(1) = Me.TxtIntro2.Text
            While Len(IntroInfo(0)) <> 16
                IntroInfo(0) &= " "
            End While
            While Len(IntroInfo(1)) <> 16
                IntroInfo(1) &= " "
            End While
            introText = IntroInfo(0) & IntroInfo(1)

            If introText <> prDeviceHandle.DevicePara(ParaNames.IntroText).Saved Then
                Me.TxtIntro1.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                Me.TxtIntro2.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                Me.TxtIntro1.ForeColor = Color.Black
                Me.TxtIntro2.ForeColor = Color.Black
            End If

            ' The value is stored whether or not it changed, so a line typed back to its saved
            ' text also replaces any earlier pending edit.
            prDeviceHandle.SaveParaChanges(ParaNames.IntroText, introText)

        Catch ex As Exception
            log.ErrorFormat("TxtIntro1_TextChanged, " & ex.ToString, "FrmEndcheck.vb")
        End Try
    End Sub

    ''' <summary>
    ''' Same steps as TxtIntro1_TextChanged. Either box changing rebuilds the joined value from both
    ''' boxes.
    ''' </summary>
    Private Sub TxtIntro2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtIntro2.TextChanged
        Dim introText As String
        Try
            If Not IsInitialized Then Exit Sub

            IntroInfo(0) = Me.TxtIntro1.Text
            IntroInfo(1) = Me.TxtIntro2.Text
            While Len(IntroInfo(0)) <> 16
                IntroInfo(0) &= " "
            End While
            While Len(IntroInfo(1)) <> 16
                IntroInfo(1) &= " "
            End While
            introText = IntroInfo(0) & IntroInfo(1)

            If introText <> prDeviceHandle.DevicePara(ParaNames.IntroText).Saved Then
                Me.TxtIntro1.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                Me.TxtIntro2.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
            Else
                Me.TxtIntro1.ForeColor = Color.Black
                Me.TxtIntro2.ForeColor = Color.Black
            End If

            prDeviceHandle.SaveParaChanges(ParaNames.IntroText, introText)

        Catch ex As Exception
            log.ErrorFormat("TxtIntro2_TextChanged, " & ex.ToString, "FrmEndcheck.vb")
        End Try

    End Sub

    ''' <summary>
    ''' Setting Handled drops the key, so while a preset is chosen the text can only change through
    ''' the combo.
    ''' </summary>
    Private Sub TxtIntro1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtIntro1.KeyPress
        If IntroReadOnly Then e.Handled = True

    End Sub

    Private Sub TxtIntro2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtIntro2.KeyPress
        If IntroReadOnly Then e.Handled = True

    End Sub

#End Region

#Region "Item 2: Language"


    Private Sub CboLanguage_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CboLanguage.SelectedIndexChanged
        Dim deviceType As Integer, I As Integer, Offset As Long

        Try
            deviceType = GetDeviceBigType()
            If deviceType = 0 Or deviceType = 3 Or deviceType = 9 Or deviceType = 4 Or deviceType = 5 _
             Or deviceType = 6 Or deviceType = 7 Or deviceType = 11 Or deviceType = 12 Or deviceType = 13 Or deviceType = 14 Or deviceType = 15 Then
                For I = 0 To UBound(PRFrmMain.LngLng)
                    If StrComp(Me.CboLanguage.Text, PRFrmMain.LngLng(I), vbTextCompare) = 0 Then Exit For
                Next
                If I <= UBound(PRFrmMain.LngLng) Then
                    If I <> prDeviceHandle.DevicePara(ParaNames.Language).Saved Then
                        Me.CboLanguage.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                    Else
                        Me.CboLanguage.ForeColor = Color.Black
                    End If
                    prDeviceHandle.SaveParaChanges(ParaNames.Language, Me.CboLanguage.Text)
                End If
            Else
                If Me.CboLanguage.SelectedIndex <> prDeviceHandle.DevicePara(ParaNames.Language).Saved Then
                    Me.CboLanguage.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                Else
                    Me.CboLanguage.ForeColor = Color.Black
                End If
                prDeviceHandle.SaveParaChanges(ParaNames.Language, Me.CboLanguage.SelectedIndex)

                ' Index 1 selects an offset of 248. Index 0 and every other index select 242.
                Select Case CboLanguage.SelectedIndex
                    Case 0 '6298
                        Offset = 242
                    Case 1 '62F0
                        Offset = 248
                    Case Else
                        Offset = 242
                End Select
                prDeviceHandle.SaveParaChanges(ParaNames.TxtOffset, Offset)
            End If
            ' Read back after saving, so the field holds what prDeviceHandle now reports as the
            ' Language value.
            Me.SavedLanguageIndex = prDeviceHandle.DevicePara(ParaNames.Language).Value

        Catch ex As Exception
            log.ErrorFormat("CboLanguage_SelectedIndexChanged, " & ex.ToString, "FrmEndcheck.vb")
        End Try

    End Sub

#End Region

#Region "Item 3: Serial numbers"
    ''' <summary>
    ''' For the listed types, the serial is 32 characters: this box edits characters 1 to 16 and
    ''' TxtSerial2 edits characters 17 to 32. For every other type, this box holds the whole serial,
    ''' padded to at least 8 characters.
    ''' </summary>
    Private Sub TxtSerial1_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtSerial1.TextChanged
        Dim deviceType As Integer, savedPart As String, I As Long, entry As String

        Try
            deviceType = GetDeviceBigType()
            If deviceType = 0 Or deviceType = 3 Or deviceType = 4 Or deviceType = 9 Or deviceType = 5 _
             Or deviceType = 6 Or deviceType = 7 Or deviceType = 11 Or deviceType = 12 Or deviceType = 13 Or deviceType = 14 Or deviceType = 15 Then
                I = 0
                ' Builds savedPart as the first 16 characters of the saved serial, padded with spaces.
                ' Saved "AB12" gives "AB12" plus 12 spaces, and a longer saved serial is cut to
                ' 16.
                Do
                    If Len(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Saved) > I Then
                        savedPart = Microsoft.VisualBasic.Left(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Saved, I + 1)
                    Else
                        savedPart &= " "
                    End If
                    I = I + 1
                Loop Until I > 15
                ' Pads the entry with spaces to at least 16 characters. Each pass adds one space
                ' while the entry is no longer than the pass count, so "AB12" becomes 16
                ' characters, while a longer entry keeps its length.
                entry = TxtSerial1.Text
                I = 0
                Do
                    If Len(entry) <= I Then entry &= " "
                    I = I + 1
                Loop Until I > 15
                ' Trim drops the padding on both sides, so trailing spaces alone never count as a
                ' change.
                If Trim(entry) <> Trim(savedPart) Then
                    TxtSerial1.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                    SerialnumberWasChanged = True
                Else
                    TxtSerial1.ForeColor = Color.Black
                    SerialnumberWasChanged = False
                End If

                ' Keeps the second half of the pending serial, so editing this box does not
                ' overwrite what TxtSerial2 stored.
                prDeviceHandle.SaveParaChanges(ParaNames.SerialNumber, entry & Microsoft.VisualBasic.Right(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Value, 16))
            Else
                entry = TxtSerial1.Text

                ' Here the entry is compared with the pending Value, not the Saved value used for
                ' the other types.
                If entry <> prDeviceHandle.DevicePara(ParaNames.SerialNumber).Value Then
                    TxtSerial1.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                    SerialnumberWasChanged = True
                Else
                    TxtSerial1.ForeColor = Color.Black
                    SerialnumberWasChanged = False
                End If

                ' Entry "1234" becomes "1234" followed by 4 spaces. An entry of 8 or more
                ' characters is stored as typed.
                If Len(entry) < 8 Then
                    Do
                        entry &= " "
                    Loop Until Len(entry) = 8
                End If

                prDeviceHandle.SaveParaChanges(ParaNames.SerialNumber, entry)
            End If
        Catch ex As Exception
            log.ErrorFormat("TxtSerial1_TextChanged, " & ex.ToString, "FrmEndcheck")
        End Try

    End Sub

    Private Sub TxtSerial1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtSerial1.KeyPress
        Try
            ' Lets through only the printable ASCII range from space to tilde, plus backspace. Any
            ' other key beeps and is dropped.
            If (e.KeyChar < " " Or e.KeyChar > "~") And e.KeyChar <> Chr(8) Then
                Beep()
                e.Handled = True
            End If
        Catch ex As Exception
            log.ErrorFormat("TxtSerial1_KeyPress, " & ex.ToString, "FrmEndcheck")
        End Try

    End Sub

    ''' <summary>
    ''' Edits characters 17 to 32 of the 32-character serial. For device types outside the list,
    ''' this handler stores nothing.
    ''' </summary>
    Private Sub TxtSerial2_TextChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TxtSerial2.TextChanged
        Dim deviceType As Integer, savedPart As String, I As Long, entry As String

        Try
            deviceType = GetDeviceBigType()
            If deviceType = 0 Or deviceType = 3 Or deviceType = 4 Or deviceType = 9 Or deviceType = 5 _
             Or deviceType = 6 Or deviceType = 7 Or deviceType = 11 Or deviceType = 12 Or deviceType = 13 Or deviceType = 14 Or deviceType = 15 Then
                ' Builds savedPart from saved characters 17 to 32. Mid takes I - 15 characters, so the
                ' length grows from 1 to 16. A saved serial of 20 characters gives characters 17
                ' to 20 plus 12 spaces.
                I = 16
                Do
                    If Len(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Saved) > I Then
                        savedPart = Mid(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Saved, 17, I - 15)
                    Else
                        savedPart &= " "
                    End If
                    I = I + 1
                Loop Until I > 31
                ' The same padding as in TxtSerial1_TextChanged: an entry shorter than 16
                ' characters gets trailing spaces up to 16.
                entry = TxtSerial2.Text
                I = 0
                Do
                    If Len(entry) <= I Then entry &= " "
                    I = I + 1
                Loop Until I > 15
                If Trim(entry) <> Trim(savedPart) Then
                    TxtSerial2.ForeColor = System.Drawing.ColorTranslator.FromOle(COLOR_RED)
                Else
                    TxtSerial2.ForeColor = Color.Black
                End If

                ' Keeps the first 16 characters of the pending serial, which TxtSerial1 owns, and
                ' appends this entry as the second half.
                prDeviceHandle.SaveParaChanges(ParaNames.SerialNumber, Microsoft.VisualBasic.Left(prDeviceHandle.DevicePara(ParaNames.SerialNumber).Value, 16) & entry)
            End If
        Catch ex As Exception
            log.ErrorFormat("TxtSerial2_TextChanged, " & ex.ToString, "FrmEndcheck")
        End Try

    End Sub

    Private Sub TxtSerial2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtSerial2.KeyPress
        Dim deviceType As Integer

        Try
            deviceType = GetDeviceBigType()
            ' For device types outside this list, every key is accepted.
            If deviceType = 0 Or deviceType = 3 Or deviceType = 4 Or deviceType = 9 Or deviceType = 5 _
             Or deviceType = 6 Or deviceType = 7 Or deviceType = 11 Or deviceType = 14 Or deviceType = 15 Then
                If (e.KeyChar < " " Or e.KeyChar > "~") And e.KeyChar <> Chr(8) Then
                    Beep()
                    e.Handled = True
                End If
            Else
                Exit Sub
            End If
        Catch ex As Exception
            log.ErrorFormat("TxtSerial2_KeyPress, " & ex.ToString, "FrmEndcheck")
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' Runs the end check only when every guard passes. The device must be online and realtime
    ''' polling must not be running. checkCalibrationAndShowMessage must return False, and at least
    ''' one option must be checked. Both buttons stay disabled while the device is stopped, the
    ''' check runs and the progress view is shown.
    ''' </summary>
    Private Sub BtnSend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSend.Click
        Dim PrgBarTitle As String, PrgBarInfo As String, PrgBarClose As String, PrgBarMax As Integer, PrgPBarEnable As Boolean

        With PRFrmMain
            Try
                ' When offline, a Yes answer starts the main form's device search. The send is
                ' dropped in both cases, so the user has to press Send again.
                If Not Online Then
                    If MsgBox(PRFrmMain.IniLng(7) & vbNewLine & PRFrmMain.IniLng(25), vbQuestion + vbYesNo, ProgName) = vbYes Then
                        PRFrmMain.MnuASearch_Click(sender, e)
                    End If
                    Return
                End If
                If DeviceModel.getInstance.PortCommunication.RegularRequester.IsRealtimeRunning Then
                    MsgBox(PRFrmMain.DataLng(23), vbOKOnly, ProgName) : Return
                End If
                ' When this returns True it has already told the user, so the handler just leaves.
                If PRFrmMain.checkCalibrationAndShowMessage() Then Return

                ' noOptionChecked stays True only when no option is checked. Then nothing is sent and no
                ' message is shown.
                Dim noOptionChecked As Boolean = True
                For Each curOption As Boolean In EndcheckOptions
                    If curOption = True Then
                        noOptionChecked = False
                    End If
                Next
                If noOptionChecked Then Return

                BtnSend.Enabled = False
                BtnClose.Enabled = False
                EndCheckResult = False

                ' A device that is not in standby must be stopped first. Answering No, or a
                ' TurbineOFF call that does not return True, re-enables both buttons and cancels
                ' the send.
                If Not CType(DeviceModel.getInstance.PortCommunication.RegularRequester.Data, CIRealtimeData).IsStandby Then
                    If MsgBox(PRFrmMain.IniLng(49) & vbNewLine & PRFrmMain.IniLng(30), vbExclamation + vbYesNo + vbDefaultButton2, ProgName) = MsgBoxResult.Yes Then
                        DeviceModel.getInstance.PortCommunication.engageCurPort()
                        If Not prDeviceHandle.TurbineOFF = True Then
                            BtnSend.Enabled = True
                            BtnClose.Enabled = True
                            Return
                        End If
                    Else
                        BtnSend.Enabled = True
                        BtnClose.Enabled = True
                        Return
                    End If
                End If

                ' The port is engaged for the run and released after DoEndcheck. The 500 ms pause
                ' comes between engaging and starting the progress view and check.
                DeviceModel.getInstance.PortCommunication.engageCurPort()
                System.Threading.Thread.Sleep(500)

                PrgBarTitle = ResourceTools.getResourceString(.IniLng, 23, "Delete the Device Memory")
                PrgBarInfo = ResourceTools.getResourceString(.IniLng, 24, "Please don't switch off the device!")
                PrgBarClose = ResourceTools.getResourceString(.BtnLng, 3, "Cancel")
                PrgBarMax = 200
                PrgPBarEnable = False
                .TryToInitProgressView(PrgBarTitle, PrgBarInfo, PrgBarMax, PrgBarClose, PrgPBarEnable)
                ' Disabling PRFrmMain blocks input to the main window while the check talks to the
                ' device. It is enabled again after the progress view closes.
                .Enabled = False

                .TryToShowProgressView()
                ' Returns whether the end check succeeded. That value drives the display refresh
                ' here and the counter write-back in BtnClose_Click.
                EndCheckResult = prDeviceHandle.DoEndcheck

                ' Runs before the port is released. After it, the progress bar is set to full and
                ' shows the "Succeed" text whatever DoEndcheck returned, and stays visible for one
                ' second.
                PRFrmMain.catchParameterChangedStatus()
                DeviceModel.getInstance.PortCommunication.disengageCurPort()
                PRFrmMain.TryToRaiseProgressbarToMax()
                PRFrmMain.TryToChangeProgressViewComment(ResourceTools.getResourceString(PRFrmMain.BootLng, 6, "Succeed"))

                System.Threading.Thread.Sleep(1000)
                .TryToCloseProgressView()
                .Enabled = True

                ' Display data is refreshed only after a successful check. A failed check leaves
                ' the form as it was, apart from the re-enabled buttons.
                If EndCheckResult Then
                    prDeviceHandle.EndcheckUpdateDisplayData()
                End If

                BtnSend.Enabled = True
                BtnClose.Enabled = True
                Dim SerialText As String = TxtSerial1.Text
                ' The serial warning appears only when ServiceMode is not 0. It checks the text of
                ' TxtSerial1 after the send and does not stop anything that was already sent.
                If Not devicedef.RCIParameterDefinition.isSerialNumberValid(SerialText) And ServiceMode <> 0 Then
                    If PRFrmMain.CurrentLanguage = 4 Then 'German
                        MsgBox("Hinweis!" & vbNewLine & "Fehlerhafte Seriennummer!", vbOKOnly, ProgName)
                    Else
                        MsgBox("Note!" & vbNewLine & "Incorrect serial number!", vbOKOnly, ProgName)
                    End If
                End If

            Catch ex As Exception
                log.Error("error in Method BtnSend_Click", ex)

            End Try

        End With

    End Sub

    ''' <summary>
    ''' After closing, a successful end check writes the time counter view's values through
    ''' prDeviceHandle, except for device type 9.
    ''' </summary>
    Private Sub BtnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnClose.Click
        Me.Close()

        If Me.EndCheckResult Then
            If GetDeviceBigType() <> 9 Then prDeviceHandle.WriteValuesOfView(prFrmTimesCounters)
        End If

    End Sub

    ''' <summary>
    ''' Each check box writes its flag straight into EndcheckOptions, at the slot of its end-check
    ''' step.
    ''' </summary>
    Private Sub ChkFactory_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkFactory.CheckedChanged
        Me.EndcheckOptions(Device.EndcheckSteps.Para) = Me.ChkFactory.Checked
    End Sub

    Private Sub ChkMemory_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkMemory.CheckedChanged
        Me.EndcheckOptions(Device.EndcheckSteps.Memory) = Me.ChkMemory.Checked
    End Sub

    Private Sub ChkCounter_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkCounter.CheckedChanged
        Me.EndcheckOptions(Device.EndcheckSteps.TimeCounters) = Me.ChkCounter.Checked
    End Sub

    Private Sub ChkLanguage_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkLanguage.CheckedChanged
        Me.EndcheckOptions(Device.EndcheckSteps.Language) = Me.ChkLanguage.Checked
    End Sub

    Private Sub ChkSerial_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkSerial.CheckedChanged
        Me.EndcheckOptions(Device.EndcheckSteps.SerialNumber) = Me.ChkSerial.Checked
    End Sub

    Private Sub ChkIntro_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkIntro.CheckedChanged
        Me.EndcheckOptions(Device.EndcheckSteps.IntroText) = Me.ChkIntro.Checked
    End Sub

    Private Sub ChkSalesVersion_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkSalesVersion.CheckedChanged
        ' Index 6 is used directly, since the sales version step has no named slot here.
        Me.EndcheckOptions(6) = Me.ChkSalesVersion.Checked
    End Sub

    ''' <summary>
    ''' Has no Handles clause, so it runs only when wired up to an event. It then acts exactly like
    ''' the Close button.
    ''' </summary>
    Private Sub BtnX_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        BtnClose_Click(sender, e)
    End Sub


    Private Sub NumSalesVersion_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumSalesVersion.Enter
        ' Den aktuellen Zahlen-Formatierungsinfo retten
        _BackupNumberFormatInfo = Application.CurrentCulture.NumberFormat

        ' While the control has focus, the culture's number format is replaced with the US one, so
        ' NumSalesVersion reads and shows numbers with a dot as the decimal separator.
        Application.CurrentCulture.NumberFormat = New CultureInfo("en-US", False).NumberFormat
    End Sub
    ''' <summary>
    ''' Rewrites the text from the control's Value and then restores the saved number format. The
    ''' order matters: the text is rebuilt while the US format is still active.
    ''' </summary>
    Private Sub NumSalesVersion_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles NumSalesVersion.Leave
        Dim salesVersion As Int32

        Try
            ' Das aktuelle An- und Abzeigeformat bereinigen und wieder zurücksetzen
            NumSalesVersion.Text = NumSalesVersion.Value.ToString()
            Application.CurrentCulture.NumberFormat = _BackupNumberFormatInfo


            ' SalesVersion equal to -1 means no such parameter, so nothing is stored.
            If ParaNames.SalesVersion <> -1 Then

                ' Stored as thousandths in an Int32. A value of 1.5 is stored as 1500.
                salesVersion = NumSalesVersion.Value * 1000
                prDeviceHandle.SaveParaChanges(ParaNames.SalesVersion, salesVersion)

            End If

        Catch ex As Exception
            log.ErrorFormat("Error in eventhandler " & " NumSalesVersion_Leave" & ex.ToString, ex.StackTrace)

        End Try

    End Sub

End Class
