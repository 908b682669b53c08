Imports System.ComponentModel
Imports SeldaRio.Forms
Imports SeldaRio.Logging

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
        Dim host As New Form With {.Text = title, .ClientSize = New Size(Math.Max(400, control.Width), Math.Max(300, control.Height))}
        control.Dock = DockStyle.Fill
        host.Controls.Add(control)
        host.Show(Me)
        Return host
    End Function

    Private Sub MenuLogMessages_Click(sender As Object, e As EventArgs) Handles MenuLogMessages.Click
        For Each type As MessageLogViewEvent.EnumEventType In [Enum].GetValues(GetType(MessageLogViewEvent.EnumEventType))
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

End Class
