// Part of the LogMng.exe stand-in (see Program.cs): one action that LogMng runs for the plug-in.
// Its state is Execute while it works: it asks GetAppContext, GetDeviceCount and GetDeviceInfo, and
// for each device, between OnAccessStart and OnAccessEnd, LMURecv, LMUSelectedRecv and
// LMUPeriodicalRecv write what they received of it to <log folder>\RecvLog\<MAC>\RecvLog<time>.txt
// and LMUExport writes its values and received logs to <export folder>\ExportLog_<MAC>_<time>.txt.
// LMUViewer, LMUFileOpen and LMURecv then show the viewer window (the devices' received logs; all of
// them for LMUFileOpen) in the state Running until the user closes it or the plug-in says Exit.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using DRADEVIO.bt.psda;

namespace LogMng
{
    public class ActionRun
    {
        public readonly V4Action Action;

        private readonly object m_sync = new object();
        private List<HybridDictionary> m_devices = new List<HybridDictionary>();
        private bool m_bStop;
        private Form m_window;
        private ListBox m_list;

        public ActionRun(V4Action action)
        {
            Action = action;
        }

        private string LogFolder
        {
            get { return Program.ReadSetup("LogSaveDir", Path.Combine(Program.DocumentFolder, "ReceivedLog")); }
        }

        public void Start()
        {
            Console.WriteLine("LogMng: {0} started", Action);
            Thread thread = new Thread(Work);
            thread.IsBackground = true;
            thread.Start();
        }

        /// <summary>Ends the action: after the device being accessed, or by closing its window.</summary>
        public void Stop()
        {
            lock (m_sync)
            {
                m_bStop = true;
                if (m_window != null)
                {
                    Program.UI.BeginInvoke((MethodInvoker)m_window.Close);
                }
            }
        }

        public void Activate()
        {
            Console.WriteLine("LogMng: {0}: Activate", Action);
            Program.UI.BeginInvoke((MethodInvoker)delegate
            {
                if (m_window != null)
                {
                    m_window.Activate();
                }
            });
        }

        public void ReadAppContext(bool bPrint)
        {
            XMLCommandParser context = Ask("GetAppContext");
            if (bPrint && context != null)
            {
                Console.WriteLine("LogMng: {0}: AppContext AutoprotectEnable={1}, AutoprotectTimeout={2}",
                    Action, context.Arguments["AutoprotectEnable"], context.Arguments["AutoprotectTimeout"]);
            }
        }

        public void ReadDevices(bool bPrint)
        {
            List<HybridDictionary> devices = new List<HybridDictionary>();
            XMLCommandParser count = Ask("GetDeviceCount");
            int nCount = (count == null) ? 0 : (int)count.Arguments["DeviceCount"];
            for (int i = 0; i < nCount; i++)
            {
                XMLCommandParser info = Ask("GetDeviceInfo", "DeviceIndex", i);
                if (info != null && true.Equals(info.Arguments["Result"]))
                {
                    devices.Add(info.Arguments);
                }
            }
            m_devices = devices;
            if (bPrint)
            {
                Console.WriteLine("LogMng: {0}: devices {1}", Action, string.Join(", ", devices.Select(d => (string)d["Key"]).ToArray()));
                Program.UI.BeginInvoke((MethodInvoker)FillList);
            }
        }

        private void Work()
        {
            ReadAppContext(false);
            ReadDevices(false);
            foreach (HybridDictionary device in m_devices)
            {
                if (m_bStop)
                {
                    break;
                }
                if (Action != V4Action.LMUViewer && Action != V4Action.LMUFileOpen)
                {
                    Access(device);
                }
            }
            if (Program.ViewerActions.Contains(Action))
            {
                Program.UI.Invoke((MethodInvoker)ShowWindow);
                return;
            }
            Program.End(this);
        }

        /// <summary>Receives (or exports) the device's logs between OnAccessStart and OnAccessEnd.</summary>
        private void Access(HybridDictionary device)
        {
            string sKey = (string)device["Key"];
            string sMac = ((string)device["MacAddress"]).Replace(":", "");
            Ask("OnAccessStart", "Key", sKey, "StartDatetime", DateTime.Now);
            string sFile = "";
            string sError = "";
            try
            {
                sFile = (Action == V4Action.LMUExport) ? Export(device, sMac) : Receive(device, sMac);
                Console.WriteLine("LogMng: {0}: {1} -> {2}", Action, sKey, sFile);
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException)
            {
                sError = e.Message;
                Console.WriteLine("LogMng: {0}: {1}: {2}", Action, sKey, sError);
            }
            Ask("OnAccessEnd", "Key", sKey, "EndDatetime", DateTime.Now, "Status", sError == "" ? 0 : 1,
                "Description1", sFile, "Description2", sError);
        }

