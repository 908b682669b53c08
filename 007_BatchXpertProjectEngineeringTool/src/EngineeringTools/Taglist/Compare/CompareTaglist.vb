' Drives a form that compares an Excel taglist against the configured control modules of one PLC.
' On load it guesses a workbook near the working directory and points the PLC list at the batch
' configuration connection. The compare button checks the file and PLC, fills a new
' TaglistComparer with the PLC number, the path and the checked modules, and passes it to
' BeginWork. WorkEnded then opens a diff window from that same Comparer field, which ties each
' comparison to the result it shows.
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert

Namespace EngineeringTools.Taglist.Compare

    Public Class CompareTaglist

        Inherits EngineeringControlBase

#Region "Properties"

        Private Comparer As TaglistComparer

        Private _Settings As BasicSettings = ApplicationSettings.Instance.BasicSettings

        Private ReadOnly Property Settings As BasicSettings
            Get
                Return _Settings
            End Get
        End Property

#End Region 'Properties

#Region "Methods"

        Private Sub ApplyFilenameHeuristics(Filename As String)
            ' The group takes one optional character before the digits. "PLC01" parses to 1 and
            ' "PLC 3" to 3, while "PLC_2" fails TryParse and is skipped.
            Dim plcnoFilenameRegex As New System.Text.RegularExpressions.Regex("PLC(.?[0-9]+)")
            ' Every match is tried in turn and each hit sets the selection, so when a name holds
            ' several PLC numbers the last one that matches a combo item wins; items that are not
            ' PLC objects are skipped.
            For Each PlcNameMatch As System.Text.RegularExpressions.Match In plcnoFilenameRegex.Matches(Filename)
                Dim plcno As Integer
                If PlcNameMatch.Groups.Count >= 2 AndAlso Integer.TryParse(PlcNameMatch.Groups(1).Value, plcno) Then
                    For Each PlcCandidate As Object In PlcComboBox.Items
                        Dim ActPlcCandidate = TryCast(PlcCandidate, BatchConfiguration.PLC)
                        If ActPlcCandidate IsNot Nothing AndAlso ActPlcCandidate.No = plcno Then
                            PlcComboBox.SelectedItem = PlcCandidate
                        End If
                    Next
                End If
            Next
        End Sub

        Private Sub FindProbableTagList()
            ' WorkingDirectory is wrapped as a file, so Directory is its containing folder: for
            ' C:\Proj\Work the folder is C:\Proj and the search root below is C:\.
            Dim currentProgramPath = New System.IO.FileInfo(Me.WorkingDirectory)
            ' Creating the folder also creates any missing ancestors, so parentDir exists when
            ' GetFiles runs.
            If Not currentProgramPath.Directory.Exists Then currentProgramPath.Directory.Create()
            Dim parentDir = currentProgramPath.Directory.Parent
            Dim taglistList = parentDir.GetFiles("*.xlsx", System.IO.SearchOption.AllDirectories)
            ' Each assignment overwrites the last, so the selection ends on whichever workbook
            ' GetFiles lists last, and it stays unchanged when no .xlsx file is found.
            For Each tagList In taglistList
                FileNameSelection.FileName = tagList
            Next
        End Sub

        Private Sub DoTaglistCompare()
            If (Not FileNameSelection.FileName.Exists()) Then
                Dim msg = "Selected file does not exist. Please select an valid filename"
                OnLogEvent(Me, New EngineeringToolLogEventArgs(SeldaRio.Forms.MessageLogViewEvent.EnumEventType.Error,
                                                           msg,
                                                           "General", Me.ToolName))
                MsgBox(msg, MsgBoxStyle.Critical)
                Exit Sub
            End If

            If (PlcComboBox.SelectedPLC Is Nothing) Then
                MsgBox("no PLC Selected")
                Exit Sub
            End If

            ' A fresh comparer for each run keeps earlier module lists and results out of this
            ' comparison and out of the diff shown afterwards.
            Comparer = New TaglistComparer()
            Comparer.PlcNo = PlcComboBox.SelectedPLC.No
            Comparer.TaglistFileName = FileNameSelection.FileName.FullName

            Comparer.ModulesToCompare.Clear()
            Comparer.ModulesToCompare.AddRange(ControlModuleImportSelection.CheckedModules())

            BeginWork(Comparer)
        End Sub

#End Region 'Methods

#Region "Eventhandlers"

        Private Sub ButtonImportSelected_Click(sender As Object, e As EventArgs) Handles ButtonCompareSelected.Click
            DoTaglistCompare()
        End Sub

        Private Sub CompareTaglist_Load(sender As Object, e As EventArgs) Handles Me.Load
            FindProbableTagList()
            PlcComboBox.SQL = Settings.BatchConfigConnection
        End Sub

        Private Sub CompareTaglist_SettingsChanged(sender As Object, e As EventArgs) Handles Me.SettingsChanged
            PlcComboBox.SQL = Settings.BatchConfigConnection
        End Sub

        Private Sub CompareTaglist_WorkEnded(sender As Object, e As EventArgs) Handles Me.WorkEnded
            ShowCompareDiff()
        End Sub

        Private Sub ShowCompareDiff()
            If Comparer IsNot Nothing Then
                ' WorkEnded may arrive off the UI thread; BeginInvoke reposts this method to the
                ' control's thread, where InvokeRequired is false and the form can be built.
                If InvokeRequired Then
                    BeginInvoke(New MethodInvoker(AddressOf ShowCompareDiff))
                Else
                    Dim FrmCmpDiff = New CompareDiffView(Comparer.DiffList())
                    FrmCmpDiff.Show()
                    FrmCmpDiff.TopMost = True

                End If
            End If
        End Sub

#End Region 'Eventhandlers

    End Class

End Namespace
