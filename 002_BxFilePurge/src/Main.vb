' Runs as a console command that reads switches from the raw command line and performs each
' requested purge action in a fixed order: bxdef, filecount, filedate, then freespace. Each action
' object starts with its own defaults, which are overridden by any named parameter found; it is
' then executed once, and its PurgeResult is reported and added to a running total. Every action
' reads the same parameter names, so one Directory or FilePattern value applies to all actions
' given in the same call. A single Try wraps all actions, so an exception in one stops every later
' action and only its message is shown.
Imports BxFilePurge.Settings
Imports SeldaRio.Logging

Module Main
    ''' <summary>
    ''' The Write helpers below share this logger, so each message of this module reaches both the
    ''' console and the log under the BxFilePurge name.
    ''' </summary>
    Private ReadOnly Log As New Logger("BxFilePurge")

    Sub Main()
        Try
            Console.WriteLine("BatchXpert Obsolete Backup File Purger")
            Console.WriteLine(My.Application.Info.Version.ToString())
            Console.WriteLine(My.Application.Info.Copyright.ToString())
            Console.WriteLine()

            'Setup Logger
            SeldaRio.Logging.LogManager.SetUpDefaultListeners()

            ' Environment.CommandLine is the whole raw line including the program path, not only
            ' the arguments, and the parser below receives the same string.
            WriteDebug("Command line Parameters where: " & Environment.CommandLine)

            Dim argsParser As New CommandLineParser(Environment.CommandLine)

            ' Accumulates the counts of every action that runs; it stays at zero when no switch
            ' matches.
            Dim totalResult As New PurgeResult()

            ' Set by any matching switch; if it stays False, no action ran and the usage error
            ' below replaces the totals.
            Dim actionFound As Boolean = False

            'Enumerate over all Supported Commands
            If argsParser.Items.ContainsKey("bxdef") Then
                actionFound = True
                Dim purger As New DefaultBatchXpertPurger
                ' Each setting passes the property's current value as the second argument, so a
                ' parameter left off the command line keeps the class default.
                purger.IncludeSubdirectories = argsParser.TryGetParamValue("IncludeSubdirectories", purger.IncludeSubdirectories.ToString)
                purger.Directory = argsParser.TryGetParamValue("Directory", purger.Directory.ToString)

                WriteInfo("Deleting Files with Default BatchXpert backup rules...")
                WriteInfo(String.Format("Directory  : {0}", purger.Directory))
                Dim result As PurgeResult = purger.Execute()
                WriteInfo("Deleted Files: " & result.DeletedFiles)
                WriteInfo("Deleted Bytes: " & result.DeletedBytes)

                totalResult.DeletedBytes += result.DeletedBytes
                totalResult.DeletedFiles += result.DeletedFiles
            End If

            If argsParser.Items.ContainsKey("filecount") Then
                actionFound = True

                Dim purger As New FileCountPurgeAction

                purger.IncludeSubdirectories = argsParser.TryGetParamValue("IncludeSubdirectories", purger.IncludeSubdirectories.ToString)
                purger.FilePattern = argsParser.TryGetParamValue("FilePattern", purger.FilePattern.ToString)
                purger.Directory = argsParser.TryGetParamValue("Directory", purger.Directory.ToString)
                purger.MaxFileCountToKepp = argsParser.TryGetParamValue("MaxFileCountToKepp", purger.MaxFileCountToKepp.ToString)
                ' MinAge is given in whole days: MinAge=7 builds a TimeSpan of 7 days and 0 hours,
                ' and reading the default back through Days drops any hours it had.
                purger.MinAge = New TimeSpan(
                    argsParser.TryGetParamValue("MinAge", purger.MinAge.Days),
                    0, 0, 0)
                


                purger.MinFilecountToKepp = argsParser.TryGetParamValue("MinFilecountToKepp", purger.MinFilecountToKepp.ToString)

                WriteInfo(String.Format("Deleting Files with more than {0} matches ...", purger.MaxFileCountToKepp))
                WriteInfo(String.Format("File-pattern  : {0}", purger.FilePattern))
                Dim result As PurgeResult = purger.Execute()
                WriteInfo("Deleted Files: " & result.DeletedFiles)
                WriteInfo("Deleted Bytes: " & result.DeletedBytes)

                totalResult.DeletedBytes += result.DeletedBytes
                totalResult.DeletedFiles += result.DeletedFiles
            End If

            If argsParser.Items.ContainsKey("filedate") Then
                actionFound = True

                Dim purger As New OldFilePurgeAction

                purger.IncludeSubdirectories = argsParser.TryGetParamValue("IncludeSubdirectories", purger.IncludeSubdirectories.ToString)
                purger.FilePattern = argsParser.TryGetParamValue("FilePattern", purger.FilePattern.ToString)
                purger.Directory = argsParser.TryGetParamValue("Directory", purger.Directory.ToString)
                purger.MinFileCount = argsParser.TryGetParamValue("MinFileCount", purger.MinFileCount.ToString)

                ' Same whole-day rule as MinAge: MaxAge=30 yields 30 days, and with no parameter
                ' the class default of 365 days is kept.
                purger.MaxAge = New TimeSpan(
                    argsParser.TryGetParamValue("MaxAge", purger.MaxAge.Days),
                    0, 0, 0)

                WriteInfo(String.Format("Deleting Files older than {0} days...", purger.MaxAge.Days))
                WriteInfo(String.Format("File-pattern  : {0}", purger.FilePattern))
                Dim result As PurgeResult = purger.Execute()
                WriteInfo("Deleted Files: " & result.DeletedFiles)
                WriteInfo("Deleted Bytes: " & result.DeletedBytes)

                totalResult.DeletedBytes += result.DeletedBytes
                totalResult.DeletedFiles += result.DeletedFiles
            End If


            If argsParser.Items.ContainsKey("freespace") Then
                actionFound = True

                Dim purger As New FreeDiskPurgeAction

                purger.IncludeSubdirectories = argsParser.TryGetParamValue("IncludeSubdirectories", purger.IncludeSubdirectories.ToString)
                purger.FilePattern = argsParser.TryGetParamValue("FilePattern", purger.FilePattern.ToString)
                purger.Directory = argsParser.TryGetParamValue("Directory", purger.Directory.ToString)
                purger.MinFreeDiskspace = argsParser.TryGetParamValue("MinFreeDiskspace", purger.MinFreeDiskspace.ToString)
                purger.MinFileCount = argsParser.TryGetParamValue("MinFileCount", purger.MinFileCount.ToString)
                purger.MinFreeDiskspacePercentage = argsParser.TryGetParamValue("MinFreeDiskspacePercentage", purger.MinFreeDiskspacePercentage.ToString)

                purger.DeleteDeltaPercentage = argsParser.TryGetParamValue("DeleteDeltaPercentage", purger.DeleteDeltaPercentage.ToString)

                ' The / operator yields a Double in decimal megabytes, so a MinFreeDiskspace of
                ' 2500000000 prints as 2500.
                WriteInfo(String.Format("Deleting Files to maintain {0} MBytes of free Space..", purger.MinFreeDiskspace / 1000000))
                WriteInfo(String.Format("And maintains at least {0} % of free Space..", purger.MinFreeDiskspacePercentage))
                WriteInfo(String.Format("Directory  : {0}", purger.Directory))
                Dim result As PurgeResult = purger.Execute()
                WriteInfo("Deleted Files: " & result.DeletedFiles)
                WriteInfo("Deleted Bytes: " & result.DeletedBytes)

                totalResult.DeletedBytes += result.DeletedBytes
                totalResult.DeletedFiles += result.DeletedFiles
            End If


            Console.WriteLine()

            ' Totals are printed only when at least one switch was recognised, even if every
            ' action deleted nothing.
            If actionFound Then
                WriteInfo("Total Files deleted after all actions have run:")
                WriteInfo("Deleted Files: " & totalResult.DeletedFiles)
                WriteInfo("Deleted Bytes: " & totalResult.DeletedBytes)
            Else
                WriteError("Command line parameters invalid")
                WriteError("Please Refer to the BatchXpert documentation for more Information")
            End If

        Catch ex As Exception
            ' Catches anything thrown while parsing or purging; Main then returns normally once
            ' the message is shown.
            WriteError(ex)
        End Try
    End Sub

    Private Sub WriteInfo(text As String)
        Log.Info(text)
        Console.WriteLine(text)
    End Sub

    ''' <summary>
    ''' Debug text is echoed to the console as well, so the raw command line is printed on every
    ''' run.
    ''' </summary>
    Private Sub WriteDebug(text As String)
        Log.Debug(text)
        Console.WriteLine(text)
    End Sub

    ''' <summary>
    ''' Passes the whole exception to the logger but shows only its Message on the console in red,
    ''' resetting the colour so later output is unaffected.
    ''' </summary>
    Private Sub WriteError(ex As Exception)
        Log.[Error](ex)
        Console.ForegroundColor = ConsoleColor.Red
        Console.WriteLine(ex.Message)
        Console.ResetColor()
    End Sub

    Private Sub WriteError(text As String)
        Log.[Error](text)
        Console.ForegroundColor = ConsoleColor.Red
        Console.WriteLine(text)
        Console.ResetColor()
    End Sub
End Module
