Imports System.ComponentModel

Namespace Forms
''' <summary>
''' Modal progress window of a BackgroundWorker: it shows the reported percentage and text, offers
''' Cancel when the worker supports it, and closes when the worker completes.
''' </summary>
Public Class BackgroudWorkerDialog
    Inherits Form

    Private WithEvents Worker As BackgroundWorker
    Private ReadOnly ProgressBar As New ProgressBar With {.Dock = DockStyle.Top, .Height = 23}
    Private ReadOnly LabelState As New Label With {.Dock = DockStyle.Top, .Height = 40, .Text = "Working..."}
    Private WithEvents ButtonCancel As New Button With {.Text = "Cancel", .Dock = DockStyle.Bottom}

    Public Sub New(ByVal worker As BackgroundWorker)
        Me.Worker = worker
        Text = "Please wait"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        ControlBox = False
        ShowInTaskbar = False
        ClientSize = New Size(360, 100)
        Padding = New Padding(8)
        ButtonCancel.Enabled = worker.WorkerSupportsCancellation
        Controls.AddRange({ButtonCancel, LabelState, ProgressBar})
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        MyBase.OnShown(e)
        If Worker Is Nothing OrElse Not Worker.IsBusy Then Close()
    End Sub

    Private Sub Worker_ProgressChanged(sender As Object, e As ProgressChangedEventArgs) Handles Worker.ProgressChanged
        ProgressBar.Value = Math.Max(0, Math.Min(100, e.ProgressPercentage))
        If TypeOf e.UserState Is String Then LabelState.Text = e.UserState
    End Sub

    Private Sub Worker_RunWorkerCompleted(sender As Object, e As RunWorkerCompletedEventArgs) Handles Worker.RunWorkerCompleted
        Worker = Nothing
        If IsHandleCreated Then Close()
    End Sub

    Private Sub ButtonCancel_Click(sender As Object, e As EventArgs) Handles ButtonCancel.Click
        Worker?.CancelAsync()
        LabelState.Text = "Cancelling..."
    End Sub
End Class
End Namespace
