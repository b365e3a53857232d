// PLC stand-in: one client connection to the stand-in CPU, answering TPKT/COTP and the S7 jobs the suite sends.
using System;
using System.Collections.Generic;
using System.IO;
using System.Net.Sockets;

namespace S7Plc
{
    public class S7Session
    {
        private const int MaxPduLength = 960;

        private readonly TcpClient _Client;
        private readonly PlcMemory _Memory;
        private NetworkStream _Stream;
        private int _PduLength = 240;

        public S7Session(TcpClient client, PlcMemory memory)
        {
            _Client = client;
            _Memory = memory;
        }

        public void Run()
        {
            try
            {
                _Stream = _Client.GetStream();
                while (true)
                {
                    byte[] tpdu = ReceiveTpkt();
                    if (tpdu == null)
                    {
                        return;
                    }
                    switch (tpdu[1])
                    {
                        case 0xE0:
                            if (!ConnectionRequest(tpdu))
                            {
                                return;
                            }
                            break;
                        case 0xF0:
                            byte[] answer = Answer(tpdu, tpdu[0] + 1);
                            byte[] data = new byte[3 + answer.Length];
                            data[0] = 0x02;
                            data[1] = 0xF0;
                            data[2] = 0x80;
                            Buffer.BlockCopy(answer, 0, data, 3, answer.Length);
                            SendTpkt(data);
                            break;
                        default:
                            return;
                    }
                }
            }
            catch (IOException)
            {
            }
            finally
            {
                _Client.Close();
            }
        }

        /// <summary>
        /// COTP connection request: confirmed when the destination TSAP names this CPU's rack/slot,
        /// answered with a disconnect request otherwise.
        /// </summary>
        private bool ConnectionRequest(byte[] tpdu)
        {
            int sourceRef = Word(tpdu, 4);
            int rackSlot = -1;
            int tpduSizeCode = 0x0A;
            for (int i = 7; i + 1 < tpdu.Length; i += 2 + tpdu[i + 1])
            {
                if (tpdu[i] == 0xC2 && tpdu[i + 1] == 2)
                {
                    rackSlot = tpdu[i + 3];
                }
                else if (tpdu[i] == 0xC0)
                {
                    tpduSizeCode = tpdu[i + 2];
                }
            }
            bool accepted = rackSlot == ((_Memory.Rack << 5) | _Memory.Slot);
            byte[] answer = accepted
                ? new byte[] { 9, 0xD0, (byte)(sourceRef >> 8), (byte)sourceRef, 0x00, 0x01, 0x00, 0xC0, 0x01, (byte)tpduSizeCode }
                : new byte[] { 6, 0x80, (byte)(sourceRef >> 8), (byte)sourceRef, 0x00, 0x01, 0x00 };
            SendTpkt(answer);
            if (!accepted)
            {
                Console.WriteLine("Refused a connection to rack {0}, slot {1}", rackSlot >> 5, rackSlot & 0x1F);
            }
            return accepted;
        }

        private byte[] Answer(byte[] buffer, int start)
        {
            byte[] pdu = new byte[buffer.Length - start];
            Buffer.BlockCopy(buffer, start, pdu, 0, pdu.Length);
            if (pdu.Length < 10 || pdu[0] != 0x32)
            {
                throw new IOException("no S7 PDU");
            }
            int reference = Word(pdu, 4);
            int parameterLength = Word(pdu, 6);
            int dataLength = Word(pdu, 8);
            byte[] parameters = Slice(pdu, 10, parameterLength);
            byte[] data = Slice(pdu, 10 + parameterLength, dataLength);

            if (pdu[1] == 0x07)
            {
                return UserData(reference, parameters, data);
            }
            if (pdu[1] != 0x01 || parameters.Length == 0)
            {
                return AckData(reference, 0x81, 0x04, new byte[0], new byte[0]);
            }
            switch (parameters[0])
            {
                case 0xF0:
                    // The agreed length is stored, but no answer below is checked against it,
                    // while a real CPU never sends a PDU longer than the one agreed in setup.
                    _PduLength = Math.Min(Word(parameters, 6), MaxPduLength);
                    byte[] setup = Slice(parameters, 0, 8);
                    setup[6] = (byte)(_PduLength >> 8);
                    setup[7] = (byte)_PduLength;
                    return AckData(reference, 0, 0, setup, new byte[0]);
                case 0x04:
                    return ReadVar(reference, parameters);
                case 0x05:
                    return WriteVar(reference, parameters, data);
                default:
                    return AckData(reference, 0x81, 0x04, new byte[0], new byte[0]);
            }
        }

