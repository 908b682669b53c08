' Holds one log entry parsed from a tab-separated line whose first six fields are logger, date,
' level, process id, "threadId:threadName" and function, with everything after them kept as the
' message.
Imports SeldaRio.Logging

Public Class LogItem
    Public Property LoggerName As String
    Public Property LogDate As String
    Public Property LogLevel As LogManager.LoggingLevel
    Public Property ProcessID As Integer
    Public Property ThreadID As Integer
    Public Property ThreadName As String
    Public Property FunctionName As String
    Public Property Message As String

    Public Overridable Sub Parse(line As String)
        Try
            Dim data As String() = line.Split(ControlChars.Tab)
            LoggerName = data(0)
            LogDate = data(1)
            ' Throws unless the third field names or numbers a LoggingLevel value.
            LogLevel = [Enum].Parse(GetType(LogManager.LoggingLevel), data(2))
            ProcessID = CInt(data(3))
            ThreadID = CInt(data(4).Split(":")(0))
            ThreadName = data(4).Split(":")(1)
            FunctionName = data(5)
            ' The message starts after the six fields and their six tabs, so tabs inside the
            ' message survive; e.g. field lengths 3+19+4+4+6+5 = 41 give offset 47.
            Message = line.Substring(data(0).Length + data(1).Length + data(2).Length + data(3).Length + data(4).Length + data(5).Length + 6)
        Catch ex As Exception
            Throw
        End Try
    End Sub

    Public Function TryParse(line As String) As Boolean
        Try
            Parse(line)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    Public Overridable Function CanParse(line As String) As Boolean
        ' Only counts tab-separated pieces (six fields plus a message); it does not check that
        ' Parse will succeed.
        If line.Split(ControlChars.Tab).Length < 7 Then
            Return False
        Else
            Return True
        End If
    End Function
End Class
