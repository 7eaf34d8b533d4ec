// Stand-in for the host's XML command format on the pipes between a plug-in and its viewer program
// (LogMng.exe): a command name and named arguments of type Int32, Boolean, String or DateTime.
//   <Command Name="GetDeviceInfo"><Argument Name="DeviceIndex" Type="Int32">0</Argument></Command>
// A response is the request sent back with the answer's arguments added.
using System;
using System.Collections;
using System.Collections.Specialized;
using System.Globalization;
using System.IO;
using System.Xml;

namespace DRADEVIO.bt.psda
{
    public class XMLCommandParser
    {
        public XMLCommandParser()
        {
            Arguments = new HybridDictionary();
        }

        public XMLCommandParser(string sCommandName) : this()
        {
            CommandName = sCommandName;
        }

        public string CommandName { get; set; }

        /// <summary>Argument name to value (Int32, Boolean, String or DateTime; null is sent as "").</summary>
        public HybridDictionary Arguments { get; private set; }

        /// <summary>Replaces name and arguments with those of the command in the stream.</summary>
        public void ReadFromXML(Stream stream)
        {
            XmlDocument doc = new XmlDocument();
            doc.XmlResolver = null;
            doc.Load(stream);
            XmlElement root = doc.DocumentElement;
            if (root == null || root.Name != "Command")
            {
                throw new FormatException("Not a command.");
            }
            CommandName = root.GetAttribute("Name");
            Arguments.Clear();
            foreach (XmlElement arg in root.SelectNodes("Argument"))
            {
                Arguments[arg.GetAttribute("Name")] = ParseValue(arg.GetAttribute("Type"), arg.InnerText);
            }
        }

        public string WriteToXML()
        {
            XmlDocument doc = new XmlDocument();
            XmlElement root = doc.CreateElement("Command");
            root.SetAttribute("Name", CommandName);
            doc.AppendChild(root);
            foreach (DictionaryEntry entry in Arguments)
            {
                XmlElement arg = doc.CreateElement("Argument");
                arg.SetAttribute("Name", (string)entry.Key);
                object value = entry.Value;
                if (value is int)
                {
                    arg.SetAttribute("Type", "Int32");
                    arg.InnerText = ((int)value).ToString(CultureInfo.InvariantCulture);
                }
                else if (value is bool)
                {
                    arg.SetAttribute("Type", "Boolean");
                    arg.InnerText = ((bool)value) ? "true" : "false";
                }
                else if (value is DateTime)
                {
                    arg.SetAttribute("Type", "DateTime");
                    arg.InnerText = ((DateTime)value).ToString("o", CultureInfo.InvariantCulture);
                }
                else if (value == null || value is string)
                {
                    arg.SetAttribute("Type", "String");
                    arg.InnerText = (string)value ?? "";
                }
                else
                {
                    throw new NotSupportedException("Argument " + entry.Key + " has type " + value.GetType().Name + ".");
                }
                root.AppendChild(arg);
            }
            return doc.OuterXml;
        }

        private static object ParseValue(string sType, string sText)
        {
            switch (sType)
            {
                case "Int32":
                    return int.Parse(sText, CultureInfo.InvariantCulture);
                case "Boolean":
                    return XmlConvert.ToBoolean(sText);
                case "DateTime":
                    return DateTime.Parse(sText, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
                case "String":
                    return sText;
                default:
                    throw new FormatException("Unknown argument type " + sType + ".");
            }
        }
    }
}

namespace DRADEVIO.bt.psda.Core.XMLCommandParser
{
    /// <summary>One command received by a PipeServer; DataStream holds its XML.</summary>
    public class RecvEventArgs : EventArgs
    {
        public RecvEventArgs(Stream dataStream)
        {
            DataStream = dataStream;
        }

        public Stream DataStream { get; private set; }
    }
}
