// Stand-in for the host's data container Bean: a set of named values (strings, numbers, flags,
// dates and nested beans) that the host hands to its plug-ins for the application context and
// for each device.
using System;
using System.Collections.Generic;
using System.Globalization;

namespace DRADEVIO.bt.psda.Core.DataContainer.BeanDefine
{
    public class Bean
    {
        private readonly Dictionary<string, object> m_values = new Dictionary<string, object>();

        /// <summary>Names of the values, in the order they were first set.</summary>
        private readonly List<string> m_names = new List<string>();

        public IList<string> Names
        {
            get { return m_names.AsReadOnly(); }
        }

        /// <summary>Sets or replaces a value; a nested bean is kept by reference.</summary>
        public void SetValue(string sName, object value)
        {
            if (sName == null)
            {
                throw new ArgumentNullException("sName");
            }
            if (!m_values.ContainsKey(sName))
            {
                m_names.Add(sName);
            }
            m_values[sName] = value;
        }

        /// <summary>The raw value; a name never set throws KeyNotFoundException.</summary>
        public object GetValue(string sName)
        {
            object value;
            if (!m_values.TryGetValue(sName, out value))
            {
                throw new KeyNotFoundException("The bean has no value named \"" + sName + "\".");
            }
            return value;
        }

        public string GetValueAsString(string sName)
        {
            object value = GetValue(sName);
            if (value is DateTime)
            {
                return ((DateTime)value).ToString("o", CultureInfo.InvariantCulture);
            }
            return Convert.ToString(value, CultureInfo.InvariantCulture);
        }

        public bool GetValueAsBoolean(string sName)
        {
            object value = GetValue(sName);
            if (value == null)
            {
                return false;
            }
            return Convert.ToBoolean(value, CultureInfo.InvariantCulture);
        }

        public int GetValueAsInteger(string sName)
        {
            object value = GetValue(sName);
            if (value == null)
            {
                return 0;
            }
            return Convert.ToInt32(value, CultureInfo.InvariantCulture);
        }

        public DateTime GetValueAsDateTime(string sName)
        {
            object value = GetValue(sName);
            if (value == null)
            {
                return DateTime.MinValue;
            }
            if (value is string)
            {
                return DateTime.Parse((string)value, CultureInfo.InvariantCulture, DateTimeStyles.RoundtripKind);
            }
            return Convert.ToDateTime(value, CultureInfo.InvariantCulture);
        }

        public Bean GetValueAsBean(string sName)
        {
            return (Bean)GetValue(sName);
        }

        /// <summary>A deep copy: nested beans are copied too, so the copy shares none of them.</summary>
        public Bean Copy()
        {
            Bean copy = new Bean();
            foreach (string sName in m_names)
            {
                object value = m_values[sName];
                Bean nested = value as Bean;
                copy.SetValue(sName, nested != null ? nested.Copy() : value);
            }
            return copy;
        }
    }
}
