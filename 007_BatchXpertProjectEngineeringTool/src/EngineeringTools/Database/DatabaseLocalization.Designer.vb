Namespace EngineeringTools.Database
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DatabaseLocalization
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatabaseLocalization))
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.ButtonExportSelected = New System.Windows.Forms.Button()
        Me.ButtonImportSelected = New System.Windows.Forms.Button()
        Me.ArrowShape2 = New SeldaRio.Forms.ArrowShape()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CheckBoxText2 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxText1 = New System.Windows.Forms.CheckBox()
        Me.CheckBoxText0 = New System.Windows.Forms.CheckBox()
        Me.ListViewCategories = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ArrowShape1 = New SeldaRio.Forms.ArrowShape()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.FileNameSelection = New SeldaRio.Forms.FileNameSelectionTextBox()
        Me.OpenFileDialog = New System.Windows.Forms.OpenFileDialog()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.ButtonExportSelected)
        Me.GroupBox4.Controls.Add(Me.ButtonImportSelected)
        Me.GroupBox4.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox4.Location = New System.Drawing.Point(0, 352)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(658, 65)
        Me.GroupBox4.TabIndex = 4
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Import or Preview"
        '
        'ButtonExportSelected
        '
        Me.ButtonExportSelected.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonExportSelected.Image = CType(resources.GetObject("ButtonExportSelected.Image"), System.Drawing.Image)
        Me.ButtonExportSelected.Location = New System.Drawing.Point(214, 16)
        Me.ButtonExportSelected.Name = "ButtonExportSelected"
        Me.ButtonExportSelected.Size = New System.Drawing.Size(211, 46)
        Me.ButtonExportSelected.TabIndex = 2
        Me.ButtonExportSelected.Text = "Export Texts to Excel"
        Me.ButtonExportSelected.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonExportSelected.UseVisualStyleBackColor = True
        '
        'ButtonImportSelected
        '
        Me.ButtonImportSelected.Dock = System.Windows.Forms.DockStyle.Left
        Me.ButtonImportSelected.Image = CType(resources.GetObject("ButtonImportSelected.Image"), System.Drawing.Image)
        Me.ButtonImportSelected.Location = New System.Drawing.Point(3, 16)
        Me.ButtonImportSelected.Name = "ButtonImportSelected"
        Me.ButtonImportSelected.Size = New System.Drawing.Size(211, 46)
        Me.ButtonImportSelected.TabIndex = 0
        Me.ButtonImportSelected.Text = "Import Texts from Excel"
        Me.ButtonImportSelected.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        Me.ButtonImportSelected.UseVisualStyleBackColor = True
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
        Me.GroupBox3.Controls.Add(Me.GroupBox1)
        Me.GroupBox3.Controls.Add(Me.ListViewCategories)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GroupBox3.Location = New System.Drawing.Point(0, 75)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(658, 249)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Select Category for Import/Export"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CheckBoxText2)
        Me.GroupBox1.Controls.Add(Me.CheckBoxText1)
        Me.GroupBox1.Controls.Add(Me.CheckBoxText0)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox1.Location = New System.Drawing.Point(487, 16)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(168, 230)
        Me.GroupBox1.TabIndex = 4
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Texts to Import"
        '
        'CheckBoxText2
        '
        Me.CheckBoxText2.AutoSize = True
        Me.CheckBoxText2.Checked = True
        Me.CheckBoxText2.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxText2.Location = New System.Drawing.Point(20, 70)
        Me.CheckBoxText2.Name = "CheckBoxText2"
        Me.CheckBoxText2.Size = New System.Drawing.Size(53, 17)
        Me.CheckBoxText2.TabIndex = 2
        Me.CheckBoxText2.Text = "Text2"
        Me.CheckBoxText2.UseVisualStyleBackColor = True
        '
        'CheckBoxText1
        '
        Me.CheckBoxText1.AutoSize = True
        Me.CheckBoxText1.Checked = True
        Me.CheckBoxText1.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxText1.Location = New System.Drawing.Point(20, 47)
        Me.CheckBoxText1.Name = "CheckBoxText1"
        Me.CheckBoxText1.Size = New System.Drawing.Size(53, 17)
        Me.CheckBoxText1.TabIndex = 3
        Me.CheckBoxText1.Text = "Text1"
        Me.CheckBoxText1.UseVisualStyleBackColor = True
        '
        'CheckBoxText0
        '
        Me.CheckBoxText0.AutoSize = True
        Me.CheckBoxText0.Checked = True
        Me.CheckBoxText0.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxText0.Location = New System.Drawing.Point(20, 24)
        Me.CheckBoxText0.Name = "CheckBoxText0"
        Me.CheckBoxText0.Size = New System.Drawing.Size(53, 17)
        Me.CheckBoxText0.TabIndex = 1
        Me.CheckBoxText0.Text = "Text0"
        Me.CheckBoxText0.UseVisualStyleBackColor = True
        '
        'ListViewCategories
        '
        Me.ListViewCategories.CheckBoxes = True
        Me.ListViewCategories.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1})
        Me.ListViewCategories.Dock = System.Windows.Forms.DockStyle.Left
        Me.ListViewCategories.Location = New System.Drawing.Point(3, 16)
        Me.ListViewCategories.Name = "ListViewCategories"
        Me.ListViewCategories.Size = New System.Drawing.Size(484, 230)
        Me.ListViewCategories.TabIndex = 0
        Me.ListViewCategories.UseCompatibleStateImageBehavior = False
        Me.ListViewCategories.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Category"
        Me.ColumnHeader1.Width = 569
        '
        'ArrowShape1
        '
        Me.ArrowShape1.ArrowDirection = System.Windows.Forms.ArrowDirection.Down
        Me.ArrowShape1.ArrowHeadSize = 10
        Me.ArrowShape1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ArrowShape1.LineWidth = 5
        Me.ArrowShape1.Location = New System.Drawing.Point(0, 324)
        Me.ArrowShape1.Name = "ArrowShape1"
        Me.ArrowShape1.Size = New System.Drawing.Size(658, 28)
        Me.ArrowShape1.TabIndex = 1
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.FileNameSelection)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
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
        Me.FileNameSelection.SelectionType = SeldaRio.Forms.FileNameSelectionTextBox.EnumSelectionType.OpenFileDialog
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
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Label1.Location = New System.Drawing.Point(0, 417)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(658, 91)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'DatabaseLocalization
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.ArrowShape1)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.ArrowShape2)
        Me.Controls.Add(Me.GroupBox2)
        Me.Name = "DatabaseLocalization"
        Me.Size = New System.Drawing.Size(658, 508)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents OpenFileDialog As System.Windows.Forms.OpenFileDialog
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ButtonImportSelected As System.Windows.Forms.Button
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents ArrowShape2 As SeldaRio.Forms.ArrowShape
    Friend WithEvents ArrowShape1 As SeldaRio.Forms.ArrowShape
    Friend WithEvents FileNameSelection As SeldaRio.Forms.FileNameSelectionTextBox
    Friend WithEvents ButtonExportSelected As System.Windows.Forms.Button
    Friend WithEvents ListViewCategories As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents CheckBoxText1 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxText2 As System.Windows.Forms.CheckBox
    Friend WithEvents CheckBoxText0 As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label

End Class
End Namespace
