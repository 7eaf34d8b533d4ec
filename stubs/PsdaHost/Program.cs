// Stand-in for the device manager's plug-in side: loads the LMU plug-in named by plugins/LMU/plugin.xml
// beside the host, initialises it with the host's application context (HostData) and runs one job:
//   PsdaHost.exe <job> [device keys]     (no keys: every device)
// Each job prints what the plug-in reports. To add a job, add it to Jobs.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;
using DRADEVIO.bt.psda.Core.DataContainer.BeanDefine;
using DRADEVIO.bt.psda.Core.PluginAppInterface.pluginInterface;

namespace PsdaHost
{
    public static class Program
    {
        public const string PluginId = "LMU";

        /// <summary>A job gets the initialised plug-in, the host's data and the chosen keys, and returns the exit code.</summary>
        public delegate int Job(IPlugin plugin, HostData data, StringCollection keys);

        public static readonly Dictionary<string, Job> Jobs = new Dictionary<string, Job>
        {
            { "init", InitJob },
            { "istarget", IsTargetJob },
            { "import", ImportJob },
            { "delete", DeleteJob },
            { "LMUOption", OptionJob.Run },
            { "regist", RegistJob.Run },
            { "LMUViewer", ActionJobs.Job("LMUViewer") },
            { "LMURecv", ActionJobs.Job("LMURecv") },
            { "LMUExport", ActionJobs.Job("LMUExport") },
            { "LMUFileOpen", ActionJobs.Job("LMUFileOpen") },
            { "LMUSelectedRecv", ActionJobs.Job("LMUSelectedRecv") },
            { "LMUPeriodicalRecv", ActionJobs.Job("LMUPeriodicalRecv") },
        };

        [STAThread]
        public static int Main(string[] args)
        {
            if (args.Length == 0 || !Jobs.ContainsKey(args[0]))
            {
                Console.Error.WriteLine("usage: PsdaHost.exe <job> [device keys]   jobs: " + string.Join(", ", Jobs.Keys.ToArray()));
                return 2;
            }
            Application.EnableVisualStyles();
            HostData data = HostData.Load();
            StringCollection keys = new StringCollection();
            foreach (string sKey in args.Skip(1))
            {
                if (FindDevice(data, sKey) == null)
                {
                    Console.Error.WriteLine("No device with key " + sKey + " in " + HostData.FilePath);
                    return 2;
                }
                keys.Add(sKey);
            }

            IPlugin plugin = LoadPlugin();
            try
            {
                bool bInit = plugin.Init(data.AppContext);
                Console.WriteLine("Init: " + bInit);
                if (!bInit)
                {
                    return 1;
                }
                return Jobs[args[0]](plugin, data, keys);
            }
            finally
            {
                plugin.Dispose();
            }
        }

        /// <summary>Creates the class that plugin.xml names, from the assembly it names, both in plugins/LMU.</summary>
        public static IPlugin LoadPlugin()
        {
            string sPluginDir = Path.Combine(Path.Combine(Application.StartupPath, "plugins"), PluginId);
            XmlDocument doc = new XmlDocument();
            doc.Load(Path.Combine(sPluginDir, "plugin.xml"));
            Assembly assembly = Assembly.LoadFrom(Path.Combine(sPluginDir, doc.DocumentElement.GetAttribute("assembly")));
            Type type = assembly.GetType(doc.DocumentElement.GetAttribute("class"), true);
            return (IPlugin)Activator.CreateInstance(type);
        }

        public static Bean FindDevice(HostData data, string sKey)
        {
            return data.Devices.FirstOrDefault(device => device.GetValueAsString("Key") == sKey);
        }

        /// <summary>The devices chosen on the command line, or every device.</summary>
        public static List<Bean> Chosen(HostData data, StringCollection keys)
        {
            return keys.Count == 0 ? data.Devices : keys.Cast<string>().Select(sKey => FindDevice(data, sKey)).ToList();
        }

        private static int InitJob(IPlugin plugin, HostData data, StringCollection keys)
        {
            PrintFolder(Path.Combine(data.AppContext.GetValueAsString("DocumentFolder"), PluginId));
            return 0;
        }

