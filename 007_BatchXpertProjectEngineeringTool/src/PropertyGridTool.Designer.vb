<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class PropertyGridTool
    Inherits BatchXpert_Project_Engineering_Tool.EngineeringControlBase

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
        Me.PropertyGridSettings = New System.Windows.Forms.PropertyGrid()
        Me.SuspendLayout()
        '
        'PropertyGridSettings
        '
        Me.PropertyGridSettings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PropertyGridSettings.Location = New System.Drawing.Point(0, 0)
        Me.PropertyGridSettings.Name = "PropertyGridSettings"
        Me.PropertyGridSettings.PropertySort = System.Windows.Forms.PropertySort.Categorized
        Me.PropertyGridSettings.Size = New System.Drawing.Size(634, 561)
        Me.PropertyGridSettings.TabIndex = 3
        '
        'Settings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PropertyGridSettings)
        Me.Name = "Settings"
        Me.Size = New System.Drawing.Size(634, 561)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents PropertyGridSettings As PropertyGrid
End Class
