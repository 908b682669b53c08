' The windows under test share one display and message loop, so tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the suite's programs as a user would: the built exe under Mono, with its arguments.
''' </summary>
Public Module Programs

    Public ReadOnly Root As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", ".."))

    ''' <summary>
    ''' The output folder of a project, given by its folder, such as "002_BxFilePurge/src".
    ''' </summary>
    Public Function OutputFolder(ByVal project As String) As String
        Return Path.Combine(Root, project, "bin", "Debug", "net48")
    End Function

    ''' <summary>
    ''' Copies a program's output folder, with its subfolders, into a new temporary folder, so a test can give it its
    ''' own configuration file.
    ''' </summary>
    Public Function CopyProgram(ByVal project As String) As String
        Dim target As String = NewTempFolder()
        Dim source As String = OutputFolder(project)
        For Each file In Directory.GetFiles(source, "*", SearchOption.AllDirectories)
            Dim copy As String = Path.Combine(target, file.Substring(source.Length + 1))
            Directory.CreateDirectory(Path.GetDirectoryName(copy))
            IO.File.Copy(file, copy)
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

    ''' <summary>
    ''' Lets the message loop run until done is true or the seconds have passed; returns done.
    ''' </summary>
    Public Function WaitFor(ByVal done As Func(Of Boolean), Optional ByVal seconds As Double = 5) As Boolean
        Dim until As Date = Now.AddSeconds(seconds)
        While Not done() AndAlso Now < until
            Application.DoEvents()
            Threading.Thread.Sleep(20)
        End While
        Return done()
    End Function

    ''' <summary>
    ''' Closes the first open form of type T as soon as it shows, so a modal dialog that a button
    ''' opens gives control back to the test; the form is handed to inspect first, which may also
    ''' answer it.
    ''' </summary>
    Public Sub CloseWhenShown(Of T As Form)(Optional ByVal inspect As Action(Of T) = Nothing)
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   Dim dialog = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                   If dialog Is Nothing OrElse Not dialog.Visible Then Exit Sub
                                   timer.Stop()
                                   inspect?.Invoke(dialog)
                                   ' A dialog that inspect answered (OK, Cancel) closes by itself.
                                   If dialog.DialogResult = DialogResult.None Then dialog.Close()
                               End Sub
        timer.Start()
    End Sub

    ''' <summary>
    ''' From now on closes every message box as soon as it shows (with the answer to its text, if
    ''' answer is given) and adds its text to the list.
    ''' Returns the timer that does it, to be stopped by the test.
    ''' </summary>
    Public Function CloseMessageBoxes(ByVal texts As List(Of String), Optional ByVal answer As Func(Of String, DialogResult) = Nothing) As Timer
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick, Sub()
                                   For Each box In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm" AndAlso f.Visible).ToList()
                                       Dim text As String = CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box))
                                       SyncLock texts
                                           texts.Add(text)
                                       End SyncLock
                                       If answer Is Nothing Then box.Close() Else box.DialogResult = answer(text)
                                   Next
                               End Sub
        timer.Start()
        Return timer
    End Function

End Module
