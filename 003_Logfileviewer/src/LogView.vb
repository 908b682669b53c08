' Lists the *.log files of the chosen directory as a tree and hands the selected file to
' LogFileView as a LogFile. RefreshView rebuilds the tree from a directory listing. While
' monitoring is on, a FileSystemWatcher keeps the tree in step as files are created or deleted.
' Watcher events arrive off the UI thread, so AddNewLogFile and RemoveLogFile re-invoke themselves
' on it through LogFileDelegate. Node keys are lower-cased file names, and both lookup and removal
' depend on them.
Imports SeldaRio.Forms

Public Class LogView
    Private delegate Sub LogFileDelegate(filename As IO.FileInfo)

    ''' <summary>
    ''' This is Nothing while not monitoring. StartMonitoring creates it only if it is absent, and
    ''' stopMonitoring detaches the handlers and clears it, so the next start watches the current
    ''' directory.
    ''' </summary>
    Private Monitor As IO.FileSystemWatcher
    Private Sub LogView_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try

            RefreshView()
            ToolStripButtonMonitor.Checked = LogFileView.MonitorFile
            ToolStripButtonGroup.Checked = LogFileView.GroupByApplicationRun
            StayBottomToolStripButton.Checked = LogFileView.StayOnBottom
        Catch ex As Exception
            HandleError(ex)
        End Try

    End Sub
    Private Sub HandleError(ex As Exception)
        Dim dlg As New ExceptionDialog(ex)
        dlg.ShowDialog()
    End Sub

    Private Sub RefreshView()
        Try

            ' Stopping first forces a new watcher for a changed directory, because StartMonitoring
            ' would otherwise keep the old one.
            stopMonitoring()
            TreeViewLogFiles.Nodes.Clear()
            For Each fileInfo As IO.FileInfo In FileNameSelectionTextBox.DirectoryName.GetFiles("*.log")
                AddNewLogFile(fileInfo)
            Next

            If LogFileView.MonitorFile Then StartMonitoring()


        Catch ex As IO.DirectoryNotFoundException
            ' A missing directory leaves the tree empty and monitoring off, and shows no error
            ' dialog.
            Return
        End Try
    End Sub
    Private Sub AddNewLogFile(filename As IO.FileInfo)

        If Me.InvokeRequired Then
            Invoke(New LogFileDelegate(AddressOf AddNewLogFile), filename)
            Return
        End If

        ' For example, "App;run1.log" goes under a root keyed "app" as a child showing "run1.log",
        ' and the child is keyed by the full lower-cased name.
        If filename.Name.Contains(";") Then

            Dim displayName As String = filename.Name.Substring(filename.Name.IndexOf(";") + 1)
            Dim kind As String = filename.Name.Substring(0, filename.Name.IndexOf(";"))


            ' Find searches every level, so any node already keyed with this kind is reused as the
            ' root.
            Dim root As TreeNode = TreeViewLogFiles.Nodes.Find(kind.ToLower, True).FirstOrDefault
            If root Is Nothing Then
                root = TreeViewLogFiles.Nodes.Add(kind.ToLower, kind)
            End If

            root.Nodes.Add(filename.Name.ToLower, displayName).Tag = filename
        Else


            ' If a node with this key already exists, for example from a Created event for a
            ' listed file, only its Tag is refreshed and no duplicate is added.
            Dim root As TreeNode = TreeViewLogFiles.Nodes.Find(filename.Name.ToLower, True).FirstOrDefault
            If root Is Nothing Then

                TreeViewLogFiles.Nodes.Add(filename.Name.ToLower, filename.Name).Tag = filename
                Return
            End If
            root.Tag = filename


        End If
    End Sub
    Private Sub RemoveLogFile(filename As IO.FileInfo)

        If Me.InvokeRequired Then
            Invoke(New LogFileDelegate(AddressOf RemoveLogFile), filename)
            Return
        End If


        ' The node is located by the same lower-cased full name that AddNewLogFile used as its
        ' key. A group root left without children stays in the tree.
        Dim node As TreeNode = FindItem(filename)
        If node IsNot Nothing Then
            node.Remove()
        End If

    End Sub

    Private Function FindItem(filename As IO.FileInfo) As TreeNode

        Return TreeViewLogFiles.Nodes.Find(filename.Name.ToLower, True).FirstOrDefault

    End Function

    Private Sub StartMonitoring()
        If Monitor Is Nothing Then
            Monitor = New IO.FileSystemWatcher(FileNameSelectionTextBox.DirectoryName.FullName, "*.log")
            AddHandler Monitor.Created, AddressOf Monitor_FileAdded
            AddHandler Monitor.Deleted, AddressOf Monitor_FileDeleted
            Monitor.EnableRaisingEvents = True
        End If
    End Sub
    Private Sub stopMonitoring()
        If Monitor IsNot Nothing Then
            Monitor.EnableRaisingEvents = False
            RemoveHandler Monitor.Created, AddressOf Monitor_FileAdded
            RemoveHandler Monitor.Deleted, AddressOf Monitor_FileDeleted
            Monitor = Nothing
        End If
    End Sub

    Private Sub Monitor_FileAdded(sender As Object, e As IO.FileSystemEventArgs)
        Dim filename As New IO.FileInfo(e.FullPath)
        AddNewLogFile(filename)
    End Sub
    Private Sub Monitor_FileDeleted(sender As Object, e As IO.FileSystemEventArgs)
        Dim filename As New IO.FileInfo(e.FullPath)
        RemoveLogFile(filename)
    End Sub
    Private Sub FileNameSelectionTextBox1_FileNameChanged(sender As Object, e As EventArgs) Handles FileNameSelectionTextBox.FileNameChanged
        Try
            RefreshView()
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub TreeViewLogFiles_AfterSelect(sender As Object, e As TreeViewEventArgs) Handles TreeViewLogFiles.AfterSelect
        Try

            If TreeViewLogFiles.SelectedNode IsNot Nothing Then
                Dim selectedFile As IO.FileInfo = TryCast(TreeViewLogFiles.SelectedNode.Tag, IO.FileInfo)
                ' Group roots have no Tag, so selecting one loads nothing.
                If selectedFile Is Nothing Then Return

                LogFileView.LogFile = New LogFile(selectedFile.FullName)
            End If
        Catch ex As Exception
            HandleError(ex)
        End Try
    End Sub

    Private Sub ToolStripButtonAbout_Click(sender As Object, e As EventArgs) Handles ToolStripButtonAbout.Click
        Dim dlg As New SeldaRio.Forms.AboutDialog
        dlg.ShowDialog()
    End Sub

    Private Sub ToolStripButtonMonitor_Click(sender As Object, e As EventArgs) Handles ToolStripButtonMonitor.Click
        ' The flag is stored on LogFileView so that RefreshView restarts monitoring according to
        ' the same setting.
        LogFileView.MonitorFile = ToolStripButtonMonitor.Checked
        If ToolStripButtonMonitor.Checked Then
            StartMonitoring()
        Else
            stopMonitoring()
        End If
    End Sub

    Private Sub ToolStripButtonGroup_Click(sender As Object, e As EventArgs) Handles ToolStripButtonGroup.Click
        LogFileView.GroupByApplicationRun = ToolStripButtonGroup.Checked
    End Sub

    Private Sub StayBottomToolStripButton_Click(sender As Object, e As EventArgs) Handles StayBottomToolStripButton.Click
        LogFileView.StayOnBottom = StayBottomToolStripButton.Checked
    End Sub
End Class