        private string Receive(HybridDictionary device, string sMac)
        {
            string sFolder = Path.Combine(Path.Combine(LogFolder, "RecvLog"), sMac);
            Directory.CreateDirectory(sFolder);
            string sFile = Path.Combine(sFolder, "RecvLog" + DateTime.Now.ToString("yyyyMMddHHmmssfff") + ".txt");
            File.WriteAllLines(sFile, Describe(device));
            return sFile;
        }

        private string Export(HybridDictionary device, string sMac)
        {
            List<string> lines = Describe(device);
            string sRecvFolder = Path.Combine(Path.Combine(LogFolder, "RecvLog"), sMac);
            foreach (string sLog in Directory.Exists(sRecvFolder) ? Directory.GetFiles(sRecvFolder, "RecvLog*").OrderBy(s => s).ToArray() : new string[0])
            {
                lines.Add("[" + Path.GetFileName(sLog) + "]");
                lines.AddRange(File.ReadAllLines(sLog));
            }
            string sFolder = Program.ReadSetup("AutoExpDir", Path.Combine(Program.DocumentFolder, "ExportedLog"));
            Directory.CreateDirectory(sFolder);
            string sFile = Path.Combine(sFolder, "ExportLog_" + sMac + "_" + DateTime.Now.ToString("yyyyMMddHHmmssfff") + ".txt");
            File.WriteAllLines(sFile, lines);
            return sFile;
        }

        /// <summary>The device's values as the plug-in sent them, passwords left out.</summary>
        private List<string> Describe(HybridDictionary device)
        {
            List<string> lines = new List<string> { "Action=" + Action, "Time=" + DateTime.Now.ToString("o", CultureInfo.InvariantCulture) };
            foreach (string sName in device.Keys.Cast<string>().OrderBy(s => s, StringComparer.Ordinal))
            {
                if (sName != "ActionID" && sName != "DeviceIndex" && sName != "Result" && !sName.EndsWith("Password"))
                {
                    object value = device[sName];
                    lines.Add(sName + "=" + (value is DateTime ? ((DateTime)value).ToString("o", CultureInfo.InvariantCulture) : Convert.ToString(value, CultureInfo.InvariantCulture)));
                }
            }
            return lines;
        }

        private void ShowWindow()
        {
            lock (m_sync)
            {
                if (m_bStop)
                {
                    ThreadPool.QueueUserWorkItem(state => Program.End(this));
                    return;
                }
                m_window = new Form();
                m_window.Text = "Log Management - " + Action;
                m_window.ClientSize = new Size(520, 300);
                m_list = new ListBox();
                m_list.Dock = DockStyle.Fill;
                m_list.HorizontalScrollbar = true;
                Button close = new Button();
                close.Text = "Close";
                close.Dock = DockStyle.Bottom;
                close.Click += (sender, e) => m_window.Close();
                m_window.Controls.Add(m_list);
                m_window.Controls.Add(close);
                m_window.FormClosed += (sender, e) => ThreadPool.QueueUserWorkItem(state => Program.End(this));
                FillList();
                V4CommandHelper.SetActionState(Action, ActionState.Running);
            }
            m_window.Show();
            Console.WriteLine("LogMng: {0}: window open", Action);
        }

        /// <summary>The received logs of the devices (of every device for LMUFileOpen).</summary>
        private void FillList()
        {
            if (m_list == null)
            {
                return;
            }
            string sRecvLog = Path.Combine(LogFolder, "RecvLog");
            m_list.Items.Clear();
            if (Action == V4Action.LMUFileOpen)
            {
                foreach (string sLog in Directory.Exists(sRecvLog) ? Directory.GetFiles(sRecvLog, "RecvLog*", SearchOption.AllDirectories).OrderBy(s => s).ToArray() : new string[0])
                {
                    m_list.Items.Add(sLog.Substring(sRecvLog.Length + 1));
                }
                return;
            }
            foreach (HybridDictionary device in m_devices)
            {
                string sFolder = Path.Combine(sRecvLog, ((string)device["MacAddress"]).Replace(":", ""));
                m_list.Items.Add(device["RegistrationName"] + " (" + device["MacAddress"] + ")");
                foreach (string sLog in Directory.Exists(sFolder) ? Directory.GetFiles(sFolder, "RecvLog*").OrderBy(s => s).ToArray() : new string[0])
                {
                    m_list.Items.Add("    " + Path.GetFileName(sLog));
                }
            }
        }

        /// <summary>Sends the command with ActionID and the name / value pairs; the answer or null.</summary>
        private XMLCommandParser Ask(string sCommand, params object[] nameValues)
        {
            XMLCommandParser command = new XMLCommandParser(sCommand);
            command.Arguments.Add("ActionID", Action.ToString());
            for (int i = 0; i + 1 < nameValues.Length; i += 2)
            {
                command.Arguments.Add(nameValues[i], nameValues[i + 1]);
            }
            return Program.Send(command);
        }
    }
}
