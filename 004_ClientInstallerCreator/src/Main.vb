' Builds an installer executable from four selected input files. It fills placeholders in a script
' template and compiles the result with the NSIS compiler, which is unpacked from an embedded
' resource. The create button validates the selections, starts a background worker and shows a
' modal wait dialog, which the worker's completion handler closes. The worker runs the
' parameterless BuildInstaller, which unpacks the compiler and the template into fixed folders
' under the temp path, writes a filled copy of the script, runs makensis and deletes all three
' temporary items in its Finally block.
Imports System.IO
Imports Ionic.Zip

Public Class Main

    ''' <summary>
    ''' Assigned right after the worker starts, and read in RunWorkerCompleted to close the dialog.
    ''' </summary>
    Private PleaseWaitForm As PleaseWait

    Private Sub ButtonCreate_Click(sender As Object, e As EventArgs) Handles ButtonCreate.Click

        If ValidateSettings() Then
            ' The worker starts before ShowDialog because ShowDialog blocks this handler until the
            ' completion handler closes the dialog.
            BackgroundWorkerCreate.RunWorkerAsync()
            PleaseWaitForm = New PleaseWait
            PleaseWaitForm.ShowDialog(Me)
        End If

    End Sub

    Private Sub BackgroundWorkerCreate_DoWork(sender As Object, e As System.ComponentModel.DoWorkEventArgs) Handles BackgroundWorkerCreate.DoWork
        BuildInstaller()
    End Sub

    ''' <summary>
    ''' Stops at the first selection whose file does not exist, shows a message and returns False.
    ''' The output path and project name are not checked here.
    ''' </summary>
    Private Function ValidateSettings() As Boolean
        If Not File.Exists(FileNameSelectionTextBoxSql.FileNameString) Then
            MsgBox("please select an valid SQL Installer Name")
            Return False
        End If

        If Not File.Exists(FileNameSelectionTextBoxGP.FileNameString) Then
            MsgBox("please select an valid GraphPic Installer Name")
            Return False
        End If

        If Not File.Exists(FileNameSelectionTextBoxBx.FileNameString) Then
            MsgBox("please select an valid BatchXpert Installer Name")
            Return False
        End If

        If Not File.Exists(FileNameSelectionTextBoxPrj.FileNameString) Then
            MsgBox("please select an valid Project Backup Name")
            Return False
        End If

        Return True
    End Function

    Private Sub BuildInstaller()

        ' These stay Nothing until their step returns, so the Finally block deletes only items
        ' whose preparing step finished.
        Dim InstallerScriptFile As String = Nothing
        Dim NsisPath As String = Nothing
        Dim ScriptFilePath As String = Nothing

        Try

            NsisPath = PrepareNsis()
            ScriptFilePath = PrepareScriptTemplate()
            InstallerScriptFile = PrepareInstallerScript(ScriptFilePath)

            BuildInstaller(InstallerScriptFile, NsisPath)

            MsgBox("Installer Created successfully")
        Catch ex As Exception
            MsgBox(ex.Message, MsgBoxStyle.Critical)
        Finally

            If InstallerScriptFile IsNot Nothing Then
                Dim di As New FileInfo(InstallerScriptFile)
                If di.Exists Then
                    di.Delete()
                End If
            End If

            If NsisPath IsNot Nothing Then
                Dim di As New DirectoryInfo(NsisPath)
                If di.Exists Then
                    di.Delete(True)
                End If
            End If

            If ScriptFilePath IsNot Nothing Then
                Dim di As New DirectoryInfo(ScriptFilePath)
                If di.Exists Then
                    di.Delete(True)
                End If
            End If
        End Try

    End Sub

    ''' <summary>
    ''' Writes the embedded archive to a temp zip and extracts it into NsisBin, removing any earlier
    ''' copy first. It returns the folder path with its trailing backslash, which BuildInstaller
    ''' relies on when appending makensis.exe.
    ''' </summary>
    Private Function PrepareNsis() As String

        Dim di As New DirectoryInfo(Path.GetTempPath & "NsisBin\")
        Dim fi As New FileInfo(Path.GetTempPath & "Nsis.zip")

        Try
            If di.Exists Then
                di.Delete(True)
            End If

            If fi.Exists Then
                fi.Delete()
            End If

            Using fs As FileStream = fi.Create()
                fs.Write(My.Resources.Nsis, 0, My.Resources.Nsis.Length)
            End Using

            Using zip As New ZipFile(fi.FullName)

                zip.ExtractAll(di.FullName, ExtractExistingFileAction.OverwriteSilently)
            End Using

            Return di.FullName

        Finally
            ' The zip is removed whether or not extraction succeeded; only the extracted folder
            ' outlives this call.
            If fi.Exists Then
                fi.Delete()
            End If
        End Try

    End Function

    ''' <summary>
    ''' Same steps as PrepareNsis, but the folder name has no trailing backslash, so callers add "\"
    ''' themselves. The earlier delete leaves no existing files to conflict with ExtractAll.
    ''' </summary>
    Private Function PrepareScriptTemplate() As String

        Dim di As New DirectoryInfo(Path.GetTempPath & "InstallerScript")
        Dim fi As New FileInfo(Path.GetTempPath & "InstallerScript.zip")

        Try
            If di.Exists Then
                di.Delete(True)
            End If

            If fi.Exists Then
                fi.Delete()
            End If

            Using fs As FileStream = fi.Create()
                fs.Write(My.Resources.InstallerScript, 0, My.Resources.InstallerScript.Length)
            End Using

            Using zip As New ZipFile(fi.FullName)

                zip.ExtractAll(di.FullName)
            End Using

            Return di.FullName
        Finally
            If fi.Exists Then
                fi.Delete()
            End If
        End Try

    End Function

    Private Function PrepareInstallerScript(ScriptFilePath As String) As String
        ' The filled script is written next to the template, so relative references inside it
        ' resolve against the extracted folder.
        Dim InstallerScriptFileName As String = ScriptFilePath & "\tmp.nsi"
        Dim SourceScriptFileName As String = ScriptFilePath & "\BatchXpert Client Installer.nsi"
        Dim ReplaceScript = ScriptFilePath & "\"

        Dim Script As String = FileIO.FileSystem.ReadAllText(SourceScriptFileName)

        ' The replacements run on the UI thread through Invoke because they read control values
        ' while this method runs on the worker thread. Script is captured by the lambda, so the
        ' updated text is visible after Invoke returns.
        Me.Invoke(New Windows.Forms.MethodInvoker(
            Sub()
                Script = Script.Replace("<ResourcesDir>", ReplaceScript)
                Script = Script.Replace("<ProjectName>", TextBoxProj.Text)
                Script = Script.Replace("<SqlInstaller>", FileNameSelectionTextBoxSql.FileName.FullName)
                Script = Script.Replace("<GraphPicInstaller>", FileNameSelectionTextBoxGP.FileName.FullName)
                Script = Script.Replace("<BatchXpertInstaller>", FileNameSelectionTextBoxBx.FileName.FullName)
                Script = Script.Replace("<ProjectFile>", FileNameSelectionTextBoxPrj.FileName.FullName)
                ' Each token includes its closing bracket, so the earlier "<SqlInstaller>"
                ' replacement leaves "<SqlInstallerName>" intact. These tokens get only the file
                ' name, such as "setup.exe", instead of the full path.
                Script = Script.Replace("<SqlInstallerName>", FileNameSelectionTextBoxSql.FileName.Name)
                Script = Script.Replace("<GraphPicInstallerName>", FileNameSelectionTextBoxGP.FileName.Name)
                Script = Script.Replace("<BatchXpertInstallerName>", FileNameSelectionTextBoxBx.FileName.Name)
                Script = Script.Replace("<ProjectFileName>", FileNameSelectionTextBoxPrj.FileName.Name)
                Script = Script.Replace("<OutputFileName>", FileNameSelectionTextBoxOut.FileName.FullName)
            End Sub))

        ' The script is written in the system ANSI code page, so only characters outside that code
        ' page are written as "?".
        FileIO.FileSystem.WriteAllText(InstallerScriptFileName, Script, False, System.Text.Encoding.Default)
        Return InstallerScriptFileName
    End Function

    Private Sub BuildInstaller(ScriptFile As String, NsisPath As String)

        ' The script path is quoted so that a path with spaces stays one argument.
        Dim oInfo As New ProcessStartInfo(NsisPath & "makensis.exe", "/V1 """ & ScriptFile & """")
        oInfo.UseShellExecute = False
        oInfo.CreateNoWindow = True
        oInfo.RedirectStandardOutput = True

        Using oProcess As Process = Process.Start(oInfo)
            ' All output is read before WaitForExit, because waiting first could stall if the
            ' output pipe fills.
            Dim sOut As String = oProcess.StandardOutput.ReadToEnd()

            oProcess.WaitForExit()

            ' A non-zero exit code becomes an exception that carries the code and the captured
            ' output, which the caller shows before cleaning up.
            If oProcess.ExitCode <> 0 Then
                Throw New Exception("the creation of the Installer failed!" & vbCrLf & vbCrLf & "The error code was: " & oProcess.ExitCode & vbCrLf & vbCrLf & "The Error from Nsis was: " & sOut)
            End If
        End Using
    End Sub

    Private Sub BackgroundWorkerCreate_RunWorkerCompleted(sender As Object, e As System.ComponentModel.RunWorkerCompletedEventArgs) Handles BackgroundWorkerCreate.RunWorkerCompleted

        ' Runs after DoWork returns, including after a failure, because BuildInstaller catches its
        ' own exceptions.
        PleaseWaitForm.Close()
    End Sub

    Private Sub ButtonAutoDetect_Click(sender As Object, e As EventArgs) Handles ButtonAutoDetect.Click


        If FolderBrowserDialog.ShowDialog(Me) = Windows.Forms.DialogResult.OK Then


            Dim di As New DirectoryInfo(FolderBrowserDialog.SelectedPath)
            ' Files are checked in the order returned, and a later match for the same keyword
            ' overwrites an earlier one. A name containing "sql" goes to the first selection even
            ' if it also contains another keyword.
            For Each fi As FileInfo In di.GetFiles("*.exe", SearchOption.AllDirectories)

                If fi.Name.ToLower.Contains("sql") Then
                    FileNameSelectionTextBoxSql.FileName = fi
                ElseIf fi.Name.ToLower.Contains("batchxpert") Then
                    FileNameSelectionTextBoxBx.FileName = fi
                ElseIf fi.Name.ToLower.Contains("visxpert") Then
                    FileNameSelectionTextBoxGP.FileName = fi
                End If

            Next

            ' Only the last .bxbak file found is kept.
            For Each fi As FileInfo In di.GetFiles("*.bxbak", SearchOption.AllDirectories)
                FileNameSelectionTextBoxPrj.FileName = fi
            Next
        End If
    End Sub

    Private Sub TextBoxProj_TextChanged(sender As Object, e As EventArgs) Handles TextBoxProj.TextChanged
        Try
            ' Keeps the current output folder and renames the file. For example, text "Plant" with
            ' folder C:\Out gives C:\Out\Plant Client Installer.exe. Any exception is swallowed,
            ' leaving the previous output path.
            Dim fi As New FileInfo(FileNameSelectionTextBoxOut.FileName.Directory.FullName & "\" & TextBoxProj.Text & " Client Installer.exe")
            FileNameSelectionTextBoxOut.FileName = fi
        Catch ex As Exception

        End Try

    End Sub
End Class
