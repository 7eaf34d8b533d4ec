/*
 * Modal dialog that shows a device's details read-only and collects an admin password, with a
 * confirmation box that is used only while the save-password check box is ticked. The caller fills
 * it with SetInfo, shows it, and reads the result back with GetInfo. Pressing OK sets m_bOK, and
 * FormClosing uses that flag to compare the password with the confirmation. On a mismatch it warns
 * the user, clears both boxes and cancels the close. F1 and the help link open the same help page.
 */
using System;
using System.Drawing;
using System.Drawing.Imaging;
using System.ComponentModel;
using System.Windows.Forms;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
	/// <summary>
	/// AdminPass ÉtÉHÅ[ÉÄÇÃäTóvÇÃê‡ñæÇ≈Ç∑ÅB
	/// </summary>
	public class AdminPass : System.Windows.Forms.Form
	{
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.CheckBox checkBoxSavePass;
		private System.Windows.Forms.TextBox textBoxPass;
		private System.Windows.Forms.TextBox textBoxDevName;
		private System.Windows.Forms.TextBox textBoxDevAddr;
		private System.Windows.Forms.TextBox textBoxModelName;
		private System.Windows.Forms.TextBox textBoxRegistName;
		private System.Windows.Forms.Label labelPass;
		private System.Windows.Forms.Label labelDevName;
		private System.Windows.Forms.Label labelDevAddr;
		private System.Windows.Forms.Label labelModelName;
		private System.Windows.Forms.Label labelRegistName;
		private System.Windows.Forms.Label labelInstruction;
		private System.Windows.Forms.ToolTip toolTip1;
		private System.Windows.Forms.Label labelPassCheck;
		private System.Windows.Forms.TextBox textBoxPassCheck;
		private System.Windows.Forms.LinkLabel linkLabelHelp;
		/// <summary>
		/// ê‚åæÇ™ïKóvÇ»ÉfÉUÉCÉiÉÇÉfÉãÅB
		/// </summary>
		private System.ComponentModel.IContainer components = null;

		public AdminPass()
		{
			//
			// Windows ÇÃ ManualForm ÉfÉUÉCÉi Ç≈ïKóvÇÃÇ‡ÇÃÇ≈Ç∑ÅB
			//
			InitializeComponent();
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
		/// <summary>
		/// ÉfÉUÉCÉiÉTÉ|Å[ÉgÇ…ïKóvÇ»ÉÅÉ\ÉbÉhÅ` Ç±ÇÃÉÅÉ\ÉbÉhÇÃì‡óeÇë‚ÇµÇƒÅAÇ±ÇÃÉRÅ[Éhã`ÉtÉ@ÉCÉãÇÃì‡óeÇï“èWÇµÇ»Ç¢Ç≈Ç≠ÇæÇ≥Ç¢ÅB
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(AdminPass));
			this.buttonCancel = new System.Windows.Forms.Button();
			this.buttonOK = new System.Windows.Forms.Button();
			this.checkBoxSavePass = new System.Windows.Forms.CheckBox();
			this.textBoxPass = new System.Windows.Forms.TextBox();
			this.textBoxDevName = new System.Windows.Forms.TextBox();
			this.textBoxDevAddr = new System.Windows.Forms.TextBox();
			this.textBoxModelName = new System.Windows.Forms.TextBox();
			this.textBoxRegistName = new System.Windows.Forms.TextBox();
			this.labelPass = new System.Windows.Forms.Label();
			this.labelDevName = new System.Windows.Forms.Label();
			this.labelDevAddr = new System.Windows.Forms.Label();
			this.labelModelName = new System.Windows.Forms.Label();
			this.labelRegistName = new System.Windows.Forms.Label();
			this.labelInstruction = new System.Windows.Forms.Label();
			this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.textBoxPassCheck = new System.Windows.Forms.TextBox();
			this.linkLabelHelp = new System.Windows.Forms.LinkLabel();
			this.labelPassCheck = new System.Windows.Forms.Label();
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
			this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
			// 
			// checkBoxSavePass
			// 
			this.checkBoxSavePass.AccessibleDescription = null;
			this.checkBoxSavePass.AccessibleName = null;
			resources.ApplyResources(this.checkBoxSavePass, "checkBoxSavePass");
			this.checkBoxSavePass.BackgroundImage = null;
			this.checkBoxSavePass.Font = null;
			this.checkBoxSavePass.Name = "checkBoxSavePass";
			this.toolTip1.SetToolTip(this.checkBoxSavePass, resources.GetString("checkBoxSavePass.ToolTip"));
			this.checkBoxSavePass.UseVisualStyleBackColor = true;
			this.checkBoxSavePass.CheckedChanged += new System.EventHandler(this.checkBoxSavePass_CheckedChanged);
			// 
			// textBoxPass
			// 
			this.textBoxPass.AccessibleDescription = null;
			this.textBoxPass.AccessibleName = null;
			resources.ApplyResources(this.textBoxPass, "textBoxPass");
			this.textBoxPass.BackgroundImage = null;
			this.textBoxPass.Font = null;
			this.textBoxPass.Name = "textBoxPass";
			this.toolTip1.SetToolTip(this.textBoxPass, resources.GetString("textBoxPass.ToolTip"));
			// 
			// textBoxDevName
			// 
			this.textBoxDevName.AccessibleDescription = null;
			this.textBoxDevName.AccessibleName = null;
			resources.ApplyResources(this.textBoxDevName, "textBoxDevName");
			this.textBoxDevName.BackgroundImage = null;
			this.textBoxDevName.Font = null;
			this.textBoxDevName.Name = "textBoxDevName";
			this.textBoxDevName.ReadOnly = true;
			this.textBoxDevName.TabStop = false;
			this.toolTip1.SetToolTip(this.textBoxDevName, resources.GetString("textBoxDevName.ToolTip"));
			// 
			// textBoxDevAddr
			// 
			this.textBoxDevAddr.AccessibleDescription = null;
			this.textBoxDevAddr.AccessibleName = null;
			resources.ApplyResources(this.textBoxDevAddr, "textBoxDevAddr");
			this.textBoxDevAddr.BackgroundImage = null;
			this.textBoxDevAddr.Font = null;
			this.textBoxDevAddr.Name = "textBoxDevAddr";
			this.textBoxDevAddr.ReadOnly = true;
			this.textBoxDevAddr.TabStop = false;
			this.toolTip1.SetToolTip(this.textBoxDevAddr, resources.GetString("textBoxDevAddr.ToolTip"));
			// 
			// textBoxModelName
			// 
			this.textBoxModelName.AccessibleDescription = null;
			this.textBoxModelName.AccessibleName = null;
			resources.ApplyResources(this.textBoxModelName, "textBoxModelName");
			this.textBoxModelName.BackgroundImage = null;
			this.textBoxModelName.Font = null;
			this.textBoxModelName.Name = "textBoxModelName";
			this.textBoxModelName.ReadOnly = true;
			this.textBoxModelName.TabStop = false;
			this.toolTip1.SetToolTip(this.textBoxModelName, resources.GetString("textBoxModelName.ToolTip"));
			// 
			// textBoxRegistName
			// 
			this.textBoxRegistName.AccessibleDescription = null;
			this.textBoxRegistName.AccessibleName = null;
			resources.ApplyResources(this.textBoxRegistName, "textBoxRegistName");
			this.textBoxRegistName.BackgroundImage = null;
			this.textBoxRegistName.Font = null;
			this.textBoxRegistName.Name = "textBoxRegistName";
			this.textBoxRegistName.ReadOnly = true;
			this.textBoxRegistName.TabStop = false;
			this.toolTip1.SetToolTip(this.textBoxRegistName, resources.GetString("textBoxRegistName.ToolTip"));
			// 
			// labelPass
			// 
			this.labelPass.AccessibleDescription = null;
			this.labelPass.AccessibleName = null;
			resources.ApplyResources(this.labelPass, "labelPass");
			this.labelPass.Font = null;
			this.labelPass.Name = "labelPass";
			this.toolTip1.SetToolTip(this.labelPass, resources.GetString("labelPass.ToolTip"));
			// 
			// labelDevName
			// 
			this.labelDevName.AccessibleDescription = null;
			this.labelDevName.AccessibleName = null;
			resources.ApplyResources(this.labelDevName, "labelDevName");
			this.labelDevName.Font = null;
			this.labelDevName.Name = "labelDevName";
			this.toolTip1.SetToolTip(this.labelDevName, resources.GetString("labelDevName.ToolTip"));
			// 
			// labelDevAddr
			// 
			this.labelDevAddr.AccessibleDescription = null;
			this.labelDevAddr.AccessibleName = null;
			resources.ApplyResources(this.labelDevAddr, "labelDevAddr");
			this.labelDevAddr.Font = null;
			this.labelDevAddr.Name = "labelDevAddr";
			this.toolTip1.SetToolTip(this.labelDevAddr, resources.GetString("labelDevAddr.ToolTip"));
			// 
			// labelModelName
			// 
			this.labelModelName.AccessibleDescription = null;
			this.labelModelName.AccessibleName = null;
			resources.ApplyResources(this.labelModelName, "labelModelName");
			this.labelModelName.Font = null;
			this.labelModelName.Name = "labelModelName";
			this.toolTip1.SetToolTip(this.labelModelName, resources.GetString("labelModelName.ToolTip"));
			// 
			// labelRegistName
			// 
			this.labelRegistName.AccessibleDescription = null;
			this.labelRegistName.AccessibleName = null;
			resources.ApplyResources(this.labelRegistName, "labelRegistName");
			this.labelRegistName.Font = null;
			this.labelRegistName.Name = "labelRegistName";
			this.toolTip1.SetToolTip(this.labelRegistName, resources.GetString("labelRegistName.ToolTip"));
			// 
			// labelInstruction
			// 
			this.labelInstruction.AccessibleDescription = null;
			this.labelInstruction.AccessibleName = null;
			resources.ApplyResources(this.labelInstruction, "labelInstruction");
			this.labelInstruction.Font = null;
			this.labelInstruction.Name = "labelInstruction";
			this.toolTip1.SetToolTip(this.labelInstruction, resources.GetString("labelInstruction.ToolTip"));
			// 
			// textBoxPassCheck
			// 
			this.textBoxPassCheck.AccessibleDescription = null;
			this.textBoxPassCheck.AccessibleName = null;
			resources.ApplyResources(this.textBoxPassCheck, "textBoxPassCheck");
			this.textBoxPassCheck.BackgroundImage = null;
			this.textBoxPassCheck.Font = null;
			this.textBoxPassCheck.Name = "textBoxPassCheck";
			this.toolTip1.SetToolTip(this.textBoxPassCheck, resources.GetString("textBoxPassCheck.ToolTip"));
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
			// labelPassCheck
			// 
			this.labelPassCheck.AccessibleDescription = null;
			this.labelPassCheck.AccessibleName = null;
			resources.ApplyResources(this.labelPassCheck, "labelPassCheck");
			this.labelPassCheck.Font = null;
			this.labelPassCheck.Name = "labelPassCheck";
			this.toolTip1.SetToolTip(this.labelPassCheck, resources.GetString("labelPassCheck.ToolTip"));
			// 
			// AdminPass
			// 
			this.AcceptButton = this.buttonOK;
			this.AccessibleDescription = null;
			this.AccessibleName = null;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.BackgroundImage = null;
			this.CancelButton = this.buttonCancel;
			this.Controls.Add(this.linkLabelHelp);
			this.Controls.Add(this.textBoxPassCheck);
			this.Controls.Add(this.labelPassCheck);
			this.Controls.Add(this.buttonCancel);
			this.Controls.Add(this.buttonOK);
			this.Controls.Add(this.checkBoxSavePass);
			this.Controls.Add(this.textBoxPass);
			this.Controls.Add(this.textBoxDevName);
			this.Controls.Add(this.textBoxDevAddr);
			this.Controls.Add(this.textBoxModelName);
			this.Controls.Add(this.textBoxRegistName);
			this.Controls.Add(this.labelPass);
			this.Controls.Add(this.labelDevName);
			this.Controls.Add(this.labelDevAddr);
			this.Controls.Add(this.labelModelName);
			this.Controls.Add(this.labelRegistName);
			this.Controls.Add(this.labelInstruction);
			this.Font = null;
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = null;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "AdminPass";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.toolTip1.SetToolTip(this, resources.GetString("$this.ToolTip"));
			this.Load += new System.EventHandler(this.AdminPass_Load);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.AdminPass_FormClosing);
			this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.AdminPass_HelpRequested);
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion

		/// <summary>
		/// ÅwOKÅxÉ{É^ÉìÇ™ÉNÉäÉbÉNÇ≥ÇÍÇΩÇÃÇ©ÇÇÕÇ©ÇÈÉtÉâÉO
		/// </summary>
		private bool m_bOK;
		#region AdminPass_SetInfo

		/// <summary>
		/// Call this before showing the dialog. The first four arguments fill the read-only boxes;
		/// the last three seed the editable fields and decide whether the confirmation check
		/// applies.
		/// </summary>
		public bool SetInfo(string sRegName, string sModelName, string sDevAddr, string sDevName, string sAdminPass,string sAdminPassCheck, bool bAdminPassSaved)
		{
			textBoxRegistName.Text = sRegName;
			textBoxModelName.Text = sModelName;
			textBoxDevAddr.Text = sDevAddr;
			textBoxDevName.Text = sDevName;
			textBoxPass.Text = sAdminPass;
			textBoxPassCheck.Text = sAdminPassCheck;
			checkBoxSavePass.Checked = bAdminPassSaved;
			// These lines set the confirmation controls directly because assigning Checked raises
			// CheckedChanged only when the value actually changes. Without them, the label and box
			// could keep their designer state.
			labelPassCheck.Enabled = bAdminPassSaved;
			textBoxPassCheck.Enabled = bAdminPassSaved;
			// Always returns true.
			return true;
		}
		#endregion

		#region AdminPass_GetInfo
		/// <summary>
		/// Reads the controls directly, so call it after ShowDialog returns and before the form is
		/// disposed. The confirmation text is not returned: after an OK close with saving ticked,
		/// FormClosing has already made it equal to the password.
		/// </summary>
		public bool GetInfo(ref string sAdminPass, ref bool bPassSaved)
		{
			sAdminPass = textBoxPass.Text;
			bPassSaved = checkBoxSavePass.Checked;
			return true;
		}
		#endregion

		#region AdminPass_Load
		private void AdminPass_Load(object sender, System.EventArgs e)
		{
		}
		#endregion //AdminPass_Load


		#region AdminPass_EventListen

		/// <summary>
		/// Keeps the confirmation label and box usable only while saving is requested, which
		/// matches the single case that FormClosing validates.
		/// </summary>
		private void checkBoxSavePass_CheckedChanged(object sender, System.EventArgs e)
		{
			if(checkBoxSavePass.Checked){
				labelPassCheck.Enabled = true;
				textBoxPassCheck.Enabled = true;
			}
			else{
				labelPassCheck.Enabled = false;
				textBoxPassCheck.Enabled = false;
			}
		}
		#endregion

		/// <summary>
		/// Both F1 anywhere in the dialog and the help link open the same page through
		/// LMUPlugin.ShowHtmlHelp.
		/// </summary>
		private void AdminPass_HelpRequested(object sender, System.Windows.Forms.HelpEventArgs hlpevent)
		{
			string contents = @"/files/07_Setting/01_DeviceSetup/02_Password.htm";
			LMUPlugin.ShowHtmlHelp(this, contents);
		}

		private void linkLabelHelp_LinkClicked(object sender, System.Windows.Forms.LinkLabelLinkClickedEventArgs e)
		{
			string contents = @"/files/07_Setting/01_DeviceSetup/02_Password.htm";
			LMUPlugin.ShowHtmlHelp(this, contents);
		}

		#region AdminPass_FormClosing
		private void AdminPass_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			// Only a close started by OK is checked; Cancel, Esc and the title-bar close skip
			// validation. The flag is cleared first so that, if this close is cancelled, a later
			// close by another route is not taken for OK.
			if(m_bOK){
				m_bOK = false;
				if (checkBoxSavePass.Checked)
				{
					// Plain string comparison, so case and trailing spaces count, and two empty
					// boxes pass as equal.
					if (textBoxPass.Text != textBoxPassCheck.Text)
					{
						MessageBox.Show(Message.V12_AdminPass_NotSame,
							Application.ProductName,
							MessageBoxButtons.OK,
							MessageBoxIcon.Exclamation);
						// Both boxes are emptied so the user retypes the whole pair rather than
						// fixing only one side.
						textBoxPass.Text = "";
						textBoxPassCheck.Text = "";
						textBoxPass.Focus();
						// Cancelling keeps the form open, so the caller's ShowDialog has not
						// returned yet.
						e.Cancel = true;	//îjä¸Ç≥ÇπÇ»Ç¢ÅB
					}
				}
			}
		}
		#endregion

		#region Method: AdminPass_OK

		/// <summary>
		/// ÅwOKÅxÉ{É^Éìà⁄å`ÇÃÉÅÉ\ÉbÉh
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void buttonOK_Click(object sender, System.EventArgs e)
		{
			// buttonOK also carries DialogResult.OK, which is what closes the form; this handler
			// only records that the close came from OK.
			m_bOK = true;
		}
        #endregion
    }
}
