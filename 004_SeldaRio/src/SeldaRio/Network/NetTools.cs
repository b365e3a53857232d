/*
 * Reports the local machine's IPv4 or IPv6 addresses by resolving the host's own name through DNS
 * and filtering the result by address family. It also checks outbound connectivity by trying a TCP
 * connection to a public web host on port 80. Every member is static and no state is kept between
 * calls.
 */
namespace SeldaRio.Network
{
    using Microsoft.VisualBasic.CompilerServices;
    using System;
    using System.Collections.Generic;
    using System.Net;
    using System.Net.Sockets;

    public class NetTools
    {
        public NetTools()
        {
        }

        public static List<IPAddress> GetLocalIPAdressesV4()
        {
            List<IPAddress> list = new List<IPAddress>();
            // Resolves the machine's own host name, so the list reflects the local DNS and hosts
            // configuration; if no address of the family is returned, the result is an empty list.
            foreach (IPAddress address in Dns.GetHostEntry(Dns.GetHostName()).AddressList)
            {
                if (address.AddressFamily == AddressFamily.InterNetwork)
                {
                    list.Add(address);
                }
            }
            return list;
        }

        public static List<IPAddress> GetLocalIPAdressesV6()
        {
            List<IPAddress> list = new List<IPAddress>();
            foreach (IPAddress address in Dns.GetHostEntry(Dns.GetHostName()).AddressList)
            {
                if (address.AddressFamily == AddressFamily.InterNetworkV6)
                {
                    list.Add(address);
                }
            }
            return list;
        }

        public static bool IsInternetConnected()
        {
            bool connected;
            try
            {
                // Any exception, whether from name resolution or a refused or timed-out
                // connection, is treated as not connected; the socket is closed at once without
                // sending data.
                new TcpClient("www.google.com", 80).Close();
                connected = true;
            }
            catch (Exception exception1)
            {
                ProjectData.SetProjectError(exception1);
                connected = false;
                ProjectData.ClearProjectError();
            }
            return connected;
        }
    }
}
