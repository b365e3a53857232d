/*
 * Carries S7 PDUs to a CPU over TCP. Connect opens the socket with a timeout, runs the COTP
 * handshake and the setup communication job, and records the agreed PDU size. Exchange then wraps
 * each PDU in a COTP data TPDU inside a TPKT, sends it, and waits for the answer, which ReceivePdu
 * may join from several TPDUs. The class holds no lock of its own; S7Connection serializes its
 * calls under _Lock. After Close, Exchange throws InvalidOperationException until the next
 * Connect.
 */
using System;
using System.IO;
using System.Net.Sockets;

namespace SeldaRio.PLC.S7
{
    /// <summary>
    /// One S7 connection to a CPU: TCP to the ISO-on-TCP port (RFC 1006 TPKT), a COTP connection
    /// whose destination TSAP names rack and slot, the S7 "setup communication" job that settles the
    /// PDU size, then S7 PDUs (job / ack_data / userdata) carried in COTP data TPDUs.
    /// </summary>
    public class S7Transport : IDisposable
    {
        /// <summary>
        /// Message types of the S7 header byte at offset 1; ack_data answers carry the 12-byte
        /// header with error class and code.
        /// </summary>
        public const byte RosctrJob = 0x01;
        public const byte RosctrAckData = 0x03;
        public const byte RosctrUserData = 0x07;

        /// <summary>
        /// PDU size offered in the setup job; the CPU may answer with a smaller one, and a larger
        /// answer is capped to this.
        /// </summary>
        private const int RequestedPduLength = 480;

        private TcpClient _Client;
        private NetworkStream _Stream;
        /// <summary>
        /// Incremented before each PDU; as a ushort it wraps from 65535 to 0.
        /// </summary>
        private ushort _PduReference;
        private int _PduLength = RequestedPduLength;
        /// <summary>
        /// Milliseconds for the connect wait and for socket send and receive timeouts; a change
        /// takes effect at the next Connect.
        /// </summary>
        private int _Timeout = 5000;

        /// <summary>PDU size agreed with the CPU.</summary>
        public int PduLength
        {
            get { return _PduLength; }
        }

        public int Timeout
        {
            get { return _Timeout; }
            set { _Timeout = value; }
        }

        public void Connect(String host, int port, int rack, int slot)
        {
            // Any previous connection is dropped first, so a failed Connect leaves the transport
            // closed.
            Close();
            TcpClient client = new TcpClient();
            try
            {
                IAsyncResult connecting = client.BeginConnect(host, port, null, null);
                // Waiting on the handle bounds the connect time to _Timeout; EndConnect then
                // rethrows any socket error of the attempt.
                if (!connecting.AsyncWaitHandle.WaitOne(_Timeout))
                {
                    throw new TimeoutException(String.Format("No answer from {0}:{1}", host, port));
                }
                client.EndConnect(connecting);
                client.NoDelay = true;
                client.ReceiveTimeout = _Timeout;
                client.SendTimeout = _Timeout;
                // Assigned before the handshake because SendTpkt, ReceiveTpkt and Exchange use
                // _Stream.
                _Client = client;
                _Stream = client.GetStream();

                // COTP connection request: source TSAP 01 00, destination TSAP 01 (PG) and rack/slot,
                // TPDU size 1024.
                byte[] request = new byte[] { 0x11, 0xE0, 0x00, 0x00, 0x00, 0x01, 0x00,
                    0xC0, 0x01, 0x0A,
                    0xC1, 0x02, 0x01, 0x00,
                    0xC2, 0x02, 0x01, (byte)((rack << 5) | (slot & 0x1F)) };
                // The last TSAP byte packs rack into the top three bits and slot into the low
                // five: rack 0, slot 2 gives 0x02; rack 1, slot 3 gives 0x23.
                SendTpkt(request);
                byte[] confirm = ReceiveTpkt();
                // Byte 1 of the COTP answer is its TPDU code; 0xD0 is a connection confirm, and
                // anything else counts as refusal.
                if (confirm.Length < 2 || confirm[1] != 0xD0)
                {
                    throw new IOException(String.Format("The CPU in rack {0}, slot {1} refused the connection", rack, slot));
                }

                // Setup communication: function 0xF0, a reserved byte, one outstanding job each
                // way, then the requested PDU size.
                byte[] parameters = new byte[] { 0xF0, 0x00, 0x00, 0x01, 0x00, 0x01,
                    (byte)(RequestedPduLength >> 8), (byte)(RequestedPduLength & 0xFF) };
                byte[] answer;
                Exchange(RosctrJob, parameters, new byte[0], out answer);
                // The agreed size is at offset 6 of the answer parameters; a CPU answering 240
                // gives 240, one answering 960 still gives 480.
                _PduLength = Math.Min(RequestedPduLength, ReadWord(answer, 6));
            }
            catch
            {
                // Closes the half-open client and clears the fields so IsOpen reports false after
                // any failure, then rethrows.
                client.Close();
                _Client = null;
                _Stream = null;
                throw;
            }
        }

        public bool IsOpen
        {
            get { return _Client != null; }
        }

        public void Close()
        {
            if (_Client != null)
            {
                _Client.Close();
                _Client = null;
                _Stream = null;
            }
        }

        public void Dispose()
        {
            Close();
        }

