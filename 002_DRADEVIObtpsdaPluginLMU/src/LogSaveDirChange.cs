/*
 * Shows and changes the directory where received logs are saved, stored as the Setup.LogSaveDir
 * entry of Settings\LogUser.ini under the document folder. Call SetDocumentFolder before showing
 * the dialog: it stores the folder that buttonOK_Click later needs, and it fills the read-only
 * text box. The Edit button takes a folder from a FolderBrowserDialog and keeps it only if its
 * root is not UNC, is a fixed drive and is formatted NTFS. OK writes the text box back to the INI
 * file, and Cancel closes without writing.
 */
using System;
using System.Text;
using System.Windows.Forms;
using System.IO;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
    public class LogSaveDirChange : Form
    {
        private const string m_sSectionSetup = "Setup";
        /// <summary>
        /// The key is the dotted name "Setup.LogSaveDir", and it is read inside the section
        /// "Setup".
        /// </summary>
        private const string m_sKeyLogSaveDir = m_sSectionSetup + "." + "LogSaveDir";

        /// <summary>
        /// Null until SetDocumentFolder runs; buttonOK_Click combines it into the INI path, and
        /// Path.Combine throws on null.
        /// </summary>
        private string m_sDocFolder;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.Label labelCaption;
        private System.Windows.Forms.PictureBox pictureBoxIcon;
        private System.Windows.Forms.GroupBox groupBoxLogSaveDir;
        private System.Windows.Forms.Label labelCurrentDir;
        private System.Windows.Forms.Button buttonEdit;
        private System.Windows.Forms.TextBox textBoxLogSaveDir;
        private System.Windows.Forms.Button buttonOK;
        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.LinkLabel linkLabelHelp;
        private System.Windows.Forms.ToolTip toolTip1;

        public LogSaveDirChange()
        {
            InitializeComponent();

            // Paints the system exclamation icon onto a 32x32 bitmap so the PictureBox can show it
            // through its Image property.
            System.Drawing.Bitmap bmp = new System.Drawing.Bitmap(32, 32);
            using (System.Drawing.Graphics g = System.Drawing.Graphics.FromImage(bmp))
            {
                g.DrawIcon(System.Drawing.SystemIcons.Exclamation, 0, 0);
            }
            this.pictureBoxIcon.Image = bmp;
        }

        public void SetDocumentFolder(string sDocumentFolder)
        {
            m_sDocFolder = sDocumentFolder;

            // ProfIO is addressed statically, and other code such as OptionAutoExportPanel also
            // sets its file name, so buttonOK_Click sets the same path again before writing.
            ProfIO.SetFileName(Path.Combine(m_sDocFolder, @"Settings\LogUser.ini"));

            string sLogSaveDir = null;
            if (!ProfIO.Read(m_sSectionSetup, m_sKeyLogSaveDir, ref sLogSaveDir))
            {
                // When the entry cannot be read, the default is used, e.g. document folder C:\Docs
                // gives C:\Docs\ReceivedLog.
                sLogSaveDir = Path.Combine(m_sDocFolder, @"ReceivedLog");
            }
            this.textBoxLogSaveDir.Text = sLogSaveDir;
        }

        public bool IsLogSaveDirNTFS()
        {
            // For "D:\Logs\Recv" the root is "D:\"; wrapping the root in a file URI lets Uri.IsUnc
            // tell a network share root from a drive letter.
            string sRootDir = Path.GetPathRoot(this.textBoxLogSaveDir.Text);
            Uri uri = new Uri("file://" + sRootDir);

            // UNC ドライブは不可
            if (uri.IsUnc)
            {
                return false;
            }

            // NTFS ドライブ以外は不可
            DriveInfo info = new DriveInfo(sRootDir);
            // DriveFormat is the file system name, such as "NTFS" or "FAT32", and the comparison
            // is exact.
            if (info.DriveFormat != "NTFS")
            {
                return false;
            }
            return true;
        }

        private void buttonEdit_Click(object sender, EventArgs e)
        {
            FolderBrowserDialog dlg = new FolderBrowserDialog();
            dlg.Description = Message.Option_RecvLog_FolderSelect;
            dlg.RootFolder = Environment.SpecialFolder.MyComputer;
            dlg.SelectedPath = this.textBoxLogSaveDir.Text;
            // Without a new-folder button, only folders that already exist can be chosen.
            dlg.ShowNewFolderButton = false;

            if (dlg.ShowDialog() == DialogResult.OK)
            {
                string sRootDir = Path.GetPathRoot(dlg.SelectedPath);
                Uri uri = new Uri("file://" + sRootDir);

                // UNC ドライブは不可
                if (uri.IsUnc)
                {
                    MessageBox.Show(Message.Option_RecvLog_Not_FixedDrive, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }

                // UNC roots are rejected before DriveInfo is built; after that, any drive type
                // other than Fixed is refused, such as a mapped network drive or a removable one.
                DriveInfo info = new DriveInfo(sRootDir);

                // ローカルドライブ以外は不可
                if (info.DriveType != DriveType.Fixed)
                {
                    MessageBox.Show(Message.Option_RecvLog_Not_FixedDrive, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }

                // NTFS ドライブ以外は不可
                if (info.DriveFormat != "NTFS")
                {
                    MessageBox.Show(Message.Option_RecvLog_Not_NTFSDrive, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }

                this.textBoxLogSaveDir.Text = dlg.SelectedPath;
                // This is the only place that enables OK, and it is reached only after all three
                // checks have passed.
                this.buttonOK.Enabled = true;
            }

        }

        private void buttonOK_Click(object sender, EventArgs e)
        {
            ProfIO.SetFileName(Path.Combine(m_sDocFolder, @"Settings\LogUser.ini"));
            // The designer gives this button DialogResult.OK, so a caller of ShowDialog sees OK
            // after the value is written.
            ProfIO.Write(m_sSectionSetup, m_sKeyLogSaveDir, this.textBoxLogSaveDir.Text);

            Close();
        }

        private void buttonCancel_Click(object sender, EventArgs e)
        {
            // Leaves the INI file untouched.
            Close();
        }

        private void linkLabelHelp_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {

            string sUrl = @"/files/07_Setting/02_Option/07_SetRecvLogFolder.htm";
            LMUPlugin.ShowHtmlHelp(this, sUrl);
        }

        private void LogSaveDirChange_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            // F1 opens the same help page as the help link.
            string sUrl = @"/files/07_Setting/02_Option/07_SetRecvLogFolder.htm";
            LMUPlugin.ShowHtmlHelp(this, sUrl);
        }

        private void LogSaveDirChange_Load(object sender, EventArgs e)
        {
            Utility.InitFormStyle(this);
        }

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LogSaveDirChange));
            this.labelCaption = new System.Windows.Forms.Label();
            this.pictureBoxIcon = new System.Windows.Forms.PictureBox();
            this.groupBoxLogSaveDir = new System.Windows.Forms.GroupBox();
            this.buttonEdit = new System.Windows.Forms.Button();
            this.textBoxLogSaveDir = new System.Windows.Forms.TextBox();
            this.labelCurrentDir = new System.Windows.Forms.Label();
            this.buttonOK = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.linkLabelHelp = new System.Windows.Forms.LinkLabel();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxIcon)).BeginInit();
            this.groupBoxLogSaveDir.SuspendLayout();
            this.SuspendLayout();
            // 
            // labelCaption
            // 
            this.labelCaption.AccessibleDescription = null;
            this.labelCaption.AccessibleName = null;
            resources.ApplyResources(this.labelCaption, "labelCaption");
            this.labelCaption.Font = null;
            this.labelCaption.Name = "labelCaption";
            this.toolTip1.SetToolTip(this.labelCaption, resources.GetString("labelCaption.ToolTip"));
            // 
            // pictureBoxIcon
            // 
            this.pictureBoxIcon.AccessibleDescription = null;
            this.pictureBoxIcon.AccessibleName = null;
            resources.ApplyResources(this.pictureBoxIcon, "pictureBoxIcon");
            this.pictureBoxIcon.BackgroundImage = null;
            this.pictureBoxIcon.Font = null;
            this.pictureBoxIcon.ImageLocation = null;
            this.pictureBoxIcon.Name = "pictureBoxIcon";
            this.pictureBoxIcon.TabStop = false;
            this.toolTip1.SetToolTip(this.pictureBoxIcon, resources.GetString("pictureBoxIcon.ToolTip"));
            // 
            // groupBoxLogSaveDir
            // 
            this.groupBoxLogSaveDir.AccessibleDescription = null;
            this.groupBoxLogSaveDir.AccessibleName = null;
            resources.ApplyResources(this.groupBoxLogSaveDir, "groupBoxLogSaveDir");
            this.groupBoxLogSaveDir.BackgroundImage = null;
            this.groupBoxLogSaveDir.Controls.Add(this.buttonEdit);
            this.groupBoxLogSaveDir.Controls.Add(this.textBoxLogSaveDir);
            this.groupBoxLogSaveDir.Controls.Add(this.labelCurrentDir);
            this.groupBoxLogSaveDir.Font = null;
            this.groupBoxLogSaveDir.Name = "groupBoxLogSaveDir";
            this.groupBoxLogSaveDir.TabStop = false;
            this.toolTip1.SetToolTip(this.groupBoxLogSaveDir, resources.GetString("groupBoxLogSaveDir.ToolTip"));
            // 
            // buttonEdit
            // 
            this.buttonEdit.AccessibleDescription = null;
            this.buttonEdit.AccessibleName = null;
            resources.ApplyResources(this.buttonEdit, "buttonEdit");
            this.buttonEdit.BackgroundImage = null;
            this.buttonEdit.Font = null;
            this.buttonEdit.Name = "buttonEdit";
            this.toolTip1.SetToolTip(this.buttonEdit, resources.GetString("buttonEdit.ToolTip"));
            this.buttonEdit.UseVisualStyleBackColor = true;
            this.buttonEdit.Click += new System.EventHandler(this.buttonEdit_Click);
            // 
            // textBoxLogSaveDir
            // 
            this.textBoxLogSaveDir.AccessibleDescription = null;
            this.textBoxLogSaveDir.AccessibleName = null;
            resources.ApplyResources(this.textBoxLogSaveDir, "textBoxLogSaveDir");
            this.textBoxLogSaveDir.BackgroundImage = null;
            this.textBoxLogSaveDir.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.textBoxLogSaveDir.Font = null;
            this.textBoxLogSaveDir.Name = "textBoxLogSaveDir";
            this.textBoxLogSaveDir.ReadOnly = true;
            this.textBoxLogSaveDir.TabStop = false;
            this.toolTip1.SetToolTip(this.textBoxLogSaveDir, resources.GetString("textBoxLogSaveDir.ToolTip"));
            // 
            // labelCurrentDir
            // 
            this.labelCurrentDir.AccessibleDescription = null;
            this.labelCurrentDir.AccessibleName = null;
            resources.ApplyResources(this.labelCurrentDir, "labelCurrentDir");
            this.labelCurrentDir.Font = null;
            this.labelCurrentDir.Name = "labelCurrentDir";
            this.toolTip1.SetToolTip(this.labelCurrentDir, resources.GetString("labelCurrentDir.ToolTip"));
            // 
            // buttonOK
            // 
            this.buttonOK.AccessibleDescription = null;
            this.buttonOK.AccessibleName = null;
            resources.ApplyResources(this.buttonOK, "buttonOK");
            this.buttonOK.BackgroundImage = null;
            this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.buttonOK.Font = null;
            this.buttonOK.Name = "buttonOK";
            this.toolTip1.SetToolTip(this.buttonOK, resources.GetString("buttonOK.ToolTip"));
            this.buttonOK.UseVisualStyleBackColor = true;
            this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
            // 
            // buttonCancel
            // 
            this.buttonCancel.AccessibleDescription = null;
            this.buttonCancel.AccessibleName = null;
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.BackgroundImage = null;
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.buttonCancel.Font = null;
            this.buttonCancel.Name = "buttonCancel";
            this.toolTip1.SetToolTip(this.buttonCancel, resources.GetString("buttonCancel.ToolTip"));
            this.buttonCancel.UseVisualStyleBackColor = true;
            this.buttonCancel.Click += new System.EventHandler(this.buttonCancel_Click);
            // 
            // linkLabelHelp
            // 
            this.linkLabelHelp.AccessibleDescription = null;
            this.linkLabelHelp.AccessibleName = null;
            resources.ApplyResources(this.linkLabelHelp, "linkLabelHelp");
            this.linkLabelHelp.Font = null;
            this.linkLabelHelp.Name = "linkLabelHelp";
            this.linkLabelHelp.TabStop = true;
            this.toolTip1.SetToolTip(this.linkLabelHelp, resources.GetString("linkLabelHelp.ToolTip"));
            this.linkLabelHelp.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLabelHelp_LinkClicked);
            // 
            // LogSaveDirChange
            // 
            this.AcceptButton = this.buttonOK;
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.CancelButton = this.buttonCancel;
            this.Controls.Add(this.linkLabelHelp);
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.buttonOK);
            this.Controls.Add(this.groupBoxLogSaveDir);
            this.Controls.Add(this.pictureBoxIcon);
            this.Controls.Add(this.labelCaption);
            this.Font = null;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = null;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "LogSaveDirChange";
            this.ShowInTaskbar = false;
            this.toolTip1.SetToolTip(this, resources.GetString("$this.ToolTip"));
            this.Load += new System.EventHandler(this.LogSaveDirChange_Load);
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.LogSaveDirChange_HelpRequested);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxIcon)).EndInit();
            this.groupBoxLogSaveDir.ResumeLayout(false);
            this.groupBoxLogSaveDir.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

    }
}
