// PLC stand-in: the memory of the stand-in CPU (data blocks and diagnostic lists), seeded from a plain
// file whose format the file S7Plc.seed describes at its top. The diagnostic lists are read again from the seed
// file when it changes, so a run or test can change a station's state while the stand-in runs.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;

namespace S7Plc
{
    public class PlcMemory
    {
        private readonly Dictionary<int, byte[]> _DataBlocks = new Dictionary<int, byte[]>();
        private Dictionary<int, List<byte[]>> _Szl = new Dictionary<int, List<byte[]>>();
        private string _FileName;
        private DateTime _FileTime;

        public int Rack { get; private set; }
        public int Slot { get; private set; } = 2;

        public static PlcMemory Load(string fileName)
        {
            PlcMemory memory = new PlcMemory { _FileName = fileName, _FileTime = File.GetLastWriteTimeUtc(fileName) };
            int lineNo = 0;
            foreach (string rawLine in File.ReadAllLines(fileName))
            {
                lineNo++;
                string line = rawLine;
                int comment = line.IndexOf('#');
                if (comment >= 0)
                {
                    line = line.Substring(0, comment);
                }
                string[] parts = line.Split(new[] { ' ', '\t' }, StringSplitOptions.RemoveEmptyEntries);
                if (parts.Length == 0)
                {
                    continue;
                }
                try
                {
                    switch (parts[0].ToUpperInvariant())
                    {
                        case "CPU":
                            memory.Rack = int.Parse(parts[1]);
                            memory.Slot = int.Parse(parts[2]);
                            break;
                        case "DB":
                            memory._DataBlocks[int.Parse(parts[1])] = new byte[int.Parse(parts[2])];
                            break;
                        case "DATA":
                            byte[] bytes = HexBytes(parts, 3);
                            Buffer.BlockCopy(bytes, 0, memory._DataBlocks[int.Parse(parts[1])], int.Parse(parts[2]), bytes.Length);
                            break;
                        case "SZL":
                            int key = SzlKey(Hex(parts[1]), Hex(parts[2]));
                            if (!memory._Szl.ContainsKey(key))
                            {
                                memory._Szl[key] = new List<byte[]>();
                            }
                            memory._Szl[key].Add(HexBytes(parts, 3));
                            break;
                        default:
                            throw new FormatException("unknown entry " + parts[0]);
                    }
                }
                catch (Exception ex)
                {
                    throw new FormatException(string.Format("{0}, line {1}: {2}", fileName, lineNo, ex.Message), ex);
                }
            }
            return memory;
        }

        /// <summary>Copies bytes out of a data block; returns an S7 item return code (0xFF ok).</summary>
        public byte Read(int db, int offset, byte[] target)
        {
            lock (_DataBlocks)
            {
                byte[] block;
                if (!_DataBlocks.TryGetValue(db, out block))
                {
                    return 0x0A;
                }
                if (offset < 0 || offset + target.Length > block.Length)
                {
                    return 0x05;
                }
                Buffer.BlockCopy(block, offset, target, 0, target.Length);
                return 0xFF;
            }
        }

        /// <summary>Writes bytes into a data block, or one bit when bit is 0..7; returns an S7 item return code.</summary>
        public byte Write(int db, int offset, int bit, byte[] source)
        {
            lock (_DataBlocks)
            {
                byte[] block;
                if (!_DataBlocks.TryGetValue(db, out block))
                {
                    return 0x0A;
                }
                if (offset < 0 || offset + source.Length > block.Length)
                {
                    return 0x05;
                }
                if (bit >= 0)
                {
                    int mask = 1 << bit;
                    block[offset] = (byte)((source[0] & 1) != 0 ? block[offset] | mask : block[offset] & ~mask);
                }
                else
                {
                    Buffer.BlockCopy(source, 0, block, offset, source.Length);
                }
                return 0xFF;
            }
        }

        /// <summary>The records of a diagnostic list, or null when the CPU has no such list.</summary>
        public List<byte[]> GetSzl(int id, int index)
        {
            ReloadSzlWhenSeedChanged();
            List<byte[]> records;
            return _Szl.TryGetValue(SzlKey(id, index), out records) ? records : null;
        }

        /// <summary>Takes the diagnostic lists of the seed file again when the file changed (data blocks keep their contents).</summary>
        private void ReloadSzlWhenSeedChanged()
        {
            lock (_DataBlocks)
            {
                DateTime time = File.GetLastWriteTimeUtc(_FileName);
                if (time != _FileTime)
                {
                    _Szl = Load(_FileName)._Szl;
                    _FileTime = time;
                }
            }
        }

        private static int SzlKey(int id, int index)
        {
            return (id << 16) | index;
        }

        private static int Hex(string text)
        {
            return int.Parse(text, NumberStyles.HexNumber, CultureInfo.InvariantCulture);
        }

        private static byte[] HexBytes(string[] parts, int start)
        {
            byte[] bytes = new byte[parts.Length - start];
            for (int i = start; i < parts.Length; i++)
            {
                bytes[i - start] = (byte)Hex(parts[i]);
            }
            return bytes;
        }
    }
}
