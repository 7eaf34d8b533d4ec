// Stand-in for the OpenAPI job-log library: the calls the LMU plug-in's registration panel makes
// to read and write a device's job-log settings, answered by the simulated devices of MfpSim.cs.
// Every request checks the connection (the device is in the file and serves the scheme and port
// given to SetMfpInfo, else a timeout), then the OpenAPI account, then, where the call takes it,
// the administrator password.
using System;
using System.Security.Cryptography.X509Certificates;
using System.Xml;

namespace DRADEVIO.bt.psda.Plugin.LMU.OpenAPI
{
    public class JobLogManager
    {
        private const int POLICY_HDD_OVERWRITE = 1;
        private const int POLICY_HDD_STOPJOB = 2;

        private string m_sHost;
        private int m_nPort;
        private bool m_bSsl;

        /// <summary>
        /// Asks the device for its own SSL flag and OpenAPI ports; false when it does not answer.
        /// </summary>
        public bool GetOpenApiConfig(string sHost, int nTimeout, ref bool bSsl, ref int nPort, ref int nSslPort)
        {
            XmlElement dev = MfpSim.FindDevice(sHost);
            if (dev == null || !MfpSim.Flag(dev, "reportsConfig", true))
            {
                return false;
            }
            bSsl = MfpSim.Flag(dev, "https", true);
            nPort = int.Parse(MfpSim.Text(dev, "httpPort", "80"));
            nSslPort = int.Parse(MfpSim.Text(dev, "httpsPort", "443"));
            return true;
        }

        /// <summary>
        /// Chooses the device and connection for the following calls; false for an empty host or
        /// a port out of range.
        /// </summary>
        public bool SetMfpInfo(string sHost, int nPort, bool bSsl, int nTimeout)
        {
            if (string.IsNullOrEmpty(sHost) || nPort <= 0 || nPort > 65535)
            {
                return false;
            }
            m_sHost = sHost;
            m_nPort = nPort;
            m_bSsl = bSsl;
            return true;
        }

        /// <summary>
        /// Checks the device's function version; the connection itself is first used by the
        /// requests, so an unanswered address still initializes.
        /// </summary>
        public LogManageErrorCode Initialize()
        {
            if (m_sHost == null)
            {
                return LogManageErrorCode.LMU_OPENAPI_CONNECTTIMEOUT;
            }
            XmlElement dev = MfpSim.FindDevice(m_sHost);
            if (dev != null && !MfpSim.Flag(dev, "jobLogFunc", true))
            {
                return LogManageErrorCode.LMU_INVALID_MFP_FUNC_VERSION;
            }
            return LogManageErrorCode.LMU_NO_ERROR;
        }

        public LogManageErrorCode IsLogFileCreating(string sLoginName, string sPass, ref bool bCreating, ref X509Certificate cert)
        {
            XmlElement dev;
            LogManageErrorCode nRes = Open(sLoginName, sPass, out dev);
            if (nRes == LogManageErrorCode.LMU_NO_ERROR)
            {
                bCreating = MfpSim.Flag(dev, "jobLogCreating", false);
            }
            return nRes;
        }

        public LogManageErrorCode TestAuthentication(string sLoginName, string sPass, string sAdminPass, ref X509Certificate cert)
        {
            XmlElement dev;
            return OpenAdmin(sLoginName, sPass, sAdminPass, out dev);
        }

        public LogManageErrorCode GetJobLogVersion(string sLoginName, string sPass, ref int nMajor, ref int nMinor)
        {
            XmlElement dev;
            LogManageErrorCode nRes = Open(sLoginName, sPass, out dev);
            if (nRes == LogManageErrorCode.LMU_NO_ERROR)
            {
                string[] aryVer = MfpSim.Text(dev, "jobLogVersion", "2.1").Split('.');
                nMajor = int.Parse(aryVer[0]);
                nMinor = int.Parse(aryVer[1]);
            }
            return nRes;
        }

        /// <summary>
        /// Whether the job-log application is installed and whether it is set.
        /// </summary>
        public LogManageErrorCode SearchJobApp(string sLoginName, string sPass, ref bool bInstalled, ref bool bSet)
        {
            XmlElement dev;
            LogManageErrorCode nRes = Open(sLoginName, sPass, out dev);
            if (nRes == LogManageErrorCode.LMU_NO_ERROR)
            {
                bInstalled = MfpSim.Flag(dev, "appInstalled", false);
                bSet = MfpSim.Flag(dev, "appSet", false);
            }
            return nRes;
        }

        public LogManageErrorCode GetDeviceSetting(string sLoginName, string sPass, string sAdminPass,
            ref bool bReceive, ref int nPolicy, ref bool bUseHDD, ref bool bUseRequestAccount, ref bool bUseWatchDog)
        {
            XmlElement dev;
            LogManageErrorCode nRes = OpenAdmin(sLoginName, sPass, sAdminPass, out dev);
            if (nRes == LogManageErrorCode.LMU_NO_ERROR)
            {
                bReceive = MfpSim.Flag(dev, "receive", false);
                nPolicy = MfpSim.StopWhenFull(dev) ? POLICY_HDD_STOPJOB : POLICY_HDD_OVERWRITE;
                bUseHDD = MfpSim.Flag(dev, "hdd", true);
                bUseRequestAccount = MfpSim.Flag(dev, "requestAccount", false);
                bUseWatchDog = MfpSim.Flag(dev, "watchDog", false);
            }
            return nRes;
        }

