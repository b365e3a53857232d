/*
 * Exports manual-operation events to xlsx, csv or XML files, with one column for each public
 * property of ManOpEvent, found once by reflection. Each export method creates the target
 * directory if needed, writes a header from the property names, loads the events through
 * LoadManOps, writes one row per event through a row helper and then saves. LoadManOps either
 * queries by date range or, for a Prid other than 0, collects the operations of that batch's
 * units. LanguageID is passed to the database object on each load, so set it before exporting.
 */
using System;
using System.Collections;
using System.Collections.ObjectModel;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Reflection;
using Microsoft.VisualBasic;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.DataBase.BatchReport;
using SeldaRio.BatchXpert.DataBase.ManualOperations;
using SeldaRio.Logging;
using SeldaRio.Strings;

namespace BxExportHistoricData
{
    public class ManOpExporter
    {
        private Logger Log;
        private int _LanguageID;
        /// <summary>
        /// The header and every row writer share this array, so column i always holds property i.
        /// GetProperties does not promise declaration order, so column order is fixed by this one
        /// call, not by the class source.
        /// </summary>
        private static PropertyInfo[] Props = typeof(ManOpEvent).GetProperties();

        public ManOpExporter()
        {
            Log = new Logger("ManOpExporter");
            LanguageID = 0;
        }

        public int LanguageID
        {
            get
            {
                return _LanguageID;
            }

            set
            {
                _LanguageID = value;
            }
        }

        public void ExportAsXlsx(string sql, FileInfo filename, DateTime fromDate, DateTime toDate, int Prid)
        {
            Log.Info("Exporting to 'xlsx' (Open Office Spread Sheet) or (Excel) file");
            // Only the immediate parent folder is checked; DirectoryInfo.Create also builds any
            // missing ancestors.
            if (!filename.Directory.Exists)
            {
                Log.Info("Export Directory '{0}' does not exist. Creating directory ", filename.Directory.FullName);
                filename.Directory.Create();
            }

            Log.Info("Creating excel file '{0}'", filename.FullName);
            // EPPlus does not write anything until SaveAs at the end replaces the file.
            var Xllspkg = new OfficeOpenXml.ExcelPackage();

            var ManOpSheet = Xllspkg.Workbook.Worksheets.Add("Manual Operations");
            // Here we write the Header of the File

            Log.Debug("Writing Header");
            for (int i = 0, loopTo = Props.Length - 1; i <= loopTo; i++)
            {
                // EPPlus cells are 1-based, so property 0 goes to row 1, column 1, and data rows
                // start at row 2.
                ManOpSheet.Cells[1, i + 1].Value = Props[i].Name;
                // Matches the DateTime type exactly. The format is set on the whole column, so
                // date cells written later show date and time rather than a raw serial number.
                if (Props[i].PropertyType == typeof(DateTime))
                {
                    ManOpSheet.Column(i + 1).Style.Numberformat.Format = "dd/mm/yyyy hh:mm:ss";
                }
            }

            Log.Info("Loading Manual Operations");

            int currRow = 2;
            // Comes back as an object holding either a read-only collection or a list. The foreach
            // casts it to IEnumerable and each item to ManOpEvent.
            object ManOps = LoadManOps(sql, fromDate, toDate, Prid);

            Log.Info("Writing ManOps to file");
            foreach (ManOpEvent ManOp in (IEnumerable)ManOps)
            {
                WriteManOpToExcel(ManOpSheet, ManOp, currRow);
                currRow += 1;
            }

            Log.Info("Saving Workbook");
            Xllspkg.SaveAs(filename);
        }

        private void WriteManOpToExcel(OfficeOpenXml.ExcelWorksheet worksheet, ManOpEvent ManOp, int Row)
        {
            for (int i = 0, loopTo = Props.Length - 1; i <= loopTo; i++)
            {
                // Stores each property's value object as it is, so EPPlus keeps numbers and dates
                // as typed cells rather than text.
                worksheet.Cells[Row, i + 1].Value = Props[i].GetValue(ManOp, null);
            }
        }

