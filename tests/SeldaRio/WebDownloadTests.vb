Imports System.Net
Imports SeldaRio.Forms

Namespace Library
    Public Class WebDownloadTests
        Inherits ExampleWindow

        Private ReadOnly Listener As New HttpListener()
        Private ReadOnly Address As String
        Private ReadOnly Target As String = Path.Combine(Path.GetTempPath(), "example-download")

        Public Sub New()
            Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
            probe.Start()
            Address = "http://127.0.0.1:" & CType(probe.LocalEndpoint, IPEndPoint).Port & "/"
            probe.Stop()
            Listener.Prefixes.Add(Address)
            Listener.Start()
            IO.File.Delete(Target)
        End Sub

        ''' <summary>
        ''' Serves one request with the given bytes, sent in pieces with a pause between them.
        ''' </summary>
        Private Sub Serve(ByVal data As Byte(), ByVal pause As Integer)
            Listener.BeginGetContext(Sub(result)
                                         Try
                                             Dim context = Listener.EndGetContext(result)
                                             context.Response.ContentLength64 = data.Length
                                             For offset As Integer = 0 To data.Length - 1 Step 10000
                                                 context.Response.OutputStream.Write(data, offset, Math.Min(10000, data.Length - offset))
                                                 Threading.Thread.Sleep(pause)
                                             Next
                                             context.Response.Close()
                                         Catch ex As Exception
                                         End Try
                                     End Sub, Nothing)
        End Sub

        ''' <summary>
        ''' Enters the address in the example's prompt; the download window is handed to answer.
        ''' </summary>
        Private Sub Download(ByVal url As String, ByVal answer As Action(Of WebDownload))
            Programs.CloseWhenShown(Of SingleStringSelectDialog)(Sub(d)
                                                                     d.UserInputText = url
                                                                     d.ButtonOK.PerformClick()
                                                                 End Sub)
            Programs.CloseWhenShown(Of WebDownload)(answer)
            Window.MenuDownload.PerformClick()
        End Sub

        <Fact>
        Public Sub DownloadShowsProgressAndEndsDone()
            Dim data(99999) As Byte
            Call New Random(2).NextBytes(data)
            Serve(data, 50)
            Download(Address, Sub(d) Programs.WaitFor(Function() d.Status <> WebDownload.EnumStatus.Downloading, 20))
            Assert.EndsWith("Done: " & Target, LogEntries().Last().Message)
            Assert.Equal(data, IO.File.ReadAllBytes(Target))
        End Sub

        <Fact>
        Public Sub AbortEndsAborted()
            Serve(New Byte(199999) {}, 300)
            Download(Address, Sub(d)
                                  Programs.WaitFor(Function() d.ProgressBar.Value > 0, 10)
                                  d.ButtonAbort.PerformClick()
                                  Programs.WaitFor(Function() d.Status <> WebDownload.EnumStatus.Downloading, 10)
                              End Sub)
            Assert.StartsWith("Download Aborted", LogEntries().Last().Message)
            Assert.False(IO.File.Exists(Target))
        End Sub

        <Fact>
        Public Sub BadAddressEndsInFailure()
            Listener.Stop()
            Download(Address & "nothing-listens", Sub(d) Programs.WaitFor(Function() d.Status <> WebDownload.EnumStatus.Downloading, 10))
            Assert.StartsWith("Download Failure", LogEntries().Last().Message)

            Using timer = Programs.CloseMessageBoxes(Messages)
                Download("not an address", Nothing)
            End Using
            Assert.StartsWith("Download Failure", LogEntries().Last().Message)
            Assert.Single(Messages)
        End Sub

        Public Overrides Sub Dispose()
            MyBase.Dispose()
            Listener.Close()
        End Sub

    End Class
End Namespace
