<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainWindow
    Inherits System.Windows.Forms.Form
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

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MainWindow))
        Me.MenuStripMain = New System.Windows.Forms.MenuStrip()
        Me.MenuLog = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDialogs = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuSql = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCulture = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuLogMessages = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuLogTrace = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuLogMaxCount = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuException = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuExtendedException = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuUnhandled = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuAbout = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPropertyGrid = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuReadOnlyGrid = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPassword = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuStringSelect = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuFileNames = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDownload = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuServerSelection = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuDatabaseSelection = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuConnectionDialog = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuConnectionEditor = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuCultureDialog = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuControls = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuTreeGrid = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuAdvancedTree = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuExpander = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuBackgroundWork = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuBackgroundFailure = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuPrintPreview = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuRtf = New System.Windows.Forms.ToolStripMenuItem()
        Me.PanelTop = New System.Windows.Forms.Panel()
        Me.CultureButton = New SeldaRio.Forms.CultureSelectionButton()
        Me.ElevationButton = New SeldaRio.Forms.PrivilegeElevationButton()
        Me.LogView = New SeldaRio.Forms.MessageLogView()
        Me.MenuStripMain.SuspendLayout()
        Me.PanelTop.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStripMain
        '
        Me.MenuStripMain.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuLog, Me.MenuDialogs, Me.MenuSql, Me.MenuCulture, Me.MenuControls})
        Me.MenuStripMain.Name = "MenuStripMain"
        Me.MenuStripMain.Location = New System.Drawing.Point(0, 0)
        Me.MenuStripMain.Size = New System.Drawing.Size(800, 24)
        '
        'MenuLog
        '
        Me.MenuLog.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuLogMessages, Me.MenuLogTrace, Me.MenuLogMaxCount})
        Me.MenuLog.Name = "MenuLog"
        resources.ApplyResources(Me.MenuLog, "MenuLog")
        '
        'MenuLogMessages
        '
        Me.MenuLogMessages.Name = "MenuLogMessages"
        resources.ApplyResources(Me.MenuLogMessages, "MenuLogMessages")
        '
        'MenuLogTrace
        '
        Me.MenuLogTrace.Name = "MenuLogTrace"
        resources.ApplyResources(Me.MenuLogTrace, "MenuLogTrace")
        '
        'MenuLogMaxCount
        '
        Me.MenuLogMaxCount.Name = "MenuLogMaxCount"
        resources.ApplyResources(Me.MenuLogMaxCount, "MenuLogMaxCount")
        '
        'MenuDialogs
        '
        Me.MenuDialogs.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuException, Me.MenuExtendedException, Me.MenuUnhandled, Me.MenuAbout, Me.MenuPropertyGrid, Me.MenuReadOnlyGrid, Me.MenuPassword, Me.MenuStringSelect, Me.MenuFileNames, Me.MenuDownload})
        Me.MenuDialogs.Name = "MenuDialogs"
        resources.ApplyResources(Me.MenuDialogs, "MenuDialogs")
        '
        'MenuException
        '
        Me.MenuException.Name = "MenuException"
        resources.ApplyResources(Me.MenuException, "MenuException")
        '
        'MenuExtendedException
        '
        Me.MenuExtendedException.Name = "MenuExtendedException"
        resources.ApplyResources(Me.MenuExtendedException, "MenuExtendedException")
        '
        'MenuUnhandled
        '
        Me.MenuUnhandled.Name = "MenuUnhandled"
        resources.ApplyResources(Me.MenuUnhandled, "MenuUnhandled")
        '
        'MenuAbout
        '
        Me.MenuAbout.Name = "MenuAbout"
        resources.ApplyResources(Me.MenuAbout, "MenuAbout")
        '
        'MenuPropertyGrid
        '
        Me.MenuPropertyGrid.Name = "MenuPropertyGrid"
        resources.ApplyResources(Me.MenuPropertyGrid, "MenuPropertyGrid")
        '
        'MenuReadOnlyGrid
        '
        Me.MenuReadOnlyGrid.Name = "MenuReadOnlyGrid"
        resources.ApplyResources(Me.MenuReadOnlyGrid, "MenuReadOnlyGrid")
        '
        'MenuPassword
        '
        Me.MenuPassword.Name = "MenuPassword"
        resources.ApplyResources(Me.MenuPassword, "MenuPassword")
        '
        'MenuStringSelect
        '
        Me.MenuStringSelect.Name = "MenuStringSelect"
        resources.ApplyResources(Me.MenuStringSelect, "MenuStringSelect")
        '
        'MenuFileNames
        '
        Me.MenuFileNames.Name = "MenuFileNames"
        resources.ApplyResources(Me.MenuFileNames, "MenuFileNames")
        '
        'MenuDownload
        '
        Me.MenuDownload.Name = "MenuDownload"
        resources.ApplyResources(Me.MenuDownload, "MenuDownload")
        '
        'MenuSql
        '
        Me.MenuSql.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuServerSelection, Me.MenuDatabaseSelection, Me.MenuConnectionDialog, Me.MenuConnectionEditor})
        Me.MenuSql.Name = "MenuSql"
        resources.ApplyResources(Me.MenuSql, "MenuSql")
        '
        'MenuServerSelection
        '
        Me.MenuServerSelection.Name = "MenuServerSelection"
        resources.ApplyResources(Me.MenuServerSelection, "MenuServerSelection")
        '
        'MenuDatabaseSelection
        '
        Me.MenuDatabaseSelection.Name = "MenuDatabaseSelection"
        resources.ApplyResources(Me.MenuDatabaseSelection, "MenuDatabaseSelection")
        '
        'MenuConnectionDialog
        '
        Me.MenuConnectionDialog.Name = "MenuConnectionDialog"
        resources.ApplyResources(Me.MenuConnectionDialog, "MenuConnectionDialog")
        '
        'MenuConnectionEditor
        '
        Me.MenuConnectionEditor.Name = "MenuConnectionEditor"
        resources.ApplyResources(Me.MenuConnectionEditor, "MenuConnectionEditor")
        '
        'MenuCulture
        '
        Me.MenuCulture.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuCultureDialog})
        Me.MenuCulture.Name = "MenuCulture"
        resources.ApplyResources(Me.MenuCulture, "MenuCulture")
        '
        'MenuCultureDialog
        '
        Me.MenuCultureDialog.Name = "MenuCultureDialog"
        resources.ApplyResources(Me.MenuCultureDialog, "MenuCultureDialog")
        '
        'MenuControls
        '
        Me.MenuControls.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuTreeGrid, Me.MenuAdvancedTree, Me.MenuExpander, Me.MenuBackgroundWork, Me.MenuBackgroundFailure, Me.MenuPrintPreview, Me.MenuRtf})
        Me.MenuControls.Name = "MenuControls"
        resources.ApplyResources(Me.MenuControls, "MenuControls")
        '
        'MenuTreeGrid
        '
        Me.MenuTreeGrid.Name = "MenuTreeGrid"
        resources.ApplyResources(Me.MenuTreeGrid, "MenuTreeGrid")
        '
        'MenuAdvancedTree
        '
        Me.MenuAdvancedTree.Name = "MenuAdvancedTree"
        resources.ApplyResources(Me.MenuAdvancedTree, "MenuAdvancedTree")
        '
        'MenuExpander
        '
        Me.MenuExpander.Name = "MenuExpander"
        resources.ApplyResources(Me.MenuExpander, "MenuExpander")
        '
        'MenuBackgroundWork
        '
        Me.MenuBackgroundWork.Name = "MenuBackgroundWork"
        resources.ApplyResources(Me.MenuBackgroundWork, "MenuBackgroundWork")
        '
        'MenuBackgroundFailure
        '
        Me.MenuBackgroundFailure.Name = "MenuBackgroundFailure"
        resources.ApplyResources(Me.MenuBackgroundFailure, "MenuBackgroundFailure")
        '
        'MenuPrintPreview
        '
        Me.MenuPrintPreview.Name = "MenuPrintPreview"
        resources.ApplyResources(Me.MenuPrintPreview, "MenuPrintPreview")
        '
        'MenuRtf
        '
        Me.MenuRtf.Name = "MenuRtf"
        resources.ApplyResources(Me.MenuRtf, "MenuRtf")
        '
        'PanelTop
        '
        Me.PanelTop.Controls.Add(Me.ElevationButton)
        Me.PanelTop.Controls.Add(Me.CultureButton)
        Me.PanelTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTop.Name = "PanelTop"
        Me.PanelTop.Size = New System.Drawing.Size(800, 48)
        '
        'CultureButton
        '
        Me.CultureButton.Location = New System.Drawing.Point(4, 2)
        Me.CultureButton.MenuAlignment = System.Windows.Forms.ToolStripDropDownDirection.BelowRight
        Me.CultureButton.Name = "CultureButton"
        Me.CultureButton.Size = New System.Drawing.Size(51, 44)
        '
        'ElevationButton
        '
        Me.ElevationButton.Location = New System.Drawing.Point(60, 6)
        Me.ElevationButton.Name = "ElevationButton"
        Me.ElevationButton.Size = New System.Drawing.Size(200, 36)
        resources.ApplyResources(Me.ElevationButton, "ElevationButton")
        '
        'LogView
        '
        Me.LogView.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LogView.Name = "LogView"
        '
        'MainWindow
        '
        resources.ApplyResources(Me, "$this")
        Me.ClientSize = New System.Drawing.Size(800, 500)
        Me.Controls.Add(Me.LogView)
        Me.Controls.Add(Me.PanelTop)
        Me.Controls.Add(Me.MenuStripMain)
        Me.MainMenuStrip = Me.MenuStripMain
        Me.Name = "MainWindow"
        Me.MenuStripMain.ResumeLayout(False)
        Me.MenuStripMain.PerformLayout()
        Me.PanelTop.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents MenuStripMain As System.Windows.Forms.MenuStrip
    Friend WithEvents MenuLog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDialogs As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuSql As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCulture As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuLogMessages As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuLogTrace As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuLogMaxCount As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuException As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuExtendedException As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuUnhandled As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAbout As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPropertyGrid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuReadOnlyGrid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPassword As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuStringSelect As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuFileNames As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDownload As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuServerSelection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuDatabaseSelection As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuConnectionDialog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuConnectionEditor As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuCultureDialog As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuControls As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuTreeGrid As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuAdvancedTree As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuExpander As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuBackgroundWork As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuBackgroundFailure As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuPrintPreview As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuRtf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PanelTop As System.Windows.Forms.Panel
    Friend WithEvents CultureButton As SeldaRio.Forms.CultureSelectionButton
    Friend WithEvents ElevationButton As SeldaRio.Forms.PrivilegeElevationButton
    Friend WithEvents LogView As SeldaRio.Forms.MessageLogView
End Class
