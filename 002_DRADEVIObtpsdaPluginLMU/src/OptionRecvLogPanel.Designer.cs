namespace DRADEVIO.bt.psda.Plugin.LMU
{
    partial class OptionRecvLogPanel
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.GroupBox groupBoxRecvLog;
        private System.Windows.Forms.TextBox textBoxLogSaveDir;
        private System.Windows.Forms.Label labelLogSaveDir;
        private System.Windows.Forms.Button buttonEditSaveDir;
        private System.Windows.Forms.CheckBox checkBoxShowSaveDir;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.GroupBox groupBoxJobLog;
        private System.Windows.Forms.Button buttonJobLogSaveDir;
        private System.Windows.Forms.TextBox textBoxJobLogSaveDir;
        private System.Windows.Forms.Label labelJobLogSaveDir;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Required method for Designer support.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(OptionRecvLogPanel));
            this.groupBoxRecvLog = new System.Windows.Forms.GroupBox();
            this.checkBoxShowSaveDir = new System.Windows.Forms.CheckBox();
            this.buttonEditSaveDir = new System.Windows.Forms.Button();
            this.textBoxLogSaveDir = new System.Windows.Forms.TextBox();
            this.labelLogSaveDir = new System.Windows.Forms.Label();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.buttonJobLogSaveDir = new System.Windows.Forms.Button();
            this.groupBoxJobLog = new System.Windows.Forms.GroupBox();
            this.textBoxJobLogSaveDir = new System.Windows.Forms.TextBox();
            this.labelJobLogSaveDir = new System.Windows.Forms.Label();
            this.groupBoxRecvLog.SuspendLayout();
            this.groupBoxJobLog.SuspendLayout();
            this.SuspendLayout();
            // groupBoxRecvLog
            this.groupBoxRecvLog.AccessibleDescription = null;
            this.groupBoxRecvLog.AccessibleName = null;
            resources.ApplyResources(this.groupBoxRecvLog, "groupBoxRecvLog");
            this.groupBoxRecvLog.BackgroundImage = null;
            this.groupBoxRecvLog.Controls.Add(this.checkBoxShowSaveDir);
            this.groupBoxRecvLog.Controls.Add(this.buttonEditSaveDir);
            this.groupBoxRecvLog.Controls.Add(this.textBoxLogSaveDir);
            this.groupBoxRecvLog.Controls.Add(this.labelLogSaveDir);
            this.groupBoxRecvLog.Font = null;
            this.groupBoxRecvLog.Name = "groupBoxRecvLog";
            this.groupBoxRecvLog.TabStop = false;
            this.toolTip1.SetToolTip(this.groupBoxRecvLog, resources.GetString("groupBoxRecvLog.ToolTip"));
            // checkBoxShowSaveDir
            this.checkBoxShowSaveDir.AccessibleDescription = null;
            this.checkBoxShowSaveDir.AccessibleName = null;
            resources.ApplyResources(this.checkBoxShowSaveDir, "checkBoxShowSaveDir");
            this.checkBoxShowSaveDir.BackgroundImage = null;
            this.checkBoxShowSaveDir.Font = null;
            this.checkBoxShowSaveDir.Name = "checkBoxShowSaveDir";
            this.toolTip1.SetToolTip(this.checkBoxShowSaveDir, resources.GetString("checkBoxShowSaveDir.ToolTip"));
            this.checkBoxShowSaveDir.UseVisualStyleBackColor = true;
            // buttonEditSaveDir
            this.buttonEditSaveDir.AccessibleDescription = null;
            this.buttonEditSaveDir.AccessibleName = null;
            resources.ApplyResources(this.buttonEditSaveDir, "buttonEditSaveDir");
            this.buttonEditSaveDir.BackgroundImage = null;
            this.buttonEditSaveDir.Font = null;
            this.buttonEditSaveDir.Name = "buttonEditSaveDir";
            this.toolTip1.SetToolTip(this.buttonEditSaveDir, resources.GetString("buttonEditSaveDir.ToolTip"));
            this.buttonEditSaveDir.UseVisualStyleBackColor = true;
            this.buttonEditSaveDir.Click += new System.EventHandler(this.buttonEditSaveDir_Click);
            // textBoxLogSaveDir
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
            // labelLogSaveDir
            this.labelLogSaveDir.AccessibleDescription = null;
            this.labelLogSaveDir.AccessibleName = null;
            resources.ApplyResources(this.labelLogSaveDir, "labelLogSaveDir");
            this.labelLogSaveDir.Font = null;
            this.labelLogSaveDir.Name = "labelLogSaveDir";
            this.toolTip1.SetToolTip(this.labelLogSaveDir, resources.GetString("labelLogSaveDir.ToolTip"));
            // buttonJobLogSaveDir
            this.buttonJobLogSaveDir.AccessibleDescription = null;
            this.buttonJobLogSaveDir.AccessibleName = null;
            resources.ApplyResources(this.buttonJobLogSaveDir, "buttonJobLogSaveDir");
            this.buttonJobLogSaveDir.BackgroundImage = null;
            this.buttonJobLogSaveDir.Font = null;
            this.buttonJobLogSaveDir.Name = "buttonJobLogSaveDir";
            this.toolTip1.SetToolTip(this.buttonJobLogSaveDir, resources.GetString("buttonJobLogSaveDir.ToolTip"));
            this.buttonJobLogSaveDir.UseVisualStyleBackColor = true;
            this.buttonJobLogSaveDir.Click += new System.EventHandler(this.buttonJobLogSaveDir_Click);
            // groupBoxJobLog
            this.groupBoxJobLog.AccessibleDescription = null;
            this.groupBoxJobLog.AccessibleName = null;
            resources.ApplyResources(this.groupBoxJobLog, "groupBoxJobLog");
            this.groupBoxJobLog.BackgroundImage = null;
            this.groupBoxJobLog.Controls.Add(this.buttonJobLogSaveDir);
            this.groupBoxJobLog.Controls.Add(this.textBoxJobLogSaveDir);
            this.groupBoxJobLog.Controls.Add(this.labelJobLogSaveDir);
            this.groupBoxJobLog.Font = null;
            this.groupBoxJobLog.Name = "groupBoxJobLog";
            this.groupBoxJobLog.TabStop = false;
            this.toolTip1.SetToolTip(this.groupBoxJobLog, resources.GetString("groupBoxJobLog.ToolTip"));
            // textBoxJobLogSaveDir
            this.textBoxJobLogSaveDir.AccessibleDescription = null;
            this.textBoxJobLogSaveDir.AccessibleName = null;
            resources.ApplyResources(this.textBoxJobLogSaveDir, "textBoxJobLogSaveDir");
            this.textBoxJobLogSaveDir.BackgroundImage = null;
            this.textBoxJobLogSaveDir.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.textBoxJobLogSaveDir.Font = null;
            this.textBoxJobLogSaveDir.Name = "textBoxJobLogSaveDir";
            this.textBoxJobLogSaveDir.ReadOnly = true;
            this.textBoxJobLogSaveDir.TabStop = false;
            this.toolTip1.SetToolTip(this.textBoxJobLogSaveDir, resources.GetString("textBoxJobLogSaveDir.ToolTip"));
            // labelJobLogSaveDir
            this.labelJobLogSaveDir.AccessibleDescription = null;
            this.labelJobLogSaveDir.AccessibleName = null;
            resources.ApplyResources(this.labelJobLogSaveDir, "labelJobLogSaveDir");
            this.labelJobLogSaveDir.Font = null;
            this.labelJobLogSaveDir.Name = "labelJobLogSaveDir";
            this.toolTip1.SetToolTip(this.labelJobLogSaveDir, resources.GetString("labelJobLogSaveDir.ToolTip"));
            // OptionRecvLogPanel
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.Controls.Add(this.groupBoxJobLog);
            this.Controls.Add(this.groupBoxRecvLog);
            this.Font = null;
            this.Name = "OptionRecvLogPanel";
            this.toolTip1.SetToolTip(this, resources.GetString("$this.ToolTip"));
            this.Load += new System.EventHandler(this.OptionRecvLogPanel_Load);
            this.groupBoxRecvLog.ResumeLayout(false);
            this.groupBoxRecvLog.PerformLayout();
            this.groupBoxJobLog.ResumeLayout(false);
            this.groupBoxJobLog.PerformLayout();
            this.ResumeLayout(false);
        }
    }
}
