' Lets a user choose a SQL Server instance, a login method and a database, and exposes the result
' both as separate properties and as one connection string. The controls themselves hold the
' state: each property reads or writes a control, ConnectionString is rebuilt from the controls on
' every read and parsed back into them on write. Setters and control handlers raise
' PropertyChanged, and the handlers also announce ConnectionString so bound consumers re-read it.
' Server and database lists are gathered on background threads into fields, then copied into the
' combo boxes on the UI thread through Invoke. Database enumeration uses a connection-string
' snapshot taken before its thread starts.
Imports System.ComponentModel
Imports System.Globalization
Imports System.Threading
Imports System.Data.Sql
Imports System.Data.SqlClient

Namespace Forms
	Public Class SQLDatabaseSelection
		Implements System.ComponentModel.INotifyPropertyChanged

#Region " INotifyPropertyChanged Members "
		''' <summary>
		''' Setters raise this only when the value actually differs, and the control handlers below
		''' raise it after user edits.
		''' </summary>
		Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
#End Region

#Region "Constructor"

		''' <summary>
		''' Creates a new instance of this compnent
		''' </summary>
		''' <remarks>
		''' </remarks>
		Public Sub New()
			' This call is required by the Windows Form Designer.
			Me.InitializeComponent()

			' Add any initialization after the InitializeComponent() call.
			Me.ShowLogonControls()
		End Sub

#End Region

#Region " Group Box Visibility"
		''' <summary>
		''' The flag starts True without reading the group box, so the setter touches Enabled only
		''' when this flag itself changes.
		''' </summary>
		Private _enableDatabaseSelection As Boolean = True
		Public Property enableDatabaseSelection() As Boolean
			Get
				Return Me._enableDatabaseSelection
			End Get
			Set(ByVal NewValue As Boolean)
				If Not Me._enableDatabaseSelection = NewValue Then
					Me._enableDatabaseSelection = NewValue
					Me.databaseGroupBox.Enabled = NewValue
					RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("enableDatabaseSelection"))
				End If
			End Set
		End Property

		Private _enableCredencialSelectoin As Boolean = True
		Public Property enableCredencialSelection() As Boolean
			Get
				Return Me._enableCredencialSelectoin
			End Get
			Set(ByVal NewValue As Boolean)
				If Not Me._enableCredencialSelectoin = NewValue Then
					Me._enableCredencialSelectoin = NewValue
					Me.logonGroupBox.Enabled = NewValue
					RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("enableCredencialSelection"))
				End If
			End Set
		End Property

		''' <summary>
		''' PopulateServerComboBox restores the refresh button from this flag, so finishing an
		''' enumeration does not re-enable a refresh button that this setter turned off.
		''' </summary>
		Private _enableServerSelection As Boolean = True
		Public Property enableServerSelection() As Boolean
			Get
				Return Me._enableServerSelection
			End Get
			Set(ByVal NewValue As Boolean)
				If Not Me._enableServerSelection = NewValue Then
					Me._enableServerSelection = NewValue
					' Both the combo box and its refresh button are toggled, so no new server list
					' can be requested while selection is off.
					Me.serverComboBox.Enabled = NewValue
					Me.refreshServersButton.Enabled = NewValue
					RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("enableServerSelection"))
				End If
			End Set
		End Property
#End Region

#Region " Properties "

		''' <summary>
		''' This is not the backing store of ConnectionString; it holds the snapshot the database
		''' thread connects with, written just before that thread starts.
		''' </summary>
		Private _ConnectionString As String = ""
		Public Property ConnectionString() As String
			Get
				' BuildConnectionString has no declared return type and so returns Object, hence
				' the cast.
				Return CType(Me.BuildConnectionString(), String)
			End Get
			Set(ByVal Value As String)
				' Writing replaces every control value, password included; the radio buttons and
				' checkbox then fire their own CheckedChanged handlers.
				Me.ParseConnectionString(Value)
			End Set
		End Property
		''' <summary>
		''' The server name lives only in the combo box text; this setter announces DataSource but
		''' not ConnectionString.
		''' </summary>
		Public Property DataSource() As String
			Get
				Return Me.serverComboBox.Text
			End Get
			Set(ByVal Value As String)
				If Not Me.serverComboBox.Text = Value Then
					Me.serverComboBox.Text = Value
					RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("DataSource"))
				End If
			End Set
		End Property
		Public Property Database() As String
			Get
				Return Me.selectDatabaseComboBox.Text
			End Get
			Set(ByVal Value As String)
				If Not Me.selectDatabaseComboBox.Text = Value Then
					Me.selectDatabaseComboBox.Text = Value
					RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Database"))
				End If
			End Set
		End Property
		Public Property UserID() As String
			Get
				Return Me.userNameTextBox.Text
			End Get
			Set(ByVal Value As String)
				If Not Me.userNameTextBox.Text = Value Then
					Me.userNameTextBox.Text = Value
					RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("UserID"))
				End If
			End Set
		End Property
		Public Property Password() As String
			Get
				Return Me.passwordTextBox.Text
			End Get
			Set(ByVal Value As String)
				If Not Me.passwordTextBox.Text = Value Then
					Me.passwordTextBox.Text = Value
					RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Password"))
				End If
			End Set
		End Property
		''' <summary>
		''' Only this radio button's Checked state is compared and set; the other button is handled
		''' separately by sqlAuthentication.
		''' </summary>
		Public Property windowsAuthentication() As Boolean
			Get
				Return Me.windowsAuthenticationRadioButton.Checked
			End Get
			Set(ByVal Value As Boolean)
				If Me.windowsAuthenticationRadioButton.Checked <> Value Then
					Me.windowsAuthenticationRadioButton.Checked = Value
					RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("windowsAuthentication"))
				End If
			End Set
		End Property
		Public Property sqlAuthentication() As Boolean
			Get
				Return Me.sqlAuthenticationRadioButton.Checked
			End Get
			Set(ByVal Value As Boolean)
				If Me.sqlAuthenticationRadioButton.Checked <> Value Then
					Me.sqlAuthenticationRadioButton.Checked = Value
					RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("sqlAuthentication"))
				End If
			End Set
		End Property
		''' <summary>
		''' Maps to savePasswordCheckBox and becomes Persist Security Info in the built string.
		''' </summary>
		Public Property PersistSecurityInfo() As Boolean
			Get
				Return Me.savePasswordCheckBox.Checked
			End Get
			Set(ByVal Value As Boolean)
				If Me.savePasswordCheckBox.Checked <> Value Then
					Me.savePasswordCheckBox.Checked = Value
					RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("PersistSecurityInfo"))
				End If
			End Set
		End Property
