Imports System.Net
Imports System.Net.Sockets
Imports Connection_Tester

Namespace ConnectionTester
    Public Class S7TesterTests
        Implements IDisposable

        Private ReadOnly Window As New Connection_Tester.ConnectionTester()
        Private ReadOnly Tester As S7Tester = Window.Tester
        Private ReadOnly Cleanup As New List(Of IDisposable)

        Public Sub New()
            Tester.Adress = "127.0.0.1"
            Window.Show()
        End Sub

        ''' <summary>
        ''' A peer on the PLC port that counts the connections made to it; it keeps them open
        ''' without answering, or closes them at once.
        ''' </summary>
        Private Function Peer(ByVal answerNothing As Boolean) As Func(Of Integer)
            Dim listener As New TcpListener(IPAddress.Loopback, 102)
            listener.Start()
            Dim count As Integer = 0
            Dim accepting As New Threading.Thread(
                Sub()
                    Try
                        While True
                            Dim client = listener.AcceptTcpClient()
                            Threading.Interlocked.Increment(count)
                            If answerNothing Then Cleanup.Add(client) Else client.Close()
                        End While
                    Catch ex As SocketException
                    End Try
                End Sub) With {.IsBackground = True}
            accepting.Start()
            Cleanup.Add(New Disposer(AddressOf listener.Stop))
            Return Function() count
        End Function

        Private Class Disposer
            Implements IDisposable
            Private ReadOnly _action As Action
            Public Sub New(ByVal action As Action)
                _action = action
            End Sub
            Public Sub Dispose() Implements IDisposable.Dispose
                _action()
            End Sub
        End Class

        <Fact>
        Public Sub RunShowsFailedWithoutPlcAndOKWithTheStandIn()
            Tester.ButtonPingRun.PerformClick()
            Assert.True(Programs.WaitFor(Function() Tester.ButtonPingDetails.Enabled))
            Assert.Contains("Cannot connect to 127.0.0.1:102", Tester.TextBoxPingErrorText.Text)

            Dim plc As New Process With {.StartInfo = New ProcessStartInfo("mono", """" & Path.Combine(Programs.Root, "stubs", "Plc", "bin", "Debug", "net48", "Plc.exe") & """") With {.UseShellExecute = False, .RedirectStandardOutput = True}}
            plc.Start()
            Cleanup.Add(New Disposer(AddressOf plc.Kill))
            plc.StandardOutput.ReadLine()
            Tester.ButtonPingRun.PerformClick()
            Assert.True(Programs.WaitFor(Function() Not Tester.ButtonPingDetails.Enabled))
            Assert.Equal("", Tester.TextBoxPingErrorText.Text)
        End Sub

        <Fact>
        Public Sub DetailsShowsTheConnectError()
            Dim connections = Peer(False)
            Tester.ButtonPingRun.PerformClick()
            Assert.True(Programs.WaitFor(Function() Tester.ButtonPingDetails.Enabled))
            Dim shown As String = Nothing
            Programs.CloseWhenShown(Of SeldaRio.Forms.ExceptionDialog)(Sub(d) shown = d.Exception.Message)
            Tester.ButtonPingDetails.PerformClick()
            Assert.Equal(Tester.TextBoxPingErrorText.Text, shown)
            Assert.NotEmpty(shown)
        End Sub

        <Fact>
        Public Sub RepeatRateRepeatsUntilHold()
            Dim connections = Peer(False)
            Tester.ComboBoxRepeatRate.SelectedIndex = 3
            Assert.True(Programs.WaitFor(Function() connections() >= 3, 6))
            Tester.ButtonPingHold.PerformClick()
            Programs.WaitFor(Function() False, 1.2)
            Dim afterHold As Integer = connections()
            Programs.WaitFor(Function() False, 2.5)
            Assert.Equal(afterHold, connections())
        End Sub

        <Fact>
        Public Sub HoldAndRunDuringACheckKeepOneRepeatLoop()
            Dim connections = Peer(True)
            Tester.ComboBoxRepeatRate.SelectedIndex = 3
            Assert.True(Programs.WaitFor(Function() connections() = 1))
            ' The first check now waits for an answer that never comes.
            Tester.ButtonPingHold.PerformClick()
            Tester.ButtonPingRun.PerformClick()
            Programs.WaitFor(Function() False, 1.5)
            Assert.Equal(1, connections())
        End Sub

        <Fact>
        Public Sub SettingsOpensThePropertyGridOnTheConnectionSettings()
            Dim selected As Object = Nothing
            Programs.CloseWhenShown(Of SeldaRio.Forms.PropertyGridDialog)(Sub(d) selected = d.PropertyGrid.SelectedObject)
            Tester.ButtonPingSettings.PerformClick()
            Assert.IsType(Of SeldaRio.PLC.S7.S7ConnectionSettings)(selected)
            Assert.Contains("127.0.0.1", Window.Text)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Tester.ButtonPingHold.PerformClick()
            Window.Dispose()
            For Each item In Cleanup
                item.Dispose()
            Next
        End Sub

    End Class
End Namespace
