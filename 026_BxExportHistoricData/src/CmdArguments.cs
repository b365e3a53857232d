/*
 * Declares the tool's command-line options and fills them from the process arguments when the
 * single shared instance is built. The static field creates that instance the first time the class
 * is used, so the first read of Instance is what triggers parsing. Callers then read each option
 * through Value or wasPresent. If parsing throws an ArgumentException, the help text is printed
 * and the exception is rethrown.
 */
using System.Runtime.CompilerServices;
using BxExportHistoricData.My;
using Microsoft.VisualBasic;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.CommandLine;
using System;
using System.Linq;

namespace BxExportHistoricData
{
    public class CmdArguments
    {
        public enum ExportTypeEnum
        {
            ManOp
        }

        public EnumCmdArgument<ExportTypeEnum> ExportType;
        public FileNameCmdArgument xlsx;
        public FileNameCmdArgument csv;
        public FileNameCmdArgument xml;
        public IntegerCmdArguement Prid;
        public DateCmdArgument fromDate;
        public DateCmdArgument toDate;
        public SqlConnectionStringCmdArgument Sql;
        public IntegerCmdArguement LangID;

        /// <summary>
        /// Built during static initialization, so an exception from the constructor reaches the
        /// first reader of Instance wrapped in a TypeInitializationException, and later uses of the
        /// class fail the same way.
        /// </summary>
        private static CmdArguments _Instance = new CmdArguments();

        public static CmdArguments Instance
        {
            get
            {
                return _Instance;
            }
        }

        public CmdArguments()
        {
            {
                // withBlock is simply this; every field is created and described here before any
                // of them is handed to the parser below.
                var withBlock = this;
                withBlock.ExportType = new EnumCmdArgument<ExportTypeEnum>("Type");
                // Only the export type is marked as required here; no other option sets
                // isOptional.
                withBlock.ExportType.isOptional = false;
                withBlock.ExportType.Description = "Defines which Historical data to be exported. The data format that will be exported can be defined by the other properties";
                withBlock.xlsx = new FileNameCmdArgument("xlsx");
                withBlock.xlsx.Aliases = new[] { "xls", "excel" };
                withBlock.xlsx.Description = "Export directly to native excel files";
                withBlock.csv = new FileNameCmdArgument("csv");
                withBlock.csv.Description = "Export Coma separated files. Files will be separated by 'semicolons'";
                withBlock.xml = new FileNameCmdArgument("xml");
                withBlock.xml.Description = "to an XML schema of an corresponding Datatable";
                // The default Prid of 0 makes the exporter ignore batches and filter by the date
                // range instead.
                withBlock.Prid = new IntegerCmdArguement("Prid", 0);
                withBlock.Prid.Description = "Export all Manual Operations related to an specific PRID, meaning an specific batch";
                // Both date defaults are read from the clock when the instance is built. Without
                // from and to, the window runs from 90 days before start-up to one hour after it.
                withBlock.fromDate = new DateCmdArgument("from", DateAndTime.Now.Subtract(TimeSpan.FromDays(90)));
                withBlock.fromDate.Description = "Export all Manual Operations in the given time range";
                withBlock.toDate = new DateCmdArgument("to", DateAndTime.Now.Add(TimeSpan.FromHours(1)));
                withBlock.toDate.Description = "Export all Manual Operations in the given time range";
                withBlock.Sql = new SqlConnectionStringCmdArgument("sql", BDE.DefaultSQLConnectionString);
                withBlock.Sql.Description = "The sql connection string to be used to connect to the BDE database. If not defined, the default BDE connection is being used";
                // The language switch in MainModule handles 1 and 2 explicitly and maps any other
                // value, including the default 0, to system language 0.
                withBlock.LangID = new IntegerCmdArguement("LangID", 0, 0, 2);
                withBlock.LangID.Description = "The BatchXpert Language id in which the data be exportetd";
            }

            // Create the command Line Parser
            var parser = new CommandLineParser();
            // Every argument must be added to the parser before the arguments are parsed, or it
            // is never filled from the command line.
            try
            {
                // Add the Cmdline Arguments to the Parser
                parser.Arguments.Add(ExportType);
                parser.Arguments.Add(xlsx);
                parser.Arguments.Add(csv);
                parser.Arguments.Add(xml);
                parser.Arguments.Add(Prid);
                parser.Arguments.Add(fromDate);
                parser.Arguments.Add(toDate);
                parser.Arguments.Add(Sql);
                parser.Arguments.Add(LangID);
                // The arguments as the runtime split them: Mono rebuilds Environment.CommandLine
                // from them and quotes a value with spaces as a whole, which the raw-line parsing
                // cannot split.
                parser.Parse(System.Environment.GetCommandLineArgs().Skip(1));
            }
            catch (ArgumentException ex)
            {
                // Print Help in Case an Argument is Missing, and display missing Argument
                parser.PrintHelp();
                // Rethrown after the help text so Main's handler still sets exit code -1 and logs
                // the error.
                throw;
            }
        }
    }
}
