' Drives a taglist import tool: on load it preselects a spreadsheet found near the working
' directory, ticks every control module type and points the PLC selector at the batch
' configuration connection. An import runs either straight from the chosen file, after a file
' check, a PLC check and a confirmation, or through a preview dialog where the user picks modules
' first. Both paths give an importer carrying the selected PLC number to BeginWork. When WorkEnded
' fires, the stored batch configuration is reloaded and its IO consistency checked. Exceptions in
' the handlers go to ErrorHandler.
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration.ConsistencyCheck
Imports SeldaRio.BatchXpert.Forms
Imports SeldaRio.BatchXpert.Forms.Controls

Namespace EngineeringTools.Taglist.Import
Public Class ImportTaglist

    Private ReadOnly Property Settings As ImportTaglistSettings = ApplicationSettings.Instance.TagListImportSettings

    ''' <summary>
    ''' Builds a file-based importer for the checked module types and starts it in the background,
    ''' but only once the file exists, a PLC is chosen and the user answers Yes.
    ''' </summary>
    Private Sub DoTaglistImport()
        Try
            'PreCheck
            If Not FileNameSelection.FileName.Exists Then
                Dim message = "Selected file does not exist. Please select an valid filename"
                OnLogEvent(Me, New EngineeringToolLogEventArgs(SeldaRio.Forms.MessageLogViewEvent.EnumEventType.Warning, message, "General", Me.ToolName))
                MsgBox(message, MsgBoxStyle.Critical)
                Exit Sub
            End If
            'check if a PLC is selected
            If PlcComboBox.SelectedPLC Is Nothing Then
                MsgBox("no PLC Selected", MsgBoxStyle.Critical)
                ' The exception is caught by this method's own Catch, so a missing PLC ends in
                ' ErrorHandler after the message box.
                Throw New ArgumentNullException("no PLC selected")
            End If

            If MsgBox("This action will eventually overwrite the selected control modules of PLC" & vbNewLine & vbNewLine & PlcComboBox.SelectedPLC.ToString & vbNewLine & vbNewLine & "This can not be undone! Are you sure?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Exit Sub

            'Create new part and set values
            Dim import As New TaglistFileImporter(FileNameSelection.FileName.FullName)
            import.PLCNo = PlcComboBox.SelectedPLC.No
            ' Cleared first so the importer holds exactly the modules checked now, with nothing
            ' left over from its initial list.
            import.ModulesToImport.Clear()
            import.ModulesToImport.AddRange(ControlModuleImportSelection.CheckedModules)
            'Lauch the Work thread
            BeginWork(import)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try

    End Sub

    ''' <summary>
    ''' WorkingDirectory is read as a file path, so DirInfo.Directory is the folder containing it,
    ''' created if missing. The search then covers that folder's parent and all its subfolders. Each
    ''' match overwrites the selection, so the last file returned wins, and with no match the
    ''' selection stays as it was. For example, for Proj\Work\x the folder is Proj\Work and the
    ''' search runs in Proj.
    ''' </summary>
    Private Sub FindProbableTagListToImport()

        Dim DirInfo As New IO.FileInfo(WorkingDirectory)
        If Not DirInfo.Directory.Exists Then DirInfo.Directory.Create()
        For Each xlsxFile In DirInfo.Directory.Parent.GetFiles("*.xlsx", IO.SearchOption.AllDirectories)
            FileNameSelection.FileName = xlsxFile
        Next

    End Sub

    ''' <summary>
    ''' Reloads the batch configuration after background work and shows the error dialog only when
    ''' the IO check reports at least one error.
    ''' </summary>
    Private Sub ValidateConfiguration()
        Dim config As New BatchConfig
        config.Load()
        Dim consistencyErrors = BatchConfigConsistencyChecker.IOConfigurationCheck(config.DataSet)
        If consistencyErrors.Count > 0 Then
            Dim frmDialog As New BatchConfigConsistencyDialog(config.DataSet, consistencyErrors)
            frmDialog.ShowDialog()
        End If
    End Sub

    Private Sub ButtonPreviewModules_Click(sender As Object, e As EventArgs) Handles ButtonPreviewModules.Click
        Try
            'PreCheck
            If Not FileNameSelection.FileName.Exists Then
                Dim message = "Selected file does not exist. Please select an valid filename"
                OnLogEvent(Me, New EngineeringToolLogEventArgs(SeldaRio.Forms.MessageLogViewEvent.EnumEventType.Warning, message, "General", Me.ToolName))
                MsgBox(message, MsgBoxStyle.Critical)
                Exit Sub
            End If

            'check if a PLC is selected
            If PlcComboBox.SelectedPLC Is Nothing Then
                MsgBox("no PLC Selected", MsgBoxStyle.Critical)
                Throw New ArgumentNullException("no PLC selected")
            End If

            ' Unlike the direct import, the modules are read here, filtered in the preview, and
            ' TaglistImporter gets the modules picked there instead of a file path.
            Dim taglistFile As New Taglist(FileNameSelection.FileName.FullName)

            Dim frm As New ImportPreview(taglistFile.ReadModules(ControlModuleImportSelection.CheckedModules))
            ' Any result other than OK, such as cancelling, starts no import.
            If frm.ShowDialog() = DialogResult.OK Then
                Dim import As New TaglistImporter(frm.GetSelectedModules)
                import.PLCNo = PlcComboBox.SelectedPLC.No
                'Lauch the Work thread
                BeginWork(import)
            End If

        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonImportSelected_Click(sender As Object, e As EventArgs) Handles ButtonImportSelected.Click
        DoTaglistImport()
    End Sub

    Private Sub ImportTaglist_Load(sender As Object, e As EventArgs) Handles Me.Load
        FindProbableTagListToImport()
        ControlModuleImportSelection.CheckAllItems()
        ' The PLC selector uses the batch configuration connection; the SettingsChanged handler
        ' below keeps it current.
        PlcComboBox.SQL = ApplicationSettings.Instance.BasicSettings.BatchConfigConnection
    End Sub

    Private Sub ImportTaglist_SettingsChanged(sender As Object, e As EventArgs) Handles Me.SettingsChanged
        PlcComboBox.SQL = ApplicationSettings.Instance.BasicSettings.BatchConfigConnection
    End Sub

    Private Sub SettingsButton_Click(sender As Object, e As EventArgs) Handles SettingsButton.Click
        Try
            Using frmDialog As New SeldaRio.Forms.PropertyGridDialog(Settings)
                frmDialog.ShowDialog()
            End Using
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonEditTaglist_Click(sender As Object, e As EventArgs) Handles ButtonEditTaglist.Click
        Try
            'Open Excel with the current selected Tag List
            Process.Start(FileNameSelection.FileNameString)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ImportTaglist_WorkEnded(sender As Object, e As EventArgs) Handles Me.WorkEnded
        ValidateConfiguration()
    End Sub
End Class
End Namespace
