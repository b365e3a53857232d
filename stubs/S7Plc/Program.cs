// PLC stand-in: an S7 CPU for runs and tests on this machine. Listens on 127.0.0.1 and answers the part of
// the S7 protocol the suite uses: ISO-on-TCP (RFC 1006) with a COTP connection whose TSAP names rack/slot,
// S7 setup communication, read var / write var jobs on data blocks, and the "read SZL" userdata job.
// Usage: S7Plc.exe [port, default 102] [seed file, default S7Plc.seed beside the exe]
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace S7Plc
{
    public static class Program
    {
        public static int Main(string[] args)
        {
            int port = args.Length > 0 ? int.Parse(args[0]) : 102;
            string seed = args.Length > 1 ? args[1] : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "S7Plc.seed");
            PlcMemory memory = PlcMemory.Load(seed);

            TcpListener listener = new TcpListener(IPAddress.Loopback, port);
            listener.Start();
            Console.WriteLine("S7Plc listening on 127.0.0.1:{0} (rack {1}, slot {2})", port, memory.Rack, memory.Slot);
            while (true)
            {
                TcpClient client = listener.AcceptTcpClient();
                S7Session session = new S7Session(client, memory);
                new Thread(session.Run) { IsBackground = true }.Start();
            }
        }
    }
}
