Namespace EngineeringTools.Database
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseOperations
    Inherits EngineeringControlBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatabaseOperations))
        Me.ImageListControlModules = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ButtonConfigBackup = New System.Windows.Forms.Button()
        Me.ButtonDeleteAllProcessModules = New System.Windows.Forms.Button()
        Me.PlcComboBoxCM = New SeldaRio.BatchXpert.Forms.Controls.PlcComboBox()
        Me.ButtonDeleteCM = New System.Windows.Forms.Button()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ButtonBDEBackup = New System.Windows.Forms.Button()
        Me.ButtonDeleteAllBatches = New System.Windows.Forms.Button()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ButtonTraceData = New System.Windows.Forms.Button()
        Me.ButtonCreateBDE = New System.Windows.Forms.Button()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageListControlModules
        '
        Me.ImageListControlModules.ImageStream = CType(resources.GetObject("ImageListControlModules.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListControlModules.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListControlModules.Images.SetKeyName(0, "Control modules")
        Me.ImageListControlModules.Images.SetKeyName(1, "Actuators")
        Me.ImageListControlModules.Images.SetKeyName(2, "Analog Inputs")
        Me.ImageListControlModules.Images.SetKeyName(3, "Counters")
        Me.ImageListControlModules.Images.SetKeyName(4, "Digital Inputs")
        Me.ImageListControlModules.Images.SetKeyName(5, "Messages")
        Me.ImageListControlModules.Images.SetKeyName(6, "Polygon Tables")
        Me.ImageListControlModules.Images.SetKeyName(7, "Regulators")
        Me.ImageListControlModules.Images.SetKeyName(8, "Switches")
        Me.ImageListControlModules.Images.SetKeyName(9, "Units")
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ButtonConfigBackup)
        Me.GroupBox2.Controls.Add(Me.ButtonDeleteAllProcessModules)
        Me.GroupBox2.Controls.Add(Me.PlcComboBoxCM)
        Me.GroupBox2.Controls.Add(Me.ButtonDeleteCM)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(726, 107)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Configuration Data Functions"
        '
        'ButtonConfigBackup
        '
        Me.ButtonConfigBackup.Location = New System.Drawing.Point(330, 19)
        Me.ButtonConfigBackup.Name = "ButtonConfigBackup"
        Me.ButtonConfigBackup.Size = New System.Drawing.Size(156, 78)
        Me.ButtonConfigBackup.TabIndex = 3
        Me.ButtonConfigBackup.Text = "Make Backup"
        Me.ButtonConfigBackup.UseVisualStyleBackColor = True
        '
        'ButtonDeleteAllProcessModules
        '
        Me.ButtonDeleteAllProcessModules.Location = New System.Drawing.Point(168, 19)
        Me.ButtonDeleteAllProcessModules.Name = "ButtonDeleteAllProcessModules"
        Me.ButtonDeleteAllProcessModules.Size = New System.Drawing.Size(156, 78)
        Me.ButtonDeleteAllProcessModules.TabIndex = 2
        Me.ButtonDeleteAllProcessModules.Text = "Delete all Process modules for ALL PLCs"
        Me.ButtonDeleteAllProcessModules.UseVisualStyleBackColor = True
        '
        'PlcComboBoxCM
        '
        Me.PlcComboBoxCM.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PlcComboBoxCM.FormattingEnabled = True
        Me.PlcComboBoxCM.Location = New System.Drawing.Point(6, 19)
        Me.PlcComboBoxCM.Name = "PlcComboBoxCM"
        Me.PlcComboBoxCM.Size = New System.Drawing.Size(156, 21)
        Me.PlcComboBoxCM.SQL = Nothing
        Me.PlcComboBoxCM.TabIndex = 1
        '
        'ButtonDeleteCM
        '
        Me.ButtonDeleteCM.Location = New System.Drawing.Point(6, 43)
        Me.ButtonDeleteCM.Name = "ButtonDeleteCM"
        Me.ButtonDeleteCM.Size = New System.Drawing.Size(156, 54)
        Me.ButtonDeleteCM.TabIndex = 0
        Me.ButtonDeleteCM.Text = "Delete ALL control modules from selected PLC"
        Me.ButtonDeleteCM.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ButtonBDEBackup)
        Me.GroupBox3.Controls.Add(Me.ButtonDeleteAllBatches)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox3.Location = New System.Drawing.Point(0, 107)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(726, 107)
        Me.GroupBox3.TabIndex = 2
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Historical Data Functions"
        '
        'ButtonBDEBackup
        '
        Me.ButtonBDEBackup.Location = New System.Drawing.Point(330, 23)
        Me.ButtonBDEBackup.Name = "ButtonBDEBackup"
        Me.ButtonBDEBackup.Size = New System.Drawing.Size(156, 78)
        Me.ButtonBDEBackup.TabIndex = 6
        Me.ButtonBDEBackup.Text = "Make Backup"
        Me.ButtonBDEBackup.UseVisualStyleBackColor = True
        '
        'ButtonDeleteAllBatches
        '
        Me.ButtonDeleteAllBatches.Location = New System.Drawing.Point(168, 23)
        Me.ButtonDeleteAllBatches.Name = "ButtonDeleteAllBatches"
        Me.ButtonDeleteAllBatches.Size = New System.Drawing.Size(156, 78)
        Me.ButtonDeleteAllBatches.TabIndex = 3
        Me.ButtonDeleteAllBatches.Text = "Delete ALL historical Batch Data"
        Me.ButtonDeleteAllBatches.UseVisualStyleBackColor = True
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ButtonCreateBDE)
        Me.GroupBox1.Controls.Add(Me.ButtonTraceData)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 214)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(726, 107)
        Me.GroupBox1.TabIndex = 3
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Create Test Data"
        '
        'ButtonTraceData
        '
        Me.ButtonTraceData.Location = New System.Drawing.Point(168, 23)
        Me.ButtonTraceData.Name = "ButtonTraceData"
        Me.ButtonTraceData.Size = New System.Drawing.Size(156, 78)
        Me.ButtonTraceData.TabIndex = 3
        Me.ButtonTraceData.Text = "Create Batch Tracing Data"
        Me.ButtonTraceData.UseVisualStyleBackColor = True
        '
        'ButtonCreateBDE
        '
        Me.ButtonCreateBDE.Location = New System.Drawing.Point(6, 23)
        Me.ButtonCreateBDE.Name = "ButtonCreateBDE"
        Me.ButtonCreateBDE.Size = New System.Drawing.Size(156, 78)
        Me.ButtonCreateBDE.TabIndex = 4
        Me.ButtonCreateBDE.Text = "Create BDE Data"
        Me.ButtonCreateBDE.UseVisualStyleBackColor = True
        '
        'DatabaseOperations
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox2)
        Me.Name = "DatabaseOperations"
        Me.Size = New System.Drawing.Size(726, 676)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ImageListControlModules As ImageList
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents ButtonDeleteAllProcessModules As Button
    Friend WithEvents PlcComboBoxCM As SeldaRio.BatchXpert.Forms.Controls.PlcComboBox
    Friend WithEvents ButtonDeleteCM As Button
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents ButtonDeleteAllBatches As Button
    Friend WithEvents ButtonConfigBackup As Button
    Friend WithEvents ButtonBDEBackup As Button
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents ButtonTraceData As Button
    Friend WithEvents ButtonCreateBDE As Button
End Class
End Namespace