        private static readonly int[] ElementSizes = { 0, 1, 1, 1, 2, 2, 4, 4, 4 };

        /// <summary>Reads S7ANY items of the data block area; bits come back as transport size 0x03, bytes as 0x04.</summary>
        private byte[] ReadVar(int reference, byte[] parameters)
        {
            int count = parameters[1];
            MemoryStream data = new MemoryStream();
            for (int i = 0; i < count; i++)
            {
                int item = 2 + 12 * i;
                int transportSize = parameters[item + 3];
                int length = Word(parameters, item + 4);
                int db = Word(parameters, item + 6);
                int area = parameters[item + 8];
                int bitAddress = (parameters[item + 9] << 16) | (parameters[item + 10] << 8) | parameters[item + 11];
                bool bit = transportSize == 0x01;
                byte[] value = new byte[bit ? 1 : length * (transportSize < ElementSizes.Length ? ElementSizes[transportSize] : 0)];
                byte code;
                // Every memory area other than data blocks (0x84) gets return code 0x0A, here and
                // in WriteVar, whereas a real S7 CPU also serves inputs, outputs, flags and its
                // other areas.
                if (area != 0x84)
                {
                    code = 0x0A;
                }
                else if (value.Length == 0 || (bit && length != 1))
                {
                    code = 0x06;
                }
                else
                {
                    code = _Memory.Read(db, bitAddress >> 3, value);
                    if (bit)
                    {
                        value[0] = (byte)((value[0] >> (bitAddress & 7)) & 1);
                    }
                }
                if (code != 0xFF)
                {
                    data.Write(new byte[] { code, 0x00, 0x00, 0x00 }, 0, 4);
                }
                else
                {
                    int bits = bit ? 1 : value.Length * 8;
                    data.Write(new byte[] { 0xFF, (byte)(bit ? 0x03 : 0x04), (byte)(bits >> 8), (byte)bits }, 0, 4);
                    data.Write(value, 0, value.Length);
                    if ((value.Length & 1) != 0 && i < count - 1)
                    {
                        data.WriteByte(0);
                    }
                }
            }
            return AckData(reference, 0, 0, new byte[] { 0x04, (byte)count }, data.ToArray());
        }

        private byte[] WriteVar(int reference, byte[] parameters, byte[] data)
        {
            int count = parameters[1];
            byte[] codes = new byte[count];
            int offset = 0;
            for (int i = 0; i < count; i++)
            {
                int item = 2 + 12 * i;
                int transportSize = parameters[item + 3];
                int db = Word(parameters, item + 6);
                int area = parameters[item + 8];
                int bitAddress = (parameters[item + 9] << 16) | (parameters[item + 10] << 8) | parameters[item + 11];
                int dataTransportSize = data[offset + 1];
                int length = Word(data, offset + 2);
                if (dataTransportSize == 0x03 || dataTransportSize == 0x04 || dataTransportSize == 0x05)
                {
                    length = (length + 7) / 8;
                }
                byte[] value = Slice(data, offset + 4, length);
                offset += 4 + length + (length & 1);
                if (area != 0x84)
                {
                    codes[i] = 0x0A;
                }
                else
                {
                    codes[i] = _Memory.Write(db, bitAddress >> 3, transportSize == 0x01 ? bitAddress & 7 : -1, value);
                }
            }
            return AckData(reference, 0, 0, new byte[] { 0x05, (byte)count }, codes);
        }

