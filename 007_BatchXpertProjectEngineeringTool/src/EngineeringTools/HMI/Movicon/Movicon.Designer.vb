Namespace EngineeringTools.HMI.Movicon
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Movicon
    Inherits BatchXpert_Project_Engineering_Tool.EngineeringControlBase

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Movicon))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.ControlModuleList = New BatchXpert_Project_Engineering_Tool.ControlModuleList()
        Me.ProcessModuleList = New BatchXpert_Project_Engineering_Tool.ProcessModuleList()
        Me.PlcComboBox = New SeldaRio.BatchXpert.Forms.Controls.PlcComboBox()
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.AlarmMessageSettingsButton = New System.Windows.Forms.Button()
        Me.ButtonGeneratePMTextList = New System.Windows.Forms.Button()
        Me.ButtonGenerateCMTextList = New System.Windows.Forms.Button()
        Me.ButtonGenerateAlarmLists = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TextBoxFileName = New System.Windows.Forms.TextBox()
        Me.ButtonFileName = New System.Windows.Forms.Button()
        Me.ArrowShape2 = New SeldaRio.Forms.ArrowShape()
        Me.ArrowShape1 = New SeldaRio.Forms.ArrowShape()
        Me.ButtonHelpAlarm = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.SplitContainer1)
        Me.GroupBox1.Controls.Add(Me.PlcComboBox)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(573, 230)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Generate Textlists and Alarmlists"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 44)
        Me.SplitContainer1.Name = "SplitContainer1"
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.ControlModuleList)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.ProcessModuleList)
        Me.SplitContainer1.Size = New System.Drawing.Size(567, 183)
        Me.SplitContainer1.SplitterDistance = 263
        Me.SplitContainer1.TabIndex = 10
        '
        'ControlModuleList
        '
        Me.ControlModuleList.ActChecked = False
        Me.ControlModuleList.ActVisible = True
        Me.ControlModuleList.AInChecked = False
        Me.ControlModuleList.AInVisible = True
        Me.ControlModuleList.CntChecked = False
        Me.ControlModuleList.CntVisible = True
        Me.ControlModuleList.DInChecked = False
        Me.ControlModuleList.DInVisible = True
        Me.ControlModuleList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ControlModuleList.Location = New System.Drawing.Point(0, 0)
        Me.ControlModuleList.MsgChecked = False
        Me.ControlModuleList.MsgVisible = True
        Me.ControlModuleList.Name = "ControlModuleList"
        Me.ControlModuleList.PIDChecked = False
        Me.ControlModuleList.PIDVisible = True
        Me.ControlModuleList.Size = New System.Drawing.Size(263, 183)
        Me.ControlModuleList.SwitchChecked = False
        Me.ControlModuleList.SwitchVisible = True
        Me.ControlModuleList.TabIndex = 8
        Me.ControlModuleList.UnitChecked = False
        Me.ControlModuleList.UnitVisible = True
        Me.ControlModuleList.ValXChecked = False
        Me.ControlModuleList.ValXVisible = False
        '
        'ProcessModuleList
        '
        Me.ProcessModuleList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ProcessModuleList.Location = New System.Drawing.Point(0, 0)
        Me.ProcessModuleList.Name = "ProcessModuleList"
        Me.ProcessModuleList.ParametersChecked = False
        Me.ProcessModuleList.PhasesChecked = False
        Me.ProcessModuleList.RecipesChecked = False
        Me.ProcessModuleList.Size = New System.Drawing.Size(300, 183)
        Me.ProcessModuleList.TabIndex = 9
        '
        'PlcComboBox
        '
        Me.PlcComboBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.PlcComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PlcComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PlcComboBox.FormattingEnabled = True
        Me.PlcComboBox.Location = New System.Drawing.Point(3, 16)
        Me.PlcComboBox.Name = "PlcComboBox"
        Me.PlcComboBox.Size = New System.Drawing.Size(567, 28)
        Me.PlcComboBox.SQL = Nothing
        Me.PlcComboBox.TabIndex = 7
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.ButtonHelpAlarm)
        Me.GroupBox4.Controls.Add(Me.AlarmMessageSettingsButton)
        Me.GroupBox4.Controls.Add(Me.ButtonGeneratePMTextList)
        Me.GroupBox4.Controls.Add(Me.ButtonGenerateCMTextList)
        Me.GroupBox4.Controls.Add(Me.ButtonGenerateAlarmLists)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(0, 332)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(573, 65)
        Me.GroupBox4.TabIndex = 9
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Generate"
        '
        'AlarmMessageSettingsButton
        '
        Me.AlarmMessageSettingsButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.AlarmMessageSettingsButton.Image = CType(resources.GetObject("AlarmMessageSettingsButton.Image"), System.Drawing.Image)
        Me.AlarmMessageSettingsButton.Location = New System.Drawing.Point(341, 16)
        Me.AlarmMessageSettingsButton.Name = "AlarmMessageSettingsButton"
        Me.AlarmMessageSettingsButton.Size = New System.Drawing.Size(112, 46)
        Me.AlarmMessageSettingsButton.TabIndex = 7
        Me.AlarmMessageSettingsButton.Text = "Settings"
        Me.AlarmMessageSettingsButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.AlarmMessageSettingsButton.UseVisualStyleBackColor = True
        '
        'ButtonGeneratePMTextList
        '
        Me.ButtonGeneratePMTextList.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonGeneratePMTextList.Location = New System.Drawing.Point(235, 16)
        Me.ButtonGeneratePMTextList.Name = "ButtonGeneratePMTextList"
        Me.ButtonGeneratePMTextList.Size = New System.Drawing.Size(106, 46)
        Me.ButtonGeneratePMTextList.TabIndex = 8
        Me.ButtonGeneratePMTextList.Text = "Generate Process TextList"
        Me.ButtonGeneratePMTextList.UseVisualStyleBackColor = True
        '
        'ButtonGenerateCMTextList
        '
        Me.ButtonGenerateCMTextList.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonGenerateCMTextList.Location = New System.Drawing.Point(120, 16)
        Me.ButtonGenerateCMTextList.Name = "ButtonGenerateCMTextList"
        Me.ButtonGenerateCMTextList.Size = New System.Drawing.Size(115, 46)
        Me.ButtonGenerateCMTextList.TabIndex = 6
        Me.ButtonGenerateCMTextList.Text = "Generate Control Module TextList"
        Me.ButtonGenerateCMTextList.UseVisualStyleBackColor = True
        '
        'ButtonGenerateAlarmLists
        '
        Me.ButtonGenerateAlarmLists.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonGenerateAlarmLists.Location = New System.Drawing.Point(3, 16)
        Me.ButtonGenerateAlarmLists.Name = "ButtonGenerateAlarmLists"
        Me.ButtonGenerateAlarmLists.Size = New System.Drawing.Size(117, 46)
        Me.ButtonGenerateAlarmLists.TabIndex = 3
        Me.ButtonGenerateAlarmLists.Text = "Generate Alarmlists"
        Me.ButtonGenerateAlarmLists.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.AutoSize = True
        Me.GroupBox2.Controls.Add(Me.TextBoxFileName)
        Me.GroupBox2.Controls.Add(Me.ButtonFileName)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(0, 258)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(573, 46)
        Me.GroupBox2.TabIndex = 8
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Selected file"
        '
        'TextBoxFileName
        '
        Me.TextBoxFileName.BackColor = System.Drawing.Color.Salmon
        Me.TextBoxFileName.Dock = System.Windows.Forms.DockStyle.Top
        Me.TextBoxFileName.Location = New System.Drawing.Point(3, 16)
        Me.TextBoxFileName.Multiline = True
        Me.TextBoxFileName.Name = "TextBoxFileName"
        Me.TextBoxFileName.Size = New System.Drawing.Size(457, 27)
        Me.TextBoxFileName.TabIndex = 0
        '
        'ButtonFileName
        '
        Me.ButtonFileName.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonFileName.Image = CType(resources.GetObject("ButtonFileName.Image"), System.Drawing.Image)
        Me.ButtonFileName.Location = New System.Drawing.Point(460, 16)
        Me.ButtonFileName.Name = "ButtonFileName"
        Me.ButtonFileName.Size = New System.Drawing.Size(110, 27)
        Me.ButtonFileName.TabIndex = 1
        Me.ButtonFileName.Text = "Browse file"
        Me.ButtonFileName.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonFileName.UseVisualStyleBackColor = True
        '
        'ArrowShape2
        '
        Me.ArrowShape2.ArrowDirection = System.Windows.Forms.ArrowDirection.Down
        Me.ArrowShape2.ArrowHeadSize = 10
        Me.ArrowShape2.BackColor = System.Drawing.Color.Transparent
        Me.ArrowShape2.Dock = System.Windows.Forms.DockStyle.Top
        Me.ArrowShape2.LineWidth = 5
        Me.ArrowShape2.Location = New System.Drawing.Point(0, 230)
        Me.ArrowShape2.Name = "ArrowShape2"
        Me.ArrowShape2.Size = New System.Drawing.Size(573, 28)
        Me.ArrowShape2.TabIndex = 10
        '
        'ArrowShape1
        '
        Me.ArrowShape1.ArrowDirection = System.Windows.Forms.ArrowDirection.Down
        Me.ArrowShape1.ArrowHeadSize = 10
        Me.ArrowShape1.BackColor = System.Drawing.Color.Transparent
        Me.ArrowShape1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ArrowShape1.LineWidth = 5
        Me.ArrowShape1.Location = New System.Drawing.Point(0, 304)
        Me.ArrowShape1.Name = "ArrowShape1"
        Me.ArrowShape1.Size = New System.Drawing.Size(573, 28)
        Me.ArrowShape1.TabIndex = 11
        '
        'ButtonHelpAlarm
        '
        Me.ButtonHelpAlarm.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonHelpAlarm.Image = CType(resources.GetObject("ButtonHelpAlarm.Image"), System.Drawing.Image)
        Me.ButtonHelpAlarm.Location = New System.Drawing.Point(453, 16)
        Me.ButtonHelpAlarm.Name = "ButtonHelpAlarm"
        Me.ButtonHelpAlarm.Size = New System.Drawing.Size(112, 46)
        Me.ButtonHelpAlarm.TabIndex = 9
        Me.ButtonHelpAlarm.Text = "Help"
        Me.ButtonHelpAlarm.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonHelpAlarm.UseVisualStyleBackColor = True
        '
        'Movicon
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.ArrowShape1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.ArrowShape2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "Movicon"
        Me.Size = New System.Drawing.Size(573, 469)
        Me.GroupBox1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PlcComboBox As SeldaRio.BatchXpert.Forms.Controls.PlcComboBox
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonGenerateAlarmLists As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxFileName As System.Windows.Forms.TextBox
    Friend WithEvents ButtonFileName As System.Windows.Forms.Button
    Friend WithEvents ArrowShape2 As SeldaRio.Forms.ArrowShape
    Friend WithEvents ArrowShape1 As SeldaRio.Forms.ArrowShape
    Friend WithEvents AlarmMessageSettingsButton As System.Windows.Forms.Button
    Friend WithEvents ButtonGenerateCMTextList As System.Windows.Forms.Button
    Friend WithEvents ControlModuleList As BatchXpert_Project_Engineering_Tool.ControlModuleList
    Friend WithEvents SplitContainer1 As SplitContainer
    Friend WithEvents ProcessModuleList As ProcessModuleList
    Friend WithEvents ButtonGeneratePMTextList As Button
    Friend WithEvents ButtonHelpAlarm As Button
End Class
End Namespace
