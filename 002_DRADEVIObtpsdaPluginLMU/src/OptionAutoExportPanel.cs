/*
 * Option panel for automatic log export, plugged into LMUOption through ILMUOptionPannel.
 * SetParent must run first: it keeps the option object and document folder, reads five Setup
 * entries from Settings\LogUser.ini with defaults, and sets two radio pairs and the export
 * directory text. These entries choose whether a full log is overwritten or exported, and whether
 * an old log version is deleted or exported. The maximum size and the ratio are held in fields,
 * are changed only through the dialogs opened by the detail button, and are written back together
 * with the radio states and the directory by DoSaveSettingsToFile. UpdateAutoExportDirState
 * enables the export directory group only while an export option is selected.
 */
using System;
using System.ComponentModel;
using System.Text;
using System.Windows.Forms;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
    public class OptionAutoExportPanel : UserControl, ILMUOptionPannel
    {
        private const string m_sSectionSetup = "Setup";
        /// <summary>
        /// Each key carries the "Setup." prefix and is stored inside the "Setup" section.
        /// </summary>
        private const string m_sKeyLogMax = m_sSectionSetup + "." + "LogMax";
        private const string m_sKeyLogMaxSize = m_sSectionSetup + "." + "LogMax.Size";
        private const string m_sKeyLogMaxRatio = m_sSectionSetup + "." + "LogMax.Ratio";
        private const string m_sKeyLogVerCng = m_sSectionSetup + "." + "LogVersionChange";
        private const string m_sKeyAutoExpDir = m_sSectionSetup + "." + "AutoExpDir";

        /// <summary>
        /// Kept for its TargetDeviceCount, which the size dialog needs.
        /// </summary>
        private LMUOption m_lmuOption;
        private string m_sDocFolder;
        /// <summary>
        /// Loaded in SetParent, changed only by the OptionLogMaxSize dialog, and saved unchanged
        /// when that dialog is cancelled.
        /// </summary>
        private int m_nLogMaxSize;
        private int m_nLogMaxRatio;

        private System.ComponentModel.IContainer components;
        private System.Windows.Forms.GroupBox groupBoxLogMax;
        private System.Windows.Forms.RadioButton radioButtonMaxExport;
        private System.Windows.Forms.RadioButton radioButtonMaxOverWrite;
        private System.Windows.Forms.GroupBox groupBoxLogVerChange;
        private System.Windows.Forms.RadioButton radioButtonExportOldLog;
        private System.Windows.Forms.RadioButton radioButtonDeleteOldLog;
        private System.Windows.Forms.GroupBox groupBoxAutoExport;
        private System.Windows.Forms.Label labelExportSaveDir;
        private System.Windows.Forms.TextBox textBoxExportSaveDir;
        private System.Windows.Forms.Button buttonEditAutoExportDir;
        private System.Windows.Forms.Button buttonDetail;
        private System.Windows.Forms.ToolTip toolTip1;

        public OptionAutoExportPanel()
        {
            InitializeComponent();
        }

        private void OptionAutoExportPanel_Load(object sender, EventArgs e)
        {
        }

        #region ILMUOptionPannel メンバ

        public void SetParent(LMUOption lmuOption)
        {
            m_lmuOption = lmuOption;
            m_sDocFolder = lmuOption.DocumentFolder;

            ProfIO.SetFileName(System.IO.Path.Combine(m_sDocFolder, @"Settings\LogUser.ini"));

            int nChecked = 0;
            // 0 selects overwrite and any other stored value selects export; for example a stored
            // 2 selects export and is saved back as 1.
            if (!ProfIO.Read(m_sSectionSetup, m_sKeyLogMax, ref nChecked))
            {
                nChecked = 0;//ログファイル上限時処理：０=上書きする
            }
            //ログファイル上限時処理
            radioButtonMaxOverWrite.Checked = (nChecked == 0 ? true : false);
            radioButtonMaxExport.Checked    = (nChecked == 0 ? false : true);

            //ログファイル上限サイズ
            if (!ProfIO.Read(m_sSectionSetup, m_sKeyLogMaxSize, ref m_nLogMaxSize))
            {
                m_nLogMaxSize = 5000;//初期値は５０００ＫＢ=５ＭＢ
            }

            //１７０Ｌ出力時処理
            if (!ProfIO.Read(m_sSectionSetup, m_sKeyLogMaxRatio, ref m_nLogMaxRatio))
            {
                m_nLogMaxRatio = 10;//初期値は１０固定
            }

            //ログバージョン切替時処理
            if (!ProfIO.Read(m_sSectionSetup, m_sKeyLogVerCng, ref nChecked))
            {
                nChecked = 1;//ログバージョン切替時処理：１＝必ず書き出す
            }
            // nChecked is reused from the previous read; when this read fails it is reset to 1, so
            // the earlier value never carries over. A 0 selects delete and any other value selects
            // export.
            radioButtonDeleteOldLog.Checked = (nChecked == 0 ? true : false);
            radioButtonExportOldLog.Checked = (nChecked == 0 ? false : true);

            //自動書出し先
            string sDir = null;
            if (!ProfIO.Read(m_sSectionSetup, m_sKeyAutoExpDir, ref sDir))
            {
                // For example, document folder C:\Docs gives C:\Docs\ExportedLog.
                sDir = System.IO.Path.Combine(m_sDocFolder, @"ExportedLog");
            }
            textBoxExportSaveDir.Text = sDir;

            // Setting Checked in code does not raise the radio Click handlers, so the enabled
            // state is refreshed here once both pairs hold their loaded values.
            UpdateAutoExportDirState();
        }

        public bool CheckSettings()
        {
            // Nothing on this panel is validated; every state is accepted.
            return true;
        }

        public void DoSaveSettingsToFile()
        {
            ProfIO.SetFileName(System.IO.Path.Combine(m_sDocFolder, @"Settings\LogUser.ini"));

            // 上限サイズ超過時の動作
            int nChecked = (radioButtonMaxOverWrite.Checked == true ? 0 : 1);
            // This is the reverse of the mapping used when loading: overwrite is 0 and export is
            // 1.
            ProfIO.Write(m_sSectionSetup, m_sKeyLogMax, nChecked);
            // 上限サイズ
            ProfIO.Write(m_sSectionSetup, m_sKeyLogMaxSize, m_nLogMaxSize);
            // 170L出力割合（10固定）
            ProfIO.Write(m_sSectionSetup, m_sKeyLogMaxRatio, m_nLogMaxRatio);

            // ログ内バージョンの切替動作
            nChecked = (radioButtonDeleteOldLog.Checked == true ? 0 : 1);
            // Delete is 0 and export is 1, matching the load mapping with its default of 1.
            ProfIO.Write(m_sSectionSetup, m_sKeyLogVerCng, nChecked);

            // 自動書き出し先
            ProfIO.Write(m_sSectionSetup, m_sKeyAutoExpDir, textBoxExportSaveDir.Text);
        }

        #endregion

        /// <summary>
        /// The dialog depends on the selected mode. Overwrite edits the size, with the device count
        /// passed along, and export edits the ratio. A field changes only when its dialog returns
        /// OK, and it reaches the file only on DoSaveSettingsToFile.
        /// </summary>
        private void buttonDetail_Click(object sender, EventArgs e)
        {
            if (radioButtonMaxOverWrite.Checked)
            {
                // ログファイル上限時処理：上書きする
                using (OptionLogMaxSize dlg = new OptionLogMaxSize())
                {
                    dlg.DeviceCount = m_lmuOption.TargetDeviceCount;
                    dlg.MaxSize = m_nLogMaxSize;
                    if (dlg.ShowDialog() == DialogResult.OK)
                    {
                        m_nLogMaxSize = dlg.MaxSize;
                    }
                }
            }
            else
            {
                // ログファイル上限時処理：ログを書き出す
                using (OptionLogMaxExport dlg = new OptionLogMaxExport())
                {
                    dlg.Ratio = m_nLogMaxRatio;
                    if (dlg.ShowDialog() == DialogResult.OK)
                    {
                        m_nLogMaxRatio = dlg.Ratio;
                    }
                }
            }
        }

        private void buttonEditAutoExportDir_Click(object sender, EventArgs e)
        {
            LMUPlugin.IsDirectoryAccessible(textBoxExportSaveDir.Text);

            using (System.Windows.Forms.FolderBrowserDialog dlg = new System.Windows.Forms.FolderBrowserDialog())
            {
                dlg.Description = Message.Option_AutoExport_FolderSelect;
                // The browser starts at the current directory; Cancel or an inaccessible choice
                // returns early and leaves the text unchanged.
                dlg.SelectedPath = textBoxExportSaveDir.Text;
                dlg.ShowNewFolderButton = false;

                if (dlg.ShowDialog() != System.Windows.Forms.DialogResult.OK)
                {// Cancel
                    return;
                }

                // アクセスチェック
                if (!LMUPlugin.IsDirectoryAccessible(dlg.SelectedPath))
                {// アクセス不能
                    // The warning is shown and the previous directory is kept.
                    MessageBox.Show(Message.Common_Folder_AccessDeny, Application.ProductName,
                                    MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }

                textBoxExportSaveDir.Text = dlg.SelectedPath;
            }
        }

        /// <summary>
        /// The group is enabled when either pair selects export. For example, overwrite plus delete
        /// disables it, while overwrite plus export-old enables it.
        /// </summary>
        private void UpdateAutoExportDirState()
        {
            bool bIsEnableAutoExportDir = false;
            if (radioButtonExportOldLog.Checked)
            {// ログのバージョンが異なったとき、旧バージョンのログを自動で書き出す
                bIsEnableAutoExportDir = true;
            }
            if (radioButtonMaxExport.Checked)
            {// ログファイルが上限値を超えた場合、上限値を超過した分を書き出してログを上限値以下に押し戻す
                bIsEnableAutoExportDir = true;
            }
            if (bIsEnableAutoExportDir)
            {// イネーブルにするパターン
                // Disabling the group also disables its child edit button, because WinForms
                // children follow their parent's Enabled state.
                groupBoxAutoExport.Enabled = true;
                labelExportSaveDir.Enabled = true;
                textBoxExportSaveDir.Enabled = true;
            }
            else
            {// ディスエーブルにするパターン
                groupBoxAutoExport.Enabled = false;
                labelExportSaveDir.Enabled = false;
                textBoxExportSaveDir.Enabled = false;
            }
        }

        private void radioButtonMaxOverWrite_Click(object sender, EventArgs e)
        {
            // All four radio buttons route their Click here, so any change in either pair
            // re-evaluates the export directory state.
            UpdateAutoExportDirState();
        }

        private void radioButtonMaxExport_Click(object sender, EventArgs e)
        {
            UpdateAutoExportDirState();
        }

        private void radioButtonDeleteOldLog_Click(object sender, EventArgs e)
        {
            UpdateAutoExportDirState();
        }

        private void radioButtonExportOldLog_Click(object sender, EventArgs e)
        {
            UpdateAutoExportDirState();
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(OptionAutoExportPanel));
            this.groupBoxLogMax = new System.Windows.Forms.GroupBox();
            this.buttonDetail = new System.Windows.Forms.Button();
            this.radioButtonMaxExport = new System.Windows.Forms.RadioButton();
            this.radioButtonMaxOverWrite = new System.Windows.Forms.RadioButton();
            this.groupBoxLogVerChange = new System.Windows.Forms.GroupBox();
            this.radioButtonExportOldLog = new System.Windows.Forms.RadioButton();
            this.radioButtonDeleteOldLog = new System.Windows.Forms.RadioButton();
            this.groupBoxAutoExport = new System.Windows.Forms.GroupBox();
            this.buttonEditAutoExportDir = new System.Windows.Forms.Button();
            this.textBoxExportSaveDir = new System.Windows.Forms.TextBox();
            this.labelExportSaveDir = new System.Windows.Forms.Label();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.groupBoxLogMax.SuspendLayout();
            this.groupBoxLogVerChange.SuspendLayout();
            this.groupBoxAutoExport.SuspendLayout();
            this.SuspendLayout();
            // 
            // groupBoxLogMax
            // 
            this.groupBoxLogMax.Controls.Add(this.buttonDetail);
            this.groupBoxLogMax.Controls.Add(this.radioButtonMaxExport);
            this.groupBoxLogMax.Controls.Add(this.radioButtonMaxOverWrite);
            resources.ApplyResources(this.groupBoxLogMax, "groupBoxLogMax");
            this.groupBoxLogMax.Name = "groupBoxLogMax";
            this.groupBoxLogMax.TabStop = false;
            // 
            // buttonDetail
            // 
            resources.ApplyResources(this.buttonDetail, "buttonDetail");
            this.buttonDetail.Name = "buttonDetail";
            this.toolTip1.SetToolTip(this.buttonDetail, resources.GetString("buttonDetail.ToolTip"));
            this.buttonDetail.UseVisualStyleBackColor = true;
            this.buttonDetail.Click += new System.EventHandler(this.buttonDetail_Click);
            // 
            // radioButtonMaxExport
            // 
            resources.ApplyResources(this.radioButtonMaxExport, "radioButtonMaxExport");
            this.radioButtonMaxExport.Name = "radioButtonMaxExport";
            this.radioButtonMaxExport.TabStop = true;
            this.toolTip1.SetToolTip(this.radioButtonMaxExport, resources.GetString("radioButtonMaxExport.ToolTip"));
            this.radioButtonMaxExport.UseVisualStyleBackColor = true;
            this.radioButtonMaxExport.Click += new System.EventHandler(this.radioButtonMaxExport_Click);
            // 
            // radioButtonMaxOverWrite
            // 
            resources.ApplyResources(this.radioButtonMaxOverWrite, "radioButtonMaxOverWrite");
            this.radioButtonMaxOverWrite.Name = "radioButtonMaxOverWrite";
            this.radioButtonMaxOverWrite.TabStop = true;
            this.toolTip1.SetToolTip(this.radioButtonMaxOverWrite, resources.GetString("radioButtonMaxOverWrite.ToolTip"));
            this.radioButtonMaxOverWrite.UseVisualStyleBackColor = true;
            this.radioButtonMaxOverWrite.Click += new System.EventHandler(this.radioButtonMaxOverWrite_Click);
            // 
            // groupBoxLogVerChange
            // 
            this.groupBoxLogVerChange.Controls.Add(this.radioButtonExportOldLog);
            this.groupBoxLogVerChange.Controls.Add(this.radioButtonDeleteOldLog);
            resources.ApplyResources(this.groupBoxLogVerChange, "groupBoxLogVerChange");
            this.groupBoxLogVerChange.Name = "groupBoxLogVerChange";
            this.groupBoxLogVerChange.TabStop = false;
            // 
            // radioButtonExportOldLog
            // 
            resources.ApplyResources(this.radioButtonExportOldLog, "radioButtonExportOldLog");
            this.radioButtonExportOldLog.Name = "radioButtonExportOldLog";
            this.radioButtonExportOldLog.TabStop = true;
            this.toolTip1.SetToolTip(this.radioButtonExportOldLog, resources.GetString("radioButtonExportOldLog.ToolTip"));
            this.radioButtonExportOldLog.UseVisualStyleBackColor = true;
            this.radioButtonExportOldLog.Click += new System.EventHandler(this.radioButtonExportOldLog_Click);
            // 
            // radioButtonDeleteOldLog
            // 
            resources.ApplyResources(this.radioButtonDeleteOldLog, "radioButtonDeleteOldLog");
            this.radioButtonDeleteOldLog.Name = "radioButtonDeleteOldLog";
            this.radioButtonDeleteOldLog.TabStop = true;
            this.toolTip1.SetToolTip(this.radioButtonDeleteOldLog, resources.GetString("radioButtonDeleteOldLog.ToolTip"));
            this.radioButtonDeleteOldLog.UseVisualStyleBackColor = true;
            this.radioButtonDeleteOldLog.Click += new System.EventHandler(this.radioButtonDeleteOldLog_Click);
            // 
            // groupBoxAutoExport
            // 
            this.groupBoxAutoExport.Controls.Add(this.buttonEditAutoExportDir);
            this.groupBoxAutoExport.Controls.Add(this.textBoxExportSaveDir);
            this.groupBoxAutoExport.Controls.Add(this.labelExportSaveDir);
            resources.ApplyResources(this.groupBoxAutoExport, "groupBoxAutoExport");
            this.groupBoxAutoExport.Name = "groupBoxAutoExport";
            this.groupBoxAutoExport.TabStop = false;
            // 
            // buttonEditAutoExportDir
            // 
            resources.ApplyResources(this.buttonEditAutoExportDir, "buttonEditAutoExportDir");
            this.buttonEditAutoExportDir.Name = "buttonEditAutoExportDir";
            this.toolTip1.SetToolTip(this.buttonEditAutoExportDir, resources.GetString("buttonEditAutoExportDir.ToolTip"));
            this.buttonEditAutoExportDir.UseVisualStyleBackColor = true;
            this.buttonEditAutoExportDir.Click += new System.EventHandler(this.buttonEditAutoExportDir_Click);
            // 
            // textBoxExportSaveDir
            // 
            this.textBoxExportSaveDir.BorderStyle = System.Windows.Forms.BorderStyle.None;
            resources.ApplyResources(this.textBoxExportSaveDir, "textBoxExportSaveDir");
            this.textBoxExportSaveDir.Name = "textBoxExportSaveDir";
            this.textBoxExportSaveDir.ReadOnly = true;
            this.textBoxExportSaveDir.TabStop = false;
            // 
            // labelExportSaveDir
            // 
            resources.ApplyResources(this.labelExportSaveDir, "labelExportSaveDir");
            this.labelExportSaveDir.Name = "labelExportSaveDir";
            // 
            // OptionAutoExportPanel
            // 
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.groupBoxAutoExport);
            this.Controls.Add(this.groupBoxLogVerChange);
            this.Controls.Add(this.groupBoxLogMax);
            this.Name = "OptionAutoExportPanel";
            this.Load += new System.EventHandler(this.OptionAutoExportPanel_Load);
            this.groupBoxLogMax.ResumeLayout(false);
            this.groupBoxLogMax.PerformLayout();
            this.groupBoxLogVerChange.ResumeLayout(false);
            this.groupBoxLogVerChange.PerformLayout();
            this.groupBoxAutoExport.ResumeLayout(false);
            this.groupBoxAutoExport.PerformLayout();
            this.ResumeLayout(false);
        }

    }
}
