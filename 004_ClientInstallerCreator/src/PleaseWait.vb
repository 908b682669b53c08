''' <summary>
''' The modal wait window shown while the installer is built; the creating form closes it.
''' </summary>
Public Class PleaseWait
    Inherits Form

    Public Sub New()
        Text = "Please wait"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ControlBox = False
        ClientSize = New Size(300, 80)
        Dim message As New Label With {.Text = "Creating the installer...", .Dock = DockStyle.Top, .TextAlign = ContentAlignment.MiddleCenter, .Height = 40}
        Dim progress As New ProgressBar With {.Style = ProgressBarStyle.Marquee, .Dock = DockStyle.Bottom}
        Controls.Add(message)
        Controls.Add(progress)
    End Sub

End Class
