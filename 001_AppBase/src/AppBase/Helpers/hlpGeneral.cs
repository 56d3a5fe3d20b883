using System;
using System.Linq;
using System.Net;
using System.Net.Sockets;

namespace APPBASE.Helpers
{
    public class hlpGeneral
    {
        /// <summary>
        /// Values stamped into the audit columns (ADTRL_IP, ADTRL_DT) of each record saved.
        /// </summary>
        public class ClientSystemInfo
        {
            /// <summary>
            /// The IPv4 address of this workstation, or null when it has none.
            /// </summary>
            public static string getClientIPAddress()
            {
                try
                {
                    IPAddress loIP = Dns.GetHostAddresses(Dns.GetHostName()).FirstOrDefault(a => a.AddressFamily == AddressFamily.InterNetwork);
                    return loIP == null ? null : loIP.ToString();
                }
                catch (SocketException)
                {
                    return null;
                }
            }

            public static DateTime? getAppDateTime()
            {
                return DateTime.Now;
            }
        }
    }
}
