' Exports WinCC flexible alarm message lists and text lists for a selected PLC's modules into a
' folder chosen by the user. Each generate button calls a routine that checks for a selected PLC
' and selected modules, then asks for confirmation if any of the three configured text cultures is
' neutral. The routine then fills a generator object and passes it to BeginWork. Validation
' failures are thrown and reported through ErrorHandler by the click handlers. The PLC combo box
' gets its database connection on load and again on every settings change.
Imports System.ComponentModel.Design
Imports BatchXpert_Project_Engineering_Tool.EngineeringTools.HMI.WinCCFlexible.PLCTagTable.WinCCFlexible.PLCTag
Imports SeldaRio.BatchXpert.Forms.Controls
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.BasicSettings
Namespace EngineeringTools.HMI.WinCCFlexible
Public Class WinCCFlexible
    Inherits EngineeringControlBase ' parent



    ''' <summary>
    ''' Set once when the control is constructed, so every later read uses this same settings
    ''' object.
    ''' </summary>
    Private ReadOnly Property Settings As BasicSettings = ApplicationSettings.Instance.BasicSettings

#Region "Generate List"
    ''' <summary>
    ''' generates the alarm lists of the selected modules
    ''' </summary>
    Private Sub GenerateAlarmLists()
        ' The culture check runs only after a PLC is known to be selected; without one, the method
        ' throws before any dialog appears.
        If PlcComboBox.SelectedPLC Is Nothing Then
            Throw (New ArgumentNullException("no PLC selected"))
        Else
            ' Checks all three configured text cultures, for example a bare "en" rather than
            ' "en-US", and asks the user once if any of them is neutral.
            If Settings.BX_Text_0.IsNeutralCulture Or Settings.BX_Text_1.IsNeutralCulture Or Settings.BX_Text_2.IsNeutralCulture Then
                If MsgBox("at least one of the selected Languages is an Neutral Language!" _
                           & vbCrLf _
                           & "WinCC does not support neutral Languages. Please select an Region specific Language/Culture" _
                           & "An Neutral Language/Culture are ones that do not include an geographic region." _
                           & "English(en) is an neutral Language, but US-English (en-US) is not, because it includes an region" _
                           & "Generally speaking the adjusted language MUST match the selected languages in the WinCC Project!" _
                           & vbCrLf _
                           & "Continue anyway?",
                              MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                    ' Declining the prompt ends generation through this exception, which the click
                    ' handler passes to ErrorHandler.
                    Throw (New Exception("Generation aborted by the user"))
                End If
            End If
        End If

        ' Alarm lists come only from checked control modules, so process module selection plays no
        ' part here.
        If Not ControlModuleList.isModuleSelected Then
            Throw (New Exception("No Module selected for Export"))
        End If

        Dim GnAlarm As New WinCCFlexibleAlarmMessageGenerator
        GnAlarm.OutputPath = TextBoxFileName.Text
        GnAlarm.PlcNo = PlcComboBox.SelectedPLC.No
        ' Cleared so that only the modules checked right now are exported.
        GnAlarm.ModulesToExport.Clear()
        GnAlarm.ModulesToExport.AddRange(ControlModuleList.CheckedModules)
        BeginWork(GnAlarm)
    End Sub

    ''' <summary>
    ''' generates the text lists of the selected modules
    ''' </summary>
    Private Sub GenerateTextLists()
        If PlcComboBox.SelectedPLC Is Nothing Then
            Throw (New ArgumentNullException("no PLC selected"))
        Else
            If Settings.BX_Text_0.IsNeutralCulture Or Settings.BX_Text_1.IsNeutralCulture Or Settings.BX_Text_2.IsNeutralCulture Then
                If MsgBox("at least one of the selected Languages is an Neutral Language!" _
                           & vbCrLf _
                           & "WinCC does not support neutral Languages. Please select an Region specific Language/Culture" _
                           & "An Neutral Language/Culture are ones that do not include an geographic region." _
                           & "English(en) is an neutral Language, but US-English (en-US) is not, because it includes an region" _
                           & "Generally speaking the adjusted language MUST match the selected languages in the WinCC Project!" _
                           & vbCrLf _
                           & "Continue anyway?",
                              MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then
                    Throw (New Exception("Generation aborted by the user"))
                End If
            End If
        End If

        ' Text lists go ahead if either control modules or process modules are selected;
        ' generation stops only when both lists are empty.
        If (Not ControlModuleList.isModuleSelected) And (Not ProcessModuleList.IsModuleSelected) Then
            MsgBox("no PLC Selected", MsgBoxStyle.Critical)
            Throw (New Exception("No Module selected for Export"))
        End If

        Dim txtgen As New WinCCFlexibleTextListGenerator
        txtgen.OutputPath = TextBoxFileName.Text
        txtgen.PlcNo = PlcComboBox.SelectedPLC.No
        txtgen.ModulesToExport.AddRange(ControlModuleList.CheckedModules)
        ' Process modules are passed as a single on/off flag, not as a list of modules.
        txtgen.ExportProcessModules = ProcessModuleList.IsModuleSelected
        BeginWork(txtgen)
    End Sub


    Private Sub ButtonGenerateAlarmList_Click(sender As Object, e As EventArgs) Handles ButtonGenerateAlarmList.Click
        Try
            GenerateAlarmLists()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub
#End Region


    Private Sub AlarmMessageSettingsButton_Click(sender As Object, e As EventArgs) Handles AlarmMessageSettingsButton.Click
        Try
            ' The dialog edits the shared WinCC flexible settings object, and the Using block
            ' disposes the form after it closes.
            Using Settingsform As New SeldaRio.Forms.PropertyGridDialog(ApplicationSettings.Instance.WinCCFlexibleSettings)
                Settingsform.ShowDialog()
            End Using
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub ButtonGenerateTextList_Click(sender As Object, e As EventArgs) Handles ButtonGenerateTextList.Click
        Try
            GenerateTextLists()
        Catch ex As Exception
            ErrorHandler(ex)
        End Try

    End Sub

    Private Sub ButtonFileName_Click(sender As Object, e As EventArgs) Handles ButtonFileName.Click
        ' Opens the browser at the path already typed in, so the user starts from the current
        ' output folder.
        FolderBrowserDialog.SelectedPath = TextBoxFileName.Text
        If (FolderBrowserDialog.ShowDialog(Me) = DialogResult.OK) Then
            TextBoxFileName.Text = FolderBrowserDialog.SelectedPath
        End If
    End Sub

    Private Sub WinCCFlexible_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            TextBoxFileName.Text = WorkingDirectory
            PlcComboBox.SQL = Settings.BatchConfigConnection
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

    Private Sub TextBoxFileName_TextChanged(sender As Object, e As EventArgs) Handles TextBoxFileName.TextChanged
        ' Stays Nothing for empty or whitespace text, which leads to the salmon colour below.
        Dim path As System.IO.FileInfo = Nothing
        If Not String.IsNullOrWhiteSpace(TextBoxFileName.Text) Then
            path = New System.IO.FileInfo(TextBoxFileName.Text)
        End If
        ' The path is treated as a file, so Directory is its parent folder. For "C:\Out", the test
        ' checks "C:\", which turns the box green even if "C:\Out" does not exist yet.
        If path IsNot Nothing AndAlso path.Directory IsNot Nothing AndAlso path.Directory.Exists Then
            TextBoxFileName.BackColor = Drawing.Color.LightGreen

        Else
            TextBoxFileName.BackColor = Drawing.Color.Salmon

        End If

    End Sub


    ''' <summary>
    ''' Re-applies the connection string so the PLC list follows changes to the database settings.
    ''' </summary>
    Private Sub WinCCFlexible_SettingsChanged(sender As Object, e As EventArgs) Handles Me.SettingsChanged
        Try
            PlcComboBox.SQL = Settings.BatchConfigConnection
        Catch ex As Exception
            ErrorHandler(ex)
        End Try
    End Sub

End Class
End Namespace
