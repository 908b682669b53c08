Imports SeldaRio.Forms
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class NewProjectFile
    Inherits System.Windows.Forms.Form

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(NewProjectFile))
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.FileNameSelectionTextBoxVisuBackup = New SeldaRio.Forms.FileNameSelectionTextBox()
        Me.RadioButtonVisuBackup = New System.Windows.Forms.RadioButton()
        Me.FileNameSelectionTextBoxVisuFilename = New SeldaRio.Forms.FileNameSelectionTextBox()
        Me.RadioButtonVisuNone = New System.Windows.Forms.RadioButton()
        Me.RadioButtonVisuExisting = New System.Windows.Forms.RadioButton()
        Me.RadioButtonVisuNew = New System.Windows.Forms.RadioButton()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.FileNameSelectionTextBox = New SeldaRio.Forms.FileNameSelectionTextBox()
        Me.TextBoxProjectName = New System.Windows.Forms.TextBox()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.FileNameSelectionTextBoxDBBackup = New SeldaRio.Forms.FileNameSelectionTextBox()
        Me.RadioButtonDBBackup = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDBLocal = New System.Windows.Forms.RadioButton()
        Me.FileNameSelectionTextBoxDBFilename = New SeldaRio.Forms.FileNameSelectionTextBox()
        Me.RadioButtonDBExisting = New System.Windows.Forms.RadioButton()
        Me.RadioButtonDBNew = New System.Windows.Forms.RadioButton()
        Me.ButtonCancel = New System.Windows.Forms.Button()
        Me.ButtonCreate = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.ProjectFileEditor1 = New SeldaRio.BatchXpert.Forms.Controls.ProjectFileEditor()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox2
        '
        Me.GroupBox2.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox2.Controls.Add(Me.FileNameSelectionTextBoxVisuBackup)
        Me.GroupBox2.Controls.Add(Me.RadioButtonVisuBackup)
        Me.GroupBox2.Controls.Add(Me.FileNameSelectionTextBoxVisuFilename)
        Me.GroupBox2.Controls.Add(Me.RadioButtonVisuNone)
        Me.GroupBox2.Controls.Add(Me.RadioButtonVisuExisting)
        Me.GroupBox2.Controls.Add(Me.RadioButtonVisuNew)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 308)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(699, 118)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Visualization Project"
        '
        'FileNameSelectionTextBoxVisuBackup
        '
        Me.FileNameSelectionTextBoxVisuBackup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FileNameSelectionTextBoxVisuBackup.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FileNameSelectionTextBoxVisuBackup.FileFilter = "BatchXpert Backup|*.bxbak"
        Me.FileNameSelectionTextBoxVisuBackup.FileNameString = "C:\Daten\Backup\Visu.bxBak"
        Me.FileNameSelectionTextBoxVisuBackup.InvalidFileNameColor = System.Drawing.Color.Salmon
        Me.FileNameSelectionTextBoxVisuBackup.Location = New System.Drawing.Point(162, 65)
        Me.FileNameSelectionTextBoxVisuBackup.Name = "FileNameSelectionTextBoxVisuBackup"
        Me.FileNameSelectionTextBoxVisuBackup.SelectionType = SeldaRio.Forms.FileNameSelectionTextBox.EnumSelectionType.ExistingFile
        Me.FileNameSelectionTextBoxVisuBackup.Size = New System.Drawing.Size(532, 23)
        Me.FileNameSelectionTextBoxVisuBackup.TabIndex = 7
        Me.FileNameSelectionTextBoxVisuBackup.ValidFileNameColor = System.Drawing.Color.LightGreen
        '
        'RadioButtonVisuBackup
        '
        Me.RadioButtonVisuBackup.AutoSize = True
        Me.RadioButtonVisuBackup.Location = New System.Drawing.Point(12, 65)
        Me.RadioButtonVisuBackup.Name = "RadioButtonVisuBackup"
        Me.RadioButtonVisuBackup.Size = New System.Drawing.Size(81, 17)
        Me.RadioButtonVisuBackup.TabIndex = 6
        Me.RadioButtonVisuBackup.Text = "Backup File"
        Me.ToolTip1.SetToolTip(Me.RadioButtonVisuBackup, "If you have an Project Backup file, you can use the HMI that is stored inside it")
        Me.RadioButtonVisuBackup.UseVisualStyleBackColor = True
        '
        'FileNameSelectionTextBoxVisuFilename
        '
        Me.FileNameSelectionTextBoxVisuFilename.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FileNameSelectionTextBoxVisuFilename.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FileNameSelectionTextBoxVisuFilename.FileFilter = "GraphPic Project file|*.gpp"
        Me.FileNameSelectionTextBoxVisuFilename.FileNameString = "C:\Visu\BatchXpert.gpp"
        Me.FileNameSelectionTextBoxVisuFilename.InvalidFileNameColor = System.Drawing.Color.Salmon
        Me.FileNameSelectionTextBoxVisuFilename.Location = New System.Drawing.Point(162, 42)
        Me.FileNameSelectionTextBoxVisuFilename.Name = "FileNameSelectionTextBoxVisuFilename"
        Me.FileNameSelectionTextBoxVisuFilename.SelectionType = SeldaRio.Forms.FileNameSelectionTextBox.EnumSelectionType.ExistingFile
        Me.FileNameSelectionTextBoxVisuFilename.Size = New System.Drawing.Size(532, 23)
        Me.FileNameSelectionTextBoxVisuFilename.TabIndex = 5
        Me.FileNameSelectionTextBoxVisuFilename.ValidFileNameColor = System.Drawing.Color.LightGreen
        '
        'RadioButtonVisuNone
        '
        Me.RadioButtonVisuNone.AutoSize = True
        Me.RadioButtonVisuNone.Location = New System.Drawing.Point(12, 88)
        Me.RadioButtonVisuNone.Name = "RadioButtonVisuNone"
        Me.RadioButtonVisuNone.Size = New System.Drawing.Size(75, 17)
        Me.RadioButtonVisuNone.TabIndex = 2
        Me.RadioButtonVisuNone.Text = "No Project"
        Me.ToolTip1.SetToolTip(Me.RadioButtonVisuNone, "Do not create an HMI Project. You can create one manually at an later point by co" & _
        "pying an HMI Project into the Project directory. ")
        Me.RadioButtonVisuNone.UseVisualStyleBackColor = True
        '
        'RadioButtonVisuExisting
        '
        Me.RadioButtonVisuExisting.AutoSize = True
        Me.RadioButtonVisuExisting.Location = New System.Drawing.Point(12, 42)
        Me.RadioButtonVisuExisting.Name = "RadioButtonVisuExisting"
        Me.RadioButtonVisuExisting.Size = New System.Drawing.Size(144, 17)
        Me.RadioButtonVisuExisting.TabIndex = 1
        Me.RadioButtonVisuExisting.Text = "Existing GraphPic Project"
        Me.ToolTip1.SetToolTip(Me.RadioButtonVisuExisting, "Use an existing VisXpert Project. This will be copied automatically to the Projec" & _
        "t directory.")
        Me.RadioButtonVisuExisting.UseVisualStyleBackColor = True
        '
        'RadioButtonVisuNew
        '
        Me.RadioButtonVisuNew.AutoSize = True
        Me.RadioButtonVisuNew.Checked = True
        Me.RadioButtonVisuNew.Location = New System.Drawing.Point(12, 19)
        Me.RadioButtonVisuNew.Name = "RadioButtonVisuNew"
        Me.RadioButtonVisuNew.Size = New System.Drawing.Size(130, 17)
        Me.RadioButtonVisuNew.TabIndex = 0
        Me.RadioButtonVisuNew.TabStop = True
        Me.RadioButtonVisuNew.Text = "New GraphPic Project"
        Me.ToolTip1.SetToolTip(Me.RadioButtonVisuNew, "Use an new Default HMI Project. This creates an ""Empty"" project.")
        Me.RadioButtonVisuNew.UseVisualStyleBackColor = True
        '
        'GroupBox4
        '
        Me.GroupBox4.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox4.Controls.Add(Me.FileNameSelectionTextBox)
        Me.GroupBox4.Controls.Add(Me.TextBoxProjectName)
        Me.GroupBox4.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(699, 77)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Project Settings"
        '
        'FileNameSelectionTextBox
        '
        Me.FileNameSelectionTextBox.Anchor = CType(((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FileNameSelectionTextBox.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FileNameSelectionTextBox.FileFilter = Nothing
        Me.FileNameSelectionTextBox.FileNameString = "C:\BxProject\"
        Me.FileNameSelectionTextBox.InvalidFileNameColor = System.Drawing.Color.Salmon
        Me.FileNameSelectionTextBox.Location = New System.Drawing.Point(3, 36)
        Me.FileNameSelectionTextBox.Name = "FileNameSelectionTextBox"
        Me.FileNameSelectionTextBox.Padding = New System.Windows.Forms.Padding(0, 10, 0, 0)
        Me.FileNameSelectionTextBox.SelectionType = SeldaRio.Forms.FileNameSelectionTextBox.EnumSelectionType.ExistingDirectory
        Me.FileNameSelectionTextBox.Size = New System.Drawing.Size(693, 35)
        Me.FileNameSelectionTextBox.TabIndex = 1
        Me.ToolTip1.SetToolTip(Me.FileNameSelectionTextBox, "Where the Project should be created. The project will be created in an sub direct" & _
        "ory inside this directory. the subdirectory has the Project name")
        Me.FileNameSelectionTextBox.ValidFileNameColor = System.Drawing.Color.LightGreen
        '
        'TextBoxProjectName
        '
        Me.TextBoxProjectName.Dock = System.Windows.Forms.DockStyle.Top
        Me.TextBoxProjectName.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TextBoxProjectName.Location = New System.Drawing.Point(3, 16)
        Me.TextBoxProjectName.Name = "TextBoxProjectName"
        Me.TextBoxProjectName.Size = New System.Drawing.Size(693, 20)
        Me.TextBoxProjectName.TabIndex = 4
        Me.TextBoxProjectName.Text = "Project Name"
        Me.ToolTip1.SetToolTip(Me.TextBoxProjectName, "Defines the Name of the project. This renames some files an Folder accordingly.")
        '
        'GroupBox5
        '
        Me.GroupBox5.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupBox5.Controls.Add(Me.FileNameSelectionTextBoxDBBackup)
        Me.GroupBox5.Controls.Add(Me.RadioButtonDBBackup)
        Me.GroupBox5.Controls.Add(Me.RadioButtonDBLocal)
        Me.GroupBox5.Controls.Add(Me.FileNameSelectionTextBoxDBFilename)
        Me.GroupBox5.Controls.Add(Me.RadioButtonDBExisting)
        Me.GroupBox5.Controls.Add(Me.RadioButtonDBNew)
        Me.GroupBox5.Location = New System.Drawing.Point(3, 432)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(699, 123)
        Me.GroupBox5.TabIndex = 5
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Database"
        '
        'FileNameSelectionTextBoxDBBackup
        '
        Me.FileNameSelectionTextBoxDBBackup.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FileNameSelectionTextBoxDBBackup.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FileNameSelectionTextBoxDBBackup.FileFilter = "BatchXpert Backup|*.bxbak"
        Me.FileNameSelectionTextBoxDBBackup.FileNameString = "C:\Daten\Backup\DB.bxBak"
        Me.FileNameSelectionTextBoxDBBackup.InvalidFileNameColor = System.Drawing.Color.Salmon
        Me.FileNameSelectionTextBoxDBBackup.Location = New System.Drawing.Point(162, 65)
        Me.FileNameSelectionTextBoxDBBackup.Name = "FileNameSelectionTextBoxDBBackup"
        Me.FileNameSelectionTextBoxDBBackup.SelectionType = SeldaRio.Forms.FileNameSelectionTextBox.EnumSelectionType.ExistingFile
        Me.FileNameSelectionTextBoxDBBackup.Size = New System.Drawing.Size(532, 23)
        Me.FileNameSelectionTextBoxDBBackup.TabIndex = 10
        Me.FileNameSelectionTextBoxDBBackup.ValidFileNameColor = System.Drawing.Color.LightGreen
        '
        'RadioButtonDBBackup
        '
        Me.RadioButtonDBBackup.AutoSize = True
        Me.RadioButtonDBBackup.Location = New System.Drawing.Point(12, 65)
        Me.RadioButtonDBBackup.Name = "RadioButtonDBBackup"
        Me.RadioButtonDBBackup.Size = New System.Drawing.Size(81, 17)
        Me.RadioButtonDBBackup.TabIndex = 9
        Me.RadioButtonDBBackup.Text = "Backup File" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10)
        Me.ToolTip1.SetToolTip(Me.RadioButtonDBBackup, "If you have an Project Backup file, you can use the database that is stored insid" & _
        "e it")
        Me.RadioButtonDBBackup.UseVisualStyleBackColor = True
        '
        'RadioButtonDBLocal
        '
        Me.RadioButtonDBLocal.AutoSize = True
        Me.RadioButtonDBLocal.Location = New System.Drawing.Point(12, 88)
        Me.RadioButtonDBLocal.Name = "RadioButtonDBLocal"
        Me.RadioButtonDBLocal.Size = New System.Drawing.Size(100, 17)
        Me.RadioButtonDBLocal.TabIndex = 8
        Me.RadioButtonDBLocal.Text = "Local Database"
        Me.ToolTip1.SetToolTip(Me.RadioButtonDBLocal, "If you have an Project started, or an Global database installed, you can integrat" & _
        "e the current Active database into the Project. ")
        Me.RadioButtonDBLocal.UseVisualStyleBackColor = True
        '
        'FileNameSelectionTextBoxDBFilename
        '
        Me.FileNameSelectionTextBoxDBFilename.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.FileNameSelectionTextBoxDBFilename.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FileNameSelectionTextBoxDBFilename.FileFilter = "Backup file|*.bak|Data file|*.mdf"
        Me.FileNameSelectionTextBoxDBFilename.FileNameString = "C:\Daten\Backup\BatchConfig.bak"
        Me.FileNameSelectionTextBoxDBFilename.InvalidFileNameColor = System.Drawing.Color.Salmon
        Me.FileNameSelectionTextBoxDBFilename.Location = New System.Drawing.Point(162, 42)
        Me.FileNameSelectionTextBoxDBFilename.Name = "FileNameSelectionTextBoxDBFilename"
        Me.FileNameSelectionTextBoxDBFilename.SelectionType = SeldaRio.Forms.FileNameSelectionTextBox.EnumSelectionType.ExistingFile
        Me.FileNameSelectionTextBoxDBFilename.Size = New System.Drawing.Size(532, 23)
        Me.FileNameSelectionTextBoxDBFilename.TabIndex = 7
        Me.FileNameSelectionTextBoxDBFilename.ValidFileNameColor = System.Drawing.Color.LightGreen
        '
        'RadioButtonDBExisting
        '
        Me.RadioButtonDBExisting.AutoSize = True
        Me.RadioButtonDBExisting.Location = New System.Drawing.Point(12, 42)
        Me.RadioButtonDBExisting.Name = "RadioButtonDBExisting"
        Me.RadioButtonDBExisting.Size = New System.Drawing.Size(126, 17)
        Me.RadioButtonDBExisting.TabIndex = 4
        Me.RadioButtonDBExisting.Text = "Existing Database file"
        Me.ToolTip1.SetToolTip(Me.RadioButtonDBExisting, "If you have manual SQL Backup files, you can use that ones as Database. You creat" & _
        "e Bak files using the SQL Server Management studio")
        Me.RadioButtonDBExisting.UseVisualStyleBackColor = True
        '
        'RadioButtonDBNew
        '
        Me.RadioButtonDBNew.AutoSize = True
        Me.RadioButtonDBNew.Checked = True
        Me.RadioButtonDBNew.Location = New System.Drawing.Point(12, 19)
        Me.RadioButtonDBNew.Name = "RadioButtonDBNew"
        Me.RadioButtonDBNew.Size = New System.Drawing.Size(128, 17)
        Me.RadioButtonDBNew.TabIndex = 3
        Me.RadioButtonDBNew.TabStop = True
        Me.RadioButtonDBNew.Text = "New Empty Database"
        Me.ToolTip1.SetToolTip(Me.RadioButtonDBNew, "Create an new ""Empty"" database for this Project")
        Me.RadioButtonDBNew.UseVisualStyleBackColor = True
        '
        'ButtonCancel
        '
        Me.ButtonCancel.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonCancel.Location = New System.Drawing.Point(599, 0)
        Me.ButtonCancel.Name = "ButtonCancel"
        Me.ButtonCancel.Size = New System.Drawing.Size(100, 27)
        Me.ButtonCancel.TabIndex = 6
        Me.ButtonCancel.Text = "Cancel"
        Me.ButtonCancel.UseVisualStyleBackColor = True
        '
        'ButtonCreate
        '
        Me.ButtonCreate.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonCreate.Location = New System.Drawing.Point(499, 0)
        Me.ButtonCreate.Name = "ButtonCreate"
        Me.ButtonCreate.Size = New System.Drawing.Size(100, 27)
        Me.ButtonCreate.TabIndex = 7
        Me.ButtonCreate.Text = "Create Project"
        Me.ToolTip1.SetToolTip(Me.ButtonCreate, "Create the Project folder structure and copy the files. The Project will be creat" & _
        "ed nside the selected Directory. It will create an subdirectory with the name " & _
        "of the Project.")
        Me.ButtonCreate.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ButtonCreate)
        Me.Panel1.Controls.Add(Me.ButtonCancel)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 645)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(699, 27)
        Me.Panel1.TabIndex = 8
        '
        'BackgroundWorker1
        '
        Me.BackgroundWorker1.WorkerReportsProgress = True
        '
        'ProjectFileEditor1
        '
        Me.ProjectFileEditor1.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProjectFileEditor1.EditEnabled = True
        Me.ProjectFileEditor1.isDirty = False
        Me.ProjectFileEditor1.Location = New System.Drawing.Point(3, 83)
        Me.ProjectFileEditor1.Name = "ProjectFileEditor1"
        Me.ProjectFileEditor1.ProjectFile = Nothing
        Me.ProjectFileEditor1.ShowProjectPaths = True
        Me.ProjectFileEditor1.Size = New System.Drawing.Size(693, 219)
        Me.ProjectFileEditor1.TabIndex = 9
        '
        'NewProjectFile
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(699, 672)
        Me.Controls.Add(Me.ProjectFileEditor1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox4)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "NewProjectFile"
        Me.Text = "Create new Project File"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents FileNameSelectionTextBox As SeldaRio.Forms.FileNameSelectionTextBox
    Friend WithEvents TextBoxProjectName As System.Windows.Forms.TextBox
    Friend WithEvents RadioButtonVisuExisting As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonVisuNew As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonVisuNone As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonDBExisting As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButtonDBNew As System.Windows.Forms.RadioButton
    Friend WithEvents FileNameSelectionTextBoxVisuFilename As SeldaRio.Forms.FileNameSelectionTextBox
    Friend WithEvents FileNameSelectionTextBoxDBFilename As SeldaRio.Forms.FileNameSelectionTextBox
    Friend WithEvents ButtonCancel As System.Windows.Forms.Button
    Friend WithEvents ButtonCreate As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents RadioButtonDBLocal As System.Windows.Forms.RadioButton
    Friend WithEvents FileNameSelectionTextBoxVisuBackup As SeldaRio.Forms.FileNameSelectionTextBox
    Friend WithEvents RadioButtonVisuBackup As System.Windows.Forms.RadioButton
    Friend WithEvents FileNameSelectionTextBoxDBBackup As SeldaRio.Forms.FileNameSelectionTextBox
    Friend WithEvents RadioButtonDBBackup As System.Windows.Forms.RadioButton
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ProjectFileEditor1 As SeldaRio.BatchXpert.Forms.Controls.ProjectFileEditor
End Class
