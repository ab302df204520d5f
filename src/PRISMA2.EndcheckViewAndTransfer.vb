#Region "Option Definitions"
Option Strict Off
Option Explicit On
#End Region
#Region "Imports Definitions"
Imports System.ComponentModel
Imports System.Runtime.InteropServices
Imports System.IO.Ports
Imports ObdeRa.RCI
#End Region
#Region "PRISMA2 Class"
Partial Public Class PRISMA2
    Inherits BiLevel
#Region "PRISMA Endcheck"
    '********************************************************************************************
    'Description:  Sets the visibility status of objects in the Endcheck - form, in relation to 
    '              the windowstate and the user level.
    '              When calling another WindowState is not possible within this procedure 
    '              (recursion)
    '********************************************************************************************
    Public Overrides Sub DesignViewEndcheck()
        Try
            With prFrmEndcheck
                'Set form variables and device settings
                .Height = PRFrmMain.Height * 0.7
                .Width = PRFrmMain.Width * 0.8
                ' The offsets come from the main form's size, not its position. For example, a
                ' main form 1000 by 800 gives 800 by 560 with offsets 100 and 120.
                .Left = (PRFrmMain.Width - .Width) / 2
                .Top = (PRFrmMain.Height - .Height) / 2
                ' About a tenth of the form height, rounded to Integer; every margin and gap below
                ' is a fraction of it.
                Dim DrawingSpace As Integer = 0.1 * .Height
                'General layout
                'Base Panel
                With .PnlBase
                    .BorderStyle = BorderStyle.FixedSingle
                    .BackColor = PRFrmMain.BackColor
                    .Top = 0
                    .Left = 0
                    .Height = prFrmEndcheck.Height
                    .Width = prFrmEndcheck.Width
                End With
                'Headline Panel + Label
                With .PnlHeadline
                    .BorderStyle = BorderStyle.None
                    .Top = 0.5 * DrawingSpace
                    .Left = DrawingSpace
                    .BackColor = PRFrmMain.BackColor
                End With
                With .LblHeadline
                    .BackColor = PRFrmMain.BackColor
                    .ForeColor = ColorTranslator.FromOle(COLOR_FONT)
                    .Top = 0
                    .Left = 0
                    .AutoSize = True
                    .Text = PRFrmMain.ServiceLng(47)
                End With
                'Resize based on text size in chosen language
                .PnlHeadline.Width = .LblHeadline.Width
                .PnlHeadline.Height = .LblHeadline.Height
                'Panel: Address borders of item panel + calculate its size
                'Calculation is performed on the base panel as a whole.
                'Then proportioned based on the number of besides text row.
                'Top of panel is moved to gain 1.5 distance (headline + 0.5)
                Dim prFrmEndcheckItemHeight As Integer
                Dim prFrmEndcheckItemWidth As Integer
                With .PnlItems
                    .BackColor = PRFrmMain.BackColor
                    .BorderStyle = BorderStyle.Fixed3D
                    .Top = 1.5 * DrawingSpace
                    .Left = DrawingSpace
                    .Width = prFrmEndcheck.Width - (2 * DrawingSpace)
                    .Height = prFrmEndcheck.Height - (3 * DrawingSpace)
                    'Height of item panels and item width
                    prFrmEndcheckItemHeight = (.Height / 6.5) - (0.2 * DrawingSpace)
                    prFrmEndcheckItemWidth = .Width - DrawingSpace
                End With
                'Standard design Panel: Factory
                With .PnlFactory
                    .Height = prFrmEndcheckItemHeight
                    .Width = prFrmEndcheckItemWidth
                    .Top = 0.17 * DrawingSpace
                    .Left = 0.5 * DrawingSpace
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                ' Get max text size
                .Lbltest.Text = PRFrmMain.ServiceLng(8)
                ' Lbltest is a measuring label: its Width is read right after its Text is set, so
                ' it has to size itself to the text. LongestTxt keeps the widest checkbox caption.
                Dim LongestTxt As Integer = .Lbltest.Width
                ' Standard design with checkbox: Factory
                With .ChkFactory
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = 0.5 * (prFrmEndcheckItemHeight - .Height)
                    .Left = 0.2 * DrawingSpace
                    .Text = PRFrmMain.ServiceLng(8)
                End With
                'Standard design Panel: Memory status
                With .PnlMemory
                    .Height = prFrmEndcheckItemHeight
                    .Width = prFrmEndcheckItemWidth
                    ' Row n starts at n * 0.17 * DrawingSpace plus (n - 1) item heights, leaving a
                    ' 0.17 DrawingSpace gap above each row. With the numbers above, this row
                    ' starts near 68.
                    .Top = (0.17 * DrawingSpace * 2) + prFrmEndcheckItemHeight
                    .Left = 0.5 * DrawingSpace
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                ' Get max text size
                .Lbltest.Text = PRFrmMain.MnuLng(13) 'Original setting saved into memory
                If LongestTxt < .Lbltest.Width Then LongestTxt = .Lbltest.Width
                ' Standard design with checkbox: Memory status
                With .ChkMemory
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = 0.5 * (prFrmEndcheckItemHeight - .Height)
                    .Left = 0.2 * DrawingSpace
                    .Text = PRFrmMain.MnuLng(13)
                End With
                'Standard design Panel: RunCounter
                With .PnlCounter
                    .Height = prFrmEndcheckItemHeight
                    .Width = prFrmEndcheckItemWidth
                    .Top = (0.17 * DrawingSpace * 3) + (prFrmEndcheckItemHeight * 2)
                    .Left = 0.5 * DrawingSpace
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                ' Get max text size
                .Lbltest.Text = PRFrmMain.IniLng(48)
                If LongestTxt < .Lbltest.Width Then LongestTxt = .Lbltest.Width
                ' Standard design with checkbox: RunCounter
                With .ChkCounter
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = 0.5 * (prFrmEndcheckItemHeight - .Height)
                    .Left = 0.2 * DrawingSpace
                    .Text = PRFrmMain.IniLng(48) 'Runcounter | Betriebsstundenzähler
                End With
                'Standard design Panel: Language
                With .PnlLanguage
                    .Height = prFrmEndcheckItemHeight
                    .Width = prFrmEndcheckItemWidth
                    .Top = (0.17 * DrawingSpace * 4) + (prFrmEndcheckItemHeight * 3)
                    .Left = 0.5 * DrawingSpace
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                ' Get max text size
                .Lbltest.Text = PRFrmMain.DeviceLng(10)
                If LongestTxt < .Lbltest.Width Then LongestTxt = .Lbltest.Width
                ' Standard design with checkbox: Language
                With .ChkLanguage
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = 0.5 * (prFrmEndcheckItemHeight - .Height)
                    .Left = 0.2 * DrawingSpace
                    .Text = PRFrmMain.DeviceLng(10)
                End With
                ' The measured width of this fixed string becomes the dropdown width. The serial
                ' and intro text boxes copy CboLanguage.Width, so it sets all of their widths.
                .Lbltest.Text = "EXAMPLE MEDICAL         " ' dirty-fix...
                ' Position the dropdown field
                With .CboLanguage
                    .Top = 0.5 * (prFrmEndcheckItemHeight - .Height)
                    .Width = prFrmEndcheck.Lbltest.Width
                    ' Right-aligns the control 0.2 DrawingSpace inside the item width.
                    .Left = prFrmEndcheckItemWidth - (0.2 * DrawingSpace) - .Width
                End With
                'Standard design Panel: Serial
                With .PnlSerial
                    .Height = prFrmEndcheckItemHeight
                    .Width = prFrmEndcheckItemWidth
                    .Top = (0.17 * DrawingSpace * 5) + (prFrmEndcheckItemHeight * 4)
                    .Left = 0.5 * DrawingSpace
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                ' Get max text size
                .Lbltest.Text = PRFrmMain.ServiceLng(29) & " (" & PRFrmMain.DeviceLng(8) & " / " _
                            & PRFrmMain.ServiceLng(46) & ") " ' Serial Nummer / Geräte ID)
                If LongestTxt < .Lbltest.Width Then LongestTxt = .Lbltest.Width
                ' Standard design with checkbox: Serial
                With .ChkSerial
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = 0.5 * (prFrmEndcheckItemHeight - .Height)
                    .Left = 0.2 * DrawingSpace
                    .Text = PRFrmMain.ServiceLng(29) & " (" & PRFrmMain.DeviceLng(8) & " / " _
                            & PRFrmMain.ServiceLng(46) & ") " ' Serial Nummer / Geräte ID
                End With
                .TxtSerial1.Height = .CboLanguage.Height
                .TxtSerial2.Height = .CboLanguage.Height
                .TxtSerial1.Top = 0.5 * (prFrmEndcheckItemHeight - .TxtSerial1.Height)
                .TxtSerial2.Top = 0.5 * (prFrmEndcheckItemHeight - .TxtSerial2.Height)
                .LblSeparate.Top = 0.5 * (prFrmEndcheckItemHeight - .LblSeparate.Height)
                ' Position the textfield
                .TxtSerial1.Width = .CboLanguage.Width
                .TxtSerial2.Width = .CboLanguage.Width
                .TxtSerial2.Left = prFrmEndcheckItemWidth - (0.2 * DrawingSpace) - .TxtSerial2.Width
                ' TxtSerial2 is right-aligned and TxtSerial1 sits 0.3 DrawingSpace to its left, so
                ' these lines depend on that order.
                .TxtSerial1.Left = .TxtSerial2.Left - (0.3 * DrawingSpace) - .TxtSerial1.Width
                ' Centers the separator in the 0.3 DrawingSpace gap between the two serial boxes.
                .LblSeparate.Left = .TxtSerial2.Left - ((.TxtSerial2.Left - .TxtSerial1.Left - .TxtSerial1.Width) / 2) - (.LblSeparate.Width / 2)
                .LblSeparate.BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                'Standard design Panel: Intro
                With .PnlIntro
                    .Height = prFrmEndcheckItemHeight * 1.5
                    .Width = prFrmEndcheckItemWidth
                    .Top = (0.17 * DrawingSpace * 6) + (prFrmEndcheckItemHeight * 5)
                    .Left = 0.5 * DrawingSpace
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                End With
                ' Get max text size
                .Lbltest.Text = PRFrmMain.DeviceLng(17)
                If LongestTxt < .Lbltest.Width Then LongestTxt = .Lbltest.Width
                ' Standard design with checkbox: Intro
                With .ChkIntro
                    .BackColor = ColorTranslator.FromOle(COLOR_PANEL)
                    .Top = 0.5 * ((prFrmEndcheckItemHeight * 1.5) - .Height)
                    .Left = 0.2 * DrawingSpace
                    .Text = PRFrmMain.DeviceLng(17)
                End With
                ' Position the dropdown field and textfields
                With .CboIntroText
                    ' The dropdown and TxtIntro1 share the upper of two stacked lines centered in
                    ' the 1.5-high intro row. TxtIntro2 starts at the row's middle.
                    .Top = 0.5 * ((prFrmEndcheckItemHeight * 1.5) - (.Height * 2))
                    .Width = prFrmEndcheck.CboLanguage.Width
                    .Left = prFrmEndcheckItemWidth - (0.2 * DrawingSpace) - .Width
                End With
                With .TxtIntro1
                    .Height = prFrmEndcheck.CboIntroText.Height
                    .Top = 0.5 * ((prFrmEndcheckItemHeight * 1.5) - (prFrmEndcheck.CboIntroText.Height * 2))
                    .Width = prFrmEndcheck.CboLanguage.Width
                    .Left = prFrmEndcheck.TxtSerial1.Left
                End With
                With .TxtIntro2
                    .Height = prFrmEndcheck.CboIntroText.Height
                    .Top = 0.5 * ((prFrmEndcheckItemHeight * 1.5))
                    .Width = prFrmEndcheck.CboLanguage.Width
                    .Left = prFrmEndcheck.TxtSerial1.Left
                End With

                ' Resize according to longest entry in chosen language
                .ChkFactory.Width = LongestTxt + (0.3 * DrawingSpace)
                .ChkMemory.Width = LongestTxt + (0.3 * DrawingSpace)
                .ChkCounter.Width = LongestTxt + (0.3 * DrawingSpace)
                .ChkLanguage.Width = LongestTxt + (0.3 * DrawingSpace)
                .ChkSerial.Width = LongestTxt + (0.3 * DrawingSpace)
                .ChkIntro.Width = LongestTxt + (0.3 * DrawingSpace)
                'From now on LongestTxt is used to resize the buttons
                'Buttons
                .Lbltest.Text = PRFrmMain.MnuLng(2)
                LongestTxt = .Lbltest.Width
                .Lbltest.Text = PRFrmMain.BtnLng(0)
                If LongestTxt < .Lbltest.Width Then LongestTxt = .Lbltest.Width
                ' Both buttons are three times the wider of the two captions.
                .BtnClose.Width = LongestTxt * 3
                .BtnSend.Width = LongestTxt * 3
                ' Button height is the larger of half a DrawingSpace and the dropdown height.
                If (DrawingSpace / 2) > prFrmEndcheck.CboLanguage.Height Then
                    .BtnClose.Height = DrawingSpace / 2
                    .BtnSend.Height = DrawingSpace / 2
                Else
                    .BtnClose.Height = .CboLanguage.Height
                    .BtnSend.Height = .CboLanguage.Height
                End If
                .BtnClose.Text = PRFrmMain.MnuLng(2)
                .BtnSend.Text = PRFrmMain.BtnLng(0)
                ' The Close button's right edge and the Send button's left edge sit 0.2
                ' DrawingSpace either side of the form's center. Button Top is not set here.
                .BtnClose.Left = (.Width / 2) - (.BtnClose.Width) - (0.2 * DrawingSpace)
                .BtnSend.Left = (.Width / 2) + (0.2 * DrawingSpace)
                'Populate the endcheck data and checkboxes with the saved options
                EndcheckUpdateDisplayData()
                If .ChkFactory.Checked Then
                    .EndcheckOptions(EndcheckSteps.Para) = True
                Else : .EndcheckOptions(EndcheckSteps.Para) = False
                End If
                If .ChkMemory.Checked Then
                    .EndcheckOptions(EndcheckSteps.Memory) = True
                Else : .EndcheckOptions(EndcheckSteps.Memory) = False
                End If
                If .ChkCounter.Checked Then
                    .EndcheckOptions(EndcheckSteps.TimeCounters) = True
                Else : .EndcheckOptions(EndcheckSteps.TimeCounters) = False
                End If
                If .ChkLanguage.Checked Then
                    .EndcheckOptions(EndcheckSteps.Language) = True
                Else : .EndcheckOptions(EndcheckSteps.Language) = False
                End If
                If .ChkSerial.Checked Then
                    .EndcheckOptions(EndcheckSteps.SerialNumber) = True
                Else : .EndcheckOptions(EndcheckSteps.SerialNumber) = False
                End If
                If .ChkIntro.Checked Then
                    .EndcheckOptions(EndcheckSteps.IntroText) = True
                Else : .EndcheckOptions(EndcheckSteps.IntroText) = False
                End If
                .PnlBase.Visible = True
                ' Reached only when the whole layout succeeds. After an exception the flag is not
                ' set here, and PnlBase may stay hidden.
                .IsInitialized = True
            End With
        Catch ex As Exception
            ' Exceptions are reported only when Debugvar is set. Otherwise the form keeps whatever
            ' layout was applied before the failure.
            If Debugvar Then ErrorMessage("DesignViewEndcheck, " & ex.ToString, "AutoCPAP.vb")
        End Try
    End Sub
