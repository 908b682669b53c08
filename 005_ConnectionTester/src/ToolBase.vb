' Runs a connection check in a UI control, either once or repeatedly, and shows the result. Run
' queues AsyncRunner on the thread pool. AsyncRunner calls the overridable DoRun, reports any
' thrown exception as Failed, and then either restarts RepeatTimer or clears _Running. Each timer
' Elapsed stops the timer and calls AsyncRunner again, so _Running stays true for the whole repeat
' loop and Run never queues a second one. UI updates coming from worker threads are marshalled
' back through Invoke or BeginInvoke.
Imports SeldaRio

Public Class ToolBase

    Public Enum EnumState
        Unknown
        OK
        Failed
    End Enum

    ''' <summary>
    ''' Raised only by OnSettingsClick, after the settings step, and never by the Adress setter.
    ''' </summary>
    Public Event AdressChanged As EventHandler


    ''' <summary>
    ''' The last error shown, kept for the Details dialog and cleared when a check succeeds.
    ''' </summary>
    Private _Exception As Exception
    Public Delegate Sub SetExceptionDelegate(ex As Exception)
    Public Delegate Sub SetStateDelegate(State As EnumState)

    ''' <summary>
    ''' Set by Hold and cleared by Run; AsyncRunner reads it to decide whether to restart the timer.
    ''' </summary>
    Private _Holding As Boolean = False

    Private _Adress As String
    Public Overridable Property Adress() As String
        Get
            Return _Adress
        End Get
        Set(ByVal value As String)
            _Adress = value
        End Set
    End Property

    ''' <summary>
    ''' Once runs a single check, while the others wait 5000, 2000, 1000 or 500 ms between the end
    ''' of one check and the start of the next.
    ''' </summary>
    Public Enum EnumReatRate
        Once
        Slow
        Fast
        VeryFast
        Realtime
    End Enum


    Private WithEvents RepeatTimer As New Timers.Timer With {.Interval = 1000}
    Private _RepeatRate As EnumReatRate = EnumReatRate.Fast
    Private Property RepeatRate() As EnumReatRate
        Get
            Return _RepeatRate
        End Get
        Set(ByVal value As EnumReatRate)
            _RepeatRate = value
            ' Any rate but Once calls Run, which starts a check only when none is running or
            ' waiting; Once holds the loop instead.
            Select Case _RepeatRate
                Case EnumReatRate.Slow
                    RepeatTimer.Interval = 5000
                    Run()
                Case EnumReatRate.Once
                    Hold()
                Case EnumReatRate.Fast
                    RepeatTimer.Interval = 2000
                    Run()
                Case EnumReatRate.VeryFast
                    RepeatTimer.Interval = 1000
                    Run()
                Case EnumReatRate.Realtime
                    RepeatTimer.Interval = 500
                    Run()
            End Select
        End Set
    End Property

    ''' <summary>
    ''' True from the moment a check is queued until the loop ends, including the timer waits
    ''' between checks.
    ''' </summary>
    Private _Running As Boolean = False

    Public Sub New()
        InitializeComponent()
        ' Index 0 maps to Once, so a new tool starts held and checks only when Run is clicked.
        ComboBoxRepeatRate.SelectedIndex = 0


        ResetRunning()

        SetException(Nothing)
        SetState(EnumState.Unknown)
    End Sub

    Protected ReadOnly Property Holding() As Boolean
        Get
            Return _Holding
        End Get
    End Property

    Protected Sub SetState(ByVal State As EnumState)
        If InvokeRequired Then
            ' Marshals to the UI thread without waiting, because DoRun and AsyncRunner call this
            ' from worker threads.
            BeginInvoke(New SetStateDelegate(AddressOf SetState), New Object() {State})
            Exit Sub
        End If

        Select Case State
            Case EnumState.Failed
                PictureBoxPingState.Image = ImageList.Images("Failed")
            Case EnumState.OK
                PictureBoxPingState.Image = ImageList.Images("OK")
                ' A success clears the error text, whereas Failed keeps the exception that was set
                ' just before it.
                SetException(Nothing)
            Case EnumState.Unknown
                PictureBoxPingState.Image = ImageList.Images("Unknown")
            Case Else
                PictureBoxPingState.Image = ImageList.Images("Unknown")
        End Select
    End Sub

    Private Sub SetException(ByVal ex As Exception)
        If InvokeRequired Then
            BeginInvoke(New SetExceptionDelegate(AddressOf SetException), New Object() {ex})
            Exit Sub
        End If

        _Exception = ex
        If _Exception IsNot Nothing Then
            TextBoxPingErrorText.Text = _Exception.Message
            TextBoxPingErrorText.ForeColor = Drawing.Color.Red
            ButtonPingDetails.Enabled = True
        Else
            TextBoxPingErrorText.Text = ""
            TextBoxPingErrorText.ForeColor = Drawing.Color.Black
            ButtonPingDetails.Enabled = False
        End If
    End Sub

    Private Sub SetRunning()
        If InvokeRequired Then
            ' Invoke waits, so the busy indicator is already visible before DoRun starts.
            Invoke(New MethodInvoker(AddressOf SetRunning))
            Exit Sub
        End If

        PictureBoxPingRunning.Visible = True
    End Sub

    Private Sub ResetRunning()
        If InvokeRequired Then
            Invoke(New MethodInvoker(AddressOf ResetRunning))
            Exit Sub
        End If

        PictureBoxPingRunning.Visible = False
    End Sub

    Private Sub Run()
        Try
            _Holding = False

            ' While a check runs or the timer waits, Run only clears the hold flag and returns.
            If _Running Then Exit Sub
            _Running = True

            System.Threading.ThreadPool.QueueUserWorkItem(Sub() AsyncRunner())
        Catch ex As Exception
            SetException(ex)
        End Try
    End Sub

    Private Sub Hold()
        ' A check already in progress still finishes, and then clears _Running itself; _Holding
        ' stops the timer from being restarted afterwards. Only a wait between checks ends here.
        _Holding = True
        If RepeatTimer.Enabled Then
            RepeatTimer.Stop()
            ' No AsyncRunner is active during a timer wait, so _Running is cleared here to let a
            ' later Run queue a fresh check.
            _Running = False
        End If
    End Sub

    Private Sub AsyncRunner()
        Try
            SetRunning()
            ' An exception from DoRun becomes the Failed state here but does not end a repeating
            ' loop.
            DoRun()
        Catch ex As Exception
            SetException(ex)
            SetState(EnumState.Failed)
        End Try

        ResetRunning()

        ' Repeating continues only by restarting the timer; otherwise _Running is cleared so that
        ' the next Run can queue a check.
        If RepeatRate <> EnumReatRate.Once And _Holding = False Then
            RepeatTimer.Start()
        Else
            _Running = False
        End If

    End Sub

    Protected Overridable Sub DoRun()
        SetState(EnumState.OK)
    End Sub


    Protected Overridable Sub OnRunClick()
        Run()
    End Sub

    Protected Overridable Sub OnHoldClick()
        Hold()
    End Sub

    Protected Overridable Sub OnSettingsClick()
        RaiseEvent AdressChanged(Me, EventArgs.Empty)
    End Sub
    Protected Overridable Sub OnDetailsClick()
        ' There is nothing to show until a check has failed.
        If _Exception Is Nothing Then Exit Sub
        Dim d As New Forms.ExceptionDialog(_Exception)
        d.ShowDialog()
    End Sub

    Private Sub RepeatTimer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles RepeatTimer.Elapsed
        ' Stopped first so the timer cannot fire again while this check runs on the Elapsed
        ' thread; AsyncRunner restarts it afterwards.
        RepeatTimer.Stop()
        AsyncRunner()
    End Sub

    Private Sub ButtonPingRun_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonPingRun.Click
        OnRunClick()
    End Sub

    Private Sub ButtonPingSettings_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonPingSettings.Click
        OnSettingsClick()
    End Sub
    Private Sub ButtonPingHold_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonPingHold.Click
        OnHoldClick()
    End Sub

    Private Sub ButtonPingDetails_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonPingDetails.Click
        OnDetailsClick()
    End Sub

    Private Sub ComboBoxRepeatRate_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles ComboBoxRepeatRate.SelectedIndexChanged
        ' Indices follow the enum order, and any other index leaves the rate unchanged.
        Select Case ComboBoxRepeatRate.SelectedIndex
            Case 0
                RepeatRate = EnumReatRate.Once
            Case 1
                RepeatRate = EnumReatRate.Slow
            Case 2
                RepeatRate = EnumReatRate.Fast
            Case 3
                RepeatRate = EnumReatRate.VeryFast
            Case 4
                RepeatRate = EnumReatRate.Realtime
        End Select

    End Sub


End Class
