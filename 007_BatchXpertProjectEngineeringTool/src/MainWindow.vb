Imports SeldaRio.Forms

''' <summary>
''' The main window: the tools, grouped in a tree on the left, the chosen tool on the right and
''' the messages of all tools below it. The settings are loaded when the window is made and saved
''' when they change and when it closes.
''' </summary>
Public Class MainWindow
    Inherits Form

    Friend ReadOnly ToolTree As New TreeView With {.Dock = DockStyle.Fill, .HideSelection = False}
    Friend ReadOnly ToolPanel As New Panel With {.Dock = DockStyle.Fill}
    Friend ReadOnly MessageLog As New MessageLogView With {.Dock = DockStyle.Bottom, .Height = 200}
    Friend ReadOnly Tools As New List(Of EngineeringControlBase)
    Friend ReadOnly SettingsTool As New PropertyGridTool

    Public Sub New()
        SeldaRio.Logging.LogManager.SetUpDefaultListeners()
        Text = "BatchXpert Project Engineering Tool"
        ClientSize = New Size(1100, 750)
        Dim split As New SplitContainer With {.Dock = DockStyle.Fill, .FixedPanel = FixedPanel.Panel1}
        split.Panel1.Controls.Add(ToolTree)
        split.Panel2.Controls.Add(ToolPanel)
        Controls.Add(split)
        Controls.Add(New Splitter With {.Dock = DockStyle.Bottom})
        Controls.Add(MessageLog)
        split.SplitterDistance = 220

        ApplicationSettings.Instance.Load()
        SettingsTool.SelectedSettings = ApplicationSettings.Instance
        AddHandler SettingsTool.PropertyGridSettings.PropertyValueChanged, AddressOf Settings_Changed

        AddTool("Home", New Home)
        AddTool("Project", New Project.ProjectHandling)
        AddTool("Taglist", New TaglistHome)
        AddTool("Taglist", New EngineeringTools.Taglist.Import.ImportTaglist)
        AddTool("Taglist", New EngineeringTools.Taglist.Export.ExportTaglist)
        AddTool("Taglist", New EngineeringTools.Taglist.Compare.CompareTaglist)
        AddTool("Database", New EngineeringTools.Database.DatabaseLimits)
        AddTool("Database", New EngineeringTools.Database.DatabaseStatistics)
        AddTool("Database", New EngineeringTools.Database.DatabaseOperations)
        AddTool("Database", New EngineeringTools.Database.DatabaseLocalization)
        AddTool("PLC", New EngineeringTools.PLC.SimaticV5.SimaticV5x)
        AddTool("PLC", New EngineeringTools.PLC.SimaticTia1500.SimaticTia1500)
        AddTool("PLC", New EngineeringTools.PLC.SimaticTIA1200.SimaticTIA1200)
        AddTool("HMI", New EngineeringTools.HMI.WinCCFlexible.WinCCFlexible)
        AddTool("HMI", New EngineeringTools.HMI.WinCCTiaPortal.WinCCTIAPortal)
        AddTool("HMI", New EngineeringTools.HMI.Movicon.Movicon)
        AddTool("HMI", New EngineeringTools.HMI.GraphPic8.GraphPic8)
        AddTool("Additional tools", New AdditionalTools)
        AddTool("Settings", SettingsTool)
        ToolTree.ExpandAll()
        AddHandler ToolTree.AfterSelect, AddressOf ToolTree_AfterSelect
        ToolTree.SelectedNode = ToolTree.Nodes(0).Nodes(0)
        ShowTool(Tools(0))
    End Sub

    Friend Sub AddTool(ByVal group As String, ByVal tool As EngineeringControlBase)
        Dim groupNode As TreeNode = If(ToolTree.Nodes(group), ToolTree.Nodes.Add(group, group))
        Dim node As TreeNode = groupNode.Nodes.Add(tool.ToolName)
        node.Tag = tool
        tool.Dock = DockStyle.Fill
        Tools.Add(tool)
        AddHandler tool.LogEvent, Sub(sender, e) MessageLog.LogMessage(e.LogMessage)
        AddHandler tool.WorkStarted, Sub(sender, e) ToolTree.Enabled = False
        AddHandler tool.WorkEnded, Sub(sender, e) ToolTree.Enabled = True
        AddHandler tool.ToolNameChanged, Sub(sender, e) node.Text = tool.ToolName
    End Sub

    Friend Sub ShowTool(ByVal tool As EngineeringControlBase)
        ToolPanel.Controls.Clear()
        ToolPanel.Controls.Add(tool)
    End Sub

    Private Sub ToolTree_AfterSelect(sender As Object, e As TreeViewEventArgs)
        Dim tool As EngineeringControlBase = TryCast(e.Node.Tag, EngineeringControlBase)
        If tool IsNot Nothing Then ShowTool(tool)
    End Sub

    Private Sub Settings_Changed(sender As Object, e As PropertyValueChangedEventArgs)
        ApplicationSettings.Instance.Save()
        For Each tool In Tools
            tool.OnSettingsChanged()
        Next
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        ApplicationSettings.Instance.Save()
        MyBase.OnFormClosed(e)
    End Sub
End Class
