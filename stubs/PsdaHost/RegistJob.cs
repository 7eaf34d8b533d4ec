// Part of the host stand-in (see Program.cs): the job regist <key>, the plug-in's page in the device
// manager's device settings: GetRegistDevicePanel("LMURegPanel") and SetTargetData(device) in a dialog
// with OK and Cancel. OK calls UpdateTargetData(device, true); when that fails the dialog shows
// GetErrorMessage, selects GetErrorControl and stays open. The device changed by OK is kept
// (PsdaHost.xml) and printed; Cancel keeps nothing.
using System;
using System.Collections.Specialized;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using DRADEVIO.bt.psda.Core.DataContainer.BeanDefine;
using DRADEVIO.bt.psda.Core.PluginAppInterface.pluginInterface;

namespace PsdaHost
{
    public static class RegistJob
    {
        public static int Run(IPlugin plugin, HostData data, StringCollection keys)
        {
            if (keys.Count != 1)
            {
                Console.Error.WriteLine("regist needs the key of one device");
                return 2;
            }
            int nIndex = data.Devices.IndexOf(Program.FindDevice(data, keys[0]));
            // The panel works on a copy; it replaces the device only when OK is accepted.
            Bean device = data.Devices[nIndex].Copy();
            IDeviceRegistPanel panel = plugin.GetRegistDevicePanel("LMURegPanel");
            panel.SetTargetData(device);

            using (Form dialog = new Form())
            {
                Control page = (Control)panel;
                Button ok = new Button { Text = "OK" };
                Button cancel = new Button { Text = "Cancel", DialogResult = DialogResult.Cancel };
                dialog.Text = device.GetValueAsString("RegistrationName") + " - Device Settings";
                dialog.FormBorderStyle = FormBorderStyle.FixedDialog;
                dialog.MaximizeBox = false;
                dialog.MinimizeBox = false;
                dialog.ShowInTaskbar = true;
                dialog.StartPosition = FormStartPosition.CenterScreen;
                dialog.ClientSize = new Size(page.Width, page.Height + 40);
                page.Location = Point.Empty;
                ok.Location = new Point(page.Width - 170, page.Height + 8);
                cancel.Location = new Point(page.Width - 87, page.Height + 8);
                dialog.Controls.AddRange(new Control[] { page, ok, cancel });
                dialog.CancelButton = cancel;
                ok.Click += (sender, e) =>
                {
                    bool bUpdated = panel.UpdateTargetData(device, true);
                    Console.WriteLine("UpdateTargetData: " + bUpdated);
                    if (bUpdated)
                    {
                        dialog.DialogResult = DialogResult.OK;
                        return;
                    }
                    if (panel.GetErrorMessage() != null)
                    {
                        Console.WriteLine("GetErrorMessage: " + panel.GetErrorMessage());
                        MessageBox.Show(dialog, panel.GetErrorMessage(), dialog.Text, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                    Control error = panel.GetErrorControl();
                    if (error != null)
                    {
                        // A group box takes no focus itself: its first control does.
                        if (!error.CanSelect)
                        {
                            error.SelectNextControl(null, true, true, true, false);
                        }
                        else
                        {
                            error.Select();
                        }
                    }
                };
                DialogResult result = dialog.ShowDialog();
                Console.WriteLine("Dialog: " + result);
                if (result != DialogResult.OK)
                {
                    return 0;
                }
            }

            data.Devices[nIndex] = device;
            data.Save();
            Program.PrintBean(device, "  ");
            Program.PrintFolder(Path.Combine(Path.Combine(data.AppContext.GetValueAsString("DocumentFolder"), Program.PluginId), "Settings"));
            return 0;
        }
    }
}
