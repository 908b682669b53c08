''' <summary>
''' The plainest help window of a tool: its text, read-only.
''' </summary>
Public Class ToolHelpForm
    Inherits Form

    Friend ReadOnly HelpText As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Vertical}

    Public Sub New(ByVal ParamArray lines As String())
        Text = "Help"
        ClientSize = New Size(560, 240)
        HelpText.Text = String.Join(Environment.NewLine, lines)
        Controls.Add(HelpText)
    End Sub
End Class
