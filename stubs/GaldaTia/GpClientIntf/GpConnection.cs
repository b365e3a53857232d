// Stand-in for the SCADA runtime's client API: the socket to the runtime stand-in. A reader thread hands replies
// ("R ...") to the waiting call and queues pushed messages for an event thread, which raises the items' events
// (so a handler may call the interface again without blocking the reader).
using System;
using System.Collections.Concurrent;
using System.Diagnostics;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;

namespace Velvibex.GaldaTia.GpClientIntf
{
    internal class GpConnection
    {
        private readonly ApplicationIntf owner;
        private readonly object writeLock = new object(), callLock = new object();
        private readonly BlockingCollection<string[]> replies = new BlockingCollection<string[]>();
        private readonly BlockingCollection<string[]> events = new BlockingCollection<string[]>();
        private TcpClient client;
        private StreamWriter writer;
        private volatile bool closing;

        internal GpConnection(ApplicationIntf owner) { this.owner = owner; }

        internal bool IsOpen { get; private set; }

        internal void Open(int port)
        {
            client = new TcpClient();
            try { client.Connect(IPAddress.Loopback, port); }
            catch (SocketException ex)
            {
                throw new InvalidOperationException("The GaldaTia runtime (Gp8Komm.exe) does not answer on 127.0.0.1:" + port + ".", ex);
            }
            client.NoDelay = true;
            var stream = client.GetStream();
            writer = new StreamWriter(stream, new UTF8Encoding(false)) { NewLine = "\n" };
            var reader = new StreamReader(stream, Encoding.UTF8);
            IsOpen = true;
            new Thread(() => Read(reader)) { IsBackground = true, Name = "GaldaTia reader" }.Start();
            new Thread(RaiseEvents) { IsBackground = true, Name = "GaldaTia events" }.Start();
        }

        internal void Send(params string[] fields)
        {
            lock (writeLock)
            {
                writer.WriteLine(Wire.Join(fields));
                writer.Flush();
            }
        }

        /// <summary>Sends a request and waits for its reply (fields after "R").</summary>
        internal string[] Call(params string[] fields)
        {
            lock (callLock)
            {
                Send(fields);
                string[] reply;
                if (!replies.TryTake(out reply, 10000) || reply == null)
                    throw new IOException("The GaldaTia runtime did not answer " + fields[0] + ".");
                return reply;
            }
        }

        internal void Close()
        {
            closing = true;
            IsOpen = false;
            client.Close();
        }

        private void Read(StreamReader reader)
        {
            try
            {
                string line;
                while ((line = reader.ReadLine()) != null)
                {
                    string[] m = Wire.Split(line);
                    if (m[0] == "R") replies.Add(m); else events.Add(m);
                }
            }
            catch (IOException) { }
            catch (ObjectDisposedException) { }
            IsOpen = false;
            replies.Add(null);
            if (!closing) events.Add(new[] { "lost" });
            events.CompleteAdding();
        }

        private void RaiseEvents()
        {
            foreach (string[] m in events.GetConsumingEnumerable())
            {
                try { owner.Dispatch(m); }
                catch (Exception ex) { Trace.WriteLine("GaldaTia event handler failed: " + ex); }
            }
        }
    }
}
