' Serves as the base user control for engineering tools, running their background tasks and
' passing on what those tasks report. BeginWork raises WorkStarted, disables the control and runs
' the task while a modal dialog is shown. The task's log messages pass through OnLogEvent, which
' writes them to the logger at a matching level and raises LogEvent for the host. When the task
' completes, the control is enabled again, WorkEnded is raised and both task handlers are
' detached. ToolName defaults to the runtime class name and also names the tool's subfolder in
' WorkingDirectory.
Imports System.ComponentModel
Imports SeldaRio.Logging
Imports SeldaRio.Forms
Public Class EngineeringControlBase
    Inherits UserControl



    ''' <summary>
    ''' Me.GetType gives the runtime type, so a derived tool logs under its own class name rather
    ''' than EngineeringControlBase.
    ''' </summary>
    Dim Log As Logger = New Logger(Me.GetType.Name)


    Private _ToolName As String = Me.GetType.Name
    Public Property ToolName As String
        Get
            Return _ToolName
        End Get
        Protected Set(value As String)
            ' The event fires on every set, even when the new value equals the old one.
            _ToolName = value
            RaiseEvent ToolNameChanged(Me, EventArgs.Empty)
        End Set
    End Property
    Public Event ToolNameChanged As EventHandler(Of EventArgs)

    Protected ReadOnly Property WorkingDirectory As String
        Get
            ' Built on each read from the current ToolName: for a tool named "Export" it is
            ' GetEngineeringPath() followed by "Export\", so renaming the tool changes the folder.
            Return SeldaRio.BatchXpert.Environment.BxInstallation.GetEngineeringPath() & ToolName & "\"
        End Get
    End Property

    Public Event LogEvent As EventHandler(Of EngineeringToolLogEventArgs)

    Public Event WorkStarted As EventHandler(Of EventArgs)
    Public Event WorkEnded As EventHandler(Of EventArgs)

    Public Event SettingsChanged As EventHandler(Of EventArgs)

    ''' <summary>
    ''' Raises SettingsChanged; the main window calls it after the settings were changed and saved.
    ''' </summary>
    Public Sub OnSettingsChanged()
        RaiseEvent SettingsChanged(Me, EventArgs.Empty)
    End Sub

    ''' <summary>
    ''' Handlers are attached before RunWorkerAsync so no early log message or completion is lost;
    ''' the worker starts once the dialog is shown, so a question it asks shows over the dialog;
    ''' ShowDialog blocks until the dialog closes.
    ''' </summary>
    Protected Sub BeginWork(ByVal Task As EngineeringToolTaskBase)
        RaiseEvent WorkStarted(Me, EventArgs.Empty)
        ' Only OnWorker_WorkCompleted enables the control again, so it stays disabled until the
        ' task raises RunWorkerCompleted.
        Me.Enabled = False
        Dim Dlg As New BackgroudWorkerDialog(Task)
        AddHandler Task.RunWorkerCompleted, AddressOf OnWorker_WorkCompleted
        AddHandler Task.LogEvent, AddressOf OnLogEvent
        AddHandler Dlg.Shown, Sub() Task.RunWorkerAsync()
        Dlg.ShowDialog()
    End Sub
    Protected Sub OnLogEvent(ByVal sender As Object, ByVal e As EngineeringToolLogEventArgs)
        ' Debug, Error and Warning map to their own log levels, and every other event type is
        ' logged as Info.
        Select Case e.LogMessage.EventType
            Case MessageLogViewEvent.EnumEventType.Debug
                Log.Debug(e.LogMessage.ToString)
            Case MessageLogViewEvent.EnumEventType.Error
                Log.Error(e.LogMessage.ToString)
            Case MessageLogViewEvent.EnumEventType.Warning
                Log.Warning(e.LogMessage.ToString)
            Case Else
                Log.Info(e.LogMessage.ToString)
        End Select
        ' The message is written to the log before it is forwarded, and the host sees this control
        ' as the sender rather than the task.
        RaiseEvent LogEvent(Me, e)
    End Sub
    Private Sub OnWorker_WorkCompleted(ByVal sender As Object, ByVal e As RunWorkerCompletedEventArgs)
        Me.Enabled = True
        RaiseEvent WorkEnded(Me, EventArgs.Empty)
        ' Detaching here means that when the same task is passed to BeginWork again, its
        ' completion and log messages are handled once instead of twice.
        RemoveHandler DirectCast(sender, EngineeringToolTaskBase).RunWorkerCompleted, AddressOf OnWorker_WorkCompleted
        RemoveHandler DirectCast(sender, EngineeringToolTaskBase).LogEvent, AddressOf OnLogEvent
    End Sub
    Protected Sub ErrorHandler(ByVal ex As Exception)
        ' Exceptions take the same path as task messages, so they are both logged and raised
        ' through LogEvent, tagged with "General" and this tool's name.
        OnLogEvent(Me, New EngineeringToolLogEventArgs(ex, "General", Me.ToolName))
    End Sub
End Class
