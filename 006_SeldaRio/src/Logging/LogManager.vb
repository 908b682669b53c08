Imports System.Configuration
Imports System.IO

Namespace Logging
''' <summary>
''' Writes the lines of every Logger of this process into one log file per application and day,
''' "&lt;application&gt;;&lt;yyyy-MM-dd&gt;.log", in LogDirectory. Each line holds, separated by tabs:
''' logger, date, level, process id, "thread id:thread name", function and message.
''' The folder comes from the appSettings entry "LogDirectory" of the program's configuration
''' file, else C:\Daten\Logs\. Nothing is written before SetUpDefaultListeners is called.
''' </summary>
Public Module LogManager

    Public Enum LoggingLevel
        Fatal
        [Error]
        Warning
        Notice
        Info
        Debug
    End Enum

    Private ReadOnly _lock As New Object
    Private _logFileName As String

    Public ReadOnly Property LogDirectory As String
        Get
            Dim configured As String = ConfigurationManager.AppSettings("LogDirectory")
            Return If(String.IsNullOrEmpty(configured), "C:\Daten\Logs\", configured)
        End Get
    End Property

    ''' <summary>
    ''' Starts writing the log file of this application run.
    ''' </summary>
    Public Sub SetUpDefaultListeners()
        Dim application As String = Path.GetFileNameWithoutExtension(If(Reflection.Assembly.GetEntryAssembly()?.Location, "Application"))
        Dim folder As New DirectoryInfo(LogDirectory)
        folder.Create()
        _logFileName = Path.Combine(folder.FullName, application & ";" & Now.ToString("yyyy-MM-dd") & ".log")
    End Sub

    ''' <summary>
    ''' Logs an error that ends the application, such as an unhandled exception.
    ''' </summary>
    Public Sub Critical(ByVal message As Object)
        Write("Application", LoggingLevel.Fatal, Convert.ToString(message))
    End Sub

    Friend Sub Write(ByVal loggerName As String, ByVal level As LoggingLevel, ByVal message As String)
        If _logFileName Is Nothing Then Exit Sub
        Dim caller As Reflection.MethodBase = New StackTrace(3).GetFrame(0)?.GetMethod()
        Dim thread As System.Threading.Thread = System.Threading.Thread.CurrentThread
        Dim line As String = String.Join(ControlChars.Tab, loggerName, Now.ToString("yyyy-MM-dd HH:mm:ss.fff"), level.ToString(),
                                         Process.GetCurrentProcess().Id, thread.ManagedThreadId & ":" & thread.Name,
                                         If(caller Is Nothing, "", caller.DeclaringType?.Name & "." & caller.Name), message)
        SyncLock _lock
            Try
                File.AppendAllText(_logFileName, line & ControlChars.CrLf)
            Catch ex As IOException
                ' A log that cannot be written must not stop the program.
            End Try
        End SyncLock
    End Sub

End Module
End Namespace
