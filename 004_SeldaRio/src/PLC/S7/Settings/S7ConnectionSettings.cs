using System;

namespace SeldaRio.PLC.S7.Settings
{
    /// <summary>
    /// Settings of an S7Connection: how the CPU is reached and where it sits in its rack.
    /// </summary>
    public class S7ConnectionSettings
    {
        /// <summary>
        /// The connection types the callers choose; both are opened as ISO-on-TCP to
        /// TCPSettings.Address.
        /// </summary>
        public enum EnumConnectionType
        {
            TCP,
            FB
        }

        private EnumConnectionType _ConnectionType = EnumConnectionType.TCP;
        private TCPSettings _TCPSettings = new TCPSettings();
        private int _CpuRack = 0;
        private int _CpuSlot = 2;

        public EnumConnectionType ConnectionType
        {
            get { return _ConnectionType; }
            set { _ConnectionType = value; }
        }

        public TCPSettings TCPSettings
        {
            get { return _TCPSettings; }
        }

        public int CpuRack
        {
            get { return _CpuRack; }
            set { _CpuRack = value; }
        }

        public int CpuSlot
        {
            get { return _CpuSlot; }
            set { _CpuSlot = value; }
        }
    }
}
