// Stand-in for the socket communication library (KMComFulWrapper) that the LMU plug-in's
// registration panel uses to read and write the HDD-full operation of a device without OpenAPI,
// answered by the simulated devices of MfpSim.cs. Calls other than KMCF_GetErrCode return non-zero
// on success; after a failure KMCF_GetErrCode tells why: 100 no answer (the device is not in the
// file or neither socket port matches), 101 wrong administrator password, 102 no HDD,
// 103 not initialized, 220 the device's job-log function version is not supported.
// The library shows no password prompt: the password and saved flag come back as they went in.
using System;
using System.Text;
using System.Xml;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
    public static class KMComFulWrapper
    {
        private const uint ERR_TIMEOUT = 100;
        private const uint ERR_PASSWORD = 101;
        private const uint ERR_NO_HDD = 102;
        private const uint ERR_NOT_INITIALIZED = 103;
        private const uint ERR_LOG_VERSION = 220;

        /// <summary>nErrType for a device without an HDD.</summary>
        private const int ERRTYPE_NO_HDD = 1;

        private static bool s_bInit;
        private static uint s_uiErrCode;

        public static int KMCF_Initialize(string sAppName, string sIniPath, string sLanguage, string sRegion)
        {
            s_bInit = true;
            s_uiErrCode = 0;
            return 1;
        }

        public static int KMCF_Uninitialize()
        {
            s_bInit = false;
            return 1;
        }

        public static uint KMCF_GetErrCode()
        {
            return s_uiErrCode;
        }

        /// <summary>
        /// nOperation: 0 overwrite, 1 stop. nErrType is 1 for a device without an HDD, else 0
        /// with the reason in KMCF_GetErrCode.
        /// </summary>
        public static int KMCF_GetOperationofHDDFull(IntPtr hWnd, string sHostAddr, string sMacAddr, string sRegName,
            string sSysName, string sModelName, StringBuilder sbPass, int nPassSize, ref int nSaved,
            int nPort, int nSslPort, ref int nOperation, ref int nErrType)
        {
            nErrType = 0;
            XmlElement dev;
            if (!Open(sHostAddr, sbPass, nPort, nSslPort, out dev))
            {
                return 0;
            }
            if (!MfpSim.Flag(dev, "hdd", true))
            {
                s_uiErrCode = ERR_NO_HDD;
                nErrType = ERRTYPE_NO_HDD;
                return 0;
            }
            nOperation = MfpSim.StopWhenFull(dev) ? 1 : 0;
            return 1;
        }

        /// <summary>
        /// Writes nOperation (0 overwrite, 1 stop). nErrAdm is 1 when the administrator password
        /// is refused; nErrType as for KMCF_GetOperationofHDDFull.
        /// </summary>
        public static int KMCF_SetOperationofHDDFull(IntPtr hWnd, string sHostAddr, string sMacAddr, string sRegName,
            string sSysName, string sModelName, StringBuilder sbPass, int nPassSize, ref int nSaved,
            int nPort, int nSslPort, int nOperation, ref int nErrAdm, ref int nErrType)
        {
            if (nOperation != 0 && nOperation != 1)
            {
                throw new ArgumentOutOfRangeException("nOperation");
            }
            nErrAdm = 0;
            nErrType = 0;
            lock (MfpSim.Lock)
            {
                XmlElement dev;
                if (!Open(sHostAddr, sbPass, nPort, nSslPort, out dev))
                {
                    nErrAdm = (s_uiErrCode == ERR_PASSWORD) ? 1 : 0;
                    return 0;
                }
                if (!MfpSim.Flag(dev, "hdd", true))
                {
                    s_uiErrCode = ERR_NO_HDD;
                    nErrType = ERRTYPE_NO_HDD;
                    return 0;
                }
                dev.SetAttribute("hddFull", nOperation == 1 ? "stop" : "overwrite");
                MfpSim.Save(dev);
                return 1;
            }
        }

        private static bool Open(string sHostAddr, StringBuilder sbPass, int nPort, int nSslPort, out XmlElement dev)
        {
            dev = null;
            if (!s_bInit)
            {
                s_uiErrCode = ERR_NOT_INITIALIZED;
                return false;
            }
            dev = MfpSim.FindDevice(sHostAddr);
            // Without given ports any port answers; otherwise the plain or the SSL one must match.
            bool bAnswers = dev != null && (!dev.HasAttribute("tcpPort") && !dev.HasAttribute("tcpSslPort")
                || dev.HasAttribute("tcpPort") && MfpSim.PortOpen(dev, "tcpPort", nPort)
                || dev.HasAttribute("tcpSslPort") && MfpSim.PortOpen(dev, "tcpSslPort", nSslPort));
            if (!bAnswers)
            {
                s_uiErrCode = ERR_TIMEOUT;
                return false;
            }
            if (!MfpSim.Flag(dev, "jobLogFunc", true))
            {
                s_uiErrCode = ERR_LOG_VERSION;
                return false;
            }
            if (sbPass.ToString() != MfpSim.Text(dev, "adminPassword", ""))
            {
                s_uiErrCode = ERR_PASSWORD;
                return false;
            }
            s_uiErrCode = 0;
            return true;
        }
    }
}
