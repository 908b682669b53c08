Imports System.Security.Principal

Namespace Security
''' <summary>
''' User Account Control: tells whether this process runs with administrator rights and restarts
''' it elevated.
''' </summary>
Public Class UAC

    Public Shared Function IsElevatedProcess() As Boolean
        Dim principal As New WindowsPrincipal(WindowsIdentity.GetCurrent())
        Return principal.IsInRole(WindowsBuiltInRole.Administrator)
    End Function

    ''' <summary>
    ''' Starts this program again with the same arguments through the "runas" verb, which asks
    ''' for elevation, and ends the current process once the new one has started.
    ''' </summary>
    Public Shared Sub ElevateCurrentProcess()
        If IsElevatedProcess() Then Exit Sub
        Dim args() As String = Environment.GetCommandLineArgs()
        Dim info As New ProcessStartInfo(Application.ExecutablePath)
        info.Arguments = String.Join(" ", args.Skip(1).Select(Function(a) """" & a & """"))
        info.UseShellExecute = True
        info.Verb = "runas"
        Process.Start(info)
        Application.Exit()
    End Sub

End Class
End Namespace
