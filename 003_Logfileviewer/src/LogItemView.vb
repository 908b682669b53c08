Public Class LogItemView
    Public Sub New(ByVal item As LogItem)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Only the message is shown, not date, level or logger.
        TextBox1.Text = item.Message
        ' Add any initialization after the InitializeComponent() call.

    End Sub

End Class