        private static int IsTargetJob(IPlugin plugin, HostData data, StringCollection keys)
        {
            List<Bean> devices = Chosen(data, keys);
            IIsTargetDeviceHook hook = plugin.GetTargetDeviceHook(PluginId, "LMUIsTargetDeviceHook");
            bool bTarget = hook.IsTarget(devices);
            Console.WriteLine("IsTarget(" + string.Join(", ", devices.Select(d => d.GetValueAsString("Key")).ToArray()) + "): " + bTarget);
            return 0;
        }

        /// <summary>Lists the old version's devices and registers those whose MAC address is new.</summary>
        private static int ImportJob(IPlugin plugin, HostData data, StringCollection keys)
        {
            IDeviceImportHook hook = plugin.GetDeviceImportHook(PluginId, "LMUImportHook");
            hook.Init(data.AppContext, HostData.NewDeviceSeed());
            List<Bean> oldDevices = hook.GetOldVersionDeviceList();
            Console.WriteLine("Old-version devices: " + oldDevices.Count);
            List<Bean> registered = new List<Bean>();
            foreach (Bean device in oldDevices)
            {
                PrintBean(device, "  ");
                string sMac = device.GetValueAsString("MacAddress");
                if (data.Devices.Any(d => string.Equals(d.GetValueAsString("MacAddress"), sMac, StringComparison.OrdinalIgnoreCase)))
                {
                    Console.WriteLine("  (already registered)");
                    continue;
                }
                int nKey = data.Devices.Select(d => { int n; return int.TryParse(d.GetValueAsString("Key"), out n) ? n : 0; }).DefaultIfEmpty(0).Max() + 1;
                device.SetValue("Key", nKey.ToString());
                data.Devices.Add(device);
                registered.Add(device);
                Console.WriteLine("  registered as key " + nKey);
            }
            data.Save();
            Console.WriteLine("NotifyRegisteredDevice: " + hook.NotifyRegisteredDevice(registered));
            return 0;
        }

        /// <summary>Deletes the chosen devices when the plug-in agrees.</summary>
        private static int DeleteJob(IPlugin plugin, HostData data, StringCollection keys)
        {
            if (keys.Count == 0)
            {
                Console.Error.WriteLine("delete needs the keys of the devices to delete");
                return 2;
            }
            IDeviceDeleteHook hook = plugin.GetDeviceDeleteHook(PluginId, "LMUDeviceListDeleteHook");
            hook.Init(data.AppContext, data.Devices);
            bool bConfirm = hook.ConfirmDelete(keys);
            Console.WriteLine("ConfirmDelete: " + bConfirm);
            if (!bConfirm)
            {
                return 0;
            }
            bool bDeleted = hook.Deleted(keys);
            Console.WriteLine("Deleted: " + bDeleted);
            if (!bDeleted)
            {
                return 1;
            }
            data.Devices.RemoveAll(device => keys.Contains(device.GetValueAsString("Key")));
            data.Save();
            PrintFolder(Path.Combine(data.AppContext.GetValueAsString("DocumentFolder"), PluginId));
            return 0;
        }

        public static void PrintBean(Bean bean, string sIndent)
        {
            foreach (string sName in bean.Names)
            {
                object value = bean.GetValue(sName);
                if (value is Bean)
                {
                    Console.WriteLine(sIndent + sName + ":");
                    PrintBean((Bean)value, sIndent + "  ");
                }
                else
                {
                    Console.WriteLine(sIndent + sName + " = " + bean.GetValueAsString(sName));
                }
            }
        }

        /// <summary>Prints the folders and files under sFolder, and the text of its .ini files.</summary>
        public static void PrintFolder(string sFolder)
        {
            Console.WriteLine(sFolder + ":");
            foreach (string sPath in Directory.GetFileSystemEntries(sFolder, "*", SearchOption.AllDirectories).OrderBy(p => p, StringComparer.Ordinal))
            {
                Console.WriteLine("  " + sPath.Substring(sFolder.Length + 1) + (Directory.Exists(sPath) ? "/" : ""));
                if (sPath.EndsWith(".ini", StringComparison.OrdinalIgnoreCase))
                {
                    foreach (string sLine in File.ReadAllLines(sPath))
                    {
                        Console.WriteLine("    | " + sLine);
                    }
                }
            }
        }
    }
}