#End Region
#Region "PRISMA Parameter Transfer"
    '********************************************************************************************
    '* Description: Returns a value for the therapyphase for the device 
    '*              (0 = therapy passive, 1 = therapy running, 2 = error)
    '********************************************************************************************
    Public Overrides Function ReturnTherapyRunningState() As Integer
        Try
            Dim DeviceStateByte(7) As Byte
            ReturnTherapyRunningState = 0
            'read RealTime Data 
            If GetRealtimeDataRCI() Then
                ' The version decides which CurrentValues entry carries the status bits.
                If PrSWVersion >= 1.502F Then
                    'check last byte for therapy active / inactive via Statusword
                    For LoopCount As Integer = 0 To 7
                        ' Each pass stores the lowest bit and shifts right, so DeviceStateByte(n)
                        ' holds bit n. For example, 7 gives 1 at indexes 0 to 2 and 16 gives 1
                        ' only at index 4. After eight passes CurrentValues(2) holds its original
                        ' value divided by 256, so later readers of that entry see the shifted
                        ' value.
                        DeviceStateByte(LoopCount) = CurrentValues(2) Mod 2
                        CurrentValues(2) = CurrentValues(2) \ 2
                    Next
                Else
                    'check first byte for therapy active / inactive
                    For LoopCount As Integer = 0 To 7
                        ' Same bit split on CurrentValues(1) for versions below 1.502; afterwards
                        ' that entry is also left divided by 256.
                        DeviceStateByte(LoopCount) = CurrentValues(1) Mod 2
                        CurrentValues(1) = CurrentValues(1) \ 2
                    Next
                End If
                'Devicestate: 00000111 (Status: Run)
                '             |||  \starting therapy
                '             ||\manual Flow
                '             |\manual rotation speed
                '              \starting Test
                '            The pressurvalue is only changing to 7 (and further) for Status Run
                'Devicestate: 00010000 (Status: Run, starting therapy while Test)
                If DeviceStateByte(2) = 1 Or DeviceStateByte(3) = 1 Or DeviceStateByte(4) = 1 Or DeviceStateByte(5) = 1 Then
                    ReturnTherapyRunningState = 1
                Else
                    If DeviceStateByte(4) = 0 Then ReturnTherapyRunningState = 0
                End If
            Else
                MsgBox(PRFrmMain.IniLng(8), MsgBoxStyle.Exclamation, ProgName)
                ' A failed realtime read shows a blocking message and returns 2. An exception
                ' also returns 2.
                Return 2
            End If
        Catch ex As Exception
            ReturnTherapyRunningState = 2
            If Debugvar Then ErrorMessage("ReturnTherapyRunningState, " & ex.ToString, "AutoCPAP.vb")
        End Try
    End Function
