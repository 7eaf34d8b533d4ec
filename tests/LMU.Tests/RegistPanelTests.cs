/*
 * These tests drive the LMU registration panel against a simulated MFP, whose state is an XML file
 * named by MFP_SIM_FILE. Sim writes the device's state and Device builds its bean. Open hosts the
 * panel in a form whose Load reads the device, and Ok calls UpdateTargetData the way the host's OK
 * does. Each modal window raised meanwhile goes, in order, to a step built by Box, Password, Login
 * or Cancel, and Dialogs fails the test on a window no step expects or on a step left over.
 * SimValue then reads back what the simulation wrote to the file.
 */
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using System.Xml;
using DRADEVIO.bt.psda.Core.DataContainer.BeanDefine;
using DRADEVIO.bt.psda.Plugin.LMU;
using Xunit;
using static LMU.Tests.Shared;

namespace LMU.Tests
{
    /// <summary>
    /// The registration panel as the host shows it: SetTargetData, the panel in a window (Load reads the device),
    /// then UpdateTargetData(device, true) for OK. The device is a simulated MFP (MFP_SIM_FILE) that knows the
    /// passwords admin, lmuadmin / openapi.
    /// </summary>
    [Collection("LMU plug-in")]
    public class RegistPanelTests : IDisposable
    {
        /// <summary>
        /// sysObjectID that the panel treats as an OpenAPI device; in these tests its Disable
        /// choice stays enabled.
        /// </summary>
        private const string OpenApiOid = "1.3.6.1.4.1.99999.1.2";
        /// <summary>
        /// sysObjectID taken on the socket path, where the Disable choice and checkBoxNonSupport
        /// are not enabled.
        /// </summary>
        private const string SocketOid = "1.3.6.1.4.1.99999.2.1";

        /// <summary>
        /// Runs once per test instance: the plug-in is disposed and started again on a new document
        /// folder, so no settings file carries over between tests.
        /// </summary>
        private readonly string m_sDocumentFolder = Shared.InitPlugin();
        /// <summary>
        /// Only the path in a fresh folder; the file itself exists once Sim writes it.
        /// </summary>
        private readonly string m_sSim = Path.Combine(Shared.NewFolder(), "MfpSim.xml");
        /// <summary>
        /// Forms stay open after Open returns, so they are kept here for Dispose to dispose.
        /// </summary>
        private readonly List<Form> m_forms = new List<Form>();

        public void Dispose()
        {
            m_forms.ForEach(form => form.Dispose());
            // Clears the simulation so a later test sees no device until it calls Sim itself.
            Environment.SetEnvironmentVariable("MFP_SIM_FILE", null);
        }

        [Fact]
        public void OpenAPI_device_shows_its_settings_and_OK_writes_the_changes_and_the_job_log_save_flag()
        {
            // All three attributes true are expected to show as Enable and Overwrite.
            Sim("appInstalled=\"true\" appSet=\"true\" receive=\"true\"");
            Bean device = Device(OpenApiOid, true);
            LMURegistPanel panel = Open(device);
            Assert.True(Find<RadioButton>(panel, "radioButtonEnable").Checked);
            Assert.True(Find<RadioButton>(panel, "radioButtonOverwrite").Checked);
            Assert.False(Find<CheckBox>(panel, "checkBoxNonSupport").Checked);

            Find<RadioButton>(panel, "radioButtonDisable").Checked = true;
            Find<RadioButton>(panel, "radioButtonStop").Checked = true;
            Find<CheckBox>(panel, "checkBoxNonSupport").Checked = true;
            Assert.True(Ok(panel, device));
            // Disable is expected to write appInstalled and receive as false, and Stop to write
            // hddFull as stop.
            Assert.Equal(new[] { "false", "false", "stop" }, new[] { SimValue("appInstalled"), SimValue("receive"), SimValue("hddFull") });
            // The settings file is named from the MAC address without colons: 00:11:22:33:44:55
            // gives 001122334455.
            Assert.True(File.Exists(Path.Combine(m_sDocumentFolder, "LMU", "Settings", "LMULib-Setting-001122334455.xml")));

            // A fresh panel reads the device again, so these checks show the written values came
            // back from the simulation.
            panel = Open(device);
            Assert.True(Find<RadioButton>(panel, "radioButtonDisable").Checked);
            Assert.True(Find<RadioButton>(panel, "radioButtonStop").Checked);
            Assert.True(Find<CheckBox>(panel, "checkBoxNonSupport").Checked);
            Assert.False(Find<CheckBox>(panel, "checkBoxTarget").Enabled);

            // Enable again installs and sets the job-log application.
            Find<RadioButton>(panel, "radioButtonEnable").Checked = true;
            // Ok returns what UpdateTargetData returned, true here since the write succeeded.
            Assert.True(Ok(panel, device));
            Assert.Equal(new[] { "true", "true", "true" }, new[] { SimValue("appInstalled"), SimValue("appSet"), SimValue("receive") });
        }

