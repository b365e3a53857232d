using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Data.Common;
using System.Data.OleDb;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;

namespace Velvibex.GaldaTia.Ms.Common
{
    /// <summary>An archive of the recorder: where and how its variables' values are stored.</summary>
    public abstract class ArchiveBase
    {
        internal MeasurementRecordingSystem Mrs;
        string name;
        protected readonly object writeLock = new object();

        [Browsable(false)]
        public Guid Guid { get; internal set; }

        public string Name
        {
            get { return name; }
            set
            {
                name = value;
                if (NameChanged != null) NameChanged(this, EventArgs.Empty);
            }
        }

        public string Description { get; set; }
        [ReadOnly(true)]
        public abstract StorageMode StorageMode { get; }
        /// <summary>The archive file (relative to the recorder's folder) or, for a SQL archive, the table.</summary>
        [ReadOnly(true)]
        public string DataUri { get; internal set; }
        /// <summary>The sample interval new variables of this archive start with.</summary>
        public TimeSpan SampleInterval { get; set; }

        public event EventHandler NameChanged;

        public override string ToString() { return Name; }

        /// <summary>Removes every record of the archive.</summary>
        public abstract void EmptyArchive();
        internal abstract void Open();
        internal abstract void Close();
        internal abstract void Write(MrsVariable variable, object value, DateTime utc, VariableFlags flags);

        protected IEnumerable<MrsVariable> OwnVariables { get { return Mrs.Variables.Where(v => v.Archive == this); } }

        /// <summary>Written as RingBuffer, SplitArchive or SqlArchive (the names the display reads).</summary>
        internal static string ModeText(StorageMode mode)
        {
            return mode == StorageMode.RingBuffer ? "RingBuffer" : mode == StorageMode.SplitArchive ? "SplitArchive" : "SqlArchive";
        }

        internal virtual void ToRow(DataTable table)
        {
            table.Rows.Add(Guid.ToString(), Name, Description, ModeText(StorageMode), DataUri, SampleInterval.ToString("c", CultureInfo.InvariantCulture));
        }

        internal static ArchiveBase FromRow(MeasurementRecordingSystem mrs, DataRow row)
        {
            Func<string, string> t = c => MeasurementRecordingSystem.Text(row, c);
            ArchiveBase archive;
            switch (t("StorageMode"))
            {
                case "RingBuffer": archive = new RingBufferArchive { Size = long.Parse(t("Size"), CultureInfo.InvariantCulture) }; break;
                case "SplitArchive": archive = new SplitArchive { SplitInterval = TimeSpan.Parse(t("SplitInterval"), CultureInfo.InvariantCulture) }; break;
                case "SqlArchive":
                    archive = new SqlArchive
                    {
                        ArchivingPath = t("ArchivingPath"),
                        LastArchived = t("LastArchived") == null ? DateTime.MinValue : DateTime.Parse(t("LastArchived"), CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind),
                    };
                    break;
                default: throw new InvalidDataException("Unknown storage mode: " + t("StorageMode"));
            }
            archive.Mrs = mrs;
            archive.Guid = new Guid(t("Guid"));
            archive.name = t("Name");
            archive.Description = t("Description");
            archive.DataUri = t("DataUri");
            archive.SampleInterval = TimeSpan.Parse(t("SampleInterval") ?? "00:00:01", CultureInfo.InvariantCulture);
            return archive;
        }

        /// <summary>
        /// The 8-byte value slot of a record: a double, an int in bytes 4-7, a bool in byte 7.
        /// </summary>
        internal static void WriteSlot(BinaryWriter w, Type type, object value, VariableFlags flags)
        {
            bool valid = flags.IsValidValue() && value != null;
            if (type == typeof(int))
            {
                w.Write(0);
                w.Write(valid ? Convert.ToInt32(value, CultureInfo.InvariantCulture) : 0);
            }
            else if (type == typeof(bool))
            {
                w.Write(new byte[7]);
                w.Write(valid && Convert.ToBoolean(value, CultureInfo.InvariantCulture));
            }
            else
                w.Write(valid ? Convert.ToDouble(value, CultureInfo.InvariantCulture) : 0.0);
        }
    }

