' A user-interface class that lets the user pick a SQL Server instance and a logon method, and
' exposes the choice as a connection string. The child controls hold all of the connection state:
' the properties read and write them directly. ConnectionString is rebuilt from the controls on
' every read and parsed back into them on every write. Control event handlers raise
' PropertyChanged for the affected property and also for "ConnectionString", so bound listeners
' re-read it. A refresh starts a worker thread that lists the servers, then marshals back to the
' UI thread to fill the combo box.
Imports System.Data.SqlClient
Imports System.Data.Sql
Imports System.ComponentModel

Namespace Forms
Public Class SQLServerSelection
    Implements System.ComponentModel.INotifyPropertyChanged

    Public Event PropertyChanged As System.ComponentModel.PropertyChangedEventHandler Implements System.ComponentModel.INotifyPropertyChanged.PropertyChanged
    ''' <summary>
    ''' Holds sorted "server" or "server\instance" names. EnumerateServers writes it on the worker
    ''' thread, and PopulateServerComboBox reads it on the UI thread after the Invoke hand-off.
    ''' </summary>
    Private _servers() As String
    Private _databases() As String
    ''' <summary>
    ''' Nothing or a Stopped thread means a new enumeration may start. PopulateServerComboBox sets
    ''' this back to Nothing when it finishes.
    ''' </summary>
    Private _serverEnumerationThread As System.Threading.Thread
    Private _databaseEnumerationThread As System.Threading.Thread
    Private _enableDatabaseSelection As Boolean = True
    Private _enableCredencialSelectoin As Boolean = True
    Private _enableServerSelection As Boolean = True

    Public Property ConnectionString() As String
        Get
            Return BuildConnectionString()
        End Get
        Set(ByVal value As String)
            ParseConnectionString(value)
        End Set
    End Property

    ''' <summary>
    ''' Only stores the flag and notifies listeners; this setter changes no control.
    ''' </summary>
    Public Property enableDatabaseSelection() As Boolean
        Get
            Return _enableDatabaseSelection
        End Get
        Set(value As Boolean)
            If _enableDatabaseSelection <> value Then
                _enableDatabaseSelection = value
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("enableDatabaseSelection"))
            End If
        End Set
    End Property

    Public Property enableCredencialSelection() As Boolean
        Get
            Return _enableCredencialSelectoin
        End Get
        Set(value As Boolean)
            If _enableCredencialSelectoin <> value Then
                _enableCredencialSelectoin = value
                Me.logonGroupBox.Enabled = value
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("enableCredencialSelection"))
            End If
        End Set
    End Property
    
    ''' <summary>
    ''' PopulateServerComboBox restores the refresh button from _enableServerSelection, so a
    ''' disabled state survives a completed refresh.
    ''' </summary>
    Public Property enableServerSelection() As Boolean
        Get
            Return _enableServerSelection
        End Get
        Set(ByVal value As Boolean)
            If _enableServerSelection <> value Then
                _enableServerSelection = value
                Me.serverComboBox.Enabled = value
                Me.refreshServersButton.Enabled = value
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("enableServerSelection"))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Returns the combo box text, so a name typed by hand counts as much as a listed one.
    ''' Assigning the current value raises no event.
    ''' </summary>
    Public Property DataSource() As String
        Get
            Return Me.serverComboBox.Text
        End Get
        Set(ByVal Value As String)
            If Me.serverComboBox.Text <> Value Then
                Me.serverComboBox.Text = Value
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("DataSource"))
            End If
        End Set
    End Property

    Public Property UserID() As String
        Get
            Return Me.userNameTextBox.Text
        End Get
        Set(ByVal Value As String)
            If Me.userNameTextBox.Text <> Value Then
                Me.userNameTextBox.Text = Value
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("UserID"))
            End If
        End Set
    End Property

    Public Property Password() As String
        Get
            Return Me.passwordTextBox.Text
        End Get
        Set(ByVal Value As String)
            If Me.passwordTextBox.Text <> Value Then
                Me.passwordTextBox.Text = Value
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Password"))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting False only unchecks this button and checks nothing else. If both buttons end up
    ''' unchecked, BuildConnectionString writes neither credentials nor integrated security.
    ''' </summary>
    Public Property windowsAuthentication() As Boolean
        Get
            Return Me.windowsAuthenticationRadioButton.Checked
        End Get
        Set(ByVal value As Boolean)
            If Me.windowsAuthenticationRadioButton.Checked <> value Then
                Me.windowsAuthenticationRadioButton.Checked = value
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("windowsAuthentication"))
            End If
        End Set
    End Property

    Public Property sqlAuthentication() As Boolean
        Get
            Return Me.sqlAuthenticationRadioButton.Checked
        End Get
        Set(ByVal value As Boolean)
            If Me.sqlAuthenticationRadioButton.Checked <> value Then
                Me.sqlAuthenticationRadioButton.Checked = value
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("sqlAuthentication"))
            End If
        End Set
    End Property

    Public Property PersistSecurityInfo() As Boolean
        Get
            Return Me.savePasswordCheckBox.Checked
        End Get
        Set(ByVal Value As Boolean)
            If Me.savePasswordCheckBox.Checked <> Value Then
                Me.savePasswordCheckBox.Checked = Value
                RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("PersistSecurityInfo"))
            End If
        End Set
    End Property

    ''' <summary>
    ''' Runs after InitializeComponent so the login panel's visibility and the group box height
    ''' match the initial radio button state.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        ShowLogonControls()
    End Sub

    ''' <summary>
    ''' Always writes DataSource from the combo box. SQL authentication adds UserID and Password,
    ''' and Windows authentication adds IntegratedSecurity=True. With neither button checked, only
    ''' DataSource and PersistSecurityInfo appear.
    ''' </summary>
    Private Function BuildConnectionString()
        Dim connectionString As New SqlConnectionStringBuilder

        connectionString.DataSource = Me.serverComboBox.Text

        If Me.sqlAuthenticationRadioButton.Checked = True Then
            connectionString.UserID = Me.userNameTextBox.Text
            connectionString.Password = Me.passwordTextBox.Text
        ElseIf Me.windowsAuthenticationRadioButton.Checked = True Then
            connectionString.IntegratedSecurity = True
        End If

        ' Written in every branch, so the result always carries an explicit Persist Security Info
        ' value.
        connectionString.PersistSecurityInfo = Me.savePasswordCheckBox.Checked

        Return connectionString.ConnectionString
    End Function

    ''' <summary>
    ''' A malformed string makes the SqlConnectionStringBuilder constructor throw, and the exception
    ''' reaches the ConnectionString setter's caller. An empty string yields an empty server, user
    ''' and password with IntegratedSecurity False, so SQL authentication gets selected.
    ''' </summary>
    Private Sub ParseConnectionString(ByVal ConnectionString As String)
        Dim sqlConnectionStringBuilder As New SqlConnectionStringBuilder(ConnectionString)

        ' Assigning Text here raises no LostFocus event, so no DataSource, UserID or Password
        ' notification comes from these lines.
        Me.serverComboBox.Text = sqlConnectionStringBuilder.DataSource
        Me.userNameTextBox.Text = sqlConnectionStringBuilder.UserID
        Me.passwordTextBox.Text = sqlConnectionStringBuilder.Password

        ' Both buttons are set explicitly so exactly one ends up checked. When the value changes,
        ' their CheckedChanged handlers fire, which raise notifications and resize the logon
        ' group.
        Me.windowsAuthenticationRadioButton.Checked = sqlConnectionStringBuilder.IntegratedSecurity
        Me.sqlAuthenticationRadioButton.Checked = Not sqlConnectionStringBuilder.IntegratedSecurity

        Me.savePasswordCheckBox.Checked = sqlConnectionStringBuilder.PersistSecurityInfo
    End Sub

    ''' <summary>
    ''' Each branch first checks the current visibility, so repeated calls never add or remove the
    ''' panel height twice. Example: with a panel height of 50 and a box height of 80, showing gives
    ''' 130 and hiding returns to 80.
    ''' </summary>
    Private Sub ShowLogonControls()
        If Me.sqlAuthenticationRadioButton.Checked = True Then
            If Me.loginTableLayoutPanel.Visible = False Then
                Me.loginTableLayoutPanel.Visible = True
                Me.logonGroupBox.Height += Me.loginTableLayoutPanel.Height
            End If
        Else
            If Me.loginTableLayoutPanel.Visible = True Then
                Me.loginTableLayoutPanel.Visible = False
                Me.logonGroupBox.Height -= Me.loginTableLayoutPanel.Height
            End If
        End If
    End Sub

    Private Sub refreshButton_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles refreshServersButton.Click
        AsyncEnumerateServers()
    End Sub

    ''' <summary>
    ''' Text edits notify only when focus leaves the box, not on every keystroke. ConnectionString
    ''' is raised too because it is derived from this value.
    ''' </summary>
    Private Sub passwordTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles passwordTextBox.LostFocus
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("Password"))
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("ConnectionString"))
    End Sub

    Private Sub userNameTextBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles userNameTextBox.LostFocus
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("UserID"))
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("ConnectionString"))
    End Sub

    Private Sub savePasswordCheckBox_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles savePasswordCheckBox.CheckedChanged
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("PersistSecurityInfo"))
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("ConnectionString"))
    End Sub

    Private Sub windowsAuthenticationRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles windowsAuthenticationRadioButton.CheckedChanged
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("windowsAuthentication"))
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("ConnectionString"))
    End Sub

    ''' <summary>
    ''' Both radio buttons change together, so this handler also fires when Windows authentication
    ''' gets checked. That makes it the one place that keeps the login fields in step.
    ''' </summary>
    Private Sub sqlAuthenticationRadioButton_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles sqlAuthenticationRadioButton.CheckedChanged
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("sqlAuthentication"))
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("ConnectionString"))

        ShowLogonControls()
    End Sub

    Private Sub serverComboBox_LostFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles serverComboBox.LostFocus
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("DataSource"))
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("ConnectionString"))
    End Sub

    Private Sub serverComboBox_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles serverComboBox.SelectedIndexChanged
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("DataSource"))
        RaiseEvent PropertyChanged(Me, New System.ComponentModel.PropertyChangedEventArgs("ConnectionString"))
    End Sub

#Region " Enumerate "

    ''' <summary>
    ''' Returns early in design mode, so opening the designer never queries the network. A click
    ''' during a running enumeration does nothing, because the thread is neither Nothing nor
    ''' Stopped. Any exception is discarded.
    ''' </summary>
    Private Sub AsyncEnumerateServers()
        Try

            If Me.DesignMode Then Return

            If Me._serverEnumerationThread Is Nothing OrElse Me._serverEnumerationThread.ThreadState = System.Threading.ThreadState.Stopped Then
                Me._serverEnumerationThread = New System.Threading.Thread(AddressOf EnumerateServers)

                ' The worker starts before the spinner is shown. The spinner and button are reset
                ' later by PopulateServerComboBox on the UI thread.
                Me._serverEnumerationThread.Start()

                Me.PictureBoxLoadingServers.Visible = True
                Me.refreshServersButton.Enabled = False
            End If

        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Runs on the worker thread. If GetDataSources throws, an empty table is used instead, so the
    ''' UI still gets a (possibly empty) list.
    ''' </summary>
    Private Sub EnumerateServers()
        Try

            Dim dataTable As DataTable = Nothing
            Try
                dataTable = SqlDataSourceEnumerator.Instance.GetDataSources
            Catch
                dataTable = New DataTable
                dataTable.Locale = Globalization.CultureInfo.InvariantCulture
            End Try

            ' With zero rows this ReDim gives a zero-length array, and the loop below does not
            ' run.
            ReDim Me._servers(dataTable.Rows.Count - 1)

            Dim serverName As String
            Dim serverInstanceName As String
            For I As Integer = 0 To Me._servers.Length - 1

                serverName = dataTable.Rows(I)("ServerName").ToString
                ' A DBNull instance name converts to an empty string, so a default instance is
                ' listed by server name alone. Example: "HOST" with "SQLEXPRESS" becomes
                ' "HOST\SQLEXPRESS", and "HOST" with no instance stays "HOST".
                serverInstanceName = dataTable.Rows(I)("InstanceName").ToString

                If serverInstanceName.Length = 0 Then
                    Me._servers(I) = serverName
                Else
                    Me._servers(I) = serverName & "\" & serverInstanceName
                End If

            Next

            Array.Sort(Me._servers)

            PopulateServerComboBox()
        Catch
        End Try
    End Sub

    Private Sub PopulateServerComboBox()
        If Me.InvokeRequired Then
            ' Re-enters this same method on the UI thread. Invoke blocks the worker until the
            ' combo box has been filled.
            Me.Invoke(New MethodInvoker(AddressOf PopulateServerComboBox))
        Else
            Me.PictureBoxLoadingServers.Visible = False

            ' Uses the backing field rather than simply True, so the refresh button stays disabled
            ' if server selection was turned off meanwhile.
            Me.refreshServersButton.Enabled = Me._enableServerSelection

            Me.serverComboBox.Items.Clear()

            If Me._servers.Length > 0 Then
                Me.serverComboBox.Items.AddRange(Me._servers)
            Else
                ' With no servers found, one empty item is added so the drop-down still has an
                ' entry.
                Me.serverComboBox.Items.Add(String.Empty)
            End If

            ' Clearing the field lets the next refresh start a new thread.
            Me._serverEnumerationThread = Nothing
        End If
    End Sub

#End Region

End Class
End Namespace
