' Stand-in for Microsoft SQL Server, for trying and testing the suite on a machine without one.
' It speaks the part of TDS 7.4 that System.Data.SqlClient uses (no encryption) on 127.0.0.1 and
' keeps each database as one SQLite file "<name>.db" in its data folder.
'   SqlServer.exe --port 14330 --data <folder> [--password <sa password>]
' Logins: user "sa" with the password given (default "x").
' With the environment variable SQLSTANDIN_TRACE set, it prints each batch it receives.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program

    Function Main(ByVal args() As String) As Integer
        Dim port As Integer = 14330
        Dim data As String = "data"
        Dim password As String = "x"
        For i As Integer = 0 To args.Length - 2
            Select Case args(i)
                Case "--port" : port = CInt(args(i + 1))
                Case "--data" : data = args(i + 1)
                Case "--password" : password = args(i + 1)
            End Select
        Next
        Directory.CreateDirectory(data)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SQL Server stand-in listening on 127.0.0.1:{0}, data in {1}", port, Path.GetFullPath(data))
        While True
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim session As New TdsSession(client, New SqlEngine(Path.GetFullPath(data)), password)
            Dim worker As New Thread(AddressOf session.Run) With {.IsBackground = True}
            worker.Start()
        End While
        Return 0
    End Function

End Module
