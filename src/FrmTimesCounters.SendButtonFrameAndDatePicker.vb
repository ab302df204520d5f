' The code decides whether the form's send button gets a red two-pixel border, which marks that a
' parameter from a fixed set has Changed and Form both equal to 1 in prDeviceHandle.DevicePara. It
' also supplies a date/time picker that can paint its own text. The public overload checks only
' the given parameter index, and when that one does not qualify it falls back to the private
' overload, which scans the whole DevicePara array. The scan runs only when a current device
' exists and its ID is not one of the listed device IDs. The picker shares the form's
' TimeWasManuallyChanged flag, and its UserPaint style decides whether its own text drawing is
' used.
Imports ObdeRa.DeviceDef
Imports log4net
Imports log4net.Repository.Hierarchy

Partial Public Class FrmTimesCounters
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Takes the index of a single parameter. A qualifying index turns the border red at once
    ''' without a scan. Otherwise the full scan runs, so the border can also return to standard when
    ''' nothing qualifies any more.
    ''' </summary>
    Public Sub changeSendButtonFrame(ByVal curParameterIndex As Integer)
        Dim readOnlyParameters As IList
        Try
            ' This list is the same as the one in the private overload. Both must list the same
            ' parameters, or the two checks will give different answers for the same index.
            Dim tempList As New List(Of Integer)
            tempList.Add(ParaNames.FilterTime)
            tempList.Add(ParaNames.AlarmClockState)
            tempList.Add(ParaNames.AlarmClockHour)
            tempList.Add(ParaNames.AlarmClockMinute)
            tempList.Add(ParaNames.AlarmClockSlumber)
            tempList.Add(ParaNames.HeatingStep)
            tempList.Add(ParaNames.LCD)
            tempList.Add(ParaNames.FilterCycle)
            tempList.Add(ParaNames.BlowerCycle)
            tempList.Add(ParaNames.StandByServiceTime)
            tempList.Add(ParaNames.BlowerServiceTime)
            tempList.Add(ParaNames.StandByTime)
            tempList.Add(ParaNames.BlowerTime)
            tempList.Add(ParaNames.TherapyTime)
            tempList.Add(ParaNames.SerialNumber)
            tempList.Add(ParaNames.DisplayIntro)
            tempList.Add(ParaNames.DisplaySWVersion)
            tempList.Add(ParaNames.DisplayTherapy)
            tempList.Add(ParaNames.EEPROMStorage)
            tempList.Add(ParaNames.DisplayParameter)
            tempList.Add(ParaNames.StandByCycle)
            tempList.Add(ParaNames.StandByRealTime)
            tempList.Add(ParaNames.BlowerRealTime)
            tempList.Add(ParaNames.DateDay)
            tempList.Add(ParaNames.DateMonth)
            tempList.Add(ParaNames.DateYear)
            tempList.Add(ParaNames.TimeHour)
            tempList.Add(ParaNames.TimeMinute)
            tempList.Add(ParaNames.TimeSecond)
            tempList.Add(ParaNames.WeekDay)
            tempList.Add(ParaNames.IntroDeviceNameTimeout)
            tempList.Add(ParaNames.AlarmClock)
            readOnlyParameters = tempList
            ' And, unlike AndAlso, evaluates all three operands, so DevicePara(curParameterIndex)
            ' is read even for indices not in the list. An index beyond the array ends in the
            ' Catch below. Example: if the index of ParaNames.LCD has Changed=1 and Form=1, the
            ' border goes red; if it has Changed=0, the scan decides instead.
            If readOnlyParameters.Contains(curParameterIndex) _
                And prDeviceHandle.DevicePara(curParameterIndex).Changed = 1 _
                And prDeviceHandle.DevicePara(curParameterIndex).Form = 1 Then
                SetButtonToRedFrame()
            Else
                changeSendButtonFrame()
            End If
        Catch ex As Exception
            ' The exception is only logged and not rethrown, so the button keeps whatever look it
            ' had before.
            log.ErrorFormat("Error in method :  changeSendButtonFrame(:Integer)" + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' This overload sets the border from the state of every parameter. Unlike the public overload,
    ''' it can also reset the button to standard.
    ''' </summary>
    Private Sub changeSendButtonFrame()
        Dim readOnlyParameters As IList
        Dim oneParameterIsSendUnconfirmed As Boolean
        Try
            ' With no current device there is nothing to compare against, and the button look is
            ' left unchanged.
            If devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
                Exit Sub
            End If
            Select Case devicelog.DeviceModel.getInstance.CurrentDevice.ID
                ' The listed device IDs have an empty branch, so for them this overload neither
                ' marks nor resets the button.
                Case DeviceDef.AcceptedDevices.AUTOTREND.ID, _
                DeviceDef.AcceptedDevices.TREND_EVENT.ID, _
                DeviceDef.AcceptedDevices.FLEXTREND.ID, _
                DeviceDef.AcceptedDevices.POINT.ID, _
                DeviceDef.AcceptedDevices.POINTS20.ID, _
                DeviceDef.AcceptedDevices.VIVA2.ID, _
                DeviceDef.AcceptedDevices.PRISMA2.ID, _
                DeviceDef.AcceptedDevices.MELODY2.ID, _
                DeviceDef.AcceptedDevices.BILEVELST20.ID, _
                DeviceDef.AcceptedDevices.BILEVELST25.ID, _
                DeviceDef.AcceptedDevices.BILEVELST33.ID, _
                DeviceDef.AcceptedDevices.MONOLEVEL.ID, _
                DeviceDef.AcceptedDevices.BILEVEL.ID, _
                DeviceDef.AcceptedDevices.MELODY.ID, _
                DeviceDef.AcceptedDevices.PRISMA.ID, _
                DeviceDef.AcceptedDevices.VIVA.ID, _
                DeviceDef.AcceptedDevices.TRENDLIFE.ID, _
                DeviceDef.AcceptedDevices.CALYPSO.ID
                Case Else
                    Dim tempList As New List(Of Integer)
                    tempList.Add(ParaNames.FilterTime)
                    tempList.Add(ParaNames.AlarmClockState)
                    tempList.Add(ParaNames.AlarmClockHour)
                    tempList.Add(ParaNames.AlarmClockMinute)
                    tempList.Add(ParaNames.AlarmClockSlumber)
                    tempList.Add(ParaNames.HeatingStep)
                    tempList.Add(ParaNames.LCD)
                    tempList.Add(ParaNames.FilterCycle)
                    tempList.Add(ParaNames.BlowerCycle)
                    tempList.Add(ParaNames.StandByServiceTime)
                    tempList.Add(ParaNames.BlowerServiceTime)
                    tempList.Add(ParaNames.StandByTime)
                    tempList.Add(ParaNames.BlowerTime)
                    tempList.Add(ParaNames.TherapyTime)
                    tempList.Add(ParaNames.SerialNumber)
                    tempList.Add(ParaNames.DisplayIntro)
                    tempList.Add(ParaNames.DisplaySWVersion)
                    tempList.Add(ParaNames.DisplayTherapy)
                    tempList.Add(ParaNames.EEPROMStorage)
                    tempList.Add(ParaNames.DisplayParameter)
                    tempList.Add(ParaNames.StandByCycle)
                    tempList.Add(ParaNames.StandByRealTime)
                    tempList.Add(ParaNames.BlowerRealTime)
                    tempList.Add(ParaNames.DateDay)
                    tempList.Add(ParaNames.DateMonth)
                    tempList.Add(ParaNames.DateYear)
                    tempList.Add(ParaNames.TimeHour)
                    tempList.Add(ParaNames.TimeMinute)
                    tempList.Add(ParaNames.TimeSecond)
                    tempList.Add(ParaNames.WeekDay)
                    tempList.Add(ParaNames.IntroDeviceNameTimeout)
                    tempList.Add(ParaNames.AlarmClock)
                    readOnlyParameters = tempList
                    oneParameterIsSendUnconfirmed = False
                    ' UBound returns the last valid index and the loop includes it, so every entry
                    ' of DevicePara is checked against the list.
                    For i = 0 To UBound(prDeviceHandle.DevicePara)
                        If readOnlyParameters.Contains(i) _
                            And prDeviceHandle.DevicePara(i).Changed = 1 _
                            And prDeviceHandle.DevicePara(i).Form = 1 Then

                            oneParameterIsSendUnconfirmed = True
                            ' One qualifying parameter is enough to show the red border, so the
                            ' scan stops at the first hit.
                            Exit For
                        End If
                    Next
                    If oneParameterIsSendUnconfirmed Then
                        SetButtonToRedFrame()
                    Else
                        ' Switching back to Standard style stops the flat border from being drawn,
                        ' so the red colour and size set earlier no longer show.
                        BtnSend.FlatStyle = Windows.Forms.FlatStyle.Standard
                    End If
            End Select
        Catch ex As Exception
            log.ErrorFormat("Error in method :  changeSendButtonFrame" + ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' The border colour and size in FlatAppearance only take effect while FlatStyle is Flat, which
    ''' is why the style is set first.
    ''' </summary>
    Private Sub SetButtonToRedFrame()
        BtnSend.FlatStyle = Windows.Forms.FlatStyle.Flat
        BtnSend.FlatAppearance.BorderColor = Color.Red
        BtnSend.FlatAppearance.BorderSize = 2
    End Sub

    ''' <summary>
    ''' A DateTimePicker that, while UserPaint is on, draws its own text in red or black depending
    ''' on the owning form's TimeWasManuallyChanged flag.
    ''' </summary>
    Public Class MyDateTimePicker
        Inherits System.Windows.Forms.DateTimePicker

        Private m_TextColor As Color
        Private TimesNCounters As FrmTimesCounters

        ''' <summary>
        ''' isTimePicker chooses between two fixed layouts. The time picker uses an up-down control
        ''' with a custom format and starts with UserPaint on. The date picker uses the short date
        ''' format and starts with native painting.
        ''' </summary>
        Public Sub New(ByVal ParentForm As FrmTimesCounters, ByVal isTimePicker As Boolean)
            If isTimePicker Then
                Me.SetStyle(ControlStyles.UserPaint, True)
                Me.Location = New System.Drawing.Point(216, 8)
                Me.Name = "TimePicker"
                ShowUpDown = True
                Me.Size = New System.Drawing.Size(80, 20)
                Me.TabIndex = 0
                Format = DateTimePickerFormat.Custom
                ' A format string is chosen only when a current device exists. When IsCIProtocoll
                ' is true, seconds are left out of the displayed time.
                If Not devicelog.DeviceModel.getInstance.CurrentDevice Is Nothing Then
                    If devicelog.DeviceModel.getInstance.CurrentDevice.IsCIProtocoll Then
                        CustomFormat = "HH:mm"
                    Else
                        CustomFormat = "HH:mm:ss"
                    End If
                End If
            Else
                Format = DateTimePickerFormat.Short
                Me.Location = New System.Drawing.Point(56, 8)
                Me.Name = "DatePicker"
                Me.Size = New System.Drawing.Size(88, 20)
                Me.TabIndex = 6
            End If
            TimesNCounters = ParentForm
        End Sub

        ''' <summary>
        ''' WinForms calls OnPaint for this control only while the UserPaint style is set. The
        ''' current Text is drawn at offset (0, 2): red when the form's flag is set, black
        ''' otherwise.
        ''' </summary>
        Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
            MyBase.OnPaint(e)
            If TimesNCounters.TimeWasManuallyChanged Then
                m_TextColor = Color.FromArgb(255, 0, 0)
            Else
                m_TextColor = Color.Black
            End If
            Using textBrush As New SolidBrush(m_TextColor)
                e.Graphics.DrawString(Text, Me.Font, textBrush, 0.0F, 2.0F)
            End Using
        End Sub

        ''' <summary>
        ''' Entering the control marks the time as changed by hand and switches to native painting,
        ''' so the user edits with the standard display. Nothing here clears the flag again.
        ''' </summary>
        Private Sub Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Enter
            TimesNCounters.TimeWasManuallyChanged = True
            Me.SetStyle(ControlStyles.UserPaint, False)
        End Sub

        ''' <summary>
        ''' On leaving, custom painting resumes. Because the flag is now set, the value is drawn in
        ''' red.
        ''' </summary>
        Private Sub Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Leave
            startUserPainting()
        End Sub

        ''' <summary>
        ''' Public, so the form can turn custom drawing off, as entering the control does.
        ''' </summary>
        Public Sub stopUserPainting()
            Me.SetStyle(ControlStyles.UserPaint, False)
        End Sub

        ''' <summary>
        ''' Public, so the form can turn custom drawing back on, as leaving the control does.
        ''' </summary>
        Public Sub startUserPainting()
            Me.SetStyle(ControlStyles.UserPaint, True)
        End Sub
    End Class
End Class
