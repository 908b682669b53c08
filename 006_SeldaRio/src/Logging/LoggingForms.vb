' Installs, once per process, global handlers that log an unhandled exception as critical, pass it
' to an UnhandledExceptionDialog and then end the process with exit code -1.
Imports SeldaRio.Forms

Namespace Logging

Public Class LoggingForms

    ''' <summary>
    ''' Set on the first call, so later calls return without adding the handlers again.
    ''' </summary>
    Private Shared InitialSetupDone As Boolean = False

    Public Shared Sub SetUpDefaultErrorDialogs()
        If InitialSetupDone Then
            Exit Sub
        End If

        InitialSetupDone = True

        AddHandler System.AppDomain.CurrentDomain.UnhandledException, New UnhandledExceptionEventHandler(AddressOf UnhandledExceptionOccured)
        ' ThreadException receives exceptions thrown on Windows Forms message loops; the AppDomain
        ' event covers the other threads.
        AddHandler Application.ThreadException, New System.Threading.ThreadExceptionEventHandler(AddressOf ThreadException)

    End Sub

    Private Shared Sub UnhandledExceptionOccured(ByVal sender As Object, ByVal e As UnhandledExceptionEventArgs)
        Logging.Critical(e.ExceptionObject)
        Dim entry As New UnhandledExceptionDialog
        entry.ShowDialog(e.ExceptionObject)
        Environment.Exit(-1)
    End Sub

    Private Shared Sub ThreadException(ByVal sender As Object, ByVal e As System.Threading.ThreadExceptionEventArgs)
        Logging.Critical(e.Exception)
        Dim entry As New UnhandledExceptionDialog
        entry.ShowDialog(e.Exception)
        Environment.Exit(-1)
    End Sub


End Class

End Namespace