        /// <summary>
        /// Userdata: only "read SZL" (CPU functions group 4, subfunction 1) is served; the answer holds
        /// the list's records, or return code 0x0A when the CPU has no such list.
        /// </summary>
        private byte[] UserData(int reference, byte[] parameters, byte[] data)
        {
            // Only the SZL read is served, and every other userdata function gets return code
            // 0x0A, whereas a real CPU also answers other groups, such as its clock and block
            // functions.
            bool readSzl = parameters.Length >= 8 && parameters[5] == 0x44 && parameters[6] == 0x01 && data.Length >= 8;
            byte sequence = parameters.Length >= 8 ? parameters[7] : (byte)0;
            byte[] answerParameters = new byte[] { 0x00, 0x01, 0x12, 0x08, 0x12, 0x84, parameters.Length > 6 ? parameters[6] : (byte)0, sequence, 0x00, 0x00, 0x00, 0x00 };
            // The whole list goes back in one userdata answer marked as the last data unit, while
            // a real CPU splits a list too long for the PDU into fragments that the client fetches
            // one after another.
            List<byte[]> records = readSzl ? _Memory.GetSzl(Word(data, 4), Word(data, 6)) : null;
            if (records == null)
            {
                answerParameters[10] = 0xD4;
                answerParameters[11] = 0x01;
                return UserDataPdu(reference, answerParameters, new byte[] { 0x0A, 0x00, 0x00, 0x00 });
            }
            int recordLength = records.Count > 0 ? records[0].Length : 0;
            byte[] answer = new byte[12 + recordLength * records.Count];
            answer[0] = 0xFF;
            answer[1] = 0x09;
            SetWord(answer, 2, answer.Length - 4);
            answer[4] = data[4];
            answer[5] = data[5];
            answer[6] = data[6];
            answer[7] = data[7];
            SetWord(answer, 8, recordLength);
            SetWord(answer, 10, records.Count);
            for (int i = 0; i < records.Count; i++)
            {
                Buffer.BlockCopy(records[i], 0, answer, 12 + i * recordLength, Math.Min(recordLength, records[i].Length));
            }
            return UserDataPdu(reference, answerParameters, answer);
        }

        private static byte[] AckData(int reference, byte errorClass, byte errorCode, byte[] parameters, byte[] data)
        {
            byte[] pdu = new byte[12 + parameters.Length + data.Length];
            pdu[0] = 0x32;
            pdu[1] = 0x03;
            SetWord(pdu, 4, reference);
            SetWord(pdu, 6, parameters.Length);
            SetWord(pdu, 8, data.Length);
            pdu[10] = errorClass;
            pdu[11] = errorCode;
            Buffer.BlockCopy(parameters, 0, pdu, 12, parameters.Length);
            Buffer.BlockCopy(data, 0, pdu, 12 + parameters.Length, data.Length);
            return pdu;
        }

        private static byte[] UserDataPdu(int reference, byte[] parameters, byte[] data)
        {
            byte[] pdu = new byte[10 + parameters.Length + data.Length];
            pdu[0] = 0x32;
            pdu[1] = 0x07;
            SetWord(pdu, 4, reference);
            SetWord(pdu, 6, parameters.Length);
            SetWord(pdu, 8, data.Length);
            Buffer.BlockCopy(parameters, 0, pdu, 10, parameters.Length);
            Buffer.BlockCopy(data, 0, pdu, 10 + parameters.Length, data.Length);
            return pdu;
        }

        private byte[] ReceiveTpkt()
        {
            byte[] header = new byte[4];
            if (!ReadExactly(header, true))
            {
                return null;
            }
            if (header[0] != 0x03)
            {
                throw new IOException("no RFC 1006 packet");
            }
            byte[] payload = new byte[Word(header, 2) - 4];
            ReadExactly(payload, false);
            return payload;
        }

        private bool ReadExactly(byte[] buffer, bool endAllowed)
        {
            int offset = 0;
            while (offset < buffer.Length)
            {
                int read = _Stream.Read(buffer, offset, buffer.Length - offset);
                if (read <= 0)
                {
                    if (endAllowed && offset == 0)
                    {
                        return false;
                    }
                    throw new IOException("connection closed");
                }
                offset += read;
            }
            return true;
        }

        private void SendTpkt(byte[] payload)
        {
            byte[] packet = new byte[4 + payload.Length];
            packet[0] = 0x03;
            SetWord(packet, 2, packet.Length);
            Buffer.BlockCopy(payload, 0, packet, 4, payload.Length);
            _Stream.Write(packet, 0, packet.Length);
        }

        private static byte[] Slice(byte[] buffer, int offset, int length)
        {
            byte[] part = new byte[length];
            Buffer.BlockCopy(buffer, offset, part, 0, length);
            return part;
        }

        private static int Word(byte[] buffer, int offset)
        {
            return (buffer[offset] << 8) | buffer[offset + 1];
        }

        private static void SetWord(byte[] buffer, int offset, int value)
        {
            buffer[offset] = (byte)(value >> 8);
            buffer[offset + 1] = (byte)value;
        }
    }
}
