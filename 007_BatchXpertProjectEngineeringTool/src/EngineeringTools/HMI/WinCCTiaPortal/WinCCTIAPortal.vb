' Collects an output folder, a PLC and the checked modules on this form, validates them, and hands
' a configured alarm-message or text-list generator to BeginWork. Each generate method signals a
' failed check or a user abort by throwing, and its button handler passes the exception to
' ErrorHandler, so no generator is started. The PLC combo box reads its data through the
' BatchConfigConnection setting, which is applied on load and again whenever the settings change.
Imports System.IO
Imports SeldaRio.BatchXpert
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.Utils.Collections.Sorted
Imports SeldaRio.eXbus.BatchXpert.WinCCTiaPortal
Imports SeldaRio.Forms

Namespace EngineeringTools.HMI.WinCCTiaPortal
Public Class WinCCTIAPortal

   ''' <summary>
   ''' Captured once when the form is built; the three text-language cultures and the connection
   ''' string are read through this object.
   ''' </summary>
   Private ReadOnly Property Settings As BasicSettings = ApplicationSettings.Instance.BasicSettings

   ''' <summary>
   ''' The checks run in order: PLC, then languages, then module selection. Any exception thrown
   ''' here stops generation before a generator exists.
   ''' </summary>
   Private Sub GenerateAlarmLists()


      If PlcComboBox.SelectedPLC Is Nothing Then Throw New ArgumentNullException("no PLC selected")

      ' Or evaluates all three cultures; any one neutral culture (such as en rather than en-US)
      ' triggers the prompt. Answering No throws, which the click handler reports.
      If Settings.BX_Text_0.IsNeutralCulture Or Settings.BX_Text_1.IsNeutralCulture Or Settings.BX_Text_2.IsNeutralCulture Then
         If MsgBox("at least one of the selected Languages is an Neutral Language!" & vbNewLine &
         "WinCC does not support neutral Languages. Please select an Region specific Language/Culture" &
         "An Neutral Language/Culture are ones that do not include an geographic region.English(en) is an neutral Language, but US-English (en-US) is not, because it includes an region" &
         "Generally speaking the adjusted language MUST match the selected languages in the WinCC Project!" & vbNewLine &
         "Continue anyway?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Throw New Exception("Generation aborted by the user")
      End If

      If ControlModuleList.isModuleSelected = True AndAlso PlcComboBox.SelectedPLC Is Nothing Then Throw New ArgumentException("no PLC selected")

      ' Alarm lists consider only control modules; a process-module selection alone does not
      ' satisfy this check.
      If ControlModuleList.isModuleSelected = False Then Throw New InvalidOperationException("You must select at least one Module to generate the text lists")

      Dim Generator As New WinCCTIAPortalAlarmMessageGenerator

      Generator.OutputPath = TextBoxFileName.Text
      Generator.PlcNo = PlcComboBox.SelectedPLC.No
      ' The list is cleared before filling, so it holds exactly the modules checked at click time.
      Generator.ModulesToExport.Clear()
      Generator.ModulesToExport.AddRange(ControlModuleList.CheckedModules)

      BeginWork(Generator)

   End Sub

   ''' <summary>
   ''' Same language prompt as for alarm lists. Here either control or process modules are enough to
   ''' continue.
   ''' </summary>
   Private Sub GenerateTextLists()

      If Settings.BX_Text_0.IsNeutralCulture Or Settings.BX_Text_1.IsNeutralCulture Or Settings.BX_Text_2.IsNeutralCulture Then
         If MsgBox("at least one of the selected Languages is an Neutral Language!" & vbNewLine &
         "WinCC does not support neutral Languages. Please select an Region specific Language/Culture" &
         "An Neutral Language/Culture are ones that do not include an geographic region.English(en) is an neutral Language, but US-English (en-US) is not, because it includes an region" &
         "Generally speaking the adjusted language MUST match the selected languages in the WinCC Project!" & vbNewLine &
         "Continue anyway?", MsgBoxStyle.YesNo) <> MsgBoxResult.Yes Then Throw New Exception("Generation aborted by the user")
      End If

      If PlcComboBox.SelectedPLC Is Nothing Then
         MsgBox("no PLC Selected", MsgBoxStyle.Critical)
         Throw New ArgumentException("no PLC selected")
      End If

      ' Throws only when both lists have nothing selected. With only process modules checked,
      ' ModulesToExport ends up empty and ExportProcessModules is True.
      If ControlModuleList.isModuleSelected = False And ProcessModuleList.IsModuleSelected = False Then Throw New InvalidOperationException("You must select at least one Module to generate the text lists")

      Dim Generator As New WinCCTIAPortalTextListGenerator

      Generator.OutputPath = TextBoxFileName.Text
      Generator.PlcNo = PlcComboBox.SelectedPLC.No
      Generator.ModulesToExport.Clear()
      Generator.ModulesToExport.AddRange(ControlModuleList.CheckedModules)
      Generator.ExportProcessModules = ProcessModuleList.IsModuleSelected

      BeginWork(Generator)

   End Sub

   ''' <summary>
   ''' Despite its name, this handler serves the alarm-list button.
   ''' </summary>
   Private Sub ButtonGenerate_Click(sender As Object, e As EventArgs) Handles ButtonGenerateAlarmLists.Click

      Try
         GenerateAlarmLists()
      Catch ex As Exception
         ErrorHandler(ex)
      End Try

   End Sub


   Private Sub ButtonFileName_Click(sender As Object, e As EventArgs) Handles ButtonFileName.Click

      ' Opens the browser at the current path so the user starts from the existing choice.
      FolderBrowserDialog.SelectedPath = TextBoxFileName.Text
      If FolderBrowserDialog.ShowDialog(Me) = DialogResult.OK Then
         TextBoxFileName.Text = FolderBrowserDialog.SelectedPath
      End If

   End Sub

   ''' <summary>
   ''' Defaults the output folder to the working directory and connects the PLC list to the batch
   ''' configuration database.
   ''' </summary>
   Private Sub WinCCFlexible_Load(sender As Object, e As EventArgs) Handles MyBase.Load
      Try

         TextBoxFileName.Text = WorkingDirectory
         PlcComboBox.SQL = Settings.BatchConfigConnection

      Catch ex As Exception
         ErrorHandler(ex)
      End Try
   End Sub

   ''' <summary>
   ''' Colours the box as a quick validity hint. Empty or whitespace-only text is always salmon.
   ''' </summary>
   Private Sub TextBoxFileName_TextChanged(sender As Object, e As EventArgs) Handles TextBoxFileName.TextChanged
      If TextBoxFileName.Text.Trim().Length = 0 Then
         TextBoxFileName.BackColor = Color.Salmon
         Return
      End If
      ' FileInfo treats the text as a file, so Directory is its parent. For C:\Out\Lists, the box
      ' turns green when C:\Out exists, even if Lists itself does not.
      Dim fi As New FileInfo(TextBoxFileName.Text)
      If fi.Directory IsNot Nothing AndAlso fi.Directory.Exists Then
         TextBoxFileName.BackColor = Color.LightGreen
      Else
         TextBoxFileName.BackColor = Color.Salmon
      End If
   End Sub

   Private Sub ButtonGenerateTextList_Click(sender As Object, e As EventArgs) Handles ButtonGenerateTextList.Click
      Try
         GenerateTextLists()
      Catch ex As Exception
         ErrorHandler(ex)
      End Try
   End Sub

   Private Sub AlarmMessageSettingsButton_Click(sender As Object, e As EventArgs) Handles AlarmMessageSettingsButton.Click

      Try

         ' The grid edits the AlarmMessageSettings object in place, and Using disposes the dialog
         ' afterwards.
         Using f As New SeldaRio.Forms.PropertyGridDialog(ApplicationSettings.Instance.AlarmMessageSettings)

            f.ShowDialog()
         End Using

      Catch ex As Exception
         ErrorHandler(ex)
      End Try

   End Sub

   Private Sub WinCCTIAPortal_SettingsChanged(ByVal sender As Object, ByVal e As EventArgs) Handles Me.SettingsChanged
      Try
         ' Re-points the PLC list so it follows a changed connection setting.
         PlcComboBox.SQL = Settings.BatchConfigConnection
      Catch ex As Exception
         ErrorHandler(ex)
      End Try
   End Sub
End Class
End Namespace
