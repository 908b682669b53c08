' A user control that exports the taglist of one PLC to an .xlsx file. On load it makes sure the
' working folder exists, puts that path in the file selector, and gives the PLC combo box the
' batch configuration connection. It sets that connection again whenever settings change. Choosing
' a PLC names the target file after that PLC. The button checks the inputs, fills a
' TaglistExporter and passes it to BeginWork.
Imports System.IO
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.Forms

Namespace EngineeringTools.Taglist.Export
Public Class ExportTaglist
    Inherits EngineeringControlBase

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

    ''' <summary>
    ''' The initializer runs once at construction, so this keeps the BasicSettings instance present
    ''' at that time.
    ''' </summary>
    Private ReadOnly Property Settings As BasicSettings = ApplicationSettings.Instance.BasicSettings

    Private Sub DoTaglistExport()
        Try

            Dim fi As FileInfo = FileNameSelection.FileName
            ' ToLower makes the check case-insensitive, so "Tags.XLSX" passes while ".xls" throws
            ' into the catch below.
            If (fi.Extension.ToLower <> ".xlsx") Then
                Throw New ArgumentException("The file-extension of the selected file is not correct")
            End If
            If PlcComboBox.SelectedPLC Is Nothing Then
                ' The user sees this box and then the ExceptionDialog raised by the throw.
                MsgBox("no PLC Selected", MsgBoxStyle.Critical + MsgBoxStyle.OkOnly)
                Throw New ArgumentNullException("no PLC selected")
            End If
            Dim ex As New TaglistExporter()
            ex.PLCNo = PlcComboBox.SelectedPLC.No
            ex.TaglistFileName = fi.FullName
            ' The list is cleared first so it holds only the modules checked now.
            ex.ModulesToExport.Clear()
            ex.ModulesToExport.AddRange(ControlModuleSelection.CheckedModules)

            BeginWork(ex)
        Catch ex As Exception
            Dim ed As New ExceptionDialog(ex)
            ed.ShowDialog()
        End Try
    End Sub

    Private Sub ButtonImportSelected_Click(sender As Object, e As EventArgs) Handles ButtonImportSelected.Click
        DoTaglistExport()
    End Sub

    Private Sub ExportTaglist_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        Dim dinfo As New FileInfo(WorkingDirectory)

        ' dinfo.Directory is the parent folder of WorkingDirectory, and that folder is what gets
        ' created.
        If dinfo.Directory.Exists = False Then
            dinfo.Directory.Create()
        End If

        FileNameSelection.FileName = dinfo

        PlcComboBox.SQL = Settings.BatchConfigConnection

    End Sub

    Private Sub ExportTaglist_SettingsChanged(sender As Object, e As EventArgs) Handles Me.SettingsChanged
        If Settings IsNot Nothing Then
            PlcComboBox.SQL = Settings.BatchConfigConnection
        End If
    End Sub

    Private Sub SettingsButton_Click(sender As Object, e As EventArgs) Handles SettingsButton.Click
        Try
            Using pdlg As New PropertyGridDialog(ApplicationSettings.Instance.TagListExportSettings)
                pdlg.ShowDialog()
            End Using
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub PlcComboBox_SelectedIndexChanged(sender As Object, e As EventArgs) Handles PlcComboBox.SelectedIndexChanged
        Try
            If PlcComboBox.SelectedPLC Is Nothing Then Exit Sub
            ' The current folder is kept, so C:\Work\old.xlsx becomes C:\Work\PLC1.xlsx for a PLC
            ' whose ToString is "PLC1".
            FileNameSelection.FileName = New IO.FileInfo(Path.Combine(FileNameSelection.FileName.Directory.FullName, PlcComboBox.SelectedPLC.ToString & ".xlsx"))
        Catch ex As Exception
            ErrorHandler(ex)
        End Try


    End Sub
End Class
End Namespace
