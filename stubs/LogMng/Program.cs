// Stand-in for LogMng.exe, the log management utility (log viewer) that the LMU plug-in starts as
//   plugins\LMU\runtime\LogMng.exe /"<version>" /"<document folder>" /v4 /<language> [/G]
// It serves pipe B, connects to the plug-in's pipe A, asks GetProcessID and announces OnAppExecuted,
// then runs what the plug-in's OnNotifyMessage commands say (ActionID, NotificationID):
//   Execute (1)            starts the action (ActionRun.cs). LMUViewer, LMUFileOpen and LMURecv share
//                          one viewer window: one of them here ends the other. 60 (the plug-in then
//                          lets this LogMng go, which exits when it runs nothing) when the same action
//                          runs here, or a viewer action is busy in another process
//   ChangeAppContext (2)   asks GetAppContext again
//   Activate (3)           brings the action's window to the front
//   UpdateDeviceInfo (4)   asks GetDeviceCount and GetDeviceInfo again
//   Exit (6)               ends every action here
// Each action that ends is set to None and reported with OnNotifyMessage 6, one after the other;
// LogMng exits after the last one, or when the plug-in's process has ended. What it does is printed
// to the standard output (the host's). The log folder and the export folder are Setup.LogSaveDir and
// Setup.AutoExpDir of <document folder>\Settings\LogUser.ini (default ReceivedLog and ExportedLog).
// Early exit codes: 87 wrong arguments, 28 LogUser.ini cannot be written (on Windows: no
// administrator rights for the shared documents), 2 the plug-in's pipe does not answer.
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Threading;
using System.Windows.Forms;
using DRADEVIO.bt.psda;
using DRADEVIO.bt.psda.Core.XMLCommandParser;

namespace LogMng
{
    public static class Program
    {
        /// <summary>The actions that show the viewer window.</summary>
        public static readonly V4Action[] ViewerActions = { V4Action.LMUViewer, V4Action.LMUFileOpen, V4Action.LMURecv };

        public static string DocumentFolder;

        /// <summary>Runs work for the windows on the main thread.</summary>
        public static Control UI;

        private static readonly V4CommandHelper s_helper = new V4CommandHelper();
        private static readonly Dictionary<V4Action, ActionRun> s_runs = new Dictionary<V4Action, ActionRun>();
        private static readonly object s_endSync = new object();
        private static PipeServer s_server;
        private static PipeClient s_client;

        public static string SettingsFile
        {
            get { return Path.Combine(Path.Combine(DocumentFolder, "Settings"), "LogUser.ini"); }
        }

        [STAThread]
        public static int Main(string[] args)
        {
            // Each argument comes as /value.
            string[] values = args.Select(s => s.StartsWith("/") ? s.Substring(1) : s).ToArray();
            if (values.Length < 4 || values[2] != "v4" || values[3] == "" || !Directory.Exists(values[1]))
            {
                Console.Error.WriteLine("LogMng: usage: LogMng.exe /\"<version>\" /\"<document folder>\" /v4 /<language> [/G]");
                return 87;
            }
            DocumentFolder = values[1];
            try
            {
                File.Open(SettingsFile, FileMode.OpenOrCreate, FileAccess.ReadWrite).Dispose();
            }
            catch (Exception e) when (e is IOException || e is UnauthorizedAccessException)
            {
                Console.Error.WriteLine("LogMng: cannot write " + SettingsFile + ": " + e.Message);
                return 28;
            }

            Application.EnableVisualStyles();
            UI = new Control();
            IntPtr hUI = UI.Handle;
            s_server = new PipeServer();
            s_server.OnRecv += OnRecv;
            s_client = new PipeClient();
            if (!s_server.Create(V4CommandHelper.GetPipeNameB()) || !s_server.StartRecvThread() || !s_client.Open(V4CommandHelper.GetPipeNameA()))
            {
                return 2;
            }
            XMLCommandParser process = s_client.Send(new XMLCommandParser("GetProcessID"));
            if (process == null || s_client.Send(new XMLCommandParser("OnAppExecuted")) == null)
            {
                return 2;
            }
            Console.WriteLine("LogMng: started (version {0}, language {1}{2})", values[0], values[3], values.Contains("G") ? ", generic" : "");
            Thread watch = new Thread(() => WatchHost((int)process.Arguments["ProcessID"]));
            watch.IsBackground = true;
            watch.Start();
            Application.Run();
            return 0;
        }

        /// <summary>Sends a command to the plug-in; its answer, or null when the pipe is closed.</summary>
        public static XMLCommandParser Send(XMLCommandParser command)
        {
            return s_client.Send(command);
        }

