Namespace EngineeringTools.Taglist.Import
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ImportTaglist
    Inherits EngineeringControlBase

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ImportTaglist))
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ButtonImportSelected = New System.Windows.Forms.Button()
        Me.ButtonPreviewModules = New System.Windows.Forms.Button()
        Me.ButtonEditTaglist = New System.Windows.Forms.Button()
        Me.SettingsButton = New System.Windows.Forms.Button()
        Me.ArrowShape2 = New SeldaRio.Forms.ArrowShape()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.ControlModuleImportSelection = New BatchXpert_Project_Engineering_Tool.ControlModuleList()
        Me.PlcComboBox = New SeldaRio.BatchXpert.Forms.Controls.PlcComboBox()
        Me.ArrowShape1 = New SeldaRio.Forms.ArrowShape()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.FileNameSelection = New SeldaRio.Forms.FileNameSelectionTextBox()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.ButtonImportSelected)
        Me.GroupBox4.Controls.Add(Me.ButtonPreviewModules)
        Me.GroupBox4.Controls.Add(Me.ButtonEditTaglist)
        Me.GroupBox4.Controls.Add(Me.SettingsButton)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GroupBox4.Location = New System.Drawing.Point(0, 404)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(658, 65)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Import or Preview"
        '
        'ButtonImportSelected
        '
        Me.ButtonImportSelected.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonImportSelected.Image = CType(resources.GetObject("ButtonImportSelected.Image"), System.Drawing.Image)
        Me.ButtonImportSelected.Location = New System.Drawing.Point(410, 16)
        Me.ButtonImportSelected.Name = "ButtonImportSelected"
        Me.ButtonImportSelected.Size = New System.Drawing.Size(211, 46)
        Me.ButtonImportSelected.TabIndex = 0
        Me.ButtonImportSelected.Text = "Import All Modules"
        Me.ButtonImportSelected.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonImportSelected.UseVisualStyleBackColor = True
        '
        'ButtonPreviewModules
        '
        Me.ButtonPreviewModules.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonPreviewModules.Image = CType(resources.GetObject("ButtonPreviewModules.Image"), System.Drawing.Image)
        Me.ButtonPreviewModules.Location = New System.Drawing.Point(233, 16)
        Me.ButtonPreviewModules.Name = "ButtonPreviewModules"
        Me.ButtonPreviewModules.Size = New System.Drawing.Size(177, 46)
        Me.ButtonPreviewModules.TabIndex = 1
        Me.ButtonPreviewModules.Text = "Select and Import Modules"
        Me.ButtonPreviewModules.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonPreviewModules.UseVisualStyleBackColor = True
        '
        'ButtonEditTaglist
        '
        Me.ButtonEditTaglist.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonEditTaglist.Image = CType(resources.GetObject("ButtonEditTaglist.Image"), System.Drawing.Image)
        Me.ButtonEditTaglist.Location = New System.Drawing.Point(115, 16)
        Me.ButtonEditTaglist.Name = "ButtonEditTaglist"
        Me.ButtonEditTaglist.Size = New System.Drawing.Size(118, 46)
        Me.ButtonEditTaglist.TabIndex = 9
        Me.ButtonEditTaglist.Text = "Edit Taglist"
        Me.ButtonEditTaglist.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonEditTaglist.UseVisualStyleBackColor = True
        '
        'SettingsButton
        '
        Me.SettingsButton.Dock = System.Windows.Forms.DockStyle.Left
        Me.SettingsButton.Image = CType(resources.GetObject("SettingsButton.Image"), System.Drawing.Image)
        Me.SettingsButton.Location = New System.Drawing.Point(3, 16)
        Me.SettingsButton.Name = "SettingsButton"
        Me.SettingsButton.Size = New System.Drawing.Size(112, 46)
        Me.SettingsButton.TabIndex = 8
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
        Me.ArrowShape2.Location = New System.Drawing.Point(0, 47)
        Me.ArrowShape2.Name = "ArrowShape2"
        Me.ArrowShape2.Size = New System.Drawing.Size(658, 28)
        Me.ArrowShape2.TabIndex = 5
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.ControlModuleImportSelection)
        Me.GroupBox3.Controls.Add(Me.PlcComboBox)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GroupBox3.Location = New System.Drawing.Point(0, 75)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(658, 301)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Select Modules and PLC for import"
        '
        'ControlModuleImportSelection
        '
        Me.ControlModuleImportSelection.ActChecked = False
        Me.ControlModuleImportSelection.ActVisible = True
        Me.ControlModuleImportSelection.AInChecked = False
        Me.ControlModuleImportSelection.AInVisible = True
        Me.ControlModuleImportSelection.CntChecked = False
        Me.ControlModuleImportSelection.CntVisible = True
        Me.ControlModuleImportSelection.DInChecked = False
        Me.ControlModuleImportSelection.DInVisible = True
        Me.ControlModuleImportSelection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ControlModuleImportSelection.FCChecked = False
        Me.ControlModuleImportSelection.FCVisible = True
        Me.ControlModuleImportSelection.Location = New System.Drawing.Point(3, 44)
        Me.ControlModuleImportSelection.MatChecked = False
        Me.ControlModuleImportSelection.MatVisible = True
        Me.ControlModuleImportSelection.MsgChecked = False
        Me.ControlModuleImportSelection.MsgVisible = True
        Me.ControlModuleImportSelection.Name = "ControlModuleImportSelection"
        Me.ControlModuleImportSelection.PIDChecked = False
        Me.ControlModuleImportSelection.PIDVisible = True
        Me.ControlModuleImportSelection.PolygonChecked = False
        Me.ControlModuleImportSelection.PolygonVisible = True
        Me.ControlModuleImportSelection.Size = New System.Drawing.Size(652, 254)
        Me.ControlModuleImportSelection.SwitchChecked = False
        Me.ControlModuleImportSelection.SwitchVisible = True
        Me.ControlModuleImportSelection.TabIndex = 5
        Me.ControlModuleImportSelection.UnitChecked = False
        Me.ControlModuleImportSelection.UnitVisible = True
        Me.ControlModuleImportSelection.ValXChecked = False
        Me.ControlModuleImportSelection.ValXVisible = True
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
        Me.ArrowShape1.Location = New System.Drawing.Point(0, 376)
        Me.ArrowShape1.Name = "ArrowShape1"
        Me.ArrowShape1.Size = New System.Drawing.Size(658, 28)
        Me.ArrowShape1.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.FileNameSelection)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!)
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(658, 47)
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
        Me.FileNameSelection.SelectionType = SeldaRio.Forms.FileNameSelectionTextBox.EnumSelectionType.OpenFile
        Me.FileNameSelection.Size = New System.Drawing.Size(652, 28)
        Me.FileNameSelection.TabIndex = 2
        Me.FileNameSelection.ValidFileNameColor = System.Drawing.Color.LightGreen
        '
        'OpenFileDialog
        '
        Me.OpenFileDialog.FileName = "OpenFileDialog"
        Me.OpenFileDialog.Filter = "Excel documents|*.xlsx"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label1.Location = New System.Drawing.Point(0, 469)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(393, 52)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'ImportTaglist
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.ArrowShape1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.ArrowShape2)
        Me.Controls.Add(Me.GroupBox2)
        Me.Name = "ImportTaglist"
        Me.Size = New System.Drawing.Size(658, 553)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents OpenFileDialog As OpenFileDialog
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents ButtonImportSelected As Button
    Friend WithEvents PlcComboBox As SeldaRio.BatchXpert.Forms.Controls.PlcComboBox
    Friend WithEvents ButtonPreviewModules As Button
    Friend WithEvents ControlModuleImportSelection As ControlModuleList
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents ArrowShape2 As SeldaRio.Forms.ArrowShape
    Friend WithEvents ArrowShape1 As SeldaRio.Forms.ArrowShape
    Friend WithEvents SettingsButton As Button
    Friend WithEvents FileNameSelection As SeldaRio.Forms.FileNameSelectionTextBox
    Friend WithEvents ButtonEditTaglist As Button
    Friend WithEvents Label1 As Label
End Class
End Namespace
