using System;
using System.ComponentModel;
using SeldaRio.BatchXpert.DataBase;
using SeldaRio.BatchXpert.DataBase.BatchConfiguration;
using SeldaRio.PLC.S7;

namespace SeldaRio.BatchXpert.PLC
{
    /// <summary>
    /// The connection to one PLC of the batch configuration: where it is reached (IPAdress, may carry ":port"), rack
    /// and slot of its CPU. Opened on the first read and kept open; reopened when it broke.
    /// </summary>
    [DesignerCategory("code")]
    public class BxPlcConnection : Component
    {
        private readonly object _Lock = new object();
        private readonly S7Connection _Connection = new S7Connection();
        private int _PLCNo = 1;
        private string _IPAdress;
        private int _Rack = 0;
        private int _CpuSlot = 2;

        public BxPlcConnection()
        {
        }

        public BxPlcConnection(SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC Plc)
        {
            Configure(Plc);
        }

        public int PLCNo
        {
            get { return _PLCNo; }
            set { _PLCNo = value; }
        }

        public string IPAdress
        {
            get { return _IPAdress; }
            set { _IPAdress = value; }
        }

        public int Rack
        {
            get { return _Rack; }
            set { _Rack = value; }
        }

        public int CpuSlot
        {
            get { return _CpuSlot; }
            set { _CpuSlot = value; }
        }

        /// <summary>
        /// Takes address, rack and slot of PLC PLCNo from the batch configuration; a PLCNo below 0 keeps the settings
        /// the connection has.
        /// </summary>
        public void Configure(BatchConfig BatchConfig, int PLCNo)
        {
            if (PLCNo < 0)
            {
                return;
            }
            Configure(SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC.GetPLC(BatchConfig, PLCNo));
        }

        private void Configure(SeldaRio.BatchXpert.DataBase.BatchConfiguration.PLC Plc)
        {
            _PLCNo = Plc.No;
            _IPAdress = Plc.Adress;
            S7PlcConnectionParameters parameters = Plc.ConectionParameters as S7PlcConnectionParameters;
            if (parameters != null)
            {
                _Rack = parameters.Rack;
                _CpuSlot = parameters.Slot;
            }
        }

        /// <summary>Reads the values, connecting first where the connection is not open.</summary>
        internal void LoadValueList(S7ValueList Values)
        {
            lock (_Lock)
            {
                Open();
                _Connection.LoadValueList(Values);
            }
        }

        /// <summary>Writes the values one by one, connecting first where the connection is not open.</summary>
        internal void WriteValueList(S7ValueList Values)
        {
            lock (_Lock)
            {
                Open();
                foreach (S7Value value in Values)
                {
                    _Connection.WriteValue(value);
                }
            }
        }

        private void Open()
        {
            if (_Connection.ConnectionState != S7Connection.EnumConnectionState.Connected)
            {
                _Connection.Disconnect();
                _Connection.Settings.TCPSettings.Address = _IPAdress;
                _Connection.Settings.CpuRack = _Rack;
                _Connection.Settings.CpuSlot = _CpuSlot;
                _Connection.Connect();
            }
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                _Connection.Disconnect();
            }
            base.Dispose(disposing);
        }
    }
}
