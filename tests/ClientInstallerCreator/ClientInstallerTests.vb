Imports Client_Installer_Creator

Namespace ClientInstallerCreator
    Public Class ClientInstallerTests
        Implements IDisposable

        Private ReadOnly Folder As String = Programs.NewTempFolder()
        Private ReadOnly Window As New Main()
        Private ReadOnly Messages As New List(Of String)
        Private ReadOnly Output As String

        Public Sub New()
            ' Random contents do not compress, so the installer's size shows that it holds them.
            Dim random As New Random(1)
            For Each name In {"sql.exe", "visxpert.exe", "batchxpert.exe", "plant.bxbak"}
                Dim data(20000) As Byte
                random.NextBytes(data)
                IO.File.WriteAllBytes(Path.Combine(Folder, name), data)
            Next
            ' The boxes are bound to the settings once the window shows, so they are filled after.
            Window.Show()
            Window.FileNameSelectionTextBoxSql.FileNameString = Path.Combine(Folder, "sql.exe")
            Window.FileNameSelectionTextBoxGP.FileNameString = Path.Combine(Folder, "visxpert.exe")
            Window.FileNameSelectionTextBoxBx.FileNameString = Path.Combine(Folder, "batchxpert.exe")
            Window.FileNameSelectionTextBoxPrj.FileNameString = Path.Combine(Folder, "plant.bxbak")
            Window.FileNameSelectionTextBoxOut.FileNameString = Path.Combine(Folder, "x.exe")
            Output = Path.Combine(Folder, "Plant A Client Installer.exe")
        End Sub

        Private Sub Create()
            Dim shown As Integer = Messages.Count
            Using timer = Programs.CloseMessageBoxes(Messages)
                Window.ButtonCreate.PerformClick()
                Programs.WaitFor(Function() Messages.Count > shown, 60)
            End Using
        End Sub

        <Fact>
        Public Sub CreateInstallerBuildsOneExeHoldingTheFourFiles()
            Window.TextBoxProj.Text = "Plant A"
            Assert.Equal(Output, Window.FileNameSelectionTextBoxOut.FileNameString)
            ' The boxes are bound to the settings that the program keeps for its next start.
            Assert.Equal(Path.Combine(Folder, "sql.exe"), Client_Installer_Creator.My.MySettings.Default.SqlInstaller)
            Create()
            Assert.Equal({"Installer Created successfully"}, Messages)
            Dim installer As Byte() = IO.File.ReadAllBytes(Output)
            Assert.Equal("MZ", Text.Encoding.ASCII.GetString(installer, 0, 2))
            Assert.True(installer.Length > 4 * 20000)
        End Sub

        <Fact>
        Public Sub AProjectNameWithAnUmlautNamesTheInstaller()
            Window.TextBoxProj.Text = "Anlage Süd"
            Create()
            Assert.Equal({"Installer Created successfully"}, Messages)
            Assert.True(IO.File.Exists(Path.Combine(Folder, "Anlage Süd Client Installer.exe")))
        End Sub

        <Fact>
        Public Sub MissingInputIsNamedAndNothingIsBuilt()
            Window.TextBoxProj.Text = "Plant A"
            Window.FileNameSelectionTextBoxSql.FileNameString = ""
            Create()
            Window.FileNameSelectionTextBoxSql.FileNameString = Path.Combine(Folder, "sql.exe")
            IO.File.Delete(Path.Combine(Folder, "visxpert.exe"))
            Create()
            Assert.Equal({"please select an valid SQL Installer Name", "please select an valid GraphPic Installer Name"}, Messages)
            Assert.False(IO.File.Exists(Output))
        End Sub

        <Fact>
        Public Sub BrokenTokenShowsTheOutputOfMakensis()
            ' A quote in the project name breaks the script's Name line.
            Window.TextBoxProj.Text = "Plant ""A"
            Create()
            Assert.Contains("the creation of the Installer failed!", Messages.Single())
            Assert.Contains("Name", Messages.Single())
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Window.Dispose()
        End Sub

    End Class
End Namespace
