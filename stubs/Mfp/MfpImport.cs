// Stand-in for the import library that lists the devices registered in the previous version of
// the program (MfpImport), read from the <oldVersion> groups of the simulated-device file
// described in MfpSim.cs.
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Xml;
using DRADEVIO.bt.psda.Core.DataContainer.BeanDefine;
using DRADEVIO.bt.psda.Plugin.LMU;

namespace MfpImport
{
    public class MfpImport
    {
        private List<XmlElement> m_items = new List<XmlElement>();

        /// <summary>
        /// Reads the previous version's devices of a generic or an OEM installation.
        /// </summary>
        public bool Initialize(bool bIsGeneric)
        {
            m_items = MfpSim.OldVersionDevices(bIsGeneric);
            return true;
        }

        public int GetItemCount()
        {
            return m_items.Count;
        }

        /// <summary>
        /// Sets the values of item nIndex on device: each attribute is a value, A.B the value B of
        /// the nested bean A. A value the bean already holds keeps its type.
        /// </summary>
        public bool GetItemInfo(int nIndex, Bean device)
        {
            foreach (XmlAttribute attr in m_items[nIndex].Attributes)
            {
                Bean target = device;
                string sName = attr.Name;
                int nDot = sName.IndexOf('.');
                if (nDot > 0)
                {
                    string sNested = sName.Substring(0, nDot);
                    if (!device.Names.Contains(sNested))
                    {
                        device.SetValue(sNested, new Bean());
                    }
                    target = device.GetValueAsBean(sNested);
                    sName = sName.Substring(nDot + 1);
                }
                object old = target.Names.Contains(sName) ? target.GetValue(sName) : null;
                target.SetValue(sName, old == null ? attr.Value : Convert.ChangeType(attr.Value, old.GetType(), CultureInfo.InvariantCulture));
            }
            return true;
        }
    }
}
