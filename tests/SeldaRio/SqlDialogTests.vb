Imports System.ComponentModel
Imports System.Drawing.Design
Imports SeldaRio.Forms

Namespace Library
    Public Class SqlDialogTests
        Inherits ExampleWindow

        Private ReadOnly Server As New SqlServerStandIn()

        Public Sub New()
            Server.Execute("BatchConfig")
            Server.Execute("BDE")
        End Sub

        Private Function Hosted(Of T As Control)() As T
            Return Application.OpenForms.Cast(Of Form)().Last().Controls.OfType(Of T)().Single()
        End Function

        <Fact>
        Public Sub DatabaseSelectionListsTheDatabasesOfTheServer()
            Window.MenuDatabaseSelection.PerformClick()
            Dim selection = Hosted(Of SQLDatabaseSelection)()
            selection.ConnectionString = Server.ConnectionString("master")
            CType(selection.Controls.Find("refreshDatabasesButton", True).Single(), Button).PerformClick()
            Dim databases = CType(selection.Controls.Find("selectDatabaseComboBox", True).Single(), ComboBox)
            Assert.True(Programs.WaitFor(Function() databases.Items.Count = 3))
            Assert.Equal({"BDE", "BatchConfig", "master"}, databases.Items.Cast(Of String)().OrderBy(Function(n) n, StringComparer.Ordinal))
            selection.Database = "BDE"
            Using connection As New SqlClient.SqlConnection(selection.ConnectionString)
                connection.Open()
                Assert.Equal("BDE", connection.Database)
            End Using
        End Sub

        <Fact>
        Public Sub ConnectionDialogShowsTheLoginErrorAndReturnsAWorkingConnection()
            Dim loginError As String = Nothing
            Programs.CloseWhenShown(Of SQLConnectionSettingDialog)(
                Sub(d)
                    d.Selection.ConnectionString = Server.ConnectionString("BatchConfig").Replace("Password=x", "Password=wrong")
                    Programs.CloseWhenShown(Of ExceptionDialog)(Sub(e) loginError = e.Exception.Message)
                    d.ButtonOK.PerformClick()
                    Assert.True(d.Visible)
                    d.Selection.ConnectionString = Server.ConnectionString("BatchConfig")
                    d.ButtonOK.PerformClick()
                End Sub)
            Window.MenuConnectionDialog.PerformClick()
            Assert.StartsWith("Login failed for user 'sa'.", loginError)
            Dim logged As String = LogEntries().Last().Message
            Assert.StartsWith("Connection: ", logged)
            Using connection As New SqlClient.SqlConnection(logged.Substring("Connection: ".Length))
                connection.Open()
                Assert.Equal("BatchConfig", connection.Database)
            End Using
        End Sub

        <Fact>
        Public Sub ConnectionEditorEditsTheStringThroughTheDialog()
            Dim settings As New Example.MainWindow.DatabaseSettings With {.ConnectionString = Server.ConnectionString("BatchConfig")}
            Dim editor = CType(TypeDescriptor.GetProperties(settings)("ConnectionString").GetEditor(GetType(UITypeEditor)), UITypeEditor)
            Programs.CloseWhenShown(Of SQLConnectionSettingDialog)(
                Sub(d)
                    d.Selection.Database = "BDE"
                    d.ButtonOK.PerformClick()
                End Sub)
            Dim edited As String = editor.EditValue(Nothing, Nothing, settings.ConnectionString)
            Assert.Contains("BDE", edited)
        End Sub

        Public Overrides Sub Dispose()
            MyBase.Dispose()
            Server.Dispose()
        End Sub

    End Class
End Namespace
