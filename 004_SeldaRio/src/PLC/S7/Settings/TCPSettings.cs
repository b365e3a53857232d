using System;

namespace SeldaRio.PLC.S7.Settings
{
    /// <summary>
    /// Where the CPU is reached over TCP. The address may carry its own port ("host:port"),
    /// otherwise Port is used (102, the ISO-on-TCP port of the CPU).
    /// </summary>
    public class TCPSettings
    {
        public const int DefaultPort = 102;

        private String _Address;
        private int _Port = DefaultPort;

        public String Address
        {
            get { return _Address; }
            set { _Address = value; }
        }

        public int Port
        {
            get { return _Port; }
            set { _Port = value; }
        }

        /// <summary>
        /// Splits Address into host and port; a single ':' separates a port given with the address.
        /// </summary>
        internal void GetEndPoint(out String host, out int port)
        {
            if (String.IsNullOrEmpty(_Address))
            {
                throw new InvalidOperationException("No PLC address set");
            }
            host = _Address.Trim();
            port = _Port;
            int colon = host.IndexOf(':');
            if (colon > 0 && colon == host.LastIndexOf(':'))
            {
                port = int.Parse(host.Substring(colon + 1));
                host = host.Substring(0, colon);
            }
        }
    }
}
