' Tests whether an S7 PLC accepts a connection; the base DoRun marks the state OK only when
' Connect raises no error.
Imports SeldaRio
Imports SeldaRio.PLC

Public Class S7Tester
    Inherits ToolBase

    Private PLC As New S7.S7Connection

    Public Overrides Property Adress As String
        Get
            Return PLC.Settings.TCPSettings.Address
        End Get
        Set(value As String)
            PLC.Settings.TCPSettings.Address = value
        End Set
    End Property

    Protected Overrides Sub DoRun()
        Try
            PLC.Connect()
        Catch
            Throw
        Finally
            ' Disconnect runs on success and on failure alike, while a connect error still
            ' propagates to the base AsyncRunner, which shows it.
            PLC.Disconnect()
        End Try
        MyBase.DoRun()
    End Sub

    Protected Overrides Sub OnSettingsClick()
        Using d As New Forms.PropertyGridDialog(PLC.Settings)
            d.ShowDialog()
        End Using
        MyBase.OnSettingsClick()
    End Sub
End Class
