Imports System.ComponentModel
Imports SeldaRio.Forms.MessageLogViewEvent

''' <summary>
''' The work of a tool, run on a BackgroundWorker: ExecuteTask does the work, reports its progress
''' through Progress of ProgressTotal steps and its messages through the Log methods. Messages are
''' raised as LogEvent on the thread that started the worker; an exception of ExecuteTask ends the
''' task and is logged as an error.
''' </summary>
Public MustInherit Class EngineeringToolTaskBase
    Inherits BackgroundWorker

    Public Event LogEvent As EventHandler(Of EngineeringToolLogEventArgs)

    Public Property OutputPath As String

    Private _BatchConfig As SeldaRio.BatchXpert.DataBase.BatchConfig
    ''' <summary>The BatchConfig database of the settings, made on first use.</summary>
    Protected ReadOnly Property BatchConfig As SeldaRio.BatchXpert.DataBase.BatchConfig
        Get
            If _BatchConfig Is Nothing Then _BatchConfig = New SeldaRio.BatchXpert.DataBase.BatchConfig(ApplicationSettings.Instance.BasicSettings.BatchConfigConnectionString)
            Return _BatchConfig
        End Get
    End Property
    Public Property ProgressTotal As Integer = 100

    Private _Progress As Integer
    Public Property Progress As Integer
        Get
            Return _Progress
        End Get
        Set(value As Integer)
            _Progress = value
            ReportProgress(If(ProgressTotal > 0, CInt(Math.Min(100, value * 100L \ ProgressTotal)), 0))
        End Set
    End Property

    Public Sub New()
        WorkerReportsProgress = True
        WorkerSupportsCancellation = True
    End Sub

    Public MustOverride Sub ExecuteTask()

    Protected Overrides Sub OnDoWork(e As DoWorkEventArgs)
        MyBase.OnDoWork(e)
        Try
            ExecuteTask()
        Catch ex As Exception
            LogError(ex, "General")
        End Try
    End Sub

    Protected Overrides Sub OnProgressChanged(e As ProgressChangedEventArgs)
        If TypeOf e.UserState Is EngineeringToolLogEventArgs Then
            RaiseEvent LogEvent(Me, e.UserState)
        Else
            MyBase.OnProgressChanged(e)
        End If
    End Sub

    ''' <summary>True once the user cancelled; the step is logged then.</summary>
    Protected Function ShouldAbort(Optional ByVal toolStep As String = "General") As Boolean
        If CancellationPending Then LogWarning("Cancelled by the user", toolStep)
        Return CancellationPending
    End Function

    Private Sub Log(ByVal args As EngineeringToolLogEventArgs)
        ReportProgress(0, args)
    End Sub

    Protected Sub LogInfo(ByVal message As String, Optional ByVal toolStep As String = "General")
        Log(New EngineeringToolLogEventArgs(EnumEventType.Info, message, toolStep, Me.GetType.Name))
    End Sub

    Protected Sub LogWarning(ByVal message As String, Optional ByVal toolStep As String = "General")
        Log(New EngineeringToolLogEventArgs(EnumEventType.Warning, message, toolStep, Me.GetType.Name))
    End Sub

    Protected Sub LogDebug(ByVal message As String, Optional ByVal toolStep As String = "General")
        Log(New EngineeringToolLogEventArgs(EnumEventType.Debug, message, toolStep, Me.GetType.Name))
    End Sub

    Protected Sub LogError(ByVal message As String, Optional ByVal toolStep As String = "General")
        Log(New EngineeringToolLogEventArgs(EnumEventType.Error, message, toolStep, Me.GetType.Name))
    End Sub

    Protected Sub LogError(ByVal ex As Exception, Optional ByVal toolStep As String = "General")
        Log(New EngineeringToolLogEventArgs(ex, toolStep, Me.GetType.Name))
    End Sub
End Class
