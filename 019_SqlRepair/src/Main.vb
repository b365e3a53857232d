' Console entry point that reads a connection string, an optional database name and a data-loss
' flag from the command line, then repairs either that one database or every database reported
' suspect. All database work is delegated to SqlRepair, and each outcome goes to both the logger
' and the console through the Write helpers. The exit code is 0 on success, -2 when any repair
' fails, and -1 when an exception escapes, including a missing connection string. The Finally
' block ends the process, waiting for a key first when a debugger is attached.
Imports SqlRepair.Settings
Module Main
    Private Log As New Logging.Logger("SqlRepair Tool")
    Sub Main()
        Dim errorcode As Integer = 0

        Try

            With Log
                .CallerMethodNameDepth += 1
                Console.WriteLine("SQL Database Repair tool")
                Console.WriteLine(My.Application.Info.Version.ToString())
                Console.WriteLine(My.Application.Info.Copyright.ToString())
                Console.WriteLine()
                Logging.LogManager.SetUpDefaultListeners()


                Dim Parser As New CommandLineParser(Environment.CommandLine)

                ' Absent parameters fall back to these defaults: empty strings and False, so the
                ' non-data-loss repair script is used unless the flag is given.
                Dim connString As String = Parser.TryGetParamValue("connectionString", "")
                Dim DatabaseName As String = Parser.TryGetParamValue("database", "")
                Dim AllowDataloss As Boolean = Parser.TryGetParamValue("allowDataloss", False)

                If String.IsNullOrWhiteSpace(connString) Then
                    ' Thrown inside the Try, so it lands in the Catch below and sets exit code -1
                    ' rather than -2.
                    Throw New ArgumentNullException("Missing 'connectionString' Argument. This argument must be set to the connection string of the server where the operations must be performed on")
                End If

                ' An empty or whitespace-only name selects the repair-everything path.
                If String.IsNullOrWhiteSpace(DatabaseName) Then

                    WriteInfo("Trying to Repair all Databases")
                    WriteDebug("Suspect Databases are:")

                    ' Each GetSuspectDatabases call opens and disposes its own connection,
                    ' separate from the repair calls.
                    For Each Db In SqlRepair.GetSuspectDatabases(connString)
                        WriteDebug(Db)
                    Next

                    If SqlRepair.TryRepairAllDatabases(connString, AllowDataloss) Then
                        WriteInfo("Successfully Repaired all Database")
                    Else
                        errorcode = -2
                        WriteError("at least one Database cannot be Repaired, and an Backup must be restored")

                        ' Listing again after the attempt shows which databases are still suspect.
                        WriteDebug("Suspect Databases are:")
                        For Each Db In SqlRepair.GetSuspectDatabases(connString)
                            WriteDebug(Db)
                        Next

                    End If
                Else

                    WriteInfo("Trying to Repair Database: " & DatabaseName)

                    If SqlRepair.TryRepairDatabase(connString, DatabaseName, AllowDataloss) Then
                        WriteInfo("Successfully Repaired Database")
                    Else
                        errorcode = -2
                        WriteError("Database cannot be Repaired, and an Backup must be restored")
                    End If

                End If

                Console.WriteLine("Done")
            End With

        Catch ex As Exception
            errorcode = -1
            WriteError(ex)
        Finally
            If Debugger.IsAttached Then
                Console.ReadKey()
            End If
            ' Runs on success and failure alike, so the Sub never returns normally; the exit code
            ' is whatever was last assigned.
            Environment.Exit(errorcode)
        End Try

    End Sub

    Private Sub WriteInfo(text As String)
        Log.Info(text)
        Console.WriteLine(text)
    End Sub

    Private Sub WriteDebug(text As String)
        Log.Debug(text)
        Console.WriteLine(text)
    End Sub

    ''' <summary>
    ''' The exception overload logs the whole exception but prints only its message in red.
    ''' </summary>
    Private Sub WriteError(ex As Exception)
        Log.Error(ex)
        Console.ForegroundColor = ConsoleColor.Red
        Console.WriteLine(ex.Message)
        Console.ResetColor()
    End Sub
    Private Sub WriteError(text As String)
        Log.Error(text)
        Console.ForegroundColor = ConsoleColor.Red
        Console.WriteLine(text)
        Console.ResetColor()
    End Sub
End Module
