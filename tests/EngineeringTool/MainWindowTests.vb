Imports BatchXpert_Project_Engineering_Tool
Imports SeldaRio.BatchXpert.Configuration

Namespace EngineeringTool
    Public Class MainWindowTests
        Implements IDisposable

        Private ReadOnly Databases As New BatchXpertDatabases()
        Private ReadOnly Folder As String = Databases.Folder
        Private ReadOnly Window As MainWindow

        Public Sub New()
            Window = New MainWindow()
            Window.Show()
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Window.Dispose()
            Databases.Dispose()
        End Sub

        ''' <summary>A tool whose task logs a line and then fails.</summary>
        Private Class FailingTool
            Inherits EngineeringControlBase
            Public Sub Run()
                BeginWork(New FailingTask)
            End Sub
        End Class

        Private Class FailingTask
            Inherits EngineeringToolTaskBase
            Public Overrides Sub ExecuteTask()
                LogInfo("first step done", "Step 1")
                Throw New InvalidOperationException("second step failed")
            End Sub
        End Class

        <Fact>
        Public Sub OpensOnHomeAndShowsEachToolOfItsGroup()
            Assert.IsType(Of Home)(Window.ToolPanel.Controls(0))
            Assert.Equal({"Home", "Project", "Taglist", "Database", "PLC", "HMI", "Additional tools", "Settings"}, Window.ToolTree.Nodes.Cast(Of TreeNode).Select(Function(n) n.Text))
            For Each node As TreeNode In Window.ToolTree.Nodes.Cast(Of TreeNode).SelectMany(Function(g) g.Nodes.Cast(Of TreeNode))
                Window.ToolTree.SelectedNode = node
                Assert.Same(node.Tag, Window.ToolPanel.Controls(0))
            Next
            Assert.Same(ApplicationSettings.Instance, Window.SettingsTool.PropertyGridSettings.SelectedObject)
        End Sub

        <Fact>
        Public Sub ToolWorkIsLoggedWithItsError()
            Dim tool As New FailingTool
            Window.AddTool("Test", tool)
            Dim locked As Boolean
            AddHandler tool.WorkStarted, Sub(s, e) locked = Not Window.ToolTree.Enabled
            tool.Run()
            Assert.True(Programs.WaitFor(Function() Window.MessageLog.Items.Count = 2))
            Assert.True(locked)
            Assert.True(Window.ToolTree.Enabled)
            Assert.Equal("FailingTask: Step 1: first step done", Window.MessageLog.Items(0).ToString)
            Assert.Equal("FailingTask: General: second step failed", Window.MessageLog.Items(1).ToString)
            Assert.Equal(SeldaRio.Forms.MessageLogViewEvent.EnumEventType.Error.ToString, Window.MessageLog.Items(1).EventType.ToString)
        End Sub

        <Fact>
        Public Sub ChangedSettingsAreSavedAndReachTheTools()
            Dim changed As Integer
            For Each tool In Window.Tools
                AddHandler tool.SettingsChanged, Sub(s, e) changed += 1
            Next
            ApplicationSettings.Instance.TagListImportSettings.MaximumSymbolLength = 33
            Dim grid As PropertyGrid = Window.SettingsTool.PropertyGridSettings
            GetType(PropertyGrid).GetMethod("OnPropertyValueChanged", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(grid, {New PropertyValueChangedEventArgs(Nothing, Nothing)})
            Assert.Equal(Window.Tools.Count, changed)
            Dim reloaded As New ApplicationSettings With {.Filename = ApplicationSettings.Instance.Filename}
            reloaded.Load()
            Assert.Equal(33, reloaded.TagListImportSettings.MaximumSymbolLength)
        End Sub

        <Fact>
        Public Sub AdditionalToolsStartsTheCompilerOfTheSdk()
            Dim tool = Window.Tools.OfType(Of AdditionalTools).Single
            tool.ButtonSqlUpdateFileCompiler.PerformClick()
            ' The program that this test started: a child of this process.
            Dim self As String = CStr(Process.GetCurrentProcess.Id)
            Dim started As Func(Of Process) = Function() Process.GetProcesses.FirstOrDefault(Function(p) ParentId(p) = self AndAlso ReadProc(p, "cmdline").Contains("DB Update File Compiler"))
            Assert.True(Programs.WaitFor(Function() started() IsNot Nothing))
            started().Kill()
        End Sub

        Private Shared Function ReadProc(ByVal p As Process, ByVal file As String) As String
            Try
                Return IO.File.ReadAllText("/proc/" & p.Id & "/" & file)
            Catch ex As IOException
                Return ""
            End Try
        End Function

        ''' <summary>The parent's id, which stands second after the ")" that ends the program's name.</summary>
        Private Shared Function ParentId(ByVal p As Process) As String
            Dim stat As String = ReadProc(p, "stat")
            Return If(stat.Contains(")"), stat.Substring(stat.LastIndexOf(")"c) + 2).Split(" "c)(1), "")
        End Function

        <Fact>
        Public Sub CorruptSettingsAreRepairedOnStartWithALogLine()
            Dim program As String = Programs.CopyProgram("007_BatchXpertProjectEngineeringTool/src")
            Dim config As String = Path.Combine(program, "BatchXpertProjectEngineeringTool.exe.config")
            IO.File.WriteAllText(config, IO.File.ReadAllText(config).Replace("<configuration>", "<configuration><appSettings><add key=""LogDirectory"" value=""" & Folder & "/""/><add key=""GeneralBatchXpertSettings"" value=""" & Folder & "/General.xml""/></appSettings>"))
            Dim settingsFile As String = Path.Combine(Folder, ".config", "BatchXpertProjectEngineeringTool", "ApplicationSettings.xml")
            Directory.CreateDirectory(Path.GetDirectoryName(settingsFile))
            IO.File.WriteAllText(settingsFile, "<ApplicationSettings><BasicSettings>")
            Dim info As New ProcessStartInfo("mono", """" & Path.Combine(program, "BatchXpertProjectEngineeringTool.exe") & """") With {.UseShellExecute = False}
            info.EnvironmentVariables("HOME") = Folder
            info.EnvironmentVariables("XDG_CONFIG_HOME") = Path.Combine(Folder, ".config")
            Using p As Process = Process.Start(info)
                Dim log As Func(Of String) = Function() String.Join("", Directory.GetFiles(Folder, "*.log").Select(Function(f) IO.File.ReadAllText(f)))
                Dim repaired As Boolean = Programs.WaitFor(Function() log().Contains("Engineering Tools Settings successfully repaired"), 20)
                p.Kill()
                Assert.True(repaired, log())
                Assert.Contains("Engineering Tools Settings need to be repaired", log())
                Assert.Contains("<MaximumSymbolLength>20</MaximumSymbolLength>", IO.File.ReadAllText(settingsFile))
            End Using
        End Sub
    End Class
End Namespace
