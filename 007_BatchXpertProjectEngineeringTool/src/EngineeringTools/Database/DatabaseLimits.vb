' Shows the BC_LIMITS table in an editable grid, filling it from the batch configuration
' connection on load and refresh and writing changes back on save. LIMIT edits are checked against
' a bound chosen by the row's NO value, and load and save errors go to ErrorHandler.
Imports SeldaRio.Forms

Namespace EngineeringTools.Database
Partial Public Class DatabaseLimits
    Inherits EngineeringControlBase

    Private ReadOnly Settings As BasicSettings = ApplicationSettings.Instance.BasicSettings

    Public Sub RefreshData()
        Try
            ' Set before every Fill so the connection currently held in the settings is used.
            Me.BC_LIMITSTableAdapter.Connection = Settings.BatchConfigConnection
            Me.BC_LIMITSTableAdapter.Fill(Me.BatchConfigLimits.BC_LIMITS)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub DatabaseLimits_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        RefreshData()
    End Sub

    Private Sub DataGridView_CellValidating(sender As Object, e As DataGridViewCellValidatingEventArgs) Handles DataGridView.CellValidating
        If e.ColumnIndex = LIMITDataGridViewTextBoxColumn.Index Then
            Dim Row As DataGridViewRow = DataGridView.Rows(e.RowIndex)
            Dim R As BatchConfigLimits.BC_LIMITSRow = CType(CType(Row.DataBoundItem, DataRowView).Row, BatchConfigLimits.BC_LIMITSRow)
            ' Only rows with NO 4 to 8 are bounded. For example, NO 6 accepts only 16, and NO 4
            ' rejects 150.
            Select Case R.NO
                Case 4
                    e.Cancel = e.FormattedValue > 149
                Case 5
                    e.Cancel = e.FormattedValue > 255
                Case 6
                    e.Cancel = e.FormattedValue <> 16
                Case 7
                    e.Cancel = e.FormattedValue > 32
                Case 8
                    e.Cancel = e.FormattedValue > 40
            End Select

            ' Cancelling keeps the user in the cell, and the row's error text stays until a valid
            ' value clears it.
            If e.Cancel Then
                Row.ErrorText = "Value out of limit"
            Else
                Row.ErrorText = ""
            End If

        End If
    End Sub

    Private Sub SaveToolStripButton_Click(sender As Object, e As EventArgs) Handles SaveToolStripButton.Click
        Try
            ' Writes the table's pending changes back to the database.
            Me.BC_LIMITSTableAdapter.Update(Me.BatchConfigLimits.BC_LIMITS)
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ToolStripButtonRefresh_Click(sender As Object, e As EventArgs) Handles ToolStripButtonRefresh.Click
        RefreshData()
    End Sub

End Class
End Namespace
