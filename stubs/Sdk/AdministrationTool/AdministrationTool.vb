' Stand-in for the BatchXpert SDK's "BatchXpert Project Administration Tool.exe", a host program.
' It makes and restores BatchXpert backups (.bxbak): a zip holding Database.Sql.zip (a SQL Server
' backup of BatchConfig and BDE) and GraphPic8.Project.zip (the HMI project), as its command line
' asks:
'   -backup "<file.bxbak>" -content db|visu|all [-gui] [-close]
'   -restoretodir "<file.bxbak>" -dir "<folder>" -content all [-gui]
' The databases and the project are those of the installation's settings (appSettings entry
' GeneralBatchXpertSettings of this program's .exe.config).
Imports SeldaRio.BatchXpert.Configuration

Module AdministrationTool

    Function Main(ByVal args As String()) As Integer
        Dim values As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)
        For i As Integer = 0 To args.Length - 1
            If args(i).StartsWith("-") Then values(args(i).Substring(1)) = If(i + 1 < args.Length AndAlso Not args(i + 1).StartsWith("-"), args(i + 1), "")
        Next
        Try
            Dim content As String = If(values.ContainsKey("content"), values("content").ToLower, "all")
            If values.ContainsKey("backup") Then
                Backup(values("backup"), content)
            ElseIf values.ContainsKey("restoretodir") Then
                ZipFile.ExtractToDirectory(values("restoretodir"), values("dir"))
            Else
                Console.Error.WriteLine("-backup or -restoretodir expected")
                Return 2
            End If
            Return 0
        Catch ex As Exception
            Console.Error.WriteLine(ex.Message)
            Return 1
        End Try
    End Function

    Private Sub Backup(ByVal file As String, ByVal content As String)
        Dim work As String = Path.Combine(Path.GetTempPath(), "bxbackup-" & Guid.NewGuid.ToString("N"))
        Dim package As String = Path.Combine(work, "package")
        Directory.CreateDirectory(package)
        Try
            Dim settings = GeneralBatchXpertSettings.Instance
            If content = "db" OrElse content = "all" Then
                Dim sql As String = Path.Combine(work, "sql")
                Directory.CreateDirectory(sql)
                For Each connection In {settings.BatchConfigConnection, settings.BdeConnection}
                    Dim database As String = New Data.SqlClient.SqlConnectionStringBuilder(connection).InitialCatalog
                    SeldaRio.SQL.SQLTools.BackupDatabaseToFile(connection, Path.Combine(sql, database & ".bak"))
                Next
                ZipFile.CreateFromDirectory(sql, Path.Combine(package, "Database.Sql.zip"))
            End If
            Dim visu As FileInfo = settings.ProjectFile?.GetVisuProjectFile()
            If (content = "visu" OrElse content = "all") AndAlso visu IsNot Nothing Then
                ZipFile.CreateFromDirectory(visu.DirectoryName, Path.Combine(package, "GraphPic8.Project.zip"))
            End If
            IO.File.Delete(file)
            ZipFile.CreateFromDirectory(package, file)
        Finally
            Directory.Delete(work, True)
        End Try
    End Sub
End Module