        [Fact]
        public void SrchMIB_conf_chooses_OpenAPI_or_the_socket_path_and_its_exclusion_wins()
        {
            Sim("");
            // With default attributes only the sysObjectID differs, so each result below comes
            // from the OID alone.
            Assert.True(Find<RadioButton>(Open(Device(OpenApiOid, true)), "radioButtonDisable").Enabled);
            // This OID sits next to the OpenAPI one but is expected to behave like the socket
            // path; the test name puts this down to an exclusion in SrchMIB conf.
            Assert.False(Find<RadioButton>(Open(Device("1.3.6.1.4.1.99999.1.9", true)), "radioButtonDisable").Enabled);
            Assert.False(Find<RadioButton>(Open(Device(SocketOid, true)), "radioButtonDisable").Enabled);
        }

        [Fact]
        public void Unchanged_settings_are_not_written_and_only_the_checkboxes_are_kept()
        {
            Sim("");
            Bean device = Device(OpenApiOid, true);
            LMURegistPanel panel = Open(device);
            // The device no longer answers: OK must not need it.
            File.Delete(m_sSim);
            Find<CheckBox>(panel, "checkBoxTarget").Checked = false;
            Find<CheckBox>(panel, "checkBoxNonSupport").Checked = true;
            Assert.True(Ok(panel, device));
            // The target checkbox lands in the bean and the non-support checkbox in the plug-in's
            // save flag.
            Assert.False(device.GetValueAsBoolean("IsLMUTargetDevice"));
            Assert.True(Shared.Plugin.GetSaveJobLogFlag(device));
        }

        [Fact]
        public void Administrator_password_is_asked_when_not_saved_and_a_wrong_one_is_asked_once_more()
        {
            Sim("");
            // Not saved: asked without a warning; saved from the dialog, it reaches the device's bean on OK.
            Bean device = Device(OpenApiOid, true);
            device.SetValue("AdministratorPassword", "");
            device.SetValue("IsAdminPasswordSaved", false);
            // The only step answers the password dialog, so a warning box before it would be an
            // unexpected window and fail the test.
            LMURegistPanel panel = Open(device, Password("admin", true));
            Assert.True(Ok(panel, device));
            Assert.Equal("admin", device.GetValueAsString("AdministratorPassword"));
            Assert.True(device.GetValueAsBoolean("IsAdminPasswordSaved"));

            // A wrong saved password: a warning, one more dialog, and the second failure gives up.
            device.SetValue("AdministratorPassword", "wrong");
            // Expected order: warning for the saved password, one dialog, warning again for its
            // answer, then the read is given up.
            Open(device, Box("V12_AdminPass_IncorrectPass"), Password("still wrong", false), Box("V12_AdminPass_IncorrectPass"),
                Box("V12_RegistPanel_FailedGetSetting"));

            // Cancel gives up without a warning.
            device.SetValue("IsAdminPasswordSaved", false);
            // Cancel is the only step, so any warning box after it would fail the test.
            Open(device, Cancel);
        }

