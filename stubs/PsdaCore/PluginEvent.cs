// Stand-in for the host's plug-in event arguments: edit locks, device access records and device
// changes that an action reports to the host.
using System;
using System.Collections.Specialized;
using DRADEVIO.bt.psda.Core.DataContainer.BeanDefine;

namespace DRADEVIO.bt.psda.Core.PluginAppInterface.pluginEvent
{
    public class EditLockEventArgs : EventArgs
    {
        public EditLockEventArgs(string sKey, string sPluginId, string sExtensionId, string sActionId, bool bEditable)
        {
            Key = sKey;
            PluginId = sPluginId;
            ExtensionId = sExtensionId;
            ActionId = sActionId;
            Editable = bEditable;
        }

        public string Key { get; private set; }
        public string PluginId { get; private set; }
        public string ExtensionId { get; private set; }
        public string ActionId { get; private set; }

        /// <summary>False locks the device against editing in the host, true releases it.</summary>
        public bool Editable { get; private set; }

        /// <summary>Set by the host: true when the lock or release was done.</summary>
        public bool Result { get; set; }
    }

    public class DeviceAccessEventArgs : EventArgs
    {
        public DeviceAccessEventArgs(Bean accessInfo)
        {
            AccessInfo = accessInfo;
        }

        /// <summary>Key, actionid, StartDatetime, and at the end EndDatetime, Status, Description1/2.</summary>
        public Bean AccessInfo { get; private set; }

        /// <summary>True for the record that closes an access.</summary>
        public bool IsEnd { get; set; }
    }

    public class DeviceInfoChangedEventArgs : EventArgs
    {
        public DeviceInfoChangedEventArgs(Bean deviceInfo, StringCollection propertyNames)
        {
            DeviceInfo = deviceInfo;
            PropertyNames = propertyNames;
        }

        /// <summary>The device bean holding the new values.</summary>
        public Bean DeviceInfo { get; private set; }

        /// <summary>The names of the values that changed.</summary>
        public StringCollection PropertyNames { get; private set; }

        /// <summary>Set by the host: true when it kept the change.</summary>
        public bool Result { get; set; }
    }
}
