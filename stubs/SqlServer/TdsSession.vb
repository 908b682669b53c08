' One client connection of the SQL Server stand-in: TDS packets in and out, login, SQL batches and
' sp_executesql calls, each answered with the tokens SqlClient reads.
Imports System.Net.Sockets

Public Class TdsSession

    Private Const PacketSqlBatch As Byte = 1, PacketRpc As Byte = 3, PacketReply As Byte = 4
    Private Const PacketAttention As Byte = 6, PacketLogin7 As Byte = &H10, PacketPrelogin As Byte = &H12

    Private ReadOnly _client As TcpClient
    Private ReadOnly _stream As NetworkStream
    Private ReadOnly _engine As SqlEngine
    Private ReadOnly _password As String
    Private _packetSize As Integer = 4096

    Public Sub New(ByVal client As TcpClient, ByVal engine As SqlEngine, ByVal password As String)
        _client = client
        _stream = client.GetStream()
        _engine = engine
        _password = password
    End Sub

    Public Sub Run()
        Try
            While True
                Dim type As Byte
                Dim message As Byte() = ReadMessage(type)
                If message Is Nothing Then Exit While
                Dim reply As New TdsWriter()
                Select Case type
                    Case PacketPrelogin
                        WritePrelogin(reply)
                    Case PacketLogin7
                        If Not Login(message, reply) Then
                            Send(reply)
                            Exit While
                        End If
                    Case PacketSqlBatch
                        Dim text As String = Encoding.Unicode.GetString(message, SkipAllHeaders(message), message.Length - SkipAllHeaders(message))
                        WriteResults(reply, _engine.ExecuteBatch(text, Nothing), False)
                    Case PacketRpc
                        ExecuteRpc(message, reply)
                    Case PacketAttention
                        reply.Done(&H20, 0, False)
                    Case Else
                        Exit While
                End Select
                Send(reply)
            End While
        Catch ex As IOException
            ' The client went away.
        Catch ex As Exception
            Console.Error.WriteLine(ex)
        Finally
            _client.Close()
        End Try
    End Sub

    Private Function ReadMessage(ByRef type As Byte) As Byte()
        Dim message As New MemoryStream()
        Dim header(7) As Byte
        Do
            If Not ReadFully(header) Then Return Nothing
            type = header(0)
            Dim body(header(2) * 256 + header(3) - 9) As Byte
            If Not ReadFully(body) Then Return Nothing
            message.Write(body, 0, body.Length)
        Loop Until (header(1) And 1) = 1
        Return message.ToArray()
    End Function

    Private Function ReadFully(ByVal buffer As Byte()) As Boolean
        Dim read As Integer = 0
        While read < buffer.Length
            Dim n As Integer = _stream.Read(buffer, read, buffer.Length - read)
            If n = 0 Then Return False
            read += n
        End While
        Return True
    End Function

    Private Sub Send(ByVal reply As TdsWriter)
        Dim data As Byte() = reply.ToArray()
        Dim offset As Integer = 0
        Dim packetId As Byte = 1
        Do
            Dim size As Integer = Math.Min(_packetSize - 8, data.Length - offset)
            Dim last As Boolean = offset + size >= data.Length
            Dim length As Integer = size + 8
            Dim header As Byte() = {PacketReply, If(last, 1, 0), CByte(length >> 8), CByte(length And &HFF), 0, 0, packetId, 0}
            _stream.Write(header, 0, 8)
            _stream.Write(data, offset, size)
            offset += size
            packetId = CByte((packetId + 1) And &HFF)
            If last Then Exit Do
        Loop
        _stream.Flush()
    End Sub

    ''' <summary>
    ''' Version 15.0, no encryption (the stand-in has no TLS), no MARS.
    ''' </summary>
    Private Shared Sub WritePrelogin(ByVal reply As TdsWriter)
        Dim options As Byte()() = {New Byte() {15, 0, 7, &HD0, 0, 0}, New Byte() {2}, New Byte() {0}, New Byte() {}, New Byte() {0}}
        Dim offset As Integer = options.Length * 5 + 1
        For i As Integer = 0 To options.Length - 1
            reply.Bytes(CByte(i), CByte(offset >> 8), CByte(offset And &HFF), 0, CByte(options(i).Length))
            offset += options(i).Length
        Next
        reply.Bytes(&HFF)
        For Each item In options
            reply.Bytes(item)
        Next
    End Sub

    Private Function Login(ByVal message As Byte(), ByVal reply As TdsWriter) As Boolean
        _packetSize = Math.Max(512, Math.Min(32767, BitConverter.ToInt32(message, 8)))
        Dim field = Function(at As Integer) Encoding.Unicode.GetString(message, BitConverter.ToUInt16(message, at), 2 * BitConverter.ToUInt16(message, at + 2))
        Dim user As String = field(40)
        ' The password is sent with each byte's halves swapped and XORed with A5 (TDS LOGIN7).
        Dim secret As Byte() = Encoding.Unicode.GetBytes(field(44))
        For i As Integer = 0 To secret.Length - 1
            Dim b As Integer = secret(i) Xor &HA5
            secret(i) = CByte(((b << 4) And &HF0) Or (b >> 4))
        Next
        Dim database As String = field(68)
        If database = "" Then database = "master"

        If Not user.Equals("sa", StringComparison.OrdinalIgnoreCase) OrElse Encoding.Unicode.GetString(secret) <> _password Then
            reply.Error(18456, 14, String.Format("Login failed for user '{0}'.", user))
            reply.Done(2, 0, False)
            Return False
        End If
        Try
            _engine.UseDatabase(database)
        Catch ex As SqlEngine.SqlError
            reply.Error(4060, 11, String.Format("Cannot open database ""{0}"" requested by the login. The login failed.", database))
            reply.Done(2, 0, False)
            Return False
        End Try
        reply.EnvChange(1, _engine.CurrentDatabase, "master")
        reply.CollationChange()
        reply.LoginAck()
        reply.EnvChange(4, _packetSize.ToString(), "4096")
        reply.Done(0, 0, False)
        Return True
    End Function

    Private Shared Function SkipAllHeaders(ByVal message As Byte()) As Integer
        Return BitConverter.ToInt32(message, 0)
    End Function

    ''' <summary>
    ''' Runs sp_executesql (by id 10 or by name): the statement, its parameter list and the values.
    ''' </summary>
    Private Sub ExecuteRpc(ByVal message As Byte(), ByVal reply As TdsWriter)
        Dim reader As New TdsReader(message, SkipAllHeaders(message))
        Dim nameLength As Integer = reader.Word()
        Dim procedure As String = If(nameLength = &HFFFF, If(reader.Word() = 10, "sp_executesql", "?"), reader.Text(nameLength))
        reader.Word()
        Dim values As New List(Of KeyValuePair(Of String, Object))
        While Not reader.AtEnd AndAlso reader.Peek() <> &HFF AndAlso reader.Peek() <> &H80
            Dim name As String = reader.Text(reader.Byte())
            reader.Byte()
            values.Add(New KeyValuePair(Of String, Object)(name, reader.TypedValue()))
        End While
        If Not procedure.EndsWith("sp_executesql", StringComparison.OrdinalIgnoreCase) OrElse values.Count = 0 Then
            reply.Error(2812, 16, String.Format("Could not find stored procedure '{0}'.", procedure))
            reply.Done(2, 0, False)
            Return
        End If
        Dim parameters = values.Skip(2).Where(Function(v) v.Key <> "").ToDictionary(Function(v) v.Key, Function(v) v.Value)
        Dim results = _engine.ExecuteBatch(CStr(values(0).Value), parameters)
        WriteResults(reply, results, True)
        If Not results.Any(Function(r) r.ErrorNumber <> 0) Then
            reply.ReturnStatus(0)
            reply.DoneProc()
        End If
    End Sub

    Private Shared Sub WriteResults(ByVal reply As TdsWriter, ByVal results As List(Of SqlEngine.StatementResult), ByVal inProc As Boolean)
        If results.Count = 0 Then
            reply.Done(0, 0, inProc)
            If inProc Then Return
        End If
        For i As Integer = 0 To results.Count - 1
            Dim result = results(i)
            Dim more As Boolean = i < results.Count - 1 OrElse inProc
            If result.ErrorNumber <> 0 Then
                reply.Error(result.ErrorNumber, 16, result.ErrorMessage)
                reply.Done(2, 0, False)
                Exit For
            End If
            If result.Columns IsNot Nothing Then
                reply.ColumnMetadata(result.Columns)
                For Each row In result.Rows
                    reply.Row(result.Columns, row)
                Next
                reply.Done(If(more, 1, 0) Or &H10, result.Rows.Count, inProc, True)
            Else
                reply.Done(If(more, 1, 0) Or If(result.RowCount >= 0, &H10, 0), Math.Max(0, result.RowCount), inProc)
            End If
        Next
    End Sub

End Class
