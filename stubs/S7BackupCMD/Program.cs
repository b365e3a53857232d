// S7 backup tool stand-in: S7BackupCMD.exe -Tcp='host[:port]' -Rack=n -Slot=n -Upload -Blocks='All' -Dest='file'
// [-debug] [-debugconsole]. Connects to the CPU over ISO-on-TCP (SeldaRio.PLC's S7 transport), finds its data blocks
// by asking for DB1..DB65535, reads each whole and writes them to the destination file in the form of the PLC
// stand-in's seed file (CPU, DB and DATA lines), so that a backup can seed the PLC stand-in again.
// Exit code: 0 done, 1 wrong arguments, 2 the CPU could not be reached or read.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Text;
using SeldaRio.PLC.S7;

namespace S7BackupCMD
{
    public static class Program
    {
        private const int MaxDbNumber = 65535;
        private const int ItemsPerJob = 20;

        public static int Main(string[] args)
        {
            Dictionary<string, string> options = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);
            foreach (string arg in args)
            {
                string item = arg.TrimStart('-', '/');
                int equals = item.IndexOf('=');
                options[equals < 0 ? item : item.Substring(0, equals)] = equals < 0 ? "" : item.Substring(equals + 1).Trim('\'', '"');
            }
            string tcp, dest, blocks;
            int rack = 0, slot = 2;
            options.TryGetValue("Blocks", out blocks);
            if (!options.TryGetValue("Tcp", out tcp) || !options.TryGetValue("Dest", out dest) || !options.ContainsKey("Upload") ||
                (blocks != null && !blocks.Equals("All", StringComparison.OrdinalIgnoreCase)) ||
                (options.ContainsKey("Rack") && !int.TryParse(options["Rack"], out rack)) ||
                (options.ContainsKey("Slot") && !int.TryParse(options["Slot"], out slot)))
            {
                Console.Error.WriteLine("Usage: S7BackupCMD -Tcp='host[:port]' -Rack=n -Slot=n -Upload -Blocks='All' -Dest='file'");
                return 1;
            }
            bool debug = options.ContainsKey("debug") || options.ContainsKey("debugconsole");
            // The tool is a Windows program: a backslash separates folders.
            dest = dest.Replace('\\', Path.DirectorySeparatorChar);

            string host = tcp;
            int port = 102;
            int colon = tcp.IndexOf(':');
            if (colon > 0)
            {
                host = tcp.Substring(0, colon);
                port = int.Parse(tcp.Substring(colon + 1), CultureInfo.InvariantCulture);
            }

            try
            {
                using (S7Transport transport = new S7Transport())
                {
                    transport.Connect(host, port, rack, slot);
                    StringBuilder backup = new StringBuilder();
                    backup.AppendFormat(CultureInfo.InvariantCulture, "# S7 backup of {0}, rack {1}, slot {2}, {3:yyyy-MM-dd HH:mm:ss}\n", tcp, rack, slot, DateTime.Now);
                    backup.AppendFormat(CultureInfo.InvariantCulture, "CPU {0} {1}\n", rack, slot);
                    foreach (int db in FindDataBlocks(transport))
                    {
                        byte[] content = ReadDataBlock(transport, db);
                        if (debug)
                        {
                            Console.WriteLine("DB{0}: {1} bytes", db, content.Length);
                        }
                        backup.AppendFormat(CultureInfo.InvariantCulture, "DB {0} {1}\n", db, content.Length);
                        for (int offset = 0; offset < content.Length; offset += 32)
                        {
                            int length = Math.Min(32, content.Length - offset);
                            if (Array.TrueForAll(SubArray(content, offset, length), b => b == 0))
                            {
                                continue;
                            }
                            backup.AppendFormat(CultureInfo.InvariantCulture, "DATA {0} {1} {2}\n", db, offset, BitConverter.ToString(content, offset, length).Replace('-', ' '));
                        }
                    }
                    string folder = Path.GetDirectoryName(Path.GetFullPath(dest));
                    Directory.CreateDirectory(folder);
                    File.WriteAllText(dest, backup.ToString());
                }
                Console.WriteLine("Backup written to {0}", dest);
                return 0;
            }
            catch (Exception ex)
            {
                Console.Error.WriteLine("Backup failed: {0}", ex.Message);
                return 2;
            }
        }

