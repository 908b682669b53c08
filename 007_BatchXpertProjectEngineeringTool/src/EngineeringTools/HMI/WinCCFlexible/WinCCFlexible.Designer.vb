Namespace EngineeringTools.HMI.WinCCFlexible
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WinCCFlexible
    Inherits BatchXpert_Project_Engineering_Tool.EngineeringControlBase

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(WinCCFlexible))
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.SplitContainer2 = New System.Windows.Forms.SplitContainer()
        Me.ControlModuleList = New BatchXpert_Project_Engineering_Tool.ControlModuleList()
        Me.ProcessModuleList = New BatchXpert_Project_Engineering_Tool.ProcessModuleList()
        Me.PlcComboBox = New SeldaRio.BatchXpert.Forms.Controls.PlcComboBox()
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ButtonGenerateAlarmList = New System.Windows.Forms.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TextBoxFileName = New System.Windows.Forms.TextBox()
        Me.ButtonFileName = New System.Windows.Forms.Button()
        Me.ArrowShape2 = New SeldaRio.Forms.ArrowShape()
        Me.ArrowShape1 = New SeldaRio.Forms.ArrowShape()
        Me.ButtonGenerateTextList = New System.Windows.Forms.Button()
        Me.AlarmMessageSettingsButton = New System.Windows.Forms.Button()
        Me.GroupBox1.SuspendLayout()
        Me.SplitContainer2.Panel1.SuspendLayout()
        Me.SplitContainer2.Panel2.SuspendLayout()
        Me.SplitContainer2.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.SplitContainer2)
        Me.GroupBox1.Controls.Add(Me.PlcComboBox)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(573, 223)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Select Modules to Generate from"
        '
        'SplitContainer2
        '
        Me.SplitContainer2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer2.Location = New System.Drawing.Point(3, 44)
        Me.SplitContainer2.Name = "SplitContainer2"
        '
        'SplitContainer2.Panel1
        '
        Me.SplitContainer2.Panel1.Controls.Add(Me.ControlModuleList)
        '
        'SplitContainer2.Panel2
        '
        Me.SplitContainer2.Panel2.Controls.Add(Me.ProcessModuleList)
        Me.SplitContainer2.Size = New System.Drawing.Size(567, 176)
        Me.SplitContainer2.SplitterDistance = 259
        Me.SplitContainer2.TabIndex = 0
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
        Me.ControlModuleList.MsgVisible = False
        Me.ControlModuleList.Name = "ControlModuleList"
        Me.ControlModuleList.PIDChecked = False
        Me.ControlModuleList.PIDVisible = True
        Me.ControlModuleList.Size = New System.Drawing.Size(259, 176)
        Me.ControlModuleList.SwitchChecked = False
        Me.ControlModuleList.SwitchVisible = False
        Me.ControlModuleList.TabIndex = 7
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
        Me.ProcessModuleList.Size = New System.Drawing.Size(304, 176)
        Me.ProcessModuleList.TabIndex = 6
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
        Me.GroupBox4.Controls.Add(Me.AlarmMessageSettingsButton)
        Me.GroupBox4.Controls.Add(Me.ButtonGenerateTextList)
        Me.GroupBox4.Controls.Add(Me.ButtonGenerateAlarmList)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(0, 325)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(573, 65)
        Me.GroupBox4.TabIndex = 7
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Generate"
        '
        'ButtonGenerateAlarmList
        '
        Me.ButtonGenerateAlarmList.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonGenerateAlarmList.Location = New System.Drawing.Point(3, 16)
        Me.ButtonGenerateAlarmList.Name = "ButtonGenerateAlarmList"
        Me.ButtonGenerateAlarmList.Size = New System.Drawing.Size(141, 46)
        Me.ButtonGenerateAlarmList.TabIndex = 3
        Me.ButtonGenerateAlarmList.Text = "Generate Alarmlists"
        Me.ButtonGenerateAlarmList.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.AutoSize = True
        Me.GroupBox2.Controls.Add(Me.TextBoxFileName)
        Me.GroupBox2.Controls.Add(Me.ButtonFileName)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(0, 251)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(573, 46)
        Me.GroupBox2.TabIndex = 6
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
        Me.ArrowShape2.Location = New System.Drawing.Point(0, 297)
        Me.ArrowShape2.Name = "ArrowShape2"
        Me.ArrowShape2.Size = New System.Drawing.Size(573, 28)
        Me.ArrowShape2.TabIndex = 8
        '
        'ArrowShape1
        '
        Me.ArrowShape1.ArrowDirection = System.Windows.Forms.ArrowDirection.Down
        Me.ArrowShape1.ArrowHeadSize = 10
        Me.ArrowShape1.BackColor = System.Drawing.Color.Transparent
        Me.ArrowShape1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ArrowShape1.LineWidth = 5
        Me.ArrowShape1.Location = New System.Drawing.Point(0, 223)
        Me.ArrowShape1.Name = "ArrowShape1"
        Me.ArrowShape1.Size = New System.Drawing.Size(573, 28)
        Me.ArrowShape1.TabIndex = 9
        '
        'ButtonGenerateTextList
        '
        Me.ButtonGenerateTextList.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonGenerateTextList.Location = New System.Drawing.Point(144, 16)
        Me.ButtonGenerateTextList.Name = "ButtonGenerateTextList"
        Me.ButtonGenerateTextList.Size = New System.Drawing.Size(141, 46)
        Me.ButtonGenerateTextList.TabIndex = 4
        Me.ButtonGenerateTextList.Text = "Generate TextList"
        Me.ButtonGenerateTextList.UseVisualStyleBackColor = True
        '
        'AlarmMessageSettingsButton
        '
        Me.AlarmMessageSettingsButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.AlarmMessageSettingsButton.Image = CType(resources.GetObject("AlarmMessageSettingsButton.Image"), System.Drawing.Image)
        Me.AlarmMessageSettingsButton.Location = New System.Drawing.Point(285, 16)
        Me.AlarmMessageSettingsButton.Name = "AlarmMessageSettingsButton"
        Me.AlarmMessageSettingsButton.Size = New System.Drawing.Size(112, 46)
        Me.AlarmMessageSettingsButton.TabIndex = 5
        Me.AlarmMessageSettingsButton.Text = "Settings"
        Me.AlarmMessageSettingsButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.AlarmMessageSettingsButton.UseVisualStyleBackColor = True
        '
        'WinCCFlexible
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.ArrowShape2)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.ArrowShape1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Name = "WinCCFlexible"
        Me.Size = New System.Drawing.Size(573, 469)
        Me.GroupBox1.ResumeLayout(False)
        Me.SplitContainer2.Panel1.ResumeLayout(False)
        Me.SplitContainer2.Panel2.ResumeLayout(False)
        Me.SplitContainer2.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents PlcComboBox As SeldaRio.BatchXpert.Forms.Controls.PlcComboBox
    Friend WithEvents SplitContainer2 As System.Windows.Forms.SplitContainer
    Friend WithEvents ControlModuleList As ControlModuleList
    Friend WithEvents ProcessModuleList As ProcessModuleList
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonGenerateAlarmList As System.Windows.Forms.Button
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxFileName As System.Windows.Forms.TextBox
    Friend WithEvents ButtonFileName As System.Windows.Forms.Button
    Friend WithEvents ArrowShape2 As SeldaRio.Forms.ArrowShape
    Friend WithEvents ArrowShape1 As SeldaRio.Forms.ArrowShape
    Friend WithEvents ButtonGenerateTextList As System.Windows.Forms.Button
    Friend WithEvents AlarmMessageSettingsButton As System.Windows.Forms.Button
End Class
End Namespace
