/*
 * Exercises the LMU plug-in as the host sees it: Init creating the folders and the named pipe,
 * moving old settings, per-device log folders, the target, delete and import hooks, job-log flags
 * loaded by GetAction, replacing device info with its change event, and Dispose. Every test runs
 * against the single instance exposed by Shared.Plugin, in the same xUnit collection as the option
 * tests, so none of them run in parallel. Most tests begin with Shared.InitPlugin to get a fresh
 * document folder.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Linq;
using System.Diagnostics;
using System.IO;
using DRADEVIO.bt.psda;
using DRADEVIO.bt.psda.Core.DataContainer.BeanDefine;
using DRADEVIO.bt.psda.Core.PluginAppInterface.pluginInterface;
using DRADEVIO.bt.psda.Plugin.LMU;
using Microsoft.Win32;
using Xunit;

namespace LMU.Tests
{
    [Collection("LMU plug-in")]
    public class PluginTests
    {
        private static LMUPlugin Plugin
        {
            get { return Shared.Plugin; }
        }

        [Fact]
        public void Init_makes_the_folders_and_answers_on_its_pipe()
        {
            string sDocumentFolder = Shared.InitPlugin();

            string sLmu = Path.Combine(sDocumentFolder, "LMU");
            // DocumentFolder is the LMU subfolder of the folder InitPlugin returned.
            Assert.Equal(sLmu, Plugin.DocumentFolder);
            foreach (string sFolder in new[] { "Settings", "ExportedLog", "ReceivedLog", "JobLog" })
            {
                Assert.True(Directory.Exists(Path.Combine(sLmu, sFolder)), sFolder);
            }

            PipeClient client = new PipeClient();
            // The pipe name comes from V4CommandHelper. The plug-in answers GetProcessID with the
            // test's own process id because it runs inside this process.
            Assert.True(client.Open(V4CommandHelper.GetPipeNameA()));
            XMLCommandParser response = client.Send(new XMLCommandParser("GetProcessID"));
            client.Close();
            Assert.Equal(Process.GetCurrentProcess().Id, response.Arguments["ProcessID"]);
        }

        [Fact]
        public void Init_moves_an_old_LogUser_ini_once_and_takes_the_backup_log_folder()
        {
            // Written under HKEY_LOCAL_MACHINE, so this test needs rights to write there. The key
            // is removed in finally so later Init calls find no old version.
            const string sGenericKey = @"Software\MFP Utility\Log Management Utility";
            string sOld = Shared.NewFolder();
            File.WriteAllText(Path.Combine(sOld, "LogUser.ini"), "[Setup]\r\nSetup.LogSaveDir=/old/logs\r\n");
            File.WriteAllText(Path.Combine(sOld, "Backup.ini"), "[BACKUP]\r\nBackup.RecvLogDir=/old/backup\r\n");
            using (RegistryKey key = Registry.LocalMachine.CreateSubKey(sGenericKey))
            {
                key.SetValue("OldVersionSetupFilePath", sOld);
            }
            try
            {
                string sDocumentFolder = Shared.InitPlugin(true);
                // The old LogUser.ini is moved away rather than copied. The log root comes from
                // Backup.ini's RecvLogDir with "/RecvLog" appended.
                Assert.False(File.Exists(Path.Combine(sOld, "LogUser.ini")));
                Assert.Equal("/old/backup/RecvLog", Plugin.GetInternalLogSaveDirRoot());

                // A LogUser.ini already in Settings stays; the old one is left where it is.
                File.WriteAllText(Path.Combine(sOld, "LogUser.ini"), "[Setup]\r\nSetup.LogSaveDir=/old/again\r\n");
                // Re-running Init with the same document folder. Settings already holds a
                // LogUser.ini, so the new old-version file must stay where it is.
                Plugin.Dispose();
                Assert.True(Plugin.Init(Shared.AppContext(sDocumentFolder, true)));
                Assert.True(File.Exists(Path.Combine(sOld, "LogUser.ini")));
                Assert.Equal("/old/backup/RecvLog", Plugin.GetInternalLogSaveDirRoot());
            }
            finally
            {
                Registry.LocalMachine.DeleteSubKeyTree(sGenericKey);
            }
        }

        [Fact]
        public void Log_folder_of_a_device_follows_LogUser_ini()
        {
            string sDocumentFolder = Shared.InitPlugin();
            Bean device = Shared.Device("1", "00:11:22:aa:bb:cc");
            // The folder name is the MAC without colons, as given.
            Assert.Equal(Shared.RecvLogDir(sDocumentFolder, "001122aabbcc"), Plugin.GetInternalLogSaveDirSub(device));

            // The settings file is read again on each call, so the new LogSaveDir takes effect
            // without re-initialising: /srv/logs + /RecvLog + the MAC folder.
            File.WriteAllText(Path.Combine(sDocumentFolder, "LMU", "Settings", "LogUser.ini"), "[Setup]\r\nSetup.LogSaveDir=/srv/logs\r\n");
            Assert.Equal("/srv/logs/RecvLog/001122aabbcc", Plugin.GetInternalLogSaveDirSub(device));
        }

        [Fact]
        public void IsTarget_needs_a_RecvLog_file_for_every_device()
        {
            string sDocumentFolder = Shared.InitPlugin();
            List<Bean> devices = new List<Bean> { Shared.Device("1", "00:11:22:33:44:55"), Shared.Device("2", "00:11:22:33:44:66") };
            IIsTargetDeviceHook hook = Plugin.GetTargetDeviceHook("LMU", "LMUIsTargetDeviceHook");

            // IsTarget is false until every device in the list has a log file. An empty log folder
            // for the second device does not count.
            Assert.False(hook.IsTarget(devices));
            Shared.PutRecvLog(Shared.RecvLogDir(sDocumentFolder, "001122334455"));
            Directory.CreateDirectory(Shared.RecvLogDir(sDocumentFolder, "001122334466"));
            Assert.False(hook.IsTarget(devices));
            Shared.PutRecvLog(Shared.RecvLogDir(sDocumentFolder, "001122334466"));
            Assert.True(hook.IsTarget(devices));
        }

        [Fact]
        public void Delete_asks_only_where_logs_exist_and_removes_logs_and_settings()
        {
            string sDocumentFolder = Shared.InitPlugin();
            Bean first = Shared.Device("1", "00:11:22:33:44:55");
            Bean second = Shared.Device("2", "00:11:22:33:44:66");
            string sLogs = Shared.RecvLogDir(sDocumentFolder, "001122334455");
            string sSetting = Plugin.GetInternalDeviceSettingFileName(first);
            Shared.PutRecvLog(sLogs);
            File.WriteAllText(sSetting, "setting");
            IDeviceDeleteHook hook = Plugin.GetDeviceDeleteHook("LMU", "LMUDeviceListDeleteHook");
            // The hook is told about both devices, but only the first has logs and a settings
            // file.
            Assert.True(hook.Init(null, new List<Bean> { first, second }));

            // No logs for the second device: no question.
            Assert.True(hook.ConfirmDelete(new StringCollection { "2" }));

            // With the question answered No, ConfirmDelete returns false and the settings file is
            // kept.
            Shared.Answer("No");
            Assert.False(hook.ConfirmDelete(new StringCollection { "1", "2" }));
            Assert.True(File.Exists(sSetting));

            // Once Yes confirms, Deleted removes the device's log folder and its settings file.
            Shared.Answer("Yes");
            Assert.True(hook.ConfirmDelete(new StringCollection { "1", "2" }));
            Assert.True(hook.Deleted(new StringCollection { "1", "2" }));
            Assert.False(Directory.Exists(sLogs));
            Assert.False(File.Exists(sSetting));
        }

        [Fact]
        public void Import_lists_the_old_version_devices_as_copies_of_the_seed()
        {
            Shared.InitPlugin();
            string sSim = Path.Combine(Shared.NewFolder(), "MfpSim.xml");
            // Only the old version with generic="false" is listed; the Generic device is left out.
            // Office overrides the OpenAPI port and Hall keeps the seed's.
            File.WriteAllText(sSim, "<mfpSim><oldVersion generic=\"false\">"
                + "<oldDevice RegistrationName=\"Office\" OpenAPI.OpenApiPort=\"8080\" /><oldDevice RegistrationName=\"Hall\" />"
                + "</oldVersion><oldVersion generic=\"true\"><oldDevice RegistrationName=\"Generic\" /></oldVersion></mfpSim>");
            Bean seed = Shared.Device("", "");
            Bean openApi = new Bean();
            openApi.SetValue("OpenApiPort", 80);
            seed.SetValue("OpenAPI", openApi);
            IDeviceImportHook hook = Plugin.GetDeviceImportHook("LMU", "LMUImportHook");
            // The old-version description is taken from MFP_SIM_FILE. The variable is cleared in
            // finally so other tests do not see it.
            Environment.SetEnvironmentVariable("MFP_SIM_FILE", sSim);
            try
            {
                Assert.True(hook.Init(Shared.AppContext(Plugin.DocumentFolder, false), seed));
                List<Bean> devices = hook.GetOldVersionDeviceList();

                Assert.Equal(new[] { "Office", "Hall" }, devices.Select(d => d.GetValueAsString("RegistrationName")));
                Assert.Equal(8080, devices[0].GetValueAsBean("OpenAPI").GetValueAsInteger("OpenApiPort"));
                Assert.Equal(80, devices[1].GetValueAsBean("OpenAPI").GetValueAsInteger("OpenApiPort"));
                // The seed's own OpenAPI bean still holds 80, so Office's 8080 was set on a copy
                // and not on the shared bean.
                Assert.Equal(80, openApi.GetValueAsInteger("OpenApiPort"));
                Assert.True(devices[1].GetValueAsBoolean("IsLMUTargetDevice"));

                // No old version: an empty list.
                File.Delete(sSim);
                // Once the description file has been deleted, a fresh Init lists no devices.
                Assert.True(hook.Init(Shared.AppContext(Plugin.DocumentFolder, false), seed));
                Assert.Empty(hook.GetOldVersionDeviceList());
            }
            finally
            {
                Environment.SetEnvironmentVariable("MFP_SIM_FILE", null);
            }
        }

        [Fact]
        public void GetAction_loads_the_job_log_save_flag_of_each_device()
        {
            Shared.InitPlugin();
            Bean saving = Shared.Device("1", "00:11:aa:bb:cc:dd");
            Bean other = Shared.Device("2", "00:11:aa:bb:cc:ee");
            Bean foreign = Shared.Device("3", "00:11:aa:bb:cc:ff");
            Assert.True(Plugin.SetSaveJobLogFlag(saving, "true"));
            Assert.True(Plugin.GetSaveJobLogFlag(saving));
            Assert.False(Plugin.GetSaveJobLogFlag(other));
            // A settings file whose id is not the expected one is read as false even though it
            // says true.
            File.WriteAllText(Plugin.GetInternalSaveJobLogSettingFileName(foreign),
                "<Setting id=\"Other\" version=\"1.0\"><SaveJobLog>true</SaveJobLog></Setting>");
            Assert.False(Plugin.GetSaveJobLogFlag(foreign));

            List<IAction> actions = Plugin.GetAction("LMU", "LMUViewer", new List<Bean> { saving, other, foreign }, new StringCollection());

            Assert.IsType<LMUAction>(Assert.Single(actions));
            // The static list is keyed by the MAC in upper case without colons, and holds one flag
            // per device passed to GetAction.
            Assert.True(LMUAction.m_SaveJobLogList.GetSaveFlag("0011AABBCCDD"));
            Assert.False(LMUAction.m_SaveJobLogList.GetSaveFlag("0011AABBCCEE"));
            Assert.False(LMUAction.m_SaveJobLogList.GetSaveFlag("0011AABBCCFF"));
        }

        [Fact]
        public void SetDeviceInfo_replaces_the_device_and_raises_the_change()
        {
            Shared.InitPlugin();
            List<Bean> devices = new List<Bean> { Shared.Device("1", "00:11:22:33:44:55"), Shared.Device("2", "00:11:22:33:44:66") };
            LMUAction action = (LMUAction)Plugin.GetAction("LMU", "LMURecv", devices, new StringCollection { "2" }).Single();
            // GetDeviceInfo looks devices up by key and returns null for a key it does not know.
            Assert.Same(devices[1], Plugin.GetDeviceInfo("2"));
            Assert.Null(Plugin.GetDeviceInfo("9"));

            string sChanged = null;
            OnDevInfoChangedEventHandler handler = (sender, e) => sChanged = e.Key;
            Plugin.OnDevInfoChanged += handler;
            Bean changed = Shared.Device("2", "00:11:22:33:44:77");
            Plugin.SetDeviceInfo(changed);
            Plugin.OnDevInfoChanged -= handler;

            Assert.Same(changed, Plugin.GetDeviceInfo("2"));
            // SetDeviceInfo replaces the entry in the very list given to GetAction, not in a copy,
            // and raises OnDevInfoChanged with that key.
            Assert.Same(changed, devices[1]);
            Assert.Equal("2", sChanged);

            // An action hears of a device that is neither its target nor flagged: nothing to lock.
            List<string> locked = new List<string>();
            // Each lock request is recorded and granted, so an empty list proves none was asked
            // for.
            action.OnDeviceInfoEditLock += (sender, e) => { locked.Add(e.Key); e.Result = true; };
            Plugin.OnDevInfoChanged += action.OnDevInfoChanged;
            // Device "1" is not the action's selected device, and IsLMUTargetDevice is false.
            Bean notTarget = Shared.Device("1", "00:11:22:33:44:55");
            notTarget.SetValue("IsLMUTargetDevice", false);
            Plugin.SetDeviceInfo(notTarget);
            Plugin.OnDevInfoChanged -= action.OnDevInfoChanged;
            Assert.Empty(locked);
        }

        [Fact]
        public void IsExistPath_checks_the_folder_itself()
        {
            string sFolder = Shared.NewFolder();
            Assert.True(Utility.IsExistPath(sFolder, true));
            Assert.False(Utility.IsExistPath(Path.Combine(sFolder, "missing"), true));
        }

        [Fact]
        public void Dispose_closes_the_pipe_and_Init_opens_it_again()
        {
            Shared.InitPlugin();
            Plugin.Dispose();
            PipeClient client = new PipeClient();
            // After Dispose no client can connect to the pipe.
            Assert.False(client.Open(V4CommandHelper.GetPipeNameA()));

            // A new Init, even with another document folder, opens the pipe again.
            Assert.True(Plugin.Init(Shared.AppContext(Shared.NewFolder(), false)));
            Assert.True(client.Open(V4CommandHelper.GetPipeNameA()));
            client.Close();
        }
    }
}
