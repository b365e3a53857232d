' Backs up the configured controllers by running an external command-line backup utility once for
' each controller. Main checks that the utility is installed, reads the command line, and then
' backs up either the one PLC given by -Plc, shows help, or loops over every configured PLC.
' BackupPlc builds a timestamped target file under the module-level BackupPath and runs the
' utility. It treats a non-zero exit code as a failure, and any exception sets the process exit
' code to -1.
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.Environment
Imports SeldaRio.Logging
Imports SeldaRio.Settings

Module Main

    Private Log As New Logger("BxPlcBackup")

    ''' <summary>
    ''' The value is used as a raw prefix, so it must end with a path separator; a -Dir value
    ''' without a trailing backslash fuses the folder name into the file name.
    ''' </summary>
    Private BackupPath As String = BxInstallation.GetBatchXpertDataBaseBackupPath & "PLC\"

    Sub Main()

        Try

            Console.WriteLine("BatchXpert Tool for Backup S7 Controllers")
            Console.WriteLine(My.Application.Info.Version.ToString)
            Console.WriteLine(My.Application.Info.Copyright.ToString)
            Console.WriteLine()

            'Cancel if S7 Backup is not installed
            If Not BxInstallation.isS7BackupInstalled() Then
                Throw New InvalidOperationException("The 'S7 Backup' utility is not installed on the current system. Please install this tool to proceed. The tool can be downloaded from 'www.downloads.example'.")
            End If

            'Setup Log output
            SeldaRio.Logging.LogManager.SetUpDefaultListeners()

            Dim ToolParams = New CommandLineParser(Environment.CommandLine)

            BackupPath = ToolParams.TryGetParamValue({"Dir", "dir"}, BackupPath)

            ' CBool accepts values such as "true" or "false"; any other text throws
            ' InvalidCastException, which reaches the general handler without showing help.
            Dim Debugging As Boolean = CBool(ToolParams.TryGetParamValue({"debug", "debugconsole"}, "false"))

            ' -Plc takes priority over -help. The value goes through CInt, so a non-numeric number
            ' fails with an InvalidCastException.
            If ToolParams.Items.ContainsKey("plc") Or ToolParams.Items.ContainsKey("Plc") Then
                BackupPlc(BatchConfiguration.PLC.GetPLC(New BatchConfig, CInt(ToolParams.TryGetParamValue({"plc", "Plc"}, CStr(1)))), Debugging)
            ElseIf ToolParams.Items.ContainsKey("help") Then
                ShowHelp()
            Else
                Dim Config = New BatchConfig
                Dim Batch = New BatchConfigReader(Config)
                ' Controllers are backed up one after another, and the first failure propagates
                ' out of the loop, so later PLCs are skipped.
                For Each Plc In Batch.GetPLCs
                    BackupPlc(Plc, Debugging)
                Next
            End If

        Catch ArgEx As ArgumentException
            Environment.ExitCode = -1
            WriteError(ArgEx)
            Console.WriteLine()
            ShowHelp()
        Catch ex As Exception
            Environment.ExitCode = -1
            WriteError(ex)
        Finally

            ' Keeps the console open under a debugger. The process then ends with ExitCode, which
            ' stays 0 when nothing failed.
            If Debugger.IsAttached Then Console.ReadKey()
            Environment.Exit(Environment.ExitCode)

        End Try

    End Sub

    Private Sub ShowHelp()
        Console.WriteLine("This tool performs PLC backups of the BatchXpert PLC controllers with its configured parameters")
        Console.WriteLine()
        Console.WriteLine("-{no arguments}")
        Console.WriteLine("Without arguments it performs an backup on all configured Plc's")
        Console.WriteLine()
        Console.WriteLine("-Plc={number of PLC to backup}")
        Console.WriteLine("Performs an backup only on the selected plc")
        Console.WriteLine()
        Console.WriteLine("[Optional] -dir='Directory where the backups will be saved'")
        Console.WriteLine("Specifies where the backups will be stored")
    End Sub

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

    ''' <summary>
    ''' The caller's text goes only to the log, while the console shows only the exception message.
    ''' </summary>
    Private Sub WriteError(text As String, ex As Exception)
        Log.Error(text, ex)
        Console.ForegroundColor = ConsoleColor.Red
        Console.WriteLine(ex.Message)
        Console.ResetColor()
    End Sub

    Private Sub WriteInfo(text As String)
        Log.Info(text)
        Console.WriteLine(text)
    End Sub

    Private Sub BackupPlc(Plc As PLC, Debugging As Boolean)

        ' Date and time parts are not zero-padded, so 9:05:07 becomes "9.5.7". Now is read
        ' separately for each part, so a second rolling over between reads can mix values.
        Dim FileName As String = BackupPath & String.Format("PLC {0} {1} Online Backup {2}.{3}.{4} {5}.{6}.{7}.s7bak", Plc.No, Plc.Name, Now.Year, Now.Month, Now.Day, Now.Hour, Now.Minute, Now.Second)

        Dim BackupProgramm As String = BxInstallation.GetS7BackupPath & "S7BackupCMD.exe"

        Dim s7Plc As S7PlcConnectionParameters
        Select Case Plc.PlcType
            ' Only S7 controllers are supported; any other type throws and ends the whole run.
            Case PLC.EnumPlcType.S7
                s7Plc = CType(Plc.ConectionParameters, S7PlcConnectionParameters)
            Case Else
                Throw New InvalidOperationException(String.Format("The PLC Type '{0}' is not supported by this tool", Plc.PlcType.ToString))
        End Select

        Dim Parameters As String = ""
        Select Case s7Plc.Interface
            Case S7PlcConnectionParameters.EnumInterface.Eth
                ' Address and destination are wrapped in single quotes for the utility, so a PLC
                ' name containing a quote would break the argument.
                Parameters = String.Format("-Tcp='{0}' -Rack={1} -Slot={2} -Upload -Blocks='All' -Dest='{3}'", Plc.Adress, _
                                          s7Plc.Rack, s7Plc.Slot, FileName)
                If Debugging Then Parameters &= " -debugconsole -debug"
            Case Else
                Throw New InvalidOperationException(String.Format("The PLC interface Type '{0}' is not supported by this tool", s7Plc.Interface.ToString))
        End Select

        WriteInfo("Creating Backup of PLC: " & Plc.Name)

        ' Blocks until the utility exits, so backups never overlap.
        Dim p = Process.Start(BackupProgramm, Parameters)
        p.WaitForExit()

        If p.ExitCode <> 0 Then
            Throw New ApplicationException("The Backup tool failed to backup the plc. the error code was: " & p.ExitCode)
        End If

        WriteInfo("Backup saved in file: " & FileName)

    End Sub

End Module