        public void ExportAsCsv(string sql, FileInfo filename, DateTime fromDate, DateTime toDate, int Prid)
        {
            Log.Info("Exporting to 'csv' (comma separated) file");
            if (!filename.Directory.Exists)
            {
                Log.Info("Export Directory '{0}' does not exist. Creating directory ", filename.Directory.FullName);
                filename.Directory.Create();
            }

            Log.Info("Creating excel file '{0}'", filename.FullName);

            // Columns added by name alone are string columns, so every property value is stored as
            // text.
            var ManOpSheet = new DataTable() { TableName = "ManualOperation" };
            // Here we write the Header of the File

            Log.Debug("Writing Header");
            for (int i = 0, loopTo = Props.Length - 1; i <= loopTo; i++)
            {
                ManOpSheet.Columns.Add(Props[i].Name);
            }

            Log.Info("Loading Manual Operations");

            object ManOps = LoadManOps(sql, fromDate, toDate, Prid);

            Log.Info("Writing ManOps to file");
            foreach (ManOpEvent ManOp in (IEnumerable)ManOps)
                WriteManOpToDataTable(ManOpSheet, ManOp);

            Log.Info("Saving to Disk");
            var csw = new CSVStringWriter();
            csw.QuoteStringFields = true;
            // Appending is off, so any existing file is overwritten with the full CSV text built
            // in memory.
            Microsoft.VisualBasic.FileIO.FileSystem.WriteAllText(filename.FullName, csw.toString(ManOpSheet), false);
        }

        private void WriteManOpToDataTable(DataTable dt, ManOpEvent ManOp)
        {
            // Values are set by index, which relies on the columns having been added in Props
            // order.
            DataRow row = dt.NewRow();
            for (int i = 0, loopTo = Props.Length - 1; i <= loopTo; i++)
            {
                row[i] = Props[i].GetValue(ManOp, null);
            }

            dt.Rows.Add(row);
        }

        public void ExportAsXml(string sql, FileInfo filename, DateTime fromDate, DateTime toDate, int Prid)
        {
            Log.Info("Exporting to 'xml' (Extensible markup language with DataTable Schema) file");
            if (!filename.Directory.Exists)
            {
                Log.Info("Export Directory '{0}' does not exist. Creating directory ", filename.Directory.FullName);
                filename.Directory.Create();
            }

            Log.Info("Creating excel file '{0}'", filename.FullName);
            // DataTable.WriteXml needs TableName to be set, and the name also becomes the element
            // written for each row.
            var ManOpSheet = new DataTable() { TableName = "ManualOperation" };
            // Here we write the Header of the File

            Log.Debug("Writing Header");
            for (int i = 0, loopTo = Props.Length - 1; i <= loopTo; i++)
            {
                ManOpSheet.Columns.Add(Props[i].Name);
            }

            Log.Info("Loading Manual Operations");
            object ManOps = LoadManOps(sql, fromDate, toDate, Prid);

            Log.Info("Writing ManOps to file");
            foreach (ManOpEvent ManOp in (IEnumerable)ManOps)
                WriteManOpToDataTable(ManOpSheet, ManOp);

            Log.Info("Saving to Disk");
            ManOpSheet.WriteXml(filename.FullName);
        }

        /// <summary>
        /// Prid 0 selects the date-range query; any other Prid loads that batch and ignores
        /// fromDate and toDate. For example, Prid 1234 returns the manual operations of batch
        /// 1234's units, one unit after another.
        /// </summary>
        private object LoadManOps(string sql, DateTime fromDate, DateTime toDate, int Prid)
        {
            object ReturnValue;
            // Both branches use this connection, with LanguageID cast to the library's language
            // enum.
            var bde = new BDE(sql) { LanguageID = (EnumLanguageID)LanguageID };
            if (Prid == 0)
            {
                Log.Debug("Setting up ManOp Reader");
                var mopReader = new ManOpReader(bde);
                Log.Debug("Setting up ManOp Filter");
                var fltr = new ManOpFilterOption();
                fltr.fromDate = fromDate;
                fltr.toDate = toDate;
                Log.Debug("Loading Manual Operations from Server");
                ReadOnlyCollection<ManOpEvent> ManOps = mopReader.GetManOpEvents(fltr);
                Log.Debug("Found {0} Manual Operations", ManOps.Count);
                ReturnValue = ManOps;
            }
            else
            {
                Log.Debug("Loading ManOps by Prid {0}", Prid);
                Batch batch = Batch.GetBatch(bde, Prid);

                var ManOps = new List<ManOpEvent>();
                // A batch without units gives an empty list, so the export gets no data rows.
                foreach (var u in batch.Units)
                    ManOps.AddRange(u.ManualOperations);
                Log.Debug("Found {0} Manual Operations", ManOps.Count);
                ReturnValue = ManOps;
            }

            return ReturnValue;
        }
    }
}
