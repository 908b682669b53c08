' Stand-in for a Siemens S7 PLC (a device): listens on 127.0.0.1 (port 102, or --port N) and answers
' the ISO-on-TCP handshake of SeldaRio.PLC.S7.S7Connection: the COTP connection request with a
' connection confirm, and the S7 setup communication job with an acknowledgement (PDU 480).
' It holds no data and answers nothing else.
Imports System.Net
Imports System.Net.Sockets
Imports System.Threading

Module Program

    Sub Main(ByVal args() As String)
        Dim port As Integer = 102
        If args.Length = 2 AndAlso args(0) = "--port" Then port = CInt(args(1))
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        listener.Start()
        Console.WriteLine("S7 PLC stand-in listening on 127.0.0.1:{0}", port)
        While True
            Dim client As TcpClient = listener.AcceptTcpClient()
            Dim worker As New Thread(Sub() Serve(client)) With {.IsBackground = True}
            worker.Start()
        End While
    End Sub

    Private Sub Serve(ByVal client As TcpClient)
        Try
            Using client
                Dim stream As NetworkStream = client.GetStream()
                Do
                    Dim header(3) As Byte
                    If stream.Read(header, 0, 4) < 4 Then Exit Do
                    Dim body(header(2) * 256 + header(3) - 5) As Byte
                    Dim read As Integer = 0
                    While read < body.Length
                        Dim n As Integer = stream.Read(body, read, body.Length - read)
                        If n = 0 Then Exit Do
                        read += n
                    End While
                    If body(1) = &HE0 Then
                        ' Connection confirm, echoing the caller's reference.
                        Reply(stream, {6, &HD0, body(4), body(5), 0, 1, 0})
                    ElseIf body(1) = &HF0 AndAlso body.Length > 13 AndAlso body(3) = &H32 AndAlso body(13) = &HF0 Then
                        ' Ack data of the setup communication: no error, PDU 480.
                        Reply(stream, {2, &HF0, &H80, &H32, 3, 0, 0, body(7), body(8), 0, 8, 0, 0, 0, 0, &HF0, 0, 0, 1, 0, 1, 1, &HE0})
                    End If
                Loop
            End Using
        Catch ex As IOException
        End Try
    End Sub

    Private Sub Reply(ByVal stream As Stream, ByVal cotp As Byte())
        Dim length As Integer = cotp.Length + 4
        stream.Write({3, 0, CByte(length >> 8), CByte(length And &HFF)}, 0, 4)
        stream.Write(cotp, 0, cotp.Length)
    End Sub

End Module
