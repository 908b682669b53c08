Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration.ConsistencyCheck

Namespace BatchXpert.Forms
''' <summary>
''' Lists the findings of a consistency check with the tag of each module.
''' </summary>
Public Class BatchConfigConsistencyDialog
    Inherits Form

    Friend ReadOnly List As New ListView With {.Dock = DockStyle.Fill, .View = View.Details, .FullRowSelect = True}

    Public Sub New(ByVal data As DataSet, ByVal errors As IEnumerable(Of ConsistencyError))
        Text = "Consistency check"
        ClientSize = New Size(700, 350)
        For Each title In {"Table", "PLC", "No", "Tag", "Problem"}
            List.Columns.Add(title, If(title = "Problem", 330, 80))
        Next
        For Each e In errors
            Dim rows As DataRow() = data.Tables(e.Table).Select(String.Format("BC_PLC_NO = {0} AND NO = {1}", e.PlcNo, e.No))
            List.Items.Add(New ListViewItem({e.Table, e.PlcNo.ToString, e.No.ToString, If(rows.Length > 0, Convert.ToString(rows(0)("CODE")), ""), e.Message}))
        Next
        Dim close As New Button With {.Text = "Close", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        Controls.AddRange({List, close})
        AcceptButton = close
    End Sub
End Class
End Namespace
