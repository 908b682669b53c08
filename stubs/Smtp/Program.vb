' Stand-in for a mail server (SMTP host): listens on 127.0.0.1 (--port N, default 2525) and stores
' each message it receives as "<n>.eml" in its folder (--folder F, default "mail"). It offers no
' encryption and no login, and checks no addresses.
Imports System.Net
Imports System.Net.Sockets
Imports System.Text
Imports System.Threading

Module Program

    Private _folder As String = "mail"
    Private _count As Integer

    Sub Main(ByVal args() As String)
        Dim port As Integer = 2525
        For i As Integer = 0 To args.Length - 2
            If args(i) = "--port" Then port = CInt(args(i + 1))
            If args(i) = "--folder" Then _folder = args(i + 1)
        Next
        Directory.CreateDirectory(_folder)
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("SMTP stand-in listening on 127.0.0.1:{0}, mail in {1}", port, Path.GetFullPath(_folder))
        While True
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Serve(client)) With {.IsBackground = True}
            worker.Start()
        End While
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Try
            Using client
                Dim reader As New StreamReader(client.GetStream(), Encoding.ASCII)
                Dim writer As New StreamWriter(client.GetStream(), Encoding.ASCII) With {.AutoFlush = True, .NewLine = vbCrLf}
                writer.WriteLine("220 localhost SMTP stand-in")
                Do
                    Dim line As String = reader.ReadLine()
                    If line Is Nothing Then Exit Do
                    Dim command As String = line.Split(" "c)(0).ToUpperInvariant()
                    Select Case command
                        Case "EHLO", "HELO"
                            writer.WriteLine("250 localhost")
                        Case "DATA"
                            writer.WriteLine("354 End data with <CR><LF>.<CR><LF>")
                            Dim message As New StringBuilder
                            Do
                                Dim data As String = reader.ReadLine()
                                If data Is Nothing OrElse data = "." Then Exit Do
                                message.AppendLine(If(data.StartsWith(".."), data.Substring(1), data))
                            Loop
                            Dim number As Integer = Interlocked.Increment(_count)
                            File.WriteAllText(Path.Combine(_folder, number & ".eml"), message.ToString())
                            writer.WriteLine("250 OK: queued as " & number)
                        Case "QUIT"
                            writer.WriteLine("221 Bye")
                            Exit Do
                        Case "MAIL", "RCPT", "RSET", "NOOP"
                            writer.WriteLine("250 OK")
                        Case Else
                            writer.WriteLine("502 Command not implemented")
                    End Select
                Loop
            End Using
        Catch ex As IOException
        End Try
    End Sub

End Module
