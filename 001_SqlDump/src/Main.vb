Imports SqlDump.Settings
Imports System.IO
Imports System.Text
Imports System.Reflection
Imports Microsoft.SqlServer.Management.Smo
Imports Microsoft.SqlServer.Management.Common
Imports System.Data.SqlClient
Imports Microsoft.SqlServer.Management.Sdk.Sfc

Module Main

 <STAThread>
 Sub Main() 
  Try
   CommandLineParser.WriteApplicationHeaderToConsole()
   
   ' Keep SMO types out of Main's own body, because they are resolved when Main is compiled,
   ' before this handler exists; DumpDatabase is compiled only when first called, after
   ' registration.
   AddHandler AppDomain.CurrentDomain.AssemblyResolve, AddressOf ResolveAssembly
   Dim CommandLineParameters As New CommandLineParser(Environment.CommandLine)
   Dim DatabaseName As String = ""
   Dim DestinationFileName As String = ""
   Dim ServerConnection As SqlConnection = Nothing
   Dim IncludeData As Boolean = True
   Dim IncludeDrop As Boolean = False
   
   ' Help is a non-success exit, so scripts calling the tool do not treat it as a dump.
   If CommandLineParameters.IsParamDefined("?") Then
    ShwoHelp()
    Environment.ExitCode = -1
    Exit Sub
   End If
   
   For Each Param In CommandLineParameters.Items
    Dim Option_ = CType(Param, DictionaryEntry)
    
    Select Case Option_.Key.ToLower()
     Case "d", "db", "database"
      DatabaseName = CType(Option_.Value, String)
     Case "f", "file"
      DestinationFileName = CType(Option_.Value, String)
     Case "c", "cstring", "connectionstring", "connection"
      Dim ConnectionString = CType(Option_.Value, String)
      If String.IsNullOrWhiteSpace(ConnectionString) Then Throw New ArgumentNullException("the connection String parameter passed In Is invalid")
      ServerConnection = New SqlConnection(ConnectionString)
      ' The initial catalog is only a fallback. A later -d overwrites it, and an earlier -d is
      ' kept, so an explicit database name wins in either order. A connection string without a
      ' catalog leaves this empty, and the check below rejects it.
      If String.IsNullOrWhiteSpace(DatabaseName) Then DatabaseName = ServerConnection.Database
     Case "nodata", "scheme"
      ' Repeating -nodata or -scheme is harmless; either one turns data scripting off.
      If IncludeData Then IncludeData = False
     Case "drop"
      IncludeDrop = True
    End Select
   Next
   
   If ServerConnection Is Nothing Then Throw New ArgumentNullException("the Server name parameter Is invalid")
   If String.IsNullOrWhiteSpace(DatabaseName) Then Throw New ArgumentNullException("the Database name parameter Is invalid")
   If String.IsNullOrWhiteSpace(DestinationFileName) Then Throw New ArgumentNullException("the File name parameter Is invalid")
   
   Dim ScriptText = DumpDatabase(ServerConnection, DatabaseName, IncludeData, IncludeDrop)
   
   Console.Write("Saving To file...                  ")
   ' An existing destination file is overwritten, not appended to.
   Microsoft.VisualBasic.FileIO.FileSystem.WriteAllText(DestinationFileName, ScriptText, False)
   Console.WriteLine("OK")
   
   Console.ForegroundColor = ConsoleColor.Green
   Console.WriteLine("Database Successfully Dumped To file")
   Environment.ExitCode = 0
  Catch ex As ArgumentException
   CommandLineParser.WriteExceptionToConsole(ex)
   ShwoHelp()
   Environment.ExitCode = -1
  Catch ex As Exception
   CommandLineParser.WriteExceptionToConsole(ex)
   Environment.ExitCode = -1
  Finally
   ' This undoes the green or red colour set on success or error, so the console is left as it
   ' was found.
   Console.ResetColor()
   If Debugger.IsAttached Then
    Console.ResetColor()
    Console.WriteLine("Press any key To Exit")
    Console.ReadKey()
   End If
  End Try
 End Sub
 
 Sub ShwoHelp()
  Console.WriteLine("Dump all database objects (Tables, Functions, Stored Procedures, ..) And its data into an Sql script file. This file can be restored by Using SqlCmd, SQL Management Studio Or any other SQL scripting tool")
  Console.WriteLine()
  Console.WriteLine("-c='Connection String to the Server'")
  Console.WriteLine("-cString='Connection String to the Server'")
  Console.WriteLine("-connectionstring='Connection String to the Server'")
  Console.WriteLine("-connection='Connection String to the Server'")
  Console.WriteLine("This parameter is mandatory and defines the connection string to the server, where the objects will be scripted from. The database will be taken from the initial catalog, if not specified otherwise")
  Console.WriteLine()
  Console.WriteLine("-d='database name on the Server'")
  Console.WriteLine("-db='database name on the Server'")
  Console.WriteLine("-database='database name on the Server'")
  Console.WriteLine("Explicitly defines the database name to be dumped")
  Console.WriteLine()
  Console.WriteLine("-f='file name of the resulting script file'")
  Console.WriteLine("-file='file name of the resulting script file'")
  Console.WriteLine("Defines the name of the destination script file")
  Console.WriteLine()
  Console.WriteLine("[-nodata]")
  Console.WriteLine("[-scheme]")
  Console.WriteLine("Default: false")
  Console.WriteLine("Optional. Does not create data script statements, only the scheme is scripted")
  Console.WriteLine()
  Console.WriteLine("[-drop]")
  Console.WriteLine("Default: false")
  Console.WriteLine("Optional. Creates drop statements for each object. This helps to overwrite an existing database")
 End Sub

 Private Function DumpDatabase(ByVal connection As SqlConnection, ByVal databaseName As String, ByVal includeData As Boolean, includeDrop As Boolean) As String
  Try
   Dim ScriptText As String
   
   Console.Write("Connecting to Server...            ")
   ' The SMO ServerConnection wraps this already-open SqlConnection instead of opening its own.
   If connection.State = ConnectionState.Closed Then connection.Open()
   Dim server_connection = New ServerConnection(connection)
   Dim server_object = New Server(server_connection)
   
   '' Reference the database.  
   Dim Database As Database = server_object.Databases(databaseName)
   
   '' Define a Scripter object and set the required scripting options.  
   Dim scripter As New Scripter(server_object)
   
   scripter.Options.ScriptDrops = includeDrop
   scripter.Options.WithDependencies = True
   scripter.Options.Indexes = True
   scripter.Options.DriAllConstraints = True
   scripter.Options.Triggers = True
   scripter.Options.FullTextIndexes = True
   scripter.Options.NoCollation = False
   scripter.Options.Bindings = True
   scripter.Options.IncludeIfNotExists = False
   scripter.Options.ScriptBatchTerminator = True
   scripter.Options.ExtendedProperties = True
   scripter.Options.ScriptData = includeData
   
   ' Prefetching loads object properties in bulk, so each object does not trigger its own round
   ' trip during scripting.
   scripter.PrefetchObjects = True
   
   Console.WriteLine("OK")
   
   Console.Write("Discovering Database objects...    ")
   Dim DatabaseObjects As New List(Of Urn)
   
   ' An unknown database name makes Database Nothing, and this loop throws. The catch below
   ' prints "Failed" and rethrows, and Main sets exit code -1.
   For Each item As Table In Database.Tables
    If item.IsSystemObject = False Then
     DatabaseObjects.Add(item.Urn)
    End If
   Next
   For Each item As View In Database.Views
    If item.IsSystemObject = False Then
     DatabaseObjects.Add(item.Urn)
    End If
   Next
   For Each item As StoredProcedure In Database.StoredProcedures
    If item.IsSystemObject = False Then
     DatabaseObjects.Add(item.Urn)
    End If
   Next
   ' This counts only the selected objects. Dependencies added by the scripter are not included.
   Console.WriteLine(DatabaseObjects.Count & " objects")
   
   Console.Write("Creating Scripts...                ")
   ' EnumScript is used rather than Script, because data scripting through ScriptData is only
   ' produced by the enumerating call. WithDependencies orders referenced objects before the
   ' objects that use them.
   Dim Scripts = scripter.EnumScript(DatabaseObjects.ToArray)
   
   Dim SB As New StringBuilder
   
   ' Each string from EnumScript is one statement. GO after each puts it in its own batch, since
   ' CREATE VIEW and CREATE PROCEDURE must be the first statement of a batch.
   For Each line As String In Scripts
    SB.AppendLine(line)
    SB.AppendLine("GO")
   Next
   
   Console.WriteLine("OK")
   
   ' The whole script is built in memory before anything is written, so a failure while scripting
   ' leaves no partial output file.
   ScriptText = SB.ToString
   
   Return ScriptText
  
  Catch ex As Exception
   Console.WriteLine("Failed")
   ' The plain Throw keeps the original stack trace for Main's handler to report.
   Throw
  End Try
 End Function
 
 ''' <summary>
 ''' This runs only when normal probing fails. Only the four SMO assemblies are handled; returning
 ''' Nothing for any other name lets the load fail as usual.
 ''' </summary>
 Private Function ResolveAssembly(sender As Object, e As ResolveEventArgs) As Object
  Dim assemblyName As New AssemblyName(e.Name)
  Select Case assemblyName.Name
   Case "Microsoft.SqlServer.ConnectionInfo",
    "Microsoft.SqlServer.Management.Sdk.Sfc",
    "Microsoft.SqlServer.Smo",
    "Microsoft.SqlServer.SqlEnum"
    Try
     ' The registry is tried first and Program Files second. Both searches go from the newest
     ' version number down, so the newest installed SDK is loaded.
     Dim SqlServerSdkDirectory As String = FindSqlServerSdkDirectoryByCheckingRegistry()
     If String.IsNullOrWhiteSpace(SqlServerSdkDirectory) Then SqlServerSdkDirectory = FindSqlServerSdkDirectoryByCheckingProgramFiles()
     ' If both searches return "", the path becomes "\<name>.dll" at the root of the current
     ' drive. The load then throws and is caught below.
     Return Reflection.Assembly.LoadFile(SqlServerSdkDirectory + "\" + assemblyName.Name + ".dll")
    Catch ex As Exception
     If e.Name = (e.Name) Then
      Console.ForegroundColor = ConsoleColor.Red
      Console.WriteLine("the Microsoft Sql Server Shared Management Objects are not installed")
      Console.WriteLine("These Tools are required for this tool")
      Console.WriteLine("They can be downloaded from the Microsoft homepage or installed together with the Sql Server Management Studio")
      Console.WriteLine()
      Console.ResetColor()
      Return Nothing
     End If
     Return Nothing
    End Try
   Case Else
    Return Nothing
  End Select
 End Function
 
 Private Function FindSqlServerSdkDirectoryByCheckingProgramFiles() As String
  Dim SqlServerSdkDirectory As String
  ' In a 32-bit process this folder is the x86 Program Files, so only SDKs matching the process
  ' bitness are found here.
  SqlServerSdkDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + "\Microsoft SQL Server\170\SDK\Assemblies"
  If Directory.Exists(SqlServerSdkDirectory) Then
   Return SqlServerSdkDirectory
  Else
   SqlServerSdkDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + "\Microsoft SQL Server\160\SDK\Assemblies"
   If Directory.Exists(SqlServerSdkDirectory) Then
    Return SqlServerSdkDirectory
   Else
    SqlServerSdkDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + "\Microsoft SQL Server\150\SDK\Assemblies"
    If Directory.Exists(SqlServerSdkDirectory) Then
     Return SqlServerSdkDirectory
    Else
     SqlServerSdkDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + "\Microsoft SQL Server\140\SDK\Assemblies"
     If Directory.Exists(SqlServerSdkDirectory) Then
      Return SqlServerSdkDirectory
     Else
      SqlServerSdkDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + "\Microsoft SQL Server\130\SDK\Assemblies"
      If Directory.Exists(SqlServerSdkDirectory) Then
       Return SqlServerSdkDirectory
      Else
       SqlServerSdkDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + "\Microsoft SQL Server\120\SDK\Assemblies"
       If Directory.Exists(SqlServerSdkDirectory) Then
        Return SqlServerSdkDirectory
       Else
        SqlServerSdkDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + "\Microsoft SQL Server\110\SDK\Assemblies"
        If Directory.Exists(SqlServerSdkDirectory) Then
         Return SqlServerSdkDirectory
        Else
         SqlServerSdkDirectory = Environment.GetFolderPath(Environment.SpecialFolder.ProgramFiles) + "\Microsoft SQL Server\100\SDK\Assemblies" 'Sql Server 2008  
         If Directory.Exists(SqlServerSdkDirectory) Then
          Return SqlServerSdkDirectory
         End If
        End If
       End If
      End If
     End If
    End If
   End If
  End If
  Return ""
 End Function
 
 Private Function FindSqlServerSdkDirectoryByCheckingRegistry() As String
  Dim SqlServerSdkDirectory As String
  ' A 32-bit process reading LocalMachine on 64-bit Windows sees the redirected WOW6432Node view
  ' of this key.
  Dim ServerRegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\170")
  If ServerRegKey IsNot Nothing Then
   ' A version key without VerSpecificRootDir, or whose directory has no SDK\Assemblies folder,
   ' is skipped in favour of the next older version.
   Dim ServerInstallationRegValue = ServerRegKey.GetValue("VerSpecificRootDir")
   If ServerInstallationRegValue IsNot Nothing Then
    SqlServerSdkDirectory = ServerInstallationRegValue.ToString
    SqlServerSdkDirectory = SqlServerSdkDirectory + "\SDK\Assemblies"
    If Directory.Exists(SqlServerSdkDirectory) Then
     Return SqlServerSdkDirectory
    End If
   End If
  End If
  
  ServerRegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\160")
  If ServerRegKey IsNot Nothing Then
   Dim ServerInstallationRegValue = ServerRegKey.GetValue("VerSpecificRootDir")
   If ServerInstallationRegValue IsNot Nothing Then
    SqlServerSdkDirectory = ServerInstallationRegValue.ToString
    SqlServerSdkDirectory = SqlServerSdkDirectory + "\SDK\Assemblies"
    If Directory.Exists(SqlServerSdkDirectory) Then
     Return SqlServerSdkDirectory
    End If
   End If
  End If
  
  ServerRegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\150")
  If ServerRegKey IsNot Nothing Then
   Dim ServerInstallationRegValue = ServerRegKey.GetValue("VerSpecificRootDir")
   If ServerInstallationRegValue IsNot Nothing Then
    SqlServerSdkDirectory = ServerInstallationRegValue.ToString
    SqlServerSdkDirectory = SqlServerSdkDirectory + "\SDK\Assemblies"
    If Directory.Exists(SqlServerSdkDirectory) Then
     Return SqlServerSdkDirectory
    End If
   End If
  End If
  
  ServerRegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\140")
  If ServerRegKey IsNot Nothing Then
   Dim ServerInstallationRegValue = ServerRegKey.GetValue("VerSpecificRootDir")
   If ServerInstallationRegValue IsNot Nothing Then
    SqlServerSdkDirectory = ServerInstallationRegValue.ToString
    SqlServerSdkDirectory = SqlServerSdkDirectory + "\SDK\Assemblies"
    If Directory.Exists(SqlServerSdkDirectory) Then
     Return SqlServerSdkDirectory
    End If
   End If
  End If
  
  ServerRegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\130")
  If ServerRegKey IsNot Nothing Then
   Dim ServerInstallationRegValue = ServerRegKey.GetValue("VerSpecificRootDir")
   If ServerInstallationRegValue IsNot Nothing Then
    SqlServerSdkDirectory = ServerInstallationRegValue.ToString
    SqlServerSdkDirectory = SqlServerSdkDirectory + "\SDK\Assemblies"
    If Directory.Exists(SqlServerSdkDirectory) Then
     Return SqlServerSdkDirectory
    End If
   End If
  End If
  
  ServerRegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\120")
  If ServerRegKey IsNot Nothing Then
   Dim ServerInstallationRegValue = ServerRegKey.GetValue("VerSpecificRootDir")
   If ServerInstallationRegValue IsNot Nothing Then
    SqlServerSdkDirectory = ServerInstallationRegValue.ToString
    SqlServerSdkDirectory = SqlServerSdkDirectory + "\SDK\Assemblies"
    If Directory.Exists(SqlServerSdkDirectory) Then
     Return SqlServerSdkDirectory
    End If
   End If
  End If
  ServerRegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\110")
  If ServerRegKey IsNot Nothing Then
   Dim ServerInstallationRegValue = ServerRegKey.GetValue("VerSpecificRootDir")
   If ServerInstallationRegValue IsNot Nothing Then
    SqlServerSdkDirectory = ServerInstallationRegValue.ToString
    SqlServerSdkDirectory = SqlServerSdkDirectory + "\SDK\Assemblies"
    If Directory.Exists(SqlServerSdkDirectory) Then
     Return SqlServerSdkDirectory
    End If
   End If
  End If
  ServerRegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\100")  'Sql Server 2008  
  If ServerRegKey IsNot Nothing Then
   Dim ServerInstallationRegValue = ServerRegKey.GetValue("VerSpecificRootDir")
   If ServerInstallationRegValue IsNot Nothing Then
    SqlServerSdkDirectory = ServerInstallationRegValue.ToString
    SqlServerSdkDirectory = SqlServerSdkDirectory + "\SDK\Assemblies"
    If Directory.Exists(SqlServerSdkDirectory) Then
     Return SqlServerSdkDirectory
    End If
   End If
  End If
  ServerRegKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Microsoft\Microsoft SQL Server\90")  'Sql Server 2005  
  If ServerRegKey IsNot Nothing Then
   Dim ServerInstallationRegValue = ServerRegKey.GetValue("VerSpecificRootDir")
   If ServerInstallationRegValue IsNot Nothing Then
    SqlServerSdkDirectory = ServerInstallationRegValue.ToString
    SqlServerSdkDirectory = SqlServerSdkDirectory + "\SDK\Assemblies"
    If Directory.Exists(SqlServerSdkDirectory) Then
     Return SqlServerSdkDirectory
    End If
   End If
  End If
  Return ""
 End Function
 
End Module
