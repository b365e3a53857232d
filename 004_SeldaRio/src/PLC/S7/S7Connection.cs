/*
 * Reads and writes data block values on an S7 CPU through one S7Transport, and tracks whether that
 * link is usable. LoadValueList packs values into read jobs sized to the agreed PDU length, and
 * WriteValue sends one write job per value. Both go through Exchange, which serializes access with
 * _Lock and treats socket and stream failures as a lost connection. On such a loss the state
 * becomes ConnectionLost, ConnectionLost is raised and a background thread retries Open every five
 * seconds until it succeeds and raises Reconnected, or until Disconnect or Connect changes the
 * state. Connect must succeed before any read or write.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;
using System.Threading;
using SeldaRio.PLC.S7.Settings;

namespace SeldaRio.PLC.S7
{
    /// <summary>
    /// Connection to an S7 CPU: reads and writes data block values with the S7 "read var" and
    /// "write var" jobs. When the connection breaks while open, ConnectionLost is raised and the
    /// connection is reopened in the background until it succeeds (Reconnected) or Disconnect is
    /// called.
    /// </summary>
    public class S7Connection
    {
        public enum EnumConnectionState
        {
            /// <summary>
            /// Set initially and by Disconnect; reads and writes then throw
            /// InvalidOperationException.
            /// </summary>
            Disconnected,
            Connected,
            /// <summary>
            /// The transport is closed and a background thread is retrying Open; reads and writes
            /// throw until it succeeds.
            /// </summary>
            ConnectionLost
        }

        /// <summary>
        /// Upper bound on items in one read job, applied in LoadValueList next to the PDU size
        /// limit.
        /// </summary>
        private const int MaxItemsPerJob = 20;
        /// <summary>
        /// Milliseconds Reconnect sleeps before each attempt, including the first.
        /// </summary>
        private const int ReconnectInterval = 5000;
        /// <summary>
        /// Area code written into every item specification, so all addresses refer to data blocks.
        /// </summary>
        private const byte AreaDataBlock = 0x84;

        /// <summary>
        /// Guards _Transport and _ConnectionState; every exchange holds it, so only one job is on
        /// the wire at a time and Disconnect or a reconnect cannot swap the transport in the middle
        /// of one.
        /// </summary>
        private readonly Object _Lock = new Object();
        private S7ConnectionSettings _Settings = new S7ConnectionSettings();
        private S7Transport _Transport;
        private EnumConnectionState _ConnectionState = EnumConnectionState.Disconnected;

        public event EventHandler ConnectionLost;
        public event EventHandler Reconnected;

        public S7ConnectionSettings Settings
        {
            get { return _Settings; }
        }

        public EnumConnectionState ConnectionState
        {
            get { return _ConnectionState; }
        }

        public void Connect()
        {
            lock (_Lock)
            {
                // Open connects a new transport before closing any old one, so a failure here
                // throws and leaves state and transport as they were.
                Open();
            }
        }

        public void Disconnect()
        {
            lock (_Lock)
            {
                // Setting the state first also stops a running Reconnect thread at its next check
                // and makes a later OnConnectionBroken return without raising ConnectionLost.
                _ConnectionState = EnumConnectionState.Disconnected;
                if (_Transport != null)
                {
                    _Transport.Close();
                    _Transport = null;
                }
            }
        }

        public void LoadValue(S7Value value)
        {
            LoadValueList(new S7ValueList { value });
        }

        /// <summary>
        /// Reads all values, as few jobs as the PDU size and the item limit of a job allow.
        /// </summary>
        public void LoadValueList(S7ValueList values)
        {
            // PduLength is read through Transport, so this throws when not connected, even for an
            // empty list, for which no job would be sent.
            int pduLength = Transport.PduLength;
            int index = 0;
            while (index < values.Count)
            {
                // Request: 10 header + 2 + 12 per item; answer: 12 header + 2 + 4 and data (even) per item.
                List<S7Value> job = new List<S7Value>();
                // The 10-byte header plus function and item count (2 bytes) gives 12; the answer
                // starts at 12 + 2 = 14.
                int requestLength = 12;
                int answerLength = 14;
                while (index < values.Count && job.Count < MaxItemsPerJob)
                {
                    // Each answer item has a 4-byte header and its data padded to an even length:
                    // a byte takes 4 + 1 + 1 = 6, a word 4 + 2 = 6, a Real 4 + 4 = 8.
                    int itemAnswer = 4 + values[index].Size + (values[index].Size & 1);
                    // The job.Count check always admits the first item, even if it alone exceeds
                    // the PDU, so index advances and the outer loop ends. With a 480-byte PDU and
                    // 20 Reals the request is 12 + 240 = 252 and the answer 14 + 160 = 174, so the
                    // item limit ends that job first.
                    if (job.Count > 0 && (requestLength + 12 > pduLength || answerLength + itemAnswer > pduLength))
                    {
                        break;
                    }
                    requestLength += 12;
                    answerLength += itemAnswer;
                    job.Add(values[index]);
                    index++;
                }
                ReadJob(job);
            }
        }

        public void WriteValue(S7Value value)
        {
            byte[] bytes = value.GetBytes();
            // Function 0x05 with one item: 2 bytes plus a 12-byte item specification.
            byte[] parameters = new byte[14];
            parameters[0] = 0x05;
            parameters[1] = 1;
            WriteItemSpecification(parameters, 2, value);
            byte[] data = new byte[4 + bytes.Length];
            bool bit = value.DataType == S7Value.EnumDataType.Bit;
            // Transport size 0x03 (bit) counts in bits, 0x04 (byte/word/dword) counts in bits too.
            data[1] = bit ? (byte)0x03 : (byte)0x04;
            // For a Word the length is 2 * 8 = 16; for a bit it is 1, matching the single byte
            // GetBytes returns for it.
            S7Transport.WriteWord(data, 2, bit ? 1 : bytes.Length * 8);
            Buffer.BlockCopy(bytes, 0, data, 4, bytes.Length);
            byte[] answerParameters;
            byte[] answer = Exchange(parameters, data, out answerParameters);
            // 0xFF is the item's success code; an empty data part is reported as code 0x00.
            if (answer.Length < 1 || answer[0] != 0xFF)
            {
                throw new S7Exception(String.Format("Writing {0} ({1}) failed: {2}", value.Name, value.Address, ItemError(answer.Length < 1 ? 0 : answer[0])));
            }
        }

        private void ReadJob(List<S7Value> job)
        {
            // Function 0x04, the item count, then one 12-byte specification per value in job
            // order; the answer items are read back in that same order.
            byte[] parameters = new byte[2 + 12 * job.Count];
            parameters[0] = 0x04;
            parameters[1] = (byte)job.Count;
            for (int i = 0; i < job.Count; i++)
            {
                WriteItemSpecification(parameters, 2 + 12 * i, job[i]);
            }
            byte[] answerParameters;
            byte[] data = Exchange(parameters, new byte[0], out answerParameters);

            int offset = 0;
            foreach (S7Value value in job)
            {
                // Each answer item needs at least its 4-byte header; a shorter data part means
                // items are missing.
                if (offset + 4 > data.Length)
                {
                    throw new IOException("The PLC answered with fewer items than asked");
                }
                if (data[offset] != 0xFF)
                {
                    throw new S7Exception(String.Format("Reading {0} ({1}) failed: {2}", value.Name, value.Address, ItemError(data[offset])));
                }
                // The word at offset 2 of the item header is the data length; its unit depends on
                // the transport size byte at offset 1.
                int length = S7Transport.ReadWord(data, offset + 2);
                // Transport sizes 0x03, 0x04 and 0x05 give the length in bits, the others in bytes.
                if (data[offset + 1] >= 0x03 && data[offset + 1] <= 0x05)
                {
                    // Rounds up to whole bytes: a bit answer of length 1 becomes 1 byte, 16 bits
                    // become 2.
                    length = (length + 7) / 8;
                }
                value.SetFromBytes(data, offset + 4);
                // Skips the header, the data and a pad byte for odd lengths, matching the count in
                // LoadValueList.
                offset += 4 + length + (length & 1);
            }
        }

        /// <summary>An S7ANY item: a bit as transport size 0x01, everything else as bytes (0x02).</summary>
        private static void WriteItemSpecification(byte[] buffer, int offset, S7Value value)
        {
            bool bit = value.DataType == S7Value.EnumDataType.Bit;
            // Bit address within the block: DB2.DBX28.1 gives 28 * 8 + 1 = 225, written over three
            // bytes at offsets 9 to 11; non-bit values use bit number 0.
            int bitAddress = value.ByteOffset * 8 + value.BitNumber;
            buffer[offset] = 0x12;
            buffer[offset + 1] = 0x0A;
            buffer[offset + 2] = 0x10;
            buffer[offset + 3] = bit ? (byte)0x01 : (byte)0x02;
            // Element count in units of the transport size: 1 for a bit, otherwise the byte count
            // from Size.
            S7Transport.WriteWord(buffer, offset + 4, value.Size);
            S7Transport.WriteWord(buffer, offset + 6, value.DBNumber);
            buffer[offset + 8] = AreaDataBlock;
            buffer[offset + 9] = (byte)(bitAddress >> 16);
            buffer[offset + 10] = (byte)(bitAddress >> 8);
            buffer[offset + 11] = (byte)bitAddress;
        }

        private static String ItemError(int code)
        {
            // Maps an item return code to text for exception messages; unknown codes show as hex.
            switch (code)
            {
                case 0x01: return "hardware fault";
                case 0x03: return "access denied";
                case 0x05: return "address out of range";
                case 0x06: return "data type not supported";
                case 0x07: return "data type inconsistent";
                case 0x0A: return "data block does not exist";
                default: return String.Format("error code 0x{0:X2}", code);
            }
        }

        private S7Transport Transport
        {
            get
            {
                S7Transport transport = _Transport;
                // The state check makes reads and writes during ConnectionLost throw at once
                // instead of waiting for a reconnect.
                if (transport == null || _ConnectionState != EnumConnectionState.Connected)
                {
                    throw new InvalidOperationException("The PLC is not connected");
                }
                return transport;
            }
        }

        private byte[] Exchange(byte[] parameters, byte[] data, out byte[] answerParameters)
        {
            try
            {
                // The lock is released before the catch runs, which matters because
                // OnConnectionBroken takes it again and raises its event outside it.
                lock (_Lock)
                {
                    return Transport.Exchange(S7Transport.RosctrJob, parameters, data, out answerParameters);
                }
            }
            catch (Exception ex) when (ex is IOException || ex is SocketException || ex is ObjectDisposedException)
            {
                // Only transport-level failures count as a broken connection; S7Exception and
                // InvalidOperationException pass through with the connection kept. The original
                // exception is rethrown to the caller.
                OnConnectionBroken();
                throw;
            }
        }

        private void Open()
        {
            String host;
            int port;
            // Throws InvalidOperationException when no address is set, before any socket is
            // created.
            _Settings.TCPSettings.GetEndPoint(out host, out port);
            S7Transport transport = new S7Transport();
            transport.Connect(host, port, _Settings.CpuRack, _Settings.CpuSlot);
            if (_Transport != null)
            {
                _Transport.Close();
            }
            _Transport = transport;
            _ConnectionState = EnumConnectionState.Connected;
        }

        private void OnConnectionBroken()
        {
            lock (_Lock)
            {
                // Only the first failure while connected gets past this check, so concurrent
                // failures raise ConnectionLost once and start one reconnect thread.
                if (_ConnectionState != EnumConnectionState.Connected)
                {
                    return;
                }
                _ConnectionState = EnumConnectionState.ConnectionLost;
                _Transport.Close();
                _Transport = null;
            }
            // Raised outside the lock: handlers may wait for the UI thread, which may be waiting for the lock.
            EventHandler lost = ConnectionLost;
            if (lost != null)
            {
                lost(this, EventArgs.Empty);
            }
            // A background thread, so it does not keep the process alive on exit.
            Thread reconnect = new Thread(Reconnect) { IsBackground = true, Name = "S7 reconnect" };
            reconnect.Start();
        }

        private void Reconnect()
        {
            while (true)
            {
                Thread.Sleep(ReconnectInterval);
                lock (_Lock)
                {
                    // Disconnect sets Disconnected and a successful Connect sets Connected; either
                    // ends the loop without raising Reconnected.
                    if (_ConnectionState != EnumConnectionState.ConnectionLost)
                    {
                        return;
                    }
                    try
                    {
                        Open();
                    }
                    catch (Exception)
                    {
                        // A failed Open leaves the state at ConnectionLost, so the next pass
                        // sleeps and tries again.
                        continue;
                    }
                }
                // Raised outside the lock for the same reason as ConnectionLost.
                EventHandler reconnected = Reconnected;
                if (reconnected != null)
                {
                    reconnected(this, EventArgs.Empty);
                }
                return;
            }
        }
    }
}