        /// <summary>
        /// Sends one S7 PDU and returns the data part of the answer; the answer's parameter part
        /// comes back in responseParameters. A header error of an ack_data answer throws S7Exception.
        /// </summary>
        public byte[] Exchange(byte rosctr, byte[] parameters, byte[] data, out byte[] responseParameters)
        {
            if (_Stream == null)
            {
                throw new InvalidOperationException("The connection to the PLC is not open");
            }
            _PduReference++;
            // S7 header: protocol id 0x32, message type, two reserved bytes, the reference, then
            // parameter and data lengths.
            byte[] pdu = new byte[10 + parameters.Length + data.Length];
            pdu[0] = 0x32;
            pdu[1] = rosctr;
            WriteWord(pdu, 4, _PduReference);
            WriteWord(pdu, 6, parameters.Length);
            WriteWord(pdu, 8, data.Length);
            Buffer.BlockCopy(parameters, 0, pdu, 10, parameters.Length);
            Buffer.BlockCopy(data, 0, pdu, 10 + parameters.Length, data.Length);

            byte[] tpdu = new byte[3 + pdu.Length];
            // COTP data TPDU: length indicator 2, code 0xF0, and 0x80 marking it as the last TPDU,
            // so each PDU is sent in one piece.
            tpdu[0] = 0x02;
            tpdu[1] = 0xF0;
            tpdu[2] = 0x80;
            Buffer.BlockCopy(pdu, 0, tpdu, 3, pdu.Length);
            SendTpkt(tpdu);

            byte[] answer = ReceivePdu();
            if (answer.Length < 10 || answer[0] != 0x32)
            {
                throw new IOException("The PLC answered with no S7 PDU");
            }
            // Ack_data and type 0x02 answers carry two extra header bytes with error class and
            // code; other types, such as userdata, have the 10-byte header.
            int headerLength = (answer[1] == RosctrAckData || answer[1] == 0x02) ? 12 : 10;
            if (headerLength == 12 && (answer[10] != 0 || answer[11] != 0))
            {
                throw new S7Exception(String.Format("The PLC refused the job (error class 0x{0:X2}, code 0x{1:X2})", answer[10], answer[11]));
            }
            // The lengths in the answer's header decide how the bytes after it split into
            // parameters and data.
            int parameterLength = ReadWord(answer, 6);
            int dataLength = ReadWord(answer, 8);
            responseParameters = new byte[parameterLength];
            Buffer.BlockCopy(answer, headerLength, responseParameters, 0, parameterLength);
            byte[] responseData = new byte[dataLength];
            Buffer.BlockCopy(answer, headerLength + parameterLength, responseData, 0, dataLength);
            return responseData;
        }

        /// <summary>Joins COTP data TPDUs until the one marked as last.</summary>
        private byte[] ReceivePdu()
        {
            MemoryStream pdu = new MemoryStream();
            while (true)
            {
                byte[] tpdu = ReceiveTpkt();
                // A TPDU that is too short or not a data TPDU is treated as the end of the
                // connection.
                if (tpdu.Length < 3 || tpdu[1] != 0xF0)
                {
                    throw new IOException("The PLC closed the connection");
                }
                // Byte 0 is the COTP length indicator, which excludes itself, so the payload
                // starts one byte later: 2 + 1 = 3 for a data TPDU.
                int headerLength = tpdu[0] + 1;
                pdu.Write(tpdu, headerLength, tpdu.Length - headerLength);
                // Bit 0x80 of the third byte marks the last TPDU; earlier ones are appended and
                // the loop reads on.
                if ((tpdu[2] & 0x80) != 0)
                {
                    return pdu.ToArray();
                }
            }
        }

        private void SendTpkt(byte[] payload)
        {
            byte[] packet = new byte[4 + payload.Length];
            // TPKT version 3, a reserved zero byte, then the total length including this 4-byte
            // header: an 18-byte payload is sent as 22 bytes.
            packet[0] = 0x03;
            WriteWord(packet, 2, packet.Length);
            Buffer.BlockCopy(payload, 0, packet, 4, payload.Length);
            _Stream.Write(packet, 0, packet.Length);
        }

        private byte[] ReceiveTpkt()
        {
            byte[] header = ReadExactly(4);
            if (header[0] != 0x03)
            {
                throw new IOException("The PLC answered with no RFC 1006 packet");
            }
            // The TPKT length counts its own header, so 4 is taken off to get the payload size.
            return ReadExactly(ReadWord(header, 2) - 4);
        }

        private byte[] ReadExactly(int count)
        {
            byte[] buffer = new byte[count];
            int offset = 0;
            while (offset < count)
            {
                // Read can return fewer bytes than asked, so the loop continues until count is
                // reached; 0 means the peer closed the stream.
                int read = _Stream.Read(buffer, offset, count - offset);
                if (read <= 0)
                {
                    throw new IOException("The PLC closed the connection");
                }
                offset += read;
            }
            return buffer;
        }

        public static int ReadWord(byte[] buffer, int offset)
        {
            // Big-endian 16-bit value: bytes 0x01 0xE0 give 480.
            return (buffer[offset] << 8) | buffer[offset + 1];
        }

        public static void WriteWord(byte[] buffer, int offset, int value)
        {
            // Keeps only the low 16 bits of value, high byte first.
            buffer[offset] = (byte)(value >> 8);
            buffer[offset + 1] = (byte)value;
        }
    }

    /// <summary>An error the PLC reported for a job or for one of its items.</summary>
    public class S7Exception : Exception
    {
        public S7Exception(String message) : base(message) { }
    }
}
