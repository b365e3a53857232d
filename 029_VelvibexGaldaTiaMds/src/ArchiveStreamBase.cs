/*
 * Reads fixed-size 19-byte records from an archive file and exposes the record at the current
 * reader position as a Data value. Requesting and moving through records is left to derived
 * classes. The constructor opens the file for shared reading and loads the 100-byte pre-header. It
 * then parses the text header line and its embedded XML config to map each filtered archive id to
 * a .NET type. ReadData uses that map to decode a record's 8-byte value slot, and CurrentData
 * calls it lazily, so a decoded record stays cached until currentData is set back to null.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Text;
using Velvibex.GaldaTia.Mds.Common;
using Velvibex.GaldaTia.Ms.Common;

namespace Velvibex.GaldaTia.Mds
{
    internal abstract class ArchiveStreamBase : IArchiveStream
    {
        protected FileStream fs;
        protected BinaryReader br;
        protected PreHeader preHeader;
        protected readonly object fsLock = new object();
        /// <summary>
        /// Record layout read by ReadData: 2-byte id + 8-byte timestamp + 8-byte value slot +
        /// 1-byte flags = 19 bytes.
        /// </summary>
        protected const byte RECORD_SIZE = 19;

        /// <summary>
        /// Filled by GetMappings only for ids in Filter; an id missing here decodes with value 0.
        /// </summary>
        protected Dictionary<short, Type> idToTypeMappings = new Dictionary<short, Type>();

        protected Data currentData;

        protected CurrentHdRequestParameters currentRequestParameters;

        protected const int DEFAULT_PREHEADER_SIZE = 100;
        protected const int DEFAULT_HEADER_SIZE = 1048576;
        protected const string VELVIBEX_IDENTIFIER = "GDF";

        public abstract bool Request(DateTime from, DateTime to);
        public abstract bool MovePrevious();
        public abstract bool MoveNext();

        /// <summary>
        /// The read consumes bytes from br, so when currentData is null the stream position must
        /// sit on the start of a record.
        /// </summary>
        public Data CurrentData
        {
            get
            {
                if (currentData == null)
                    ReadData();

                return currentData;
            }
        }

        public short[] Filter { get; private set; }

        protected ArchiveStreamBase() { }
        /// <summary>
        /// Filter is assigned before GetMappings because that method iterates it, and fs must
        /// already be open because GetMappings reopens the file by fs.Name.
        /// </summary>
        protected ArchiveStreamBase(string archiveUri, short[] filter)
        {
            Filter = filter;

            fs = new FileStream(archiveUri, FileMode.Open, FileAccess.Read, FileShare.Read | FileShare.Write | FileShare.Delete);
            br = new BinaryReader(fs);
            RefreshPreHeader();
            GetMappings();
        }

        protected void GetMappings()
        {
            FileStream tmp;
            DataSet configDataSet = GaldaTiaInterface.CreateMrsConfigDataSet();
            int index;
            int configXmlLength;
            int b;
            byte[] configBin;
            string[] tokens = new string[4];

            idToTypeMappings.Clear();

            if (!File.Exists(fs.Name))
                throw new ArgumentException();

            // read a copy of the file to determine the end of the GDF information in the file header
            tmp = new FileStream(fs.Name, FileMode.Open, FileAccess.Read, FileShare.Read | FileShare.Write | FileShare.Delete);

            // Scans to the first CR or LF; a file with neither throws, since the header line never
            // ends.
            do
            {
                b = tmp.ReadByte();
                if (b == -1)
                    throw new ArgumentException("The provided URI points to a file that has no valid header", "uri");
            }
            while ((ushort)b != 0x0D && (ushort)b != 0x0A);

            // Position is one past the terminator, so index counts only the header line bytes; a
            // terminator read at offset 12 leaves Position 13 and index 12.
            index = (int)tmp.Position - 1;
            configBin = new byte[index];
            tmp.Seek(0, SeekOrigin.Begin);
            tmp.Read(configBin, 0, index);
            // Split(null) splits on whitespace, giving the identifier and three numeric tokens.
            tokens = System.Text.Encoding.UTF8.GetString(configBin).TrimEnd(null).Split(null);

            // the header line starts with the identifier followed by three numbers; the third one is the length of the XML config
            if (tokens[0] != VELVIBEX_IDENTIFIER)
                throw new ArgumentException("The provided URI points to a file that has no valid header", "uri");

            // Parsing these makes a non-numeric token throw a FormatException.
            Convert.ToInt32(tokens[1]);
            configXmlLength = Convert.ToInt32(tokens[2]);
            Convert.ToInt32(tokens[3]);

            // read bytes until the end of the info line is reached
            configBin = new byte[configXmlLength];

            // After reading index bytes the stream sits on the first terminator; this skips it,
            // and the following check also skips the LF of a CRLF pair.
            tmp.Seek(1, SeekOrigin.Current);

            if ((ushort)tmp.ReadByte() != 0x0A)
            {
                // there was only 1 linebreak char terminating the info line, so back up to make the variable w/ binary XML data start on the correct position
                tmp.Seek(-1, SeekOrigin.Current);
            }

            tmp.Read(configBin, 0, configXmlLength);

            tmp.Dispose();

            configDataSet.ReadXml(new MemoryStream(configBin));

            // Without this table no ids are mapped, and every record decodes with value 0.
            if (configDataSet.Tables.Contains("MRSVariableConfig"))
            {
                foreach (short s in Filter)
                {
                    DataRow[] rows = configDataSet.Tables["MRSVariableConfig"].Select("IdInArchive = '" + s + "'");

                    // Each filtered id needs exactly one config row; an id repeated in Filter
                    // makes Add throw an ArgumentException.
                    if (rows.Length != 1)
                        throw new InvalidOperationException();

                    idToTypeMappings.Add(s, Type.GetType((string)rows[0]["Type"]));
                }
            }

            configDataSet.Dispose();
        }

        /// <summary>
        /// Restores the caller's stream position after reading the first 100 bytes, so it can run
        /// between record reads.
        /// </summary>
        protected void RefreshPreHeader()
        {
            long pos;
            byte[] preHeaderData;

            lock (fsLock)
            {
                pos = fs.Position;
                preHeaderData = new byte[DEFAULT_PREHEADER_SIZE];
                fs.Seek(0, SeekOrigin.Begin);
                fs.Read(preHeaderData, 0, preHeaderData.Length);
                fs.Seek(pos, SeekOrigin.Begin);
                preHeader = new PreHeader(preHeaderData);
            }
        }

        public virtual void Dispose()
        {
        }

        /// <summary>
        /// Reads one 19-byte record from the current position. An int variable skips the first 4
        /// bytes of the value slot and reads the last 4, a bool skips 7 and reads the eighth, and a
        /// double uses all 8.
        /// </summary>
        protected void ReadData()
        {
            if (currentData != null)
                return;

            {
                short var = br.ReadInt16();
                DateTime timestamp = DateTime.FromBinary(br.ReadInt64());
                double value;
                Type varType = null;

                if (idToTypeMappings.ContainsKey(var))
                    varType = idToTypeMappings[var];

                if (varType == typeof(int))
                {
                    br.BaseStream.Seek(4, SeekOrigin.Current);
                    value = br.ReadInt32();
                }
                else if (varType == typeof(double))
                {
                    value = br.ReadDouble();
                }
                else if (varType == typeof(bool))
                {
                    br.BaseStream.Seek(7, SeekOrigin.Current);
                    bool tmp = br.ReadBoolean();
                    value = tmp ? 1 : 0;
                }
                else
                {
                    // Unmapped ids still skip the whole value slot, so the flags byte and the next
                    // record stay aligned.
                    value = 0;
                    br.BaseStream.Seek(8, SeekOrigin.Current);
                }

                currentData = new Data(var, timestamp, value, (VariableFlags)br.ReadByte());
            }
        }
    }
}
