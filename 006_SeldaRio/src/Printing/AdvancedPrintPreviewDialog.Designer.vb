Namespace Printing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdvancedPrintPreviewDialog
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdvancedPrintPreviewDialog))
        Me.AdvancedPrintPreviewControl = New SeldaRio.Printing.AdvancedPrintPreviewControl()
        Me.SuspendLayout()
        '
        'AdvancedPrintPreviewControl
        '
        resources.ApplyResources(Me.AdvancedPrintPreviewControl, "AdvancedPrintPreviewControl")
        Me.AdvancedPrintPreviewControl.Document = Nothing
        Me.AdvancedPrintPreviewControl.Name = "AdvancedPrintPreviewControl"
        '
        'AdvancedPrintPreviewDialog
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.AdvancedPrintPreviewControl)
        Me.Name = "AdvancedPrintPreviewDialog"
        Me.ShowIcon = False
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents AdvancedPrintPreviewControl As SeldaRio.Printing.AdvancedPrintPreviewControl
End Class
End Namespace