        [Fact]
        public void OpenAPI_login_is_asked_when_not_saved_and_a_wrong_saved_one_warns_first()
        {
            Sim("");
            Bean device = Device(OpenApiOid, true);
            Bean openApi = device.GetValueAsBean("OpenAPI");
            openApi.SetValue("OpenApiPassword", "");
            openApi.SetValue("IsOpenApiPasswordSaved", false);
            // Login answers the OpenAPI dialog with the simulation's credentials and saves them.
            LMURegistPanel panel = Open(device, Login("lmuadmin", "openapi", true));
            Assert.True(Ok(panel, device));
            Assert.Equal("openapi", device.GetValueAsBean("OpenAPI").GetValueAsString("OpenApiPassword"));

            device.GetValueAsBean("OpenAPI").SetValue("OpenApiPassword", "wrong");
            // The same four-step order as for the administrator password, with the OpenAPI
            // messages.
            Open(device, Box("V12_OpenAPIAuth_OwnGen_IncorrectNameOrPass"), Login("lmuadmin", "wrong", false),
                Box("V12_OpenAPIAuth_OwnGen_IncorrectNameOrPass"), Box("V12_RegistPanel_FailedGetSetting"));
        }

        [Fact]
        public void HTTPS_falls_back_to_HTTP_when_the_device_reports_no_configuration()
        {
            // Reading is still expected to succeed and show Overwrite when the device reports no
            // configuration and HTTPS is off.
            Sim("reportsConfig=\"false\" https=\"false\"");
            Assert.True(Find<RadioButton>(Open(Device(OpenApiOid, true)), "radioButtonOverwrite").Checked);

            // An address that does not answer either way.
            Bean device = Device(OpenApiOid, true);
            // No simulated device has this host, so reading fails on both protocols and one
            // message box is shown.
            device.SetValue("HostAddress", "mfp-none.localhost");
            Open(device, Box("V12_RegistPanel_FailedGetSetting"));
        }

        [Fact]
        public void Reading_shows_the_message_of_each_refusal()
        {
            // Each Sim call rewrites the file, so every Open below sees only its own refusal and
            // answers exactly one box.
            Sim("jobLogVersion=\"3.0\"");
            Open(Device(OpenApiOid, true), Box("V12_RegistPanel_Invalid_JobLogVersion"));
            Sim("jobLogCreating=\"true\"");
            Open(Device(OpenApiOid, true), Box("V122_RegistPanel_JobLogCreating"));
            Sim("jobLogFunc=\"false\"");
            Open(Device(OpenApiOid, true), Box("V122_RegistPanel_InvalidMfp"));
        }

        [Fact]
        public void A_refused_write_shows_its_code_and_puts_the_settings_back()
        {
            // Each row gives a sim attribute, the Message resource name and the code suffix; for
            // example row two expects Text("V12_RegistPanel_FailedSetting") + " (20000)".
            string[,] refusals =
            {
                { "hdd=\"false\"", "V122_RegistPanel_InvalidMfp", " (20002)" },
                { "solutionKey=\"false\"", "V12_RegistPanel_FailedSetting", " (20000)" },
                { "blackList=\"true\"", "V12_RegistPanel_FailedSetting", " (20001)" },
            };
            for (int i = 0; i < refusals.GetLength(0); i++)
            {
                Sim(refusals[i, 0]);
                Bean device = Device(OpenApiOid, true);
                LMURegistPanel panel = Open(device);
                // Default attributes leave the application off, so the panel starts on Disable.
                Assert.True(Find<RadioButton>(panel, "radioButtonDisable").Checked);
                Find<RadioButton>(panel, "radioButtonEnable").Checked = true;
                // The box text is a resource plus a code, so it is passed as literal text with
                // bResourceName false.
                Assert.False(Ok(panel, device, Box(Text(refusals[i, 1]) + refusals[i, 2], false)));
                Assert.True(Find<RadioButton>(panel, "radioButtonDisable").Checked);
                // NotEqual rather than Equal("false") because GetAttribute gives an empty string
                // for an attribute the file lacks.
                Assert.NotEqual("true", SimValue("appSet"));
            }
        }

