' Part of the SQL Server stand-in: writes the TDS reply tokens, and reads the typed values of RPC
' parameters.
Public Class TdsWriter

    Private ReadOnly _data As New MemoryStream()

    ' Latin1_General_CI_AS
    Private Shared ReadOnly Collation As Byte() = {9, 4, &HD0, 0, &H34}
    Private Shared ReadOnly BaseDate As New Date(1900, 1, 1)

    Public Function ToArray() As Byte()
        Return _data.ToArray()
    End Function

    Public Sub Bytes(ByVal ParamArray values() As Byte)
        _data.Write(values, 0, values.Length)
    End Sub

    Private Sub Word(ByVal value As Integer)
        Bytes(BitConverter.GetBytes(CUShort(value)))
    End Sub

    Private Sub Int(ByVal value As Integer)
        Bytes(BitConverter.GetBytes(value))
    End Sub

    Private Sub BText(ByVal text As String)
        Bytes(CByte(text.Length))
        Bytes(Encoding.Unicode.GetBytes(text))
    End Sub

    Private Sub USText(ByVal text As String)
        Word(text.Length)
        Bytes(Encoding.Unicode.GetBytes(text))
    End Sub

    ''' <summary>
    ''' Writes a token whose body starts with its USHORT length.
    ''' </summary>
    Private Sub Token(ByVal token As Byte, ByVal body As Action(Of TdsWriter))
        Dim inner As New TdsWriter()
        body(inner)
        Dim data As Byte() = inner.ToArray()
        Bytes(token)
        Word(data.Length)
        Bytes(data)
    End Sub

    Public Sub EnvChange(ByVal type As Byte, ByVal newValue As String, ByVal oldValue As String)
        Token(&HE3, Sub(w)
                        w.Bytes(type)
                        w.BText(newValue)
                        w.BText(oldValue)
                    End Sub)
    End Sub

    Public Sub CollationChange()
        Token(&HE3, Sub(w)
                        w.Bytes(7, CByte(Collation.Length))
                        w.Bytes(Collation)
                        w.Bytes(0)
                    End Sub)
    End Sub

    Public Sub LoginAck()
        Token(&HAD, Sub(w)
                        w.Bytes(1, &H74, 0, 0, 4)
                        w.BText("Microsoft SQL Server")
                        w.Bytes(15, 0, 7, &HD0)
                    End Sub)
    End Sub

    Public Sub [Error](ByVal number As Integer, ByVal severity As Byte, ByVal message As String)
        Token(&HAA, Sub(w)
                        w.Int(number)
                        w.Bytes(1, severity)
                        w.USText(message)
                        w.BText("SqlServerStandIn")
                        w.BText("")
                        w.Int(1)
                    End Sub)
    End Sub

    ''' <summary>
    ''' The command code C1 marks a SELECT, whose count SqlClient does not add to RecordsAffected.
    ''' </summary>
    Public Sub Done(ByVal status As Integer, ByVal rowCount As Long, ByVal inProc As Boolean, Optional ByVal isSelect As Boolean = False)
        Bytes(If(inProc, &HFF, &HFD))
        Word(status)
        Word(If(isSelect, &HC1, &HC3))
        Bytes(BitConverter.GetBytes(rowCount))
    End Sub

    Public Sub DoneProc()
        Bytes(&HFE)
        Word(0)
        Word(&HE0)
        Bytes(BitConverter.GetBytes(0L))
    End Sub

    Public Sub ReturnStatus(ByVal value As Integer)
        Bytes(&H79)
        Int(value)
    End Sub

    Public Sub ColumnMetadata(ByVal columns As List(Of SqlEngine.Column))
        Bytes(&H81)
        Word(columns.Count)
        For Each column In columns
            Int(0)
            Word(&H9)
            Select Case column.Kind
                Case SqlEngine.Kind.Int : Bytes(&H26, 4)
                Case SqlEngine.Kind.BigInt : Bytes(&H26, 8)
                Case SqlEngine.Kind.Float : Bytes(&H6D, 8)
                Case SqlEngine.Kind.Bit : Bytes(&H68, 1)
                Case SqlEngine.Kind.DateTime : Bytes(&H6F, 8)
                Case SqlEngine.Kind.Binary
                    Bytes(&HA5)
                    Word(&HFFFF)
                Case Else
                    Bytes(&HE7)
                    Word(&HFFFF)
                    Bytes(Collation)
            End Select
            BText(column.Name)
        Next
        ' Browse mode: the base table and which columns are its key (TABNAME, COLINFO).
        Dim table As String = columns.Select(Function(c) c.BaseTable).FirstOrDefault(Function(t) t IsNot Nothing)
        If table Is Nothing Then Return
        Token(&HA4, Sub(w)
                        w.Bytes(1)
                        w.USText(table)
                    End Sub)
        Token(&HA5, Sub(w)
                        For i As Integer = 0 To columns.Count - 1
                            w.Bytes(CByte(i + 1), If(columns(i).BaseTable Is Nothing, 0, 1), If(columns(i).BaseTable Is Nothing, 4, If(columns(i).IsKey, 8, 0)))
                        Next
                    End Sub)
    End Sub

    Public Sub Row(ByVal columns As List(Of SqlEngine.Column), ByVal values As Object())
        Bytes(&HD1)
        For i As Integer = 0 To columns.Count - 1
            Dim value As Object = values(i)
            Dim kind As SqlEngine.Kind = columns(i).Kind
            If value Is Nothing OrElse TypeOf value Is DBNull Then
                If kind = SqlEngine.Kind.Binary OrElse kind = SqlEngine.Kind.NVarChar Then
                    Bytes(BitConverter.GetBytes(ULong.MaxValue))
                Else
                    Bytes(0)
                End If
                Continue For
            End If
            Select Case kind
                Case SqlEngine.Kind.Int
                    Bytes(4)
                    Int(Convert.ToInt32(value))
                Case SqlEngine.Kind.BigInt
                    Bytes(8)
                    Bytes(BitConverter.GetBytes(Convert.ToInt64(value)))
                Case SqlEngine.Kind.Float
                    Bytes(8)
                    Bytes(BitConverter.GetBytes(Convert.ToDouble(value)))
                Case SqlEngine.Kind.Bit
                    Bytes(1, If(SqlEngine.ToBoolean(value), 1, 0))
                Case SqlEngine.Kind.DateTime
                    Dim time As Date = SqlEngine.ToDate(value)
                    Bytes(8)
                    Int((time.Date - BaseDate).Days)
                    Int(CInt(Math.Round(time.TimeOfDay.TotalMilliseconds * 0.3)))
                Case Else
                    Dim data As Byte() = If(kind = SqlEngine.Kind.Binary, CType(value, Byte()), Encoding.Unicode.GetBytes(SqlEngine.ToText(value)))
                    ' PLP: total length, one chunk, terminator.
                    Bytes(BitConverter.GetBytes(CULng(data.Length)))
                    If data.Length > 0 Then
                        Int(data.Length)
                        Bytes(data)
                    End If
                    Int(0)
            End Select
        Next
    End Sub

