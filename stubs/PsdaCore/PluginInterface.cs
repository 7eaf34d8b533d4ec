// Stand-in for the host's plug-in interfaces: what the device manager calls on a plug-in (IPlugin),
// on an action it runs (IAction), on a device registration panel and on its device hooks.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Windows.Forms;
using DRADEVIO.bt.psda.Core.DataContainer.BeanDefine;
using DRADEVIO.bt.psda.Core.PluginAppInterface.pluginEvent;

namespace DRADEVIO.bt.psda.Core.PluginAppInterface.pluginInterface
{
    /// <summary>The entry class of a plug-in; the host creates it once and calls Init first.</summary>
    public interface IPlugin : IDisposable
    {
        bool Init(Bean AppContext);

        bool ConfirmSelectedDevice(string extensionID, string actionID, List<Bean> DeviceList, StringCollection SelectedDeviceList);

        /// <summary>The actions for actionID on the selected devices (keys); null for an unknown action.</summary>
        List<IAction> GetAction(string extensionID, string actionID, List<Bean> DeviceList, StringCollection SelectedDeviceList);

        IDeviceRegistPanel GetRegistDevicePanel(string categoryName);

        IIsTargetDeviceHook GetTargetDeviceHook(string extensionID, string hookID);

        IDeviceImportHook GetDeviceImportHook(string extensionID, string hookID);

        IDeviceDeleteHook GetDeviceDeleteHook(string extensionID, string hookID);
    }

    /// <summary>One action the host runs: Init, then Execute; the host answers its events.</summary>
    public interface IAction
    {
        StringCollection TargetDeviceList { get; set; }
        string PluginId { get; set; }
        string ExtensionId { get; set; }
        string ActionId { get; set; }

        /// <summary>Raised to lock (Editable false) or release (Editable true) a device; the host sets Result.</summary>
        event EventHandler<EditLockEventArgs> OnDeviceInfoEditLock;
        /// <summary>Raised when an access to a device starts and ends (IsEnd).</summary>
        event EventHandler<DeviceAccessEventArgs> OnAccess;
        /// <summary>Raised when the action has ended.</summary>
        event EventHandler<DeviceAccessEventArgs> OnExit;
        /// <summary>Raised when the action changed a device's values; the host keeps them and sets Result.</summary>
        event EventHandler<DeviceInfoChangedEventArgs> OnDeviceInfoChanged;

        bool Init(Bean AppContext, Bean accessInfoBean);
        bool Execute(Form parent);
        bool IsAlive();
        string GetLastErrorMessage();
        string GetLastErrorLevel();
        void ChangeAppContext(Bean AppContext);
        void ChangeWindowState(string WindowsState);
        bool ConfirmQuit();
        void DoQuit();
    }

    /// <summary>A page the host shows in its device registration dialog (the object is a Control).</summary>
    public interface IDeviceRegistPanel
    {
        void SetTargetData(Bean target);

        /// <summary>Copies the page into the bean; with isClosing the settings are also written to the device.</summary>
        bool UpdateTargetData(Bean target, bool isClosing);

        string GetErrorMessage();
        Control GetErrorControl();
    }

    /// <summary>Tells whether the plug-in's function can be offered for the devices.</summary>
    public interface IIsTargetDeviceHook
    {
        bool IsTarget(List<Bean> DeviceList);
    }

    /// <summary>Imports the devices an older version registered; new beans are copies of the seed.</summary>
    public interface IDeviceImportHook
    {
        bool Init(Bean AppContext, Bean NewDeviceSeed);
        List<Bean> GetOldVersionDeviceList();
        bool NotifyRegisteredDevice(List<Bean> RegisteredDeviceList);
    }

    /// <summary>Asked before devices (by key) are deleted, and told after.</summary>
    public interface IDeviceDeleteHook
    {
        bool Init(Bean AppContext, List<Bean> DeviceList);
        bool ConfirmDelete(StringCollection Key);
        bool Deleted(StringCollection Key);
    }
}
