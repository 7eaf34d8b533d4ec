// Part of the host stand-in (see Program.cs): the job LMUOption, the plug-in's options dialog as the
// device manager's menu opens it: GetAction("LMUOption") on the chosen devices, Init, Execute. Then
// prints what the dialog keeps: Settings/LogUser.ini and the current user's Run values.
using System;
using System.Collections.Specialized;
using System.IO;
using DRADEVIO.bt.psda.Core.DataContainer.BeanDefine;
using DRADEVIO.bt.psda.Core.PluginAppInterface.pluginInterface;
using Microsoft.Win32;

namespace PsdaHost
{
    public static class OptionJob
    {
        public static int Run(IPlugin plugin, HostData data, StringCollection keys)
        {
            StringCollection selected = new StringCollection();
            foreach (Bean device in Program.Chosen(data, keys))
            {
                selected.Add(device.GetValueAsString("Key"));
            }
            foreach (IAction action in plugin.GetAction(Program.PluginId, "LMUOption", data.Devices, selected))
            {
                Console.WriteLine("Init: " + action.Init(data.AppContext, new Bean()));
                Console.WriteLine("Execute: " + action.Execute(null));
            }

            Program.PrintFolder(Path.Combine(Path.Combine(data.AppContext.GetValueAsString("DocumentFolder"), Program.PluginId), "Settings"));
            using (RegistryKey run = Registry.CurrentUser.OpenSubKey(@"Software\Microsoft\Windows\CurrentVersion\Run"))
            {
                Console.WriteLine(@"HKCU\Software\Microsoft\Windows\CurrentVersion\Run:");
                foreach (string sName in run == null ? new string[0] : run.GetValueNames())
                {
                    Console.WriteLine("  " + sName + " = " + run.GetValue(sName));
                }
            }
            return 0;
        }
    }
}
