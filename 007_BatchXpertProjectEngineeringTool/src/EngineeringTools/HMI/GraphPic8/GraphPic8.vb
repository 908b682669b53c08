' Provides a form control that collects the settings for a GraphPic8 trend configuration and hands
' them to a GraphPic8TrendConfigGenerator. On load, it points the PLC combo box at the configured
' SQL connection. It also fills in the output directory and, when one is found, an existing
' mrsConfig.xml from the current project's visualisation folder. The text-changed handlers colour
' each path box by whether the folder containing the path exists. The generate button validates
' the inputs, copies them into the generator and starts it through BeginWork, while every
' exception along the way ends in ErrorHandler.
Imports SeldaRio.Forms
Imports SeldaRio.BatchXpert.Environment
Imports System.IO

Namespace EngineeringTools.HMI.GraphPic8
''' <summary>
''' This Control generates an trend-configuration file for VisXpert's GraphPic8 control
''' </summary>
Public Class GraphPic8
    Inherits EngineeringControlBase

    ''' <summary>
    ''' the global application settings of BatchXpert.
    ''' Which in our case is only needed for the SQL Connection string
    ''' </summary>
    Private ReadOnly Property Settings As BasicSettings = ApplicationSettings.Instance.BasicSettings



    ''' <summary>
    ''' Starts the generating procedure of the trend configuration for GraphPic8
    ''' </summary>
    Private Sub GenerateTrendConfig()

        ' A missing PLC first shows a message box and then throws, so the exception reaches
        ' ErrorHandler in TrendButtonGenerate_Click and generation stops before the generator is
        ' created.
        If TrendPlcComboBox.SelectedPLC Is Nothing Then
            MsgBox("no PLC Selected", MsgBoxStyle.Critical)
            Throw New ArgumentNullException("no PLC selected")
        End If

        ' Generation stops here unless at least one module type is selected in the module list.
        If Not TrendControlModuleList.isModuleSelected Then Throw New OperationCanceledException("there is no module type selected for generating the trend-configuration")


        ' Because of AndAlso, the warning dialog appears only when the existing-config box is
        ' empty, and answering Yes continues with a fresh, incompatible configuration.
        If TrendTextBoxExistingConfigFile.Text = "" AndAlso
            MsgBox("You have not selected an existing project file. " +
           "If you do not select an existing project file, The generated configuration file will not be compatible with the existing VisXpert trend archive! " +
           "This will effectively delete all recorded trending data." +
           ControlChars.NewLine +
           "if you select an existing project config file from your project, the generated configuration file will be compatible and only be 'Updated' with the new or missing control module texts. " +
           ControlChars.NewLine +
           "The selected configuration file will NOT be modified! " +
           "An new configuration file, based on the data of Existing one is still generated in the output directory" +
           ControlChars.NewLine + ControlChars.NewLine +
           "The configuration file is usually in 'Projectdir\Measure1\MRSConfig.xml" +
           ControlChars.NewLine + ControlChars.NewLine +
           "When incorporating the new Trend recording Configuration, you MUST delete all existing .gdf files." +
           ControlChars.NewLine +
           "otherwise you might get exception when starting the editor and/or the Runtime" +
           ControlChars.NewLine + ControlChars.NewLine + ControlChars.NewLine +
           "Do you like to continue with an new configuration file, that is incompatible without your existing Trending data?", MsgBoxStyle.YesNo) = MsgBoxResult.No Then
            Throw New OperationCanceledException("Generation canceled by user")
        End If

        ' The generator is created only after all checks pass, so a cancelled run never reaches
        ' BeginWork.
        Dim generator As New GraphPic8TrendConfigGenerator()

        '--------------Set parameters--------------
        With generator
            ' The box may be empty here, and the generator then receives an empty string rather
            ' than Nothing.
            .ExistingProjectConfigFile = TrendTextBoxExistingConfigFile.Text
            .OutputPath = TextBoxOutputDir.Text
            ' Only the PLC number is passed on, not the selected PLC object, and the check at the
            ' start of the method guarantees a selection exists.
            .PlcNo = TrendPlcComboBox.SelectedPLC.No
            ' Each flag mirrors one checkbox of the module list, and all of them are set before
            ' BeginWork runs inside the same With block.
            .includeAIn = TrendControlModuleList.AInChecked
            .includePID = TrendControlModuleList.PIDChecked
            .includeCnt = TrendControlModuleList.CntChecked
            .includeFC = TrendControlModuleList.FCChecked
            'Start Work
            BeginWork(generator)
        End With
    End Sub

    Private Sub GraphPic8_SettingsChanged(sender As Object, e As EventArgs) Handles Me.SettingsChanged
        Try
            ' The combo box receives a new connection built from the current connection string, so
            ' a changed setting takes effect without reloading the control.
            TrendPlcComboBox.SQL = New SqlClient.SqlConnection(Settings.BatchConfigConnectionString)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' sets the initial data of the control
    ''' </summary>
    Private Sub Me_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' The output box starts at WorkingDirectory, which also triggers its TextChanged
            ' colouring.
            TextBoxOutputDir.Text = WorkingDirectory

            'set initial datasources
            TrendPlcComboBox.SQL = New SqlClient.SqlConnection(Settings.BatchConfigConnectionString)

            ' When no project or no visualisation project file is available, Exit Try skips the
            ' search and leaves the existing-config box unchanged.
            Dim currentProject = SeldaRio.BatchXpert.Environment.Project.GetCurrentlyStartedOrConfiguredProject()
            If currentProject Is Nothing Then Exit Try
            Dim visuProjectXml = currentProject.GetVisuProjectFile()
            If visuProjectXml Is Nothing Then Exit Try
            ' The search covers the visualisation project's folder and all of its subfolders.
            Dim files As FileInfo() = visuProjectXml.Directory.GetFiles("mrsConfig.xml", SearchOption.AllDirectories)
            For Each file As FileInfo In files
                ' The first mrsConfig.xml found below the visualisation project folder fills the box.
                TrendTextBoxExistingConfigFile.Text = file.FullName
                Exit For
            Next

        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    ''' <summary>
    ''' this displays if the target directory exists
    ''' </summary>
    Private Sub TextBoxOutputDir_TextChanged(sender As Object, e As EventArgs) Handles TextBoxOutputDir.TextChanged
        ' FileInfo.Directory is the folder containing the path, so for C:\out\trend the check
        ' tests C:\out. For a root path Directory is Nothing, the condition is not True, and the
        ' box turns salmon.
        If TextBoxOutputDir.Text <> "" AndAlso New FileInfo(TextBoxOutputDir.Text).Directory?.Exists Then
            TextBoxOutputDir.BackColor = Color.LightGreen
        Else
            TextBoxOutputDir.BackColor = Color.Salmon
        End If
    End Sub

    Private Sub ButtonSelectOutputDir_Click(sender As Object, e As EventArgs) Handles ButtonSelectOutputDir.Click
        Dim dialog As New System.Windows.Forms.FolderBrowserDialog
        ' The folder dialog opens at the path currently in the box.
        dialog.SelectedPath = TextBoxOutputDir.Text
        If dialog.ShowDialog(Me) = DialogResult.OK Then
            TextBoxOutputDir.Text = dialog.SelectedPath
        End If
    End Sub

    Private Sub TrendButtonExistingConfigFile_Click(sender As Object, e As EventArgs) Handles TrendButtonExistingConfigFile.Click
        If OpenFileDialog.ShowDialog(Me) = DialogResult.OK Then
            TrendTextBoxExistingConfigFile.Text = OpenFileDialog.FileName
        End If
    End Sub

    Private Sub TrendTextBoxExistingConfigFile_TextChanged(sender As Object, e As EventArgs) Handles TrendTextBoxExistingConfigFile.TextChanged
        ' An empty box gets a neutral colour because the existing file is optional, and the
        ' generate step warns about that case separately.
        If TrendTextBoxExistingConfigFile.Text = "" Then
            TrendTextBoxExistingConfigFile.BackColor = Color.WhiteSmoke
        ElseIf New FileInfo(TrendTextBoxExistingConfigFile.Text).Directory?.Exists Then
            TrendTextBoxExistingConfigFile.BackColor = Color.LightGreen
        Else
            TrendTextBoxExistingConfigFile.BackColor = Color.Salmon
        End If
    End Sub


    Private Sub TrendConfigSettingsButton_Click(sender As Object, e As EventArgs) Handles TrendConfigSettingsButton.Click
        ' The dialog works on the shared GraphPic8Settings object, and Using disposes the dialog
        ' once it closes.
        Using propertyDialog As New PropertyGridDialog(ApplicationSettings.Instance.GraphPic8Settings)
            propertyDialog.ShowDialog()
        End Using
    End Sub

    ''' <summary>
    ''' Handles the start of the generation process
    ''' </summary>
    Private Sub TrendButtonGenerate_Click(sender As Object, e As EventArgs) Handles TrendButtonGenerate.Click
        ' Validation failures and user cancellations from GenerateTrendConfig are both reported
        ' through ErrorHandler here.
        Try
            GenerateTrendConfig()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonHelpTrend_Click(sender As Object, e As EventArgs) Handles ButtonHelpTrend.Click
        Dim helpfile As New GraphPic8TrendConfigHelp()
        helpfile.ShowDialog()
    End Sub

    Private Sub ButtonUpdateTrendFile_Click(sender As Object, e As EventArgs)
        If OpenFileDialog.ShowDialog(Me) = DialogResult.OK Then
            TrendTextBoxExistingConfigFile.Text = OpenFileDialog.FileName
        End If
    End Sub

    ''' <summary>
    ''' This handler applies the same colouring rules as TrendTextBoxExistingConfigFile_TextChanged
    ''' to the same text box.
    ''' </summary>
    Private Sub TrendTextBoxUpdateTrendConfigFile_TextChanged(sender As Object, e As EventArgs)
        If TrendTextBoxExistingConfigFile.Text = "" Then
            TrendTextBoxExistingConfigFile.BackColor = Color.WhiteSmoke
        ElseIf New FileInfo(TrendTextBoxExistingConfigFile.Text).Directory?.Exists Then
            TrendTextBoxExistingConfigFile.BackColor = Color.LightGreen
        Else
            TrendTextBoxExistingConfigFile.BackColor = Color.Salmon
        End If
    End Sub

    Private Sub ButtonUpdateTrendConfiguration_Click(sender As Object, e As EventArgs)
    End Sub
End Class
End Namespace
