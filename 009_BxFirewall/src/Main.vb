' Console entry point that checks and manages a set of firewall exception rules through one shared
' BatchXpertFirewallManager. Main refuses to run without an elevated process. It then prints
' warnings for a disabled firewall, blocked ICMP echo or missing rules. After that it performs
' each requested switch in a fixed order: install, uninstall, list, port check, echo check.
' Several switches can be combined in one run, and help is shown only when none of the five is
' given. Results go out through the process exit code.
Imports SeldaRio.Commons
Imports SeldaRio.BatchXpert.Utils
Imports SeldaRio.CommandLine
Imports SeldaRio.Security

Module Main
    ''' <summary>
    ''' Shared by Main and ListInstalledExceptions, so both query the same manager instance.
    ''' </summary>
    Dim BxFW As New BatchXpertFirewallManager

    Sub Main()

        Try
            CommandLineTools.WriteApplicationHeaderToConsole()

            ' Default result. The query switches below overwrite it, and the echo check runs last.
            ' With both query switches, the echo result alone decides the final code. For example,
            ' all ports installed (1) but echo blocked ends with 0.
            Environment.ExitCode = 0
            If UAC.IsElevatedProcess = False Then
                Console.ForegroundColor = ConsoleColor.Red
                Console.WriteLine("You need Administrative Privileges for this application to run")
                Console.WriteLine("Please restart the Command-line from an command prompt with Admin Privilege")
                Console.ResetColor()
                Console.WriteLine()

                ' Throwing instead of returning sends the run through the Catch, so it ends with
                ' exit code -1 and the printed exception. The Finally block still runs.
                Throw New UnauthorizedAccessException("No Admin Privileges")
            End If

            If BxFW.IsFirewallTurnedOn() = False Then
                Console.ForegroundColor = ConsoleColor.Yellow
                Console.WriteLine("WARNING:")
                Console.WriteLine("The Windows Firewall is currently turned off!")
                Console.WriteLine("For System security reasons, you should always turn on the firewall")
                Console.WriteLine("Please contact your system Administrator or System integrator if you can not turn on the firewall")
                Console.ResetColor()
                Console.WriteLine()
            End If

            If Not BxFW.IsEchoEnabled Then
                Console.ForegroundColor = ConsoleColor.Yellow
                Console.WriteLine("WARNING:")
                Console.WriteLine("The ICMP (Ping) service is currently blocked on this machine")
                Console.WriteLine("For proper function of the BatchXpert system, this should always be enabled")
                Console.WriteLine("You can enable the 'ICMP (ECHO, Ping)' service with this utility or directly in the windows firewall settings")
                Console.ResetColor()
                Console.WriteLine()
            End If

            ' The missing-rules warning is skipped when -Install is present, because the rules are
            ' installed later in the same run.
            If Not BxFW.AreAllRulesInstalled And Not CmdLine.Instance.Install.wasPresent Then
                Console.ForegroundColor = ConsoleColor.Yellow
                Console.WriteLine("WARNING:")
                Console.WriteLine("Not all BatchXpert firewall rules are properly installed or enabled in the Firewall Exception list")
                Console.WriteLine("You can install all exception by using the '-Install' command line switch")
                Console.ResetColor()
                Console.WriteLine()
            End If


            ' Install is handled before Uninstall, so with both switches the uninstall step is
            ' applied last.
            If CmdLine.Instance.Install.wasPresent Then
                ' Padding to 50 characters lines up "Done" in one column, the same width used for
                ' rule names in the listing.
                Console.Write("Installing Default Firewall Exceptions".PadRight(50))
                BxFW.InstallExceptions()
                Console.ForegroundColor = ConsoleColor.Green
                Console.WriteLine("Done")
                Console.ResetColor()
            End If

            If CmdLine.Instance.Uninstall.wasPresent Then
                Console.Write("Uninstall Default Firewall Exceptions".PadRight(50))
                BxFW.Uninstall()
                Console.ForegroundColor = ConsoleColor.Green
                Console.WriteLine("Done")
                Console.ResetColor()
            End If

            ' Listing runs after install and uninstall, so it shows the state left by this run.
            If CmdLine.Instance.ListRules.wasPresent Then
                ListInstalledExceptions()
            End If

            If CmdLine.Instance.ArePortsEnabled.wasPresent Then
                If BxFW.AreAllRulesInstalled Then
                    Console.WriteLine("All Default Firewall Exceptions are correctly installed and enabled")
                    ' Here 1 means the positive answer and 0 the negative one, so calling scripts
                    ' must test for 1 rather than for 0.
                    Environment.ExitCode = 1
                Else
                    Console.WriteLine("Some of the Default Firewall Exceptions are not correctly installed or enabled")
                    Environment.ExitCode = 0
                End If
            End If

            If CmdLine.Instance.IsEchoEnabled.wasPresent Then
                If BxFW.IsEchoEnabled Then
                    Console.WriteLine("Echo, ICMP and Ping services are enabled")
                    Environment.ExitCode = 1
                Else
                    Console.WriteLine("Echo,ICMP and Ping services are NOT enabled")
                    Environment.ExitCode = 0
                End If
            End If

            ' Help depends only on these five switches. The warnings above are printed whether or
            ' not any switch is given.
            If Not CmdLine.Instance.ArePortsEnabled.wasPresent And
                    Not CmdLine.Instance.Install.wasPresent And
                    Not CmdLine.Instance.Uninstall.wasPresent And
                    Not CmdLine.Instance.IsEchoEnabled.wasPresent And
                    Not CmdLine.Instance.ListRules.wasPresent Then

                CmdLine.Instance.ShowHelp()
            End If

        Catch ex As Exception
            Console.WriteLine()
            CommandLineTools.WriteExceptionToConsole(ex)
            ' -1 keeps failures apart from the 0 and 1 answers of the query switches.
            Environment.ExitCode = -1
        Finally
            ' Under a debugger, the program waits for a key so the console output stays visible.
            If Debugger.IsAttached Then
                Console.WriteLine("Done")
                Console.ReadKey()
            End If
        End Try
    End Sub

    ''' <summary>
    ''' Prints one line per entry from GetRuleInstallStatus: the rule name padded to 50 characters,
    ''' then Enabled, Disabled or Not installed.
    ''' </summary>
    Private Sub ListInstalledExceptions()
        Console.WriteLine("Currently installed BatchXpert Firewall Exceptions:")
        For Each status In BxFW.GetRuleInstallStatus
            Console.Write(status.Definition.Name.PadRight(50))
            If status.isInstalled Then
                ' FirewallRule is read only for installed entries, and its IsEnable flag picks
                ' Enabled or Disabled.
                If status.FirewallRule.IsEnable Then
                    Console.ForegroundColor = ConsoleColor.Green
                    Console.WriteLine("Enabled")
                    Console.ResetColor()
                Else
                    Console.ForegroundColor = ConsoleColor.Red
                    Console.WriteLine("Disabled")
                    Console.ResetColor()
                End If
            Else
                Console.ForegroundColor = ConsoleColor.Red
                Console.WriteLine("Not installed")
                Console.ResetColor()
            End If
        Next

    End Sub

End Module
