Imports System.Data.SqlClient
Imports SeldaRio.BatchXpert.Configuration

Namespace BatchXpert.DataBase
''' <summary>
''' The BatchXpert configuration database. Load reads every table into DataSet, by its name; the
''' readers of BatchConfiguration read each table they use on first use.
''' </summary>
Public Class BatchConfig

    Public ReadOnly Property SQLConnection As SqlConnection
    Public ReadOnly Property DataSet As New DataSet("BatchConfig")

    ''' <summary>The database of the installation's BatchConfig connection.</summary>
    Public Sub New()
        Me.New(GeneralBatchXpertSettings.Instance.BatchConfigConnection)
    End Sub

    Public Sub New(ByVal connectionString As String)
        Me.New(New SqlConnection(connectionString))
    End Sub

    Public Sub New(ByVal connection As SqlConnection)
        SQLConnection = connection
    End Sub

    Public Sub Load()
        DataSet.Tables.Clear()
        Dim names As New DataTable
        Using adapter As New SqlDataAdapter("SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE'", SQLConnection)
            adapter.Fill(names)
        End Using
        For Each row As DataRow In names.Rows
            Fill(CStr(row(0)))
        Next
    End Sub

    Private Sub Fill(ByVal table As String)
        Using adapter As New SqlDataAdapter("SELECT * FROM [" & table.Replace("]", "]]") & "]", SQLConnection)
            adapter.Fill(DataSet, table)
        End Using
    End Sub

    ''' <summary>The rows of a table that match the filter, in the given order; reads the table first if needed.</summary>
    Friend Function Rows(ByVal table As String, ByVal filter As String, Optional ByVal sort As String = "NO") As DataRow()
        If DataSet.Tables(table) Is Nothing Then Fill(table)
        Return DataSet.Tables(table).Select(filter, sort)
    End Function
End Class

''' <summary>
''' The BatchXpert batch data database, where the batch reports are recorded.
''' </summary>
Public Class BDE

    Public ReadOnly Property SQLConnection As SqlConnection

    ''' <summary>The database of the installation's BDE connection.</summary>
    Public Sub New()
        Me.New(GeneralBatchXpertSettings.Instance.BdeConnection)
    End Sub

    Public Sub New(ByVal connectionString As String)
        SQLConnection = New SqlConnection(connectionString)
    End Sub
End Class
End Namespace
