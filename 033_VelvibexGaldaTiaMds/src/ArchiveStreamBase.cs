/*
 * Reads fixed-size records from an archive file that begins with a text line followed by an XML
 * configuration block. The constructor opens the file for shared reading, loads a fixed 100-byte
 * pre-header, and then maps each filtered variable id to the .NET type named in the XML. Filter
 * must therefore be set before GetMappings runs. Each record is decoded from the reader's current
 * position, and the mapped type decides which bytes of its value slot are read. The decoded record
 * stays cached as CurrentData until that field is cleared.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Linq;
using System.Text;
using Velvibex.GaldaTia.Ms.Common;

namespace Velvibex.GaldaTia.Mds
{
    internal abstract class ArchiveStreamBase : IArchiveStream
    {
        protected FileStream fs;
        protected BinaryReader br;
        /// <summary>
        /// Guards the save, seek and restore of fs.Position while the pre-header is reread.
        /// </summary>
        protected readonly object fsLock = new object();
        protected PreHeader preHeader;
        /// <summary>
        /// Filled by GetMappings; ids that appear in records but not here decode with a value of 0.
        /// </summary>
        protected Dictionary<Int16, Type> idToTypeMappings = new Dictionary<Int16, Type>();

        protected Data currentData;
        protected CurrentHdRequestParameters currentRequestParameters;

        /// <summary>
        /// A record is a 2-byte id, an 8-byte timestamp, an 8-byte value slot and 1 flag byte,
        /// which is the layout ReadData consumes.
        /// </summary>
        protected const byte RECORD_SIZE = 19;
        protected const int DEFAULT_PREHEADER_SIZE = 100;
        protected const int DEFAULT_HEADER_SIZE = 1048576;
        protected const string VELVIBEX_IDENTIFIER = "GDF";


        public Data CurrentData
        {
            get
            {
                // Lazily decodes the record at the reader's current position on first access.
                if (this.currentData == null)
                    this.ReadData();

                return this.currentData;
            }
        }

        public Int16[] Filter { get; private set; }

        protected ArchiveStreamBase()
        {
        }

        protected ArchiveStreamBase(string archiveUri, Int16[] filter)
        {
            this.Filter = filter;

            this.fs = new FileStream(archiveUri, FileMode.Open, FileAccess.Read, FileShare.Read | FileShare.Write | FileShare.Delete);
            this.br = new BinaryReader(this.fs);

            this.RefreshPreHeader();
            this.GetMappings();
        }

        protected void GetMappings()
        {
            DataSet mrsConfigSet = GaldaTia.Mds.Common.GaldaTiaInterface.CreateMrsConfigDataSet();
            string[] header;
            FileStream fsHeader;
            int iByte;
            int iHexCharacter;
            int iLength;

            this.idToTypeMappings.Clear();
            if (!File.Exists(this.fs.Name))
                throw new ArgumentException();
            fsHeader = new FileStream(this.fs.Name, FileMode.Open, FileAccess.Read, FileShare.Read | FileShare.Write | FileShare.Delete);
            iByte = fsHeader.ReadByte();
            // Scans to the first CR or LF; reaching the end of the file first means there is no
            // header line.
            while ((iByte != 13) &&(iByte != 10))
            {
                if (iByte == -1)
                    throw new ArgumentException("The provided URI points to a file that has no valid header", "uri");
                iByte = fsHeader.ReadByte();
            }
            // Position is one past the terminator, so this is the count of bytes before it; a
            // terminator at index 12 gives 12 bytes.
            iHexCharacter = (int)fsHeader.Position - 1;
            byte[] bytes = new byte[iHexCharacter];
            fsHeader.Seek(0, SeekOrigin.Begin);
            fsHeader.Read(bytes, 0, iHexCharacter);
            header = Encoding.UTF8.GetString(bytes).TrimEnd().Split();
            if (header[0] != VELVIBEX_IDENTIFIER)
                throw new ArgumentException("The provided URI points to a file that has no valid header", "uri");

            // Tokens 1 and 3 are only parsed, which throws if they are not numeric; token 2 is the
            // byte length of the XML that follows.
            Convert.ToInt32(header[1]);
            iLength = Convert.ToInt32(header[2]);
            Convert.ToInt32(header[3]);
           
            // Steps over the terminator, then consumes a following LF so that a CR LF pair is
            // skipped as one line ending.
            fsHeader.Seek(1, SeekOrigin.Current);
            iByte = fsHeader.ReadByte();
            if (iByte != 10)
            {
                fsHeader.Seek(-1, SeekOrigin.Current);
            }
            // Rejects a negative length or one that would run past the end of the file.
            if (iLength < 0 || iLength > fsHeader.Length - fsHeader.Position)
            {
                fsHeader.Dispose();
                throw new ArgumentException("The provided URI points to a file that has no valid header", "uri");
            }
            bytes = new byte[iLength];
            fsHeader.Read(bytes, 0, iLength);
            fsHeader.Dispose();

            mrsConfigSet.ReadXml(new MemoryStream(bytes));
           
            if (mrsConfigSet.Tables.Contains("MRSVariableConfig"))
            {
                // Each filtered id must match exactly one config row; a duplicate id in Filter
                // makes Add throw.
                foreach (Int16 id in this.Filter)
                {
                    DataRow[] rows = mrsConfigSet.Tables["MRSVariableConfig"].Select(String.Concat("IdInArchive = '", id.ToString(), "'"));

                    if (rows.Length != 1)
                        throw new InvalidOperationException();

                    // An unresolvable type name stores null, which ReadData treats like an
                    // unmapped id.
                    this.idToTypeMappings.Add(id, Type.GetType((String)rows[0]["Type"]));
                }
            }

            mrsConfigSet.Dispose();
        }

        protected void RefreshPreHeader()
        {
            lock (this.fsLock)
            {
                // Saving and restoring the position keeps the pre-header read from disturbing
                // record reading.
                long curPos = this.fs.Position;

                byte[] preHeaderBytes = new byte[DEFAULT_PREHEADER_SIZE];

                this.fs.Seek(0, SeekOrigin.Begin);
                this.fs.Read(preHeaderBytes, 0, preHeaderBytes.Length);
                this.fs.Seek(curPos, SeekOrigin.Begin);
                this.preHeader = new PreHeader(preHeaderBytes);
            }
        }

        public abstract bool Request(DateTime from, DateTime to);
        public abstract bool MovePrevious();
        public abstract bool MoveNext();
        public virtual void Dispose()
        {
        }

        protected void ReadData()
        {
            // Already decoded, so no bytes are consumed again.
            if (this.currentData != null)
                return;

            Int16 id;
            DateTime timeStamp;
            double value;
            Type dataType;
            VariableFlags flags;

            id = this.br.ReadInt16();
            // DateTime.FromBinary restores both the ticks and the DateTime kind from the 64-bit
            // field.
            timeStamp = DateTime.FromBinary(this.br.ReadInt64());
            dataType = null;

            if (this.idToTypeMappings.ContainsKey(id))
                dataType = this.idToTypeMappings[id];

            // The value slot is 8 bytes for every type: an int sits in its last 4 bytes, a bool in
            // its last byte, and other types skip the whole slot with value 0.
            if (dataType == typeof(int))
            {
                this.br.BaseStream.Seek(4, SeekOrigin.Current);
                value = (double)this.br.ReadInt32();
            }
            else if (dataType == typeof(double))
            {
                value = this.br.ReadDouble();
            }
            else if (dataType == typeof(bool))
            {
                this.br.BaseStream.Seek(3 + 4, SeekOrigin.Current);
                value = this.br.ReadBoolean() ? (double)1 : (double)0;
            }
            else
            {
                value = 0;
                this.br.BaseStream.Seek(8, SeekOrigin.Current);
            }

            // The trailing byte is cast directly to VariableFlags.
            flags = (VariableFlags)this.br.ReadByte();

            this.currentData = new Data(id, timeStamp, value, flags);
        }
    }
}