#End Region
#Region "PRISMA Endcheck"
    '********************************************************************************************
    '* Description: Coordinates the communication with the device for parameter setting 
    '*              during endcheck procedures.
    '********************************************************************************************
    Public Overrides Function EndcheckSendParameters(ByVal TurbineOff As Boolean) As Boolean
        Try
            EndcheckSendParameters = True
            'Save the values as ParaSend
            IniParaSend(Bound)
            WriteParaSend()
            ' Index 15 is zeroed only when TurbineOff is set. It comes after IniParaSend and
            ' WriteParaSend and right before WriteData, so the zero is what gets sent.
            If TurbineOff Then ParaSend(15) = 0
            ' The block id and GetBlockNumber use the same 16; change both together.
            Dim PRErr As Long = devicelog.DeviceModel.getInstance().PortCommunication.WriteData(16, ParaSend, prDeviceHandle.GetBlockNumber(16))
            ' Any nonzero result is an error code that is shown to the user and turns the result
            ' to False. An exception also turns the result to False.
            If Not (PRErr = 0) Then
                MsgBox(PRFrmMain.IniLng(4) & PRErr.ToString & vbCrLf & PRFrmMain.IniLng(5) & vbCrLf & PRFrmMain.IniLng(39), MsgBoxStyle.Exclamation, ProgName)
                EndcheckSendParameters = False
            End If
        Catch ex As Exception
            EndcheckSendParameters = False
            If Debugvar Then ErrorMessage("EndcheckSendParameters, " & ex.ToString, "AutoTREND.vb")
        End Try
    End Function
#End Region
End Class
#End Region