        [Fact]
        public void Socket_device_shows_and_writes_its_HDD_full_operation()
        {
            Sim("hddFull=\"stop\"");
            Bean device = Device(SocketOid, true);
            LMURegistPanel panel = Open(device);
            Assert.True(Find<RadioButton>(panel, "radioButtonStop").Checked);
            Assert.False(Find<CheckBox>(panel, "checkBoxNonSupport").Enabled);
            Find<RadioButton>(panel, "radioButtonOverwrite").Checked = true;
            Assert.True(Ok(panel, device));
            // A successful write leaves no error message for the host.
            Assert.Null(panel.GetErrorMessage());
            Assert.Equal("overwrite", SimValue("hddFull"));
        }

        [Fact]
        public void Socket_device_messages_for_reading_and_for_a_device_without_HDD()
        {
            Sim("");
            Bean device = Device(SocketOid, true);
            device.SetValue("AdministratorPassword", "wrong");
            // A wrong administrator password on the socket path fails the HDD-full read with its
            // own message.
            Open(device, Box("RegistPanel_FailedGetHDDFull"));
            Sim("jobLogFunc=\"false\"");
            Open(Device(SocketOid, true), Box("RegistPanel_InvalidLogVersion"));

            // No HDD: nothing is read and nothing said, and writing leaves the message for the host.
            Sim("hdd=\"false\"");
            device = Device(SocketOid, true);
            // No steps are given, so any window while reading without an HDD fails the test.
            LMURegistPanel panel = Open(device);
            Find<RadioButton>(panel, "radioButtonStop").Checked = true;
            Assert.False(Ok(panel, device));
            // The failure is left for the host to show: the message and the group box to focus,
            // with no box of its own.
            Assert.Equal(Text("RegistPanel_FailedSetHDDFull_NoHDD"), panel.GetErrorMessage());
            Assert.Same(Find<GroupBox>(panel, "groupBoxHDDFull"), panel.GetErrorControl());
            // The HDD-full choice is put back after the refused write.
            Assert.False(Find<RadioButton>(panel, "radioButtonStop").Checked);
        }

        [Fact]
        public void Progress_moves_no_further_than_its_bar()
        {
            // The moves run on a background thread so that a MoveSmooth that never stops fails the
            // Join instead of hanging the run, and cannot keep the process alive.
            using (Progress progress = new Progress())
            {
                System.Threading.Thread thread = new System.Threading.Thread(() =>
                {
                    // Asks for a move past the bar's end; the test expects the position to stop at
                    // 100.
                    progress.MoveSmooth(150);
                    progress.SetPos(50);
                    progress.SetMoveMax(150);
                    progress.MoveSmooth();
                });
                thread.IsBackground = true;
                thread.Start();
                // Ten seconds to finish; a false Join means a move never reached its target.
                Assert.True(thread.Join(10000), "MoveSmooth went on past the bar's maximum");
                Assert.Equal(100, progress.GetPos());
            }
        }

        /// <summary>The simulated device mfp-office.localhost with these attributes besides its passwords.</summary>
        private void Sim(string sAttributes)
        {
            // One mfp element for mfp-office.localhost; sAttributes is inserted verbatim, and an
            // empty string leaves the simulation's defaults.
            File.WriteAllText(m_sSim, "<mfpSim><mfp host=\"mfp-office.localhost\" adminPassword=\"admin\" openApiLogin=\"lmuadmin\""
                + " openApiPassword=\"openapi\" " + sAttributes + " /></mfpSim>");
            Environment.SetEnvironmentVariable("MFP_SIM_FILE", m_sSim);
        }

        private string SimValue(string sName)
        {
            XmlDocument doc = new XmlDocument();
            doc.Load(m_sSim);
            // The first child of the root is the single mfp element Sim wrote; a missing attribute
            // reads as an empty string.
            return ((XmlElement)doc.DocumentElement.FirstChild).GetAttribute(sName);
        }

