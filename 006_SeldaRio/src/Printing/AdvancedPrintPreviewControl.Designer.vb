Namespace Printing
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AdvancedPrintPreviewControl
    Inherits System.Windows.Forms.UserControl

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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(AdvancedPrintPreviewControl))
        Me.ToolstripMain = New System.Windows.Forms.ToolStrip
        Me.btnPrint = New System.Windows.Forms.ToolStripButton
        Me.btnPageSetup = New System.Windows.Forms.ToolStripButton
        Me.toolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator
        Me.btnZoom = New System.Windows.Forms.ToolStripSplitButton
        Me.itemActualSize = New System.Windows.Forms.ToolStripMenuItem
        Me.itemFullPage = New System.Windows.Forms.ToolStripMenuItem
        Me.itemPageWidth = New System.Windows.Forms.ToolStripMenuItem
        Me.itemTwoPages = New System.Windows.Forms.ToolStripMenuItem
        Me.toolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator
        Me.item500 = New System.Windows.Forms.ToolStripMenuItem
        Me.item200 = New System.Windows.Forms.ToolStripMenuItem
        Me.item150 = New System.Windows.Forms.ToolStripMenuItem
        Me.item100 = New System.Windows.Forms.ToolStripMenuItem
        Me.item75 = New System.Windows.Forms.ToolStripMenuItem
        Me.item50 = New System.Windows.Forms.ToolStripMenuItem
        Me.item25 = New System.Windows.Forms.ToolStripMenuItem
        Me.item10 = New System.Windows.Forms.ToolStripMenuItem
        Me.btnFirst = New System.Windows.Forms.ToolStripButton
        Me.btnPrev = New System.Windows.Forms.ToolStripButton
        Me.txtStartPage = New System.Windows.Forms.ToolStripTextBox
        Me.lblPageCount = New System.Windows.Forms.ToolStripLabel
        Me.btnNext = New System.Windows.Forms.ToolStripButton
        Me.btnLast = New System.Windows.Forms.ToolStripButton
        Me.separator = New System.Windows.Forms.ToolStripSeparator
        Me.btnCancel = New System.Windows.Forms.ToolStripButton
        Me.preview = New SeldaRio.Printing.AdvancedPrintPreview
        Me.PageCountText = New SeldaRio.Localization.LocalizedText
        Me.ToolstripMain.SuspendLayout()
        Me.SuspendLayout()
        '
        'ToolstripMain
        '
        resources.ApplyResources(Me.ToolstripMain, "ToolstripMain")
        Me.ToolstripMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolstripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.btnPrint, Me.btnPageSetup, Me.toolStripSeparator2, Me.btnZoom, Me.btnFirst, Me.btnPrev, Me.txtStartPage, Me.lblPageCount, Me.btnNext, Me.btnLast, Me.separator, Me.btnCancel})
        Me.ToolstripMain.Name = "ToolstripMain"
        '
        'btnPrint
        '
        resources.ApplyResources(Me.btnPrint, "btnPrint")
        Me.btnPrint.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPrint.Name = "btnPrint"
        '
        'btnPageSetup
        '
        resources.ApplyResources(Me.btnPageSetup, "btnPageSetup")
        Me.btnPageSetup.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPageSetup.Name = "btnPageSetup"
        '
        'toolStripSeparator2
        '
        resources.ApplyResources(Me.toolStripSeparator2, "toolStripSeparator2")
        Me.toolStripSeparator2.Name = "toolStripSeparator2"
        '
        'btnZoom
        '
        resources.ApplyResources(Me.btnZoom, "btnZoom")
        Me.btnZoom.AutoToolTip = False
        Me.btnZoom.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.itemActualSize, Me.itemFullPage, Me.itemPageWidth, Me.itemTwoPages, Me.toolStripMenuItem1, Me.item500, Me.item200, Me.item150, Me.item100, Me.item75, Me.item50, Me.item25, Me.item10})
        Me.btnZoom.Name = "btnZoom"
        '
        'itemActualSize
        '
        resources.ApplyResources(Me.itemActualSize, "itemActualSize")
        Me.itemActualSize.Name = "itemActualSize"
        '
        'itemFullPage
        '
        resources.ApplyResources(Me.itemFullPage, "itemFullPage")
        Me.itemFullPage.Name = "itemFullPage"
        '
        'itemPageWidth
        '
        resources.ApplyResources(Me.itemPageWidth, "itemPageWidth")
        Me.itemPageWidth.Name = "itemPageWidth"
        '
        'itemTwoPages
        '
        resources.ApplyResources(Me.itemTwoPages, "itemTwoPages")
        Me.itemTwoPages.Name = "itemTwoPages"
        '
        'toolStripMenuItem1
        '
        resources.ApplyResources(Me.toolStripMenuItem1, "toolStripMenuItem1")
        Me.toolStripMenuItem1.Name = "toolStripMenuItem1"
        '
        'item500
        '
        resources.ApplyResources(Me.item500, "item500")
        Me.item500.Name = "item500"
        '
        'item200
        '
        resources.ApplyResources(Me.item200, "item200")
        Me.item200.Name = "item200"
        '
        'item150
        '
        resources.ApplyResources(Me.item150, "item150")
        Me.item150.Name = "item150"
        '
        'item100
        '
        resources.ApplyResources(Me.item100, "item100")
        Me.item100.Name = "item100"
        '
        'item75
        '
        resources.ApplyResources(Me.item75, "item75")
        Me.item75.Name = "item75"
        '
        'item50
        '
        resources.ApplyResources(Me.item50, "item50")
        Me.item50.Name = "item50"
        '
        'item25
        '
        resources.ApplyResources(Me.item25, "item25")
        Me.item25.Name = "item25"
        '
        'item10
        '
        resources.ApplyResources(Me.item10, "item10")
        Me.item10.Name = "item10"
        '
        'btnFirst
        '
        resources.ApplyResources(Me.btnFirst, "btnFirst")
        Me.btnFirst.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnFirst.Name = "btnFirst"
        '
        'btnPrev
        '
        resources.ApplyResources(Me.btnPrev, "btnPrev")
        Me.btnPrev.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnPrev.Name = "btnPrev"
        '
        'txtStartPage
        '
        resources.ApplyResources(Me.txtStartPage, "txtStartPage")
        Me.txtStartPage.Name = "txtStartPage"
        '
        'lblPageCount
        '
        resources.ApplyResources(Me.lblPageCount, "lblPageCount")
        Me.lblPageCount.Name = "lblPageCount"
        '
        'btnNext
        '
        resources.ApplyResources(Me.btnNext, "btnNext")
        Me.btnNext.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnNext.Name = "btnNext"
        '
        'btnLast
        '
        resources.ApplyResources(Me.btnLast, "btnLast")
        Me.btnLast.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.btnLast.Name = "btnLast"
        '
        'separator
        '
        resources.ApplyResources(Me.separator, "separator")
        Me.separator.Name = "separator"
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.AutoToolTip = False
        Me.btnCancel.Name = "btnCancel"
        '
        'preview
        '
        resources.ApplyResources(Me.preview, "preview")
        Me.preview.Document = Nothing
        Me.preview.Name = "preview"
        '
        'PageCountText
        '
        resources.ApplyResources(Me.PageCountText, "PageCountText")
        '
        'AdvancedPrintPreviewControl
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.preview)
        Me.Controls.Add(Me.ToolstripMain)
        Me.Name = "AdvancedPrintPreviewControl"
        Me.ToolstripMain.ResumeLayout(False)
        Me.ToolstripMain.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Private WithEvents ToolstripMain As System.Windows.Forms.ToolStrip
    Private WithEvents btnPrint As System.Windows.Forms.ToolStripButton
    Private WithEvents btnPageSetup As System.Windows.Forms.ToolStripButton
    Private WithEvents toolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents btnZoom As System.Windows.Forms.ToolStripSplitButton
    Private WithEvents itemActualSize As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents itemFullPage As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents itemPageWidth As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents itemTwoPages As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents toolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Private WithEvents item500 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents item200 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents item150 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents item100 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents item75 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents item50 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents item25 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents item10 As System.Windows.Forms.ToolStripMenuItem
    Private WithEvents btnFirst As System.Windows.Forms.ToolStripButton
    Private WithEvents btnPrev As System.Windows.Forms.ToolStripButton
    Private WithEvents txtStartPage As System.Windows.Forms.ToolStripTextBox
    Private WithEvents lblPageCount As System.Windows.Forms.ToolStripLabel
    Private WithEvents btnNext As System.Windows.Forms.ToolStripButton
    Private WithEvents btnLast As System.Windows.Forms.ToolStripButton
    Private WithEvents separator As System.Windows.Forms.ToolStripSeparator
    Private WithEvents btnCancel As System.Windows.Forms.ToolStripButton
    Friend WithEvents preview As SeldaRio.Printing.AdvancedPrintPreview
    Friend WithEvents PageCountText As SeldaRio.Localization.LocalizedText

End Class
End Namespace