    /// <summary>
    /// An archive in .gdf files: a text line "GDF 1 &lt;xml length&gt; &lt;header length&gt; &lt;pointer&gt;", the
    /// archive's configuration as DataSet XML, zeros up to 1 MiB, then 19-byte records (Int16 id, Int64
    /// DateTime.ToBinary in UTC, 8-byte value slot, flag byte).
    /// </summary>
    public abstract class GdfArchive : ArchiveBase
    {
        public const int HeaderLength = 1048576;
        public const int RecordLength = 19;
        const int PointerWidth = 20;
        protected FileStream fs;
        protected long pointerOffset;

        protected string FilePath { get { return Mrs.FullPath(DataUri); } }

        /// <summary>Writes the header (keeping the records after it) with the given oldest-record pointer.</summary>
        protected void WriteHeader(FileStream stream, long pointer)
        {
            var xml = new MemoryStream();
            Mrs.CreateConfig(this).WriteXml(xml);
            byte[] xmlBytes = xml.ToArray();
            string prefix = String.Format(CultureInfo.InvariantCulture, "GDF 1 {0} {1} ", xmlBytes.Length, HeaderLength);
            byte[] line = Encoding.UTF8.GetBytes(prefix + pointer.ToString(CultureInfo.InvariantCulture).PadRight(PointerWidth) + "\r\n");
            if (line.Length + xmlBytes.Length > HeaderLength)
                throw new InvalidOperationException("The archive's configuration does not fit into its header.");
            var header = new byte[HeaderLength];
            Array.Copy(line, header, line.Length);
            Array.Copy(xmlBytes, 0, header, line.Length, xmlBytes.Length);
            stream.Position = 0;
            stream.Write(header, 0, header.Length);
            stream.Flush();
            pointerOffset = Encoding.UTF8.GetByteCount(prefix);
        }

        protected void WritePointer(long pointer)
        {
            fs.Position = pointerOffset;
            byte[] text = Encoding.ASCII.GetBytes(pointer.ToString(CultureInfo.InvariantCulture).PadRight(PointerWidth));
            fs.Write(text, 0, text.Length);
        }

        /// <summary>The pointer stored in the header of an existing file.</summary>
        protected static long ReadPointer(FileStream stream)
        {
            var bytes = new byte[100];
            stream.Position = 0;
            stream.Read(bytes, 0, bytes.Length);
            string[] parts = Encoding.UTF8.GetString(bytes).Split(new[] { ' ', '\r', '\n' }, StringSplitOptions.RemoveEmptyEntries);
            return long.Parse(parts[4], CultureInfo.InvariantCulture);
        }

        protected static byte[] Encode(MrsVariable variable, object value, DateTime utc, VariableFlags flags)
        {
            var ms = new MemoryStream(RecordLength);
            using (var w = new BinaryWriter(ms))
            {
                w.Write(variable.IdInArchive);
                w.Write(DateTime.SpecifyKind(utc, DateTimeKind.Utc).ToBinary());
                WriteSlot(w, variable.Type, value, flags);
                w.Write((byte)flags);
            }
            return ms.ToArray();
        }

        protected FileStream OpenFile(string path)
        {
            return new FileStream(path, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.Read | FileShare.Delete);
        }

        internal override void Close()
        {
            lock (writeLock)
            {
                if (fs != null) fs.Dispose();
                fs = null;
            }
        }
    }

    /// <summary>
    /// One .gdf file of a fixed size: once full, each new record overwrites the oldest, whose position the header's
    /// pointer keeps (the header length while the file has never wrapped).
    /// </summary>
    public class RingBufferArchive : GdfArchive
    {
        public override StorageMode StorageMode { get { return StorageMode.RingBuffer; } }
        /// <summary>Size of the file in bytes, header included.</summary>
        public long Size { get; set; }
        long pointer;

        internal override void ToRow(DataTable table)
        {
            base.ToRow(table);
            table.Rows[table.Rows.Count - 1]["Size"] = Size.ToString(CultureInfo.InvariantCulture);
        }

