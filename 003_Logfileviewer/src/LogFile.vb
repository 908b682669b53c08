' Loads a tab-separated log file into an observable list of LogItem objects, keeps a count per
' logging level, and can follow the file as it grows. Parse reads the whole file. CompressRawLines
' then joins continuation lines onto the entry before them. Each joined entry is parsed by
' GPLogItem when it accepts the text, and by LogItem otherwise. StartMonitoring starts a
' one-second timer whose tick compares the file size with FileLenght; when they differ,
' ParseDifferencial reads only the bytes past the last recorded length and appends the new
' entries.
Imports System.Collections.ObjectModel
Imports System.IO
Imports SeldaRio.Logging

Public Class LogFile

    Private _LogItems As New ObservableCollection(Of LogItem)

    Public ReadOnly Property LogItems As ObservableCollection(Of LogItem)
        Get
            Return _LogItems
        End Get
    End Property

    ''' <summary>
    ''' The constructor seeds a zero for every LoggingLevel, so the += in Parse and
    ''' ParseDifferencial never meets a missing key.
    ''' </summary>
    Public Property LogTypeCount As New Dictionary(Of LogManager.LoggingLevel, Integer)

    Private _Filename As String
    Public Property Filename As String
        Get
            Return _Filename
        End Get
        Set(value As String)
            _Filename = value
        End Set
    End Property

    ''' <summary>
    ''' Byte length of the file at the last read: the offset ParseDifferencial resumes from and the
    ''' value Monitor_CheckFile compares against.
    ''' </summary>
    Private FileLenght As Integer = 0

    Sub New()
        For Each l In [Enum].GetValues(GetType(LogManager.LoggingLevel))

            LogTypeCount.Add(l, 0)
        Next
    End Sub

    Sub New(filename As String)
        Me.New()
        Me.Parse(filename)
    End Sub

    Public Sub Parse(filename As String)
        _Filename = filename
        Dim logFile As New FileInfo(filename)
        Dim LogContent As String()

        ' FileShare.ReadWrite lets the file be read while another process still has it open for
        ' writing.
        Using fs As New FileStream(logFile.FullName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            FileLenght = CInt(fs.Length)
            Using tr As New StreamReader(fs)
                ' Splitting on CR alone leaves the LF of each CRLF at the start of the next piece,
                ' e.g. "a" CR LF "b" gives "a" and LF "b"; CompressRawLines strips that LF.
                LogContent = tr.ReadToEnd.Split(ControlChars.Cr)
            End Using
        End Using

        For Each CompleteLine As String In CompressRawLines(LogContent)
            Try
                ' GPLogItem is tried first and LogItem is the fallback; an exception from either
                ' parser is rethrown and ends the whole load.
                Dim l As LogItem = New GPLogItem
                If l.CanParse(CompleteLine) Then
                    l.Parse(CompleteLine)
                Else
                    l = New LogItem
                    l.Parse(CompleteLine)
                End If

                _LogItems.Add(l)
                LogTypeCount(l.LogLevel) += 1
            Catch ex As Exception
                Throw
            End Try
        Next
    End Sub

    Private Function CompressRawLines(RawLines As String()) As List(Of String)
        Dim newRawLines As New List(Of String)

        For i As Integer = 0 To RawLines.Length - 1
            Dim line As String = RawLines(i)
            If line.StartsWith(ControlChars.Lf) Then line = line.Substring(1)
            Dim newLine As String = line

            ' Absorbs the following pieces that neither parser accepts, joining them with a line
            ' break, and sets i = j so the outer loop skips them; e.g. pieces A, stack, B where
            ' only A and B parse become "A" NewLine "stack" and B.
            For j As Integer = i + 1 To RawLines.Length - 1
                line = RawLines(j)
                If line.StartsWith(ControlChars.Lf) Then line = line.Substring(1)

                If (New LogItem).CanParse(line) OrElse (New GPLogItem).CanParse(line) Then Exit For
                newLine &= ControlChars.NewLine & line
                i = j
            Next

            newRawLines.Add(newLine)
        Next

        Return newRawLines
    End Function

    Private Sub ParseDifferencial()
        _Filename = Filename
        Dim logFile As New FileInfo(Filename)
        Dim LogContent As String()

        Using fs As New FileStream(logFile.FullName, FileMode.Open, FileAccess.Read, FileShare.ReadWrite)
            ' When the file is the same size or smaller, nothing is re-read; only the recorded
            ' length is reset, so later growth is read from the new offset.
            If fs.Length <= FileLenght Then
                FileLenght = CInt(fs.Length)
                Exit Sub
            End If

            fs.Seek(FileLenght, SeekOrigin.Begin)
            FileLenght = CInt(fs.Length)
            Using tr As New StreamReader(fs)
                LogContent = tr.ReadToEnd.Split(ControlChars.Cr)
            End Using
        End Using

        For Each CompleteLine As String In CompressRawLines(LogContent)
            Dim l As LogItem = New GPLogItem
            If Not l.CanParse(CompleteLine) Then l = New LogItem
            l.Parse(CompleteLine)
            _LogItems.Add(l)
            LogTypeCount(l.LogLevel) += 1
        Next
    End Sub

    ''' <summary>
    ''' Any exception, such as a missing or locked file, is caught and the tick does nothing.
    ''' </summary>
    Private Sub Monitor_CheckFile(sender As Object, e As EventArgs)
        Try
            Dim fi As New FileInfo(Filename)
            If fi.Length = FileLenght Then Exit Sub
            ParseDifferencial()
        Catch ex As Exception

        End Try
    End Sub

    Private Monitor As Timer

    Public ReadOnly Property IsMonitoring As Boolean
        Get
            Return Monitor IsNot Nothing
        End Get
    End Property

    Public Sub StartMonitoring()
        ' A second call while running does nothing; IsMonitoring reports whether the timer exists.
        If Monitor IsNot Nothing Then Exit Sub
        Monitor = New Timer
        Monitor.Interval = 1000
        AddHandler Monitor.Tick, AddressOf Monitor_CheckFile
        Monitor.Start()
    End Sub

    Public Sub StopMonitoring()
        If Monitor Is Nothing Then Exit Sub
        RemoveHandler Monitor.Tick, AddressOf Monitor_CheckFile
        Monitor.Stop()
        Monitor.Dispose()
        Monitor = Nothing
    End Sub
End Class
