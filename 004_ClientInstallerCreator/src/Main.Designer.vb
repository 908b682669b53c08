<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Main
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Main))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ButtonAutoDetect = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.FileNameSelectionTextBoxPrj = New SeldaRio.Forms.FileNameSelectionTextBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.FileNameSelectionTextBoxBx = New SeldaRio.Forms.FileNameSelectionTextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.FileNameSelectionTextBoxGP = New SeldaRio.Forms.FileNameSelectionTextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.FileNameSelectionTextBoxSql = New SeldaRio.Forms.FileNameSelectionTextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.FileNameSelectionTextBoxOut = New SeldaRio.Forms.FileNameSelectionTextBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ButtonCreate = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TextBoxProj = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.BackgroundWorkerCreate = New System.ComponentModel.BackgroundWorker()
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ButtonAutoDetect)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.FileNameSelectionTextBoxPrj)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.FileNameSelectionTextBoxBx)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.FileNameSelectionTextBoxGP)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.FileNameSelectionTextBoxSql)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 167)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(638, 187)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Components"
        '
        'ButtonAutoDetect
        '
        Me.ButtonAutoDetect.Location = New System.Drawing.Point(15, 19)
        Me.ButtonAutoDetect.Name = "ButtonAutoDetect"
        Me.ButtonAutoDetect.Size = New System.Drawing.Size(96, 27)
        Me.ButtonAutoDetect.TabIndex = 10
        Me.ButtonAutoDetect.Text = "Auto detect"
        Me.ToolTip1.SetToolTip(Me.ButtonAutoDetect, "Lets you select an folder with all installers in it, and then selects the corresp" &
        "onding installers for you. You can change the selection afterwards")
        Me.ButtonAutoDetect.UseVisualStyleBackColor = True
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(12, 154)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(80, 13)
        Me.Label5.TabIndex = 9
        Me.Label5.Text = "Project Backup"
        '
        'FileNameSelectionTextBoxPrj
        '
        Me.FileNameSelectionTextBoxPrj.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FileNameSelectionTextBoxPrj.DataBindings.Add(New System.Windows.Forms.Binding("FileNameString", My.MySettings.Default, "ProjectFile", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.FileNameSelectionTextBoxPrj.FileFilter = "BatchXpert Project Backup|*.bxbak"
        Me.FileNameSelectionTextBoxPrj.FileNameString = My.MySettings.Default.ProjectFile
        Me.FileNameSelectionTextBoxPrj.InvalidFileNameColor = System.Drawing.Color.Salmon
        Me.FileNameSelectionTextBoxPrj.Location = New System.Drawing.Point(152, 154)
        Me.FileNameSelectionTextBoxPrj.Name = "FileNameSelectionTextBoxPrj"
        Me.FileNameSelectionTextBoxPrj.SelectionType = SeldaRio.Forms.FileNameSelectionTextBox.EnumSelectionType.OpenFileDialog
        Me.FileNameSelectionTextBoxPrj.Size = New System.Drawing.Size(480, 24)
        Me.FileNameSelectionTextBoxPrj.TabIndex = 8
        Me.FileNameSelectionTextBoxPrj.ValidFileNameColor = System.Drawing.Color.LightGreen
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(12, 124)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(99, 13)
        Me.Label4.TabIndex = 7
        Me.Label4.Text = "BatchXpert Installer"
        '
        'FileNameSelectionTextBoxBx
        '
        Me.FileNameSelectionTextBoxBx.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FileNameSelectionTextBoxBx.DataBindings.Add(New System.Windows.Forms.Binding("FileNameString", My.MySettings.Default, "BatchXpertInstaller", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.FileNameSelectionTextBoxBx.FileFilter = "installer|*.exe"
        Me.FileNameSelectionTextBoxBx.FileNameString = My.MySettings.Default.BatchXpertInstaller
        Me.FileNameSelectionTextBoxBx.InvalidFileNameColor = System.Drawing.Color.Salmon
        Me.FileNameSelectionTextBoxBx.Location = New System.Drawing.Point(152, 124)
        Me.FileNameSelectionTextBoxBx.Name = "FileNameSelectionTextBoxBx"
        Me.FileNameSelectionTextBoxBx.SelectionType = SeldaRio.Forms.FileNameSelectionTextBox.EnumSelectionType.OpenFileDialog
        Me.FileNameSelectionTextBoxBx.Size = New System.Drawing.Size(480, 24)
        Me.FileNameSelectionTextBoxBx.TabIndex = 6
        Me.FileNameSelectionTextBoxBx.ValidFileNameColor = System.Drawing.Color.LightGreen
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(12, 94)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(85, 13)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "VisXpert Installer"
        '
        'FileNameSelectionTextBoxGP
        '
        Me.FileNameSelectionTextBoxGP.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FileNameSelectionTextBoxGP.DataBindings.Add(New System.Windows.Forms.Binding("FileNameString", My.MySettings.Default, "GraphPicInstaller", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.FileNameSelectionTextBoxGP.FileFilter = "installer|*.exe"
        Me.FileNameSelectionTextBoxGP.FileNameString = My.MySettings.Default.GraphPicInstaller
        Me.FileNameSelectionTextBoxGP.InvalidFileNameColor = System.Drawing.Color.Salmon
        Me.FileNameSelectionTextBoxGP.Location = New System.Drawing.Point(152, 94)
        Me.FileNameSelectionTextBoxGP.Name = "FileNameSelectionTextBoxGP"
        Me.FileNameSelectionTextBoxGP.SelectionType = SeldaRio.Forms.FileNameSelectionTextBox.EnumSelectionType.OpenFileDialog
        Me.FileNameSelectionTextBoxGP.Size = New System.Drawing.Size(480, 24)
        Me.FileNameSelectionTextBoxGP.TabIndex = 2
        Me.FileNameSelectionTextBoxGP.ValidFileNameColor = System.Drawing.Color.LightGreen
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(12, 64)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(101, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "SQL Server Installer"
        '
        'FileNameSelectionTextBoxSql
        '
        Me.FileNameSelectionTextBoxSql.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FileNameSelectionTextBoxSql.DataBindings.Add(New System.Windows.Forms.Binding("FileNameString", My.MySettings.Default, "SqlInstaller", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.FileNameSelectionTextBoxSql.FileFilter = "installer|*.exe"
        Me.FileNameSelectionTextBoxSql.FileNameString = My.MySettings.Default.SqlInstaller
        Me.FileNameSelectionTextBoxSql.InvalidFileNameColor = System.Drawing.Color.Salmon
        Me.FileNameSelectionTextBoxSql.Location = New System.Drawing.Point(152, 64)
        Me.FileNameSelectionTextBoxSql.Name = "FileNameSelectionTextBoxSql"
        Me.FileNameSelectionTextBoxSql.SelectionType = SeldaRio.Forms.FileNameSelectionTextBox.EnumSelectionType.OpenFileDialog
        Me.FileNameSelectionTextBoxSql.Size = New System.Drawing.Size(480, 24)
        Me.FileNameSelectionTextBoxSql.TabIndex = 0
        Me.FileNameSelectionTextBoxSql.ValidFileNameColor = System.Drawing.Color.LightGreen
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.FileNameSelectionTextBoxOut)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(0, 354)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(638, 63)
        Me.GroupBox2.TabIndex = 2
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Output File"
        '
        'FileNameSelectionTextBoxOut
        '
        Me.FileNameSelectionTextBoxOut.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FileNameSelectionTextBoxOut.FileFilter = "installer|*.exe"
        Me.FileNameSelectionTextBoxOut.FileNameString = "C:\Daten\Project Name Client Installer.exe"
        Me.FileNameSelectionTextBoxOut.InvalidFileNameColor = System.Drawing.Color.Salmon
        Me.FileNameSelectionTextBoxOut.Location = New System.Drawing.Point(6, 19)
        Me.FileNameSelectionTextBoxOut.Name = "FileNameSelectionTextBoxOut"
        Me.FileNameSelectionTextBoxOut.SelectionType = SeldaRio.Forms.FileNameSelectionTextBox.EnumSelectionType.SaveFileDialog
        Me.FileNameSelectionTextBoxOut.Size = New System.Drawing.Size(626, 24)
        Me.FileNameSelectionTextBoxOut.TabIndex = 9
        Me.FileNameSelectionTextBoxOut.ValidFileNameColor = System.Drawing.Color.LightGreen
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ButtonCreate)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 417)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(638, 47)
        Me.Panel1.TabIndex = 3
        '
        'ButtonCreate
        '
        Me.ButtonCreate.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonCreate.Location = New System.Drawing.Point(0, 0)
        Me.ButtonCreate.Name = "ButtonCreate"
        Me.ButtonCreate.Size = New System.Drawing.Size(111, 47)
        Me.ButtonCreate.TabIndex = 2
        Me.ButtonCreate.Text = "Create Installer"
        Me.ButtonCreate.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TextBoxProj)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox3.Location = New System.Drawing.Point(0, 104)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(638, 63)
        Me.GroupBox3.TabIndex = 4
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Settings"
        '
        'TextBoxProj
        '
        Me.TextBoxProj.Location = New System.Drawing.Point(152, 16)
        Me.TextBoxProj.Name = "TextBoxProj"
        Me.TextBoxProj.Size = New System.Drawing.Size(480, 20)
        Me.TextBoxProj.TabIndex = 1
        Me.TextBoxProj.Text = "Project Name"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(12, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(71, 13)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Project Name"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label7)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox4.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(638, 104)
        Me.GroupBox4.TabIndex = 6
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Info"
        '
        'Label7
        '
        Me.Label7.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label7.Location = New System.Drawing.Point(3, 16)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(632, 85)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = resources.GetString("Label7.Text")
        '
        'Main
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(638, 489)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox4)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "Main"
        Me.Text = "Client BatchXpert Installer Crator"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox4.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents ButtonCreate As System.Windows.Forms.Button
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents FileNameSelectionTextBoxPrj As SeldaRio.Forms.FileNameSelectionTextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents FileNameSelectionTextBoxBx As SeldaRio.Forms.FileNameSelectionTextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents FileNameSelectionTextBoxGP As SeldaRio.Forms.FileNameSelectionTextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents FileNameSelectionTextBoxSql As SeldaRio.Forms.FileNameSelectionTextBox
    Friend WithEvents FileNameSelectionTextBoxOut As SeldaRio.Forms.FileNameSelectionTextBox
    Friend WithEvents TextBoxProj As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents BackgroundWorkerCreate As System.ComponentModel.BackgroundWorker
    Friend WithEvents ButtonAutoDetect As System.Windows.Forms.Button
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip

End Class
