namespace DRADEVIO.bt.psda.Plugin.LMU {
    using System;
    using System.Drawing;
    using System.Windows.Forms;

    partial class LogSaveDirConfirm {
        /// <summary>
        /// 必要なデザイナ変数です。
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        private PictureBox pictureBoxIcon;
        private Label labelCaption;
        private TextBox textBoxLogSaveDir;
        private Button buttonOK;
        private CheckBox checkBoxShowSaveDir;
        private ToolTip toolTip1;


        /// <summary>
        /// 使用されているリソースに後処理を実行します。
        /// </summary>
        /// <param name="disposing">マネージリソースを破棄する場合は true を指定し、その他の場合は false を指定します。</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows フォーム デザイナで生成されたコード

        /// <summary>
        /// デザイナ サポートに必要なメソッドです。このメソッドの内容を
        /// コード エディタで変更しないでください。
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LogSaveDirConfirm));
            this.pictureBoxIcon = new System.Windows.Forms.PictureBox();
            this.labelCaption = new System.Windows.Forms.Label();
            this.textBoxLogSaveDir = new System.Windows.Forms.TextBox();
            this.buttonOK = new System.Windows.Forms.Button();
            this.checkBoxShowSaveDir = new System.Windows.Forms.CheckBox();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxIcon)).BeginInit();
            this.SuspendLayout();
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
            // labelCaption
            // 
            this.labelCaption.AccessibleDescription = null;
            this.labelCaption.AccessibleName = null;
            resources.ApplyResources(this.labelCaption, "labelCaption");
            this.labelCaption.Font = null;
            this.labelCaption.Name = "labelCaption";
            this.toolTip1.SetToolTip(this.labelCaption, resources.GetString("labelCaption.ToolTip"));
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
            // 
            // checkBoxShowSaveDir
            // 
            this.checkBoxShowSaveDir.AccessibleDescription = null;
            this.checkBoxShowSaveDir.AccessibleName = null;
            resources.ApplyResources(this.checkBoxShowSaveDir, "checkBoxShowSaveDir");
            this.checkBoxShowSaveDir.BackgroundImage = null;
            this.checkBoxShowSaveDir.Font = null;
            this.checkBoxShowSaveDir.Name = "checkBoxShowSaveDir";
            this.toolTip1.SetToolTip(this.checkBoxShowSaveDir, resources.GetString("checkBoxShowSaveDir.ToolTip"));
            this.checkBoxShowSaveDir.UseVisualStyleBackColor = true;
            // 
            // LogSaveDirConfirm
            // 
            this.AcceptButton = this.buttonOK;
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.Controls.Add(this.checkBoxShowSaveDir);
            this.Controls.Add(this.buttonOK);
            this.Controls.Add(this.textBoxLogSaveDir);
            this.Controls.Add(this.labelCaption);
            this.Controls.Add(this.pictureBoxIcon);
            this.Font = null;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = null;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "LogSaveDirConfirm";
            this.ShowInTaskbar = false;
            this.toolTip1.SetToolTip(this, resources.GetString("$this.ToolTip"));
            this.Load += new System.EventHandler(this.LogSaveDirConfirm_Load);
            this.Shown += new System.EventHandler(this.LogSaveDirConfirm_Shown);
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.ConfirmLogSaveDir_FormClosing);
            ((System.ComponentModel.ISupportInitialize)(this.pictureBoxIcon)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

    }
}
