Namespace EngineeringTools.Database
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DatabaseStatistics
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DatabaseStatistics))
        Me.ImageListControlModules = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.ListViewControlModules = New System.Windows.Forms.ListView()
        Me.ColumnHeader1 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader2 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ToolStripMain = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButtonRefresh = New System.Windows.Forms.ToolStripButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ListViewProcessModuels = New System.Windows.Forms.ListView()
        Me.ColumnHeader3 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ColumnHeader4 = CType(New System.Windows.Forms.ColumnHeader(), System.Windows.Forms.ColumnHeader)
        Me.ImageListProcessModules = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox1.SuspendLayout()
        Me.ToolStripMain.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.SuspendLayout()
        '
        'ImageListControlModules
        '
        Me.ImageListControlModules.ImageStream = CType(resources.GetObject("ImageListControlModules.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListControlModules.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListControlModules.Images.SetKeyName(0, "Control modules")
        Me.ImageListControlModules.Images.SetKeyName(1, "Actuators")
        Me.ImageListControlModules.Images.SetKeyName(2, "Analog Inputs")
        Me.ImageListControlModules.Images.SetKeyName(3, "Counters")
        Me.ImageListControlModules.Images.SetKeyName(4, "Digital Inputs")
        Me.ImageListControlModules.Images.SetKeyName(5, "Messages")
        Me.ImageListControlModules.Images.SetKeyName(6, "Polygon Tables")
        Me.ImageListControlModules.Images.SetKeyName(7, "Regulators")
        Me.ImageListControlModules.Images.SetKeyName(8, "Switches")
        Me.ImageListControlModules.Images.SetKeyName(9, "Units")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.ListViewControlModules)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox1.Location = New System.Drawing.Point(0, 25)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(726, 362)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Control modules Count"
        '
        'ListViewControlModules
        '
        Me.ListViewControlModules.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2})
        Me.ListViewControlModules.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewControlModules.FullRowSelect = True
        Me.ListViewControlModules.LargeImageList = Me.ImageListControlModules
        Me.ListViewControlModules.Location = New System.Drawing.Point(3, 16)
        Me.ListViewControlModules.Name = "ListViewControlModules"
        Me.ListViewControlModules.Size = New System.Drawing.Size(720, 343)
        Me.ListViewControlModules.SmallImageList = Me.ImageListControlModules
        Me.ListViewControlModules.TabIndex = 4
        Me.ListViewControlModules.UseCompatibleStateImageBehavior = False
        Me.ListViewControlModules.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Name"
        Me.ColumnHeader1.Width = 309
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Value"
        Me.ColumnHeader2.Width = 150
        '
        'ToolStripMain
        '
        Me.ToolStripMain.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripButtonRefresh})
        Me.ToolStripMain.Location = New System.Drawing.Point(0, 0)
        Me.ToolStripMain.Name = "ToolStripMain"
        Me.ToolStripMain.Size = New System.Drawing.Size(726, 25)
        Me.ToolStripMain.TabIndex = 5
        '
        'ToolStripButtonRefresh
        '
        Me.ToolStripButtonRefresh.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.ToolStripButtonRefresh.Image = CType(resources.GetObject("ToolStripButtonRefresh.Image"), System.Drawing.Image)
        Me.ToolStripButtonRefresh.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripButtonRefresh.Name = "ToolStripButtonRefresh"
        Me.ToolStripButtonRefresh.Size = New System.Drawing.Size(23, 22)
        Me.ToolStripButtonRefresh.Text = "Refresh"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ListViewProcessModuels)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox2.Location = New System.Drawing.Point(0, 387)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(726, 289)
        Me.GroupBox2.TabIndex = 6
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Process modules Count"
        '
        'ListViewProcessModuels
        '
        Me.ListViewProcessModuels.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader3, Me.ColumnHeader4})
        Me.ListViewProcessModuels.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewProcessModuels.FullRowSelect = True
        Me.ListViewProcessModuels.LargeImageList = Me.ImageListProcessModules
        Me.ListViewProcessModuels.Location = New System.Drawing.Point(3, 16)
        Me.ListViewProcessModuels.Name = "ListViewProcessModuels"
        Me.ListViewProcessModuels.Size = New System.Drawing.Size(720, 270)
        Me.ListViewProcessModuels.SmallImageList = Me.ImageListProcessModules
        Me.ListViewProcessModuels.TabIndex = 4
        Me.ListViewProcessModuels.UseCompatibleStateImageBehavior = False
        Me.ListViewProcessModuels.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Name"
        Me.ColumnHeader3.Width = 309
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "Value"
        Me.ColumnHeader4.Width = 150
        '
        'ImageListProcessModules
        '
        Me.ImageListProcessModules.ImageStream = CType(resources.GetObject("ImageListProcessModules.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListProcessModules.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListProcessModules.Images.SetKeyName(0, "Areas")
        Me.ImageListProcessModules.Images.SetKeyName(1, "Classes")
        Me.ImageListProcessModules.Images.SetKeyName(2, "Parameters")
        Me.ImageListProcessModules.Images.SetKeyName(3, "Phases")
        Me.ImageListProcessModules.Images.SetKeyName(4, "Properties")
        '
        'DatabaseStatistics
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoScroll = True
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.ToolStripMain)
        Me.Name = "DatabaseStatistics"
        Me.Size = New System.Drawing.Size(726, 676)
        Me.GroupBox1.ResumeLayout(False)
        Me.ToolStripMain.ResumeLayout(False)
        Me.ToolStripMain.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ImageListControlModules As System.Windows.Forms.ImageList
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents ListViewControlModules As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader1 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader2 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ToolStripMain As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButtonRefresh As System.Windows.Forms.ToolStripButton
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ListViewProcessModuels As System.Windows.Forms.ListView
    Friend WithEvents ColumnHeader3 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ColumnHeader4 As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageListProcessModules As System.Windows.Forms.ImageList
End Class
End Namespace
