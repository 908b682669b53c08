<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LogView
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(LogView))
        Me.FileNameSelectionTextBox = New SeldaRio.Forms.FileNameSelectionTextBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.TreeViewLogFiles = New System.Windows.Forms.TreeView()
        Me.LogFileView = New Log_file_viewer.LogFileView()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonGroup = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButtonMonitor = New System.Windows.Forms.ToolStripButton()
        Me.StayBottomToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolStripButtonAbout = New System.Windows.Forms.ToolStripButton()
        CType(Me.SplitContainer1,System.ComponentModel.ISupportInitialize).BeginInit
        Me.SplitContainer1.Panel1.SuspendLayout
        Me.SplitContainer1.Panel2.SuspendLayout
        Me.SplitContainer1.SuspendLayout
        Me.Panel1.SuspendLayout
        Me.ToolStrip1.SuspendLayout
        Me.SuspendLayout
        '
        'FileNameSelectionTextBox
        '
        Me.FileNameSelectionTextBox.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FileNameSelectionTextBox.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileNameSelectionTextBox.FileFilter = Nothing
        Me.FileNameSelectionTextBox.FileNameString = "C:\Daten\Logs\"
        Me.FileNameSelectionTextBox.InvalidFileNameColor = System.Drawing.Color.Salmon
        Me.FileNameSelectionTextBox.Location = New System.Drawing.Point(0, 0)
        Me.FileNameSelectionTextBox.Name = "FileNameSelectionTextBox"
        Me.FileNameSelectionTextBox.SelectionType = SeldaRio.Forms.FileNameSelectionTextBox.EnumSelectionType.DirectoryName
        Me.FileNameSelectionTextBox.Size = New System.Drawing.Size(905, 25)
        Me.FileNameSelectionTextBox.TabIndex = 0
        Me.FileNameSelectionTextBox.ValidFileNameColor = System.Drawing.Color.LightGreen
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 50)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.TreeViewLogFiles)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.LogFileView)
        Me.SplitContainer1.Size = New System.Drawing.Size(905, 353)
        Me.SplitContainer1.SplitterDistance = 301
        Me.SplitContainer1.TabIndex = 1
        '
        'TreeViewLogFiles
        '
        Me.TreeViewLogFiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TreeViewLogFiles.HideSelection = false
        Me.TreeViewLogFiles.Location = New System.Drawing.Point(0, 0)
        Me.TreeViewLogFiles.Name = "TreeViewLogFiles"
        Me.TreeViewLogFiles.Size = New System.Drawing.Size(301, 353)
        Me.TreeViewLogFiles.TabIndex = 1
        '
        'LogFileView
        '
        Me.LogFileView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LogFileView.GroupByApplicationRun = true
        Me.LogFileView.Location = New System.Drawing.Point(0, 0)
        Me.LogFileView.LogFile = Nothing
        Me.LogFileView.MonitorFile = true
        Me.LogFileView.Name = "LogFileView"
        Me.LogFileView.Size = New System.Drawing.Size(600, 353)
        Me.LogFileView.StayOnBottom = true
        Me.LogFileView.TabIndex = 0
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.FileNameSelectionTextBox)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 25)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(905, 25)
        Me.Panel1.TabIndex = 1
        '
        'ToolStrip1
        '
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonGroup, Me.ToolStripButtonMonitor, Me.StayBottomToolStripButton, Me.ToolStripSeparator1, Me.ToolStripButtonAbout})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(905, 25)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'ToolStripButtonGroup
        '
        Me.ToolStripButtonGroup.CheckOnClick = true
        Me.ToolStripButtonGroup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonGroup.Image = CType(resources.GetObject("ToolStripButtonGroup.Image"),System.Drawing.Image)
        Me.ToolStripButtonGroup.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonGroup.Name = "ToolStripButtonGroup"
        Me.ToolStripButtonGroup.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonGroup.Text = "Group Items"
        '
        'ToolStripButtonMonitor
        '
        Me.ToolStripButtonMonitor.CheckOnClick = true
        Me.ToolStripButtonMonitor.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonMonitor.Image = CType(resources.GetObject("ToolStripButtonMonitor.Image"),System.Drawing.Image)
        Me.ToolStripButtonMonitor.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonMonitor.Name = "ToolStripButtonMonitor"
        Me.ToolStripButtonMonitor.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonMonitor.Text = "Monitor Log file"
        '
        'StayBottomToolStripButton
        '
        Me.StayBottomToolStripButton.CheckOnClick = true
        Me.StayBottomToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.StayBottomToolStripButton.Image = CType(resources.GetObject("StayBottomToolStripButton.Image"),System.Drawing.Image)
        Me.StayBottomToolStripButton.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.StayBottomToolStripButton.Name = "StayBottomToolStripButton"
        Me.StayBottomToolStripButton.Size = New System.Drawing.Size(23, 22)
        Me.StayBottomToolStripButton.Text = "Stay on Bottom"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'ToolStripButtonAbout
        '
        Me.ToolStripButtonAbout.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonAbout.Image = CType(resources.GetObject("ToolStripButtonAbout.Image"),System.Drawing.Image)
        Me.ToolStripButtonAbout.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonAbout.Name = "ToolStripButtonAbout"
        Me.ToolStripButtonAbout.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonAbout.Text = "ToolStripButton3"
        '
        'LogView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6!, 13!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(905, 403)
        Me.Controls.Add(Me.SplitContainer1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.Icon = CType(resources.GetObject("$this.Icon"),System.Drawing.Icon)
        Me.Name = "LogView"
        Me.Text = "Log File Viewer"
        Me.SplitContainer1.Panel1.ResumeLayout(false)
        Me.SplitContainer1.Panel2.ResumeLayout(false)
        CType(Me.SplitContainer1,System.ComponentModel.ISupportInitialize).EndInit
        Me.SplitContainer1.ResumeLayout(false)
        Me.Panel1.ResumeLayout(false)
        Me.ToolStrip1.ResumeLayout(false)
        Me.ToolStrip1.PerformLayout
        Me.ResumeLayout(false)
        Me.PerformLayout

End Sub

	Friend WithEvents FileNameSelectionTextBox As SeldaRio.Forms.FileNameSelectionTextBox
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents LogFileView As Log_file_viewer.LogFileView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents TreeViewLogFiles As System.Windows.Forms.TreeView
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonGroup As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButtonMonitor As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripButtonAbout As System.Windows.Forms.ToolStripButton
    Friend WithEvents StayBottomToolStripButton As System.Windows.Forms.ToolStripButton
End Class
