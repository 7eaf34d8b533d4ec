using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using DRADEVIO.bt.psda.Core.DataContainer.BeanDefine;
using DRADEVIO.bt.psda.Plugin.LMU;
using Xunit;

namespace LMU.Tests
{
    /// <summary>The tests share one plug-in: LMUPlugin allows one instance per process until it is finalized.</summary>
    [CollectionDefinition("LMU plug-in", DisableParallelization = true)]
    public class PluginCollection
    {
    }

    public static class Shared
    {
        public static readonly LMUPlugin Plugin;

        static Shared()
        {
            // Registry.LocalMachine of this process lives in a folder of its own (Mono).
            Environment.SetEnvironmentVariable("MONO_REGISTRY_PATH", NewFolder());
            Plugin = new LMUPlugin();
        }

        public static string NewFolder()
        {
            string sFolder = Path.Combine(Path.GetTempPath(), "lmu-tests", Path.GetRandomFileName());
            Directory.CreateDirectory(sFolder);
            return sFolder;
        }

        public static Bean AppContext(string sDocumentFolder, bool bGeneric)
        {
            Bean bean = new Bean();
            bean.SetValue("Language", "en-US");
            bean.SetValue("IsGeneric", bGeneric);
            bean.SetValue("DocumentFolder", sDocumentFolder);
            return bean;
        }

        /// <summary>Disposes the plug-in and starts it again on a new document folder (returned).</summary>
        public static string InitPlugin(bool bGeneric = false)
        {
            string sDocumentFolder = NewFolder();
            Plugin.Dispose();
            Assert.True(Plugin.Init(AppContext(sDocumentFolder, bGeneric)));
            return sDocumentFolder;
        }

        public static Bean Device(string sKey, string sMacAddress)
        {
            Bean bean = new Bean();
            bean.SetValue("Key", sKey);
            bean.SetValue("MacAddress", sMacAddress);
            bean.SetValue("IsLMUTargetDevice", true);
            return bean;
        }

        /// <summary>Where the plug-in keeps a device's received logs when LogUser.ini names no folder.</summary>
        public static string RecvLogDir(string sDocumentFolder, string sMac)
        {
            return Path.Combine(sDocumentFolder, "LMU", "ReceivedLog", "RecvLog", sMac);
        }

        public static void PutRecvLog(string sFolder)
        {
            Directory.CreateDirectory(sFolder);
            File.WriteAllText(Path.Combine(sFolder, "RecvLog0001.csv"), "log");
        }

        /// <summary>Clicks the button with this text in the next modal window (a MessageBox).</summary>
        public static void Answer(string sButtonText)
        {
            Timer timer = new Timer { Interval = 50 };
            timer.Tick += (sender, e) =>
            {
                foreach (Form form in Application.OpenForms.Cast<Form>().Where(f => f.Modal).ToList())
                {
                    Button button = form.Controls.OfType<Button>().FirstOrDefault(b => b.Text.Replace("&", "") == sButtonText);
                    if (button != null)
                    {
                        timer.Stop();
                        button.PerformClick();
                        return;
                    }
                }
            };
            timer.Start();
        }
    }
}
