Namespace EngineeringTools.HMI.GraphPic8
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class GraphPic8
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GraphPic8))
        Me.FolderBrowserDialog = New System.Windows.Forms.FolderBrowserDialog()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ButtonHelpTrend = New System.Windows.Forms.Button()
        Me.TrendConfigSettingsButton = New System.Windows.Forms.Button()
        Me.TrendButtonGenerate = New System.Windows.Forms.Button()
        Me.ArrowShape3 = New SeldaRio.Forms.ArrowShape()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.TrendControlModuleList = New BatchXpert_Project_Engineering_Tool.ControlModuleList()
        Me.TrendPlcComboBox = New SeldaRio.BatchXpert.Forms.Controls.PlcComboBox()
        Me.ArrowShape4 = New SeldaRio.Forms.ArrowShape()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.TrendTextBoxExistingConfigFile = New System.Windows.Forms.TextBox()
        Me.TrendButtonExistingConfigFile = New System.Windows.Forms.Button()
        Me.ArrowShape2 = New SeldaRio.Forms.ArrowShape()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TextBoxOutputDir = New System.Windows.Forms.TextBox()
        Me.ButtonSelectOutputDir = New System.Windows.Forms.Button()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ButtonHelpTrend)
        Me.GroupBox3.Controls.Add(Me.TrendConfigSettingsButton)
        Me.GroupBox3.Controls.Add(Me.TrendButtonGenerate)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(0, 332)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(573, 65)
        Me.GroupBox3.TabIndex = 15
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Generate"
        '
        'ButtonHelpTrend
        '
        Me.ButtonHelpTrend.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonHelpTrend.Image = CType(resources.GetObject("ButtonHelpTrend.Image"), System.Drawing.Image)
        Me.ButtonHelpTrend.Location = New System.Drawing.Point(325, 16)
        Me.ButtonHelpTrend.Name = "ButtonHelpTrend"
        Me.ButtonHelpTrend.Size = New System.Drawing.Size(112, 46)
        Me.ButtonHelpTrend.TabIndex = 6
        Me.ButtonHelpTrend.Text = "Help"
        Me.ButtonHelpTrend.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonHelpTrend.UseVisualStyleBackColor = True
        '
        'TrendConfigSettingsButton
        '
        Me.TrendConfigSettingsButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.TrendConfigSettingsButton.Image = CType(resources.GetObject("TrendConfigSettingsButton.Image"), System.Drawing.Image)
        Me.TrendConfigSettingsButton.Location = New System.Drawing.Point(213, 16)
        Me.TrendConfigSettingsButton.Name = "TrendConfigSettingsButton"
        Me.TrendConfigSettingsButton.Size = New System.Drawing.Size(112, 46)
        Me.TrendConfigSettingsButton.TabIndex = 5
        Me.TrendConfigSettingsButton.Text = "Settings"
        Me.TrendConfigSettingsButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.TrendConfigSettingsButton.UseVisualStyleBackColor = True
        '
        'TrendButtonGenerate
        '
        Me.TrendButtonGenerate.Dock = System.Windows.Forms.DockStyle.Left
        Me.TrendButtonGenerate.Location = New System.Drawing.Point(3, 16)
        Me.TrendButtonGenerate.Name = "TrendButtonGenerate"
        Me.TrendButtonGenerate.Size = New System.Drawing.Size(210, 46)
        Me.TrendButtonGenerate.TabIndex = 3
        Me.TrendButtonGenerate.Text = "Generate Trend Configurations"
        Me.TrendButtonGenerate.UseVisualStyleBackColor = True
        '
        'ArrowShape3
        '
        Me.ArrowShape3.ArrowDirection = System.Windows.Forms.ArrowDirection.Down
        Me.ArrowShape3.ArrowHeadSize = 10
        Me.ArrowShape3.BackColor = System.Drawing.Color.Transparent
        Me.ArrowShape3.Dock = System.Windows.Forms.DockStyle.Top
        Me.ArrowShape3.LineWidth = 5
        Me.ArrowShape3.Location = New System.Drawing.Point(0, 304)
        Me.ArrowShape3.Name = "ArrowShape3"
        Me.ArrowShape3.Size = New System.Drawing.Size(573, 28)
        Me.ArrowShape3.TabIndex = 16
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.TrendControlModuleList)
        Me.GroupBox6.Controls.Add(Me.TrendPlcComboBox)
        Me.GroupBox6.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox6.Location = New System.Drawing.Point(0, 109)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(573, 195)
        Me.GroupBox6.TabIndex = 13
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Select Modules to generate from"
        '
        'TrendControlModuleList
        '
        Me.TrendControlModuleList.ActChecked = False
        Me.TrendControlModuleList.ActVisible = False
        Me.TrendControlModuleList.AInChecked = True
        Me.TrendControlModuleList.AInVisible = True
        Me.TrendControlModuleList.CntChecked = True
        Me.TrendControlModuleList.CntVisible = True
        Me.TrendControlModuleList.DInChecked = False
        Me.TrendControlModuleList.DInVisible = False
        Me.TrendControlModuleList.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TrendControlModuleList.FCChecked = True
        Me.TrendControlModuleList.FCVisible = True
        Me.TrendControlModuleList.Location = New System.Drawing.Point(3, 44)
        Me.TrendControlModuleList.MatChecked = False
        Me.TrendControlModuleList.MatVisible = False
        Me.TrendControlModuleList.MsgChecked = False
        Me.TrendControlModuleList.MsgVisible = False
        Me.TrendControlModuleList.Name = "TrendControlModuleList"
        Me.TrendControlModuleList.PIDChecked = True
        Me.TrendControlModuleList.PIDVisible = True
        Me.TrendControlModuleList.PolygonChecked = False
        Me.TrendControlModuleList.PolygonVisible = False
        Me.TrendControlModuleList.Size = New System.Drawing.Size(567, 148)
        Me.TrendControlModuleList.SwitchChecked = False
        Me.TrendControlModuleList.SwitchVisible = False
        Me.TrendControlModuleList.TabIndex = 7
        Me.TrendControlModuleList.UnitChecked = False
        Me.TrendControlModuleList.UnitVisible = False
        Me.TrendControlModuleList.ValXChecked = False
        Me.TrendControlModuleList.ValXVisible = False
        '
        'TrendPlcComboBox
        '
        Me.TrendPlcComboBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.TrendPlcComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.TrendPlcComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.TrendPlcComboBox.FormattingEnabled = True
        Me.TrendPlcComboBox.Items.AddRange(New Object() {"Please Select"})
        Me.TrendPlcComboBox.Location = New System.Drawing.Point(3, 16)
        Me.TrendPlcComboBox.Name = "TrendPlcComboBox"
        Me.TrendPlcComboBox.Size = New System.Drawing.Size(567, 28)
        Me.TrendPlcComboBox.SQL = Nothing
        Me.TrendPlcComboBox.TabIndex = 8
        '
        'ArrowShape4
        '
        Me.ArrowShape4.ArrowDirection = System.Windows.Forms.ArrowDirection.Down
        Me.ArrowShape4.ArrowHeadSize = 10
        Me.ArrowShape4.BackColor = System.Drawing.Color.Transparent
        Me.ArrowShape4.Dock = System.Windows.Forms.DockStyle.Top
        Me.ArrowShape4.LineWidth = 5
        Me.ArrowShape4.Location = New System.Drawing.Point(0, 81)
        Me.ArrowShape4.Name = "ArrowShape4"
        Me.ArrowShape4.Size = New System.Drawing.Size(573, 28)
        Me.ArrowShape4.TabIndex = 18
        '
        'GroupBox5
        '
        Me.GroupBox5.AutoSize = True
        Me.GroupBox5.Controls.Add(Me.TrendTextBoxExistingConfigFile)
        Me.GroupBox5.Controls.Add(Me.TrendButtonExistingConfigFile)
        Me.GroupBox5.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox5.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox5.Location = New System.Drawing.Point(0, 35)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(573, 46)
        Me.GroupBox5.TabIndex = 17
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "(Optional) Existing Trend configuration file"
        '
        'TrendTextBoxExistingConfigFile
        '
        Me.TrendTextBoxExistingConfigFile.BackColor = System.Drawing.Color.WhiteSmoke
        Me.TrendTextBoxExistingConfigFile.Dock = System.Windows.Forms.DockStyle.Top
        Me.TrendTextBoxExistingConfigFile.Location = New System.Drawing.Point(3, 16)
        Me.TrendTextBoxExistingConfigFile.Multiline = True
        Me.TrendTextBoxExistingConfigFile.Name = "TrendTextBoxExistingConfigFile"
        Me.TrendTextBoxExistingConfigFile.Size = New System.Drawing.Size(457, 27)
        Me.TrendTextBoxExistingConfigFile.TabIndex = 0
        '
        'TrendButtonExistingConfigFile
        '
        Me.TrendButtonExistingConfigFile.Dock = System.Windows.Forms.DockStyle.Right
        Me.TrendButtonExistingConfigFile.Image = CType(resources.GetObject("TrendButtonExistingConfigFile.Image"), System.Drawing.Image)
        Me.TrendButtonExistingConfigFile.Location = New System.Drawing.Point(460, 16)
        Me.TrendButtonExistingConfigFile.Name = "TrendButtonExistingConfigFile"
        Me.TrendButtonExistingConfigFile.Size = New System.Drawing.Size(110, 27)
        Me.TrendButtonExistingConfigFile.TabIndex = 1
        Me.TrendButtonExistingConfigFile.Text = "Browse File"
        Me.TrendButtonExistingConfigFile.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.TrendButtonExistingConfigFile.UseVisualStyleBackColor = True
        '
        'ArrowShape2
        '
        Me.ArrowShape2.ArrowDirection = System.Windows.Forms.ArrowDirection.Down
        Me.ArrowShape2.ArrowHeadSize = 10
        Me.ArrowShape2.BackColor = System.Drawing.Color.Transparent
        Me.ArrowShape2.Dock = System.Windows.Forms.DockStyle.Top
        Me.ArrowShape2.LineWidth = 5
        Me.ArrowShape2.Location = New System.Drawing.Point(0, 397)
        Me.ArrowShape2.Name = "ArrowShape2"
        Me.ArrowShape2.Size = New System.Drawing.Size(573, 28)
        Me.ArrowShape2.TabIndex = 13
        '
        'GroupBox2
        '
        Me.GroupBox2.AutoSize = True
        Me.GroupBox2.Controls.Add(Me.TextBoxOutputDir)
        Me.GroupBox2.Controls.Add(Me.ButtonSelectOutputDir)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox2.Location = New System.Drawing.Point(0, 425)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(573, 46)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Output directory"
        '
        'TextBoxOutputDir
        '
        Me.TextBoxOutputDir.BackColor = System.Drawing.Color.Salmon
        Me.TextBoxOutputDir.Dock = System.Windows.Forms.DockStyle.Top
        Me.TextBoxOutputDir.Location = New System.Drawing.Point(3, 16)
        Me.TextBoxOutputDir.Multiline = True
        Me.TextBoxOutputDir.Name = "TextBoxOutputDir"
        Me.TextBoxOutputDir.Size = New System.Drawing.Size(457, 27)
        Me.TextBoxOutputDir.TabIndex = 0
        '
        'ButtonSelectOutputDir
        '
        Me.ButtonSelectOutputDir.Dock = System.Windows.Forms.DockStyle.Right
        Me.ButtonSelectOutputDir.Image = CType(resources.GetObject("ButtonSelectOutputDir.Image"), System.Drawing.Image)
        Me.ButtonSelectOutputDir.Location = New System.Drawing.Point(460, 16)
        Me.ButtonSelectOutputDir.Name = "ButtonSelectOutputDir"
        Me.ButtonSelectOutputDir.Size = New System.Drawing.Size(110, 27)
        Me.ButtonSelectOutputDir.TabIndex = 1
        Me.ButtonSelectOutputDir.Text = "Browse directory"
        Me.ButtonSelectOutputDir.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonSelectOutputDir.UseVisualStyleBackColor = True
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "mrsConfig.xml"
        Me.OpenFileDialog.Filter = "GP8 Trend Config|*.xml"
        Me.OpenFileDialog.InitialDirectory = "C:\Visu\"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(0, 0)
        Me.Label1.Margin = New System.Windows.Forms.Padding(3, 0, 3, 10)
        Me.Label1.Name = "Label1"
        Me.Label1.Padding = New System.Windows.Forms.Padding(0, 0, 0, 10)
        Me.Label1.Size = New System.Drawing.Size(221, 35)
        Me.Label1.TabIndex = 19
        Me.Label1.Text = "Trend Configuration"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GraphPic8
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.ArrowShape2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.ArrowShape3)
        Me.Controls.Add(Me.GroupBox6)
        Me.Controls.Add(Me.ArrowShape4)
        Me.Controls.Add(Me.GroupBox5)
        Me.Controls.Add(Me.Label1)
        Me.Name = "GraphPic8"
        Me.Size = New System.Drawing.Size(573, 704)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GroupBox5.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents FolderBrowserDialog As System.Windows.Forms.FolderBrowserDialog

    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents TrendButtonGenerate As System.Windows.Forms.Button
    Friend WithEvents ArrowShape3 As SeldaRio.Forms.ArrowShape
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents TrendControlModuleList As ControlModuleList
    Friend WithEvents TrendPlcComboBox As SeldaRio.BatchXpert.Forms.Controls.PlcComboBox
    Friend WithEvents ArrowShape2 As SeldaRio.Forms.ArrowShape
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TextBoxOutputDir As System.Windows.Forms.TextBox
    Friend WithEvents ButtonSelectOutputDir As System.Windows.Forms.Button
    Friend WithEvents ArrowShape4 As SeldaRio.Forms.ArrowShape
    Friend WithEvents GroupBox5 As System.Windows.Forms.GroupBox
    Friend WithEvents TrendTextBoxExistingConfigFile As System.Windows.Forms.TextBox
    Friend WithEvents TrendButtonExistingConfigFile As System.Windows.Forms.Button
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents TrendConfigSettingsButton As System.Windows.Forms.Button
    Friend WithEvents ButtonHelpTrend As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
End Namespace