        /// <summary>Reads Setup.&lt;sKey&gt; of LogUser.ini.</summary>
        public static string ReadSetup(string sKey, string sDefault)
        {
            string sSection = null;
            foreach (string sLine in File.ReadAllLines(SettingsFile).Select(s => s.Trim()))
            {
                int nEqual = sLine.IndexOf('=');
                if (sLine.StartsWith("[") && sLine.EndsWith("]"))
                {
                    sSection = sLine.Substring(1, sLine.Length - 2).Trim();
                }
                else if (nEqual > 0 && string.Equals(sSection, "Setup", StringComparison.OrdinalIgnoreCase)
                    && string.Equals(sLine.Substring(0, nEqual).Trim(), "Setup." + sKey, StringComparison.OrdinalIgnoreCase))
                {
                    return sLine.Substring(nEqual + 1).Trim();
                }
            }
            return sDefault;
        }

        /// <summary>Reports the end of an action; the last one ends LogMng.</summary>
        public static void End(ActionRun run)
        {
            lock (s_endSync)
            {
                lock (s_runs)
                {
                    s_runs.Remove(run.Action);
                }
                V4CommandHelper.SetActionState(run.Action, ActionState.None);
                Console.WriteLine("LogMng: {0} ended", run.Action);
                XMLCommandParser command = new XMLCommandParser(V4CommandHelper.NotifyCommandName);
                command.Arguments.Add("ActionID", run.Action.ToString());
                command.Arguments.Add("NotificationID", (int)NotificationID.Exit);
                s_client.Send(command);
                ExitWhenIdle();
            }
        }

        private static void ExitWhenIdle()
        {
            lock (s_runs)
            {
                if (s_runs.Count == 0)
                {
                    s_client.Close();
                    Environment.Exit(0);
                }
            }
        }

        /// <summary>Answers a notification from the plug-in (pipe B).</summary>
        private static void OnRecv(object sender, RecvEventArgs e)
        {
            XMLCommandParser command = new XMLCommandParser();
            command.ReadFromXML(e.DataStream);
            V4Action action;
            object id = command.Arguments["NotificationID"];
            if (command.CommandName != V4CommandHelper.NotifyCommandName || !(id is int)
                || !Enum.TryParse(command.Arguments["ActionID"] as string, out action))
            {
                s_helper.SendResponse(s_server, command, 1);
                return;
            }

            NotificationID notification = (NotificationID)(int)id;
            ActionRun run;
            List<ActionRun> runs;
            int nErrorCode = 0;
            bool bViewer = ViewerActions.Contains(action);
            lock (s_runs)
            {
                s_runs.TryGetValue(action, out run);
                runs = s_runs.Values.ToList();
                if (notification == NotificationID.Execute)
                {
                    if (run != null || (bViewer && ViewerActions.Any(a => !s_runs.ContainsKey(a) && V4CommandHelper.GetActionState(a) != ActionState.None)))
                    {
                        nErrorCode = 60;
                    }
                    else
                    {
                        runs = runs.Where(r => bViewer && ViewerActions.Contains(r.Action)).ToList();
                        run = new ActionRun(action);
                        s_runs.Add(action, run);
                        V4CommandHelper.SetActionState(action, ActionState.Execute);
                    }
                }
                else if (notification != NotificationID.Exit && run == null)
                {
                    nErrorCode = 1;
                }
            }
            s_helper.SendResponse(s_server, command, nErrorCode);
            if (nErrorCode != 0)
            {
                Console.WriteLine("LogMng: {0}: {1} refused ({2})", action, notification, nErrorCode);
                if (notification == NotificationID.Execute)
                {
                    lock (s_endSync)
                    {
                        ExitWhenIdle();
                    }
                }
                return;
            }

            switch (notification)
            {
                case NotificationID.Execute:
                    // The viewer window goes to the new action.
                    foreach (ActionRun each in runs)
                    {
                        each.Stop();
                    }
                    run.Start();
                    break;
                case NotificationID.ChangeAppContext:
                    ThreadPool.QueueUserWorkItem(state => run.ReadAppContext(true));
                    break;
                case NotificationID.Activate:
                    run.Activate();
                    break;
                case NotificationID.UpdateDeviceInfo:
                    ThreadPool.QueueUserWorkItem(state => run.ReadDevices(true));
                    break;
                case NotificationID.Exit:
                    Console.WriteLine("LogMng: Exit ({0})", action);
                    foreach (ActionRun each in runs)
                    {
                        each.Stop();
                    }
                    lock (s_endSync)
                    {
                        ExitWhenIdle();
                    }
                    break;
                default:
                    Console.WriteLine("LogMng: {0}: notification {1} ignored", action, (int)notification);
                    break;
            }
        }

        private static void WatchHost(int nProcessId)
        {
            while (true)
            {
                Thread.Sleep(500);
                try
                {
                    if (Process.GetProcessById(nProcessId).HasExited)
                    {
                        break;
                    }
                }
                catch (ArgumentException)
                {
                    break;
                }
            }
            Console.WriteLine("LogMng: the plug-in's process has ended");
            Environment.Exit(0);
        }
    }
}
