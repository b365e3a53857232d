/*
 * Entry point of the export tool: it prints a banner, sets up logging, reads the parsed options
 * and runs the manual-operation exporter for the requested format. The first read of
 * CmdArguments.Instance parses the command line, and that read comes after the trace listeners are
 * added. The language choice goes both to the exporter and to the thread's UI culture before any
 * export runs. Any exception sets exit code -1, and the finally block ends the process with
 * Environment.Exit and the current ExitCode.
 */
using System;
using System.Diagnostics;
using System.Globalization;
using System.Threading;
using BxExportHistoricData.My;
using SeldaRio.BatchXpert.Configuration;
using SeldaRio.BatchXpert.DataBase.ManualOperations;
using System.Runtime.CompilerServices;
using Microsoft.VisualBasic;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.CommandLine;
using SeldaRio.Logging;
using SeldaRio.Strings;

namespace BxExportHistoricData
{
    internal static class MainModule
    {
        [STAThread()]
        public static void Main()
        {
            try
            {
                Console.WriteLine("BatchXpert Tool for exporting Historical Data to different file formats");
                Console.WriteLine(My.MyProject.Application.Info.Version.ToString());
                Console.WriteLine(My.MyProject.Application.Info.Copyright.ToString());
                Console.WriteLine();
                LogManager.SetUpDefaultListeners();
                
                Trace.Listeners.Add(new ColoredConsoleTraceListener());

                // This first access to Instance runs the command-line parse, so a parse failure
                // surfaces here as an exception.
                CmdArguments.ExportTypeEnum ExportType = CmdArguments.Instance.ExportType.Value;
                switch (ExportType)
                {
                    case CmdArguments.ExportTypeEnum.ManOp:
                        {
                            // Only the first format present among xlsx, csv and xml is written, in
                            // that priority. If none of them is given, nothing is exported and
                            // "Done" is still printed.
                            var Exporter = new ManOpExporter() { LanguageID = CmdArguments.Instance.LangID.Value };
                            SetBatchXpertLanguage(CmdArguments.Instance.LangID.Value);
                            // Here we export the Manual Operations
                            if (CmdArguments.Instance.xlsx.wasPresent)
                            {
                                // Open Spreadsheet Exporter
                                Exporter.ExportAsXlsx(CmdArguments.Instance.Sql.Value.ToString(), CmdArguments.Instance.xlsx.Value, CmdArguments.Instance.fromDate.Value, CmdArguments.Instance.toDate.Value, CmdArguments.Instance.Prid.Value);
                            }
                            else if (CmdArguments.Instance.csv.wasPresent)
                            {
                                // Comma separated list format
                                Exporter.ExportAsCsv(CmdArguments.Instance.Sql.Value.ToString(), CmdArguments.Instance.csv.Value, CmdArguments.Instance.fromDate.Value, CmdArguments.Instance.toDate.Value, CmdArguments.Instance.Prid.Value);
                            }
                            else if (CmdArguments.Instance.xml.wasPresent)
                            {
                                Exporter.ExportAsXml(CmdArguments.Instance.Sql.Value.ToString(), CmdArguments.Instance.xml.Value, CmdArguments.Instance.fromDate.Value, CmdArguments.Instance.toDate.Value, CmdArguments.Instance.Prid.Value);
                            }
                        }

                        break;
                }

                Console.WriteLine("Done");
            }
            catch (Exception ex)
            {
                // Setting ExitCode before the finally block lets Environment.Exit report the
                // failure to the calling shell or script.
                Environment.ExitCode = -1;
                CommandLineTools.WriteExceptionToConsole(ex);
                LogManager.DefLogger.Error(ex);
            }
            finally
            {
                // Waits for a key only under a debugger so the console stays open; normal runs
                // exit at once.
                if (Debugger.IsAttached)
                    Console.ReadKey();
                // Exits with 0 unless the catch block set -1.
                Environment.Exit(Environment.ExitCode);
            }
        }

        /// <summary>
        /// Changes only the UI culture, so resource lookups follow the chosen language while the
        /// thread's formatting culture stays as it was. A value of 1 or 2 picks SystemLanguage1 or
        /// SystemLanguage2, and any other value falls back to SystemLanguage0. A culture name that
        /// CultureInfo does not recognise throws here, and Main catches it.
        /// </summary>
        private static void SetBatchXpertLanguage(int LangID)
        {
            switch (LangID)
            {
                case 1:
                    {
                        Thread.CurrentThread.CurrentUICulture = new CultureInfo(GeneralBatchXpertSettings.Instance.SystemLanguage1);
                        break;
                    }

                case 2:
                    {
                        Thread.CurrentThread.CurrentUICulture = new CultureInfo(GeneralBatchXpertSettings.Instance.SystemLanguage2);
                        break;
                    }

                default:
                    {
                        Thread.CurrentThread.CurrentUICulture = new CultureInfo(GeneralBatchXpertSettings.Instance.SystemLanguage0);
                        break;
                    }
            }
        }
    }
}
