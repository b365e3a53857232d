using System;
using System.Data;
using Velvibex.GaldaTia.GpClientIntf;

namespace Velvibex.GaldaTia.Mds.Common
{
    /// <summary>
    /// What the measurement modules share about the running system: the connection to the runtime, the OLE DB
    /// connection string of the SQL archives (from the project's GP.UDL) and the schema of the recorder
    /// configuration (mrsConfig.xml and the header of every .gdf archive).
    /// </summary>
    public static class GaldaTiaInterface
    {
        public static ApplicationIntf CurrentInstance { get; set; }

        /// <summary>"File Name = ...\GP.UDL", or null when the project has no SQL connection.</summary>
        public static string DbConnectionString { get; set; }

        public static readonly string[] ArchiveColumns = { "Guid", "Name", "Description", "StorageMode", "DataUri", "SampleInterval", "Size", "SplitInterval", "ArchivingPath", "LastArchived" };
        public static readonly string[] VariableColumns = { "Guid", "ArchiveGuid", "IdInArchive", "Name", "VarName", "Type", "Unit", "MinDisplayValue", "MaxDisplayValue",
            "DisplayColor", "SampleMode", "SampleInterval", "Record", "Hysteresis", "HysteresisMode", "Optimize", "PreprocessingExpression" };

        /// <summary>
        /// An empty recorder configuration: tables ArchiveConfig and MrsVariableConfig, every column text (the
        /// readers parse what they need).
        /// </summary>
        public static DataSet CreateMrsConfigDataSet()
        {
            var set = new DataSet("MrsConfig");
            var archives = set.Tables.Add("ArchiveConfig");
            foreach (var c in ArchiveColumns) archives.Columns.Add(c, typeof(string));
            var variables = set.Tables.Add("MrsVariableConfig");
            foreach (var c in VariableColumns) variables.Columns.Add(c, typeof(string));
            return set;
        }
    }
}
