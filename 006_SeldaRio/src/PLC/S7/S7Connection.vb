Imports System.ComponentModel
Imports System.IO
Imports System.Net.Sockets

Namespace PLC.S7
''' <summary>
''' A connection to a Siemens S7 PLC over ISO-on-TCP (RFC 1006): TCP, then the COTP connection
''' request for the PLC's rack and slot, then the S7 "setup communication" job that agrees on the
''' PDU size.
''' </summary>
Public Class S7Connection

    Private _client As TcpClient

    Public Property Settings As New S7ConnectionSettings

    ''' <summary>
    ''' Connects and sets up the communication; throws when the PLC cannot be reached or refuses.
    ''' </summary>
    Public Sub Connect()
        Disconnect()
        Dim tcp As TCPSettings = Settings.TCPSettings
        _client = New TcpClient()
        Try
            If Not _client.ConnectAsync(tcp.Address, tcp.Port).Wait(tcp.Timeout) Then
                Throw New TimeoutException(String.Format("No answer from {0}:{1} within {2} ms.", tcp.Address, tcp.Port, tcp.Timeout))
            End If
        Catch ex As AggregateException
            Disconnect()
            Throw New IOException(String.Format("Cannot connect to {0}:{1}: {2}", tcp.Address, tcp.Port, ex.InnerException.Message), ex.InnerException)
        Catch ex As TimeoutException
            Disconnect()
            Throw
        End Try
        Dim stream As NetworkStream = _client.GetStream()
        stream.ReadTimeout = tcp.Timeout

        ' COTP connection request: TPDU size 1024, source TSAP 01 00, destination TSAP 01 (rack, slot).
        Send(stream, {&H11, &HE0, 0, 0, 0, 1, 0, &HC0, 1, &HA, &HC1, 2, 1, 0, &HC2, 2, 1, CByte(Settings.Rack * 32 + Settings.Slot)})
        Dim confirm As Byte() = Receive(stream)
        If confirm.Length < 2 OrElse confirm(1) <> &HD0 Then Throw New IOException("The PLC refused the ISO connection (no COTP connection confirm).")

        ' COTP data header, then the S7 job "setup communication" asking for a PDU of 480 bytes.
        Send(stream, {2, &HF0, &H80, &H32, 1, 0, 0, 0, 0, 0, 8, 0, 0, &HF0, 0, 0, 1, 0, 1, 1, &HE0})
        Dim answer As Byte() = Receive(stream)
        If answer.Length < 23 OrElse answer(3) <> &H32 OrElse answer(4) <> 3 OrElse answer(13) <> 0 OrElse answer(14) <> 0 Then
            Throw New IOException("The PLC refused the S7 communication setup.")
        End If
    End Sub

    Public Sub Disconnect()
        If _client IsNot Nothing Then _client.Close()
        _client = Nothing
    End Sub

    ''' <summary>
    ''' Sends a COTP packet inside a TPKT header (version 3, length).
    ''' </summary>
    Private Shared Sub Send(ByVal stream As Stream, ByVal cotp As Byte())
        Dim length As Integer = cotp.Length + 4
        stream.Write({3, 0, CByte(length >> 8), CByte(length And &HFF)}, 0, 4)
        stream.Write(cotp, 0, cotp.Length)
    End Sub

    Private Shared Function Receive(ByVal stream As Stream) As Byte()
        Dim header As Byte() = ReadBytes(stream, 4)
        Return ReadBytes(stream, header(2) * 256 + header(3) - 4)
    End Function

    Private Shared Function ReadBytes(ByVal stream As Stream, ByVal count As Integer) As Byte()
        Dim data(count - 1) As Byte
        Dim read As Integer = 0
        While read < count
            Dim n As Integer = stream.Read(data, read, count - read)
            If n = 0 Then Throw New IOException("The PLC closed the connection.")
            read += n
        End While
        Return data
    End Function

End Class

<TypeConverter(GetType(ExpandableObjectConverter))>
Public Class S7ConnectionSettings
    <Description("Network address and timing of the connection.")>
    Public Property TCPSettings As New TCPSettings
    <Description("Rack of the CPU.")>
    Public Property Rack As Integer = 0
    <Description("Slot of the CPU (2 for an S7-300, 0 or 1 for an S7-1200/1500).")>
    Public Property Slot As Integer = 2

    Public Overrides Function ToString() As String
        Return String.Format("S7 PLC {0} (rack {1}, slot {2})", TCPSettings.Address, Rack, Slot)
    End Function
End Class

<TypeConverter(GetType(ExpandableObjectConverter))>
Public Class TCPSettings
    <Description("Host name or IP address of the PLC.")>
    Public Property Address As String = ""
    <Description("TCP port of ISO-on-TCP.")>
    Public Property Port As Integer = 102
    <Description("Time in milliseconds to wait for the connection and for each answer.")>
    Public Property Timeout As Integer = 3000

    Public Overrides Function ToString() As String
        Return Address & ":" & Port
    End Function
End Class
End Namespace
