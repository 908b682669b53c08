' Turns one fixed-column log line into the inherited LogItem fields. CanParse is meant to be
' checked first, since Parse assumes every column it reads exists.
Imports SeldaRio.Logging

Public Class GPLogItem
    Inherits LogItem


    Public Overrides Sub Parse(line As String)

        Try

            ' Fields sit at fixed positions: date and time in 0–19, logger name in 21–41, level in
            ' 43–44, function in 46–76, and the message from 80 to the end.
            LoggerName = line.Substring(21, 21).Trim
            ' Each two-digit field is converted implicitly to Integer; a non-numeric field throws.
            ' The two-digit year counts from 2000.
            LogDate = New DateTime(2000 + CInt(line.Substring(0, 2).Trim), line.Substring(3, 2).Trim, line.Substring(6, 2).Trim, line.Substring(9, 2).Trim, line.Substring(12, 2).Trim, line.Substring(15, 2).Trim, line.Substring(18, 2).Trim, DateTimeKind.Local)
            LogLevel = ConvertLogLevel(line.Substring(43, 2))

            ProcessID = 0

            ThreadID = 0
            ThreadName = ""
            FunctionName = line.Substring(46, 31).Trim
            Message = line.Substring(80)
        Catch ex As Exception
            Throw
        End Try


    End Sub

    Public Overrides Function CanParse(line As String) As Boolean
        ' A line of at least 81 characters keeps Substring(80) and every column that Parse reads
        ' inside the line.
        Return line.Length >= 81 AndAlso IsNumeric(line.Substring(0, 2)) AndAlso IsNumeric((line.Substring(3, 2)))

    End Function
    Private Function ConvertLogLevel(GPlevel As Integer) As LogManager.LoggingLevel

        ' The first matching case wins, so 1, 3, 14 and 15 give Fatal before the range cases
        ' apply. For example, 16 gives Notice, 18 gives Debug, and 2 or 0 falls to Fatal.
        Select Case GPlevel
            Case 1
                Return LogManager.LoggingLevel.Fatal
            Case 3

                Return LogManager.LoggingLevel.Fatal
            Case 14
                Return LogManager.LoggingLevel.Fatal
            Case 15
                Return LogManager.LoggingLevel.Fatal
            Case Is > 17
                Return LogManager.LoggingLevel.Debug
            Case Is > 2
                Return LogManager.LoggingLevel.Notice
            Case Else
                Return LogManager.LoggingLevel.Fatal

        End Select

    End Function


End Class