        /// <summary>A registered device at mfp-office.localhost, with its passwords saved or not.</summary>
        private static Bean Device(string sOid, bool bSaved)
        {
            // OpenAPI credentials and ports live in a nested bean stored under "OpenAPI".
            Bean openApi = new Bean();
            openApi.SetValue("OpenApiLoginName", bSaved ? "lmuadmin" : "");
            openApi.SetValue("OpenApiPassword", bSaved ? "openapi" : "");
            openApi.SetValue("IsOpenApiPasswordSaved", bSaved);
            openApi.SetValue("SslOn", false);
            openApi.SetValue("OpenApiPort", 50001);
            openApi.SetValue("OpenApiSslPort", 50003);
            // Key "1" and this MAC give the device the settings file name the first test checks.
            Bean device = Shared.Device("1", "00:11:22:33:44:55");
            foreach (string sName in new[] { "RegistrationName", "sysName", "ModelName" })
            {
                device.SetValue(sName, "Office");
            }
            device.SetValue("sysObjectID", sOid);
            device.SetValue("HostAddress", "mfp-office.localhost");
            // With bSaved false both passwords are empty and marked unsaved, so Load has to ask
            // for them.
            device.SetValue("AdministratorPassword", bSaved ? "admin" : "");
            device.SetValue("IsAdminPasswordSaved", bSaved);
            device.SetValue("TcpSocketPort", 59158);
            device.SetValue("TcpSocketSslPort", 59159);
            device.SetValue("OpenAPI", openApi);
            return device;
        }

        /// <summary>The panel for the device, loaded in a window of its own; the steps answer the windows Load opens.</summary>
        private LMURegistPanel Open(Bean device, params Action<Form>[] steps)
        {
            // A new panel on each call, so earlier panels and their forms do not affect this one.
            LMURegistPanel panel = (LMURegistPanel)Shared.Plugin.GetRegistDevicePanel("LMURegPanel");
            // The device is set before Show, because Load reads it.
            panel.SetTargetData(device);
            Form form = new Form();
            m_forms.Add(form);
            form.Controls.Add(panel);
            // Show raises Load, so the dialogs Load opens are answered while Show runs.
            Answering(form.Show, steps);
            return panel;
        }

        /// <summary>The host's OK.</summary>
        private static bool Ok(LMURegistPanel panel, Bean device, params Action<Form>[] steps)
        {
            bool bUpdated = false;
            // The lambda stores the result in bUpdated, since Answering takes an Action with no
            // result.
            Answering(() => bUpdated = panel.UpdateTargetData(device, true), steps);
            return bUpdated;
        }

        /// <summary>
        /// Runs the action while a timer hands each modal window that opens to the next step. A window no step
        /// expects, a failing step or 30 s without an end close the window, and the test fails.
        /// </summary>
        private static void Answering(Action action, params Action<Form>[] steps)
        {
            // Disposing Dialogs throws for a failed step or a step never reached, so the test
            // fails after the action returns.
            using (new Dialogs(steps))
            {
                action();
            }
        }

        /// <summary>A message box showing this text (or the Message resource of this name); OK closes it.</summary>
        private static Action<Form> Box(string sText, bool bResourceName = true)
        {
            return form =>
            {
                // With bResourceName true, sText is a resource name looked up through Text;
                // otherwise it is compared as given.
                Assert.Equal(bResourceName ? Text(sText) : sText, MessageText(form));
                Click(form, "OK");
            };
        }

        private static Action<Form> Password(string sPassword, bool bSave)
        {
            return form =>
            {
                // Fails the step, and so closes the window, if another kind of window opened.
                Assert.IsType<AdminPass>(form);
                Find<TextBox>(form, "textBoxPass").Text = sPassword;
                Find<CheckBox>(form, "checkBoxSavePass").Checked = bSave;
                // The confirmation field gets the same text, so the dialog accepts the entry.
                Find<TextBox>(form, "textBoxPassCheck").Text = sPassword;
                Click(form, "OK");
            };
        }

        private static Action<Form> Login(string sLogin, string sPassword, bool bSave)
        {
            return form =>
            {
                Assert.IsType<OpenAPIAuth>(form);
                Find<TextBox>(form, "textBoxLoginName").Text = sLogin;
                Find<TextBox>(form, "textBoxPass").Text = sPassword;
                Find<CheckBox>(form, "checkBoxSavePass").Checked = bSave;
                Find<TextBox>(form, "textBoxPassCheck").Text = sPassword;
                Click(form, "OK");
            };
        }

        private static void Cancel(Form form)
        {
            // Cancel expects the administrator password dialog and answers it with its Cancel
            // button.
            Assert.IsType<AdminPass>(form);
            Click(form, "Cancel");
        }




    }
}
