// Stand-in for the MFPs on the network and for the previous version's device registrations: the
// simulated devices that JobLogManager, KMComFulWrapper and MfpImport work on. No network is used;
// an address that is not in the file answers at once as a timeout.
//
// The file is the path in the environment variable MFP_SIM_FILE, else MfpSim.xml beside this
// assembly. A missing file means no device answers and there is nothing to import. It is read on
// every call, and settings written to a device are saved back into it.
//
// <mfpSim>
//   <!-- One device, found by the HostAddress the plug-in connects to (case-insensitive). Every
//        other attribute is optional; the defaults are shown. -->
//   <mfp host="mfp-a.test"
//        adminPassword=""             administrator password (OpenAPI and socket)
//        openApiLogin="" openApiPassword=""   the OpenAPI account
//        openApiLocked="false"        true: the OpenAPI account answers an account error
//        https="true" http="true"     OpenAPI is served over HTTPS / HTTP
//        httpsPort="443" httpPort="80"   OpenAPI ports; a connection is checked against them
//                                     only when they are given
//        reportsConfig="true"         false: the device does not answer GetOpenApiConfig, so the
//                                     plug-in tries HTTPS and falls back to HTTP
//        jobLogFunc="true"            false: too old a function version (OpenAPI Initialize
//                                     refuses it, the socket library answers error 220)
//        jobLogVersion="2.1"          job-log version, major.minor
//        jobLogCreating="false"       true: a job log is being created
//        appInstalled="false" appSet="false"   the job-log application is installed / set
//        receive="false"              job-log receive (asynchronous execution) is on
//        hddFull="overwrite"          when the HDD is full: overwrite (OpenAPI policy 1, socket
//                                     operation 0) or stop (policy 2, operation 1)
//        hdd="true"                   false: no HDD; reads work, writes are refused
//        requestAccount="false" watchDog="false"   other settings, kept as written
//        solutionKey="true"           false: the application cannot be installed
//        blackList="false"            true: this PC is blacklisted, setting the application is refused
//        tcpPort="" tcpSslPort=""     socket ports; checked only when given (either may match) />
//   <!-- The previous version's registered devices, listed by MfpImport. generic, when given,
//        keeps a group to generic (true) or OEM (false) installations. Each attribute is a
//        device value; A.B names value B of the nested bean A. -->
//   <oldVersion generic="true">
//     <oldDevice RegistrationName="Office" HostAddress="mfp-a.test" OpenAPI.OpenApiPort="80" />
//   </oldVersion>
// </mfpSim>
using System;
using System.Collections.Generic;
using System.IO;
using System.Xml;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
    internal static class MfpSim
    {
        /// <summary>
        /// Held around every read-change-save of the file.
        /// </summary>
        public static readonly object Lock = new object();

        public static string FilePath
        {
            get
            {
                string sPath = Environment.GetEnvironmentVariable("MFP_SIM_FILE");
                if (string.IsNullOrEmpty(sPath))
                {
                    sPath = Path.Combine(Path.GetDirectoryName(typeof(MfpSim).Assembly.Location), "MfpSim.xml");
                }
                return sPath;
            }
        }

        private static XmlDocument Load()
        {
            XmlDocument doc = new XmlDocument();
            if (File.Exists(FilePath))
            {
                doc.Load(FilePath);
            }
            return doc;
        }

        /// <summary>
        /// The device answering at sHost, or null; Save writes its changes back.
        /// </summary>
        public static XmlElement FindDevice(string sHost)
        {
            XmlDocument doc = Load();
            if (doc.DocumentElement == null || string.IsNullOrEmpty(sHost))
            {
                return null;
            }
            foreach (XmlElement dev in doc.DocumentElement.SelectNodes("mfp"))
            {
                if (string.Equals(dev.GetAttribute("host").Trim(), sHost.Trim(), StringComparison.OrdinalIgnoreCase))
                {
                    return dev;
                }
            }
            return null;
        }

        public static List<XmlElement> OldVersionDevices(bool bGeneric)
        {
            List<XmlElement> list = new List<XmlElement>();
            XmlDocument doc = Load();
            if (doc.DocumentElement == null)
            {
                return list;
            }
            foreach (XmlElement group in doc.DocumentElement.SelectNodes("oldVersion"))
            {
                if (group.HasAttribute("generic") && bool.Parse(group.GetAttribute("generic")) != bGeneric)
                {
                    continue;
                }
                foreach (XmlElement dev in group.SelectNodes("oldDevice"))
                {
                    list.Add(dev);
                }
            }
            return list;
        }

        public static void Save(XmlElement dev)
        {
            dev.OwnerDocument.Save(FilePath);
        }

        public static string Text(XmlElement dev, string sName, string sDefault)
        {
            return dev.HasAttribute(sName) ? dev.GetAttribute(sName) : sDefault;
        }

        public static bool Flag(XmlElement dev, string sName, bool bDefault)
        {
            return dev.HasAttribute(sName) ? bool.Parse(dev.GetAttribute(sName)) : bDefault;
        }

        public static void SetFlag(XmlElement dev, string sName, bool bValue)
        {
            dev.SetAttribute(sName, bValue ? "true" : "false");
        }

        /// <summary>
        /// True when the attribute is missing or names nPort.
        /// </summary>
        public static bool PortOpen(XmlElement dev, string sName, int nPort)
        {
            return !dev.HasAttribute(sName) || int.Parse(dev.GetAttribute(sName)) == nPort;
        }

        /// <summary>
        /// True when the HDD-full operation is stop, false for overwrite.
        /// </summary>
        public static bool StopWhenFull(XmlElement dev)
        {
            return Text(dev, "hddFull", "overwrite") == "stop";
        }
    }
}
