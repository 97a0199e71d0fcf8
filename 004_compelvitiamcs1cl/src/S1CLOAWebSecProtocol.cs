/*
 * Enables TLS 1.1 and TLS 1.2 in the process-wide ServicePointManager.SecurityProtocol setting
 * while keeping whatever protocols are already on. The setting affects connections the process
 * opens after the call.
 */
namespace com.pelvitia.mc.s1.cl
{
    using System;
    using System.Net;

    public class S1CLOAWebSecProtocol
    {
        private const uint SECURITY_PROTOCOL_SSL3_0 = 0x30;
        private const uint SECURITY_PROTOCOL_TLS1_0 = 0xc0;
        private const uint SECURITY_PROTOCOL_TLS1_1 = 0x300;
        private const uint SECURITY_PROTOCOL_TLS1_2 = 0xc00;

        public static void setTlsProtocol()
        {
            // Each flag is OR-ed in only when missing, so repeated calls leave the setting as it
            // is and never clear protocols that were already enabled.
            if (!System.Net.ServicePointManager.SecurityProtocol.HasFlag(System.Net.SecurityProtocolType.Tls11))
            {
                System.Net.ServicePointManager.SecurityProtocol |= System.Net.SecurityProtocolType.Tls11;
            }
            if (!System.Net.ServicePointManager.SecurityProtocol.HasFlag(System.Net.SecurityProtocolType.Tls12))
            {
                System.Net.ServicePointManager.SecurityProtocol |= System.Net.SecurityProtocolType.Tls12;
            }
        }
    }
}
