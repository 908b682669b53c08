Imports System.Data.SqlClient
Imports System.Net
Imports System.Net.Sockets

''' <summary>
''' The SQL Server stand-in (stubs/SqlServer) on a free loopback port with a data folder of its own.
''' </summary>
Public Class SqlServerStandIn
    Implements IDisposable

    Public ReadOnly Port As Integer
    Public ReadOnly DataFolder As String = Programs.NewTempFolder()
    Private ReadOnly _process As Process

    Public Sub New()
        Dim probe As New TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        Port = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
        Dim exe As String = Path.Combine(Programs.Root, "stubs", "SqlServer", "bin", "Debug", "net48", "SqlServer.exe")
        Dim info As New ProcessStartInfo("mono", String.Format("""{0}"" --port {1} --data ""{2}""", exe, Port, DataFolder))
        info.UseShellExecute = False
        info.RedirectStandardOutput = True
        _process = Process.Start(info)
        _process.StandardOutput.ReadLine()
    End Sub

    Public Function ConnectionString(ByVal database As String) As String
        Return String.Format("Data Source=127.0.0.1,{0};Initial Catalog={1};User ID=sa;Password=x;Pooling=false", Port, database)
    End Function

    ''' <summary>
    ''' Creates the database when it is missing, then runs each statement in it.
    ''' </summary>
    Public Sub Execute(ByVal database As String, ByVal ParamArray statements() As String)
        If Not IO.File.Exists(Path.Combine(DataFolder, database & ".db")) Then
            Using master As New SqlConnection(ConnectionString("master"))
                master.Open()
                Call New SqlCommand("CREATE DATABASE [" & database & "]", master).ExecuteNonQuery()
            End Using
        End If
        Using connection As New SqlConnection(ConnectionString(database))
            connection.Open()
            For Each statement In statements
                Call New SqlCommand(statement, connection).ExecuteNonQuery()
            Next
        End Using
    End Sub

    ''' <summary>
    ''' The rows of a query, each as its values joined by "|".
    ''' </summary>
    Public Function Rows(ByVal database As String, ByVal query As String) As List(Of String)
        Dim result As New List(Of String)
        Using connection As New SqlConnection(ConnectionString(database))
            connection.Open()
            Using reader = New SqlCommand(query, connection).ExecuteReader()
                While reader.Read()
                    result.Add(String.Join("|", Enumerable.Range(0, reader.FieldCount).Select(Function(i) Convert.ToString(reader.GetValue(i), Globalization.CultureInfo.InvariantCulture))))
                End While
            End Using
        End Using
        Return result
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        If Not _process.HasExited Then _process.Kill()
        _process.Dispose()
    End Sub

End Class
