' Event data carrying a single log entry: a ready-made entry, message details that become an
' EngineeringToolLogMessage, or an exception that becomes an EngineeringToolLogError with the same
' step and type.
Imports SeldaRio.Forms.MessageLogViewEvent

Public Class EngineeringToolLogEventArgs
    Inherits System.EventArgs

#Region "Properties"
    Public Property LogMessage As SeldaRio.Forms.MessageLogViewEvent
#End Region

#Region "Constructors"
    Public Sub New(logMessage As SeldaRio.Forms.MessageLogViewEvent)
        Me.LogMessage = logMessage
    End Sub
    Public Sub New(eventType As EnumEventType, message As String, toolStep As String, toolType As String)
        Me.LogMessage = New EngineeringToolLogMessage(eventType, message, toolStep, toolType)
    End Sub
    Public Sub New([error] As Exception, toolStep As String, toolType As String)
        Me.LogMessage = New EngineeringToolLogError([error], toolStep, toolType)
    End Sub
#End Region

End Class