        internal override void Open()
        {
            lock (writeLock)
            {
                Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(FilePath)));
                fs = OpenFile(FilePath);
                pointer = fs.Length >= HeaderLength ? ReadPointer(fs) : HeaderLength;
                WriteHeader(fs, pointer);
            }
        }

        internal override void Write(MrsVariable variable, object value, DateTime utc, VariableFlags flags)
        {
            byte[] record = Encode(variable, value, utc, flags);
            lock (writeLock)
            {
                if (fs == null) return;
                if (pointer == HeaderLength && fs.Length + RecordLength <= Size)
                {
                    fs.Position = fs.Length - (fs.Length - HeaderLength) % RecordLength;
                    fs.Write(record, 0, record.Length);
                }
                else
                {
                    // full: overwrite the oldest record and move the pointer on, back to the start past the end
                    fs.Position = pointer;
                    fs.Write(record, 0, record.Length);
                    pointer += RecordLength;
                    if (pointer + RecordLength > fs.Length)
                        pointer = HeaderLength;
                    WritePointer(pointer);
                }
                fs.Flush();
            }
        }

        public override void EmptyArchive()
        {
            lock (writeLock)
            {
                bool open = fs != null;
                if (!open) fs = OpenFile(FilePath);
                fs.SetLength(0);
                pointer = HeaderLength;
                WriteHeader(fs, pointer);
                if (!open) { fs.Dispose(); fs = null; }
            }
        }
    }

    /// <summary>
    /// An archive split into files: the active file "&lt;name&gt;.gdf" and closed parts
    /// "&lt;name&gt;_&lt;first&gt;_&lt;last&gt;.gdf" (UTC, yyyy-MM-dd HH.mm.ss). A part is closed once the active file spans
    /// SplitInterval.
    /// </summary>
    public class SplitArchive : GdfArchive
    {
        const string FILE_DATETIME_FORMAT = "yyyy-MM-dd HH.mm.ss";
        public override StorageMode StorageMode { get { return StorageMode.SplitArchive; } }
        public TimeSpan SplitInterval { get; set; }
        DateTime? first, last;

        internal override void ToRow(DataTable table)
        {
            base.ToRow(table);
            table.Rows[table.Rows.Count - 1]["SplitInterval"] = SplitInterval.ToString("c", CultureInfo.InvariantCulture);
        }

        internal override void Open()
        {
            lock (writeLock)
            {
                Directory.CreateDirectory(Path.GetDirectoryName(Path.GetFullPath(FilePath)));
                fs = OpenFile(FilePath);
                first = last = null;
                if (fs.Length >= HeaderLength + RecordLength)
                {
                    first = RecordTime(HeaderLength);
                    last = RecordTime(fs.Length - RecordLength - (fs.Length - HeaderLength) % RecordLength);
                }
                WriteHeader(fs, HeaderLength);
            }
        }

        DateTime RecordTime(long position)
        {
            var bytes = new byte[8];
            fs.Position = position + 2;
            fs.Read(bytes, 0, 8);
            return DateTime.FromBinary(BitConverter.ToInt64(bytes, 0)).ToUniversalTime();
        }

        internal override void Write(MrsVariable variable, object value, DateTime utc, VariableFlags flags)
        {
            byte[] record = Encode(variable, value, utc, flags);
            lock (writeLock)
            {
                if (fs == null) return;
                if (first.HasValue && utc - first.Value >= SplitInterval)
                    ClosePart();
                fs.Position = fs.Length - (fs.Length - HeaderLength) % RecordLength;
                fs.Write(record, 0, record.Length);
                fs.Flush();
                if (!first.HasValue) first = utc;
                last = utc;
            }
        }

        /// <summary>Renames the active file after its first and last record and starts a new one.</summary>
        void ClosePart()
        {
            fs.Dispose();
            string path = Path.GetFullPath(FilePath);
            string part = Path.Combine(Path.GetDirectoryName(path), Path.GetFileNameWithoutExtension(path) + "_"
                + first.Value.ToString(FILE_DATETIME_FORMAT, CultureInfo.InvariantCulture) + "_"
                + last.Value.ToString(FILE_DATETIME_FORMAT, CultureInfo.InvariantCulture) + ".gdf");
            File.Move(path, part);
            fs = OpenFile(path);
            WriteHeader(fs, HeaderLength);
            first = last = null;
        }

        public override void EmptyArchive()
        {
            lock (writeLock)
            {
                string path = Path.GetFullPath(FilePath);
                string stem = Path.GetFileNameWithoutExtension(path);
                foreach (var file in Directory.GetFiles(Path.GetDirectoryName(path), stem + "_*.gdf"))
                    File.Delete(file);
                bool open = fs != null;
                if (!open) fs = OpenFile(path);
                fs.SetLength(0);
                WriteHeader(fs, HeaderLength);
                first = last = null;
                if (!open) { fs.Dispose(); fs = null; }
            }
        }
    }

    /// <summary>
    /// An archive in a SQL Server table (CHANNEL_ID_IN_ARCHIVE, TIMESTAMP, value, FLAGS) reached through OLE DB and
    /// the project's GP.UDL. While recording, the values go to swap files "&lt;table&gt;_&lt;from&gt;_&lt;to&gt;.dat"
    /// (UTC) in ArchivingPath (or the recorder's folder), in SQL Server's native layout (Int16 id, Int32 days since
    /// 1900-01-01, Int32 time of day in 1/300 s, Double value, Byte flags), which the import loads by BULK INSERT.
    /// </summary>
    public class SqlArchive : ArchiveBase
    {
        const string FILE_DATETIME_FORMAT = "yyyy-MM-dd HH.mm.ss";
        public static readonly DateTime SqlBaseDate = new DateTime(1900, 1, 1);
        /// <summary>"File Name = ...\GP.UDL", or null when the project has no SQL connection.</summary>
        public static string ConnectionString { get; set; }

        public override StorageMode StorageMode { get { return StorageMode.SqlArchive; } }
        public string ArchivingPath { get; set; }
        /// <summary>Time (UTC) up to which the values are in swap files, so that they may be removed from the table.</summary>
        public DateTime LastArchived { get; set; }

        FileStream swap;
        DateTime? first, last;

        /// <summary>Id in the archive of each of its variables.</summary>
        [Browsable(false)]
        public IEnumerable<KeyValuePair<Guid, short>> Variables
        {
            get { return OwnVariables.Select(v => new KeyValuePair<Guid, short>(v.Guid, v.IdInArchive)).ToList(); }
        }

        public static DbConnection CreateConnection()
        {
            return ConnectionString == null ? null : new OleDbConnection(ConnectionString);
        }

        internal override void ToRow(DataTable table)
        {
            base.ToRow(table);
            var row = table.Rows[table.Rows.Count - 1];
            row["ArchivingPath"] = ArchivingPath;
            row["LastArchived"] = LastArchived.ToString("o", CultureInfo.InvariantCulture);
        }

        string SwapFolder { get { return String.IsNullOrEmpty(ArchivingPath) ? Mrs.DataPath : ArchivingPath; } }
        string SwapName(DateTime from, DateTime to)
        {
            return Path.Combine(SwapFolder, DataUri + "_" + from.ToString(FILE_DATETIME_FORMAT, CultureInfo.InvariantCulture) + "_" + to.ToString(FILE_DATETIME_FORMAT, CultureInfo.InvariantCulture) + ".dat");
        }

        internal override void Open()
        {
            lock (writeLock)
            {
                first = last = null;
                swap = new FileStream(Path.Combine(SwapFolder, DataUri + ".swp"), FileMode.Create, FileAccess.Write, FileShare.Read);
            }
        }

        internal override void Write(MrsVariable variable, object value, DateTime utc, VariableFlags flags)
        {
            var ms = new MemoryStream(19);
            using (var w = new BinaryWriter(ms))
            {
                w.Write(variable.IdInArchive);
                w.Write((int)(utc.Date - SqlBaseDate).TotalDays);
                w.Write((int)Math.Round(utc.TimeOfDay.TotalMilliseconds * 0.3));
                bool valid = flags.IsValidValue() && value != null;
                w.Write(valid ? Convert.ToDouble(value, CultureInfo.InvariantCulture) : 0.0);
                w.Write((byte)flags);
            }
            byte[] record = ms.ToArray();
            lock (writeLock)
            {
                if (swap == null) return;
                swap.Write(record, 0, record.Length);
                swap.Flush();
                if (!first.HasValue) first = utc;
                last = utc;
            }
        }

        /// <summary>Closes the swap file under the name that carries its first and last time.</summary>
        internal override void Close()
        {
            lock (writeLock)
            {
                if (swap == null) return;
                string path = swap.Name;
                swap.Dispose();
                swap = null;
                if (first.HasValue)
                {
                    File.Move(path, SwapName(first.Value, last.Value));
                    LastArchived = last.Value;
                }
                else
                    File.Delete(path);
            }
        }

        public override void EmptyArchive()
        {
            using (DbConnection connection = CreateConnection())
            {
                if (connection == null)
                    throw new InvalidOperationException("No database connection (GP.UDL) is configured.");
                connection.Open();
                using (DbCommand command = connection.CreateCommand())
                {
                    command.CommandText = "DELETE FROM [" + DataUri.Replace("]", "]]") + "]";
                    command.ExecuteNonQuery();
                }
            }
        }
    }
}
