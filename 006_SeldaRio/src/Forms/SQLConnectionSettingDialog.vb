Imports System.Data.SqlClient

Namespace Forms
''' <summary>
''' Dialog around SQLDatabaseSelection that edits a connection. SQL holds the connection given to
''' ShowDialog, or a new one with the edited connection string once OK is pressed and the
''' connection opens; when it does not, the error shows and the dialog stays open.
''' </summary>
Public Class SQLConnectionSettingDialog
    Inherits Form

    Friend ReadOnly Selection As New SQLDatabaseSelection
    Friend WithEvents ButtonOK As New Button
    Private ReadOnly ButtonCancel As New Button

    Public Property SQL As SqlConnection

    Public Sub New()
        Text = "SQL Connection"
        FormBorderStyle = FormBorderStyle.FixedDialog
        StartPosition = FormStartPosition.CenterParent
        MinimizeBox = False
        MaximizeBox = False
        Selection.Dock = DockStyle.Fill
        Dim buttons As New FlowLayoutPanel With {.Dock = DockStyle.Bottom, .FlowDirection = FlowDirection.RightToLeft, .AutoSize = True}
        ButtonOK.Text = "OK"
        ButtonCancel.Text = "Cancel"
        ButtonCancel.DialogResult = DialogResult.Cancel
        buttons.Controls.AddRange({ButtonCancel, ButtonOK})
        ' Sized before the docked control is added, which would shrink it to the window.
        ClientSize = New Size(Selection.Width, Selection.Height + buttons.PreferredSize.Height)
        Controls.Add(Selection)
        Controls.Add(buttons)
        AcceptButton = ButtonOK
        CancelButton = ButtonCancel
    End Sub

    Public Overloads Function ShowDialog(ByVal connectionString As String) As DialogResult
        Return ShowDialog(New SqlConnection(connectionString))
    End Function

    Public Overloads Function ShowDialog(ByVal connection As SqlConnection) As DialogResult
        SQL = connection
        Selection.ConnectionString = connection.ConnectionString
        Return ShowDialog()
    End Function

    Private Sub ButtonOK_Click(ByVal sender As Object, ByVal e As EventArgs) Handles ButtonOK.Click
        ' The connection is tried on a copy: once opened, a connection forgets its password.
        Try
            Using trial As New SqlConnection(Selection.ConnectionString)
                trial.Open()
            End Using
        Catch ex As SqlException
            Dim dialog As New ExceptionDialog(ex)
            dialog.ShowDialog()
            Exit Sub
        End Try
        SQL = New SqlConnection(Selection.ConnectionString)
        DialogResult = DialogResult.OK
    End Sub

End Class
End Namespace
