Imports System.Data.SqlClient

''' <summary>
''' Typed data set of the BatchConfig limits (BC_LIMITS: NO, DESCRIPTION, LIMIT).
''' </summary>
Partial Public Class BatchConfigLimits
    Inherits DataSet

    Public ReadOnly Property BC_LIMITS As New BC_LIMITSDataTable

    Public Sub New()
        DataSetName = "BatchConfigLimits"
        Tables.Add(BC_LIMITS)
    End Sub

    Public Class BC_LIMITSDataTable
        Inherits DataTable

        Public Sub New()
            TableName = "BC_LIMITS"
            Dim no As DataColumn = Columns.Add("NO", GetType(Integer))
            Columns.Add("DESCRIPTION", GetType(String))
            Columns.Add("LIMIT", GetType(Integer))
            PrimaryKey = {no}
        End Sub

        Protected Overrides Function NewRowFromBuilder(builder As DataRowBuilder) As DataRow
            Return New BC_LIMITSRow(builder)
        End Function

        Protected Overrides Function GetRowType() As Type
            Return GetType(BC_LIMITSRow)
        End Function
    End Class

    Public Class BC_LIMITSRow
        Inherits DataRow

        Friend Sub New(builder As DataRowBuilder)
            MyBase.New(builder)
        End Sub

        Public ReadOnly Property NO As Integer
            Get
                Return CInt(Me("NO"))
            End Get
        End Property
    End Class
End Class

Namespace BatchConfigLimitsTableAdapters
    ''' <summary>
    ''' Reads and writes BC_LIMITS; Update writes the changed limits and descriptions back.
    ''' </summary>
    Public Class BC_LIMITSTableAdapter
        Inherits System.ComponentModel.Component

        Public Property Connection As SqlConnection
        Public Property ClearBeforeFill As Boolean = True

        Public Function Fill(ByVal table As BatchConfigLimits.BC_LIMITSDataTable) As Integer
            If ClearBeforeFill Then table.Clear()
            Using adapter As New SqlDataAdapter("SELECT NO, DESCRIPTION, LIMIT FROM BC_LIMITS ORDER BY NO", Connection)
                Return adapter.Fill(table)
            End Using
        End Function

        Public Function Update(ByVal table As BatchConfigLimits.BC_LIMITSDataTable) As Integer
            Using adapter As New SqlDataAdapter()
                adapter.UpdateCommand = New SqlCommand("UPDATE BC_LIMITS SET DESCRIPTION = @DESCRIPTION, LIMIT = @LIMIT WHERE NO = @NO", Connection)
                adapter.UpdateCommand.Parameters.Add("@DESCRIPTION", SqlDbType.NVarChar, 100, "DESCRIPTION")
                adapter.UpdateCommand.Parameters.Add("@LIMIT", SqlDbType.Int, 0, "LIMIT")
                adapter.UpdateCommand.Parameters.Add("@NO", SqlDbType.Int, 0, "NO")
                Return adapter.Update(table)
            End Using
        End Function
    End Class
End Namespace
