/*
 * Dialog that shows the automatic export folder and lets the user retry once that folder can be
 * reached. The caller passes the document folder to SetDocumentFolder, which reads the export path
 * from the LogUser.ini settings file, or falls back to a default, and displays it. OK closes with
 * DialogResult.OK only while LMUPlugin.IsDirectoryAccessible accepts the displayed path. Cancel
 * closes through the DialogResult set on its button.
 */
using System;
using System.IO;
using System.Windows.Forms;
using System.Drawing;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
	public class AutoExportDirAccessDeny : System.Windows.Forms.Form
	{
		private const string m_sSectionSetup = @"Setup";
		private const string m_sKeyAutoExpDir = @"Setup.AutoExpDir";
		private string m_sDocFolder;

		private System.ComponentModel.IContainer components = null;
		private System.Windows.Forms.TextBox textBoxAutoExportDir;
		private System.Windows.Forms.Label labelAutoExportDir;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.LinkLabel linkLabelHelp;
		private System.Windows.Forms.Label labelCaption;
		private System.Windows.Forms.PictureBox pictureBoxIcon;
		private System.Windows.Forms.ToolTip toolTip1;

		#region Constructor

		public AutoExportDirAccessDeny()
		{
			InitializeComponent();

			//OSåWèÄÇÃåxçêÉAÉCÉRÉìÇì¸éË
			System.Drawing.Bitmap iconFile = new System.Drawing.Bitmap(32, 32);
			// The stock exclamation icon is painted at the origin of a 32 by 32 bitmap because
			// PictureBox.Image takes an Image, not an Icon.
			using (Graphics g = Graphics.FromImage(iconFile))
			{
				g.DrawIcon(System.Drawing.SystemIcons.Exclamation, 0, 0);
			}

			this.pictureBoxIcon.Image = iconFile;
		}
		#endregion

		#region SetDocumentFolder
		/// <summary>
		/// ÉhÉLÉÖÉÅÉìÉgÉtÉHÉãÉ_ÇÇZÉbÉgÇ∑ÇÈ
		/// </summary>
		/// <param name="sDocumentFolder">ÉhÉLÉÖÉÅÉìÉgÉtÉHÉãÉ_</param>
		public void SetDocumentFolder(string sDocumentFolder)
		{
			m_sDocFolder = sDocumentFolder;
			// For example, with sDocumentFolder "C:\Docs" the settings file becomes
			// "C:\Docs\Settings\LogUser.ini".
			ProfIO.SetFileName(Path.Combine(m_sDocFolder, @"Settings\LogUser.ini"));

			string directory = null;
			// If the key cannot be read, the path falls back to the ExportedLog subfolder, for
			// example "C:\Docs\ExportedLog".
			if (!ProfIO.Read(m_sSectionSetup, m_sKeyAutoExpDir, ref directory))
			{
				directory = Path.Combine(m_sDocFolder, @"ExportedLog");
			}

			// ï\é¶
			this.textBoxAutoExportDir.Text = directory;
			return;
		}
		#endregion
		#region IsAutoExportDirAccessible
		public bool IsAutoExportDirAccessible()
		{
			// Checks the path shown in the text box, so SetDocumentFolder must run first; before
			// that, the box holds only its designer value.
			return LMUPlugin.IsDirectoryAccessible(this.textBoxAutoExportDir.Text);
		}
		#endregion

		#region EventListen

		private void buttonOK_Click(object sender, System.EventArgs e)
		{
			// buttonOK has no DialogResult of its own, so returning here leaves the dialog open,
			// and the user can fix access and press OK again.
			if (!this.IsAutoExportDirAccessible())
			{
				return;
			}

			this.DialogResult = DialogResult.OK;
			this.Close();
		}


		private void linkLabelHelp_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
		{
			string contents = @"/files/07_Setting/02_Option/08_VerifyAutoExportFolder.htm";
			LMUPlugin.ShowHtmlHelp(this, contents);
		}
		#endregion

		private void AutoExportDirAccessDeny_HelpRequested(object sender, HelpEventArgs hlpevent)
		{
			string contents = @"/files/07_Setting/02_Option/08_VerifyAutoExportFolder.htm";
			LMUPlugin.ShowHtmlHelp(this, contents);
		}

		private void AutoExportDirAccessDeny_Load(object sender, EventArgs e)
		{
			// Applies the shared form styling once the form loads.
			Utility.InitFormStyle(this);
		}

		protected override void Dispose(bool disposing)
		{
			if (disposing && components != null)
			{
				components.Dispose();
			}
			base.Dispose(disposing);
		}

		#region Windows Form Designer generated code
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AutoExportDirAccessDeny));
			this.textBoxAutoExportDir = new System.Windows.Forms.TextBox();
			this.labelAutoExportDir = new System.Windows.Forms.Label();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.buttonOK = new System.Windows.Forms.Button();
			this.linkLabelHelp = new System.Windows.Forms.LinkLabel();
			this.labelCaption = new System.Windows.Forms.Label();
			this.pictureBoxIcon = new System.Windows.Forms.PictureBox();
			this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxIcon)).BeginInit();
			this.SuspendLayout();
			// 
			// textBoxAutoExportDir
			// 
			this.textBoxAutoExportDir.AccessibleDescription = null;
			this.textBoxAutoExportDir.AccessibleName = null;
			resources.ApplyResources(this.textBoxAutoExportDir, "textBoxAutoExportDir");
			this.textBoxAutoExportDir.BackgroundImage = null;
			this.textBoxAutoExportDir.BorderStyle = System.Windows.Forms.BorderStyle.None;
			this.textBoxAutoExportDir.Font = null;
			this.textBoxAutoExportDir.Name = "textBoxAutoExportDir";
			this.textBoxAutoExportDir.ReadOnly = true;
			this.textBoxAutoExportDir.TabStop = false;
			this.toolTip1.SetToolTip(this.textBoxAutoExportDir, resources.GetString("textBoxAutoExportDir.ToolTip"));
			// 
			// labelAutoExportDir
			// 
			this.labelAutoExportDir.AccessibleDescription = null;
			this.labelAutoExportDir.AccessibleName = null;
			resources.ApplyResources(this.labelAutoExportDir, "labelAutoExportDir");
			this.labelAutoExportDir.Font = null;
			this.labelAutoExportDir.Name = "labelAutoExportDir";
			this.toolTip1.SetToolTip(this.labelAutoExportDir, resources.GetString("labelAutoExportDir.ToolTip"));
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
			this.buttonOK.Font = null;
			this.buttonOK.Name = "buttonOK";
			this.toolTip1.SetToolTip(this.buttonOK, resources.GetString("buttonOK.ToolTip"));
			this.buttonOK.UseVisualStyleBackColor = true;
			this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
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
			// AutoExportDirAccessDeny
			// 
			this.AcceptButton = this.buttonOK;
			this.AccessibleDescription = null;
			this.AccessibleName = null;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackgroundImage = null;
			this.CancelButton = this.buttonCancel;
			this.Controls.Add(this.textBoxAutoExportDir);
			this.Controls.Add(this.labelAutoExportDir);
			this.Controls.Add(this.buttonCancel);
			this.Controls.Add(this.buttonOK);
			this.Controls.Add(this.linkLabelHelp);
			this.Controls.Add(this.labelCaption);
			this.Controls.Add(this.pictureBoxIcon);
			this.Font = null;
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = null;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "AutoExportDirAccessDeny";
			this.ShowInTaskbar = false;
			this.toolTip1.SetToolTip(this, resources.GetString("$this.ToolTip"));
			this.Load += new System.EventHandler(this.AutoExportDirAccessDeny_Load);
			this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.AutoExportDirAccessDeny_HelpRequested);
			((System.ComponentModel.ISupportInitialize)(this.pictureBoxIcon)).EndInit();
			this.ResumeLayout(false);
			this.PerformLayout();
		}
		#endregion
	}
}
