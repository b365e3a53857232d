/*
 * Describes one data block value by its parsed address and holds its last known content. The
 * constructor parses the address text into block number, byte offset, bit number and data type.
 * S7Connection uses these and Size to build item specifications, calls SetFromBytes after a read
 * and GetBytes before a write, converting between the typed Value and the PLC's big-endian bytes.
 * Setting Value to something not equal to the current one raises ValueChanged on the setting
 * thread, including the thread that ran the read.
 */
using System;
using System.Globalization;
using System.Text.RegularExpressions;

namespace SeldaRio.PLC.S7
{
    /// <summary>
    /// A named value in a data block of the PLC. Addresses: "DB2.DBX28.1" (bit), "DB2.DBB4" or
    /// "DB2.Byte4" (byte), "DB2.DBW4" or "DB2.Word4", "DB2.Int4", "DB2.DBD4", "DB2.DInt4",
    /// "DB25.Real304"; the number after the type is the byte offset in the block.
    /// </summary>
    public class S7Value
    {
        internal enum EnumDataType
        {
            Bit,
            Byte,
            Word,
            Int,
            DWord,
            DInt,
            Real
        }

        /// <summary>
        /// Groups: 1 block number, 2 type keyword, 3 byte offset, 4 optional bit number 0 to 7;
        /// case is ignored, so "db2.dbx28.1" matches too.
        /// </summary>
        private static readonly Regex AddressPattern = new Regex(@"^DB(\d+)\.(DBX|DBB|DBW|DBD|BYTE|WORD|INT|DINT|REAL)(\d+)(?:\.([0-7]))?$", RegexOptions.IgnoreCase);

        private String _Name;
        private String _Address;
        private Object _Value;

        public event EventHandler ValueChanged;

        public S7Value(String name, String address)
        {
            _Name = name;
            _Address = address;
            // Spaces are removed before matching, so "DB2. DBW 4" is accepted as DB2.DBW4.
            Match match = AddressPattern.Match(address.Replace(" ", ""));
            String type = match.Success ? match.Groups[2].Value.ToUpperInvariant() : null;
            // The bit suffix is required for DBX and refused for every other type: "DB2.DBX28" and
            // "DB2.DBW4.1" both throw.
            if (!match.Success || (type == "DBX") != match.Groups[4].Success)
            {
                throw new FormatException(String.Format("'{0}' is no data block address", address));
            }
            // The pattern admits digits only, so int.Parse can fail here only by overflow on very
            // long numbers.
            DBNumber = int.Parse(match.Groups[1].Value);
            ByteOffset = int.Parse(match.Groups[3].Value);
            BitNumber = type == "DBX" ? int.Parse(match.Groups[4].Value) : 0;
            switch (type)
            {
                case "DBX": DataType = EnumDataType.Bit; break;
                case "DBB":
                case "BYTE": DataType = EnumDataType.Byte; break;
                case "DBW":
                case "WORD": DataType = EnumDataType.Word; break;
                case "INT": DataType = EnumDataType.Int; break;
                case "DBD": DataType = EnumDataType.DWord; break;
                case "DINT": DataType = EnumDataType.DInt; break;
                // Only REAL remains after the cases above.
                default: DataType = EnumDataType.Real; break;
            }
        }

        public String Name
        {
            get { return _Name; }
        }

        public String Address
        {
            get { return _Address; }
        }

        /// <summary>
        /// Boolean, Byte, UInt16 (Word), Int16 (Int), UInt32 (DWord), Int32 (DInt) or Single (Real);
        /// Nothing until read or set.
        /// </summary>
        public Object Value
        {
            get { return _Value; }
            set
            {
                // Object.Equals compares boxed values by type and content, so a read returning the
                // same value raises no event, while a short 5 replacing an int 5 does.
                if (Object.Equals(_Value, value))
                {
                    return;
                }
                _Value = value;
                EventHandler handler = ValueChanged;
                if (handler != null)
                {
                    handler(this, EventArgs.Empty);
                }
            }
        }

        internal int DBNumber { get; private set; }
        internal int ByteOffset { get; private set; }
        internal int BitNumber { get; private set; }
        internal EnumDataType DataType { get; private set; }

        /// <summary>Bytes the value takes in the block (a bit is carried in one byte).</summary>
        internal int Size
        {
            get
            {
                // Bit and Byte take 1 byte, Word and Int 2, DWord, DInt and Real 4.
                switch (DataType)
                {
                    case EnumDataType.Bit:
                    case EnumDataType.Byte: return 1;
                    case EnumDataType.Word:
                    case EnumDataType.Int: return 2;
                    default: return 4;
                }
            }
        }

        /// <summary>Sets Value from the PLC's big-endian bytes.</summary>
        internal void SetFromBytes(byte[] data, int offset)
        {
            uint raw = 0;
            for (int i = 0; i < Size; i++)
            {
                // Builds the value most significant byte first: 0x01 0x2C gives 300.
                raw = (raw << 8) | data[offset + i];
            }
            switch (DataType)
            {
                // A bit arrives as one byte; only its lowest bit is used.
                case EnumDataType.Bit: Value = (raw & 1) != 0; break;
                case EnumDataType.Byte: Value = (byte)raw; break;
                case EnumDataType.Word: Value = (ushort)raw; break;
                // The cast reinterprets the two's complement: 0xFFFE becomes -2.
                case EnumDataType.Int: Value = (short)raw; break;
                case EnumDataType.DWord: Value = raw; break;
                case EnumDataType.DInt: Value = (int)raw; break;
                // GetBytes and ToSingle use the same machine byte order, so the 32 bits become the
                // float unchanged: 0x3F800000 gives 1.0.
                default: Value = BitConverter.ToSingle(BitConverter.GetBytes(raw), 0); break;
            }
        }

        /// <summary>Value as the PLC's big-endian bytes.</summary>
        internal byte[] GetBytes()
        {
            if (_Value == null)
            {
                throw new InvalidOperationException(String.Format("{0} ({1}) has no value to write", _Name, _Address));
            }
            // With the invariant culture, a string Value such as "1.5" is read with '.' as decimal
            // separator.
            CultureInfo culture = CultureInfo.InvariantCulture;
            uint raw;
            switch (DataType)
            {
                case EnumDataType.Bit: raw = Convert.ToBoolean(_Value, culture) ? 1u : 0u; break;
                // Convert throws OverflowException for values outside the type, such as 300 for a
                // Byte.
                case EnumDataType.Byte: raw = Convert.ToByte(_Value, culture); break;
                case EnumDataType.Word: raw = Convert.ToUInt16(_Value, culture); break;
                // Casting to ushort keeps the two's complement bits: -2 becomes 0xFFFE.
                case EnumDataType.Int: raw = (ushort)Convert.ToInt16(_Value, culture); break;
                case EnumDataType.DWord: raw = Convert.ToUInt32(_Value, culture); break;
                case EnumDataType.DInt: raw = (uint)Convert.ToInt32(_Value, culture); break;
                default: raw = BitConverter.ToUInt32(BitConverter.GetBytes(Convert.ToSingle(_Value, culture)), 0); break;
            }
            byte[] bytes = new byte[Size];
            // Fills from the last byte back, so the most significant byte ends up first: 300 as a
            // Word gives 0x01 0x2C.
            for (int i = Size - 1; i >= 0; i--)
            {
                bytes[i] = (byte)raw;
                raw >>= 8;
            }
            return bytes;
        }
    }
}
