Namespace Threading
''' <summary>
''' NotifyingBackgroundWorker utilizza internamente la classe BackgroundWorker.
''' Lo scopo della classe è quella di aggiungere un sistema che sia il più semplice possibile di utilizzo, comprensivo di messaggio/notifica all'utente
''' durante l'elaborazione. Le classi devono semplicemente implementare l'interfaccia IBackgroundRunable.
''' --------------------------------------------------------------------------------------------------------------------------------------------------------
''' DELEGATE
''' MethodInvoker o DoWorkDelegate permettono di passare direttamente il metodo da eseguire nel background.
''' 
''' IMPLEMENTAZIONE INTERFACCE
''' IBackgroundRunable per l'elaborazione, ICancelable per l'annullamento e IProgressReportable per la barra di avanzamento.
''' --------------------------------------------------------------------------------------------------------------------------------------------------------
''' NotifyingBackgroundWorker come l'originale BackgroundWorker mette a disposizione il metodo DoWork(Work, Argument) che permette
''' di passare una variabile al worker che la lavorerà nel background
''' </summary>
''' <remarks></remarks>
Public Class NotifyingBackgroundWorker
    Implements ICancelable
    Implements IDisposable


#Region " General Interface BackgroundWorker"
    Public Event WorkCompleted As EventHandler(Of System.ComponentModel.RunWorkerCompletedEventArgs)


    ''' <summary>
    ''' Windows Forms timer: the dialog appears only if the work is still running 200 ms after
    ''' DoWork, so short tasks never flash a window. Tick needs the message loop of the thread that
    ''' called DoWork.
    ''' </summary>
    Private WithEvents _DelayWindow As New Timer With {.Interval = 200}
    Private _work As IBackgroundRunable
    Private WithEvents _worker As New System.ComponentModel.BackgroundWorker
    Private _form As NotifyingBackgroudWorkerDialog
    Private _error As Exception

    ''' <summary>
    ''' False shows no window at all; the dialog sets it so the task it runs does not get a second
    ''' window.
    ''' </summary>
    Public Property ShowDialog As Boolean = True


    Public ReadOnly Property isBusy As Boolean
        Get
            Return Me._worker.IsBusy
        End Get
    End Property

    Public Sub New()

    End Sub

    Public Overloads Sub DoWork(ByVal Work As IBackgroundRunable)
        Me._work = Work
        ' RunWorkerAsync throws InvalidOperationException while a previous run is still busy.
        Me._worker.RunWorkerAsync()
        If Me.ShowDialog = True Then
            Me._DelayWindow.Start()
        End If
    End Sub

    Public Overloads Sub DoWork(ByVal Work As IBackgroundRunable, ByVal Argument As Object)
        Me._work = Work
        Me._worker.RunWorkerAsync(Argument)
        If Me.ShowDialog = True Then
            Me._DelayWindow.Start()
        End If
    End Sub

    Public Overloads Sub DoWork(ByVal Work As MethodInvoker)
        ' Delegates are wrapped so every path goes through IBackgroundRunable; a MethodInvoker
        ' never sees e, so it gets no Argument and sets no Result.
        Me.DoWork(New HelpTask(Work))
    End Sub

    Public Overloads Sub DoWork(ByVal Work As DoWorkDelegate)
        Me.DoWork(New HelpTask2(Work))
    End Sub

    Public Overloads Sub DoWork(ByVal Work As DoWorkDelegate, ByVal Argument As Object)
        Me.DoWork(New HelpTask2(Work), Argument)
    End Sub

    Private Sub Onworker_DoWork(ByVal sender As Object, ByVal e As System.ComponentModel.DoWorkEventArgs) Handles _worker.DoWork
        ' Catching here leaves the BackgroundWorker's e.Error Nothing, so e.Result can be read at
        ' completion; the exception travels in _error instead, cleared for each run.
        _error = Nothing
        Try
            _work.DoWork(e)
        Catch ex As Exception
            _error = ex
        End Try
    End Sub

    Private Sub Onworker_RunWorkerCompleted(ByVal sender As Object, ByVal e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles _worker.RunWorkerCompleted
        ' Closing first means WorkCompleted handlers run with the window gone. Reading Result of
        ' the raised args throws when its Error is set; a cancelled run has no Result to read.
        CloseForm()
        RaiseEvent WorkCompleted(Me, New System.ComponentModel.RunWorkerCompletedEventArgs(If(e.Cancelled, Nothing, e.Result), Me._error, e.Cancelled))
    End Sub

    Private Sub CloseForm()
        ' Stopping the timer first means a task that ends within 200 ms never shows the window.
        Me._DelayWindow.Stop()
        If Me._form Is Nothing Then Return
        If Me._form.InvokeRequired Then
            Me._form.Invoke(New MethodInvoker(AddressOf CloseForm))
        Else
            If Me._form.Visible = True Then Me._form.Close()
        End If
    End Sub

    Private Sub ShowForm()
        ' NoWorker = True so the dialog only displays this task and does not run it a second time.
        If Me._form Is Nothing Then Me._form = New NotifyingBackgroudWorkerDialog(True)
        If Me._form.InvokeRequired Then
            Me._form.Invoke(New MethodInvoker(AddressOf ShowForm))
        Else
            Me._form.Show(Me._work)
        End If
    End Sub

    Private Sub ShowDialogForm()
        ' Each run gets a new dialog: under Mono a closed one still belongs to the thread of its old
        ' window, and progress reported before its new window exists cannot be invoked on it.
        Me._form?.Dispose()
        Me._form = New NotifyingBackgroudWorkerDialog(True)
        If Me._form.InvokeRequired Then
            Me._form.Invoke(New MethodInvoker(AddressOf ShowDialogForm))
        Else
            Me._form.ShowDialog(Me._work)
        End If
    End Sub
    Private Sub _DelayWindow_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _DelayWindow.Tick
        ' Stopped before the modal dialog opens, because a Windows Forms timer keeps ticking
        ' inside its message loop. ShowDialogForm blocks this handler until CloseForm closes the
        ' window.
        Me._DelayWindow.Stop()
        ShowDialogForm()
    End Sub

    Public Sub BeginCancel() Implements ICancelable.BeginCancel
        ' Does nothing when the task does not implement ICancelable.
        If TypeOf Me._work Is ICancelable Then
            DirectCast(Me._work, ICancelable).BeginCancel()
        End If
    End Sub

    Public Sub Cancel() Implements ICancelable.Cancel
        If TypeOf Me._work Is ICancelable Then
            DirectCast(Me._work, ICancelable).Cancel()
        End If
    End Sub

    Public Sub EndCancel() Implements ICancelable.EndCancel
        If TypeOf Me._work Is ICancelable Then
            DirectCast(Me._work, ICancelable).EndCancel()
        End If
    End Sub
#End Region
#Region " IDisposable Support "
    Private disposedValue As Boolean ' Per rilevare chiamate ridondanti

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                If Not Me._form Is Nothing Then
                    Me._form.Dispose()
                End If
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Questo codice è aggiunto da Visual Basic per definire in modo corretto il modello di rilevamento dei rilasci.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "Interface definition for DoWork"

    ''' <summary>
    ''' DoWork runs on a thread-pool thread: it must not touch controls, and it reports through
    ''' e.Result and e.Cancel.
    ''' </summary>
    Public Interface IBackgroundRunable
        Sub DoWork(ByVal e As System.ComponentModel.DoWorkEventArgs)
    End Interface

#End Region

#Region " Interface definition for Cancel "
    ''' <summary>
    ''' In NotifyingBackgroundWorkerTask, BeginCancel requests a stop without waiting, EndCancel
    ''' waits for it, and Cancel does both.
    ''' </summary>
    Public Interface ICancelable
        Sub BeginCancel()
        Sub EndCancel()
        Sub Cancel()
    End Interface
#End Region

#Region " Interface definition for Progress "
    ''' <summary>
    ''' Events may be raised on the worker thread; listeners must marshal to the UI themselves.
    ''' </summary>
    Public Interface IProgressReportable
        Event ProgressChanged As EventHandler
        Event ProgressTotalChanged As EventHandler

        Property Progress() As Integer
        Property ProgressTotal() As Integer

    End Interface
#End Region

#Region " Help Methods "
    Delegate Sub DoWorkDelegate(ByVal e As System.ComponentModel.DoWorkEventArgs)

    Private Class HelpTask
        Implements IBackgroundRunable
        Private _work As MethodInvoker

        Sub New(ByVal work As MethodInvoker)

            Me._work = work
        End Sub

        Public Sub DoWork(ByVal e As System.ComponentModel.DoWorkEventArgs) Implements IBackgroundRunable.DoWork
            Me._work.Invoke()
        End Sub
    End Class

    Private Class HelpTask2
        Implements IBackgroundRunable
        Private _work As DoWorkDelegate

        Sub New(ByVal work As DoWorkDelegate)

            Me._work = work
        End Sub

        Public Sub DoWork(ByVal e As System.ComponentModel.DoWorkEventArgs) Implements IBackgroundRunable.DoWork
            Me._work.Invoke(e)
        End Sub
    End Class
#End Region

End Class
End Namespace