End Class

''' <summary>
''' Reads the parts of an RPC request.
''' </summary>
Public Class TdsReader

    Private ReadOnly _data As Byte()
    Private _at As Integer

    Public Sub New(ByVal data As Byte(), ByVal start As Integer)
        _data = data
        _at = start
    End Sub

    Public ReadOnly Property AtEnd As Boolean
        Get
            Return _at >= _data.Length
        End Get
    End Property

    Public Function Peek() As Byte
        Return _data(_at)
    End Function

    Public Function [Byte]() As Byte
        _at += 1
        Return _data(_at - 1)
    End Function

    Public Function Word() As Integer
        _at += 2
        Return BitConverter.ToUInt16(_data, _at - 2)
    End Function

    Private Function Take(ByVal count As Integer) As Byte()
        Dim part(count - 1) As Byte
        Array.Copy(_data, _at, part, 0, count)
        _at += count
        Return part
    End Function

    Public Function Text(ByVal characters As Integer) As String
        Return Encoding.Unicode.GetString(Take(2 * characters))
    End Function

    ''' <summary>
    ''' Reads a TYPE_INFO and the value that follows it; NULL comes back as DBNull.
    ''' </summary>
    Public Function TypedValue() As Object
        Dim type As Byte = [Byte]()
        Select Case type
            Case &H30, &H32 : Return Take(1)(0)
            Case &H34 : Return BitConverter.ToInt16(Take(2), 0)
            Case &H38 : Return BitConverter.ToInt32(Take(4), 0)
            Case &H7F : Return BitConverter.ToInt64(Take(8), 0)
            Case &H3E : Return BitConverter.ToDouble(Take(8), 0)
            Case &H26, &H68, &H6D, &H6F, &H6E, &H24
                [Byte]()
                Dim length As Integer = [Byte]()
                If length = 0 Then Return DBNull.Value
                Dim value As Byte() = Take(length)
                Select Case type
                    Case &H26 : Return If(length = 1, value(0), If(length = 2, BitConverter.ToInt16(value, 0), If(length = 4, BitConverter.ToInt32(value, 0), BitConverter.ToInt64(value, 0))))
                    Case &H68 : Return value(0) <> 0
                    Case &H6D : Return If(length = 4, BitConverter.ToSingle(value, 0), BitConverter.ToDouble(value, 0))
                    Case &H6F : Return ReadDateTime(value, length)
                    Case &H24 : Return New Guid(value).ToString()
                    Case Else : Return If(length = 4, BitConverter.ToInt32(value, 0) / 10000.0, ((CLng(BitConverter.ToInt32(value, 0)) << 32) Or BitConverter.ToUInt32(value, 4)) / 10000.0)
                End Select
            Case &H6A, &H6C
                [Byte]()
                [Byte]()
                Dim scale As Integer = [Byte]()
                Dim length As Integer = [Byte]()
                If length = 0 Then Return DBNull.Value
                Dim value As Byte() = Take(length)
                Dim magnitude As Decimal = 0
                For i As Integer = length - 1 To 1 Step -1
                    magnitude = magnitude * 256 + value(i)
                Next
                Return CDbl(If(value(0) = 1, 1, -1) * magnitude / CDec(Math.Pow(10, scale)))
            Case &H28, &H29, &H2A
                Dim scale As Integer = If(type = &H28, 0, [Byte]())
                Dim length As Integer = [Byte]()
                If length = 0 Then Return DBNull.Value
                Dim value As Byte() = Take(length)
                Dim timeLength As Integer = If(type = &H28, 0, length - If(type = &H29, 0, 3))
                Dim ticks As Long = 0
                For i As Integer = timeLength - 1 To 0 Step -1
                    ticks = ticks * 256 + value(i)
                Next
                ticks *= CLng(Math.Pow(10, 7 - scale))
                If type = &H29 Then Return New TimeSpan(ticks).ToString()
                Dim days As Integer = value(timeLength) Or (CInt(value(timeLength + 1)) << 8) Or (CInt(value(timeLength + 2)) << 16)
                Return New Date(1, 1, 1).AddDays(days).AddTicks(ticks)
            Case &HE7, &HA7, &HEF, &HAF, &HA5, &HAD
                Dim maxLength As Integer = Word()
                Dim isText As Boolean = type <> &HA5 AndAlso type <> &HAD
                If isText Then Take(5)
                Dim value As Byte()
                If maxLength = &HFFFF Then
                    value = ReadPlp()
                Else
                    Dim length As Integer = Word()
                    value = If(length = &HFFFF, Nothing, Take(length))
                End If
                If value Is Nothing Then Return DBNull.Value
                If Not isText Then Return value
                Return If(type = &HE7 OrElse type = &HEF, Encoding.Unicode.GetString(value), Encoding.Default.GetString(value))
            Case &H63, &H23, &H22
                ' NTEXT, TEXT, IMAGE: long length, collation of the texts, then the long value.
                Take(4)
                If type <> &H22 Then Take(5)
                Dim length As Integer = BitConverter.ToInt32(Take(4), 0)
                If length = -1 Then Return DBNull.Value
                Dim value As Byte() = Take(length)
                Return If(type = &H63, Encoding.Unicode.GetString(value), If(type = &H23, CObj(Encoding.Default.GetString(value)), value))
            Case Else
                Throw New NotSupportedException("Parameter type 0x" & type.ToString("X2"))
        End Select
    End Function

    Private Function ReadPlp() As Byte()
        Dim total As ULong = BitConverter.ToUInt64(Take(8), 0)
        If total = ULong.MaxValue Then Return Nothing
        Dim data As New MemoryStream()
        Do
            Dim chunk As Integer = BitConverter.ToInt32(Take(4), 0)
            If chunk = 0 Then Exit Do
            data.Write(Take(chunk), 0, chunk)
        Loop
        Return data.ToArray()
    End Function

    Private Shared Function ReadDateTime(ByVal value As Byte(), ByVal length As Integer) As Date
        If length = 4 Then Return New Date(1900, 1, 1).AddDays(BitConverter.ToUInt16(value, 0)).AddMinutes(BitConverter.ToUInt16(value, 2))
        Return New Date(1900, 1, 1).AddDays(BitConverter.ToInt32(value, 0)).AddMilliseconds(BitConverter.ToUInt32(value, 4) / 0.3)
    End Function

End Class