        /// <summary>The numbers of the data blocks the CPU holds: a block answers a read of its first byte (or says it is too short).</summary>
        private static List<int> FindDataBlocks(S7Transport transport)
        {
            List<int> found = new List<int>();
            for (int first = 1; first <= MaxDbNumber; first += ItemsPerJob)
            {
                int count = Math.Min(ItemsPerJob, MaxDbNumber - first + 1);
                int[] dbs = new int[count];
                for (int i = 0; i < count; i++)
                {
                    dbs[i] = first + i;
                }
                byte[] codes = Read(transport, dbs, 0, 1, null);
                for (int i = 0; i < count; i++)
                {
                    if (codes[i] == 0xFF || codes[i] == 0x05)
                    {
                        found.Add(dbs[i]);
                    }
                }
            }
            return found;
        }

        private static byte[] ReadDataBlock(S7Transport transport, int db)
        {
            // The size: the highest offset whose byte can be read, plus one.
            int low = 0, high = 65536;
            while (low < high)
            {
                int middle = (low + high + 1) / 2;
                if (Read(transport, new[] { db }, middle - 1, 1, null)[0] == 0xFF)
                {
                    low = middle;
                }
                else
                {
                    high = middle - 1;
                }
            }
            byte[] content = new byte[low];
            // An answer carries 18 bytes around the data.
            int chunk = (transport.PduLength - 18) & ~1;
            for (int offset = 0; offset < content.Length; offset += chunk)
            {
                int length = Math.Min(chunk, content.Length - offset);
                byte[] part = new byte[length];
                byte code = Read(transport, new[] { db }, offset, length, part)[0];
                if (code != 0xFF)
                {
                    throw new S7Exception(string.Format("Reading DB{0} from byte {1} failed: code 0x{2:X2}", db, offset, code));
                }
                Buffer.BlockCopy(part, 0, content, offset, length);
            }
            return content;
        }

        /// <summary>
        /// One "read var" job: the same byte range of each of the data blocks. Returns the item return codes (0xFF ok);
        /// the bytes of the first item go into target when it is given.
        /// </summary>
        private static byte[] Read(S7Transport transport, int[] dbs, int offset, int length, byte[] target)
        {
            byte[] parameters = new byte[2 + 12 * dbs.Length];
            parameters[0] = 0x04;
            parameters[1] = (byte)dbs.Length;
            for (int i = 0; i < dbs.Length; i++)
            {
                int at = 2 + 12 * i;
                parameters[at] = 0x12;
                parameters[at + 1] = 0x0A;
                parameters[at + 2] = 0x10;
                parameters[at + 3] = 0x02;
                S7Transport.WriteWord(parameters, at + 4, length);
                S7Transport.WriteWord(parameters, at + 6, dbs[i]);
                parameters[at + 8] = 0x84;
                int bitAddress = offset * 8;
                parameters[at + 9] = (byte)(bitAddress >> 16);
                parameters[at + 10] = (byte)(bitAddress >> 8);
                parameters[at + 11] = (byte)bitAddress;
            }
            byte[] answerParameters;
            byte[] data = transport.Exchange(S7Transport.RosctrJob, parameters, new byte[0], out answerParameters);
            byte[] codes = new byte[dbs.Length];
            int position = 0;
            for (int i = 0; i < dbs.Length; i++)
            {
                if (position + 4 > data.Length)
                {
                    throw new IOException("The CPU answered with fewer items than asked");
                }
                codes[i] = data[position];
                if (codes[i] != 0xFF)
                {
                    position += 4;
                    continue;
                }
                int bytes = S7Transport.ReadWord(data, position + 2);
                if (data[position + 1] >= 0x03 && data[position + 1] <= 0x05)
                {
                    bytes = (bytes + 7) / 8;
                }
                if (i == 0 && target != null)
                {
                    Buffer.BlockCopy(data, position + 4, target, 0, Math.Min(bytes, target.Length));
                }
                position += 4 + bytes + (bytes & 1);
            }
            return codes;
        }

        private static byte[] SubArray(byte[] source, int offset, int length)
        {
            byte[] part = new byte[length];
            Buffer.BlockCopy(source, offset, part, 0, length);
            return part;
        }
    }
}
