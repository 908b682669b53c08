''' <summary>
''' The main window: one S7 connection tester. Its title shows the address set in the tester's
''' settings.
''' </summary>
Public Class ConnectionTester
    Inherits Form

    Friend WithEvents Tester As New S7Tester With {.Dock = DockStyle.Fill}

    Public Sub New()
        Text = "Connection Tester"
        ClientSize = New Size(Math.Max(480, Tester.Width), Tester.Height)
        Controls.Add(Tester)
    End Sub

    Private Sub Tester_AdressChanged(sender As Object, e As EventArgs) Handles Tester.AdressChanged
        Text = "Connection Tester - S7 PLC " & Tester.Adress
    End Sub

End Class
