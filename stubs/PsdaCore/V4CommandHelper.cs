// Stand-in for the host's v4 command helper: the actions a viewer program (LogMng.exe) runs for a
// plug-in, their states shared between processes, the pipe names, and the notify / response
// commands on the pipes.
// An action's state is kept in a small file "<action>.state" ("Execute 1234": state and the id of
// the process that set it) in a folder under the temp folder; a state whose process has ended reads
// as None, as a named mutex would vanish with its owner.
using System;
using System.Diagnostics;
using System.IO;

namespace DRADEVIO.bt.psda
{
    public enum V4Action
    {
        LMUViewer,
        LMURecv,
        LMUExport,
        LMUFileOpen,
        LMUSelectedRecv,
        LMUPeriodicalRecv,
        LMUOption,
        SetDevice,
        Collect,
        CollectCancel,
        PeriodicalRecv,
        PeriodicalRecvConfirm,
        PeriodicalRecvStart,
        PeriodicalRecvCancel
    }

    public enum ActionState
    {
        /// <summary>Not started.</summary>
        None,
        /// <summary>Started, waiting (window open, nothing in progress).</summary>
        Running,
        /// <summary>Doing its work.</summary>
        Execute
    }

    /// <summary>NotificationID of an "OnNotifyMessage" command.</summary>
    public enum NotificationID
    {
        /// <summary>Plug-in to viewer: run the action.</summary>
        Execute = 1,
        /// <summary>Plug-in to viewer: the application context changed (ask GetAppContext again).</summary>
        ChangeAppContext = 2,
        /// <summary>Plug-in to viewer: bring the action's window to the front.</summary>
        Activate = 3,
        /// <summary>Plug-in to viewer: the target devices changed (ask GetDeviceCount again).</summary>
        UpdateDeviceInfo = 4,
        /// <summary>Plug-in to viewer: end the action; viewer to plug-in: the action has ended.</summary>
        Exit = 6
    }

    public class V4CommandHelper
    {
        public const string NotifyCommandName = "OnNotifyMessage";

        /// <summary>The folder of the action state files (shared by the processes of one user).</summary>
        public static string StateFolder
        {
            get { return Path.Combine(Path.GetTempPath(), "psda-" + Environment.UserName + "-actions"); }
        }

        public static V4Action StringToV4Action(string sAction)
        {
            return (V4Action)Enum.Parse(typeof(V4Action), sAction);
        }

        public static ActionState GetActionState(V4Action action)
        {
            string sPath = Path.Combine(StateFolder, action + ".state");
            string[] fields;
            try
            {
                fields = File.ReadAllText(sPath).Split(' ');
            }
            catch (IOException)
            {
                return ActionState.None;
            }
            ActionState state;
            int nProcessId;
            if (fields.Length != 2 || !Enum.TryParse(fields[0], out state) || !int.TryParse(fields[1], out nProcessId))
            {
                return ActionState.None;
            }
            try
            {
                if (Process.GetProcessById(nProcessId).HasExited)
                {
                    return ActionState.None;
                }
            }
            catch (ArgumentException)
            {
                return ActionState.None;
            }
            return state;
        }

        /// <summary>Sets the action's state for every process, owned by the calling process.</summary>
        public static void SetActionState(V4Action action, ActionState state)
        {
            string sPath = Path.Combine(StateFolder, action + ".state");
            if (state == ActionState.None)
            {
                if (File.Exists(sPath))
                {
                    File.Delete(sPath);
                }
                return;
            }
            Directory.CreateDirectory(StateFolder);
            File.WriteAllText(sPath, state + " " + Process.GetCurrentProcess().Id);
        }

        public static string GetMutexName(V4Action action)
        {
            return "PSDA_V4_" + action;
        }

        /// <summary>The pipe the plug-in serves and the viewer connects to.</summary>
        public static string GetPipeNameA()
        {
            return "PSDA_V4_LMU_A_" + Environment.UserName;
        }

        /// <summary>The pipe the viewer serves and the plug-in connects to.</summary>
        public static string GetPipeNameB()
        {
            return "PSDA_V4_LMU_B_" + Environment.UserName;
        }

        /// <summary>
        /// Sends "OnNotifyMessage" (ActionID, NotificationID) and puts the answer's ErrorCode in
        /// nErrorCode; -1 and false when there is no answer.
        /// </summary>
        public bool SendNotifyCommand(PipeClient client, V4Action action, NotificationID id, ref int nErrorCode)
        {
            XMLCommandParser command = new XMLCommandParser(NotifyCommandName);
            command.Arguments.Add("ActionID", action.ToString());
            command.Arguments.Add("NotificationID", (int)id);
            XMLCommandParser response = (client == null) ? null : client.Send(command);
            if (response == null || !(response.Arguments["ErrorCode"] is int))
            {
                nErrorCode = -1;
                return false;
            }
            nErrorCode = (int)response.Arguments["ErrorCode"];
            return true;
        }

        /// <summary>True when the command is meant for the action (its ActionID argument).</summary>
        public bool IsRightCommand(XMLCommandParser command, V4Action action)
        {
            return (command.Arguments["ActionID"] as string) == action.ToString();
        }

        /// <summary>Sends the command back as it is (with what the handler added).</summary>
        public bool SendResponse(PipeServer server, XMLCommandParser command)
        {
            return server.Send(command);
        }

        /// <summary>Sends the command back with Result.</summary>
        public bool SendResponse(PipeServer server, XMLCommandParser command, bool bResult)
        {
            command.Arguments["Result"] = bResult;
            return server.Send(command);
        }

        /// <summary>Sends the command back with ErrorCode (0: done).</summary>
        public bool SendResponse(PipeServer server, XMLCommandParser command, int nErrorCode)
        {
            command.Arguments["ErrorCode"] = nErrorCode;
            return server.Send(command);
        }
    }
}
