' Downloads a URL into a sibling ".temp" file through WebClient's asynchronous download, shows
' live progress, and copies the temp file over the target path only when the download succeeds.
' Show and ShowDialog both go through init, which resets the form, labels and state and then
' starts the stopwatch, the timer and the download. From then on the WebClient events drive the
' progress labels and the final Status, and the one-second timer refreshes the elapsed-time label.
' The abort button cancels through the same completion path. ShowDialog turns the final Status
' into a DialogResult.
Imports System.ComponentModel
Imports System.IO
Imports System.Net
Imports Microsoft.VisualBasic.FileIO

Namespace Forms
Public Class WebDownload

  Private _WebURL As String
  Private _LocalFileName As String
  Private _TempFileNAme As String
  ''' <summary>
  ''' WithEvents wires this client to the DownloadFileCompleted and DownloadProgressChanged handlers
  ''' below.
  ''' </summary>
  Private WithEvents WebClient As New WebClient
  Private _StopWatch As New Stopwatch
  Private _Aborted As Boolean = False
  Private _AutoClose As Boolean = False
  ''' <summary>
  ''' Refreshes the elapsed-time label once a second; init starts it and the completion handler
  ''' stops it.
  ''' </summary>
  Private WithEvents _Timer As New Timer() With {.Interval = 1000}
  Private _Status As EnumStatus = EnumStatus.Downloading
  
  Public Enum EnumStatus
    Failure = 0
    Downloading = 1
    Done = 2
    Aborted = 3
  End Enum

  Public ReadOnly Property Status As EnumStatus
    Get
      Return _Status
    End Get
  End Property

  Public Property AutoClose As Boolean
    Get
      Return _AutoClose
    End Get
    Set
      _AutoClose = Value
    End Set
  End Property

  ''' <summary>
  ''' Blocks until the form closes, then maps Status to a result: Done gives OK, Aborted gives
  ''' Abort, Failure gives Cancel, and a download still running gives None. Because it shadows
  ''' rather than overrides, a call made through a plain Form reference reaches the base ShowDialog
  ''' and skips init.
  ''' </summary>
  Public Shadows Function ShowDialog(ByVal WebURL As String, _
                                     ByVal LocalFileName As String) As System.Windows.Forms.DialogResult

    Me.init(WebURL, LocalFileName)
    MyBase.ShowDialog()

    Select Case Me.Status
      Case EnumStatus.Done
        Me.DialogResult = Windows.Forms.DialogResult.OK
      Case EnumStatus.Aborted
        Me.DialogResult = Windows.Forms.DialogResult.Abort
      Case EnumStatus.Downloading
        Me.DialogResult = Windows.Forms.DialogResult.None
      Case EnumStatus.Failure
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
    End Select

    Return Me.DialogResult

  End Function

  ''' <summary>
  ''' Returns at once without waiting; the caller reads Status later to learn the outcome.
  ''' </summary>
  Public Shadows Sub Show(ByVal WebURL As String, _
                          ByVal LocalFileName As String)

    Me.init(WebURL, LocalFileName)
    MyBase.Show()

  End Sub

  Private Sub init(ByVal WebURL As String, _
                   ByVal LocalFileName As String)
    Try

      _WebURL = WebURL
      _LocalFileName = LocalFileName
      ' The data lands in a separate file, so "setup.exe" downloads to "setup.exe.temp" and the
      ' target is replaced only after a clean finish.
      _TempFileNAme = LocalFileName + ".temp"
      _Aborted = False

      Me.SetState(EnumStatus.Downloading)

      ' A malformed URL or path throws here, before any download starts, and the Catch below turns
      ' it into the Failure state.
      Dim Uri As New System.Uri(WebURL)
      Dim FileInfo As New System.IO.FileInfo(LocalFileName)
      Me.Text = FileInfo.Name & " from " & Uri.Host

      Me.LabelBytes.Text = "0 / ?? Bytes"
      Me.LabelSpeed.Text = "?? Bytes/sec"
      Me.LabelETA.Text = "?? min"
      Me.LabelBytes.Visible = False
      Me.LabelTime.Visible = False
      Me.LabelSpeed.Visible = False
      Me.LabelETA.Visible = False

      Me.TextBoxError.Visible = False

      Me._StopWatch.Start()
      Me._Timer.Start()

      ' Returns immediately; progress and the result arrive later through the event handlers
      ' below.
      Me.WebClient.DownloadFileAsync(New Uri(_WebURL), _TempFileNAme)

    Catch ex As Exception
      Try
        ' Removes any partial temp file; a failure during this cleanup is ignored so the Failure
        ' state and the message still appear.
        If New FileInfo(_TempFileNAme).Exists Then FileSystem.DeleteFile(_TempFileNAme)
      Catch
      End Try
      Me.SetState(EnumStatus.Failure)
      MsgBox(ex.Message)
    End Try
  End Sub

  Private Sub WebClient_DownloadFileCompleted(ByVal sender As Object, _
                                              ByVal e As System.ComponentModel.AsyncCompletedEventArgs) Handles WebClient.DownloadFileCompleted

    Try

      Me.ProgressBar.Value = 100
      Me._Timer.Stop()
      Me._StopWatch.Stop()

      ' An error ends in the Failure state, a cancel in the Aborted state.
      If Not e.Error Is Nothing AndAlso Not e.Cancelled Then
        Me.TextBoxError.Visible = True
        Me.TextBoxError.Text = e.Error.Message
        Me.SetState(EnumStatus.Failure)
      ElseIf e.Cancelled Or Me._Aborted Then
        Me.SetState(EnumStatus.Aborted)
      Else

        Dim FileInfo As New System.IO.FileInfo(_TempFileNAme)
        If Not FileInfo.Directory.Exists Then FileInfo.Directory.Create()
        ' Overwrites an existing target; the temp copy is removed in Finally. A target that
        ' cannot be replaced ends in the Failure state through the Catch.
        FileInfo.CopyTo(_LocalFileName, True)

        Me.SetState(EnumStatus.Done)

      End If

    Catch ex As Exception
      Me.SetState(EnumStatus.Failure)
      MsgBox(ex.Message)
    Finally
      Try
        ' Runs on every outcome, so only the target file is left behind; a delete that throws, for
        ' example because the file is missing, is swallowed.
        FileSystem.DeleteFile(_TempFileNAme)
      Catch
      End Try
      If Me.AutoClose Then
        Me.Close()
      Else
        ' With AutoClose off, the form stays open and its close box is enabled so the user can
        ' read the result.
        ControlBox = True
      End If
    End Try

  End Sub

  Private Sub WebClient_DownloadProgressChanged(ByVal sender As Object, ByVal e As System.Net.DownloadProgressChangedEventArgs) Handles WebClient.DownloadProgressChanged
    Me.ProgressBar.Value = e.ProgressPercentage

    ' Kilobytes per second since the start: 2,048,000 bytes after 4 s gives 500.
    Dim bytesSec As Single = e.BytesReceived / Me._StopWatch.Elapsed.TotalSeconds / 1024
    ' Kilobytes still to come: with 4,096,000 bytes in total and 2,048,000 received this is 2000,
    ' which at 500 KB/s gives an estimate of 4 s.
    Dim bytesPerMilliSec As Integer = CInt((e.TotalBytesToReceive - e.BytesReceived) / 1024)
    ' Nothing received yet gives no speed and so no estimate.
    Dim timeLeft As System.TimeSpan = If(bytesSec > 0, New System.TimeSpan(0, 0, 0, CInt(bytesPerMilliSec / bytesSec)), System.TimeSpan.Zero)

    Me.LabelBytes.Visible = True
    Me.LabelTime.Visible = True
    Me.LabelBytes.Text = FormatBytesToMb(e.BytesReceived) & " / " & FormatBytesToMb(e.TotalBytesToReceive)


    ' Speed and estimate appear only after 10 s with more than 10% done, or after 30 s regardless,
    ' so noisy early rates stay hidden.
    If (Me._StopWatch.Elapsed.TotalSeconds > 10 And e.ProgressPercentage > 10) Or Me._StopWatch.Elapsed.TotalSeconds > 30 Then
      Me.LabelSpeed.Visible = True
      Me.LabelETA.Visible = True
      Me.LabelSpeed.Text = bytesSec.ToString("0") & " kb/s"
      Me.LabelETA.Text = timeLeft.ToString & " min"
    Else
      Me.LabelSpeed.Visible = False
      Me.LabelETA.Visible = False
    End If


  End Sub
  Private Sub _Timer_Tick(ByVal sender As Object, ByVal e As System.EventArgs) Handles _Timer.Tick
    ' Keeps whole hours, minutes and seconds, so 75.6 s shows as 00:01:15.
    Dim timeLeft As New System.TimeSpan(Me._StopWatch.Elapsed.Hours, Me._StopWatch.Elapsed.Minutes, Me._StopWatch.Elapsed.Seconds)
    Me.LabelTime.Text = timeLeft.ToString & " min"

  End Sub

  ''' <summary>
  ''' While the download runs, the button flags the abort and cancels, and the completion handler
  ''' then sets Aborted; otherwise it closes the form.
  ''' </summary>
  Private Sub ButtonAbort_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ButtonAbort.Click

    If Me.WebClient.IsBusy Then
      Me._Aborted = True
      Me.WebClient.CancelAsync()
    Else
      Me.Close()
    End If
  End Sub

  Private Function FormatBytesToMb(ByVal bytes As Long) As String
    ' Divides by 1024 × 1024, so 5,242,880 bytes gives "5.00 MB".
    Return CSng(bytes / 1048576.0).ToString("0.00") & " MB"
  End Function

  ''' <summary>
  ''' Exactly one icon shows for each state, and Aborted shares the failure icon.
  ''' </summary>
  Private Sub SetState(ByVal state As EnumStatus)
    Me.PictureBoxDone.Visible = state = EnumStatus.Done
    Me.PictureBoxFailure.Visible = state = EnumStatus.Failure Or state = EnumStatus.Aborted
    Me.PictureBoxLoading.Visible = state = EnumStatus.Downloading
    Me._Status = state
  End Sub

End Class
End Namespace
