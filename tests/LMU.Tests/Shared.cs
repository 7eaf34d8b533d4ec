using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using Timer = System.Windows.Forms.Timer;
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

        /// <summary>A string of the plug-in's Message resource.</summary>
        public static string Text(string sName)
        {
            Type message = typeof(LMUPlugin).Assembly.GetType("DRADEVIO.bt.psda.Plugin.LMU.Message", true);
            return (string)message.GetProperty(sName, BindingFlags.Static | BindingFlags.NonPublic).GetValue(null);
        }

        /// <summary>The text of a message box (Mono's MessageBoxForm keeps it in msgbox_text).</summary>
        public static string MessageText(Form form)
        {
            FieldInfo field = form.GetType().GetField("msgbox_text", BindingFlags.Instance | BindingFlags.NonPublic);
            return field == null ? null : (string)field.GetValue(form);
        }

        public static T Find<T>(Control parent, string sName) where T : Control
        {
            return (T)parent.Controls.Find(sName, true).Single();
        }

        public static IEnumerable<Control> All(Control parent)
        {
            return parent.Controls.Cast<Control>().SelectMany(control => new[] { control }.Concat(All(control)));
        }

        public static void Click(Form form, string sText)
        {
            All(form).OfType<Button>().First(button => button.Text.Replace("&", "") == sText).PerformClick();
        }
    }

    /// <summary>
    /// Handles the modal windows that open while it lives, in order: each step gets the next one (a step that opens
    /// a window of its own waits for it). A window no step expects, a failing step or 30 s without an end close the
    /// window, so nothing waits for ever; Dispose reports the first failure and any step never reached.
    /// </summary>
    public sealed class Dialogs : IDisposable
    {
        private readonly Queue<Action<Form>> m_steps;
        private readonly HashSet<Form> m_handled = new HashSet<Form>();
        private readonly Stopwatch m_watch = Stopwatch.StartNew();
        private readonly Timer m_timer = new Timer { Interval = 50 };
        private Exception m_error;

        public Dialogs(params Action<Form>[] steps)
        {
            m_steps = new Queue<Action<Form>>(steps);
            m_timer.Tick += Tick;
            m_timer.Start();
        }

        private void Tick(object sender, EventArgs e)
        {
            List<Form> open = Application.OpenForms.Cast<Form>().Where(form => form.Modal && form.Visible).ToList();
            if (m_watch.Elapsed > TimeSpan.FromSeconds(30))
            {
                m_error = m_error ?? new TimeoutException("Dialogs still open: " + string.Join(", ", open.Select(form => form.GetType().Name)));
                open.ForEach(form => form.Close());
                return;
            }
            Form next = open.LastOrDefault(form => !m_handled.Contains(form));
            if (next == null)
            {
                return;
            }
            m_handled.Add(next);
            Action<Form> step = m_steps.Count > 0 ? m_steps.Dequeue() : null;
            // Run outside the tick, so that the timer goes on while the step waits for a window it opens.
            next.BeginInvoke((Action)(() =>
            {
                try
                {
                    if (step == null)
                    {
                        throw new InvalidOperationException("Unexpected window " + next.GetType().Name);
                    }
                    step(next);
                }
                catch (Exception ex)
                {
                    m_error = m_error ?? ex;
                    next.Close();
                }
            }));
        }

        public void Dispose()
        {
            m_timer.Dispose();
            if (m_error != null)
            {
                throw new InvalidOperationException("A dialog step failed: " + m_error.Message, m_error);
            }
            Assert.True(m_steps.Count == 0, m_steps.Count + " dialog step(s) never reached");
        }
    }
}
