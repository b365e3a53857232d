/*
 * Checks from the command line whether an S7 PLC can be reached over TCP. Main registers the
 * address, slot and rack arguments with a parser and parses the process command line. It copies
 * the values into an S7Connection's settings, then connects and disconnects once. The result is
 * shown on the console and returned as the exit code: 0 on success, 1 when parsing throws
 * ArgumentNullException, and -1 for a failed connect or any other exception.
 */
using System;
using System.Diagnostics;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using SeldaRio.CommandLine;
using SeldaRio.PLC.S7;
using SeldaRio.PLC.S7.Settings;

namespace ConnectionTesterCmd
{
    internal static class Module1
    {
        [STAThread]
        public static void Main()
        {
            try
            {
                // Erstellt folgendes Commandozeile
                // ConnectionTester /S7="10.133.12.12" /Rack=0 /Slot=2
                SeldaRio.CommandLine.CommandLineTools.WriteApplicationHeaderToConsole();
                // Only the address is flagged as required; Slot and Rack are added without that
                // flag.
                var s7Ip = new StringCmdArgument("S7") { isOptional = false };
                var slot = new IntegerCmdArguement("Slot");
                var rack = new StringCmdArgument("Rack");
                var parser = new CommandLineParser();
                parser.Arguments.Add(s7Ip);
                parser.Arguments.Add(slot);
                parser.Arguments.Add(rack);
                try
                {
                    // Environment.CommandLine is the whole raw command line, including the program
                    // path, passed as one string rather than as the args array.
                    parser.Parse(Environment.CommandLine);
                }
                // Falsche Kommandozeilenargumente
                catch (ArgumentNullException ex)
                {
                    // Only ArgumentNullException is handled here; any other parse exception
                    // reaches the outer handler, which prints it and exits with -1.
                    ProjectData.SetProjectError(ex);
                    ArgumentNullException commandLineEx = ex;
                    {
                        var withBlock2 = Console.Out;
                        withBlock2.WriteLine("Missing Command line argument");
                        withBlock2.WriteLine();
                        parser.PrintHelp();
                        // Waiting for a key only under a debugger keeps the console open for
                        // inspection, while normal runs exit at once.
                        if (Debugger.IsAttached)
                            Console.ReadKey();
                        Environment.Exit(1);
                    }

                    ProjectData.ClearProjectError();
                }

                var connection = new S7Connection();
                connection.Settings.ConnectionType = S7ConnectionSettings.EnumConnectionType.TCP;
                connection.Settings.TCPSettings.Address = s7Ip.Value;
                connection.Settings.CpuSlot = slot.Value;
                // Rack is read as a string and converted here, outside the connect try block, so a
                // value such as "x" fails in the outer handler with exit code -1.
                connection.Settings.CpuRack = Conversions.ToInteger(rack.Value);
                try
                {
                    connection.Connect();
                    Console.WriteLine("Successfully connected to PLC");
                    // The connection is closed right away because it only proves the PLC is
                    // reachable.
                    connection.Disconnect();
                    if (Debugger.IsAttached)
                        Console.ReadKey();
                    Environment.Exit(0);
                }
                catch (Exception ex)
                {
                    ProjectData.SetProjectError(ex);
                    Exception s7ConnectException = ex;
                    Console.WriteLine("Failed to connect to PLC");
                    CommandLineTools.WriteExceptionToConsole(s7ConnectException);
                    if (Debugger.IsAttached)
                        Console.ReadKey();
                    Environment.Exit(-1);
                    ProjectData.ClearProjectError();
                }
            }
            catch (Exception ex)
            {
                ProjectData.SetProjectError(ex);
                Exception ex1 = ex;
                CommandLineTools.WriteExceptionToConsole(ex1);
                if (Debugger.IsAttached)
                    Console.ReadKey();
                Environment.Exit(-1);
                ProjectData.ClearProjectError();
            }
        }
    }
}
