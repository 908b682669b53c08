Namespace Logging
''' <summary>
''' A named source of log lines; LogManager writes them to the application's log file. Each
''' method takes a text, an exception, or a format with its arguments.
''' </summary>
Public Class Logger

    Private ReadOnly _name As String

    Public Sub New(ByVal name As String)
        _name = name
    End Sub

    Public Sub Debug(ByVal message As Object, ByVal ParamArray args() As Object)
        Write(LogManager.LoggingLevel.Debug, message, args)
    End Sub

    Public Sub Info(ByVal message As Object, ByVal ParamArray args() As Object)
        Write(LogManager.LoggingLevel.Info, message, args)
    End Sub

    Public Sub Warning(ByVal message As Object, ByVal ParamArray args() As Object)
        Write(LogManager.LoggingLevel.Warning, message, args)
    End Sub

    Public Sub [Error](ByVal message As Object, ByVal ParamArray args() As Object)
        Write(LogManager.LoggingLevel.Error, message, args)
    End Sub

    Private Sub Write(ByVal level As LogManager.LoggingLevel, ByVal message As Object, ByVal args() As Object)
        Dim text As String = Convert.ToString(message)
        If args IsNot Nothing AndAlso args.Length > 0 Then text = String.Format(text, args)
        LogManager.Write(_name, level, text)
    End Sub

End Class
End Namespace