        /// <summary>
        /// Writes receive, the HDD-full policy (1 or 2) and the other two settings; bUseHDD reports
        /// hardware and is not written. Refused on a device without an HDD.
        /// </summary>
        public LogManageErrorCode SetDeviceSetting(string sLoginName, string sPass, string sAdminPass,
            bool bReceive, int nPolicy, bool bUseHDD, bool bUseRequestAccount, bool bUseWatchDog)
        {
            if (nPolicy != POLICY_HDD_OVERWRITE && nPolicy != POLICY_HDD_STOPJOB)
            {
                throw new ArgumentOutOfRangeException("nPolicy");
            }
            lock (MfpSim.Lock)
            {
                XmlElement dev;
                LogManageErrorCode nRes = OpenAdmin(sLoginName, sPass, sAdminPass, out dev);
                if (nRes != LogManageErrorCode.LMU_NO_ERROR)
                {
                    return nRes;
                }
                if (!MfpSim.Flag(dev, "hdd", true))
                {
                    return LogManageErrorCode.LMU_MFP_HDD_NOT_INSTALLED;
                }
                MfpSim.SetFlag(dev, "receive", bReceive);
                dev.SetAttribute("hddFull", nPolicy == POLICY_HDD_STOPJOB ? "stop" : "overwrite");
                MfpSim.SetFlag(dev, "requestAccount", bUseRequestAccount);
                MfpSim.SetFlag(dev, "watchDog", bUseWatchDog);
                MfpSim.Save(dev);
                return LogManageErrorCode.LMU_NO_ERROR;
            }
        }

        /// <summary>
        /// Installs the job-log application and sets it; the job log needs the HDD.
        /// </summary>
        public LogManageErrorCode SetApplication(string sLoginName, string sPass, string sAdminPass)
        {
            lock (MfpSim.Lock)
            {
                XmlElement dev;
                LogManageErrorCode nRes = OpenAdmin(sLoginName, sPass, sAdminPass, out dev);
                if (nRes != LogManageErrorCode.LMU_NO_ERROR)
                {
                    return nRes;
                }
                if (MfpSim.Flag(dev, "blackList", false))
                {
                    return LogManageErrorCode.LMU_ERR_SET_ACCESS_DENIED;
                }
                if (!MfpSim.Flag(dev, "hdd", true))
                {
                    return LogManageErrorCode.LMU_MFP_HDD_NOT_INSTALLED;
                }
                if (!MfpSim.Flag(dev, "solutionKey", true))
                {
                    return LogManageErrorCode.LMU_ERR_APP_CANNOT_INSTALL;
                }
                MfpSim.SetFlag(dev, "appInstalled", true);
                MfpSim.SetFlag(dev, "appSet", true);
                MfpSim.Save(dev);
                return LogManageErrorCode.LMU_NO_ERROR;
            }
        }

        /// <summary>
        /// Uninstalls the job-log application.
        /// </summary>
        public LogManageErrorCode DeleteApplications(string sLoginName, string sPass, string sAdminPass)
        {
            lock (MfpSim.Lock)
            {
                XmlElement dev;
                LogManageErrorCode nRes = OpenAdmin(sLoginName, sPass, sAdminPass, out dev);
                if (nRes != LogManageErrorCode.LMU_NO_ERROR)
                {
                    return nRes;
                }
                MfpSim.SetFlag(dev, "appInstalled", false);
                MfpSim.SetFlag(dev, "appSet", false);
                MfpSim.Save(dev);
                return LogManageErrorCode.LMU_NO_ERROR;
            }
        }

        /// <summary>
        /// Connects to the device chosen by SetMfpInfo and logs in with the OpenAPI account.
        /// </summary>
        private LogManageErrorCode Open(string sLoginName, string sPass, out XmlElement dev)
        {
            dev = MfpSim.FindDevice(m_sHost);
            if (dev == null)
            {
                return LogManageErrorCode.LMU_OPENAPI_CONNECTTIMEOUT;
            }
            bool bServed = m_bSsl
                ? MfpSim.Flag(dev, "https", true) && MfpSim.PortOpen(dev, "httpsPort", m_nPort)
                : MfpSim.Flag(dev, "http", true) && MfpSim.PortOpen(dev, "httpPort", m_nPort);
            if (!bServed)
            {
                return LogManageErrorCode.LMU_OPENAPI_CONNECTTIMEOUT;
            }
            if (MfpSim.Flag(dev, "openApiLocked", false))
            {
                return LogManageErrorCode.LMU_OPENAPI_EXTACCOUNTERROR;
            }
            if ((sLoginName ?? "") != MfpSim.Text(dev, "openApiLogin", "") || (sPass ?? "") != MfpSim.Text(dev, "openApiPassword", ""))
            {
                return LogManageErrorCode.LMU_OPENAPI_EXTAUTHFAILED;
            }
            return LogManageErrorCode.LMU_NO_ERROR;
        }

        private LogManageErrorCode OpenAdmin(string sLoginName, string sPass, string sAdminPass, out XmlElement dev)
        {
            LogManageErrorCode nRes = Open(sLoginName, sPass, out dev);
            if (nRes == LogManageErrorCode.LMU_NO_ERROR && (sAdminPass ?? "") != MfpSim.Text(dev, "adminPassword", ""))
            {
                return LogManageErrorCode.LMU_AUTH_IDPASSWORD_ERROR;
            }
            return nRes;
        }
    }
}
