' Runs the tool's command-line mode: it registers the switches below with a parser, picks at most
' one database action from them, resolves a SqlClient connection string, and dispatches to a
' private worker for backup, restore or update. The switches are shared properties, so their
' wasPresent and Value states are only read after Parse in ExcecuteCommandline. Single-database
' backup and restore call SQLTools directly. The all-database variants start the administration
' tool executable as a child process and judge success by its exit code. Each worker logs and
' writes to the console, and on any exception ends the process with exit code -1; after a worker
' returns normally, ExcecuteCommandline ends the process with 0.
Imports SeldaRio.CommandLine
Imports SeldaRio.Logging
Imports SeldaRio.SQL
Imports SeldaRio.BatchXpert.Filesystem
Imports SeldaRio.BatchXpert.Filesystem.BxSQLUpdate
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.Filesystem.Versioninfo
Imports SeldaRio.BatchXpert.Environment
Imports SeldaRio.FileSystem
Imports SeldaRio.BatchXpert.Configuration
Imports System.Data.SqlClient
Public Class CommandLineHandler
  ''' <summary>
  ''' Shared by all workers; messages go to the logger named CommandLine, separately from the
  ''' console text.
  ''' </summary>
  Private Shared Log As New Logger("CommandLine")
  ''' <summary>
  ''' Holds the single action chosen in ExcecuteCommandline; None means no action switch was given.
  ''' </summary>
  Private Enum EnumAction
    None
    Backup
    BackupAll
    Restore
    RestoreAll
    Update
  End Enum

  ''' <summary>
  ''' Each switch is a shared instance registered with the parser in ExcecuteCommandline, and its
  ''' wasPresent and Value only mean something after Parse has run. Aliases are the short forms
  ''' accepted on the command line, and Description feeds the printed help.
  ''' </summary>
  Public Shared Property BackupCmdArg As BooleanCmdArguement = New BooleanCmdArguement("backup", False) With {.Aliases = {"b"}, .Description = "Perform an Backup Operation on the selected database and save it to an file sppecified"}
  Public Shared Property BackupAllCmdArg As BooleanCmdArguement = New BooleanCmdArguement("backupall", False) With {.Aliases = {"ball"}, .Description = "Perform an Backup Operation on all BatchXpert databases"}
  Public Shared Property RestoreCmdArg As BooleanCmdArguement = New BooleanCmdArguement("restore", False) With {.Aliases = {"r"}, .Description = "Perform an Restore Operation on the selected database and load the data from the file sppecified"}
  Public Shared Property RestoreAllCmdArg As BooleanCmdArguement = New BooleanCmdArguement("restoreall", False) With {.Aliases = {"rall"}, .Description = "Perform an Restore Operation on all BatchXpert databases"}
  Public Shared Property UpdateCmdArg As BooleanCmdArguement = New BooleanCmdArguement("update", False) With {.Aliases = {"u"}, .Description = "Perform an Restore Operation on all BatchXpert databases"}
  ''' <summary>
  ''' Its Value.FullName is the path handed to backup, restore, restore-all and update-from-file;
  ''' for update, whether it is present chooses between the latest-version update and a single
  ''' update file.
  ''' </summary>
  Public Shared Property FilenameCmdArg As FileNameCmdArgument = New FileNameCmdArgument("filename") With {.Aliases = {"f", "file"}, .Description = "Save the backup to the specified file or read the restore backup from this file." + _
                                                                                                                                                               "This argument must point to an '.bak' file if an 'backup' or 'restore' is selected, and to an '.bxbak' file if 'backupall' or 'restoreall' is selected"}
  ''' <summary>
  ''' The default value is the BDE default connection string with the OLE DB provider keyword
  ''' removed so SqlClient can parse it; the bde and batchconfig switches can replace it in
  ''' ExcecuteCommandline.
  ''' </summary>
  Public Shared Property SQLCmdArg As SqlConnectionStringCmdArgument = New SqlConnectionStringCmdArgument("sql", BDE.DefaultSQLConnectionString.Replace("Provider=SQLOLEDB.1;", "")) With {.Aliases = {"s"}, .Description = "Specifies the connection string to be used for 'backup', 'restore' or 'update' operations"}
  Public Shared Property BDECmdArg As BooleanCmdArguement = New BooleanCmdArguement("bde")
  Public Shared Property BCCmdArg As BooleanCmdArguement = New BooleanCmdArguement("batchconfig") With {.Aliases = {"bc"}}
  Public Shared Property DateCmdArg As BooleanCmdArguement = New BooleanCmdArguement("date") With {.Aliases = {"d"}, .Description = "automatically appends the current date and time to the backup filename"}
  Public Shared Property SilentCmdArg As BooleanCmdArguement = New BooleanCmdArguement("silent") With {.Aliases = {"d"}, .Description = "if set, does not open an console window"}

  ''' <summary>
  ''' Parses the process arguments, resolves one action and a connection string, then runs the
  ''' matching worker. Argument errors are shown together with the help text instead of being
  ''' rethrown.
  ''' </summary>
  Public Shared Sub ExcecuteCommandline()
    Dim parser As New CommandLineParser
    parser.Arguments.Add(BackupCmdArg)
    parser.Arguments.Add(BackupAllCmdArg)
    parser.Arguments.Add(RestoreCmdArg)
    parser.Arguments.Add(RestoreAllCmdArg)
    parser.Arguments.Add(UpdateCmdArg)
    parser.Arguments.Add(FilenameCmdArg)
    parser.Arguments.Add(SQLCmdArg)
    parser.Arguments.Add(BDECmdArg)
    parser.Arguments.Add(BCCmdArg)
    parser.Arguments.Add(DateCmdArg)
    parser.Arguments.Add(SilentCmdArg)

    Try
      ' Element 0 of GetCommandLineArgs is the executable path, so it is skipped before parsing.
      parser.Parse(Environment.GetCommandLineArgs().Skip(1))
      Dim Action As EnumAction = EnumAction.None
      Dim sqlstring As String = ""
      ' Each action switch checks whether an earlier one already set Action, so any two of them
      ' fail. For example '-b -r' first sets Backup, then the restore check throws an
      ' ArgumentException, which prints the message and the help.
      If BackupCmdArg.wasPresent Then
        If Action <> EnumAction.None Then Throw New ArgumentException("Backup, Restore And Update actions are mutual exclusive! Only one action at a time permitted")
        Action = EnumAction.Backup
      End If
      If BackupAllCmdArg.wasPresent Then
        If Action <> EnumAction.None Then Throw New ArgumentException("Backup, Restore And Update actions are mutual exclusive! Only one action at a time permitted")
        Action = EnumAction.BackupAll
      End If
      If RestoreCmdArg.wasPresent Then
        If Action <> EnumAction.None Then Throw New ArgumentException("Backup, Restore And Update actions are mutual exclusive! Only one action at a time permitted")
        Action = EnumAction.Restore
      End If
      If RestoreAllCmdArg.wasPresent Then
        If Action <> EnumAction.None Then Throw New ArgumentException("Backup, Restore And Update actions are mutual exclusive! Only one action at a time permitted")
        Action = EnumAction.RestoreAll
      End If
      If UpdateCmdArg.wasPresent Then
        If Action <> EnumAction.None Then Throw New ArgumentException("Backup, Restore And Update actions are mutual exclusive! Only one action at a time permitted")
        Action = EnumAction.Update
      End If
      ' With no action switch the method returns before any console is shown and before
      ' Environment.Exit, leaving control to the caller.
      If Action = EnumAction.None Then Exit Sub

      ' Later assignments win. The sql value is the base, bde replaces it, and batchconfig
      ' replaces that, so with both bde and bc the batch-config connection is used. A blank result
      ' falls back to the BDE connection from the settings.
      sqlstring = SQLCmdArg.Value.ToString
      If BDECmdArg.wasPresent Then sqlstring = GeneralBatchXpertSettings.Instance.BdeConnection
      If BCCmdArg.wasPresent Then sqlstring = GeneralBatchXpertSettings.Instance.BatchConfigConnection
      If String.IsNullOrWhiteSpace(sqlstring) Then sqlstring = GeneralBatchXpertSettings.Instance.BdeConnection
      ' From here on sqlstring is a SqlClient string that carries an application name, and it is
      ' the string every worker receives.
      sqlstring = CheckAndAddApplicationName(sqlstring)

      If Action = EnumAction.None Then Throw New ArgumentNullException("At least one operation must be specified")
      ' The header is written even in silent mode; only the new console window is skipped.
      If Not SilentCmdArg.wasPresent Then CommandLineTools.ShowNewConsole()
      CommandLineTools.WriteApplicationHeaderToConsole()
      Select Case Action
        Case EnumAction.Backup
          If Not FilenameCmdArg.wasPresent Then Throw New ArgumentException("You must specify an .bak for where the backup will be stored")
          Dim FileName As String = FilenameCmdArg.Value.FullName
          ' Inserts " yyyy.MM.dd HH_mm" before the extension.
          If DateCmdArg.wasPresent Then FileName = FileTools.ApendFileNameWithoutExtension(FileName, " " + DateTime.Now.ToString("yyyy.MM.dd HH_mm"))
          DoBackup(FileName, sqlstring)
        Case EnumAction.BackupAll
          ' BackupAll takes no file name from the command line; DoBackupAllDatabases always builds
          ' its own target file.
          DoBackupAllDatabases(sqlstring)
        Case EnumAction.Restore
          If Not FilenameCmdArg.wasPresent Then Throw New ArgumentException("You must specify an .bak for where the backup is be stored")
          DoRestore(FilenameCmdArg.Value.FullName, sqlstring)
        Case EnumAction.RestoreAll
          If Not FilenameCmdArg.wasPresent Then Throw New ArgumentException("You must specify an .bxbak for where the backup will be stored")
          DoRestoreAllDatabases(FilenameCmdArg.Value.FullName, sqlstring)
        Case EnumAction.Update
          ' Without a filename the database is brought up to the latest available version; with
          ' one, just that update file is applied.
          If Not FilenameCmdArg.wasPresent Then
            DoUpdateToLatest(sqlstring)
          Else
            DoUpdateFromFile(FilenameCmdArg.Value.FullName, sqlstring)
          End If

      End Select

    Catch ex As ArgumentNullException
      ' ArgumentNullException derives from ArgumentException, so this catch must come first; it
      ' prints only the help, without an error message.
      parser.PrintHelp()
    Catch ex As ArgumentException
      ' Other exception types are not caught here and leave the method without reaching
      ' Environment.Exit.
      CommandLineTools.WriteExceptionToConsole(ex)
      parser.PrintHelp()
    End Try
    ' Reached after a dispatched action or a handled argument error, and it returns exit code 0 in
    ' both cases; failing workers have already ended the process with -1.
    Environment.Exit(0)
  End Sub

  ''' <summary>
  ''' Strips the OLE DB provider keyword and sets the application name to the assembly name when it
  ''' is empty or still the SqlClient default '.Net SqlClient Data Provider'. For example, 'Data
  ''' Source=srv;Initial Catalog=db1' comes back with an added Application Name entry, while an
  ''' explicit name in the input is kept.
  ''' </summary>
  Private Shared Function CheckAndAddApplicationName(ConnectionString As String) As String
    ' SqlClient does not accept the OLE DB Provider keyword, so it goes first, as in Main.
    Dim connectionstringBuilder As New SqlConnectionStringBuilder(ConnectionString.Replace("Provider=SQLOLEDB.1;", ""))
    If String.IsNullOrEmpty(connectionstringBuilder.ApplicationName) Or connectionstringBuilder.ApplicationName = ".Net SqlClient Data Provider" Then
      connectionstringBuilder.ApplicationName = System.IO.Path.GetFileNameWithoutExtension(My.Application.Info.AssemblyName)
    End If
    Return connectionstringBuilder.ToString
  End Function
  ''' <summary>
  ''' Backs up the single database named by Initial Catalog in Sql to FileName through SQLTools. Any
  ''' failure is logged, shown, and ends the process with -1.
  ''' </summary>
  Private Shared Sub DoBackup(FileName As String, Sql As String)
    Try
      Log.Info("Backing up database: " + FormatServerAndDatabaseToConsole(Sql))
      Console.WriteLine("Backing up Database:")
      Console.WriteLine(FormatServerAndDatabaseToConsole(Sql))
      Console.WriteLine()
      Console.WriteLine("to file:")
      Console.WriteLine(FileName)
      Console.WriteLine()
      Console.WriteLine("Backing up....")
      SQLTools.BackupDatabaseToFile(Sql.Replace("Provider=SQLOLEDB.1;", ""), FileName)
      Console.WriteLine("Backup Successfully created")
    Catch ex As Exception
      Log.Error(ex)
      CommandLineTools.WriteExceptionToConsole(ex)
      Environment.Exit(-1)
    End Try
  End Sub
  ''' <summary>
  ''' Backs up all databases by running the administration tool executable as a child process and
  ''' waiting for it to finish; Sql is only used to show the server name. The target is always the
  ''' same file name appended straight to the installation's backup path, so that path is expected
  ''' to end with a separator.
  ''' </summary>
  Private Shared Sub DoBackupAllDatabases(Sql As String)
    Try
      Dim fileName As String = SeldaRio.BatchXpert.Environment.BxInstallation.GetBatchXpertDataBaseBackupPath + "SQL Backup.bxbak"
      Log.Info("Backing up all databases from: " + FormatServerToConsole(Sql))
      Console.WriteLine("Backing up all Databases:")
      Console.WriteLine(FormatServerToConsole(Sql))
      Console.WriteLine()
      Console.WriteLine("to file:")
      Console.WriteLine(fileName)
      Console.WriteLine()
      Console.WriteLine("Backing up....")
      Dim executable = BxApplications.ProjectAdministrationTool.ExeFilename
      Dim arguments = BxApplications.ProjectAdministrationTool.ConstructBackupArguments(fileName, "db", True, False)
      Dim Proc = Process.Start(executable, arguments)
      Proc.WaitForExit()
      ' A non-zero exit code is turned into an exception so that the shared catch logs it and
      ' exits with -1.
      If Proc.ExitCode = 0 Then
        Console.WriteLine("Backup Successfully created")
      Else
        Throw New OperationCanceledException("The Backup could not be created")
      End If
    Catch ex As Exception
      Log.Error(ex)
      CommandLineTools.WriteExceptionToConsole(ex)
      Environment.Exit(-1)
    End Try
  End Sub
  ''' <summary>
  ''' Works like DoBackupAllDatabases but for restore: the child process reads FileName, and Sql
  ''' again only supplies the server name shown on the console.
  ''' </summary>
  Private Shared Sub DoRestoreAllDatabases(FileName As String, Sql As String)
    Try
      Log.Info("Restoring all databases from file: " + FileName)
      Console.WriteLine("Restoring all Databases:")
      Console.WriteLine(FormatServerToConsole(Sql))
      Console.WriteLine()
      Console.WriteLine("from file:")
      Console.WriteLine(FileName)
      Console.WriteLine()
      Console.WriteLine("Restoring....")
      Dim executable = BxApplications.ProjectAdministrationTool.ExeFilename
      Dim arguments = BxApplications.ProjectAdministrationTool.ConstructRestorToMachineArguments(FileName, "db", False)
      Dim Proc = Process.Start(executable, arguments)
      Proc.WaitForExit()
      If Proc.ExitCode = 0 Then
        Console.WriteLine("Restore Successfully created")
      Else
        Throw New OperationCanceledException("The backup could not be restored")
      End If
    Catch ex As Exception
      Log.Error(ex)
      CommandLineTools.WriteExceptionToConsole(ex)
      Environment.Exit(-1)
    End Try
  End Sub

  ''' <summary>
  ''' Restores one database from FileName. The database named in Sql is created first when it is
  ''' missing, then the backup is restored into it, and the standard user permissions are applied
  ''' last.
  ''' </summary>
  Private Shared Sub DoRestore(FileName As String, Sql As String)
    Try
      Log.Info("Restoring database: " + FormatServerAndDatabaseToConsole(Sql))
      Console.WriteLine("Restoring Database:")
      Console.WriteLine(FormatServerAndDatabaseToConsole(Sql))
      Console.WriteLine()
      Console.WriteLine("from file:")
      Console.WriteLine(FileName)
      Console.WriteLine()
      Console.WriteLine("Restoring...")
      Sql = Sql.Replace("Provider=SQLOLEDB.1;", "")
      If Not SQLTools.DatabaseExists(Sql) Then
        Log.Info("Creating Database")
        SQLTools.CreateDatabase(Sql)
      End If
      SQLTools.RestoreDatabaseFromFile(Sql, FileName)
      SQLTools.SetStandardUserPermission(Sql)
      Console.WriteLine("Backup Successfully restored")
    Catch ex As Exception
      Log.Error(ex)
      ' Unlike the other workers, this catch writes the message itself in red; the color is not
      ' reset because the process exits right after.
      Console.ForegroundColor = ConsoleColor.Red
      Console.WriteLine("Error during operation:")
      Console.WriteLine(ex.Message)
      Environment.Exit(-1)

    End Try
  End Sub

  ''' <summary>
  ''' Updates the database to the newest version that update discovery reports, after first backing
  ''' up all databases. A missing database only prints a warning and returns, so the process still
  ''' ends with exit code 0.
  ''' </summary>
  Private Shared Sub DoUpdateToLatest(Sqlstring As String)
    Try
      Dim ConnStr = New SqlConnection(CheckAndAddApplicationName(Sqlstring))
      Log.Info("Updating Database:")
      Console.WriteLine("Updating Database:")
      Console.WriteLine(FormatServerToConsole(ConnStr.ConnectionString))

      If Not SQLTools.DatabaseExists(Sqlstring) Then
        Log.Warning("database does not exist: " + FormatServerAndDatabaseToConsole(Sqlstring))
        Console.WriteLine("database does not exist")
        Exit Sub
      End If
      Dim Processor = New SQLUpdateProcessor(ConnStr)
      Processor.ThrowException = True

      '''''''''''''''''' This code is currently experimental and does not completely work
      Dim bde As New BDE(ConnStr)
      Dim available = SQLUpdateDiscovery.GetAvailableVersionsFrom(bde.GetVersion)
      Dim AvailableMax = SQLUpdateDiscovery.GetLatestAvailableVersion.UpdateVersion.ToString
      Dim Current As String = bde.GetVersion.ToString
      '''''''''''''''''' end currentyl experimental'

      If New System.Version(Current) < New System.Version(AvailableMax) Then
        Log.Info(String.Format("Updating Database from {0} to {1}", Current, AvailableMax))
        Console.WriteLine(String.Format("Updating Database from {0} to {1}", Current, AvailableMax))
        Console.WriteLine()
        ' The backup runs before any update. Because DoBackupAllDatabases ends the process when it
        ' fails, no update is applied without a successful backup.
        DoBackupAllDatabases(ConnStr.ConnectionString)
        Console.WriteLine()
        Console.WriteLine("Updating....")
        Processor.ProcessUpdateFiles(available)
        Console.WriteLine("Updates Successfully Installed")
        Log.Info("Updates Successfully Installed")
      Else
        Log.Info(String.Format("Database is already up to date at version {0}. The Available update version was {1}", Current, AvailableMax))
        Console.WriteLine(String.Format("Database is already up to date at version {0}", Current))
      End If
    Catch ex As Exception
      Log.Error(ex)
      CommandLineTools.WriteExceptionToConsole(ex)
      Environment.Exit(-1)
    End Try
  End Sub

  ''' <summary>
  ''' Applies one update file without any version comparison. The file is loaded before the backup,
  ''' so an unreadable file fails before any backup is made; the backup then runs before the file is
  ''' processed and, as in DoUpdateToLatest, ends the process if it fails.
  ''' </summary>
  Private Shared Sub DoUpdateFromFile(filename As String, Sqlstring As String)
    Try
      Dim ConnStr = New SqlConnection(CheckAndAddApplicationName(Sqlstring))
      Log.Info("Updating Database:")
      Console.WriteLine("Updating Database:")
      Console.WriteLine(FormatServerToConsole(ConnStr.ConnectionString))
      If Not SQLTools.DatabaseExists(Sqlstring) Then
        Log.Warning("database does not exist: " + FormatServerAndDatabaseToConsole(Sqlstring))
        Console.WriteLine("database does not exist")
        Exit Sub
      End If
      Dim Processor = New SQLUpdateProcessor(ConnStr)
      Processor.ThrowException = True

      Dim bde = New BDE(ConnStr)
      Dim UpdateFile = SQLUpdateFile.LoadNew(filename)

      DoBackupAllDatabases(ConnStr.ConnectionString)
      Console.WriteLine()
      Console.WriteLine("Updating....")
      Log.Info(String.Format("Updating Database from file {0}", filename))
      Console.WriteLine(String.Format("Updating Database from file {0}", filename))

      Processor.ProcessUpdateFile(UpdateFile)

      Console.WriteLine("Updates Successfully Installed")
    Catch ex As Exception
      Log.Error(ex)
      CommandLineTools.WriteExceptionToConsole(ex)
      Environment.Exit(-1)
    End Try

  End Sub

  ''' <summary>
  ''' Builds 'server:database' for console and log text; for example, 'Data Source=srv\inst;Initial
  ''' Catalog=db1' gives 'srv\inst:db1'. The input must already be free of the provider keyword,
  ''' because SqlConnectionStringBuilder rejects it.
  ''' </summary>
  Private Shared Function FormatServerAndDatabaseToConsole(conn As String) As String
    Dim c = New SqlConnectionStringBuilder(conn)
    Return c.DataSource + ":" + c.InitialCatalog
  End Function

  ''' <summary>
  ''' Uses the same parsing as above but returns only the Data Source, for actions that span all
  ''' databases.
  ''' </summary>
  Private Shared Function FormatServerToConsole(conn As String) As String
    Dim c = New SqlConnectionStringBuilder(conn)
    Return c.DataSource
  End Function


End Class
