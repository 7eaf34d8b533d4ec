namespace DRADEVIO.bt.psda.Plugin.LMU {
    partial class OptionLogMaxSize {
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(OptionLogMaxSize));
            this.groupBoxMaxLogSize = new System.Windows.Forms.GroupBox();
            this.labelTotalSize = new System.Windows.Forms.Label();
            this.labelUnit2 = new System.Windows.Forms.Label();
            this.labelTotal = new System.Windows.Forms.Label();
            this.labelUnit1 = new System.Windows.Forms.Label();
            this.numericUpDownMaxLogSize = new System.Windows.Forms.NumericUpDown();
            this.trackBarMaxLogSize = new System.Windows.Forms.TrackBar();
            this.labelMaxLogSize = new System.Windows.Forms.Label();
            this.linkLabelHelp = new System.Windows.Forms.LinkLabel();
            this.buttonOK = new System.Windows.Forms.Button();
            this.buttonCancel = new System.Windows.Forms.Button();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.groupBoxMaxLogSize.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownMaxLogSize)).BeginInit();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarMaxLogSize)).BeginInit();
            this.SuspendLayout();
            // 
            // groupBoxMaxLogSize
            // 
            this.groupBoxMaxLogSize.Controls.Add(this.labelTotalSize);
            this.groupBoxMaxLogSize.Controls.Add(this.labelUnit2);
            this.groupBoxMaxLogSize.Controls.Add(this.labelTotal);
            this.groupBoxMaxLogSize.Controls.Add(this.labelUnit1);
            this.groupBoxMaxLogSize.Controls.Add(this.numericUpDownMaxLogSize);
            this.groupBoxMaxLogSize.Controls.Add(this.trackBarMaxLogSize);
            this.groupBoxMaxLogSize.Controls.Add(this.labelMaxLogSize);
            resources.ApplyResources(this.groupBoxMaxLogSize, "groupBoxMaxLogSize");
            this.groupBoxMaxLogSize.Name = "groupBoxMaxLogSize";
            this.groupBoxMaxLogSize.TabStop = false;
            // 
            // labelTotalSize
            // 
            this.labelTotalSize.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D;
            resources.ApplyResources(this.labelTotalSize, "labelTotalSize");
            this.labelTotalSize.Name = "labelTotalSize";
            // 
            // labelUnit2
            // 
            resources.ApplyResources(this.labelUnit2, "labelUnit2");
            this.labelUnit2.Name = "labelUnit2";
            // 
            // labelTotal
            // 
            resources.ApplyResources(this.labelTotal, "labelTotal");
            this.labelTotal.Name = "labelTotal";
            // 
            // labelUnit1
            // 
            resources.ApplyResources(this.labelUnit1, "labelUnit1");
            this.labelUnit1.Name = "labelUnit1";
            // 
            // numericUpDownMaxLogSize
            // 
            this.numericUpDownMaxLogSize.DecimalPlaces = 1;
            this.numericUpDownMaxLogSize.Increment = new decimal(new int[] {
            1,
            0,
            0,
            65536});
            resources.ApplyResources(this.numericUpDownMaxLogSize, "numericUpDownMaxLogSize");
            this.numericUpDownMaxLogSize.Maximum = new decimal(new int[] {
            10,
            0,
            0,
            0});
            this.numericUpDownMaxLogSize.Minimum = new decimal(new int[] {
            1,
            0,
            0,
            65536});
            this.numericUpDownMaxLogSize.Name = "numericUpDownMaxLogSize";
            this.toolTip1.SetToolTip(this.numericUpDownMaxLogSize, resources.GetString("numericUpDownMaxLogSize.ToolTip"));
            this.numericUpDownMaxLogSize.Value = new decimal(new int[] {
            100,
            0,
            0,
            65536});
            this.numericUpDownMaxLogSize.ValueChanged += new System.EventHandler(this.numericUpDownMaxLogSize_ValueChanged);
            // 
            // trackBarMaxLogSize
            // 
            this.trackBarMaxLogSize.LargeChange = 10;
            resources.ApplyResources(this.trackBarMaxLogSize, "trackBarMaxLogSize");
            this.trackBarMaxLogSize.Maximum = 100;
            this.trackBarMaxLogSize.Minimum = 1;
            this.trackBarMaxLogSize.Name = "trackBarMaxLogSize";
            this.trackBarMaxLogSize.TickFrequency = 10;
            this.toolTip1.SetToolTip(this.trackBarMaxLogSize, resources.GetString("trackBarMaxLogSize.ToolTip"));
            this.trackBarMaxLogSize.Value = 50;
            this.trackBarMaxLogSize.Scroll += new System.EventHandler(this.trackBarMaxLogSize_Scroll);
            // 
            // labelMaxLogSize
            // 
            resources.ApplyResources(this.labelMaxLogSize, "labelMaxLogSize");
            this.labelMaxLogSize.Name = "labelMaxLogSize";
            // 
            // linkLabelHelp
            // 
            resources.ApplyResources(this.linkLabelHelp, "linkLabelHelp");
            this.linkLabelHelp.Name = "linkLabelHelp";
            this.linkLabelHelp.TabStop = true;
            this.toolTip1.SetToolTip(this.linkLabelHelp, resources.GetString("linkLabelHelp.ToolTip"));
            this.linkLabelHelp.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLabelHelp_LinkClicked);
            // 
            // buttonOK
            // 
            this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            resources.ApplyResources(this.buttonOK, "buttonOK");
            this.buttonOK.Name = "buttonOK";
            this.toolTip1.SetToolTip(this.buttonOK, resources.GetString("buttonOK.ToolTip"));
            this.buttonOK.UseVisualStyleBackColor = true;
            // 
            // buttonCancel
            // 
            this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            resources.ApplyResources(this.buttonCancel, "buttonCancel");
            this.buttonCancel.Name = "buttonCancel";
            this.toolTip1.SetToolTip(this.buttonCancel, resources.GetString("buttonCancel.ToolTip"));
            this.buttonCancel.UseVisualStyleBackColor = true;
            // 
            // OptionLogMaxSize
            // 
            this.AcceptButton = this.buttonOK;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.buttonCancel;
            this.Controls.Add(this.buttonCancel);
            this.Controls.Add(this.buttonOK);
            this.Controls.Add(this.linkLabelHelp);
            this.Controls.Add(this.groupBoxMaxLogSize);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "OptionLogMaxSize";
            this.ShowInTaskbar = false;
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.OptionLogMaxSize_HelpRequested);
            this.Load += new System.EventHandler(this.OptionLogMaxSize_Load);
            this.groupBoxMaxLogSize.ResumeLayout(false);
            this.groupBoxMaxLogSize.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.numericUpDownMaxLogSize)).EndInit();
            ((System.ComponentModel.ISupportInitialize)(this.trackBarMaxLogSize)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.GroupBox groupBoxMaxLogSize;
        private System.Windows.Forms.Label labelTotalSize;
        private System.Windows.Forms.Label labelUnit2;
        private System.Windows.Forms.Label labelTotal;
        private System.Windows.Forms.Label labelUnit1;
        private System.Windows.Forms.NumericUpDown numericUpDownMaxLogSize;
        private System.Windows.Forms.TrackBar trackBarMaxLogSize;
        private System.Windows.Forms.Label labelMaxLogSize;
        private System.Windows.Forms.LinkLabel linkLabelHelp;
        private System.Windows.Forms.Button buttonOK;
        private System.Windows.Forms.Button buttonCancel;
        private System.Windows.Forms.ToolTip toolTip1;
    }
}
