' Shows a progress window over the main form and drives it only through events from the main form,
' its device searcher, the DeviceFileData running instance, the port communication object, the
' statistic model and the current device. Each handler checks InvokeRequired and, off the UI
' thread, re-posts itself to the form before touching the title, comment label, bar or visibility.
' Showing disables the main form and hiding re-enables it, so every show needs a matching hide. An
' idle flag set through OnIdleFromOutside suppresses step, comment and caption updates. The port
' communication and statistic model subscriptions are made by public methods that callers invoke,
' and repeated calls do not stack handlers.
Imports log4net
Imports System.ComponentModel
Imports System.Windows.Forms
Imports ObdeRa.devicecom
Imports ObdeRa.devicelog
Imports System.Threading

Public Class FrmProgress

    Private Shared ReadOnly log As ILog = _
        LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)


    Private m_ParentForm As FrmMain
    ''' <summary>
    ''' While True, bar steps, comment and caption updates are dropped and hideProgressView skips
    ''' filling the bar; it starts False and changes only through OnIdleFromOutside.
    ''' </summary>
    Private m_IdleMode As Boolean = False

    Public Sub New(ByVal MainForm As FrmMain)

        InitializeComponent()

        ' If the icon lookup throws, the rest of this block is skipped, so m_ParentForm stays
        ' unset and no listeners are registered; the error is only logged.
        Try
            Me.Icon = gui.ViewUtils.GetEmbeddedIcon
            m_ParentForm = MainForm
            registerListener()
            ' The form starts hidden; OnShowProgressView makes it visible and hideProgressView
            ' hides it again, so one instance serves every operation.
            Me.Visible = False
        Catch ex As Exception
            log.Error("error while construction of Progressview", ex)
        End Try
    End Sub

    ''' <summary>
    ''' setting up Eventlisteners
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub registerListener()
        Try
            ' These subscriptions are made once per instance and are not removed here; one handler
            ' can serve several sources, e.g. OnCommentUpdating for both the main form and its
            ' device searcher.
            AddHandler m_ParentForm.registerProgressViewListener, _
            AddressOf OnRegisterListener

            AddHandler m_ParentForm.SetProgressView, _
                         AddressOf OnSettingProgessView

            AddHandler m_ParentForm.ShowProgressView, _
             AddressOf OnShowProgressView

            AddHandler m_ParentForm.RaiseProgressBar, _
             AddressOf OnProgessBarRaising

            AddHandler m_ParentForm.RaiseProgressBarToMax, _
             AddressOf OnProgressBarRaisingToMax

            AddHandler m_ParentForm.ChangeProgressViewComment, _
             AddressOf OnCommentUpdating

            AddHandler m_ParentForm.m_DeviceSearcher.ChangeProgressViewComment, _
             AddressOf OnCommentUpdating

            AddHandler m_ParentForm.CloseProgressView, _
             AddressOf OnClosingFromOutside

            ' Attaches to the object DeviceFileData.RunningInstance returns at construction time.
            AddHandler DeviceFileData.RunningInstance.InitProgressView, _
             AddressOf OnSettingProgessView

            AddHandler DeviceFileData.RunningInstance.RaiseProgressView, _
             AddressOf OnProgessBarRaising

            AddHandler DeviceFileData.RunningInstance.ShowProgressView, _
             AddressOf OnShowProgressView

            AddHandler DeviceFileData.RunningInstance.CloseProgressView, _
             AddressOf OnClosingFromOutside

        Catch ex As Exception
            log.Error("error, while tried to register listener", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Methods which should be called from outside
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub registerPortCommunicationListener()
        ' On the first call the removals do nothing, because RemoveHandler of a handler not yet
        ' attached has no effect. Both steps act on the PortCommunication object current at the
        ' time of the call.
        Try
            'entfernen, um Handler nicht mehrfach aufzuhaengen
            RemoveHandler DeviceModel.getInstance.PortCommunication.SetProgressViewToIdle, _
                AddressOf OnIdleFromOutside
            RemoveHandler DeviceModel.getInstance.PortCommunication.SetProgressComment, _
                AddressOf OnCommentUpdating
            RemoveHandler DeviceModel.getInstance.PortCommunication.RaiseProgressBar, _
                AddressOf OnProgessBarRaising
            'hinzufügen
            AddHandler DeviceModel.getInstance.PortCommunication.SetProgressViewToIdle, _
                AddressOf OnIdleFromOutside
            AddHandler DeviceModel.getInstance.PortCommunication.SetProgressComment, _
                AddressOf OnCommentUpdating
            AddHandler DeviceModel.getInstance.PortCommunication.RaiseProgressBar, _
                AddressOf OnProgessBarRaising
        Catch ex As Exception
            log.ErrorFormat("error, in method registerPortCommunicationListener " & ex.ToString, ex.StackTrace)
        End Try

    End Sub

    ''' <summary>
    ''' Methods which should be called from outside
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub registerStatisticModelListener()
        Try
            ' Each statement walks DeviceModel.getInstance.CurrentDevice.DeviceLogs.StatisticModel
            ' again; if any link is Nothing, the exception is caught and logged and the remaining
            ' handlers stay unattached.
            RemoveHandler DeviceModel.getInstance.CurrentDevice.DeviceLogs.StatisticModel.InitProgressView, _
            AddressOf OnSettingProgessView
            RemoveHandler DeviceModel.getInstance.CurrentDevice.DeviceLogs.StatisticModel.RaiseProgressView, _
            AddressOf OnProgessBarRaising
            RemoveHandler DeviceModel.getInstance.CurrentDevice.DeviceLogs.StatisticModel.ShowProgressView, _
            AddressOf OnShowProgressView
            RemoveHandler DeviceModel.getInstance.CurrentDevice.DeviceLogs.StatisticModel.CloseProgressView, _
            AddressOf OnClosingFromOutside

            AddHandler DeviceModel.getInstance.CurrentDevice.DeviceLogs.StatisticModel.InitProgressView, _
            AddressOf OnSettingProgessView
            AddHandler DeviceModel.getInstance.CurrentDevice.DeviceLogs.StatisticModel.RaiseProgressView, _
            AddressOf OnProgessBarRaising
            AddHandler DeviceModel.getInstance.CurrentDevice.DeviceLogs.StatisticModel.ShowProgressView, _
            AddressOf OnShowProgressView
            AddHandler DeviceModel.getInstance.CurrentDevice.DeviceLogs.StatisticModel.CloseProgressView, _
            AddressOf OnClosingFromOutside
        Catch ex As Exception
            log.ErrorFormat("error, in method registerStatisticModelListener " & ex.ToString, ex.StackTrace)
        End Try
    End Sub

    ''' <summary>
    ''' registering the listeners of the current device
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnRegisterListener()
        Try
            ' Handlers go to whatever device Deklarationen.prDeviceHandle holds at the moment the
            ' main form raises registerProgressViewListener.
            If (Deklarationen.prDeviceHandle IsNot Nothing) Then
                ' CType throws InvalidCastException if the handle is not a Device; the catch below
                ' logs it and nothing is attached.
                Dim deviceHandle As Device = CType(Deklarationen.prDeviceHandle, Device)
                AddHandler deviceHandle.RaiseProgressBar, AddressOf OnProgessBarRaising
                AddHandler deviceHandle.SetProgressComment, AddressOf OnCommentUpdating
                AddHandler deviceHandle.SetProgressCaption, AddressOf OnCaptionUpdating
            End If
        Catch ex As Exception
            log.Error("error, while tried to catch event register listener", ex)
        End Try
    End Sub

    ''' <summary>
    ''' setting Captions for the ProgressbarView
    ''' </summary>
    ''' <param name="HeadlineText"></param>
    ''' <param name="CommentText"></param>
    ''' <param name="max"></param>
    ''' <remarks></remarks>
    Private Sub OnSettingProgessView(ByVal HeadlineText As String, ByVal CommentText As String, ByVal max As Integer, ByVal CancelBntText As String, ByVal ShowCancelButton As Boolean)
        Try

            ' From another thread the call is queued with BeginInvoke with the same arguments, and
            ' the caller continues without waiting for the form to update.
            If (Me.ProgressBar.InvokeRequired = False) Then
                Me.Text = HeadlineText
                Me.LblComment.Text = CommentText
                ' A negative max makes the ProgressBar throw ArgumentOutOfRangeException, which
                ' skips the remaining assignments and is only logged.
                Me.ProgressBar.Maximum = max
                Me.ProgressBar.Minimum = 0
                Me.ProgressBar.Value = 0
                Me.BtnCancel.Text = CancelBntText
                ' The cancel button's visibility also decides the cursor in OnShowProgressView and
                ' whether closing the window counts as a user cancel.
                Me.BtnCancel.Visible = ShowCancelButton
            Else
                Me.BeginInvoke(New ProgressViewSetDelegate(AddressOf OnSettingProgessView), HeadlineText, CommentText, max, CancelBntText, ShowCancelButton)
            End If
        Catch ex As Exception
            log.ErrorFormat("Error while tried to initialize the progressbarview", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Showing Progressbar at the front of the MainFrame
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnShowProgressView()
        Try
            If (Me.ProgressBar.InvokeRequired = False) Then
                ' The main form stays disabled until hideProgressView re-enables it.
                m_ParentForm.Enabled = False
                Me.BringToFront()
                ' When the main window is minimized, the form keeps its previous location.
                If (m_ParentForm.WindowState <> FormWindowState.Minimized) Then
                    ' The position comes from the main window's location and size. Example: main window
                    ' at (0, 0), 1000×800, and this form 532 wide give (234, 200).
                    Me.Location = New System.Drawing.Point( _
                                             m_ParentForm.Location.X + Convert.ToInt32((m_ParentForm.Size.Width - Me.Size.Width) / 2), _
                                             m_ParentForm.Location.Y + Convert.ToInt32(m_ParentForm.Size.Height / 4))
                End If
                Me.Visible = True
                Me.Refresh()
                ' The arrow cursor appears when the user may click cancel, and the wait cursor
                ' when the operation cannot be cancelled.
                If (BtnCancel.Visible = True) Then
                    Me.Cursor = Cursors.Arrow
                Else
                    Me.Cursor = Cursors.WaitCursor
                End If
                Me.Refresh()
            Else
                ' Unlike the other handlers, this uses synchronous Invoke, so the raising thread
                ' waits until the form is shown and the main form is disabled.
                Me.ProgressBar.Invoke(New ProgressViewShowDelegate(AddressOf OnShowProgressView))
            End If
        Catch ex As Exception
            log.Error("error while showing ProgressView", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Raise by 1
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnProgessBarRaising()
        Try
            If (Me.ProgressBar.InvokeRequired = False) Then
                ' In idle mode a step is dropped, not deferred, so it is never counted later.
                If (m_IdleMode = False) Then
                    RaiseProgress()
                End If
            Else
                Me.BeginInvoke(New ProgressViewRaisingDelegate(AddressOf OnProgessBarRaising))
            End If
        Catch ex As Exception
            log.Error("error while tried to raise Progressbar", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Raise to Maxvalue
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnProgressBarRaisingToMax()
        Try
            If (Me.ProgressBar.InvokeRequired = False) Then
                ' This is not gated by idle mode, so the bar can still be filled while idle.
                RaiseProgressToMaxValue()
                Me.Refresh()
            Else
                Me.BeginInvoke(New ProgressViewRaiseToMaxDelegate(AddressOf OnProgressBarRaisingToMax))
            End If
        Catch ex As Exception
            log.Error("error while tried to raise Progressbar to MaxValue", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Updating Progressbar-Comment
    ''' </summary>
    ''' <param name="Comment"></param>
    ''' <remarks></remarks>
    Private Sub OnCommentUpdating(ByVal Comment As String)
        Try
            If (ProgressBar.InvokeRequired = False) Then
                ' VB's <> treats Nothing as an empty string, so both Nothing and an empty comment
                ' leave the label unchanged; the refresh still runs.
                If (Comment <> String.Empty) Then
                    If (m_IdleMode = False) Then
                        Me.LblComment.Text = Comment
                    End If
                End If
                Me.Refresh()
            Else
                Me.BeginInvoke(New ProgressViewCommentChangingDelegate(AddressOf OnCommentUpdating), Comment)
            End If
        Catch ex As Exception
            log.Error("error while catching Event for changing Progressbar-Comment", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Updating Progressbar-Caption
    ''' </summary>
    ''' <param name="Caption"></param>
    ''' <remarks></remarks>
    Private Sub OnCaptionUpdating(ByVal Caption As String)
        Try
            If (ProgressBar.InvokeRequired = False) Then
                ' Filtering matches OnCommentUpdating, but the text goes to the form's title bar.
                If (Caption <> String.Empty) Then
                    If (m_IdleMode = False) Then
                        Me.Text = Caption
                    End If
                End If
                Me.Refresh()
            Else
                ' Uses the delegate type declared on Device, matching the device's
                ' SetProgressCaption event this handler is attached to.
                Me.BeginInvoke(New Device.SetProgressCaptionDelegate(AddressOf OnCaptionUpdating), Caption)
            End If
        Catch ex As Exception
            log.Error("error while catching Event for changing Progressbar-Comment", ex)
        End Try
    End Sub

    ''' <summary>
    ''' handles the click-event on the cancel-Button
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub BtnCancel_Click(ByVal sender As System.Object, _
                                ByVal e As System.EventArgs) Handles BtnCancel.Click

        Try
            ' Nothing here stops the running operation; only the LoadingCanceledByUser flag on the
            ' main form records the cancel. Passing True hides without first filling the bar.
            m_ParentForm.LoadingCanceledByUser = True
            hideProgressView(True)

        Catch ex As Exception
            log.Error("error while catching cancel-event", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Closing the Progressview from outside
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub OnClosingFromOutside()
        ' Passing False fills the bar and pauses briefly before hiding, unless idle mode is on.
        hideProgressView(False)
    End Sub

    ''' <summary>
    ''' Setting ProgressBar idle
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub OnIdleFromOutside(ByVal shouldBeIdle As Boolean)
        ' Only the flag is set, and nothing is redrawn, so the current bar and comment stay as
        ' they are until updates arrive with idle mode off.
        m_IdleMode = shouldBeIdle
    End Sub

    ''' <summary>
    ''' handle the event, that the user tried to close ProgresView
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>
    Private Sub FrmProgress_FormClosing(ByVal sender As Object, _
                                        ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' Every close except one caused by Application.Exit is cancelled, so the user cannot
            ' dispose the form and it can be shown again.
            If (e.CloseReason <> CloseReason.ApplicationExitCall) Then
                e.Cancel = True
            End If
            ' This check also runs during Application.Exit. With the cancel button shown, closing
            ' the window acts like pressing cancel; otherwise the close attempt is ignored and the
            ' form stays visible.
            If BtnCancel.Visible = True Then
                m_ParentForm.LoadingCanceledByUser = True
                hideProgressView(True)
            End If
        Catch ex As Exception
            log.Error("error while tried to handle closing event", ex)
        End Try
    End Sub

    ''' <summary>
    ''' Raising the progressbar internaly by 1
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RaiseProgress()
        ' Stops at Maximum: with Maximum 5, Value 4 becomes 5, and a further call leaves it at 5,
        ' so extra step events never push Value past the limit.
        If (Me.ProgressBar.Maximum > Me.ProgressBar.Value) Then
            Me.ProgressBar.Value = Me.ProgressBar.Value + 1
        End If
    End Sub

    ''' <summary>
    ''' Raising the progressbar internaly to the maximum
    ''' </summary>
    ''' <remarks></remarks>
    Private Sub RaiseProgressToMaxValue()
        ' With Maximum 10 and Value 3 the bar jumps to 10; a bar that is already full stays
        ' unchanged.
        If (Me.ProgressBar.Maximum > Me.ProgressBar.Value) Then
            Me.ProgressBar.Value = Me.ProgressBar.Maximum
        End If
    End Sub

    ''' <summary>
    ''' Hide Progressview
    ''' </summary>
    ''' <param name="cancelledByUser">Closing decided by user</param>
    ''' <remarks></remarks>
    Private Sub hideProgressView(ByVal cancelledByUser As Boolean)
        ' On a close from outside the bar is first set full and the calling thread pauses 200 ms;
        ' a user cancel or idle mode skips this so the form hides at once.
        Try
            'increased rendering sensibility
            If (cancelledByUser = False And m_IdleMode = False) Then
                Me.ProgressBar.Value = Me.ProgressBar.Maximum
                Thread.Sleep(200)
            End If

            ' Resetting the bar to 0 and re-enabling the main form undo what OnShowProgressView
            ' did, leaving the form ready for the next OnSettingProgessView.
            ProgressBar.Value = 0
            m_ParentForm.Enabled = True
            Me.Visible = False
        Catch ex As Exception
            log.Error("error while tried to hide ProgressView", ex)
        End Try
    End Sub

End Class
