Imports BatchXpert_Project_Engineering_Tool
Imports SeldaRio.BatchXpert.Configuration

Namespace EngineeringTool
    Public Class ProjectTests
        Inherits EngineeringToolTestBase

        Private ReadOnly Projects As String = Path.Combine(Databases.Folder, "Projects")
        Private ReadOnly Tool As New Project.ProjectHandling

        ''' <summary>
        ''' The SDK stand-in in a folder of its own, with its administration tool pointed at the
        ''' installation's settings; a configured project with its HMI project.
        ''' </summary>
        Public Sub New()
            Dim sdk As String = Programs.CopyProgram("stubs/Sdk")
            Dim settings = GeneralBatchXpertSettings.Instance
            settings.SDKPath = sdk & "/"
            settings.SystemLanguage0 = "de-CH"
            settings.StartupLanguage = "de-CH"
            Dim current As New BatchXpertProjectFile With {.SystemLanguage0 = "de-CH"}
            Directory.CreateDirectory(Path.Combine(Databases.Folder, "Current", "Visu"))
            IO.File.WriteAllText(Path.Combine(Databases.Folder, "Current", "Visu", "Current.gpp"), "<GraphPicProject />")
            current.Save(Path.Combine(Databases.Folder, "Current", "Current.bxproj"))
            settings.ProjectFileName = current.FileName
            settings.Filename = Path.Combine(Databases.Folder, "General.xml")
            settings.Save()
            IO.File.WriteAllText(Path.Combine(sdk, "BatchXpert Project Administration Tool.exe.config"),
                "<configuration><appSettings><add key=""GeneralBatchXpertSettings"" value=""" & settings.Filename & """/></appSettings></configuration>")
            Directory.CreateDirectory(Projects)
            Show(Tool)
        End Sub

        ''' <summary>Opens the new-project window with the button, lets choose does the choosing, creates the project and closes the window.</summary>
        Private Sub Create(ByVal button As Button, ByVal name As String, ByVal choose As Action(Of NewProjectFile))
            Programs.CloseWhenShown(Of NewProjectFile)(Sub(form)
                                                            form.FileNameSelectionTextBox.DirectoryName = New DirectoryInfo(Projects)
                                                            form.TextBoxProjectName.Text = name
                                                            choose?.Invoke(form)
                                                            form.ButtonCreate.PerformClick()
                                                        End Sub)
            button.PerformClick()
        End Sub

        Private Function ProjectFiles(ByVal name As String) As String()
            Dim folder As String = Path.Combine(Projects, name)
            Return Directory.GetFiles(folder, "*", SearchOption.AllDirectories).Select(Function(f) f.Substring(folder.Length + 1)).OrderBy(Function(f) f, StringComparer.Ordinal).ToArray
        End Function

        Private Shared Function IsDatabase(ByVal file As String) As Boolean
            Dim header(15) As Byte
            Using stream = IO.File.OpenRead(file)
                stream.Read(header, 0, 16)
            End Using
            Return Text.Encoding.ASCII.GetString(header) = "SQLite format 3" & ChrW(0)
        End Function

        <Fact>
        Public Sub AnEmptyProjectIsMadeFromTheTemplatesOfTheSdk()
            Create(Tool.ButtonNewProject, "Line1", Sub(form)
                                                       form.RadioButtonVisuNew.Checked = True
                                                       form.RadioButtonDBNew.Checked = True
                                                   End Sub)
            Assert.Contains("Project Created Successfully", Messages)
            Assert.Equal({"Data/BDE.ldf", "Data/BDE.mdf", "Data/BatchConfig.ldf", "Data/BatchConfig.mdf", "Data/Data.txt", "Line1.bxproj", "Visu/Project.gpp"}, ProjectFiles("Line1"))
            Assert.True(IsDatabase(Path.Combine(Projects, "Line1", "Data", "BatchConfig.mdf")))

            Create(Tool.ButtonNewProject, "Line1", Sub(form) form.RadioButtonVisuNone.Checked = True)
            Assert.Contains(Messages, Function(m) m.StartsWith("There already exists an directory with the same name as this Project"))
            Assert.Equal(7, ProjectFiles("Line1").Length)
        End Sub

        <Fact>
        Public Sub AProjectOfTheLocalInstallationHoldsItsDatabasesHmiAndLanguages()
            Create(Tool.Button1, "Copy", Nothing)
            Assert.Contains("Project Created Successfully", Messages)
            Assert.Equal({"Copy.bxproj", "Data/BDE.ldf", "Data/BDE.mdf", "Data/BatchConfig.ldf", "Data/BatchConfig.mdf", "Data/Data.txt", "Visu/Current.gpp"}, ProjectFiles("Copy"))
            Dim project = BatchXpertProjectFile.Load(Path.Combine(Projects, "Copy", "Copy.bxproj"))
            Assert.Equal({"de-CH", "de-CH", "en-US"}, {project.StartupLanguage, project.SystemLanguage0, project.SystemLanguage1})
            Dim server As New SqlServerStandIn()
            Try
                IO.File.Copy(Path.Combine(Projects, "Copy", "Data", "BatchConfig.mdf"), Path.Combine(server.DataFolder, "Copy.db"))
                Assert.Equal({"1|Brewhouse", "2|Cellar"}, server.Rows("Copy", "SELECT NO, NAME FROM BC_PLC ORDER BY NO"))
            Finally
                server.Dispose()
            End Try
        End Sub

        <Fact>
        Public Sub AProjectFromABackupAndAFailingOneThatIsRemoved()
            Dim backup As String = Path.Combine(Databases.Folder, "Plant.bxbak")
            Dim admin As String = Path.Combine(GeneralBatchXpertSettings.Instance.SDKPath, "BatchXpert Project Administration Tool.exe")
            Assert.Equal(0, Programs.Run(admin, "-backup", backup, "-content", "all").ExitCode)
            Programs.CloseWhenShown(Of NewProjectFile)(Sub(form)
                                                            form.FillFormFromBxBackupFile(New FileInfo(backup))
                                                            form.FileNameSelectionTextBox.DirectoryName = New DirectoryInfo(Projects)
                                                            form.TextBoxProjectName.Text = "Restored"
                                                            form.ButtonCreate.PerformClick()
                                                        End Sub)
            Tool.ButtonNewProject.PerformClick()
            Assert.Equal({"Data/BDE.ldf", "Data/BDE.mdf", "Data/BatchConfig.ldf", "Data/BatchConfig.mdf", "Data/Data.txt", "Restored.bxproj", "Visu/Current.gpp"}, ProjectFiles("Restored"))

            Dim shown As String = Nothing
            Programs.CloseWhenShown(Of SeldaRio.Forms.ExceptionDialog)(Sub(d) shown = d.Exception.Message)
            Create(Tool.ButtonNewProject, "Broken", Sub(form)
                                                        form.RadioButtonVisuNone.Checked = True
                                                        form.RadioButtonDBExisting.Checked = True
                                                        form.FileNameSelectionTextBoxDBFilename.FileName = New FileInfo(backup.Replace(".bxbak", ".bak"))
                                                    End Sub)
            Assert.NotNull(shown)
            Assert.False(Directory.Exists(Path.Combine(Projects, "Broken")))
        End Sub
    End Class
End Namespace
