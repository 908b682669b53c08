''' <summary>
''' Runs the suite's programs as a user would: the built exe under Mono, with its arguments.
''' </summary>
Public Module Programs

    Public ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))

    ''' <summary>
    ''' The output folder of a part's program, such as "002_BxFilePurge".
    ''' </summary>
    Public Function OutputFolder(ByVal part As String) As String
        Return Path.Combine(Root, part, "src", "bin", "Debug", "net48")
    End Function

    ''' <summary>
    ''' Copies a program's output folder into a new temporary folder, so a test can give it its
    ''' own configuration file.
    ''' </summary>
    Public Function CopyProgram(ByVal part As String) As String
        Dim target As String = NewTempFolder()
        For Each file In Directory.GetFiles(OutputFolder(part))
            IO.File.Copy(file, Path.Combine(target, Path.GetFileName(file)))
        Next
        Return target
    End Function

    Public Function NewTempFolder() As String
        Dim folder As String = Path.Combine(Path.GetTempPath(), "suite-tests", Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Return folder
    End Function

    ''' <summary>
    ''' Runs exe with the arguments (as a shell would split them) and returns its exit code and
    ''' everything it printed.
    ''' </summary>
    Public Function Run(ByVal exe As String, ByVal ParamArray args() As String) As (ExitCode As Integer, Output As String)
        Dim info As New ProcessStartInfo("mono", """" & exe & """ " & String.Join(" ", args.Select(Function(a) """" & a.Replace("""", "\""") & """")))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        info.RedirectStandardError = True
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using p As Process = Process.Start(info)
            Dim errorText = p.StandardError.ReadToEndAsync()
            Dim output As String = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return (p.ExitCode, output & errorText.Result)
        End Using
    End Function

End Module
