' Part of the SMO stand-in (see Common.vb): the server, its databases and their objects, and the
' scripter.
Imports System.Data.SqlClient
Imports System.Globalization
Imports System.Text
Imports System.Text.RegularExpressions
Imports Microsoft.SqlServer.Management.Common
Imports Microsoft.SqlServer.Management.Sdk.Sfc

Namespace Microsoft.SqlServer.Management.Smo

    Public Class Server
        Friend ReadOnly Connection As SqlConnection
        Friend ReadOnly Objects As New Dictionary(Of String, ScriptObject)

        Public Sub New(ByVal connection As ServerConnection)
            Me.Connection = connection.SqlConnectionObject
        End Sub

        ''' <summary>
        ''' The database of that name, or Nothing when the server has none.
        ''' </summary>
        Public ReadOnly Property Databases(ByVal name As String) As Database
            Get
                Dim exists As Object = Query("SELECT name FROM sys.databases WHERE name = @name", New SqlParameter("@name", name)).FirstOrDefault()
                Return If(exists Is Nothing, Nothing, New Database(Me, CStr(exists(0))))
            End Get
        End Property

        Friend Function Query(ByVal sql As String, ByVal ParamArray parameters() As SqlParameter) As List(Of Object())
            Dim rows As New List(Of Object())
            Using command As New SqlCommand(sql, Connection)
                command.Parameters.AddRange(parameters)
                Using reader = command.ExecuteReader()
                    While reader.Read()
                        Dim row(reader.FieldCount - 1) As Object
                        reader.GetValues(row)
                        rows.Add(row)
                    End While
                End Using
            End Using
            Return rows
        End Function
    End Class

    Public Class Database
        Private ReadOnly _server As Server
        Public ReadOnly Property Name As String

        Friend Sub New(ByVal server As Server, ByVal name As String)
            _server = server
            Me.Name = name
        End Sub

        Public ReadOnly Property Tables As List(Of Table)
            Get
                Return Objects(Of Table)("SELECT TABLE_NAME FROM INFORMATION_SCHEMA.TABLES WHERE TABLE_TYPE = 'BASE TABLE' ORDER BY TABLE_NAME")
            End Get
        End Property

        Public ReadOnly Property Views As List(Of View)
            Get
                Return Objects(Of View)("SELECT TABLE_NAME FROM INFORMATION_SCHEMA.VIEWS ORDER BY TABLE_NAME")
            End Get
        End Property

        Public ReadOnly Property StoredProcedures As List(Of StoredProcedure)
            Get
                Return Objects(Of StoredProcedure)("SELECT ROUTINE_NAME FROM INFORMATION_SCHEMA.ROUTINES WHERE ROUTINE_TYPE = 'PROCEDURE' ORDER BY ROUTINE_NAME")
            End Get
        End Property

        Private Function Objects(Of T As {ScriptObject, New})(ByVal sql As String) As List(Of T)
            _server.Connection.ChangeDatabase(Name)
            Dim result As New List(Of T)
            For Each row In _server.Query(sql)
                Dim item As New T With {.Name = CStr(row(0)), .Database = Name}
                _server.Objects(item.Urn.Value) = item
                result.Add(item)
            Next
            Return result
        End Function
    End Class

    Public MustInherit Class ScriptObject
        Public Property Name As String
        Friend Property Database As String

        Public ReadOnly Property IsSystemObject As Boolean
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property Urn As Urn
            Get
                Return New Urn(String.Format("Server/Database[@Name='{0}']/{1}[@Name='{2}' and @Schema='dbo']", Database, Me.GetType().Name, Name))
            End Get
        End Property

        Friend ReadOnly Property QuotedName As String
            Get
                Return "[dbo].[" & Name & "]"
            End Get
        End Property

        Friend MustOverride Function CreateScript(ByVal server As Server, ByVal options As ScriptingOptions) As String
        Friend MustOverride ReadOnly Property DropKeyword As String
    End Class

    Public Class Table
        Inherits ScriptObject

        Friend Overrides ReadOnly Property DropKeyword As String
            Get
                Return "TABLE"
            End Get
        End Property

        Friend Overrides Function CreateScript(ByVal server As Server, ByVal options As ScriptingOptions) As String
            Dim columns = server.Query("SELECT COLUMN_NAME, DATA_TYPE, CHARACTER_MAXIMUM_LENGTH, IS_NULLABLE, NUMERIC_PRECISION, NUMERIC_SCALE, COLUMN_DEFAULT FROM INFORMATION_SCHEMA.COLUMNS WHERE TABLE_NAME = @name ORDER BY ORDINAL_POSITION", New SqlParameter("@name", Name))
            ' decimal and numeric take their precision and scale; with DriAllConstraints a column keeps its default.
            Dim lines = columns.Select(Function(c) String.Format("[{0}] {1}{2} {3}{4}", c(0), c(1),
                                                                If({"decimal", "numeric"}.Contains(CStr(c(1))) AndAlso TypeOf c(4) IsNot DBNull, "(" & c(4).ToString() & "," & c(5).ToString() & ")",
                                                                   If(TypeOf c(2) Is DBNull, "", "(" & If(CInt(c(2)) < 0, "max", c(2).ToString()) & ")")),
                                                                If(CStr(c(3)) = "NO", "NOT NULL", "NULL"),
                                                                If(options.DriAllConstraints AndAlso TypeOf c(6) IsNot DBNull, " DEFAULT " & CStr(c(6)), ""))).ToList()
            If options.DriAllConstraints Then
                Dim keys = server.Query("SELECT COLUMN_NAME FROM INFORMATION_SCHEMA.KEY_COLUMN_USAGE WHERE TABLE_NAME = @name ORDER BY ORDINAL_POSITION", New SqlParameter("@name", Name))
                If keys.Count > 0 Then lines.Add(String.Format("CONSTRAINT [PK_{0}] PRIMARY KEY ({1})", Name, String.Join(", ", keys.Select(Function(k) "[" & CStr(k(0)) & "]"))))
            End If
            Return "CREATE TABLE " & QuotedName & " (" & Environment.NewLine & vbTab & String.Join("," & Environment.NewLine & vbTab, lines) & Environment.NewLine & ")"
        End Function

        ''' <summary>
        ''' One INSERT statement per row.
        ''' </summary>
        Friend Function DataScripts(ByVal server As Server) As IEnumerable(Of String)
            Dim scripts As New List(Of String)
            Using command As New SqlCommand("SELECT * FROM " & QuotedName, server.Connection)
                Using reader = command.ExecuteReader()
                    Dim names = String.Join(", ", Enumerable.Range(0, reader.FieldCount).Select(Function(i) "[" & reader.GetName(i) & "]"))
                    While reader.Read()
                        Dim values = Enumerable.Range(0, reader.FieldCount).Select(Function(i) Literal(reader.GetValue(i)))
                        scripts.Add(String.Format("INSERT {0} ({1}) VALUES ({2})", QuotedName, names, String.Join(", ", values)))
                    End While
                End Using
            End Using
            Return scripts
        End Function

        Private Shared Function Literal(ByVal value As Object) As String
            If TypeOf value Is DBNull Then Return "NULL"
            If TypeOf value Is String Then Return "N'" & CStr(value).Replace("'", "''") & "'"
            If TypeOf value Is Date Then Return "N'" & CDate(value).ToString("yyyy-MM-dd HH:mm:ss.fff", CultureInfo.InvariantCulture) & "'"
            If TypeOf value Is Boolean Then Return If(CBool(value), "1", "0")
            If TypeOf value Is Byte() Then Return "0x" & BitConverter.ToString(CType(value, Byte())).Replace("-", "")
            Return Convert.ToString(value, CultureInfo.InvariantCulture)
        End Function
    End Class

    Public Class View
        Inherits ScriptObject

        Friend Overrides ReadOnly Property DropKeyword As String
            Get
                Return "VIEW"
            End Get
        End Property

        Friend Overrides Function CreateScript(ByVal server As Server, ByVal options As ScriptingOptions) As String
            Return CStr(server.Query("SELECT VIEW_DEFINITION FROM INFORMATION_SCHEMA.VIEWS WHERE TABLE_NAME = @name", New SqlParameter("@name", Name))(0)(0))
        End Function
    End Class

    Public Class StoredProcedure
        Inherits ScriptObject

        Friend Overrides ReadOnly Property DropKeyword As String
            Get
                Return "PROCEDURE"
            End Get
        End Property

        Friend Overrides Function CreateScript(ByVal server As Server, ByVal options As ScriptingOptions) As String
            Return CStr(server.Query("SELECT ROUTINE_DEFINITION FROM INFORMATION_SCHEMA.ROUTINES WHERE ROUTINE_NAME = @name", New SqlParameter("@name", Name))(0)(0))
        End Function
    End Class

    Public Class ScriptingOptions
        Public Property ScriptDrops As Boolean
        Public Property WithDependencies As Boolean
        Public Property Indexes As Boolean
        Public Property DriAllConstraints As Boolean
        Public Property Triggers As Boolean
        Public Property FullTextIndexes As Boolean
        Public Property NoCollation As Boolean
        Public Property Bindings As Boolean
        Public Property IncludeIfNotExists As Boolean
        Public Property ScriptBatchTerminator As Boolean
        Public Property ExtendedProperties As Boolean
        Public Property ScriptData As Boolean
    End Class

    Public Class Scripter
        Private ReadOnly _server As Server
        Public ReadOnly Property Options As New ScriptingOptions
        Public Property PrefetchObjects As Boolean

        Public Sub New(ByVal server As Server)
            _server = server
        End Sub

        ''' <summary>
        ''' The statements for the objects: with ScriptDrops their DROPs first (views before the
        ''' tables they read), then the CREATEs of the tables, their rows when ScriptData is set,
        ''' and the CREATEs of the views and procedures, with WithDependencies each after those that
        ''' it reads.
        ''' </summary>
        Public Function EnumScript(ByVal urns() As Urn) As IEnumerable(Of String)
            Dim items = urns.Select(Function(u) _server.Objects(u.Value)).ToList()
            Dim tables = items.OfType(Of Table)().ToList()
            Dim others = items.Where(Function(i) TypeOf i IsNot Table).ToList()
            Dim creates = others.ToDictionary(Function(i) i, Function(i) i.CreateScript(_server, Options))
            If Options.WithDependencies Then
                others = ReferencedFirst(others, creates)
                items = tables.Cast(Of ScriptObject).Concat(others).ToList()
            End If
            Dim scripts As New List(Of String)
            If Options.ScriptDrops Then
                For Each item In items.AsEnumerable().Reverse()
                    scripts.Add(String.Format("DROP {0} {1}", item.DropKeyword, item.QuotedName))
                Next
            End If
            scripts.AddRange(tables.Select(Function(t) t.CreateScript(_server, Options)))
            If Options.ScriptData Then scripts.AddRange(tables.SelectMany(Function(t) t.DataScripts(_server)))
            scripts.AddRange(others.Select(Function(i) creates(i)))
            Return scripts
        End Function

        ''' <summary>
        ''' The views and procedures, each after those of them whose names its definition holds.
        ''' </summary>
        Private Function ReferencedFirst(ByVal items As List(Of ScriptObject), ByVal definitions As Dictionary(Of ScriptObject, String)) As List(Of ScriptObject)
            Dim ordered As New List(Of ScriptObject)
            Dim seen As New HashSet(Of ScriptObject)
            Dim visit As Action(Of ScriptObject) = Nothing
            visit = Sub(item)
                        If Not seen.Add(item) Then Exit Sub
                        For Each other In items.Where(Function(o) o IsNot item AndAlso Regex.IsMatch(definitions(item), "\b" & Regex.Escape(o.Name) & "\b", RegexOptions.IgnoreCase))
                            visit(other)
                        Next
                        ordered.Add(item)
                    End Sub
            items.ForEach(visit)
            Return ordered
        End Function
    End Class

End Namespace
