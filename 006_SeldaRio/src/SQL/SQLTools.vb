Imports System.Data.SqlClient

Namespace SQL
''' <summary>
''' Backups and database files made through a SQL Server.
''' </summary>
Public Class SQLTools

    ''' <summary>
    ''' Writes a full backup of the database of connectionString (its Initial Catalog) into
    ''' fileName, on the machine of the server.
    ''' </summary>
    Public Shared Sub BackupDatabaseToFile(ByVal connectionString As String, ByVal fileName As String)
        Dim database As String = New SqlConnectionStringBuilder(connectionString).InitialCatalog
        Using connection As New SqlConnection(connectionString)
            connection.Open()
            Using command As New SqlCommand(String.Format("BACKUP DATABASE [{0}] TO DISK = @file", database.Replace("]", "]]")), connection)
                command.Parameters.AddWithValue("@file", fileName)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>
    ''' Restores the SQL Server backup bakFileName on the server of connectionString as a database
    ''' whose data file is mdfFile (log file beside it, .ldf), then detaches it, so the files can be
    ''' copied into a project. databaseName defaults to the name of mdfFile.
    ''' </summary>
    Public Shared Sub BakToMdf(ByVal connectionString As String, ByVal bakFileName As String, ByVal mdfFile As IO.FileInfo, ByVal databaseName As String)
        If String.IsNullOrEmpty(databaseName) Then databaseName = IO.Path.GetFileNameWithoutExtension(mdfFile.Name) & "_" & Guid.NewGuid.ToString("N")
        If Not mdfFile.Directory.Exists Then mdfFile.Directory.Create()
        Dim builder As New SqlConnectionStringBuilder(connectionString) With {.InitialCatalog = "master"}
        Using connection As New SqlConnection(builder.ConnectionString)
            connection.Open()
            Dim files As New List(Of String())
            Using command As New SqlCommand("RESTORE FILELISTONLY FROM DISK = @bak", connection)
                command.Parameters.AddWithValue("@bak", bakFileName)
                Using reader = command.ExecuteReader
                    While reader.Read
                        files.Add({reader.GetString(0), reader.GetString(2)})
                    End While
                End Using
            End Using
            Using command As New SqlCommand("", connection)
                Dim moves As New List(Of String)
                For i As Integer = 0 To files.Count - 1
                    moves.Add(String.Format("MOVE @logical{0} TO @physical{0}", i))
                    command.Parameters.AddWithValue("@logical" & i, files(i)(0))
                    command.Parameters.AddWithValue("@physical" & i, If(files(i)(1) = "L", IO.Path.ChangeExtension(mdfFile.FullName, ".ldf"), mdfFile.FullName))
                Next
                command.CommandText = String.Format("RESTORE DATABASE [{0}] FROM DISK = @bak WITH {1}", databaseName.Replace("]", "]]"), String.Join(", ", moves))
                command.Parameters.AddWithValue("@bak", bakFileName)
                command.ExecuteNonQuery()
            End Using
            Using command As New SqlCommand("EXEC sp_detach_db @name", connection)
                command.Parameters.AddWithValue("@name", databaseName)
                command.ExecuteNonQuery()
            End Using
        End Using
    End Sub
End Class
End Namespace
