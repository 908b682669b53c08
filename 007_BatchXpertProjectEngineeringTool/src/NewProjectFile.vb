' Builds a new project directory from the choices on this form, then saves the edited project file
' into it. The Create button opens a progress dialog, and that dialog's Shown event starts
' BackgroundWorker1, whose DoWork runs CreateProject. CreateProject runs in order: it extracts the
' template zip, fills the Visu folder (CreateVisu), fills the Data folder (CreateDatabase), and
' then writes _ProjectFile. Restores from backups go through the external
' ProjectAdministrationTool process into one temp folder, and CreateDBFilesfromBak turns each SQL
' .bak into an .mdf. FillFormFromBxBackupFile and FillFromCurrentInstallation preset the radio
' buttons and pickers before the user starts the run.
Imports SeldaRio
Imports SeldaRio.Forms
Imports SeldaRio.BatchXpert

Public Class NewProjectFile
    Dim _Log As New SeldaRio.Logging.Logger("New Project")

    ''' <summary>
    ''' This is the instance that ProjectFileEditor1 edits and that CreateProject saves. It starts
    ''' as a fresh object, so the editor never receives Nothing from the constructor.
    ''' </summary>
    Private _ProjectFile As New BatchXpert.Configuration.BatchXpertProjectFile

    Public Property ProjectFile As BatchXpert.Configuration.BatchXpertProjectFile
        Get
            Return _ProjectFile
        End Get
        Set(value As BatchXpert.Configuration.BatchXpertProjectFile)
            _ProjectFile = value
            ' The new instance is passed on to the editor, so the user's edits land in the object
            ' that is saved later.
            Me.ProjectFileEditor1.ProjectFile = ProjectFile
        End Set
    End Property

    Public Sub New()

        ' Dieser Aufruf ist für den Designer erforderlich.
        InitializeComponent()

        ' Fügen Sie Initialisierungen nach dem InitializeComponent()-Aufruf hinzu.
        FileNameSelectionTextBoxVisuFilename.DataBindings.Add("Visible", RadioButtonVisuExisting, "Checked")
        ' Each file picker is visible only while its matching radio button is checked. The binding
        ' keeps the two in step without any event handlers.
        FileNameSelectionTextBoxDBFilename.DataBindings.Add("Visible", RadioButtonDBExisting, "Checked")

        FileNameSelectionTextBoxVisuBackup.DataBindings.Add("Visible", RadioButtonVisuBackup, "Checked")
        FileNameSelectionTextBoxDBBackup.DataBindings.Add("Visible", RadioButtonDBBackup, "Checked")

        ProjectFileEditor1.ProjectFile = ProjectFile
    End Sub

    ''' <summary>
    ''' Picks the backup option for both database and HMI and points both pickers at the same file.
    ''' The database restore and the HMI restore each unpack the whole backup and take their own zip
    ''' from it.
    ''' </summary>
    Public Sub FillFormFromBxBackupFile(ByVal bakFile As IO.FileInfo)
        Me.RadioButtonDBBackup.Checked = True
        Me.RadioButtonVisuBackup.Checked = True
        Me.FileNameSelectionTextBoxDBBackup.FileName = bakFile
        Me.FileNameSelectionTextBoxVisuBackup.FileName = bakFile
        Me.ProjectFileEditor1.ProjectFile = Me.ProjectFile
    End Sub

    ''' <summary>
    ''' Copies the four language settings from the installation, selects the local database, and
    ''' chooses the HMI source from the configured project file name. A .gpp name is used directly,
    ''' and a .bxproj name is resolved through its loaded project. Any other extension leaves the
    ''' HMI choice unchanged.
    ''' </summary>
    Public Sub FillFromCurrentInstallation()
        Me.ProjectFile.StartupLanguage = BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.StartupLanguage
        Me.ProjectFile.SystemLanguage0 = BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.SystemLanguage0
        Me.ProjectFile.SystemLanguage1 = BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.SystemLanguage1
        Me.ProjectFile.SystemLanguage2 = BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.SystemLanguage2

        Me.RadioButtonDBLocal.Checked = True
        ' The name is lowercased first, so "Plant.GPP" also matches.
        If BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.ProjectFileName.ToLower.EndsWith(".gpp") Then
            Me.RadioButtonVisuExisting.Checked = True
            Me.FileNameSelectionTextBoxVisuFilename.FileName = New IO.FileInfo(BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.ProjectFileName)
        ElseIf BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.ProjectFileName.ToLower.EndsWith(".bxproj") Then
            ' The early exit skips the editor refresh at the end, but the language values have
            ' already been written to ProjectFile.
            If BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.ProjectFile Is Nothing Then Exit Sub
            Me.RadioButtonVisuExisting.Checked = True
            Me.FileNameSelectionTextBoxVisuFilename.FileName = BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.ProjectFile.GetVisuProjectFile()
        End If

        Me.ProjectFileEditor1.ProjectFile = Me.ProjectFile

    End Sub

    ''' <summary>
    ''' Runs on the worker thread, so every control read goes through Me.Invoke. The target is the
    ''' chosen directory plus the project name. For example, D:\Projects and "Line1" give
    ''' D:\Projects\Line1, with the project file at D:\Projects\Line1\Line1.bxproj.
    ''' </summary>
    Private Sub CreateProject()
        Dim dirname As IO.DirectoryInfo = Me.Invoke(Function() Me.FileNameSelectionTextBox.DirectoryName)
        Dim projName As String = Me.Invoke(Function() Me.TextBoxProjectName.Text)

        Dim newDir As New IO.DirectoryInfo(IO.Path.Combine(dirname.FullName, projName))

        BackgroundWorker1.ReportProgress(0, "creating project directory")
        ' An existing directory is refused rather than merged. This keeps the recursive delete in
        ' the Catch limited to a directory this run created.
        If newDir.Exists Then
            MsgBox("There already exists an directory with the same name as this Project. Please move or delete this existing directory, or choose another Project name")
        Else

            Try

                newDir.Create()
                CreateBaseFolderStructre(newDir)
                BackgroundWorker1.ReportProgress(10, "Creating VISU")
                CreateVisu(newDir)
                BackgroundWorker1.ReportProgress(50, "Creating Database")
                CreateDatabase(newDir)
                BackgroundWorker1.ReportProgress(90, "Writing Project file")

                ' Any .bxproj that came in with the template zip is removed, so the file saved
                ' next is the only one at the top level.
                For Each file As IO.FileInfo In newDir.GetFiles("*.bxproj", IO.SearchOption.TopDirectoryOnly)
                    file.Delete()
                Next
                _ProjectFile.Save(IO.Path.Combine(newDir.FullName, projName) & ".bxproj")

                MsgBox("Project Created Successfully")

            Catch ex As Exception
                ' On any failure the partly built directory is removed with all its content. The
                ' exception is then rethrown so DoWork can show it.
                newDir.Delete(True)
                Throw
            End Try
        End If
        ' 100 is reported both after success and after the existing-directory message.
        BackgroundWorker1.ReportProgress(100, "Done")

    End Sub

    ''' <summary>
    ''' Unpacks the SDK's project template zip straight into the new project directory, which lays
    ''' down the base folders used later, such as Data.
    ''' </summary>
    Private Sub CreateBaseFolderStructre(ByVal ProjDirectory As IO.DirectoryInfo)

        _Log.Info("Creating Folder structure")

        Dim templateFileName As New IO.FileInfo(BatchXpert.Environment.BxInstallation.GetBatchXpertSDKPath & "Project\Project Template.zip")

        Dim Zipper As New BatchXpert.Backup.Zip.ZipArchive
        _Log.Debug("Extracting default project file")
        Zipper.ExtractAll(templateFileName, ProjDirectory)

    End Sub

    ''' <summary>
    ''' The options are tested in the order None, New, Existing, Backup, and the first checked one
    ''' wins. Every branch except None writes into &lt;project&gt;\Visu.
    ''' </summary>
    Private Sub CreateVisu(ByVal ProjDirectory As IO.DirectoryInfo)
        If Me.Invoke(Function() Me.RadioButtonVisuNone.Checked) Then
            _Log.Info("No HMI project is selected")
            Exit Sub

        ElseIf Me.Invoke(Function() Me.RadioButtonVisuNew.Checked) Then
            _Log.Info("Creating new default HMI Project")
            Dim templateFileName As New IO.FileInfo(BatchXpert.Environment.BxInstallation.GetBatchXpertSDKPath & "Project\GraphPic.zip")

            Dim Zipper As New BatchXpert.Backup.Zip.ZipArchive
            _Log.Debug("Extracting default HMI file")
            Zipper.ExtractAll(templateFileName.FullName, IO.Path.Combine(ProjDirectory.FullName, "Visu"))

        ElseIf Me.Invoke(Function() Me.RadioButtonVisuExisting.Checked) Then

            Dim VisuFile = Me.Invoke(Function() Me.FileNameSelectionTextBoxVisuFilename.FileName)

            ' A missing file ends only this step with a message. CreateProject then goes on with
            ' the database and reports success.
            If Not VisuFile.Exists Then
                MsgBox("the selected GraphPic file could not be found")
                Exit Sub
            End If

            _Log.Info("Copying existing HMI project from '{0}'", VisuFile.Directory.FullName)
            ' The whole folder that holds the selected file is copied, not just the file itself.
            FileIO.FileSystem.CopyDirectory(VisuFile.Directory.FullName, IO.Path.Combine(ProjDirectory.FullName, "Visu"))

        ElseIf Me.Invoke(Function() Me.RadioButtonVisuBackup.Checked) Then
            Dim BackupFileName As String = Me.Invoke(Function() Me.FileNameSelectionTextBoxVisuBackup.FileName.FullName)
            _Log.Info("Creating HMI project from backup file '{0}'", BackupFileName)

            ' This fixed folder in the user's temp folder is also used by CreateDBFromBxBack. It is cleared before and
            ' after each use so leftovers from an earlier run never mix in.
            Dim TempDirectory As New IO.DirectoryInfo(IO.Path.Combine(IO.Path.GetTempPath(), "CreateNewProjectFileTemp"))
            If TempDirectory.Exists Then TempDirectory.Delete(True)

            Try
                ' The tool restores every part of the backup into the temp folder. WaitForExit
                ' blocks the worker until it finishes, because the zip read below exists only
                ' after the restore.
                Dim params As String = BatchXpert.Environment.BxApplications.ProjectAdministrationTool.ConstructRestorToDirArguments(BackupFileName, TempDirectory.FullName, "all", False)
                Dim Starter As Process = Process.Start(BatchXpert.Environment.BxApplications.ProjectAdministrationTool.ExeFilename, params)

                _Log.Debug("Extracting BatchXpert backup file")
                Starter.WaitForExit()


                Dim Zipper As New BatchXpert.Backup.Zip.ZipArchive
                _Log.Debug("Extracting HMI directory from backup file")
                Zipper.ExtractAll(IO.Path.Combine(TempDirectory.FullName, "GraphPic8.Project.zip"), IO.Path.Combine(ProjDirectory.FullName, "Visu"))

                Dim VisuDirectory As New IO.DirectoryInfo(IO.Path.Combine(ProjDirectory.FullName, "Visu"))
                _Log.Debug("Fixing database file accesses in '{0}'", VisuDirectory.FullName)
                ' Applied to the freshly extracted Visu folder, after the HMI files are in place.
                BatchXpert.Filesystem.FilesystemTools.FixGraphPicFileAccesses(VisuDirectory)

            Finally
                ' Runs on success and on failure, so the shared temp folder is empty before
                ' CreateDBFromBxBack uses it.
                TempDirectory.Delete(True)
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Handles four sources. The current local database is first backed up to a temp file by the
    ''' tool and then restored like any backup. Existing .bak or .mdf files are converted or copied,
    ''' and a new database comes from the SDK template backup.
    ''' </summary>
    Private Sub CreateDatabase(ByVal ProjDirectory As IO.DirectoryInfo)
        If Me.Invoke(Function() Me.RadioButtonDBLocal.Checked) Then
            _Log.Info("Creating database from current local database")
            ' GetTempFileName creates an empty file with a unique name. The tool writes the backup
            ' there, and the file is deleted once the restore is done.
            Dim BackupFileName As New IO.FileInfo(IO.Path.GetTempFileName)

            Dim params As String = BatchXpert.Environment.BxApplications.ProjectAdministrationTool.ConstructBackupArguments(BackupFileName.FullName, "db", False, False)
            Dim Starter As Process = Process.Start(BatchXpert.Environment.BxApplications.ProjectAdministrationTool.ExeFilename, params)

            _Log.Info("Creating database backup from current local database")
            Starter.WaitForExit()

            CreateDBFromBxBack(BackupFileName, ProjDirectory)
            BackupFileName.Delete()

        ElseIf Me.Invoke(Function() Me.RadioButtonDBBackup.Checked) Then
            _Log.Info("Creating database from BatchXpert backup file")

            CreateDBFromBxBack(Me.Invoke(Function() Me.FileNameSelectionTextBoxDBBackup.FileName), ProjDirectory)

        ElseIf Me.Invoke(Function() Me.RadioButtonDBExisting.Checked) Then
            Dim ext = Me.Invoke(Function() Me.FileNameSelectionTextBoxDBFilename.FileName.Extension.ToLower)

            ' The picked .bak becomes BatchConfig.mdf. A BDE.bak must sit beside it, while
            ' Material.bak is used only if it exists. For example, picking C:\Bk\Config.bak also
            ' reads C:\Bk\BDE.bak and, if present, C:\Bk\Material.bak.
            If ext = ".bak" Then
                Dim bakFile = Me.Invoke(Function() Me.FileNameSelectionTextBoxDBFilename.FileName)
                CreateDBFilesfromBak(bakFile, New IO.FileInfo(IO.Path.Combine(ProjDirectory.FullName, "Data", "BatchConfig.mdf")))

                ' The new FileInfo keeps the same folder and the ".bak" extension, so the Material
                ' lookup below still points at the picked folder.
                bakFile = New IO.FileInfo(IO.Path.Combine(bakFile.Directory.FullName, "BDE" & bakFile.Extension))
                CreateDBFilesfromBak(bakFile, New IO.FileInfo(IO.Path.Combine(ProjDirectory.FullName, "Data", "BDE.mdf")))

                bakFile = New IO.FileInfo(IO.Path.Combine(bakFile.Directory.FullName, "Material" & bakFile.Extension))
                If bakFile.Exists Then CreateDBFilesfromBak(bakFile, New IO.FileInfo(IO.Path.Combine(ProjDirectory.FullName, "Data", "Material.mdf")))

            ElseIf ext = ".mdf" Then

                ' The picked file is copied as BatchConfig.mdf whatever its name. The five sibling
                ' files below must all exist in the same folder. CopyTo does not overwrite, so an
                ' existing target throws. Extensions other than .bak and .mdf copy nothing.
                Dim mdfFile = Me.Invoke(Function() Me.FileNameSelectionTextBoxDBFilename.FileName)
                mdfFile.CopyTo(IO.Path.Combine(ProjDirectory.FullName, "Data", "BatchConfig.mdf"))
                mdfFile = New IO.FileInfo(IO.Path.Combine(mdfFile.Directory.FullName, "BatchConfig.ldf"))
                mdfFile.CopyTo(IO.Path.Combine(ProjDirectory.FullName, "Data", "BatchConfig.ldf"))

                mdfFile = New IO.FileInfo(IO.Path.Combine(mdfFile.Directory.FullName, "BDE.mdf"))
                mdfFile.CopyTo(IO.Path.Combine(ProjDirectory.FullName, "Data", "BDE.mdf"))
                mdfFile = New IO.FileInfo(IO.Path.Combine(mdfFile.Directory.FullName, "BDE.ldf"))
                mdfFile.CopyTo(IO.Path.Combine(ProjDirectory.FullName, "Data", "BDE.ldf"))

                mdfFile = New IO.FileInfo(IO.Path.Combine(mdfFile.Directory.FullName, "Material.mdf"))
                mdfFile.CopyTo(IO.Path.Combine(ProjDirectory.FullName, "Data", "Material.mdf"))
                mdfFile = New IO.FileInfo(IO.Path.Combine(mdfFile.Directory.FullName, "Material.ldf"))
                mdfFile.CopyTo(IO.Path.Combine(ProjDirectory.FullName, "Data", "Material.ldf"))

            End If

        ElseIf Me.Invoke(Function() Me.RadioButtonDBNew.Checked) Then

            ' A new database is restored from the template backup shipped in the SDK folder.
            CreateDBFromBxBack(New IO.FileInfo(BatchXpert.Environment.BxInstallation.GetBatchXpertSDKPath & "DB Templates\Database V1.6.0.0.bxbak"), ProjDirectory)

        End If
    End Sub

    ''' <summary>
    ''' Restores a BatchXpert backup with the tool into the temp folder and unpacks Database.Sql.zip
    ''' there. Every .bak found at any depth then becomes &lt;project&gt;\Data\&lt;name&gt;.mdf; for
    ''' example, BDE.bak becomes Data\BDE.mdf. CreateVisu uses the same temp folder, but
    ''' CreateProject calls the two one after the other, so their uses never overlap.
    ''' </summary>
    Private Sub CreateDBFromBxBack(ByVal bakFile As IO.FileInfo, ByVal ProjDirectory As IO.DirectoryInfo)

        Dim TempDirectory As New IO.DirectoryInfo(IO.Path.Combine(IO.Path.GetTempPath(), "CreateNewProjectFileTemp"))
        ' Leftovers from an earlier or failed run are removed before the restore writes here.
        If TempDirectory.Exists Then TempDirectory.Delete(True)

        Try
            Dim params As String = BatchXpert.Environment.BxApplications.ProjectAdministrationTool.ConstructRestorToDirArguments(bakFile.FullName, TempDirectory.FullName, "all", False)
            Dim Starter As Process = Process.Start(BatchXpert.Environment.BxApplications.ProjectAdministrationTool.ExeFilename, params)

            _Log.Debug("Extracting Backup file '{0}'", bakFile.FullName)
            Starter.WaitForExit()

            Dim Zipper As New BatchXpert.Backup.Zip.ZipArchive
            _Log.Debug("Extracting database content")
            Zipper.ExtractAll(IO.Path.Combine(TempDirectory.FullName, "Database.Sql.zip"), TempDirectory.FullName)

            _Log.Debug("Fixing database file access")
            BatchXpert.Filesystem.FilesystemTools.FixGraphPicFileAccesses(TempDirectory)

            ' The search covers all subfolders, because the .bak files may sit below the folder
            ' the zip was extracted into.
            For Each sqlBakFile As IO.FileInfo In TempDirectory.GetFiles("*.bak", IO.SearchOption.AllDirectories)
                If sqlBakFile.Name.ToLower.StartsWith("master") Then Continue For ' the master database is most likely not needed in a project setup
                CreateDBFilesfromBak(sqlBakFile, New IO.FileInfo(IO.Path.Combine(ProjDirectory.FullName, "Data", IO.Path.ChangeExtension(sqlBakFile.Name, extension:=".mdf"))))
            Next

        Finally
            TempDirectory.Delete(True)
        End Try

    End Sub

    ''' <summary>
    ''' Converts through SQLTools.BakToMdf, using the BatchConfig connection from the installation
    ''' settings. Afterwards it deletes any file with the target's name and a .bak extension; for
    ''' example, Data\BDE.mdf leads to Data\BDE.bak being removed.
    ''' </summary>
    Private Sub CreateDBFilesfromBak(ByVal bakFile As IO.FileInfo, ByVal dbFile As IO.FileInfo)
        _Log.Debug("Create database file from sql server backup file from '{0}' to '{1}'", bakFile.FullName, dbFile.FullName)

        SeldaRio.SQL.SQLTools.BakToMdf(BatchXpert.Configuration.GeneralBatchXpertSettings.Instance.BatchConfigConnection, bakFile.FullName, dbFile, Nothing)

        Dim ldfFile As New IO.FileInfo(IO.Path.ChangeExtension(dbFile.FullName, ".bak"))
        ' The name check keeps the source backup when it is that same file next to the target.
        If ldfFile.Exists And ldfFile.FullName <> bakFile.FullName Then ldfFile.Delete()

    End Sub

    ''' <summary>
    ''' The worker starts only once the dialog's Shown event fires, so the dialog is on screen
    ''' before any ReportProgress updates reach it. ShowDialog holds this handler while the dialog
    ''' is open.
    ''' </summary>
    Private Sub ButtonCreate_Click(sender As Object, e As EventArgs) Handles ButtonCreate.Click
        Dim dlg As New BackgroudWorkerDialog(Me.BackgroundWorker1)
        AddHandler dlg.Shown, Sub() Me.BackgroundWorker1.RunWorkerAsync()
        dlg.ShowDialog()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Every exception is caught here and shown in an ExceptionDialog. Because of that, the worker
    ''' itself never finishes with an error, and RunWorkerCompleted's e.Error stays Nothing.
    ''' </summary>
    Private Sub BackgroundWorker1_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorker1.DoWork

        Try
            CreateProject()
        Catch ex As Exception
            Dim dlg As New SeldaRio.Forms.ExceptionDialog(ex)
            dlg.ShowDialog()
        End Try

    End Sub
End Class
