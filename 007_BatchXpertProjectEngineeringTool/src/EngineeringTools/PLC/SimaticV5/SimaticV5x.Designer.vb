Namespace EngineeringTools.PLC.SimaticV5
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SimaticV5x
    Inherits EngineeringControlBase

    'UserControl overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(SimaticV5x))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.FlowLayoutPanel1 = New System.Windows.Forms.FlowLayoutPanel()
        Me.ButtonGenerateSymbolic = New System.Windows.Forms.Button()
        Me.ButtonGenerateDB = New System.Windows.Forms.Button()
        Me.ButtonGenerateTransIO = New System.Windows.Forms.Button()
        Me.ButtonGenAlarmGroups = New System.Windows.Forms.Button()
        Me.ButtonHelpAlarm = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.LabelTemplatePath = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ButtonOpenTemplateDir = New System.Windows.Forms.Button()
        Me.ButtonCopyDefTemplates = New System.Windows.Forms.Button()
        Me.ControlModuleList = New ControlModuleList()
        Me.PlcComboBox = New SeldaRio.BatchXpert.Forms.Controls.PlcComboBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.FileNameSelection = New SeldaRio.Forms.FileNameSelectionTextBox()
        Me.SettingsButton = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.FlowLayoutPanel1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.FlowLayoutPanel1)
        Me.GroupBox1.Controls.Add(Me.ControlModuleList)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 28)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(694, 274)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Generate"
        '
        'FlowLayoutPanel1
        '
        Me.FlowLayoutPanel1.Controls.Add(Me.ButtonGenerateSymbolic)
        Me.FlowLayoutPanel1.Controls.Add(Me.ButtonGenerateDB)
        Me.FlowLayoutPanel1.Controls.Add(Me.ButtonGenerateTransIO)
        Me.FlowLayoutPanel1.Controls.Add(Me.ButtonGenAlarmGroups)
        Me.FlowLayoutPanel1.Controls.Add(Me.ButtonHelpAlarm)
        Me.FlowLayoutPanel1.Controls.Add(Me.GroupBox2)
        Me.FlowLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FlowLayoutPanel1.Location = New System.Drawing.Point(264, 16)
        Me.FlowLayoutPanel1.Name = "FlowLayoutPanel1"
        Me.FlowLayoutPanel1.Size = New System.Drawing.Size(427, 255)
        Me.FlowLayoutPanel1.TabIndex = 10
        '
        'ButtonGenerateSymbolic
        '
        Me.ButtonGenerateSymbolic.Location = New System.Drawing.Point(3, 3)
        Me.ButtonGenerateSymbolic.Name = "ButtonGenerateSymbolic"
        Me.ButtonGenerateSymbolic.Size = New System.Drawing.Size(118, 50)
        Me.ButtonGenerateSymbolic.TabIndex = 9
        Me.ButtonGenerateSymbolic.Text = "Generate Symbolic"
        Me.ButtonGenerateSymbolic.UseVisualStyleBackColor = True
        '
        'ButtonGenerateDB
        '
        Me.ButtonGenerateDB.Location = New System.Drawing.Point(127, 3)
        Me.ButtonGenerateDB.Name = "ButtonGenerateDB"
        Me.ButtonGenerateDB.Size = New System.Drawing.Size(118, 50)
        Me.ButtonGenerateDB.TabIndex = 10
        Me.ButtonGenerateDB.Text = "Generate Datablocks"
        Me.ButtonGenerateDB.UseVisualStyleBackColor = True
        '
        'ButtonGenerateTransIO
        '
        Me.ButtonGenerateTransIO.Location = New System.Drawing.Point(251, 3)
        Me.ButtonGenerateTransIO.Name = "ButtonGenerateTransIO"
        Me.ButtonGenerateTransIO.Size = New System.Drawing.Size(118, 50)
        Me.ButtonGenerateTransIO.TabIndex = 11
        Me.ButtonGenerateTransIO.Text = "Generate TransIO Blocks"
        Me.ButtonGenerateTransIO.UseVisualStyleBackColor = True
        '
        'ButtonGenAlarmGroups
        '
        Me.ButtonGenAlarmGroups.Location = New System.Drawing.Point(3, 59)
        Me.ButtonGenAlarmGroups.Name = "ButtonGenAlarmGroups"
        Me.ButtonGenAlarmGroups.Size = New System.Drawing.Size(118, 50)
        Me.ButtonGenAlarmGroups.TabIndex = 13
        Me.ButtonGenAlarmGroups.Text = "Generate Alarm Groups"
        Me.ButtonGenAlarmGroups.UseVisualStyleBackColor = True
        '
        'ButtonHelpAlarm
        '
        Me.ButtonHelpAlarm.Image = CType(resources.GetObject("ButtonHelpAlarm.Image"), System.Drawing.Image)
        Me.ButtonHelpAlarm.Location = New System.Drawing.Point(127, 59)
        Me.ButtonHelpAlarm.Name = "ButtonHelpAlarm"
        Me.ButtonHelpAlarm.Size = New System.Drawing.Size(118, 50)
        Me.ButtonHelpAlarm.TabIndex = 12
        Me.ButtonHelpAlarm.Text = "Help"
        Me.ButtonHelpAlarm.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonHelpAlarm.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.LabelTemplatePath)
        Me.GroupBox2.Controls.Add(Me.Label1)
        Me.GroupBox2.Controls.Add(Me.ButtonOpenTemplateDir)
        Me.GroupBox2.Controls.Add(Me.ButtonCopyDefTemplates)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 115)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(320, 96)
        Me.GroupBox2.TabIndex = 14
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Templates"
        '
        'LabelTemplatePath
        '
        Me.LabelTemplatePath.Location = New System.Drawing.Point(6, 29)
        Me.LabelTemplatePath.Name = "LabelTemplatePath"
        Me.LabelTemplatePath.Size = New System.Drawing.Size(308, 26)
        Me.LabelTemplatePath.TabIndex = 3
        Me.LabelTemplatePath.Text = "C:\ssssss"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(6, 16)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(99, 13)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Template Directory:"
        '
        'ButtonOpenTemplateDir
        '
        Me.ButtonOpenTemplateDir.Location = New System.Drawing.Point(153, 58)
        Me.ButtonOpenTemplateDir.Name = "ButtonOpenTemplateDir"
        Me.ButtonOpenTemplateDir.Size = New System.Drawing.Size(157, 32)
        Me.ButtonOpenTemplateDir.TabIndex = 1
        Me.ButtonOpenTemplateDir.Text = "Open Template Directory"
        Me.ButtonOpenTemplateDir.UseVisualStyleBackColor = True
        '
        'ButtonCopyDefTemplates
        '
        Me.ButtonCopyDefTemplates.Location = New System.Drawing.Point(6, 58)
        Me.ButtonCopyDefTemplates.Name = "ButtonCopyDefTemplates"
        Me.ButtonCopyDefTemplates.Size = New System.Drawing.Size(141, 32)
        Me.ButtonCopyDefTemplates.TabIndex = 0
        Me.ButtonCopyDefTemplates.Text = "Copy Default Templates"
        Me.ButtonCopyDefTemplates.UseVisualStyleBackColor = True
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
        Me.ControlModuleList.Dock = System.Windows.Forms.DockStyle.Left
        Me.ControlModuleList.FCChecked = False
        Me.ControlModuleList.FCVisible = True
        Me.ControlModuleList.Location = New System.Drawing.Point(3, 16)
        Me.ControlModuleList.MatChecked = False
        Me.ControlModuleList.MatVisible = True
        Me.ControlModuleList.MsgChecked = False
        Me.ControlModuleList.MsgVisible = True
        Me.ControlModuleList.Name = "ControlModuleList"
        Me.ControlModuleList.PIDChecked = False
        Me.ControlModuleList.PIDVisible = True
        Me.ControlModuleList.PolygonChecked = False
        Me.ControlModuleList.PolygonVisible = True
        Me.ControlModuleList.Size = New System.Drawing.Size(261, 255)
        Me.ControlModuleList.SwitchChecked = False
        Me.ControlModuleList.SwitchVisible = True
        Me.ControlModuleList.TabIndex = 7
        Me.ControlModuleList.UnitChecked = False
        Me.ControlModuleList.UnitVisible = True
        Me.ControlModuleList.ValXChecked = False
        Me.ControlModuleList.ValXVisible = True
        '
        'PlcComboBox
        '
        Me.PlcComboBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.PlcComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PlcComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.PlcComboBox.FormattingEnabled = True
        Me.PlcComboBox.Items.AddRange(New Object() {"Please Select"})
        Me.PlcComboBox.Location = New System.Drawing.Point(0, 0)
        Me.PlcComboBox.Name = "PlcComboBox"
        Me.PlcComboBox.Size = New System.Drawing.Size(694, 28)
        Me.PlcComboBox.SQL = Nothing
        Me.PlcComboBox.TabIndex = 8
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.FileNameSelection)
        Me.GroupBox3.Controls.Add(Me.SettingsButton)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox3.Location = New System.Drawing.Point(0, 302)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(694, 54)
        Me.GroupBox3.TabIndex = 9
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Settings"
        '
        'FileNameSelection
        '
        Me.FileNameSelection.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FileNameSelection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileNameSelection.FileFilter = Nothing
        Me.FileNameSelection.FileNameString = "C:\Program Files (x86)\Microsoft Visual Studio 10.0\Common7\IDE\"
        Me.FileNameSelection.InvalidFileNameColor = System.Drawing.Color.Salmon
        Me.FileNameSelection.Location = New System.Drawing.Point(115, 16)
        Me.FileNameSelection.Name = "FileNameSelection"
        Me.FileNameSelection.SelectionType = SeldaRio.Forms.FileNameSelectionTextBox.EnumSelectionType.[Select]
        Me.FileNameSelection.Size = New System.Drawing.Size(576, 35)
        Me.FileNameSelection.TabIndex = 7
        Me.FileNameSelection.ValidFileNameColor = System.Drawing.Color.LightGreen
        '
        'SettingsButton
        '
        Me.SettingsButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.SettingsButton.Image = CType(resources.GetObject("SettingsButton.Image"), System.Drawing.Image)
        Me.SettingsButton.Location = New System.Drawing.Point(3, 16)
        Me.SettingsButton.Name = "SettingsButton"
        Me.SettingsButton.Size = New System.Drawing.Size(112, 35)
        Me.SettingsButton.TabIndex = 6
        Me.SettingsButton.Text = "Settings"
        Me.SettingsButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.SettingsButton.UseVisualStyleBackColor = True
        '
        'SimaticV5x
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PlcComboBox)
        Me.Name = "SimaticV5x"
        Me.Size = New System.Drawing.Size(694, 532)
        Me.GroupBox1.ResumeLayout(False)
        Me.FlowLayoutPanel1.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents ControlModuleList As ControlModuleList
    Friend WithEvents PlcComboBox As SeldaRio.BatchXpert.Forms.Controls.PlcComboBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents SettingsButton As Button
    Friend WithEvents FileNameSelection As SeldaRio.Forms.FileNameSelectionTextBox
    Friend WithEvents FlowLayoutPanel1 As FlowLayoutPanel
    Friend WithEvents ButtonGenerateSymbolic As Button
    Friend WithEvents ButtonGenerateDB As Button
    Friend WithEvents ButtonGenerateTransIO As Button
    Friend WithEvents ButtonHelpAlarm As Button
    Friend WithEvents ButtonGenAlarmGroups As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents ButtonOpenTemplateDir As Button
    Friend WithEvents ButtonCopyDefTemplates As Button
    Friend WithEvents LabelTemplatePath As Label
    Friend WithEvents Label1 As Label
End Class
End Namespace