#End Region

#Region " Helper Methods "
		''' <summary>
		''' For server "HOST\SQLEXPRESS", database "Sales" and Windows login, this yields Data
		''' Source, Initial Catalog, Integrated Security=True and Persist Security Info=False
		''' entries.
		''' </summary>
		Private Function BuildConnectionString()
			Dim connstr As New SqlClient.SqlConnectionStringBuilder
			connstr.DataSource = Me.serverComboBox.Text
			connstr.InitialCatalog = Me.selectDatabaseComboBox.Text

			' SQL login wins when checked; user name and password typed earlier stay in the text
			' boxes but are left out under Windows login, and if neither button is checked no
			' credentials are emitted.
			If Me.sqlAuthenticationRadioButton.Checked Then
				connstr.UserID = Me.userNameTextBox.Text
				connstr.Password = Me.passwordTextBox.Text
			ElseIf Me.windowsAuthenticationRadioButton.Checked Then
				connstr.IntegratedSecurity = True
			End If
			connstr.PersistSecurityInfo = Me.savePasswordCheckBox.Checked
			Return connstr.ConnectionString

		End Function

		''' <summary>
		''' The builder throws on a malformed string, and that exception reaches the
		''' ConnectionString setter's caller. An empty string gives all defaults: blank server and
		''' database, IntegratedSecurity False, so SQL login ends up checked.
		''' </summary>
		Private Sub ParseConnectionString(ByVal ConnectionString As String)
			Dim cs As New SqlClient.SqlConnectionStringBuilder(ConnectionString)

			Me.serverComboBox.Text = cs.DataSource
			Me.selectDatabaseComboBox.Text = cs.InitialCatalog
			Me.userNameTextBox.Text = cs.UserID
			Me.passwordTextBox.Text = cs.Password
			' Both buttons are set explicitly, so after parsing exactly one is checked whatever
			' their earlier state.
			Me.windowsAuthenticationRadioButton.Checked = cs.IntegratedSecurity
			Me.sqlAuthenticationRadioButton.Checked = Not cs.IntegratedSecurity
			Me.savePasswordCheckBox.Checked = cs.PersistSecurityInfo

		End Sub

		''' <summary>
		''' Shows or hides the user/password panel and grows or shrinks the group box by the panel's
		''' height. The Visible checks make repeated calls harmless: with a box of 80 and a panel of
		''' 50, showing gives 130, showing again stays 130, hiding returns 80.
		''' </summary>
		Private Sub ShowLogonControls()
			If sqlAuthenticationRadioButton.Checked Then
				If Not loginTableLayoutPanel.Visible Then
					loginTableLayoutPanel.Visible = True
					logonGroupBox.Height += loginTableLayoutPanel.Height

				End If
			Else
				If loginTableLayoutPanel.Visible Then
					loginTableLayoutPanel.Visible = False
					logonGroupBox.Height -= loginTableLayoutPanel.Height
				End If
			End If
		End Sub
#End Region

#Region " Component Control Event Handlers "

		Private Sub refreshButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles refreshServersButton.Click
			Me.AsyncEnumerateServers()
		End Sub

		Private Sub refreshDatabasesButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles refreshDatabasesButton.Click
			Me.AsyncEnumerateDatabases()
		End Sub

		''' <summary>
		''' Leaving the password box starts a database refresh, since new credentials may now allow
		''' a login that lists databases.
		''' </summary>
		Private Sub passwordTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles passwordTextBox.LostFocus
			'fire event twice, once for password property, once for connection string
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Password"))
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ConnectionString"))

			AsyncEnumerateDatabases()
		End Sub

		''' <summary>
		''' Same as the password box: a finished user name triggers a database refresh with the
		''' current credentials.
		''' </summary>
		Private Sub userNameTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles userNameTextBox.LostFocus
			'fire event twice, once for userName property, one for connection string
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("UserID"))
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ConnectionString"))

			AsyncEnumerateDatabases()
		End Sub

		Private Sub savePasswordCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles savePasswordCheckBox.CheckedChanged
			'fire event twice, once for SavePassward property, once for connection string
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("PersistSecurityInfo"))
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ConnectionString"))
		End Sub

		Private Sub windowsAuthenticationRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles windowsAuthenticationRadioButton.CheckedChanged
			'fire event twice, once for windowsAuthentication property, once for connection string
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("windowsAuthentication"))
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ConnectionString"))
		End Sub

		Private Sub sqlAuthenticationRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sqlAuthenticationRadioButton.CheckedChanged
			'fire event twice, once for sqlAuthentication property, once for connection string
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("sqlAuthentication"))
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ConnectionString"))

			' CheckedChanged fires on both checking and unchecking, so this one call covers
			' switching toward and away from SQL login.
			Me.ShowLogonControls()
		End Sub

		Private Sub serverComboBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles serverComboBox.LostFocus
			'fire event twice, once for datasource property, once for connection string
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("DataSource"))
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ConnectionString"))
		End Sub

		Private Sub selectDatabaseComboBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles selectDatabaseComboBox.LostFocus
			'fire event twice, once for database property, once for connection string
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("Database"))
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ConnectionString"))
		End Sub
		''' <summary>
		''' Picking a server from the list announces the change but does not start a database
		''' refresh; that waits for the refresh button or a credential box losing focus.
		''' </summary>
		Private Sub serverComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles serverComboBox.SelectedIndexChanged
			'fire event twice, once for datasource property, once for connection string
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("DataSource"))
			RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs("ConnectionString"))
		End Sub
#End Region

#Region " Server Enumeration "
		''' <summary>
		''' Written by the enumeration thread and read on the UI thread inside
		''' PopulateServerComboBox after Invoke.
		''' </summary>
		Private _servers() As String
		Private _serverEnumerationThread As Thread

		Private Sub AsyncEnumerateServers()
			Try
				' Skips network discovery while the control is hosted in the designer.
				If Me.DesignMode = True Then
					Return
				End If

				'enumerate servers on a background thread
				If (Me._serverEnumerationThread Is Nothing) OrElse (Me._serverEnumerationThread.ThreadState = ThreadState.Stopped) Then
					Me._serverEnumerationThread = New Thread(AddressOf Me.EnumerateServers)
					Me._serverEnumerationThread.Start()
					' Shown after Start and reversed by PopulateServerComboBox when the list
					' arrives.
					Me.PictureBoxLoadingServers.Visible = True
					Me.refreshServersButton.Enabled = False
				End If

			Catch

			End Try
		End Sub

		Private Sub EnumerateServers()
			Try
				'create a data table of server names on the network
				Dim servers As DataTable = Nothing
				Try
					' If discovery throws, an empty table takes its place, so the loop below runs
					' zero times and the combo box gets one blank item.
					servers = SqlDataSourceEnumerator.Instance.GetDataSources()

				Catch
					servers = New DataTable
					servers.Locale = CultureInfo.InvariantCulture

				End Try

				'extract out the server name exclusive of port number
				'and add it to our server list 
				Me._servers = New String((servers.Rows.Count - 1)) {}
				Dim row As Integer
				For row = 0 To Me._servers.Length - 1
					Dim server As String = servers.Rows(row)("ServerName").ToString()
					Dim instance As String = servers.Rows(row)("InstanceName").ToString()
					' An empty or DBNull instance name means a default instance, kept as "HOST"; a
					' named one becomes "HOST\SQLEXPRESS".
					If instance.Length = 0 Then
						Me._servers(row) = server
					Else
						Me._servers(row) = server & "\" & instance
					End If
				Next

				'sort the servers this is important for 
				'multi server installations of sql server
				'(e.g. when you're running the latest edition 
				'and say ms sql 2000 or sql 7)
				Array.Sort(Me._servers)

				'write out our servers
				Me.PopulateServerComboBox()

			Catch

			End Try
		End Sub

		''' <summary>
		''' Called from the background thread, Invoke re-enters this same method on the UI thread,
		''' where the Else branch runs; the background thread waits until it returns.
		''' </summary>
		Private Sub PopulateServerComboBox()
			'this is called from the background thread so we need this check for thread safety
			If Me.InvokeRequired = True Then
				Me.Invoke(New Windows.Forms.MethodInvoker(AddressOf Me.PopulateServerComboBox))
			Else
				Me.PictureBoxLoadingServers.Visible = False
				Me.refreshServersButton.Enabled = Me._enableServerSelection

				'stuff our servers in the server combo box
				Me.serverComboBox.Items.Clear()
				If Me._servers.Length > 0 Then
					Me.serverComboBox.Items.AddRange(Me._servers)
				Else
					' A single blank item keeps the list from being empty when nothing was found.
					Me.serverComboBox.Items.Add(String.Empty)
				End If

				' Cleared on the UI thread so the next refresh click can start a new thread.
				Me._serverEnumerationThread = Nothing
			End If
		End Sub
#End Region

#Region " Database Enumeration "
		Private _databases() As String
		Private _databaseEnumerationThread As Thread

		Private Sub AsyncEnumerateDatabases()
			Try
				If Me.DesignMode = True Then
					Return
				End If

				'enumerate the databases on a background thread
				If (Me._databaseEnumerationThread Is Nothing) OrElse (Me._databaseEnumerationThread.ThreadState = ThreadState.Stopped) Then
					Me._databaseEnumerationThread = New Thread(AddressOf Me.EnumerateDatabases)
					' Taken on the UI thread because the ConnectionString getter reads controls;
					' the background thread uses only this copy.
					Me._ConnectionString = ConnectionString
					Me._databaseEnumerationThread.Start()
					Me.PictureBoxLoadingDatabases.Visible = True
					Me.refreshDatabasesButton.Enabled = False
				End If

			Catch


			End Try
		End Sub

		''' <summary>
		''' Opens a connection with the snapshot, asks the server's edition, then lists database
		''' names, filtering by HAS_DBACCESS only when the edition is not one of the two named in
		''' the query.
		''' </summary>
		Private Sub EnumerateDatabases()
			Try
				'create a data table of databases on this server
				Dim databases As DataTable = Nothing
				Dim cn As IDbConnection = Nothing
				Dim dr As IDataReader = Nothing
				Try
					cn = New SqlClient.SqlConnection(Me._ConnectionString)
					Dim cmd As IDbCommand = cn.CreateCommand

					'Note: azure as another system database, test for that 
					'get a list of dbs on azure
					cmd.CommandText = "SELECT CASE WHEN SERVERPROPERTY(N'EDITION') = 'SQL Data Services' OR SERVERPROPERTY(N'EDITION') = 'SQL Azure' THEN 1 ELSE 0 END"

					cn.Open()
					' The CASE query returns 1 for those two editions and 0 otherwise.
					If CType(cmd.ExecuteScalar(), Integer) = 1 Then
						cmd.CommandText = "SELECT name FROM master.dbo.sysdatabases ORDER BY name"
					Else
						' Read the member names out of the system database
						cmd.CommandText = "SELECT name FROM master.dbo.sysdatabases WHERE HAS_DBACCESS(name) = 1 ORDER BY name"
					End If

					dr = cmd.ExecuteReader
					databases = New DataTable
					databases.Locale = CultureInfo.CurrentCulture
					' Load consumes the reader into a table with a single "name" column.
					databases.Load(dr)

				Catch
					databases = New DataTable
					databases.Locale = CultureInfo.InvariantCulture

				Finally
					' The reader is disposed before the connection it reads from.
					If dr IsNot Nothing Then dr.Dispose()
					If cn IsNot Nothing Then cn.Dispose()

				End Try

				Me._databases = New String((databases.Rows.Count - 1)) {}
				Dim row As Integer
				For row = 0 To Me._databases.Length - 1
					Me._databases(row) = CType(databases.Rows(row)("name"), String)
				Next

				'write out our databases
				Me.PopulateDatabaseComboBox()

			Catch

			End Try
		End Sub

		''' <summary>
		''' Mirrors PopulateServerComboBox, but the refresh button is re-enabled unconditionally.
		''' </summary>
		Private Sub PopulateDatabaseComboBox()
			'this is called from the background thread so we need this check for thread safety
			If Me.InvokeRequired = True Then
				Me.Invoke(New Windows.Forms.MethodInvoker(AddressOf Me.PopulateDatabaseComboBox))
			Else
				'stuff our databases in the server combo box
				Me.selectDatabaseComboBox.Items.Clear()
				Me.PictureBoxLoadingDatabases.Visible = False
				Me.refreshDatabasesButton.Enabled = True
				If Me._databases.Length > 0 Then
					Me.selectDatabaseComboBox.Items.AddRange(Me._databases)
				Else
					Me.selectDatabaseComboBox.Items.Add(String.Empty)
				End If
			End If

			' This sits outside the If, so when called from the background thread it runs twice:
			' once inside the invoked call and again after Invoke returns.
			Me._databaseEnumerationThread = Nothing
		End Sub
#End Region

	End Class
End Namespace
