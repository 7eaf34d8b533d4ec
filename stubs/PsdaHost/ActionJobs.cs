// Part of the host stand-in (see Program.cs): the jobs LMUViewer, LMURecv, LMUExport, LMUFileOpen,
// LMUSelectedRecv and LMUPeriodicalRecv, run as the device manager runs a plug-in's action on the
// selected devices (the keys; none: no device selected): GetAction, Init and Execute. It answers the
// action's edit locks, prints its accesses and its end, keeps a device that the action changed
// (PsdaHost.xml), and prints GetLastErrorLevel and GetLastErrorMessage when Execute fails.
// While an action runs, each line typed is one request:
//   <action> [keys]   starts another action
//   active            ChangeWindowState("Active") to the running actions
//   context           ChangeAppContext with the AppContext read again from PsdaHost.xml
//   (empty line, or the end of the input)   quit: IsAlive, ConfirmQuit and DoQuit for each action still running
// The job ends when no action runs any more: the plug-in is disposed and the host exits with 0.
using System;
using System.Collections.Concurrent;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Threading;
using DRADEVIO.bt.psda.Core.DataContainer.BeanDefine;
using DRADEVIO.bt.psda.Core.PluginAppInterface.pluginEvent;
using DRADEVIO.bt.psda.Core.PluginAppInterface.pluginInterface;

namespace PsdaHost
{
    public static class ActionJobs
    {
        public static readonly string[] ActionIds = { "LMUViewer", "LMURecv", "LMUExport", "LMUFileOpen", "LMUSelectedRecv", "LMUPeriodicalRecv" };

        private static readonly BlockingCollection<string> s_lines = new BlockingCollection<string>();

        /// <summary>The actions started and not ended (their OnExit not raised).</summary>
        private static readonly List<IAction> s_running = new List<IAction>();

        public static Program.Job Job(string sActionId)
        {
            return (plugin, data, keys) => Run(plugin, data, keys, sActionId);
        }

        private static int Run(IPlugin plugin, HostData data, StringCollection keys, string sActionId)
        {
            Thread reader = new Thread(() =>
            {
                string sLine;
                do
                {
                    sLine = Console.ReadLine();
                    s_lines.Add(sLine);
                } while (sLine != null);
            });
            reader.IsBackground = true;
            reader.Start();

            Start(plugin, data, keys, sActionId);
            while (Running().Count > 0)
            {
                Console.WriteLine("Running: " + string.Join(", ", Running().Select(a => a.ActionId).ToArray())
                    + ". Type an action [keys], 'active', 'context', or an empty line to quit.");
                string sLine = null;
                while (Running().Count > 0 && !s_lines.TryTake(out sLine, 100))
                {
                }
                if (Running().Count == 0)
                {
                    break;
                }
                string[] words = (sLine ?? "").Split(new[] { ' ' }, StringSplitOptions.RemoveEmptyEntries);
                if (words.Length == 0)
                {
                    Quit();
                    break;
                }
                else if (words[0] == "active")
                {
                    Running().ForEach(action => action.ChangeWindowState("Active"));
                }
                else if (words[0] == "context")
                {
                    data.AppContext = HostData.Load().AppContext;
                    Running().ForEach(action => action.ChangeAppContext(data.AppContext));
                }
                else if (ActionIds.Contains(words[0]) && words.Skip(1).All(sKey => Program.FindDevice(data, sKey) != null))
                {
                    StringCollection more = new StringCollection();
                    more.AddRange(words.Skip(1).ToArray());
                    Start(plugin, data, more, words[0]);
                }
                else
                {
                    Console.WriteLine("Not an action with known device keys: " + sLine);
                }
            }
            // Mono, on its way out of Main, waits for the reader thread to take its abort, and may wait for ever
            // while the thread is blocked in Console.ReadLine; Environment.Exit does not wait for it.
            plugin.Dispose();
            Environment.Exit(0);
            return 0;
        }

        private static List<IAction> Running()
        {
            lock (s_running)
            {
                return s_running.ToList();
            }
        }

        private static void Start(IPlugin plugin, HostData data, StringCollection keys, string sActionId)
        {
            foreach (IAction action in plugin.GetAction(Program.PluginId, sActionId, data.Devices, keys))
            {
                action.OnDeviceInfoEditLock += (sender, e) =>
                {
                    e.Result = Program.FindDevice(data, e.Key) != null;
                    Console.WriteLine("OnDeviceInfoEditLock: {0} {1} by {2}: {3}", e.Key, e.Editable ? "released" : "locked", e.ActionId, e.Result);
                };
                action.OnAccess += (sender, e) => PrintAccess(e);
                action.OnExit += (sender, e) =>
                {
                    Console.WriteLine("OnExit: " + action.ActionId);
                    lock (s_running)
                    {
                        s_running.Remove(action);
                    }
                };
                action.OnDeviceInfoChanged += (sender, e) =>
                {
                    Console.WriteLine("OnDeviceInfoChanged: " + e.DeviceInfo.GetValueAsString("Key") + " "
                        + string.Join(", ", e.PropertyNames.Cast<string>().Select(s => s + (s.Contains("Password") && !s.Contains("Saved") ? "" : "=" + Value(e.DeviceInfo, s))).ToArray()));
                    lock (data)
                    {
                        data.Save();
                    }
                    e.Result = true;
                };
                Console.WriteLine(sActionId + " Init: " + action.Init(data.AppContext, new Bean()));
                lock (s_running)
                {
                    s_running.Add(action);
                }
                bool bExecute = action.Execute(null);
                Console.WriteLine(sActionId + " Execute: " + bExecute);
                if (!bExecute)
                {
                    lock (s_running)
                    {
                        s_running.Remove(action);
                    }
                    Console.WriteLine("  GetLastErrorLevel: " + action.GetLastErrorLevel());
                    Console.WriteLine("  GetLastErrorMessage: " + action.GetLastErrorMessage());
                }
            }
        }

        /// <summary>What the device manager does on quitting, for each action still running.</summary>
        private static void Quit()
        {
            foreach (IAction action in Running())
            {
                bool bAlive = action.IsAlive();
                Console.WriteLine(action.ActionId + " IsAlive: " + bAlive);
                // IsAlive is true when the action's state is None: it has ended.
                if (bAlive)
                {
                    continue;
                }
                Console.WriteLine(action.ActionId + " ConfirmQuit: " + action.ConfirmQuit());
                action.DoQuit();
                Console.WriteLine(action.ActionId + " DoQuit done");
            }
        }

        private static void PrintAccess(DeviceAccessEventArgs e)
        {
            Bean info = e.AccessInfo;
            if (!e.IsEnd)
            {
                Console.WriteLine("OnAccess: {0} {1} start {2}", info.GetValueAsString("actionid"), info.GetValueAsString("Key"), info.GetValueAsString("StartDatetime"));
                return;
            }
            Console.WriteLine("OnAccess: {0} {1} end {2} Status {3} {4} {5}", info.GetValueAsString("actionid"), info.GetValueAsString("Key"),
                info.GetValueAsString("EndDatetime"), info.GetValueAsString("Status"), info.GetValueAsString("Description1"), info.GetValueAsString("Description2"));
        }

        /// <summary>A device value, also one of its OpenAPI bean.</summary>
        private static string Value(Bean device, string sName)
        {
            return device.Names.Contains(sName) ? device.GetValueAsString(sName) : device.GetValueAsBean("OpenAPI").GetValueAsString(sName);
        }
    }
}
