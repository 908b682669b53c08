' Base class for background tasks: a subclass puts its work in OnDoWork, reports through
' SetProgress and SetProgressTotal, and polls Canceling to stop early. DoWork runs on the worker
' thread and wraps OnDoWork with the bookkeeping for cancellation. BeginCancel, EndCancel and
' Cancel are called from other threads and coordinate with it through _CancelHandle, which serves
' as both lock and wait handle.
Namespace Threading
Public MustInherit Class NotifyingBackgroundWorkerTask
    Implements NotifyingBackgroundWorker.IBackgroundRunable
    Implements NotifyingBackgroundWorker.ICancelable
    Implements NotifyingBackgroundWorker.IProgressReportable

#Region "Progress Report Implementation"

    Public Event ProgressChanged As EventHandler Implements NotifyingBackgroundWorker.IProgressReportable.ProgressChanged
    Public Event ProgressTotalChanged As EventHandler Implements NotifyingBackgroundWorker.IProgressReportable.ProgressTotalChanged

    Private _progress As Integer = 0
    ''' <summary>
    ''' Defaults of 0 out of 100 let a dialog show an empty bar before the subclass sets its own
    ''' total.
    ''' </summary>
    Private _progressTotal As Integer = 100
    Public Property Progress() As Integer Implements NotifyingBackgroundWorker.IProgressReportable.Progress
        Get
            Return Me._progress
        End Get
        Set(ByVal value As Integer)
            ' The event fires on the setter's thread, which is the worker thread during OnDoWork,
            ' so listeners have to marshal to their own thread.
            Me._progress = value
            RaiseEvent ProgressChanged(Me, System.EventArgs.Empty)
        End Set
    End Property
    Public Property ProgressTotal() As Integer Implements NotifyingBackgroundWorker.IProgressReportable.ProgressTotal
        Get
            Return Me._progressTotal
        End Get
        Set(ByVal value As Integer)
            Me._progressTotal = value
            RaiseEvent ProgressTotalChanged(Me, System.EventArgs.Empty)
        End Set
    End Property

#End Region

#Region "Cancel Implementation"
    ''' <summary>
    ''' Signalled while no cancel is pending: BeginCancel resets it while the task runs and DoWork
    ''' sets it again when OnDoWork returns, so EndCancel waits for the task to stop. A task that
    ''' does not run keeps it set, so EndCancel returns at once.
    ''' </summary>
    Private _CancelHandle As New System.Threading.EventWaitHandle(True, System.Threading.EventResetMode.ManualReset)
    Private _Canceling As Boolean = False
    ''' <summary>
    ''' Lets BeginCancel reset the handle only during a run, so EndCancel on an idle task does not
    ''' block forever.
    ''' </summary>
    Private _Running As Boolean = False

    Public ReadOnly Property Canceling As Boolean
        Get
            Return Me._Canceling
        End Get
    End Property

#End Region

#Region "DoWork Implementation"
    Public Sub DoWork(ByVal e As System.ComponentModel.DoWorkEventArgs) Implements NotifyingBackgroundWorker.IBackgroundRunable.DoWork
        SyncLock Me._CancelHandle
            ' Starting a run clears any earlier request, so a BeginCancel made before the start
            ' does not stop this run.
            Me._Canceling = False
            Me._CancelHandle.Set()
            Me._Running = True
        End SyncLock
        Try
            OnDoWork(e)
        Finally
            ' Wakes any EndCancel waiting for the task to stop, also when the task failed.
            SyncLock Me._CancelHandle
                Me._Running = False
                Me._Canceling = False
                Me._CancelHandle.Set()
            End SyncLock
        End Try
    End Sub

    Public MustOverride Sub OnDoWork(ByVal e As System.ComponentModel.DoWorkEventArgs)
#End Region

#Region "UtilityProperty"
    ''' <summary>
    ''' Same effect as the Progress setter, including the event on the calling thread.
    ''' </summary>
    Protected Sub SetProgress(ByVal Value As Integer)
        Me._progress = Value
        RaiseEvent ProgressChanged(Me, System.EventArgs.Empty)
    End Sub
    Protected Sub SetProgressTotal(ByVal Value As Integer)
        Me._progressTotal = Value
        RaiseEvent ProgressTotalChanged(Me, System.EventArgs.Empty)
    End Sub

#End Region

#Region "Cancel Methods"
    Public Sub BeginCancel() Implements NotifyingBackgroundWorker.ICancelable.BeginCancel
        SyncLock Me._CancelHandle
            ' Called outside a run, this only sets the flag, and the next DoWork clears it on
            ' start.
            If Me._Running Then Me._CancelHandle.Reset()
            Me._Canceling = True
        End SyncLock
    End Sub

    ''' <summary>
    ''' Blocks until the run stops, so it must be called from a thread other than the one running
    ''' OnDoWork, which would otherwise wait on itself.
    ''' </summary>
    Public Sub Cancel() Implements NotifyingBackgroundWorker.ICancelable.Cancel
        BeginCancel()
        EndCancel()
    End Sub

    Public Sub EndCancel() Implements NotifyingBackgroundWorker.ICancelable.EndCancel
        Me._CancelHandle.WaitOne()
    End Sub

    ''' <summary>
    ''' Protected, so only subclasses can be created.
    ''' </summary>
    Protected Sub New()

    End Sub

#End Region

End Class
End Namespace
