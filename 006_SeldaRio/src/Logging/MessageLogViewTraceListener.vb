' Turns each trace message into a MessageLogViewEvent and hands it to the MessageLogView given to
' the constructor. Write and WriteLine are treated alike, so each call must carry one complete
' tab-separated record. Anything that cannot be split and converted is shown whole as an Info
' entry.
Imports System.Diagnostics
Imports SeldaRio.Forms

Namespace Logging
Public Class MessageLogViewTraceListener
    Inherits TraceListener

    Private _MessageView As MessageLogView

    Public Sub New(ByVal messageLogView As MessageLogView)
        _MessageView = messageLogView
    End Sub

    Public Overrides Sub Write(ByVal message As String)
        Parse(message)
    End Sub

    Public Overrides Sub WriteLine(ByVal message As String)
        Parse(message)
    End Sub

    Private Sub Parse(ByVal message As String)
        Dim evt As MessageLogViewEvent = Nothing
        Try
            ' Expected layout: text, timestamp, level, an unused field, source. Fewer than five
            ' parts, or a timestamp that does not convert, throws into the fallback below.
            Dim splittedStr() As String = message.Split(vbTab)

            Dim Text, Source As String
            Dim DateTime As Date
            Dim type As MessageLogViewEvent.EnumEventType
            Dim typeStr As String

            Text = splittedStr(0)
            ' The implicit String-to-Date conversion uses the current culture.
            DateTime = splittedStr(1)
            typeStr = splittedStr(2)
            Source = splittedStr(4)

            Select Case typeStr.ToLower
                Case "debug"
                    type = MessageLogViewEvent.EnumEventType.Debug
                Case "info"
                    type = MessageLogViewEvent.EnumEventType.Info
                Case "warning"
                    type = MessageLogViewEvent.EnumEventType.Warning
                Case "error"
                    type = MessageLogViewEvent.EnumEventType.Error
                ' Critical has no event type of its own and is shown as Error; unknown levels
                ' become Info.
                Case "critical"
                    type = MessageLogViewEvent.EnumEventType.Error
                Case Else
                    type = MessageLogViewEvent.EnumEventType.Info
            End Select

            evt = New MessageLogViewEvent(Text, type, DateTime)
            evt.SubItems.Add(Source)
        Catch ex As Exception
            evt = New MessageLogViewEvent(message, MessageLogViewEvent.EnumEventType.Info)
        End Try

        ' Both the parsed and the fallback event reach the view, so no message is dropped.
        _MessageView.LogMessage(evt)
    End Sub

End Class
End Namespace
