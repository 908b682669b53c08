Namespace EngineeringTools.Database
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BdeTestDataGenerator
    Inherits System.Windows.Forms.Form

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
        Me.RecipeTreeView1 = New SeldaRio.BatchXpert.Forms.Controls.RecipeTreeView()
        Me.ButtonGenerateData = New System.Windows.Forms.Button()
        Me.NumericUpDownBatchNo = New System.Windows.Forms.NumericUpDown()
        Me.CheckBoxRandomizeParameters = New System.Windows.Forms.CheckBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.NumericUpDownAmountBatches = New System.Windows.Forms.NumericUpDown()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CheckBoxGenerateInterventions = New System.Windows.Forms.CheckBox()
        Me.NumericUpDownInterventionFactor = New System.Windows.Forms.NumericUpDown()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        CType(Me.NumericUpDownBatchNo, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownAmountBatches, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NumericUpDownInterventionFactor, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'RecipeTreeView1
        '
        Me.RecipeTreeView1.Dock = System.Windows.Forms.DockStyle.Left
        Me.RecipeTreeView1.Location = New System.Drawing.Point(0, 0)
        Me.RecipeTreeView1.Name = "RecipeTreeView1"
        Me.RecipeTreeView1.Size = New System.Drawing.Size(327, 375)
        Me.RecipeTreeView1.TabIndex = 0
        '
        'ButtonGenerateData
        '
        Me.ButtonGenerateData.Location = New System.Drawing.Point(344, 57)
        Me.ButtonGenerateData.Name = "ButtonGenerateData"
        Me.ButtonGenerateData.Size = New System.Drawing.Size(306, 39)
        Me.ButtonGenerateData.TabIndex = 1
        Me.ButtonGenerateData.Text = "Generate data for selected recipe"
        Me.ButtonGenerateData.UseVisualStyleBackColor = True
        '
        'NumericUpDownBatchNo
        '
        Me.NumericUpDownBatchNo.Location = New System.Drawing.Point(344, 102)
        Me.NumericUpDownBatchNo.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.NumericUpDownBatchNo.Name = "NumericUpDownBatchNo"
        Me.NumericUpDownBatchNo.Size = New System.Drawing.Size(120, 20)
        Me.NumericUpDownBatchNo.TabIndex = 2
        Me.NumericUpDownBatchNo.Value = New Decimal(New Integer() {99999, 0, 0, 0})
        '
        'CheckBoxRandomizeParameters
        '
        Me.CheckBoxRandomizeParameters.AutoSize = True
        Me.CheckBoxRandomizeParameters.Checked = True
        Me.CheckBoxRandomizeParameters.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxRandomizeParameters.Location = New System.Drawing.Point(344, 154)
        Me.CheckBoxRandomizeParameters.Name = "CheckBoxRandomizeParameters"
        Me.CheckBoxRandomizeParameters.Size = New System.Drawing.Size(165, 17)
        Me.CheckBoxRandomizeParameters.TabIndex = 3
        Me.CheckBoxRandomizeParameters.Text = "Randomize Parameter Values"
        Me.CheckBoxRandomizeParameters.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(470, 104)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(181, 13)
        Me.Label1.TabIndex = 4
        Me.Label1.Text = "Start batch no for generated batches"
        '
        'NumericUpDownAmountBatches
        '
        Me.NumericUpDownAmountBatches.Location = New System.Drawing.Point(344, 128)
        Me.NumericUpDownAmountBatches.Maximum = New Decimal(New Integer() {999999, 0, 0, 0})
        Me.NumericUpDownAmountBatches.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownAmountBatches.Name = "NumericUpDownAmountBatches"
        Me.NumericUpDownAmountBatches.Size = New System.Drawing.Size(120, 20)
        Me.NumericUpDownAmountBatches.TabIndex = 5
        Me.NumericUpDownAmountBatches.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(470, 130)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(153, 13)
        Me.Label2.TabIndex = 6
        Me.Label2.Text = "Amount of batches to generate"
        '
        'CheckBoxGenerateInterventions
        '
        Me.CheckBoxGenerateInterventions.AutoSize = True
        Me.CheckBoxGenerateInterventions.Checked = True
        Me.CheckBoxGenerateInterventions.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CheckBoxGenerateInterventions.Location = New System.Drawing.Point(344, 204)
        Me.CheckBoxGenerateInterventions.Name = "CheckBoxGenerateInterventions"
        Me.CheckBoxGenerateInterventions.Size = New System.Drawing.Size(134, 17)
        Me.CheckBoxGenerateInterventions.TabIndex = 7
        Me.CheckBoxGenerateInterventions.Text = "Generate Interventions"
        Me.CheckBoxGenerateInterventions.UseVisualStyleBackColor = True
        '
        'NumericUpDownInterventionFactor
        '
        Me.NumericUpDownInterventionFactor.Location = New System.Drawing.Point(344, 227)
        Me.NumericUpDownInterventionFactor.Minimum = New Decimal(New Integer() {1, 0, 0, 0})
        Me.NumericUpDownInterventionFactor.Name = "NumericUpDownInterventionFactor"
        Me.NumericUpDownInterventionFactor.Size = New System.Drawing.Size(120, 20)
        Me.NumericUpDownInterventionFactor.TabIndex = 8
        Me.NumericUpDownInterventionFactor.Value = New Decimal(New Integer() {10, 0, 0, 0})
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(470, 229)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(204, 13)
        Me.Label3.TabIndex = 9
        Me.Label3.Text = "% percentage of events with interventions"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(333, 283)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(359, 83)
        Me.Label4.TabIndex = 10
        Me.Label4.Text = "WARNING! this function creates random test data. This is for testing only. " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "DO N" &
    "OT use this on production environments, since the generate data are indist" &
    "inguishable from the real batch data!"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(341, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(351, 37)
        Me.Label5.TabIndex = 11
        Me.Label5.Text = "1. Select an Recipe to generate test data from" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "2. Choose the Batch number and amount of batches to create" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "3. Choose if you want ""manual int" &
    "ervention"" and how many"
        '
        'BdeTestDataGenerator
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(704, 375)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.NumericUpDownInterventionFactor)
        Me.Controls.Add(Me.CheckBoxGenerateInterventions)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.NumericUpDownAmountBatches)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.CheckBoxRandomizeParameters)
        Me.Controls.Add(Me.NumericUpDownBatchNo)
        Me.Controls.Add(Me.ButtonGenerateData)
        Me.Controls.Add(Me.RecipeTreeView1)
        Me.Name = "BdeTestDataGenerator"
        Me.Text = "BdeTestDataGenerator"
        CType(Me.NumericUpDownBatchNo, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownAmountBatches, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NumericUpDownInterventionFactor, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RecipeTreeView1 As SeldaRio.BatchXpert.Forms.Controls.RecipeTreeView
    Friend WithEvents ButtonGenerateData As Button
    Friend WithEvents NumericUpDownBatchNo As NumericUpDown
    Friend WithEvents CheckBoxRandomizeParameters As CheckBox
    Friend WithEvents Label1 As Label
    Friend WithEvents NumericUpDownAmountBatches As NumericUpDown
    Friend WithEvents Label2 As Label
    Friend WithEvents CheckBoxGenerateInterventions As CheckBox
    Friend WithEvents NumericUpDownInterventionFactor As NumericUpDown
    Friend WithEvents Label3 As Label
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
End Class
End Namespace
