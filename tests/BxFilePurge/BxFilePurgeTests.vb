Namespace BxFilePurge
    Public Class BxFilePurgeTests

        Private ReadOnly Exe As String = Path.Combine(Programs.OutputFolder("002_BxFilePurge/src"), "BxFilePurge.exe")
        Private ReadOnly Folder As String = Programs.NewTempFolder()

        ''' <summary>
        ''' Makes a file whose times lie the given number of days back.
        ''' </summary>
        Private Sub MakeFile(ByVal name As String, ByVal daysOld As Integer, Optional ByVal size As Integer = 10)
            Dim file As String = Path.Combine(Folder, name)
            IO.File.WriteAllBytes(file, New Byte(size - 1) {})
            IO.File.SetCreationTime(file, Now.AddDays(-daysOld))
            IO.File.SetLastWriteTime(file, Now.AddDays(-daysOld))
        End Sub

        Private Function Remaining() As String()
            Return Directory.GetFiles(Folder).Select(Function(f) Path.GetFileName(f)).OrderBy(Function(f) f).ToArray()
        End Function

        <Fact>
        Public Sub FileDateDeletesOldFilesButKeepsMinFileCount()
            For i = 1 To 5
                MakeFile("b" & i & ".bak", i * 100)
            Next
            Dim result = Programs.Run(Exe, "-filedate", "-Directory=" & Folder, "-MaxAge=150", "-MinFileCount=2")
            Assert.Equal(0, result.ExitCode)
            Assert.Contains("Deleted Files: 3", result.Output)
            ' The oldest go first: b2 is old enough too, but stays as one of the two kept.
            Assert.Equal({"b1.bak", "b2.bak"}, Remaining())
        End Sub

        <Fact>
        Public Sub FileCountKeepsTheNewestAndSparesYoungFiles()
            MakeFile("a.log", 1)
            MakeFile("b.log", 20)
            MakeFile("c.log", 30)
            MakeFile("d.log", 40)
            MakeFile("keep.txt", 50)
            Dim result = Programs.Run(Exe, "-filecount", "-Directory=" & Folder, "-FilePattern=*.log", "-MaxFileCountToKepp=1", "-MinAge=25", "-MinFilecountToKepp=1")
            Assert.Equal(0, result.ExitCode)
            ' b.log is one of the files over the count, but younger than MinAge.
            Assert.Equal({"a.log", "b.log", "keep.txt"}, Remaining())
        End Sub

        <Fact>
        Public Sub FreeSpaceDeletesOldestFirstWhileTheDriveLacksSpace()
            For i = 1 To 4
                MakeFile("f" & i & ".bak", i * 10)
            Next
            ' No drive has this much free, so it deletes down to MinFileCount, oldest first.
            Dim result = Programs.Run(Exe, "-freespace", "-Directory=" & Folder, "-FilePattern=*.bak", "-MinFreeDiskspace=900000000000000000", "-MinFileCount=1")
            Assert.Equal(0, result.ExitCode)
            Assert.Contains("Directory  : " & Folder, result.Output)
            Assert.Equal({"f1.bak"}, Remaining())

            Programs.Run(Exe, "-freespace", "-Directory=" & Folder, "-MinFreeDiskspace=0", "-MinFreeDiskspacePercentage=0", "-MinFileCount=0")
            Assert.Equal({"f1.bak"}, Remaining())
        End Sub

        <Fact>
        Public Sub BxDefKeepsRecentBatchXpertBackups()
            For i = 1 To 12
                MakeFile("p" & i.ToString("00") & ".bxbak", i * 10)
            Next
            MakeFile("other.txt", 900)
            Dim result = Programs.Run(Exe, "-bxdef", "-Directory=" & Folder)
            Assert.Equal(0, result.ExitCode)
            ' Ten backups are kept; other files are not BatchXpert backups.
            Assert.Equal(11, Remaining().Length)
            Assert.Contains("other.txt", Remaining())
            Assert.DoesNotContain("p12.bxbak", Remaining())
        End Sub

        <Fact>
        Public Sub NoCommandOrMissingDirectoryDeletesNothing()
            MakeFile("x.bak", 900)
            Assert.Contains("Command line parameters invalid", Programs.Run(Exe, "-Directory=" & Folder).Output)
            Dim result = Programs.Run(Exe, "-filedate", "-Directory=" & Path.Combine(Folder, "missing"))
            Assert.Contains("Could not find a part of the path", result.Output)
            Assert.Equal({"x.bak"}, Remaining())
        End Sub

        <Fact>
        Public Sub LogFileGoesToTheConfiguredFolder()
            Dim program As String = Programs.CopyProgram("002_BxFilePurge/src")
            Dim logs As String = Path.Combine(Folder, "logs")
            IO.File.WriteAllText(Path.Combine(program, "BxFilePurge.exe.config"),
                "<configuration><appSettings><add key=""LogDirectory"" value=""" & logs & """/></appSettings></configuration>")
            Programs.Run(Path.Combine(program, "BxFilePurge.exe"), "-filedate", "-Directory=" & Folder)
            Dim log As String = Directory.GetFiles(logs, "BxFilePurge;*.log").Single()
            Assert.Contains(vbTab & "Info" & vbTab, IO.File.ReadAllText(log))
        End Sub

    End Class
End Namespace
