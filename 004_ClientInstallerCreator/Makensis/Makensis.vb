' Stand-in for the Windows makensis.exe that the ClientInstallerCreator unpacks from its Nsis
' resource: NSIS is a host program, so this hands the arguments to the makensis that Debian's
' package nsis installs and returns its output and exit code. Windows-style switches (/V1) become
' "-V1", and backslashes in paths become slashes.
Module Makensis

    Function Main(ByVal args() As String) As Integer
        Dim forwarded = args.Select(Function(a) If(IsSwitch(a), "-" & a.Substring(1), a.Replace("\"c, "/"c)))
        Dim info As New Diagnostics.ProcessStartInfo("makensis", String.Join(" ", forwarded.Select(Function(a) """" & a & """")))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        Using process As Diagnostics.Process = Diagnostics.Process.Start(info)
            Dim errors = process.StandardError.ReadToEndAsync()
            Console.Write(process.StandardOutput.ReadToEnd())
            Console.Write(errors.Result)
            process.WaitForExit()
            Return process.ExitCode
        End Using
    End Function

    Private Function IsSwitch(ByVal argument As String) As Boolean
        Return Text.RegularExpressions.Regex.IsMatch(argument, "^/[A-Za-z]\w*$") AndAlso Not File.Exists(argument)
    End Function

End Module
