' Stand-in for the SQL Server Management Objects (SMO) that SqlDump calls: the served package takes
' only Microsoft.Data.SqlClient connections and a Windows native library. One assembly holds the
' three namespaces. It reads a database's tables, views and procedures through the catalog views
' INFORMATION_SCHEMA.* of the given connection and scripts them (CREATE, DROP, INSERT) as T-SQL.
Imports System.Data.SqlClient

Namespace Microsoft.SqlServer.Management.Common

    Public Class ServerConnection
        Public ReadOnly Property SqlConnectionObject As SqlConnection

        Public Sub New(ByVal connection As SqlConnection)
            SqlConnectionObject = connection
        End Sub
    End Class

End Namespace

Namespace Microsoft.SqlServer.Management.Sdk.Sfc

    ''' <summary>
    ''' The address of an object, such as Server/Database[@Name='db']/Table[@Name='T' and @Schema='dbo'].
    ''' </summary>
    Public Class Urn
        Public ReadOnly Property Value As String

        Public Sub New(ByVal value As String)
            Me.Value = value
        End Sub

        Public Overrides Function ToString() As String
            Return Value
        End Function
    End Class

End Namespace

