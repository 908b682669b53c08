' Shows a message window for a piece of background work. It has a cancel button only when the work
' implements ICancelable, and a progress bar only when it implements IProgressReportable. Each
' Show or ShowDialog overload runs InitForm before InitWorker, because InitWorker hands the work
' stored by InitForm to the worker. Unless built with NoWorker, the window starts its own
' NotifyingBackgroundWorker and closes itself when that worker reports completion. Progress events
' arrive on the worker thread and are marshalled to the form's thread before they touch the bar.
Namespace Threading
Public Class NotifyingBackgroudWorkerDialog

    Private _Work As NotifyingBackgroundWorker.IBackgroundRunable
    Private _Cancel As NotifyingBackgroundWorker.ICancelable
    Private _Progress As NotifyingBackgroundWorker.IProgressReportable

    ''' <summary>
    ''' True when NotifyingBackgroundWorker creates this window for work it is already running
    ''' itself; InitWorker then starts nothing, and closing is left to that worker.
    ''' </summary>
    Private _NoWorker As Boolean = False
    Private _Worker As NotifyingBackgroundWorker


    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub
    Public Sub New(ByVal NoWorker As Boolean)
        MyBase.New()
        InitializeComponent()
        Me._NoWorker = NoWorker
    End Sub

    Public Overloads Sub Show(ByVal Work As NotifyingBackgroundWorker.IBackgroundRunable, ByVal Message As String, Optional ByVal Argument As Object = Nothing)
        Try
            InitForm(Work)

            InitWorker(Argument)
            Me.Text = Message
            Me.LabelMessage.Text = Message
            MyBase.Show()
        Catch ex As Exception
            ' Errors from setting up the form or starting the worker are shown in an
            ' ExceptionDialog instead of reaching the caller.
            ErrorHandler(ex)
        End Try
    End Sub

    Public Overloads Sub ShowDialog(ByVal Work As NotifyingBackgroundWorker.IBackgroundRunable, ByVal Message As String, Optional ByVal Argument As Object = Nothing)
        Try
            InitForm(Work)

            InitWorker(Argument)
            Me.Text = Message
            Me.LabelMessage.Text = Message
            ' The worker is already running at this point, so ShowDialog blocks the caller only
            ' while the work runs and returns when the form closes, normally through
            ' Worker_WorkCompleted.
            MyBase.ShowDialog()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub
    Public Overloads Sub Show(ByVal Work As NotifyingBackgroundWorker.IBackgroundRunable, Optional ByVal Argument As Object = Nothing)
        Try
            InitForm(Work)

            InitWorker(Argument)
            MyBase.Show()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Public Overloads Sub ShowDialog(ByVal Work As NotifyingBackgroundWorker.IBackgroundRunable, Optional ByVal Argument As Object = Nothing)
        Try
            InitForm(Work)
            InitWorker(Argument)
            MyBase.ShowDialog()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ErrorHandler(ByVal ex As Exception)
        Dim Ed As New Forms.ExceptionDialog
        Ed.ShowDialog(ex)
    End Sub

    Private Sub ErrorHandler(ByVal ex As Exception, ByVal Message As String)
        Dim Ed As New Forms.ExceptionDialog
        Ed.ShowDialog(ex, Message)
    End Sub

    Private Sub InitForm(ByVal Work As NotifyingBackgroundWorker.IBackgroundRunable)
        Me._Work = Work
        Me._Cancel = TryCast(Work, NotifyingBackgroundWorker.ICancelable)
        Me._Progress = TryCast(Work, NotifyingBackgroundWorker.IProgressReportable)

        If Me._Cancel IsNot Nothing Then
            Me.ButtonCancel.Visible = True
        Else
            Me.ButtonCancel.Visible = False
        End If
        If Me._Progress IsNot Nothing Then
            Me.ProgressBar.Visible = True
            ' Maximum is set before Value so that a current progress up to the total fits the
            ' bar's range.
            Me.ProgressBar.Maximum = Me._Progress.ProgressTotal
            Me.ProgressBar.Value = Me._Progress.Progress
            ' These subscriptions are removed in the FormClosed handler; without that, a task
            ' reused later would keep calling into this closed form.
            AddHandler Me._Progress.ProgressChanged, AddressOf OnWorkProgressChanged
            AddHandler Me._Progress.ProgressTotalChanged, AddressOf OnWorkProgressTotalChanged
        Else
            Me.ProgressBar.Visible = False

        End If
    End Sub

    Private Sub InitWorker(ByVal Argument As Object)
        If Me._NoWorker = False Then
            Me._Worker = New NotifyingBackgroundWorker
            ' ShowDialog = False keeps the worker from opening its own delayed window on top of
            ' this one.
            Me._Worker.ShowDialog = False
            AddHandler Me._Worker.WorkCompleted, AddressOf Worker_WorkCompleted
            ' RunWorkerAsync() without an argument leaves e.Argument as Nothing, so both branches
            ' give DoWork the same argument when none is passed.
            If Argument Is Nothing Then
                Me._Worker.DoWork(Me._Work)
            Else
                Me._Worker.DoWork(Me._Work, Argument)
            End If
        End If
    End Sub

    Private Sub SetProgress()
        If Me._Progress Is Nothing Then Exit Sub
        ' Progress events fire on the thread that set the value, usually the worker's, so the call
        ' is sent to the form's thread through Invoke, which waits for it to finish.
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf SetProgress))
        Else
            ' Setting Value above Maximum throws, so a progress past the total widens the bar
            ' first: with Maximum 100 and Progress 120, Maximum becomes 120 and the bar shows
            ' full.
            If Me._Progress.Progress > Me.ProgressBar.Maximum Then
                Me.ProgressBar.Maximum = Me._Progress.Progress
            End If
            Me.ProgressBar.Value = Me._Progress.Progress
        End If
    End Sub

    Private Sub SetProgressTotal()
        If Me._Progress Is Nothing Then Exit Sub
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf SetProgressTotal))
        Else
            Me.ProgressBar.Maximum = Me._Progress.ProgressTotal
        End If
    End Sub


    Private Sub ButtonCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles ButtonCancel.Click
        If Me._Cancel IsNot Nothing Then
            ' BeginCancel only requests the stop and does not wait, keeping the UI thread free;
            ' the form closes later, when the worker reports completion.
            Me._Cancel.BeginCancel()
        End If
    End Sub

    Private Sub OnCloseForm()
        ' RunWorkerCompleted can be raised off the UI thread when the worker was started without a
        ' synchronization context, so closing goes through Invoke.
        If Me.InvokeRequired Then
            Me.Invoke(New MethodInvoker(AddressOf OnCloseForm))
        Else
            Me.Close()
        End If
    End Sub

    Private Sub OnWorkProgressChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        SetProgress()
    End Sub

    Private Sub OnWorkProgressTotalChanged(ByVal sender As Object, ByVal e As System.EventArgs)

        SetProgressTotal()
    End Sub

    Private Sub Worker_WorkCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs)
        OnCloseForm()
    End Sub

    Private Sub NotifyingBackgroudWorkerDialog_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Me._Progress IsNot Nothing Then
            RemoveHandler Me._Progress.ProgressChanged, AddressOf OnWorkProgressChanged
            RemoveHandler Me._Progress.ProgressTotalChanged, AddressOf OnWorkProgressTotalChanged
        End If
    End Sub

End Class
End Namespace
