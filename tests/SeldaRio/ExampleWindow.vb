Imports Example

Namespace Library
    ''' <summary>
    ''' The library's example window, shown for one test.
    ''' </summary>
    Public MustInherit Class ExampleWindow
        Implements IDisposable

        Protected ReadOnly Window As New MainWindow()
        Protected ReadOnly Messages As New List(Of String)

        Public Sub New()
            Window.Show()
            Application.DoEvents()
        End Sub

        ''' <summary>
        ''' The entries of the example's log view, newest last.
        ''' </summary>
        Protected Function LogEntries() As List(Of SeldaRio.Forms.MessageLogViewEvent)
            Dim list = Window.LogView.ListViewDetailMessages
            Return Enumerable.Range(0, list.Items.Count).Select(Function(i) CType(list.Items(i), SeldaRio.Forms.MessageLogViewEvent)).ToList()
        End Function

        Public Overridable Sub Dispose() Implements IDisposable.Dispose
            Window.Close()
            Window.Dispose()
        End Sub

    End Class
End Namespace
