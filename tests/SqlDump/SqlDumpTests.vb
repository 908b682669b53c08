Namespace SqlDump
    Public Class SqlDumpTests
        Implements IDisposable

        Private ReadOnly Server As New SqlServerStandIn()
        Private ReadOnly Exe As String = Path.Combine(Programs.OutputFolder("001_SqlDump/src"), "SqlDump.exe")
        Private ReadOnly Script As String = Path.Combine(Programs.NewTempFolder(), "dump.sql")

        Public Sub New()
            Server.Execute("Shop",
                "CREATE TABLE Customer (ID int NOT NULL PRIMARY KEY, NAME nvarchar(50) NULL, SINCE datetime NULL)",
                "CREATE TABLE Orders (NO int NOT NULL PRIMARY KEY, CUSTOMER int NOT NULL, AMOUNT decimal(10,2) NULL, STATE int NOT NULL DEFAULT 1)",
                "INSERT INTO Customer VALUES (1, N'O''Brien', '2026-01-02 03:04:05.000')",
                "INSERT INTO Customer VALUES (2, N'Müller', NULL)",
                "INSERT INTO Orders (NO, CUSTOMER, AMOUNT) VALUES (10, 1, 12.5)",
                "CREATE VIEW Big AS SELECT * FROM Orders WHERE AMOUNT > 10",
                "CREATE VIEW ATop AS SELECT NO FROM ZBase",
                "CREATE VIEW ZBase AS SELECT NO FROM Big")
        End Sub

        Private Function Dump(ByVal ParamArray options() As String) As (ExitCode As Integer, Output As String)
            Return Programs.Run(Exe, {"-c=" & Server.ConnectionString("Shop"), "-f=" & Script}.Concat(options).ToArray())
        End Function

        <Fact>
        Public Sub ScriptRecreatesTablesViewAndRowsInAnEmptyDatabase()
            Dim result = Dump()
            Assert.Equal(0, result.ExitCode)
            Dim text As String = IO.File.ReadAllText(Script)
            Assert.True(text.IndexOf("CREATE VIEW ZBase") < text.IndexOf("CREATE VIEW ATop"))
            Dim batches = text.Split({vbCrLf & "GO" & vbCrLf, vbLf & "GO" & vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Server.Execute("Copy", batches)
            Assert.Equal({"1|O'Brien|01/02/2026 03:04:05", "2|Müller|"}, Server.Rows("Copy", "SELECT * FROM Customer ORDER BY ID"))
            Assert.Equal({"10|1|12.5|1"}, Server.Rows("Copy", "SELECT * FROM Big"))
            Assert.Equal({"10"}, Server.Rows("Copy", "SELECT * FROM ATop"))
            Dim columns As String = "SELECT TABLE_NAME, COLUMN_NAME, DATA_TYPE, NUMERIC_PRECISION, NUMERIC_SCALE, COLUMN_DEFAULT FROM INFORMATION_SCHEMA.COLUMNS ORDER BY TABLE_NAME, ORDINAL_POSITION"
            Assert.Equal(Server.Rows("Shop", columns), Server.Rows("Copy", columns))
            Assert.Contains("Orders|AMOUNT|decimal|10|2|", Server.Rows("Copy", columns))
            Assert.Contains("Orders|STATE|int|||(1)", Server.Rows("Copy", columns))
        End Sub

        <Fact>
        Public Sub NoDataLeavesInsertsOutAndDropAddsDrops()
            Dump("-nodata")
            Dim schemaOnly As String = IO.File.ReadAllText(Script)
            Assert.Contains("CREATE TABLE [dbo].[Customer]", schemaOnly)
            Assert.DoesNotContain("INSERT", schemaOnly)
            Assert.DoesNotContain("DROP", schemaOnly)

            Dump("-drop")
            Dim withDrops As String = IO.File.ReadAllText(Script)
            Assert.Contains("DROP TABLE [dbo].[Orders]", withDrops)
            Assert.True(withDrops.IndexOf("DROP VIEW [dbo].[Big]") < withDrops.IndexOf("CREATE TABLE"))
            Assert.Contains("INSERT [dbo].[Orders]", withDrops)
        End Sub

        <Fact>
        Public Sub UnknownDatabaseFails()
            Dim result = Dump("-d=Nope")
            Assert.Equal(255, result.ExitCode)
            Assert.Contains("Failed", result.Output)
            Assert.False(IO.File.Exists(Script))
        End Sub

        <Fact>
        Public Sub MissingFileOrHelpPrintsTheHelp()
            Dim noFile = Programs.Run(Exe, "-c=" & Server.ConnectionString("Shop"))
            Assert.Equal(255, noFile.ExitCode)
            Assert.Contains("the File name parameter Is invalid", noFile.Output)
            Assert.Contains("-file='file name of the resulting script file'", noFile.Output)
            Dim help = Programs.Run(Exe, "-?")
            Assert.Equal(255, help.ExitCode)
            Assert.Contains("Dump all database objects", help.Output)
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            Server.Dispose()
        End Sub

    End Class
End Namespace
