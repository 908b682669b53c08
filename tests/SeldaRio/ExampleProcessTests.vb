Imports SeldaRio.Diagnostics

Namespace Library
    ''' <summary>
    ''' Jobs that need the example as its own program (an entry assembly for the exception report,
    ''' a process that an unhandled error may end), driven with xdotool on the test display.
    ''' </summary>
    Public Class ExampleProcessTests
        Implements IDisposable

        Private ReadOnly Folder As String = Programs.CopyProgram("006_SeldaRio/example")
        Private Example As Process
        ''' <summary>
        ''' The example's main window: windows of the same title that the test host's own tests left
        ''' open are not it.
        ''' </summary>
        Private ReadOnly MainWindow As String

        Public Sub New()
            Dim info As New ProcessStartInfo("mono", """" & Path.Combine(Folder, "Example.exe") & """") With {.UseShellExecute = False, .WorkingDirectory = Folder}
            info.EnvironmentVariables("MONO_IOMAP") = "all"
            MainWindow = NewWindow("SeldaRio example", Sub() Example = Process.Start(info))
        End Sub

        Private Shared Function XDoTool(ByVal arguments As String) As String
            Dim info As New ProcessStartInfo("xdotool", arguments) With {.UseShellExecute = False, .RedirectStandardOutput = True}
            Using tool = Process.Start(info)
                Dim output = tool.StandardOutput.ReadToEndAsync()
                If Not tool.WaitForExit(20000) Then tool.Kill()
                Return output.Result
            End Using
        End Function

        Private Shared Function Windows(ByVal search As String) As String()
            Return XDoTool("search " & search).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
        End Function

        ''' <summary>
        ''' Does what opens a window of the title and returns the id of the one that shows up, one that
        ''' was not there before, or "" when none shows up.
        ''' </summary>
        Private Shared Function NewWindow(ByVal title As String, ByVal open As Action) As String
            Dim before As String() = Windows("--name """ & title & """")
            Dim window As String = Nothing
            open()
            Programs.WaitFor(Function()
                                 window = Windows("--onlyvisible --name """ & title & """").FirstOrDefault(Function(w) Not before.Contains(w))
                                 Return window IsNot Nothing
                             End Function, 20)
            Return If(window, "")
        End Function

        ''' <summary>
        ''' Moves the pointer to the main window's lower right corner, where no menu drops down (under
        ''' Mono a drop-down opened under the pointer starts at the item there), sends the keys to the
        ''' main window and returns the id of the window they open.
        ''' </summary>
        Private Function OpenWindow(ByVal keys As String, ByVal title As String) As String
            Return NewWindow(title, Sub() XDoTool(String.Format("mousemove --window {0} 780 480 windowfocus --sync {0} key {1}", MainWindow, keys)))
        End Function

        Private Shared Function Geometry(ByVal window As String) As Dictionary(Of String, Integer)
            Return XDoTool("getwindowgeometry --shell " & window).Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).
                Select(Function(l) l.Split("="c)).Where(Function(p) p.Length = 2).ToDictionary(Function(p) p(0), Function(p) CInt(p(1)))
        End Function

        ''' <summary>
        ''' Opens Dialogs > Extended exception dialog and clicks one of its two buttons, given by
        ''' its centre in the designer's coordinates (the window is scaled to the display's font).
        ''' </summary>
        Private Sub ClickExtendedDialogButton(ByVal x As Integer, ByVal y As Integer)
            Dim geometry = ExampleProcessTests.Geometry(OpenWindow("alt+d Down Return", "^Example: InvalidOperationException$"))
            Dim scale As Double = geometry("WIDTH") / 377
            XDoTool(String.Format("mousemove {0} {1} click 1", geometry("X") + CInt(x * scale), geometry("Y") + CInt(y * scale)))
        End Sub

        <Fact>
        Public Sub ExtendedDialogSavesAReportThatLoadsBack()
            Dim reports As String = Path.Combine(Folder, "ExceptionReports")
            If Directory.Exists(reports) Then Directory.Delete(reports, True)
            ClickExtendedDialogButton(239, 85)
            Assert.True(Programs.WaitFor(Function() Directory.Exists(reports) AndAlso Directory.GetFiles(reports).Length = 1, 20))
            Threading.Thread.Sleep(500)
            Dim report As ExceptionReport = New ExceptionReportGenerator().LoadFromDisk(Directory.GetFiles(reports).Single())
            Assert.Equal("The made-up agitator M-3 stopped.", report.Exception.Message)
            Assert.Equal("Example", report.ApplicationInfo.Title)
            Assert.NotNull(report.ScreenShot)
        End Sub

        <Fact>
        Public Sub ExtendedDialogMailsTheReportToTheConfiguredServer()
            Dim mailbox As String = Programs.NewTempFolder()
            Dim smtp As New Process With {.StartInfo = New ProcessStartInfo("mono", String.Format("""{0}"" --port 2525 --folder ""{1}""", Path.Combine(Programs.Root, "stubs", "Smtp", "bin", "Debug", "net48", "Smtp.exe"), mailbox)) With {.UseShellExecute = False, .RedirectStandardOutput = True}}
            smtp.Start()
            Try
                smtp.StandardOutput.ReadLine()
                ClickExtendedDialogButton(206, 85)
                Assert.True(Programs.WaitFor(Function() Directory.GetFiles(mailbox).Length = 1, 20))
                Threading.Thread.Sleep(500)
                Dim mail As String = IO.File.ReadAllText(Directory.GetFiles(mailbox).Single())
                Assert.Contains("reports@mail.example", mail)
                Assert.Contains("Example: InvalidOperationException", mail)
            Finally
                smtp.Kill()
            End Try
        End Sub

        <Fact>
        Public Sub UnhandledErrorShowsTheDialogAndEndsTheProgram()
            XDoTool("windowfocus --sync " & OpenWindow("alt+d Down Down Return", "^Example: InvalidOperationException$") & " key Return")
            Assert.True(Example.WaitForExit(20000))
            Assert.Equal(255, Example.ExitCode)
        End Sub

        ''' <summary>
        ''' Clicks into the culture list, picks its first (Home) or last (End) culture and presses the
        ''' dialog's button below the list.
        ''' </summary>
        Private Shared Sub PickCulture(ByVal dialog As String, ByVal key As String)
            Dim g = Geometry(dialog)
            XDoTool(String.Format("mousemove {0} {1} click 1 key {2} mousemove {0} {3} click 1", g("X") + g("WIDTH") \ 2, g("Y") + g("HEIGHT") \ 2, key, g("Y") + g("HEIGHT") - 12))
        End Sub

        <Fact>
        Public Sub SwitchingTheCultureReappliesTheWindowsResources()
            Dim dialog As String = OpenWindow("alt+c Return", "Language")
            PickCulture(dialog, "End")
            Assert.True(Programs.WaitFor(Function() XDoTool("getwindowname " & MainWindow).Trim() = "SeldaRio-Beispiel", 10))
            PickCulture(dialog, "Home")
            Assert.True(Programs.WaitFor(Function() XDoTool("getwindowname " & MainWindow).Trim() = "SeldaRio example", 10))
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            If Not Example.HasExited Then Example.Kill()
        End Sub

    End Class
End Namespace
