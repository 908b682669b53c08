Namespace BatchXpert.DataBase.BatchConfiguration.ConsistencyCheck
''' <summary>
''' One finding of a consistency check: a module (table, PLC, number) and what is wrong with it.
''' </summary>
Public Class ConsistencyError
    Public Property Table As String
    Public Property PlcNo As Integer
    Public Property No As Integer
    Public Property Message As String
End Class

''' <summary>
''' Checks the control modules of a loaded BatchConfig (BatchConfig.DataSet).
''' </summary>
Public Class BatchConfigConsistencyChecker

    Private Shared ReadOnly AddressColumns As String() = {"IO_ADRESS", "FBA1_IO_ADRESS", "FBA2_IO_ADRESS"}

    ''' <summary>
    ''' Every use of an IO address that another module, or another address of the same module,
    ''' of the same PLC uses too.
    ''' </summary>
    Public Shared Function IOConfigurationCheck(ByVal data As DataSet) As List(Of ConsistencyError)
        Dim uses As New List(Of Tuple(Of String, DataRow, String))
        For Each table As DataTable In data.Tables
            For Each column In AddressColumns.Where(Function(c) table.Columns.Contains(c) AndAlso table.Columns.Contains("BC_PLC_NO"))
                For Each row As DataRow In table.Rows
                    Dim address As String = Convert.ToString(row(column)).Replace(" ", "").ToUpperInvariant
                    If address <> "" Then uses.Add(Tuple.Create(CStr(row("BC_PLC_NO")) & ":" & address, row, column))
                Next
            Next
        Next
        Dim result As New List(Of ConsistencyError)
        For Each group In uses.GroupBy(Function(u) u.Item1).Where(Function(g) g.Count > 1)
            For Each use In group
                result.Add(New ConsistencyError With {.Table = use.Item2.Table.TableName, .PlcNo = CInt(use.Item2("BC_PLC_NO")), .No = CInt(use.Item2("NO")),
                    .Message = String.Format("{0} '{1}' is used by {2} modules", use.Item3, use.Item2(use.Item3), group.Count)})
            Next
        Next
        Return result
    End Function
End Class
End Namespace
