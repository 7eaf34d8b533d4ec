namespace DRADEVIO.bt.psda.Plugin.LMU {
    partial class OptionLogMaxExport {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing) {
            if (disposing && (components != null)) {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent() {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(OptionLogMaxExport));
            this.buttonCancel = new System.Windows.Forms.Button();
            this.buttonOK = new System.Windows.Forms.Button();
            this.linkLabelHelp = new System.Windows.Forms.LinkLabel();
            this.groupBoxAutoExport = new System.Windows.Forms.GroupBox();
            this.labelUnit = new System.Windows.Forms.Label();
            this.numericUpDownRatio = new System.Windows.Forms.NumericUpDown();
            this.trackBarRatio = new System.Windows.Forms.TrackBar();
            this.labelRatio = new System.Windows.Forms.Label();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.groupBoxAutoExport.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownRatio)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarRatio)).BeginInit();
            this.SuspendLayout();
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
            // groupBoxAutoExport
            // 
            this.groupBoxAutoExport.AccessibleDescription = null;
            this.groupBoxAutoExport.AccessibleName = null;
            resources.ApplyResources(this.groupBoxAutoExport, "groupBoxAutoExport");
            this.groupBoxAutoExport.BackgroundImage = null;
            this.groupBoxAutoExport.Controls.Add(this.labelUnit);
            this.groupBoxAutoExport.Controls.Add(this.numericUpDownRatio);
            this.groupBoxAutoExport.Controls.Add(this.trackBarRatio);
            this.groupBoxAutoExport.Controls.Add(this.labelRatio);
            this.groupBoxAutoExport.Font = null;
            this.groupBoxAutoExport.Name = "groupBoxAutoExport";
            this.groupBoxAutoExport.TabStop = false;
            this.toolTip1.SetToolTip(this.groupBoxAutoExport, resources.GetString("groupBoxAutoExport.ToolTip"));
            // 
            // labelUnit
            // 
            this.labelUnit.AccessibleDescription = null;
            this.labelUnit.AccessibleName = null;
            resources.ApplyResources(this.labelUnit, "labelUnit");
            this.labelUnit.Font = null;
            this.labelUnit.Name = "labelUnit";
            this.toolTip1.SetToolTip(this.labelUnit, resources.GetString("labelUnit.ToolTip"));
            // 
            // numericUpDownRatio
            // 
            this.numericUpDownRatio.AccessibleDescription = null;
            this.numericUpDownRatio.AccessibleName = null;
            resources.ApplyResources(this.numericUpDownRatio, "numericUpDownRatio");
            this.numericUpDownRatio.Font = null;
            this.numericUpDownRatio.Minimum = new decimal(new int[] {
            10,
            0,
            0,
            0});
            this.numericUpDownRatio.Name = "numericUpDownRatio";
            this.toolTip1.SetToolTip(this.numericUpDownRatio, resources.GetString("numericUpDownRatio.ToolTip"));
            this.numericUpDownRatio.Value = new decimal(new int[] {
            10,
            0,
            0,
            0});
            this.numericUpDownRatio.ValueChanged += new System.EventHandler(this.numericUpDownRatio_ValueChanged);
            // 
            // trackBarRatio
            // 
            this.trackBarRatio.AccessibleDescription = null;
            this.trackBarRatio.AccessibleName = null;
            resources.ApplyResources(this.trackBarRatio, "trackBarRatio");
            this.trackBarRatio.BackgroundImage = null;
            this.trackBarRatio.Font = null;
            this.trackBarRatio.LargeChange = 10;
            this.trackBarRatio.Maximum = 100;
            this.trackBarRatio.Minimum = 10;
            this.trackBarRatio.Name = "trackBarRatio";
            this.trackBarRatio.TickFrequency = 10;
            this.toolTip1.SetToolTip(this.trackBarRatio, resources.GetString("trackBarRatio.ToolTip"));
            this.trackBarRatio.Value = 10;
            this.trackBarRatio.Scroll += new System.EventHandler(this.trackBarRatio_Scroll);
            // 
            // labelRatio
            // 
            this.labelRatio.AccessibleDescription = null;
            this.labelRatio.AccessibleName = null;
            resources.ApplyResources(this.labelRatio, "labelRatio");
            this.labelRatio.Font = null;
            this.labelRatio.Name = "labelRatio";
            this.toolTip1.SetToolTip(this.labelRatio, resources.GetString("labelRatio.ToolTip"));
            // 
            // OptionLogMaxExport
            // 
            this.AcceptButton = this.buttonOK;
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.CancelButton = this.buttonCancel;
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.buttonOK);
            this.Controls.Add(this.linkLabelHelp);
            this.Controls.Add(this.groupBoxAutoExport);
            this.Font = null;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = null;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "OptionLogMaxExport";
            this.ShowInTaskbar = false;
            this.toolTip1.SetToolTip(this, resources.GetString("$this.ToolTip"));
            this.Load += new System.EventHandler(this.OptionLogMaxExport_Load);
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.OptionLogMaxExport_HelpRequested);
            this.groupBoxAutoExport.ResumeLayout(false);
            this.groupBoxAutoExport.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownRatio)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarRatio)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.Button buttonOK;
        private System.Windows.Forms.LinkLabel linkLabelHelp;
        private System.Windows.Forms.GroupBox groupBoxAutoExport;
        private System.Windows.Forms.Label labelUnit;
        private System.Windows.Forms.NumericUpDown numericUpDownRatio;
        private System.Windows.Forms.TrackBar trackBarRatio;
        private System.Windows.Forms.Label labelRatio;
        private System.Windows.Forms.ToolTip toolTip1;
    }
}
