// Stand-in for DotNetSiemensPLCToolBoxLibrary (not served by the registry), written from the calls of
// 006 FieldbusDiagnostic: connects to the CPU named by a PLCConnectionConfiguration and reads system status
// lists (SZL) with the S7 userdata job "read SZL" (CPU functions, subfunction 1).
using System;
using System.Collections.Generic;
using DotNetSiemensPLCToolBoxLibrary.Communication.S7_xxx;
using SeldaRio.PLC.S7;

namespace DotNetSiemensPLCToolBoxLibrary.Communication
{
    public class PLCConnection
    {
        private readonly PLCConnectionConfiguration _Configuration;
        private readonly S7Transport _Transport = new S7Transport();
        private byte _Sequence;

        public PLCConnection(PLCConnectionConfiguration configuration)
        {
            _Configuration = configuration;
        }

        public void Connect()
        {
            // An address "host:port" (as the suite's PLC addresses may carry) overrides Port.
            string host = _Configuration.CpuIP;
            int port = _Configuration.Port;
            int colon = host.IndexOf(':');
            if (colon > 0 && colon == host.LastIndexOf(':'))
            {
                port = int.Parse(host.Substring(colon + 1));
                host = host.Substring(0, colon);
            }
            _Transport.Connect(host, port, _Configuration.CpuRack, _Configuration.CpuSlot);
        }

        public void Disconnect()
        {
            _Transport.Close();
        }

        /// <summary>
        /// Reads list SZL_ID with index SZL_Index. Records of a list "xy74" (CPU LEDs) come back as
        /// xy74Dataset, all others as DefaultSZLDataset.
        /// </summary>
        public SZLData PLCGetSZL(ushort SZL_ID, ushort SZL_Index)
        {
            byte[] parameters = new byte[] { 0x00, 0x01, 0x12, 0x04, 0x11, 0x44, 0x01, _Sequence++ };
            byte[] data = new byte[] { 0xFF, 0x09, 0x00, 0x04, (byte)(SZL_ID >> 8), (byte)SZL_ID, (byte)(SZL_Index >> 8), (byte)SZL_Index };
            byte[] answerParameters;
            byte[] answer = _Transport.Exchange(S7Transport.RosctrUserData, parameters, data, out answerParameters);
            if (answer.Length < 12 || answer[0] != 0xFF)
            {
                throw new Exception(string.Format("The PLC has no SZL 0x{0:X4} index 0x{1:X4}", SZL_ID, SZL_Index));
            }

            int recordLength = S7Transport.ReadWord(answer, 8);
            int recordCount = S7Transport.ReadWord(answer, 10);
            List<SZLDataset> records = new List<SZLDataset>();
            for (int i = 0; i < recordCount; i++)
            {
                byte[] record = new byte[recordLength];
                Buffer.BlockCopy(answer, 12 + i * recordLength, record, 0, recordLength);
                if ((SZL_ID & 0xFF) == 0x74)
                {
                    records.Add(new xy74Dataset(record));
                }
                else
                {
                    records.Add(new DefaultSZLDataset(record));
                }
            }
            return new SZLData { SZLDaten = records.ToArray() };
        }
    }
}
