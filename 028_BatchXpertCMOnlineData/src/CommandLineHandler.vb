' Reads the process command line, uploads control-module data from one or more PLCs and exports it
' to SQL Server, .xlsx, .csv and/or XML. ExecuteCommandline parses the arguments into the shared
' argument objects below, stops unless Upload is set, and checks that some module type and some
' export target were given. It then calls UploadModules, which builds per-PLC module lists through
' ParseModulesToProcess and ParsePlcsToProcess and reads them over a PLC connection, and finally
' calls ExportModules. The argument fields are shared state, so they must be parsed before any of
' their values are read. The process ends with exit code 0, -1 or -2.
Option Strict On
Option Explicit On

Imports System.IO
Imports System.Data.SqlClient

Imports SeldaRio.BatchXpert.DataBase
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration
Imports SeldaRio.BatchXpert.DataBase.BatchConfiguration.ControlModules
Imports SeldaRio.BatchXpert.PLC
Imports SeldaRio.BatchXpert.PLC.ControlModules
Imports SeldaRio.CommandLine.CommandLineTools
Imports SeldaRio.CommandLine



''' <summary>
''' Holds every accepted switch as a shared field, so a parse call fills values that the later steps
''' read.
''' </summary>
Public Class CommandLineHandler

    ''' <summary>
    ''' Nothing is uploaded or exported unless this flag is true; without it ExecuteCommandline
    ''' returns at once.
    ''' </summary>
    Public Shared UploadCmd As New BooleanCmdArguement("Upload")

    ''' <summary>
    ''' Selects every module type on every chosen PLC, overriding the per-type selections below.
    ''' </summary>
    Public Shared AllCmd As New BooleanCmdArguement("all")

    ''' <summary>
    ''' Each export target runs only if its switch was present; the value is the target file name.
    ''' </summary>
    Public Shared xlsxCmd As New FileNameCmdArgument("xlsx")
    Public Shared csvCmd As New FileNameCmdArgument("csv")
    Public Shared xmlCmd As New FileNameCmdArgument("xml")
    ''' <summary>
    ''' Carries a default connection string and also accepts "server" as a name, but SQL export
    ''' still runs only when the switch was actually given.
    ''' </summary>
    Public Shared sqlCmd As New SqlConnectionStringCmdArgument("sql", BatchConfig.DefaultSQLConnectionString) With {.Aliases = New String() {"server"}}

    ''' <summary>
    ''' Either "all" for every PLC in the batch configuration, or a string of PLC numbers parsed by
    ''' IntegerListStringBuilder in ParsePlcsToProcess.
    ''' </summary>
    Public Shared PLCCmd As New StringCmdArgument("PLC", "all")

    ''' <summary>
    ''' ParseModulesToProcess looks these up by the literal keys "act", "din", "ain", "pid", "cnt",
    ''' "msg", "mm", "valx", "modX", "polygon", "unit" and "fc", so each name here must match its
    ''' key exactly, including the case of "modX". A value of "all" takes every module of that type.
    ''' </summary>
    Public Shared actCmd As New StringCmdArgument("act", "all")
    Public Shared dinCmd As New StringCmdArgument("din", "all")
    Public Shared ainCmd As New StringCmdArgument("ain", "all")
    Public Shared pidCmd As New StringCmdArgument("pid", "all")
    Public Shared cntCmd As New StringCmdArgument("cnt", "all")
    Public Shared msgCmd As New StringCmdArgument("msg", "all")
    Public Shared mmCmd As New StringCmdArgument("mm", "all")
    Public Shared valxCmd As New StringCmdArgument("valx", "all")
    Public Shared modxCmd As New StringCmdArgument("modX", "all")
    Public Shared polygonCmd As New StringCmdArgument("polygon", "all")
    Public Shared unitCmd As New StringCmdArgument("unit", "all")
    Public Shared FCCmd As New StringCmdArgument("fc", "all")

    ''' <summary>
    ''' Registered with the parser so these switches are accepted on the command line.
    ''' </summary>
    Public Shared SelectUnit As New StringCmdArgument("SelectUnit")
    Public Shared Online As New BooleanCmdArguement("Online")

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Parses a single raw command-line string. Its argument list must stay in step with the one in
    ''' the overload below, or a switch would be known to only one of them.
    ''' </summary>
    Public Shared Sub ParseCommandline(cmdline As String)
        Dim Parser As New CommandLineParser
        Parser.Arguments.AddRange({UploadCmd, AllCmd, xlsxCmd, csvCmd, xmlCmd, sqlCmd, PLCCmd, actCmd, dinCmd, ainCmd, pidCmd, cntCmd,
                               msgCmd, mmCmd, valxCmd, modxCmd, polygonCmd, unitCmd, FCCmd, SelectUnit, Online})
        Parser.DefaultCmdLineHandling(cmdline)
    End Sub

    ''' <summary>
    ''' Parses arguments that are already split, as ExecuteCommandline supplies them.
    ''' </summary>
    Public Shared Sub ParseCommandline(commandline As IEnumerable(Of String))
        Dim Parser As New CommandLineParser
        Parser.Arguments.AddRange({UploadCmd, AllCmd, xlsxCmd, csvCmd, xmlCmd, sqlCmd, PLCCmd, actCmd, dinCmd, ainCmd, pidCmd, cntCmd,
                               msgCmd, mmCmd, valxCmd, modxCmd, polygonCmd, unitCmd, FCCmd, SelectUnit, Online})
        Parser.Parse(commandline)
    End Sub

    ''' <summary>
    ''' Entry point for command-line runs. On success or on any failure it ends the process, so code
    ''' after a call to it only runs when Upload was not set.
    ''' </summary>
    Public Shared Sub ExecuteCommandline()
        Try
            ' The first element of GetCommandLineArgs is the program itself, so it is skipped
            ' before parsing.
            ParseCommandline(Environment.GetCommandLineArgs().Skip(1))
            ' Returns without opening a console, leaving the caller to go on with normal startup.
            If UploadCmd.Value = False Then
                Return
            End If
            ShowNewConsole()
            WriteApplicationHeaderToConsole()

            ' Maps each module-type switch that was given to its selection string, such as "act"
            ' to "all". Types whose switch is absent get no entry and are skipped later unless all
            ' modules were requested.
            Dim ModulesToProcess As New Dictionary(Of String, String)
            If actCmd.wasPresent Then ModulesToProcess.Add(actCmd.Name, actCmd.Value)
            If dinCmd.wasPresent Then ModulesToProcess.Add(dinCmd.Name, dinCmd.Value)
            If ainCmd.wasPresent Then ModulesToProcess.Add(ainCmd.Name, ainCmd.Value)
            If pidCmd.wasPresent Then ModulesToProcess.Add(pidCmd.Name, pidCmd.Value)
            If cntCmd.wasPresent Then ModulesToProcess.Add(cntCmd.Name, cntCmd.Value)
            If msgCmd.wasPresent Then ModulesToProcess.Add(msgCmd.Name, msgCmd.Value)
            If mmCmd.wasPresent Then ModulesToProcess.Add(mmCmd.Name, mmCmd.Value)
            If valxCmd.wasPresent Then ModulesToProcess.Add(valxCmd.Name, valxCmd.Value)
            If modxCmd.wasPresent Then ModulesToProcess.Add(modxCmd.Name, modxCmd.Value)
            If polygonCmd.wasPresent Then ModulesToProcess.Add(polygonCmd.Name, polygonCmd.Value)
            If unitCmd.wasPresent Then ModulesToProcess.Add(unitCmd.Name, unitCmd.Value)
            If FCCmd.wasPresent Then ModulesToProcess.Add(FCCmd.Name, FCCmd.Value)

            ' For example, Upload plus an xlsx file name but no module switch and no "all" fails
            ' here. The ArgumentNullException is caught below and exits with -1.
            If ModulesToProcess.Count = 0 And AllCmd.wasPresent = False Then _
                Throw New ArgumentNullException("allModules", "you must specify at leas one module type to process, or define allModules")

            ' At least one of sql, xlsx, csv or xml must be present; the default SQL connection
            ' string alone does not count.
            If Not sqlCmd.wasPresent And Not xlsxCmd.wasPresent And Not csvCmd.wasPresent And Not xmlCmd.wasPresent Then _
                Throw New ArgumentNullException("Export", "you must specify at least one Export mode")

            ' Upload has to finish before export starts, because the exporters receive the list
            ' that upload returns.
            Dim uploadedModules = UploadModules(PLCCmd.Value, ModulesToProcess, AllCmd.Value)
            ExportModules(uploadedModules, sqlCmd, xlsxCmd, csvCmd, xmlCmd)
            Environment.Exit(0)
        Catch ex As ArgumentNullException
            WriteExceptionToConsole(ex)
            ' When a debugger is attached, the process waits for a key so the console output stays
            ' visible before exit.
            If Debugger.IsAttached Then Console.ReadKey()
            Environment.Exit(-1)
        Catch ex As Exception
            WriteExceptionToConsole(ex)
            SeldaRio.Logging.LogManager.DefLogger.Error(ex)
            If Debugger.IsAttached Then Console.ReadKey()
            Environment.Exit(-2)
        End Try
    End Sub

    ''' <summary>
    ''' The module objects built by ParseModulesToProcess are passed to ReadModules over a new
    ''' connection for each PLC and then appended to the result. If one PLC fails, a message is
    ''' printed and its modules are left out, because AddRange comes after ReadModules; the
    ''' remaining PLCs are still processed.
    ''' </summary>
    Private Shared Function UploadModules(Plcs As String, modulesToProcess As Dictionary(Of String, String), allModules As Boolean) As List(Of CMBase)
        Dim mapModules = ParseModulesToProcess(Plcs, modulesToProcess, allModules)
        Dim Modules As New List(Of CMBase)
        For Each E In mapModules.Keys
            Try
                Dim Reader As New CMReader(New BxPlcConnection(E))
                Console.WriteLine(String.Format("uploading modules for PLC {0}", E.Name))
                Reader.ReadModules(mapModules(E))

                Modules.AddRange(mapModules(E))
            Catch ex As Exception
                Console.WriteLine("Could not upload Modules of PLC " & E.ToString)
            End Try
        Next
        Return Modules
    End Function

    ''' <summary>
    ''' "all" returns every PLC the configuration reader knows. Any other string is parsed into
    ''' integers, and each one is resolved with PLC.GetPLC against the same freshly created
    ''' BatchConfig.
    ''' </summary>
    Private Shared Function ParsePlcsToProcess(Plcs As String) As List(Of PLC)
        Dim Config As New BatchConfig
        Dim confReader As New BatchConfigReader(Config)
        If Plcs = "all" Then Return confReader.GetPLCs

        Dim ret As New List(Of PLC)

        For Each I In SeldaRio.Strings.IntegerListStringBuilder.Parse(Plcs)
            ret.Add(PLC.GetPLC(Config, I))
        Next
        Return ret
    End Function

    ''' <summary>
    ''' Builds, for each chosen PLC, the list of module objects to read, each built from its module
    ''' number and the PLC number. Each type block runs when its key is present or allModules is
    ''' true. A module is taken when allModules is set, the selection is "all", or its No is in the
    ''' parsed list. For example, din with value "2" adds only BxDIn(2, P.No) for each PLC that has
    ''' a digital input numbered 2. Types are added in a fixed order: act, din, ain, pid, cnt, mm,
    ''' msg, polygon, unit, valx, modX, fc.
    ''' </summary>
    Private Shared Function ParseModulesToProcess(Plcs As String, modulesToProcess As Dictionary(Of String, String), allModules As Boolean) As Dictionary(Of PLC, List(Of CMBase))
        Dim ret As New Dictionary(Of PLC, List(Of CMBase))

        For Each P In ParsePlcsToProcess(Plcs)
            ' An empty list is registered for every PLC first, so a PLC with no matching modules
            ' still reaches UploadModules.
            ret.Add(P, New List(Of CMBase))
            If modulesToProcess.ContainsKey("act") Or allModules Then
                Dim Modules = "all"
                ' With allModules set, Modules stays "all" even when a type key is missing, which
                ' keeps the Item lookup from failing on an absent key.
                If allModules = False Then Modules = modulesToProcess.Item("act")

                For Each A In P.GetActuators()
                    ' The selection string is parsed again for every module in the loop, so an
                    ' unparsable selection fails on the first module that is not already taken by
                    ' the "all" checks.
                    If allModules OrElse Modules = "all" OrElse SeldaRio.Strings.IntegerListStringBuilder.Parse(Modules).Contains(A.No) Then _
                        ret(P).Add(New BxAct(A.No, P.No))
                Next
            End If


            If modulesToProcess.ContainsKey("din") Or allModules Then
                Dim Modules = "all"
                If allModules = False Then Modules = modulesToProcess.Item("din")

                For Each ModX In P.GetDigitalInputs()
                    If allModules OrElse Modules = "all" OrElse SeldaRio.Strings.IntegerListStringBuilder.Parse(Modules).Contains(ModX.No) Then _
                        ret(P).Add(New BxDIn(ModX.No, P.No))
                Next
            End If

            If modulesToProcess.ContainsKey("ain") Or allModules Then
                Dim Modules = "all"
                If allModules = False Then Modules = modulesToProcess.Item("ain")

                For Each ModX In P.GetAnalogInputs()
                    If allModules OrElse Modules = "all" OrElse SeldaRio.Strings.IntegerListStringBuilder.Parse(Modules).Contains(ModX.No) Then _
                        ret(P).Add(New BxAIn(ModX.No, P.No))
                Next
            End If

            If modulesToProcess.ContainsKey("pid") Or allModules Then
                Dim Modules = "all"
                If allModules = False Then Modules = modulesToProcess.Item("pid")

                For Each ModX In P.GetRegulators()
                    If allModules OrElse Modules = "all" OrElse SeldaRio.Strings.IntegerListStringBuilder.Parse(Modules).Contains(ModX.No) Then _
                        ret(P).Add(New BxPID(ModX.No, P.No))
                Next
            End If

            If modulesToProcess.ContainsKey("cnt") Or allModules Then
                Dim Modules = "all"
                If allModules = False Then Modules = modulesToProcess.Item("cnt")

                For Each ModX In P.GetCounters()
                    If allModules OrElse Modules = "all" OrElse SeldaRio.Strings.IntegerListStringBuilder.Parse(Modules).Contains(ModX.No) Then _
                        ret(P).Add(New BxCnt(ModX.No, P.No))
                Next
            End If


            If modulesToProcess.ContainsKey("mm") Or allModules Then
                Dim Modules = "all"
                If allModules = False Then Modules = modulesToProcess.Item("mm")

                For Each ModX In P.GetMaterialModules()
                    If allModules OrElse Modules = "all" OrElse SeldaRio.Strings.IntegerListStringBuilder.Parse(Modules).Contains(ModX.No) Then _
                        ret(P).Add(New BxMM(ModX.No, P.No))
                Next
            End If

            If modulesToProcess.ContainsKey("msg") Or allModules Then
                Dim Modules = "all"
                If allModules = False Then Modules = modulesToProcess.Item("msg")

                For Each ModX In P.GetMessages()
                    If allModules OrElse Modules = "all" OrElse SeldaRio.Strings.IntegerListStringBuilder.Parse(Modules).Contains(ModX.No) Then _
                        ret(P).Add(New BxMsg(ModX.No, P.No))
                Next
            End If

            If modulesToProcess.ContainsKey("polygon") Or allModules Then
                Dim Modules = "all"
                If allModules = False Then Modules = modulesToProcess.Item("polygon")

                For Each ModX In P.GetPolygonTables()
                    If allModules OrElse Modules = "all" OrElse SeldaRio.Strings.IntegerListStringBuilder.Parse(Modules).Contains(ModX.No) Then _
                        ret(P).Add(New BxPolygon(ModX.No, P.No))
                Next
            End If

            If modulesToProcess.ContainsKey("unit") Or allModules Then
                Dim Modules = "all"
                If allModules = False Then Modules = modulesToProcess.Item("unit")

                For Each ModX In P.GetUnits()
                    If allModules OrElse Modules = "all" OrElse SeldaRio.Strings.IntegerListStringBuilder.Parse(Modules).Contains(ModX.No) Then _
                        ret(P).Add(New BxUnit(ModX.No, P.No))
                Next
            End If

            If modulesToProcess.ContainsKey("valx") Or allModules Then
                Dim Modules = "all"
                If allModules = False Then Modules = modulesToProcess.Item("valx")

                For Each ModX In P.GetValues()
                    If allModules OrElse Modules = "all" OrElse SeldaRio.Strings.IntegerListStringBuilder.Parse(Modules).Contains(ModX.No) Then _
                        ret(P).Add(New BxValue(ModX.No, P.No))
                Next
            End If

            If modulesToProcess.ContainsKey("modX") Or allModules Then
                Dim Modules = "all"
                If allModules = False Then Modules = modulesToProcess.Item("modX")

                For Each ModX In P.GetModuleXs()
                    If allModules OrElse Modules = "all" OrElse SeldaRio.Strings.IntegerListStringBuilder.Parse(Modules).Contains(ModX.No) Then _
                        ret(P).Add(New BxModX(ModX.No, P.No))
                Next
            End If

            If modulesToProcess.ContainsKey("fc") Or allModules Then
                Dim Modules = "all"
                If allModules = False Then Modules = modulesToProcess.Item("fc")

                For Each ModX In P.GetFrequencyConverters()
                    If allModules OrElse Modules = "all" OrElse SeldaRio.Strings.IntegerListStringBuilder.Parse(Modules).Contains(ModX.No) Then _
                        ret(P).Add(New BxFC(ModX.No, P.No))
                Next
            End If


        Next

        Return ret
    End Function

    ''' <summary>
    ''' Runs every requested exporter on the same module list, in the order SQL, xlsx, csv, xml. An
    ''' exception in one of them stops the ones after it and reaches the general handler in
    ''' ExecuteCommandline.
    ''' </summary>
    Private Shared Sub ExportModules(Modules As List(Of CMBase), sql As SqlConnectionStringCmdArgument,
                                     xlsx As FileNameCmdArgument, csv As FileNameCmdArgument, xml As FileNameCmdArgument)

        If sql.wasPresent Then
            ' The exporter is built from the string form of the parsed connection-string value.
            Dim SqlExporter As New CMDatabaseExporter(sql.Value.ToString)
            Console.WriteLine($"Exporting uploaded modules to server at {sql}")
            SqlExporter.ExportModules(Modules)
        End If

        If xlsx.wasPresent Then
            Dim XlsxExporter As New CMXlsxExporter(xlsx.Value)
            Console.WriteLine($"Exporting uploaded modules to Excel (.xlsx) file at {xlsx}")
            XlsxExporter.ExportModules(Modules)
        End If

        If csv.wasPresent Then
            Dim CsvExporter As New CMCsvExporter(csv.Value)
            Console.WriteLine($"Exporting uploaded modules to Excel (.csv) file at {csv}")
            CsvExporter.ExportModules(Modules)
        End If

        If xml.wasPresent Then
            Dim XmlExporter As New CMXmlExporter(xml.Value)
            Console.WriteLine($"Exporting uploaded modules to XML file at {xml}")
            XmlExporter.ExportModules(Modules)
        End If
    End Sub

End Class
