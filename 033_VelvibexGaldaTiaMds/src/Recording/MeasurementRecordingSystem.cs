/*
 * Holds a recorder configuration in memory: its archives and its variables, read from and written
 * to an XML DataSet in the configuration folder. Load reads the archive rows before the variable
 * rows, because each variable finds its archive by Guid. A snapshot of the last loaded or saved
 * configuration, compared with a freshly built one, tells whether there are unsaved edits.
 * StartRecording opens the archives and connects each recorded variable to a thread-pool timer or
 * to its item's OnValue event, and both routes call MrsVariable.Sample. StopRecording removes
 * those connections and then closes the archives.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using Velvibex.GaldaTia.GpClientIntf;
using Velvibex.GaldaTia.Mds.Common;
using Velvibex.GaldaTia.Types;

namespace Velvibex.GaldaTia.Ms.Common
{
    /// <summary>Rights of the recorder editor.</summary>
    [Flags]
    public enum Rights : uint
    {
        RIGHT_MRS_WRITE = 1,
    }

    /// <summary>How an archive stores its records (written as RingBuffer, SplitArchive or SqlArchive).</summary>
    public enum StorageMode : byte
    {
        /// <summary>
        /// Sql and SQL_ARCHIVE are aliases of SqlArchive's value 2, so parsing any of the three
        /// names gives the same mode.
        /// </summary>
        RingBuffer = 0,
        SplitArchive = 1,
        SqlArchive = 2,
        Sql = 2,
        SQL_ARCHIVE = 2,
    }

    /// <summary>Synchronous: a value every SampleInterval; asynchronous: a value on every change.</summary>
    public enum SampleMode
    {
        Synchronous,
        Asynchronous,
    }

    /// <summary>How far a value must move before it is recorded again (asynchronous sampling).</summary>
    public enum HysteresisMode
    {
        None,
        Absolute,
        Percent,
    }

    /// <summary>One archived value.</summary>
    public class Record
    {
        public short Id { get; private set; }
        public DateTime TimeStamp { get; private set; }
        public double Value { get; private set; }
        public VariableFlags Flags { get; private set; }

        public Record(short id, DateTime timeStamp, double value, VariableFlags flags)
        {
            Id = id;
            TimeStamp = timeStamp;
            Value = value;
            Flags = flags;
        }
    }

    /// <summary>
    /// A recorder configuration (mrsConfig.xml in its folder): archives and the variables recorded into them. While
    /// recording, each variable's runtime item is watched and its values are written to its archive.
    /// </summary>
    public class MeasurementRecordingSystem : IDisposable
    {
        public const string CONFIG_NAME = "mrsConfig.xml";

        /// <summary>
        /// Used to check that variables exist and to fetch the runtime items while recording.
        /// </summary>
        readonly ApplicationIntf gp;
        readonly bool editMode;
        /// <summary>
        /// The configuration as last loaded or saved; HasChanged compares against it.
        /// </summary>
        DataSet savedConfig;
        readonly List<Timer> timers = new List<Timer>();
        /// <summary>
        /// The handler delegates are kept with their items so StopRecording can unsubscribe the
        /// same instances.
        /// </summary>
        readonly List<KeyValuePair<ValueItem, EventHandler>> subscriptions = new List<KeyValuePair<ValueItem, EventHandler>>();

        public List<ArchiveBase> Archives { get; private set; }
        public List<MrsVariable> Variables { get; private set; }
        public string ConfigPath { get; private set; }
        /// <summary>The folder relative archive paths start from (the configuration's folder).</summary>
        public string DataPath { get; private set; }
        public bool IsRecording { get; private set; }

        public MeasurementRecordingSystem(string path, ApplicationIntf gp, bool editMode)
        {
            this.gp = gp;
            this.editMode = editMode;
            ConfigPath = DataPath = path;
            Archives = new List<ArchiveBase>();
            Variables = new List<MrsVariable>();
            savedConfig = CreateConfig();
            // the project's SQL connection file sits beside the recorder's folder: ...\USER_DAT\SQL\GP.UDL
            string folder = path.TrimEnd('\\', '/');
            int separator = folder.LastIndexOfAny(new[] { '\\', '/' });
            string udl = folder.Substring(0, Math.Max(separator, 0)) + "\\USER_DAT\\SQL\\GP.UDL";
            // The connection string is static and shared by every SqlArchive; it is left untouched
            // when the file is missing.
            if (File.Exists(udl))
                SqlArchive.ConnectionString = "File Name = " + udl;
        }

        /// <summary>The recorder configuration of the folder, or an empty one when the folder has none yet.</summary>
        public static MeasurementRecordingSystem Load(string path, ApplicationIntf gp, bool editMode)
        {
            var mrs = new MeasurementRecordingSystem(path, gp, editMode);
            string file = Path.Combine(path, CONFIG_NAME);
            // A folder with no configuration file yields an empty recorder whose snapshot is also
            // empty, so HasChanged is false.
            if (!File.Exists(file))
                return mrs;
            DataSet config = GaldaTiaInterface.CreateMrsConfigDataSet();
            config.ReadXml(file);
            // Archives must be loaded first, because MrsVariable.FromRow looks each archive up in
            // mrs.Archives.
            foreach (DataRow row in config.Tables["ArchiveConfig"].Rows)
                mrs.Archives.Add(ArchiveBase.FromRow(mrs, row));
            foreach (DataRow row in config.Tables["MrsVariableConfig"].Rows)
                mrs.Variables.Add(MrsVariable.FromRow(mrs, row));
            // The snapshot is rebuilt from the loaded objects, not taken from the file, so a
            // freshly loaded configuration reports no change.
            mrs.savedConfig = mrs.CreateConfig();
            return mrs;
        }

        /// <summary>
        /// Path.Combine returns uri unchanged when it is already absolute.
        /// </summary>
        internal string FullPath(string uri) { return Path.Combine(DataPath, uri); }

        /// <summary>An archive path inside the data folder is kept relative to it.</summary>
        string RelativeUri(string uri)
        {
            // Example: DataPath "C:\P\MRS" and uri "C:\P\MRS\arch\a.dat" give "arch\a.dat"; the
            // prefix test ignores case.
            if (uri.StartsWith(DataPath, StringComparison.OrdinalIgnoreCase))
                return uri.Substring(DataPath.Length).TrimStart('\\', '/');
            return uri;
        }

        /// <summary>
        /// Common setup for every archive kind: it gets a new Guid, a relative data path and is
        /// appended to Archives.
        /// </summary>
        T AddArchive<T>(T archive, string name, string description, string dataUri, TimeSpan sampleInterval) where T : ArchiveBase
        {
            archive.Mrs = this;
            archive.Guid = Guid.NewGuid();
            archive.Name = name;
            archive.Description = description;
            archive.DataUri = RelativeUri(dataUri);
            archive.SampleInterval = sampleInterval;
            Archives.Add(archive);
            return archive;
        }

        public RingBufferArchive CreateRingBuffer(string name, string description, string dataUri, TimeSpan sampleInterval, long size)
        {
            return AddArchive(new RingBufferArchive { Size = size }, name, description, dataUri, sampleInterval);
        }

        public SplitArchive CreateSplitArchive(string name, string description, string dataUri, TimeSpan sampleInterval, TimeSpan splitInterval)
        {
            return AddArchive(new SplitArchive { SplitInterval = splitInterval }, name, description, dataUri, sampleInterval);
        }

        public SqlArchive CreateSqlArchive(string name, string description, string tableName, TimeSpan sampleInterval, string archivingPath)
        {
            var archive = AddArchive(new SqlArchive { ArchivingPath = archivingPath }, name, description, tableName, sampleInterval);
            // The table name is stored exactly as given, replacing the relative form AddArchive
            // made.
            archive.DataUri = tableName;
            return archive;
        }

        /// <summary>A new variable of the archive, with the next free id of that archive.</summary>
        public MrsVariable AddVariable(ArchiveBase archive, string varName, Type type)
        {
            // Ids are counted per archive, and gaps are not reused: ids {0,1,5} give 6, and an
            // archive with no variables starts at 0.
            var ids = Variables.Where(v => v.Archive == archive).Select(v => (int)v.IdInArchive).ToList();
            var variable = new MrsVariable
            {
                Mrs = this,
                Guid = Guid.NewGuid(),
                Archive = archive,
                IdInArchive = (short)(ids.Count == 0 ? 0 : ids.Max() + 1),
                VarName = varName,
                Name = varName,
                Type = type,
                SampleInterval = archive.SampleInterval,
            };
            Variables.Add(variable);
            return variable;
        }

        public void DeleteArchive(ArchiveBase archive)
        {
            // The archive's variables are removed with it, so no variable points at an archive
            // that is gone.
            Variables.RemoveAll(v => v.Archive == archive);
            Archives.Remove(archive);
        }

        public void RemoveVariable(MrsVariable variable)
        {
            Variables.Remove(variable);
        }

        /// <summary>Variables whose runtime variable does not exist (or whose name is not "group:name").</summary>
        public MrsVariable[] GetInvalidChannels()
        {
            return Variables.Where(v =>
            {
                // Example: "Plant:Temp" checks group "Plant" and name "Temp". "Temp", or a null
                // VarName, has no colon and counts as invalid without asking gp.
                int colon = (v.VarName ?? "").IndexOf(':');
                return colon < 0 || !gp.VariableExists(v.VarName.Substring(0, colon), v.VarName.Substring(colon + 1));
            }).ToArray();
        }

        public bool HasChanged
        {
            // Each call builds a complete configuration to compare with the snapshot.
            get { return !savedConfig.DeepEquals(CreateConfig()); }
        }

        /// <summary>
        /// When only is given, the result holds just that archive and its variables.
        /// </summary>
        internal DataSet CreateConfig(ArchiveBase only = null)
        {
            DataSet config = GaldaTiaInterface.CreateMrsConfigDataSet();
            foreach (var archive in Archives.Where(a => only == null || a == only))
                archive.ToRow(config.Tables["ArchiveConfig"]);
            foreach (var variable in Variables.Where(v => only == null || v.Archive == only))
                variable.ToRow(config.Tables["MrsVariableConfig"]);
            return config;
        }

        public void SaveCurrentConfig()
        {
            DataSet config = CreateConfig();
            config.WriteXml(Path.Combine(ConfigPath, CONFIG_NAME));
            // The snapshot is replaced only after WriteXml returns, so a failed write leaves
            // HasChanged true.
            savedConfig = config;
        }

        /// <summary>Opens the archives and records every variable with Record set.</summary>
        public void StartRecording()
        {
            if (IsRecording)
                return;
            // Calling again while recording does nothing, because of the check above.
            IsRecording = true;
            foreach (var archive in Archives)
                archive.Open();
            foreach (var variable in Variables.Where(v => v.Record))
            {
                // The callbacks capture this local and the item below.
                var v = variable;
                ValueItem item = gp.GetItemByNameGp(v.VarName);
                if (v.SampleMode == SampleMode.Asynchronous)
                {
                    EventHandler handler = (s, e) => v.Sample(item);
                    item.OnValue += handler;
                    subscriptions.Add(new KeyValuePair<ValueItem, EventHandler>(item, handler));
                }
                else
                    timers.Add(new Timer(state => v.Sample(item), null, TimeSpan.Zero, v.SampleInterval));
                // Set for both sampling modes.
                item.Mode = ItemMode.SubOnChange;
            }
        }

        public void StopRecording()
        {
            if (!IsRecording)
                return;
            // The sample sources are stopped before the archives are closed.
            foreach (var timer in timers)
                timer.Dispose();
            timers.Clear();
            foreach (var s in subscriptions)
                s.Key.OnValue -= s.Value;
            subscriptions.Clear();
            foreach (var archive in Archives)
                archive.Close();
            IsRecording = false;
        }

        public void Dispose()
        {
            // Does nothing when not recording.
            StopRecording();
        }

        internal static string Text(DataRow row, string column)
        {
            // DBNull becomes null, so callers can supply defaults with ??.
            return row.IsNull(column) ? null : (string)row[column];
        }

        internal static string Invariant(IFormattable value)
        {
            // Example: 1.5 is always written as "1.5", whatever the current culture's decimal
            // separator.
            return value.ToString(null, CultureInfo.InvariantCulture);
        }
    }
}
