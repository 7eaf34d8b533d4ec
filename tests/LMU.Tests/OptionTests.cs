/*
 * Runs the LMU options dialog end to end through the plug-in's LMUOption action, then checks what
 * it leaves behind: LogUser.ini under the LMU Settings folder and the current user's Run registry
 * value. Each test starts from Shared.InitPlugin and builds the action with GetOption. It then
 * hands Dialogs one callback per window, in the order the windows are expected to open, and each
 * callback asserts on that window and clicks a button. ShowOption covers the common case of a
 * single dialog. The "LMU plug-in" collection makes xUnit run these tests one at a time with the
 * other plug-in tests, because they share the plug-in, its files and the registry.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using DRADEVIO.bt.psda;
using DRADEVIO.bt.psda.Core.DataContainer.BeanDefine;
using DRADEVIO.bt.psda.Plugin.LMU;
using Microsoft.Win32;
using Xunit;
using static LMU.Tests.Shared;

namespace LMU.Tests
{
    [Collection("LMU plug-in")]
    public class OptionTests
    {
        /// <summary>
        /// The per-user autostart key. The plug-in's entry in it is named by Text("AppNameFull"),
        /// and RunValue and SetRunValue read and write that entry.
        /// </summary>
        private const string RunKey = @"Software\Microsoft\Windows\CurrentVersion\Run";

        [Fact]
        public void Execute_opens_on_the_receive_log_page_and_OK_saves_every_page_and_the_Run_value()
        {
            string sDocumentFolder = Shared.InitPlugin();
            // Two devices, keys "1" and "2", both selected.
            LMUOption option = GetOption("1", "2");
            // The folder warning comes before the options form, so its callback is listed first.
            using (new Dialogs(
                ntfs =>
                {
                    // The log folder is not on NTFS here: the warning's OK goes on.
                    Assert.IsType<LogSaveDirChange>(ntfs);
                    Click(ntfs, "OK");
                },
                form =>
                {
                    TreeView tree = Find<TreeView>(form, "treeViewGroup");
                    Panel panel = Find<Panel>(form, "panelSetting");
                    Assert.Equal(new[] { Text("Option_Group_RecvLog"), Text("Option_Group_AutoExport"), Text("Option_Group_PeriodicalRecv") },
                        tree.Nodes.Cast<TreeNode>().Select(node => node.Text));
                    Assert.Equal(new[] { typeof(OptionRecvLogPanel), typeof(OptionAutoExportPanel), typeof(OptionPeriodicalRecvPanel) },
                        panel.Controls.Cast<Control>().Select(page => page.GetType()));
                    // The tree nodes and the panel pages are in the same order, and only the
                    // receive-log page is visible when the dialog opens.
                    Assert.Equal(new[] { true, false, false }, Shown(panel));

                    // Selecting a node shows only the page at the same index.
                    tree.SelectedNode = tree.Nodes[2];
                    Assert.Equal(new[] { false, false, true }, Shown(panel));
                    // Index 4 is saved as Setup.PeriodTime=4; the stored index goes straight to
                    // the file.
                    Find<ComboBox>(form, "comboBoxSpan").SelectedIndex = 4;
                    Find<CheckBox>(form, "checkBoxExecute").Checked = true;
                    Find<CheckBox>(form, "checkBoxMinimize").Checked = true;
                    Find<CheckBox>(form, "checkBoxOnlyTasktray").Checked = false;
                    tree.SelectedNode = tree.Nodes[1];
                    Assert.Equal(new[] { false, true, false }, Shown(panel));
                    // Choosing MaxExport saves Setup.LogMax=1, and DeleteOldLog saves
                    // Setup.LogVersionChange=0.
                    Find<RadioButton>(form, "radioButtonMaxExport").PerformClick();
                    Find<RadioButton>(form, "radioButtonDeleteOldLog").PerformClick();
                    // A page that is not shown is saved too.
                    Find<CheckBox>(form, "checkBoxShowSaveDir").Checked = false;
                    Click(form, "OK");
                }))
            {
                // Execute returns true once the options have been confirmed with OK.
                Assert.True(option.Execute(null));
            }

            string sLmu = Path.Combine(sDocumentFolder, "LMU");
            // The folders default to ReceivedLog, JobLog and ExportedLog under the document
            // folder's LMU subfolder. LogMax.Size 5000 and LogMax.Ratio 10 are written even though
            // neither details dialog was opened. ReadIni drops the [Setup] header line because it
            // has no '='.
            Assert.Equal(new Dictionary<string, string>
            {
                { "Setup.LogSaveDir", Path.Combine(sLmu, "ReceivedLog") },
                { "Setup.ShowLogDir", "0" },
                { "Setup.JobLogSaveDir", Path.Combine(sLmu, "JobLog") },
                { "Setup.LogMax", "1" },
                { "Setup.LogMax.Size", "5000" },
                { "Setup.LogMax.Ratio", "10" },
                { "Setup.LogVersionChange", "0" },
                { "Setup.AutoExpDir", Path.Combine(sLmu, "ExportedLog") },
                { "Setup.PeriodTime", "4" },
                { "Setup.AutoExec", "1" },
                { "Setup.Minimize", "1" },
                { "Setup.OnlyTasktray", "0" },
            }, ReadIni(sDocumentFolder));
            // The Run value is written because checkBoxExecute was ticked: the quoted executable
            // path followed by the tray and autoexec.xml arguments.
            Assert.Equal("\"" + Application.ExecutablePath + "\" -ws Tray -auto plugins\\LMU\\autoexec.xml", RunValue());
        }

        [Fact]
        public void Pages_show_defaults_for_missing_keys_and_the_stored_values_and_Cancel_writes_nothing()
        {
            string sDocumentFolder = Shared.InitPlugin();
            string sLmu = Path.Combine(sDocumentFolder, "LMU");
            string sIni = IniPath(sDocumentFolder);
            // The Run value is deleted first, so the unticked autostart box reflects a missing
            // value.
            SetRunValue(null);

            ShowOption(form =>
            {
                Assert.Equal(Path.Combine(sLmu, "ReceivedLog"), Find<TextBox>(form, "textBoxLogSaveDir").Text);
                Assert.True(Find<CheckBox>(form, "checkBoxShowSaveDir").Checked);
                Assert.Equal(Path.Combine(sLmu, "JobLog"), Find<TextBox>(form, "textBoxJobLogSaveDir").Text);
                Assert.True(Find<RadioButton>(form, "radioButtonMaxOverWrite").Checked);
                Assert.True(Find<RadioButton>(form, "radioButtonExportOldLog").Checked);
                Assert.Equal(Path.Combine(sLmu, "ExportedLog"), Find<TextBox>(form, "textBoxExportSaveDir").Text);
                Assert.True(Find<GroupBox>(form, "groupBoxAutoExport").Enabled);
                // When Setup.PeriodTime is missing, the period combo starts at index 1.
                Assert.Equal(1, Find<ComboBox>(form, "comboBoxSpan").SelectedIndex);
                Assert.False(Find<CheckBox>(form, "checkBoxExecute").Checked);
                Assert.False(Find<CheckBox>(form, "checkBoxMinimize").Checked);
                Assert.True(Find<CheckBox>(form, "checkBoxOnlyTasktray").Checked);
                // Ticking autostart and then cancelling must neither create LogUser.ini nor set
                // the Run value, as checked below.
                Find<CheckBox>(form, "checkBoxExecute").Checked = true;
                Click(form, "Cancel");
            });
            Assert.False(File.Exists(sIni));
            Assert.Null(RunValue());

            // The autostart box shows the Run value, whatever Setup.AutoExec says.
            string sStored = "[Setup]\r\nSetup.LogSaveDir=/srv/recv\r\nSetup.ShowLogDir=0\r\nSetup.JobLogSaveDir=/srv/job\r\n"
                + "Setup.LogMax=2\r\nSetup.LogVersionChange=0\r\nSetup.AutoExpDir=/srv/export\r\n"
                + "Setup.PeriodTime=0\r\nSetup.AutoExec=0\r\nSetup.Minimize=1\r\nSetup.OnlyTasktray=0\r\n";
            // Every key is stored with a non-default value, so each control below shows that it
            // was read from the file. PeriodTime=0 maps to index 0.
            File.WriteAllText(sIni, sStored);
            // Setup.AutoExec=0 is stored, but because the Run value exists the autostart box shows
            // as ticked.
            SetRunValue("stored");
            ShowOption(form =>
            {
                Assert.Equal("/srv/recv", Find<TextBox>(form, "textBoxLogSaveDir").Text);
                Assert.False(Find<CheckBox>(form, "checkBoxShowSaveDir").Checked);
                Assert.Equal("/srv/job", Find<TextBox>(form, "textBoxJobLogSaveDir").Text);
                Assert.True(Find<RadioButton>(form, "radioButtonMaxExport").Checked);
                Assert.True(Find<RadioButton>(form, "radioButtonDeleteOldLog").Checked);
                Assert.Equal("/srv/export", Find<TextBox>(form, "textBoxExportSaveDir").Text);
                Assert.Equal(0, Find<ComboBox>(form, "comboBoxSpan").SelectedIndex);
                Assert.True(Find<CheckBox>(form, "checkBoxExecute").Checked);
                Assert.True(Find<CheckBox>(form, "checkBoxMinimize").Checked);
                Assert.False(Find<CheckBox>(form, "checkBoxOnlyTasktray").Checked);

                // Overwrite and delete export nothing: the export folder is disabled.
                TreeView tree = Find<TreeView>(form, "treeViewGroup");
                tree.SelectedNode = tree.Nodes[1];
                // With the stored export choice the auto-export group is enabled. Switching to
                // overwrite disables it immediately, before OK.
                Assert.True(Find<GroupBox>(form, "groupBoxAutoExport").Enabled);
                Find<RadioButton>(form, "radioButtonMaxOverWrite").PerformClick();
                Assert.False(Find<GroupBox>(form, "groupBoxAutoExport").Enabled);
                Find<CheckBox>(form, "checkBoxExecute").Checked = false;
                Click(form, "Cancel");
            });
            // After Cancel the file is byte-for-byte what was written and the Run value is
            // untouched.
            Assert.Equal(sStored, File.ReadAllText(sIni));
            Assert.Equal("stored", RunValue());
        }

        [Fact]
        public void Details_set_the_size_for_overwrite_and_the_ratio_for_export_kept_only_on_their_OK()
        {
            string sDocumentFolder = Shared.InitPlugin();
            // LogMax is missing, so the dialog opens on overwrite. The first Detail click
            // therefore opens the size dialog, and the two clicks after choosing export open the
            // ratio dialog.
            File.WriteAllText(IniPath(sDocumentFolder), "[Setup]\r\nSetup.LogMax.Size=2500\r\nSetup.LogMax.Ratio=20\r\n");
            // Three devices, so the size dialog's total is three times the per-device value.
            LMUOption option = GetOption("1", "2", "3");
            using (new Dialogs(
                form =>
                {
                    TreeView tree = Find<TreeView>(form, "treeViewGroup");
                    tree.SelectedNode = tree.Nodes[1];
                    Button detail = Find<Button>(form, "buttonDetail");
                    detail.PerformClick();
                    Find<RadioButton>(form, "radioButtonMaxExport").PerformClick();
                    detail.PerformClick();
                    detail.PerformClick();
                    Click(form, "OK");
                },
                size =>
                {
                    // Per device in MB (the file keeps KB), and the total for the three devices.
                    Assert.Equal(3, Assert.IsType<OptionLogMaxSize>(size).DeviceCount);
                    NumericUpDown upDown = Find<NumericUpDown>(size, "numericUpDownMaxLogSize");
                    // 2500 in the file shows as 2.5; the track bar counts tenths, so 25; the total
                    // is 2.5 × 3 = 7.5. The text is compared through ToString("f1") so the current
                    // culture's decimal mark is used.
                    Assert.Equal(2.5m, upDown.Value);
                    Assert.Equal(25, Find<TrackBar>(size, "trackBarMaxLogSize").Value);
                    Assert.Equal(7.5m.ToString("f1"), Find<Label>(size, "labelTotalSize").Text);
                    // 3.7 moves the track bar to 37, the total to 3.7 × 3 = 11.1, and MaxSize to
                    // 3700.
                    upDown.Value = 3.7m;
                    Assert.Equal(37, Find<TrackBar>(size, "trackBarMaxLogSize").Value);
                    Assert.Equal(11.1m.ToString("f1"), Find<Label>(size, "labelTotalSize").Text);
                    Assert.Equal(3700, ((OptionLogMaxSize)size).MaxSize);
                    Click(size, "OK");
                },
                ratio =>
                {
                    // The ratio dialog opens with the stored 20.
                    Assert.Equal(20, Assert.IsType<OptionLogMaxExport>(ratio).Ratio);
                    Find<NumericUpDown>(ratio, "numericUpDownRatio").Value = 90;
                    // Cancelling discards the 90: the next ratio dialog opens with 20 again.
                    Click(ratio, "Cancel");
                },
                ratio =>
                {
                    Assert.Equal(20, ((OptionLogMaxExport)ratio).Ratio);
                    Find<NumericUpDown>(ratio, "numericUpDownRatio").Value = 50;
                    // The numeric box and the track bar stay in step.
                    Assert.Equal(50, Find<TrackBar>(ratio, "trackBarRatio").Value);
                    Click(ratio, "OK");
                }))
            {
                option.ShowDialog();
            }

            // Only values confirmed with OK in the details dialogs reach the file, together with
            // the export choice made on the page.
            Dictionary<string, string> ini = ReadIni(sDocumentFolder);
            Assert.Equal("1", ini["Setup.LogMax"]);
            Assert.Equal("3700", ini["Setup.LogMax.Size"]);
            Assert.Equal("50", ini["Setup.LogMax.Ratio"]);
        }

        [Fact]
        public void OK_with_autostart_off_removes_the_Run_value()
        {
            string sDocumentFolder = Shared.InitPlugin();
            // The Run value exists, so the autostart box opens ticked; unticking it and pressing
            // OK must delete the value.
            SetRunValue("stored");
            ShowOption(form =>
            {
                Find<CheckBox>(form, "checkBoxExecute").Checked = false;
                Click(form, "OK");
            });
            Assert.Null(RunValue());
            Assert.Equal("0", ReadIni(sDocumentFolder)["Setup.AutoExec"]);
        }

        [Fact]
        public void Execute_is_refused_while_a_collect_or_periodic_action_is_not_None()
        {
            string sDocumentFolder = Shared.InitPlugin();
            // Every action that blocks the options dialog. Collect is marked Running and the
            // others Execute.
            V4Action[] busyActions = { V4Action.Collect, V4Action.CollectCancel, V4Action.PeriodicalRecv,
                V4Action.PeriodicalRecvConfirm, V4Action.PeriodicalRecvStart, V4Action.PeriodicalRecvCancel };
            foreach (V4Action busy in busyActions)
            {
                // A fresh action on each pass, so one refusal cannot affect the next.
                LMUOption option = GetOption();
                V4CommandHelper.SetActionState(busy, busy == V4Action.Collect ? ActionState.Running : ActionState.Execute);
                try
                {
                    // Only the message box opens: neither the folder warning nor the options.
                    using (new Dialogs(box =>
                    {
                        // The only window is a message box from outside the plug-in's assembly.
                        // Execute still returns true.
                        Assert.NotEqual(typeof(LMUOption).Assembly, box.GetType().Assembly);
                        Click(box, "OK");
                    }))
                    {
                        Assert.True(option.Execute(null));
                    }
                }
                finally
                {
                    // The state is reset in finally so a failed assertion does not leave later
                    // passes or other tests blocked.
                    V4CommandHelper.SetActionState(busy, ActionState.None);
                }
            }
            // No pass ever reached the options, so no settings file was written.
            Assert.False(File.Exists(IniPath(sDocumentFolder)));
        }

        /// <summary>The options action as the host gets it for the devices with these keys, initialised.</summary>
        private static LMUOption GetOption(params string[] keys)
        {
            // Each key also becomes the last digit of the MAC: key "1" gives 00:11:22:33:44:51.
            // Every key is also marked selected. Single fails the test unless GetAction returns
            // exactly one action, and Init must succeed before Execute or ShowDialog.
            List<Bean> devices = keys.Select(sKey => Shared.Device(sKey, "00:11:22:33:44:5" + sKey)).ToList();
            StringCollection selected = new StringCollection();
            selected.AddRange(keys);
            LMUOption option = (LMUOption)Shared.Plugin.GetAction("LMU", "LMUOption", devices, selected).Single();
            Assert.True(option.Init(null, new Bean()));
            return option;
        }

        /// <summary>
        /// Opens the options for one device, with step handling its only window.
        /// </summary>
        private static void ShowOption(Action<Form> step)
        {
            LMUOption option = GetOption("1");
            using (new Dialogs(step))
            {
                option.ShowDialog();
            }
        }

        private static string IniPath(string sDocumentFolder)
        {
            return Path.Combine(sDocumentFolder, "LMU", "Settings", "LogUser.ini");
        }

        private static Dictionary<string, string> ReadIni(string sDocumentFolder)
        {
            // Each line is split at its first '=', so later '=' signs stay in the value. Lines
            // without '=' are skipped, and a duplicate key throws.
            return File.ReadAllLines(IniPath(sDocumentFolder)).Where(sLine => sLine.Contains("="))
                .ToDictionary(sLine => sLine.Substring(0, sLine.IndexOf('=')), sLine => sLine.Substring(sLine.IndexOf('=') + 1));
        }

        private static string RunValue()
        {
            // The key is opened read-only. The result is null when the key or the value is
            // missing.
            using (RegistryKey key = Registry.CurrentUser.OpenSubKey(RunKey))
            {
                return key == null ? null : (string)key.GetValue(Text("AppNameFull"));
            }
        }

        /// <summary>Sets the plug-in's Run value, or deletes it (null).</summary>
        private static void SetRunValue(string sValue)
        {
            // CreateSubKey opens the key, or creates it if it is missing. DeleteValue with false
            // does nothing when the value is already absent.
            using (RegistryKey key = Registry.CurrentUser.CreateSubKey(RunKey))
            {
                if (sValue != null)
                {
                    key.SetValue(Text("AppNameFull"), sValue);
                }
                else
                {
                    key.DeleteValue(Text("AppNameFull"), false);
                }
            }
        }





        /// <summary>
        /// The Visible flag of each page, in panel order, to match against the tree's node order.
        /// </summary>
        private static bool[] Shown(Panel panel)
        {
            return panel.Controls.Cast<Control>().Select(page => page.Visible).ToArray();
        }
    }
}
