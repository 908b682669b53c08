Namespace EngineeringTools.Taglist.Export
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ExportTaglist
    Inherits EngineeringControlBase

    'UserControl1 overrides dispose to clean up the component list.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ExportTaglist))
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ButtonImportSelected = New System.Windows.Forms.Button()
        Me.SettingsButton = New System.Windows.Forms.Button()
        Me.ArrowShape2 = New SeldaRio.Forms.ArrowShape()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ControlModuleSelection = New BatchXpert_Project_Engineering_Tool.ControlModuleList()
        Me.PlcComboBox = New SeldaRio.BatchXpert.Forms.Controls.PlcComboBox()
        Me.ArrowShape1 = New SeldaRio.Forms.ArrowShape()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.FileNameSelection = New SeldaRio.Forms.FileNameSelectionTextBox()
        Me.SaveFileDialog = New System.Windows.Forms.SaveFileDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.ButtonImportSelected)
        Me.GroupBox4.Controls.Add(Me.SettingsButton)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GroupBox4.Location = New System.Drawing.Point(0, 400)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(658, 65)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Export"
        '
        'ButtonImportSelected
        '
        Me.ButtonImportSelected.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonImportSelected.Image = CType(resources.GetObject("ButtonImportSelected.Image"), System.Drawing.Image)
        Me.ButtonImportSelected.Location = New System.Drawing.Point(115, 16)
        Me.ButtonImportSelected.Name = "ButtonImportSelected"
        Me.ButtonImportSelected.Size = New System.Drawing.Size(211, 46)
        Me.ButtonImportSelected.TabIndex = 0
        Me.ButtonImportSelected.Text = "Export Modules"
        Me.ButtonImportSelected.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonImportSelected.UseVisualStyleBackColor = True
        '
        'SettingsButton
        '
        Me.SettingsButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.SettingsButton.Image = CType(resources.GetObject("SettingsButton.Image"), System.Drawing.Image)
        Me.SettingsButton.Location = New System.Drawing.Point(3, 16)
        Me.SettingsButton.Name = "SettingsButton"
        Me.SettingsButton.Size = New System.Drawing.Size(112, 46)
        Me.SettingsButton.TabIndex = 7
        Me.SettingsButton.Text = "Settings"
        Me.SettingsButton.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.SettingsButton.UseVisualStyleBackColor = True
        '
        'ArrowShape2
        '
        Me.ArrowShape2.ArrowDirection = System.Windows.Forms.ArrowDirection.Down
        Me.ArrowShape2.ArrowHeadSize = 10
        Me.ArrowShape2.BackColor = System.Drawing.Color.Transparent
        Me.ArrowShape2.Dock = System.Windows.Forms.DockStyle.Top
        Me.ArrowShape2.LineWidth = 5
        Me.ArrowShape2.Location = New System.Drawing.Point(0, 298)
        Me.ArrowShape2.Name = "ArrowShape2"
        Me.ArrowShape2.Size = New System.Drawing.Size(658, 28)
        Me.ArrowShape2.TabIndex = 5
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ControlModuleSelection)
        Me.GroupBox3.Controls.Add(Me.PlcComboBox)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GroupBox3.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(658, 298)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Select Modules and PLC for Export"
        '
        'ControlModuleSelection
        '
        Me.ControlModuleSelection.ActChecked = False
        Me.ControlModuleSelection.ActVisible = True
        Me.ControlModuleSelection.AInChecked = False
        Me.ControlModuleSelection.AInVisible = True
        Me.ControlModuleSelection.CntChecked = False
        Me.ControlModuleSelection.CntVisible = True
        Me.ControlModuleSelection.DInChecked = False
        Me.ControlModuleSelection.DInVisible = True
        Me.ControlModuleSelection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ControlModuleSelection.FCChecked = False
        Me.ControlModuleSelection.FCVisible = True
        Me.ControlModuleSelection.Location = New System.Drawing.Point(3, 44)
        Me.ControlModuleSelection.MatChecked = False
        Me.ControlModuleSelection.MatVisible = True
        Me.ControlModuleSelection.MsgChecked = False
        Me.ControlModuleSelection.MsgVisible = True
        Me.ControlModuleSelection.Name = "ControlModuleSelection"
        Me.ControlModuleSelection.PIDChecked = False
        Me.ControlModuleSelection.PIDVisible = True
        Me.ControlModuleSelection.PolygonChecked = False
        Me.ControlModuleSelection.PolygonVisible = True
        Me.ControlModuleSelection.Size = New System.Drawing.Size(652, 251)
        Me.ControlModuleSelection.SwitchChecked = False
        Me.ControlModuleSelection.SwitchVisible = True
        Me.ControlModuleSelection.TabIndex = 5
        Me.ControlModuleSelection.UnitChecked = False
        Me.ControlModuleSelection.UnitVisible = True
        Me.ControlModuleSelection.ValXChecked = False
        Me.ControlModuleSelection.ValXVisible = True
        '
        'PlcComboBox
        '
        Me.PlcComboBox.Dock = System.Windows.Forms.DockStyle.Top
        Me.PlcComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.PlcComboBox.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!)
        Me.PlcComboBox.FormattingEnabled = True
        Me.PlcComboBox.Items.AddRange(New Object() {"Please Select"})
        Me.PlcComboBox.Location = New System.Drawing.Point(3, 16)
        Me.PlcComboBox.Name = "PlcComboBox"
        Me.PlcComboBox.Size = New System.Drawing.Size(652, 28)
        Me.PlcComboBox.SQL = Nothing
        Me.PlcComboBox.TabIndex = 2
        '
        'ArrowShape1
        '
        Me.ArrowShape1.ArrowDirection = System.Windows.Forms.ArrowDirection.Down
        Me.ArrowShape1.ArrowHeadSize = 10
        Me.ArrowShape1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ArrowShape1.LineWidth = 5
        Me.ArrowShape1.Location = New System.Drawing.Point(0, 372)
        Me.ArrowShape1.Name = "ArrowShape1"
        Me.ArrowShape1.Size = New System.Drawing.Size(658, 28)
        Me.ArrowShape1.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.FileNameSelection)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GroupBox2.Location = New System.Drawing.Point(0, 326)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(658, 46)
        Me.GroupBox2.TabIndex = 3
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Selected file"
        '
        'FileNameSelection
        '
        Me.FileNameSelection.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.FileNameSelection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FileNameSelection.FileFilter = "BatchXpert Taglist|*.xlsx"
        Me.FileNameSelection.FileNameString = "C:\Program Files (x86)\Microsoft Visual Studio 10.0\Common7\IDE\"
        Me.FileNameSelection.InvalidFileNameColor = System.Drawing.Color.Salmon
        Me.FileNameSelection.Location = New System.Drawing.Point(3, 16)
        Me.FileNameSelection.Name = "FileNameSelection"
        Me.FileNameSelection.SelectionType = SeldaRio.Forms.FileNameSelectionTextBox.EnumSelectionType.SaveFile
        Me.FileNameSelection.Size = New System.Drawing.Size(652, 27)
        Me.FileNameSelection.TabIndex = 0
        Me.FileNameSelection.ValidFileNameColor = System.Drawing.Color.LightGreen
        '
        'SaveFileDialog
        '
        Me.SaveFileDialog.Filter = "Excel documents|*.xlsx"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(3, 468)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(652, 77)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'ExportTaglist
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.ArrowShape1)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.ArrowShape2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Name = "ExportTaglist"
        Me.Size = New System.Drawing.Size(658, 554)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonImportSelected As System.Windows.Forms.Button
    Friend WithEvents PlcComboBox As SeldaRio.BatchXpert.Forms.Controls.PlcComboBox
    Friend WithEvents ControlModuleSelection As BatchXpert_Project_Engineering_Tool.ControlModuleList
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ArrowShape2 As SeldaRio.Forms.ArrowShape
    Friend WithEvents ArrowShape1 As SeldaRio.Forms.ArrowShape
    Friend WithEvents SaveFileDialog As System.Windows.Forms.SaveFileDialog
    Friend WithEvents SettingsButton As System.Windows.Forms.Button
    Friend WithEvents FileNameSelection As SeldaRio.Forms.FileNameSelectionTextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
End Class
End Namespace
