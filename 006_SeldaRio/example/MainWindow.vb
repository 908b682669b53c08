Imports System.ComponentModel
Imports System.Drawing.Printing
Imports SeldaRio.Forms
Imports SeldaRio.Logging
Imports SeldaRio.Printing
Imports SeldaRio.Strings.Rtf
Imports SeldaRio.Threading

''' <summary>
''' The example of the SeldaRio library: each menu item opens one of its controls or dialogs with
''' data made up here, and the log view below tells what came back.
''' </summary>
Public Class MainWindow

    ''' <summary>
    ''' The SQL Server stand-in as README starts it.
    ''' </summary>
    Public Const ExampleConnection As String = "Data Source=127.0.0.1,14330;Initial Catalog=master;User ID=sa;Password=x"

    Private TraceListener As MessageLogViewTraceListener

    ''' <summary>
    ''' Made-up settings of a dosing pump, for the property grids.
    ''' </summary>
    Public Class PumpSettings
        <Description("Name of the pump")> Public Property Name As String = "Dosing pump P-101"
        <Description("Flow in litres per minute")> Public Property Flow As Double = 12.5
        Public Property Enabled As Boolean = True
    End Class

    ''' <summary>
    ''' A connection string edited through SQLConnectionUIEditor.
    ''' </summary>
    Public Class DatabaseSettings
        <Editor(GetType(SeldaRio.Design.SQLConnectionUIEditor), GetType(Drawing.Design.UITypeEditor))>
        Public Property ConnectionString As String = ExampleConnection
    End Class

    Private Sub MainWindow_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        TraceListener = New MessageLogViewTraceListener(LogView)
        Trace.Listeners.Add(TraceListener)
    End Sub

    Private Sub MainWindow_FormClosed(sender As Object, e As FormClosedEventArgs) Handles MyBase.FormClosed
        Trace.Listeners.Remove(TraceListener)
    End Sub

    ''' <summary>
    ''' Shows a control alone in a window of its own.
    ''' </summary>
    Private Function ShowHosted(control As Control, title As String) As Form
        Dim host As New Form With {.Text = title, .ClientSize = New Size(Math.Max(400, Math.Max(control.Width, control.PreferredSize.Width)), Math.Max(300, control.Height))}
        control.Dock = DockStyle.Fill
        host.Controls.Add(control)
        host.Show(Me)
        Return host
    End Function

    Private Sub MenuLogMessages_Click(sender As Object, e As EventArgs) Handles MenuLogMessages.Click
        For Each type As MessageLogViewEvent.EnumEventType In [Enum].GetValues(GetType(MessageLogViewEvent.EnumEventType)).Cast(Of MessageLogViewEvent.EnumEventType).Distinct()
            LogView.LogMessage("A made-up " & type.ToString().ToLower() & " message", type)
        Next
    End Sub

    Private Sub MenuLogTrace_Click(sender As Object, e As EventArgs) Handles MenuLogTrace.Click
        ' The listener reads tab-separated text, time, level, an unused field and the source.
        Trace.WriteLine(String.Join(vbTab, "Tank T-1 is full", Now.ToString(), "Warning", "", "Example"))
        Trace.WriteLine(String.Join(vbTab, "Tank T-2 is empty", Now.ToString(), "Info", "", "Example"))
    End Sub

    Private Sub MenuLogMaxCount_Click(sender As Object, e As EventArgs) Handles MenuLogMaxCount.Click
        LogView.MaxMessageCount = 3
    End Sub

    Private Sub MenuException_Click(sender As Object, e As EventArgs) Handles MenuException.Click
        Dim dialog As New ExceptionDialog(New InvalidOperationException("The made-up valve V-12 did not open."))
        dialog.ShowDialog()
    End Sub

    Private Sub MenuExtendedException_Click(sender As Object, e As EventArgs) Handles MenuExtendedException.Click
        Dim dialog As New ExtendedExceptionDialog
        Try
            Throw New InvalidOperationException("The made-up agitator M-3 stopped.")
        Catch ex As InvalidOperationException
            dialog.ShowDialog(ex)
        End Try
    End Sub

    Private Sub MenuUnhandled_Click(sender As Object, e As EventArgs) Handles MenuUnhandled.Click
        Throw New InvalidOperationException("A made-up error that nothing handles.")
    End Sub

    Private Sub MenuAbout_Click(sender As Object, e As EventArgs) Handles MenuAbout.Click
        Dim dialog As New AboutDialog
        dialog.ShowDialog()
    End Sub

    Private Sub MenuPropertyGrid_Click(sender As Object, e As EventArgs) Handles MenuPropertyGrid.Click
        Dim dialog As New PropertyGridDialog(New PumpSettings)
        dialog.ShowDialog()
    End Sub

    Private Sub MenuReadOnlyGrid_Click(sender As Object, e As EventArgs) Handles MenuReadOnlyGrid.Click
        ShowHosted(New ReadOnlyPropertyGrid With {.ReadOnly = True, .SelectedObject = New PumpSettings}, MenuReadOnlyGrid.Text)
    End Sub

    Private Sub MenuPassword_Click(sender As Object, e As EventArgs) Handles MenuPassword.Click
        Dim dialog As New PasswordDialog
        If dialog.ShowDialog() = DialogResult.OK Then LogView.LogMessage("A password of " & dialog.Password.Length & " characters was entered.")
    End Sub

    Private Sub MenuStringSelect_Click(sender As Object, e As EventArgs) Handles MenuStringSelect.Click
        Dim dialog As New SingleStringSelectDialog("Name of the new recipe", "Recipe 1")
        If dialog.ShowDialog() = DialogResult.OK Then
            LogView.LogMessage("Recipe name: " & dialog.UserInputText)
        Else
            LogView.LogMessage("No recipe name given.", MessageLogViewEvent.EnumEventType.Warning)
        End If
    End Sub

    Private Sub MenuFileNames_Click(sender As Object, e As EventArgs) Handles MenuFileNames.Click
        Dim panel As New FlowLayoutPanel With {.FlowDirection = FlowDirection.TopDown}
        For Each selection In {FileNameSelectionTextBox.EnumSelectionType.OpenFile, FileNameSelectionTextBox.EnumSelectionType.SaveFile, FileNameSelectionTextBox.EnumSelectionType.FolderSelection}
            Dim box As New FileNameSelectionTextBox With {.SelectionType = selection, .Width = 500, .Name = selection.ToString()}
            box.FileNameString = If(selection = FileNameSelectionTextBox.EnumSelectionType.FolderSelection, IO.Path.GetTempPath(), Application.ExecutablePath)
            panel.Controls.Add(box)
        Next
        ShowHosted(panel, MenuFileNames.Text)
    End Sub

    Private Sub MenuDownload_Click(sender As Object, e As EventArgs) Handles MenuDownload.Click
        Dim address As New SingleStringSelectDialog("Address to download", "http://127.0.0.1:8000/")
        If address.ShowDialog() <> DialogResult.OK Then Exit Sub
        Dim target As String = IO.Path.Combine(IO.Path.GetTempPath(), "example-download")
        Dim download As New WebDownload
        download.ShowDialog(address.UserInputText, target)
        LogView.LogMessage("Download " & download.Status.ToString() & ": " & target)
    End Sub

    Private Sub MenuServerSelection_Click(sender As Object, e As EventArgs) Handles MenuServerSelection.Click
        ShowHosted(New SQLServerSelection With {.ConnectionString = ExampleConnection}, MenuServerSelection.Text)
    End Sub

    Private Sub MenuDatabaseSelection_Click(sender As Object, e As EventArgs) Handles MenuDatabaseSelection.Click
        ShowHosted(New SQLDatabaseSelection With {.ConnectionString = ExampleConnection}, MenuDatabaseSelection.Text)
    End Sub

    Private Sub MenuConnectionDialog_Click(sender As Object, e As EventArgs) Handles MenuConnectionDialog.Click
        Dim dialog As New SQLConnectionSettingDialog
        If dialog.ShowDialog(ExampleConnection) = DialogResult.OK Then LogView.LogMessage("Connection: " & dialog.SQL.ConnectionString)
    End Sub

    Private Sub MenuConnectionEditor_Click(sender As Object, e As EventArgs) Handles MenuConnectionEditor.Click
        Dim dialog As New PropertyGridDialog(New DatabaseSettings)
        dialog.ShowDialog()
    End Sub

    Private Sub MenuCultureDialog_Click(sender As Object, e As EventArgs) Handles MenuCultureDialog.Click
        Dim dialog As New CultureSelectionDialog
        dialog.ShowDialog()
    End Sub

    ''' <summary>
    ''' Runs the made-up filling tasks of the Controls menu.
    ''' </summary>
    Friend WithEvents Worker As New NotifyingBackgroundWorker

    ''' <summary>
    ''' A made-up task: fills a tank in 100 steps, stops when cancelled and fails half way when
    ''' asked to.
    ''' </summary>
    Public Class FillingTask
        Inherits NotifyingBackgroundWorkerTask

        Public Property Fail As Boolean
        Public Property StepTime As Integer = 30

        Public Overrides Sub OnDoWork(e As DoWorkEventArgs)
            SetProgressTotal(100)
            For i As Integer = 1 To 100
                If Canceling Then
                    e.Cancel = True
                    Exit Sub
                End If
                If Fail AndAlso i = 50 Then Throw New InvalidOperationException("The made-up pump P-7 ran dry.")
                System.Threading.Thread.Sleep(StepTime)
                SetProgress(i)
            Next
            e.Result = "Tank T-1 filled."
        End Sub
    End Class

    Private Sub MenuTreeGrid_Click(sender As Object, e As EventArgs) Handles MenuTreeGrid.Click
        Dim grid As New TreeGridView
        grid.Columns.Add("Value", "Value")
        grid.Columns.Add("Unit", "Unit")
        For Each tank In {"T-1", "T-2"}
            Dim node As TreeGridNode = grid.Nodes.Add(tank, "Tank " & tank)
            node.Nodes.Add(tank & "-level", "Level").SubItems.SetValues(Nothing, 42, "%")
            node.Nodes.Add(tank & "-temperature", "Temperature").SubItems.SetValues(Nothing, 21.5, "°C")
        Next
        ' Made-up rule: tank T-1 is being filled, so its branch stays open.
        AddHandler grid.BeforeTreeCollapse, Sub(s As Object, args As TreeGridViewCancelEventArgs) args.Cancel = args.Node.Text = "Tank T-1"
        grid.ExpandAll()
        ShowHosted(grid, MenuTreeGrid.Text)
    End Sub

    Private Sub MenuAdvancedTree_Click(sender As Object, e As EventArgs) Handles MenuAdvancedTree.Click
        Dim tree As New AdvancedTreeView With {.MouseMoveEventDispatching = True}
        For Each valve In {"Valve V-1", "Valve V-2"}
            Dim node As New AdvancedTreeNode(valve)
            AddHandler node.MouseEnter, Sub(s As Object, args As EventArgs) LogView.LogMessage("Mouse on " & valve, MessageLogViewEvent.EnumEventType.Debug)
            AddHandler node.MouseLeave, Sub(s As Object, args As EventArgs) LogView.LogMessage("Mouse off " & valve, MessageLogViewEvent.EnumEventType.Debug)
            AddHandler node.Click, Sub(s As Object, args As EventArgs) LogView.LogMessage(valve & " clicked")
            tree.Nodes.Add(node)
        Next
        ShowHosted(tree, MenuAdvancedTree.Text)
    End Sub

    Private Sub MenuExpander_Click(sender As Object, e As EventArgs) Handles MenuExpander.Click
        Dim panel As New Panel With {.Height = 220}
        Dim expander As New ButtonExpander With {.Dock = DockStyle.Fill, .ExpenderButtonText = "Tank details"}
        expander.Controls.Add(New Label With {.Text = "Level 42 %, 21.5 °C", .Dock = DockStyle.Fill})
        Dim level As New TextBox With {.Dock = DockStyle.Bottom, .Text = "42"}
        Dim highlighter As New TextChangedColorHighlighter With {.Control = level, .HighlightColor = Color.Yellow}
        Dim strip As New ToolStrip With {.Dock = DockStyle.Bottom}
        Dim status As New ToolStripAutoElipsisLabel With {.Text = "Tank T-1 is being filled from the made-up supply line S-3"}
        Dim stripHighlighter As New ToolStripItemTextChangedColorHighlighter With {.Control = status, .HighlightColor = Color.Yellow}
        strip.Items.Add(status)
        panel.Controls.AddRange({expander, level, strip, New ArrowShape With {.Dock = DockStyle.Bottom, .Height = 30, .ArrowDirection = ArrowDirection.Right}})
        ShowHosted(panel, MenuExpander.Text).Tag = {highlighter, stripHighlighter}
    End Sub

    Private Sub MenuBackgroundWork_Click(sender As Object, e As EventArgs) Handles MenuBackgroundWork.Click
        Worker.DoWork(New FillingTask)
    End Sub

    Private Sub MenuBackgroundFailure_Click(sender As Object, e As EventArgs) Handles MenuBackgroundFailure.Click
        Worker.DoWork(New FillingTask With {.Fail = True})
    End Sub

    Private Sub Worker_WorkCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles Worker.WorkCompleted
        If e.Error IsNot Nothing Then
            LogView.LogMessage(e.Error)
        ElseIf e.Cancelled Then
            LogView.LogMessage("Filling cancelled.", MessageLogViewEvent.EnumEventType.Warning)
        Else
            LogView.LogMessage(CStr(e.Result), MessageLogViewEvent.EnumEventType.Success)
        End If
    End Sub

    ''' <summary>
    ''' A made-up batch report of three pages.
    ''' </summary>
    Public Shared Function BatchReport() As PrintDocument
        Dim report As New PrintDocument With {.DocumentName = "Batch report"}
        Dim page As Integer = 0
        AddHandler report.BeginPrint, Sub(s As Object, args As PrintEventArgs) page = 0
        AddHandler report.PrintPage, Sub(s As Object, args As PrintPageEventArgs)
                                         page += 1
                                         args.Graphics.DrawString("Batch 4711, page " & page & " of 3", New Font(FontFamily.GenericSansSerif, 20), Brushes.Black, args.MarginBounds.Location)
                                         args.HasMorePages = page < 3
                                     End Sub
        Return report
    End Function

    Private Sub MenuPrintPreview_Click(sender As Object, e As EventArgs) Handles MenuPrintPreview.Click
        Dim preview As New AdvancedPrintPreviewDialog
        preview.ShowDialog(BatchReport())
    End Sub

    ''' <summary>
    ''' A made-up batch protocol in rich text.
    ''' </summary>
    Public Shared Function BatchProtocol() As RtfBuilder
        Dim protocol As New RtfBuilder(New Font(FontFamily.GenericSansSerif, 10), Color.Black)
        protocol.AppendLine("Batch 4711", FontStyle.Bold)
        protocol.Append("Status: ").AppendLine("Fehler beim Rühren {Rührwerk M-3}", Color.Red)
        protocol.AppendLine("Path C:\Daten\Batches", New Font(FontFamily.GenericMonospace, 9))
        Return protocol
    End Function

    Private Sub MenuRtf_Click(sender As Object, e As EventArgs) Handles MenuRtf.Click
        Dim protocol As RtfBuilder = BatchProtocol()
        Dim file As String = IO.Path.Combine(IO.Path.GetTempPath(), "batch-4711.rtf")
        protocol.SaveFile(file)
        ' Mono's RichTextBox takes rich text only once it has a window.
        Dim box As New RichTextBox
        ShowHosted(box, MenuRtf.Text)
        box.Rtf = protocol.ToString()
        LogView.LogMessage("Saved to " & file & ": " & RtfHelper.RTFtoText(IO.File.ReadAllText(file)).Trim())
    End Sub

End Class
