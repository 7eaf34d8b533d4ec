// Stand-in for the device manager's own data: its application context and its device list, kept in
// PsdaHost.xml beside the host (made with two devices on the first run). Each value is stored with
// its type, so a bean reads back as it was written:
//   <Value Name="TcpSocketPort" Type="Int32">59158</Value>, <Bean Name="OpenAPI">...</Bean>
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using System.Xml;
using DRADEVIO.bt.psda.Core.DataContainer.BeanDefine;

namespace PsdaHost
{
    public class HostData
    {
        public Bean AppContext;
        public List<Bean> Devices = new List<Bean>();

        public static string FilePath
        {
            get { return Path.Combine(Application.StartupPath, "PsdaHost.xml"); }
        }

        public static HostData Load()
        {
            if (!File.Exists(FilePath))
            {
                HostData data = CreateDefault();
                data.Save();
                return data;
            }
            XmlDocument doc = new XmlDocument();
            doc.Load(FilePath);
            HostData loaded = new HostData();
            loaded.AppContext = ReadBean((XmlElement)doc.DocumentElement.SelectSingleNode("AppContext"));
            foreach (XmlElement device in doc.DocumentElement.SelectNodes("Devices/Device"))
            {
                loaded.Devices.Add(ReadBean(device));
            }
            return loaded;
        }

        public void Save()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement root = doc.CreateElement("PsdaHost");
            doc.AppendChild(root);
            root.AppendChild(WriteBean(doc, "AppContext", AppContext));
            XmlElement devices = doc.CreateElement("Devices");
            root.AppendChild(devices);
            foreach (Bean device in Devices)
            {
                devices.AppendChild(WriteBean(doc, "Device", device));
            }
            XmlWriterSettings settings = new XmlWriterSettings();
            settings.Indent = true;
            using (XmlWriter writer = XmlWriter.Create(FilePath, settings))
            {
                doc.Save(writer);
            }
        }

        /// <summary>A device with every value the plug-in reads, as a new registration starts.</summary>
        public static Bean NewDeviceSeed()
        {
            Bean openApi = new Bean();
            openApi.SetValue("OpenApiLoginName", "");
            openApi.SetValue("OpenApiPassword", "");
            openApi.SetValue("IsOpenApiPasswordSaved", false);
            openApi.SetValue("SslOn", false);
            openApi.SetValue("OpenApiPort", 50001);
            openApi.SetValue("OpenApiSslPort", 50003);

            Bean device = new Bean();
            device.SetValue("Key", "");
            device.SetValue("RegistrationName", "");
            device.SetValue("sysObjectID", "");
            device.SetValue("sysName", "");
            device.SetValue("ModelName", "");
            device.SetValue("HostAddress", "");
            device.SetValue("MacAddress", "");
            device.SetValue("AdministratorPassword", "");
            device.SetValue("IsAdminPasswordSaved", false);
            device.SetValue("TcpSocketPort", 59158);
            device.SetValue("TcpSocketSslPort", 59159);
            device.SetValue("RegistrationDateTime", DateTime.Now);
            device.SetValue("IsLMUTargetDevice", true);
            device.SetValue("OpenAPI", openApi);
            return device;
        }

        private static HostData CreateDefault()
        {
            HostData data = new HostData();
            data.AppContext = new Bean();
            data.AppContext.SetValue("Language", "en-US");
            data.AppContext.SetValue("IsGeneric", false);
            data.AppContext.SetValue("DocumentFolder", Path.Combine(Application.StartupPath, "Documents"));
            data.AppContext.SetValue("AutoprotectEnable", false);
            data.AppContext.SetValue("AutoprotectPassword", "");
            data.AppContext.SetValue("AutoprotectTimeout", 10);

            // An OpenAPI model (see SrchMIB.conf) and a socket model, both on this machine.
            Bean first = NewDeviceSeed();
            first.SetValue("Key", "1");
            first.SetValue("RegistrationName", "Office MFP");
            first.SetValue("sysObjectID", "1.3.6.1.4.1.99999.1.2");
            first.SetValue("sysName", "mfp-office");
            first.SetValue("ModelName", "MFP Model 45");
            first.SetValue("HostAddress", "mfp-office.localhost");
            first.SetValue("MacAddress", "00:11:22:33:44:55");
            data.Devices.Add(first);

            Bean second = NewDeviceSeed();
            second.SetValue("Key", "2");
            second.SetValue("RegistrationName", "Copy Room MFP");
            second.SetValue("sysObjectID", "1.3.6.1.4.1.99999.2.1");
            second.SetValue("sysName", "mfp-copyroom");
            second.SetValue("ModelName", "MFP Model 21");
            second.SetValue("HostAddress", "mfp-copyroom.localhost");
            second.SetValue("MacAddress", "00:11:22:33:44:66");
            data.Devices.Add(second);
            return data;
        }

        private static Bean ReadBean(XmlElement element)
        {
            Bean bean = new Bean();
            foreach (XmlElement child in element.ChildNodes.OfType<XmlElement>())
            {
                string sName = child.GetAttribute("Name");
                if (child.Name == "Bean")
                {
                    bean.SetValue(sName, ReadBean(child));
                    continue;
                }
                string sText = child.InnerText;
                switch (child.GetAttribute("Type"))
                {
                    case "Int32":
                        bean.SetValue(sName, int.Parse(sText, CultureInfo.InvariantCulture));
                        break;
                    case "Boolean":
                        bean.SetValue(sName, XmlConvert.ToBoolean(sText));
                        break;
                    case "DateTime":
                        bean.SetValue(sName, DateTime.Parse(sText, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind));
                        break;
                    default:
                        bean.SetValue(sName, sText);
                        break;
                }
            }
            return bean;
        }

        private static XmlElement WriteBean(XmlDocument doc, string sElementName, Bean bean)
        {
            XmlElement element = doc.CreateElement(sElementName);
            foreach (string sName in bean.Names)
            {
                object value = bean.GetValue(sName);
                XmlElement child = (value is Bean) ? WriteBean(doc, "Bean", (Bean)value) : doc.CreateElement("Value");
                child.SetAttribute("Name", sName);
                if (!(value is Bean))
                {
                    if (value is int)
                    {
                        child.SetAttribute("Type", "Int32");
                        child.InnerText = ((int)value).ToString(CultureInfo.InvariantCulture);
                    }
                    else if (value is bool)
                    {
                        child.SetAttribute("Type", "Boolean");
                        child.InnerText = XmlConvert.ToString((bool)value);
                    }
                    else if (value is DateTime)
                    {
                        child.SetAttribute("Type", "DateTime");
                        child.InnerText = ((DateTime)value).ToString("o", CultureInfo.InvariantCulture);
                    }
                    else
                    {
                        child.SetAttribute("Type", "String");
                        child.InnerText = Convert.ToString(value, CultureInfo.InvariantCulture);
                    }
                }
                element.AppendChild(child);
            }
            return element;
        }
    }
}
