/*
 * A modal Windows Forms dialog shows read-only device registration details and collects a login
 * name, a password and a save-password choice. The caller fills the boxes with SetInfo, shows the
 * form, then reads the entries back with GetInfo. Clicking OK raises a flag that FormClosing
 * consumes: when saving is chosen, the password must match its confirmation, or the close is
 * cancelled and both boxes are cleared. The save checkbox enables or disables the confirmation
 * field, and both F1 and the help link open the same help page.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Windows.Forms;

using DRADEVIO.bt.psda.Plugin.LMU;


namespace DRADEVIO.bt.psda.Plugin.LMU
{
	//']'v = 12.0 (OpenAPIF)
	/// <summary>
	/// OpenAPIAuth の概要の説明です。
	/// </summary>
	public class OpenAPIAuth : System.Windows.Forms.Form
	{
		/// <summary>
		/// Set only by the OK button's Click handler. FormClosing checks and resets it, so closing
		/// by Cancel, Escape or the title bar skips the password comparison.
		/// </summary>
		private bool m_bOK;

		/// <summary>
		/// Owns toolTip1, which is disposed through this container in Dispose.
		/// </summary>
		private System.ComponentModel.IContainer components;
		private System.Windows.Forms.Label labelInstruction;
		private System.Windows.Forms.Label labelRegistName;
		private System.Windows.Forms.Label labelModelName;
		private System.Windows.Forms.Label labelDevAddr;
		private System.Windows.Forms.Label labelDevName;
		private System.Windows.Forms.Label labelLoginName;
		private System.Windows.Forms.Label labelPass;
		private System.Windows.Forms.TextBox textBoxRegistName;
		private System.Windows.Forms.TextBox textBoxModelName;
		private System.Windows.Forms.TextBox textBoxDevAddr;
		private System.Windows.Forms.TextBox textBoxDevName;
		private System.Windows.Forms.TextBox textBoxLoginName;
		private System.Windows.Forms.TextBox textBoxPass;
		private System.Windows.Forms.CheckBox checkBoxSavePass;
		private System.Windows.Forms.Button buttonOK;
		private System.Windows.Forms.Button buttonCancel;
		private System.Windows.Forms.ToolTip toolTip1;
		private System.Windows.Forms.TextBox textBoxPassCheck;
		private System.Windows.Forms.Label labelPassCheck;
		private System.Windows.Forms.LinkLabel linkLabelHelp;//']'v = 13.0

		/// <summary>
		/// Runs when the form is first shown and replaces the resource texts applied in
		/// InitializeComponent with Message strings.
		/// </summary>
		private void OpenAPIAuth_Load(object sender, System.EventArgs e)
		{
			//']'v = 12.0 (OpenAPIF)
			this.Text = Message.V12_OpenAPIAuth_OwnGen_Title;
			this.labelInstruction.Text = Message.V12_OpenAPIAuth_OwnGen_Inst;
			this.checkBoxSavePass.Text = Message.V12_OpenAPIAuth_OwnGen_Save;
			this.labelLoginName.Text = Message.V12_OpenAPIAuth_OwnGen_LoginName;
			this.labelPass.Text = Message.V12_OpenAPIAuth_OwnGen_Pass;
			this.labelPassCheck.Text = Message.V12_OpenAPIAuth_OwnGen_Pass_Check;//']'v = 13.4
			this.toolTip1.SetToolTip(this.checkBoxSavePass, Message.V12_OpenAPIAuth_OwnGen_Save_ToolTip);
			this.toolTip1.SetToolTip(this.textBoxLoginName, Message.V12_OpenAPIAuth_OwnGen_LoginName_ToolTip);
			this.toolTip1.SetToolTip(this.textBoxPass, Message.V12_OpenAPIAuth_OwnGen_Pass_ToolTip);
			this.toolTip1.SetToolTip(this.textBoxPassCheck, Message.V12_OpenAPIAuth_OwnGen_Pass_Check_ToolTip);//']'v = 13.4
		}

		/// <summary>
		/// コンストラクタ
		/// </summary>
		public OpenAPIAuth()
		{
			//
			// Windows フォーム デザイナ サポートに必要です。
			//
			InitializeComponent();
		}

		/// <summary>
		/// 画面入力要求についてアカウント情報指定・デバイス情報指定をする。
		/// </summary>
		/// <param name="sRegName">登録名称</param>
		/// <param name="sModelName">モデル名称</param>
		/// <param name="sDevAddr">装置アドレス</param>
		/// <param name="sDevName">装置名称</param>
		/// <param name="sOpenAPILoginName">ログイン名</param>
		/// <param name="sOpenAPIPass">パスワード</param>
		/// <param name="sOpenAPIPassCheck">パスワード確認</param>
		/// <param name="bOpenAPIPassSaved">パスワード保存</param>
		/// <returns></returns>
		//']'v = 12.0 (OpenAPIF)
		public bool SetInfo(string sRegName, string sModelName, string sDevAddr,
			string sDevName, string sOpenAPILoginName, string sOpenAPIPass, string sOpenAPIPassCheck, bool bOpenAPIPassSaved)//']'v = 13.4 (Add "sOpenAPIPassCheck")
		{
			// Registration name, model, address and device name go into read-only boxes that have
			// no tab stop, so they are display-only.
			this.textBoxRegistName.Text = sRegName;
			this.textBoxModelName.Text = sModelName;
			this.textBoxDevAddr.Text = sDevAddr;
			this.textBoxDevName.Text = sDevName;
			this.textBoxLoginName.Text = sOpenAPILoginName;
			this.textBoxPass.Text = sOpenAPIPass;
			this.textBoxPassCheck.Text = sOpenAPIPassCheck;//']'v = 13.4
			this.checkBoxSavePass.Checked = bOpenAPIPassSaved;

			// Assigning Checked raises CheckedChanged only when the value actually changes.
			// Setting Enabled here as well keeps the confirmation field in step even when the box
			// already held that value.
			this.labelPassCheck.Enabled = bOpenAPIPassSaved;//']'v = 13.4
			this.textBoxPassCheck.Enabled = bOpenAPIPassSaved;//']'v = 13.4

			// Always returns true; there is no failure path.
			return true;
		}

		/// <summary>
		/// 画面入力要求で指定した【ログイン名】と【パスワード】と【OpenAPIパスワード保存】を取得する。
		/// </summary>
		/// <param name="sOpenAPILoginName">ログイン名</param>
		/// <param name="sOpenAPIPass">パスワード</param>
		/// <param name="bOpenAPIPassSaved">OpenAPIパスワード保存</param>
		/// <returns></returns>
		//']'v = 12.0 (OpenAPIF)
		public bool GetInfo(ref string sOpenAPILoginName, ref string sOpenAPIPass, ref bool bOpenAPIPassSaved)
		{
			// Reads whatever the boxes hold, regardless of how the dialog closed. The confirmation
			// text is not returned.
			sOpenAPILoginName = this.textBoxLoginName.Text;
			sOpenAPIPass = this.textBoxPass.Text;
			bOpenAPIPassSaved = this.checkBoxSavePass.Checked;

			return true;
		}

		//']'v = 13.4
		private void checkBoxSavePass_CheckedChanged(object sender, System.EventArgs e)
		{
			// Confirmation is only needed when the password is to be saved, so its label and box
			// follow the checkbox state.
			if( this.checkBoxSavePass.Checked )
			{
				this.labelPassCheck.Enabled = true;
				this.textBoxPassCheck.Enabled = true;
			}
			else
			{
				this.labelPassCheck.Enabled = false;
				this.textBoxPassCheck.Enabled = false;
			}
		}

		//ターゲットに受けたヘルプ要求に対応する(F1キー押下)
		//']'v = 12.5
		private void OpenAPIAuth_HelpRequested(object sender, System.Windows.Forms.HelpEventArgs hlpevent)
		{
			//']'v = 13.0 file name
			string sHtmlFileName = @"/files/07_Setting/01_DeviceSetup/03_CommSetting.htm";
			// Opens the same page as the help link, so F1 and a link click behave alike.
			LMUPlugin.ShowHtmlHelp(this, sHtmlFileName);
		}

		//'e' v = 13.0 リンクラベルがクリックされた際にヘルプを表示させる(F1キー押下 相当)
		private void linkLabelHelp_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
		{
			// 通信設定ヘルプを開く
			//']'v = 13.0 file name
			string sHtmlFileName = @"/files/07_Setting/01_DeviceSetup/03_CommSetting.htm";
			LMUPlugin.ShowHtmlHelp(this, sHtmlFileName);
		}
     
		//'e' v = 13.0 (OK)
		private void OpenAPIAuth_FormClosing(object sender, System.Windows.Forms.FormClosingEventArgs e)
		{
			// The OK button's Click handler sets the flag before the close triggered by its
			// DialogResult reaches this handler.
			if (this.m_bOK == true)
			{
				// Cleared first, so a rejected attempt does not carry over and a later Cancel
				// closes without the check.
				this.m_bOK = false;

				//'e' v = 13.4 (パス確認機能付き)
				//パスワード保存チェックされているも、比較文字列の内容が一致しなければ、エラーとする。
				if (this.checkBoxSavePass.Checked == true && this.textBoxPass.Text != this.textBoxPassCheck.Text)
				{
					// Example: with saving checked, "abc" against "abd" shows the warning, empties
					// both boxes and refocuses the password. With saving unchecked, the mismatch
					// is ignored and the dialog closes.
					MessageBox.Show(Message.V12_OpenAPIAuth_NotSame, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Exclamation);
					this.textBoxPass.Text = "";
					this.textBoxPassCheck.Text = "";
					this.textBoxPass.Focus();
					// Cancelling the close keeps the dialog open so the user can re-enter both
					// values.
					e.Cancel = true;
				}
			}
		}

		//'e' v = 13.4 認証ダイアログOK時のフラグを立てる。
		private void buttonOK_Click(object sender, System.EventArgs e)
		{
			// Records that the close about to happen came from OK rather than from Cancel.
			this.m_bOK = true;
		}

		/// <summary>
		/// 使用されているすべてのリソースをクリーンアップします。
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			// Managed components are released only on an explicit Dispose, not during
			// finalization.
			if( disposing )
			{
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		#region Windows フォーム デザイナで生成されたコード
		/// <summary>
		/// デザイナ サポートに必要なメソッドです。このメソッドの内容を
		/// コード エディタで変更しないでください。
		/// </summary>
		private void InitializeComponent()
		{
			this.components = new System.ComponentModel.Container();
			System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(OpenAPIAuth));
			this.labelInstruction = new System.Windows.Forms.Label();
			this.labelRegistName = new System.Windows.Forms.Label();
			this.labelModelName = new System.Windows.Forms.Label();
			this.labelDevAddr = new System.Windows.Forms.Label();
			this.labelDevName = new System.Windows.Forms.Label();
			this.labelLoginName = new System.Windows.Forms.Label();
			this.labelPass = new System.Windows.Forms.Label();
			this.textBoxRegistName = new System.Windows.Forms.TextBox();
			this.textBoxModelName = new System.Windows.Forms.TextBox();
			this.textBoxDevAddr = new System.Windows.Forms.TextBox();
			this.textBoxDevName = new System.Windows.Forms.TextBox();
			this.textBoxLoginName = new System.Windows.Forms.TextBox();
			this.textBoxPass = new System.Windows.Forms.TextBox();
			this.checkBoxSavePass = new System.Windows.Forms.CheckBox();
			this.buttonOK = new System.Windows.Forms.Button();
			this.buttonCancel = new System.Windows.Forms.Button();
			this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
			this.textBoxPassCheck = new System.Windows.Forms.TextBox();
			this.linkLabelHelp = new System.Windows.Forms.LinkLabel();//']'v = 13.0
			this.labelPassCheck = new System.Windows.Forms.Label();
			this.SuspendLayout();
			// 
			// labelInstruction
			// 
			resources.ApplyResources(this.labelInstruction, "labelInstruction");
			this.labelInstruction.Name = "labelInstruction";
			this.toolTip1.SetToolTip(this.labelInstruction, resources.GetString("labelInstruction.ToolTip"));
			this.labelInstruction.AccessibleDescription = null;
			this.labelInstruction.AccessibleName = null;
			this.labelInstruction.Font = null;
			// 
			// labelRegistName
			// 
			resources.ApplyResources(this.labelRegistName, "labelRegistName");
			this.labelRegistName.Name = "labelRegistName";
			this.toolTip1.SetToolTip(this.labelRegistName, resources.GetString("labelRegistName.ToolTip"));
			this.labelRegistName.AccessibleDescription = null;
			this.labelRegistName.AccessibleName = null;
			this.labelRegistName.Font = null;
			// 
			// labelModelName
			// 
			resources.ApplyResources(this.labelModelName, "labelModelName");
			this.labelModelName.Name = "labelModelName";
			this.toolTip1.SetToolTip(this.labelModelName, resources.GetString("labelModelName.ToolTip"));
			this.labelModelName.AccessibleDescription = null;
			this.labelModelName.AccessibleName = null;
			this.labelModelName.Font = null;
			// 
			// labelDevAddr
			// 
			resources.ApplyResources(this.labelDevAddr, "labelDevAddr");
			this.labelDevAddr.Name = "labelDevAddr";
			this.toolTip1.SetToolTip(this.labelDevAddr, resources.GetString("labelDevAddr.ToolTip"));
			this.labelDevAddr.AccessibleDescription = null;
			this.labelDevAddr.AccessibleName = null;
			this.labelDevAddr.Font = null;
			// 
			// labelDevName
			// 
			resources.ApplyResources(this.labelDevName, "labelDevName");
			this.labelDevName.Name = "labelDevName";
			this.toolTip1.SetToolTip(this.labelDevName, resources.GetString("labelDevName.ToolTip"));
			this.labelDevName.AccessibleDescription = null;
			this.labelDevName.AccessibleName = null;
			this.labelDevName.Font = null;
			// 
			// labelLoginName
			// 
			resources.ApplyResources(this.labelLoginName, "labelLoginName");
			this.labelLoginName.Name = "labelLoginName";
			this.toolTip1.SetToolTip(this.labelLoginName, resources.GetString("labelLoginName.ToolTip"));
			this.labelLoginName.AccessibleDescription = null;
			this.labelLoginName.AccessibleName = null;
			this.labelLoginName.Font = null;
			// 
			// labelPass
			// 
			resources.ApplyResources(this.labelPass, "labelPass");
			this.labelPass.Name = "labelPass";
			this.toolTip1.SetToolTip(this.labelPass, resources.GetString("labelPass.ToolTip"));
			this.labelPass.AccessibleDescription = null;
			this.labelPass.AccessibleName = null;
			this.labelPass.Font = null;
			// 
			// textBoxRegistName
			// 
			resources.ApplyResources(this.textBoxRegistName, "textBoxRegistName");
			this.textBoxRegistName.BackgroundImage = null;
			this.textBoxRegistName.Name = "textBoxRegistName";
			this.textBoxRegistName.ReadOnly = true;
			this.textBoxRegistName.TabStop = false;
			this.toolTip1.SetToolTip(this.textBoxRegistName, resources.GetString("textBoxRegistName.ToolTip"));
			this.textBoxRegistName.AccessibleDescription = null;
			this.textBoxRegistName.AccessibleName = null;
			this.textBoxRegistName.Font = null;
			// 
			// textBoxModelName
			// 
			resources.ApplyResources(this.textBoxModelName, "textBoxModelName");
			this.textBoxModelName.BackgroundImage = null;
			this.textBoxModelName.Name = "textBoxModelName";
			this.textBoxModelName.ReadOnly = true;
			this.textBoxModelName.TabStop = false;
			this.toolTip1.SetToolTip(this.textBoxModelName, resources.GetString("textBoxModelName.ToolTip"));
			this.textBoxModelName.AccessibleDescription = null;
			this.textBoxModelName.AccessibleName = null;
			this.textBoxModelName.Font = null;
			// 
			// textBoxDevAddr
			// 
			resources.ApplyResources(this.textBoxDevAddr, "textBoxDevAddr");
			this.textBoxDevAddr.BackgroundImage = null;
			this.textBoxDevAddr.Name = "textBoxDevAddr";
			this.textBoxDevAddr.ReadOnly = true;
			this.textBoxDevAddr.TabStop = false;
			this.toolTip1.SetToolTip(this.textBoxDevAddr, resources.GetString("textBoxDevAddr.ToolTip"));
			this.textBoxDevAddr.AccessibleDescription = null;
			this.textBoxDevAddr.AccessibleName = null;
			this.textBoxDevAddr.Font = null;
			// 
			// textBoxDevName
			// 
			resources.ApplyResources(this.textBoxDevName, "textBoxDevName");
			this.textBoxDevName.BackgroundImage = null;
			this.textBoxDevName.Name = "textBoxDevName";
			this.textBoxDevName.ReadOnly = true;
			this.textBoxDevName.TabStop = false;
			this.toolTip1.SetToolTip(this.textBoxDevName, resources.GetString("textBoxDevName.ToolTip"));
			this.textBoxDevName.AccessibleDescription = null;
			this.textBoxDevName.AccessibleName = null;
			this.textBoxDevName.Font = null;
			// 
			// textBoxLoginName
			// 
			resources.ApplyResources(this.textBoxLoginName, "textBoxLoginName");
			this.textBoxLoginName.BackgroundImage = null;
			this.textBoxLoginName.Name = "textBoxLoginName";
			this.toolTip1.SetToolTip(this.textBoxLoginName, resources.GetString("textBoxLoginName.ToolTip"));
			this.textBoxLoginName.AccessibleDescription = null;
			this.textBoxLoginName.AccessibleName = null;
			this.textBoxLoginName.Font = null;
			// 
			// textBoxPass
			// 
			resources.ApplyResources(this.textBoxPass, "textBoxPass");
			this.textBoxPass.BackgroundImage = null;
			this.textBoxPass.Name = "textBoxPass";
			this.toolTip1.SetToolTip(this.textBoxPass, resources.GetString("textBoxPass.ToolTip"));
			this.textBoxPass.AccessibleDescription = null;
			this.textBoxPass.AccessibleName = null;
			this.textBoxPass.Font = null;
			// 
			// checkBoxSavePass
			// 
			resources.ApplyResources(this.checkBoxSavePass, "checkBoxSavePass");
			this.checkBoxSavePass.BackgroundImage = null;
			this.checkBoxSavePass.Name = "checkBoxSavePass";
			this.toolTip1.SetToolTip(this.checkBoxSavePass, resources.GetString("checkBoxSavePass.ToolTip"));
			this.checkBoxSavePass.UseVisualStyleBackColor = true;
			this.checkBoxSavePass.AccessibleDescription = null;
			this.checkBoxSavePass.AccessibleName = null;
			this.checkBoxSavePass.Font = null;
			//'e' v = 13.4 (パスワード確認欄の有効・無効を切り替える)
			this.checkBoxSavePass.CheckedChanged += new System.EventHandler(this.checkBoxSavePass_CheckedChanged);
			// 
			// buttonOK
			// 
			resources.ApplyResources(this.buttonOK, "buttonOK");
			this.buttonOK.BackgroundImage = null;
			this.buttonOK.DialogResult = System.Windows.Forms.DialogResult.OK;
			this.buttonOK.Name = "buttonOK";
			this.toolTip1.SetToolTip(this.buttonOK, resources.GetString("buttonOK.ToolTip"));
			this.buttonOK.UseVisualStyleBackColor = true;
			//'e' v = 13.4 (認証ダイアログをOKで閉じたときにフラグを立てる)
			this.buttonOK.Click += new System.EventHandler(this.buttonOK_Click);
			this.buttonOK.AccessibleDescription = null;
			this.buttonOK.AccessibleName = null;
			this.buttonOK.Font = null;
			// 
			// buttonCancel
			// 
			resources.ApplyResources(this.buttonCancel, "buttonCancel");
			this.buttonCancel.BackgroundImage = null;
			this.buttonCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
			this.buttonCancel.Name = "buttonCancel";
			this.toolTip1.SetToolTip(this.buttonCancel, resources.GetString("buttonCancel.ToolTip"));
			this.buttonCancel.UseVisualStyleBackColor = true;
			this.buttonCancel.AccessibleDescription = null;
			this.buttonCancel.AccessibleName = null;
			this.buttonCancel.Font = null;
			// 
			// textBoxPassCheck
			// 
			resources.ApplyResources(this.textBoxPassCheck, "textBoxPassCheck");
			this.textBoxPassCheck.BackgroundImage = null;
			this.textBoxPassCheck.Name = "textBoxPassCheck";
			this.toolTip1.SetToolTip(this.textBoxPassCheck, resources.GetString("textBoxPassCheck.ToolTip"));
			this.textBoxPassCheck.AccessibleDescription = null;
			this.textBoxPassCheck.AccessibleName = null;
			this.textBoxPassCheck.Font = null;
			// 
			// linkLabelHelp
			// 
			resources.ApplyResources(this.linkLabelHelp, "linkLabelHelp");
			this.linkLabelHelp.Name = "linkLabelHelp";
			this.linkLabelHelp.TabStop = true;
			this.toolTip1.SetToolTip(this.linkLabelHelp, resources.GetString("linkLabelHelp.ToolTip"));
			this.linkLabelHelp.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLabelHelp_LinkClicked);
			this.linkLabelHelp.AccessibleDescription = null;
			this.linkLabelHelp.AccessibleName = null;
			this.linkLabelHelp.Font = null;
			// 
			// labelPassCheck
			// 
			resources.ApplyResources(this.labelPassCheck, "labelPassCheck");
			this.labelPassCheck.Name = "labelPassCheck";
			this.toolTip1.SetToolTip(this.labelPassCheck, resources.GetString("labelPassCheck.ToolTip"));
			this.labelPassCheck.AccessibleDescription = null;
			this.labelPassCheck.AccessibleName = null;
			this.labelPassCheck.Font = null;
			// 
			// OpenAPIAuth
			// 
			this.AcceptButton = this.buttonOK;
			this.AccessibleDescription = null;
			this.AccessibleName = null;
			resources.ApplyResources(this, "$this");
			this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
			this.CancelButton = this.buttonCancel;
			this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
			this.Icon = null;
			this.MaximizeBox = false;
			this.MinimizeBox = false;
			this.Name = "OpenAPIAuth";
			this.ShowIcon = false;
			this.ShowInTaskbar = false;
			this.BackgroundImage = null;
			this.toolTip1.SetToolTip(this, resources.GetString("$this.ToolTip"));
			this.Load += new System.EventHandler(this.OpenAPIAuth_Load);
			//']'v = 12.5
			this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.OpenAPIAuth_HelpRequested);
			this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.OpenAPIAuth_FormClosing);//'e' v = 13.0
			this.Controls.Add(this.linkLabelHelp);//']'v = 13.0
			this.Controls.Add(this.textBoxPassCheck);//']'v = 13.4
			this.Controls.Add(this.labelPassCheck);//']'v = 13.4
			this.Controls.Add(this.buttonCancel);
			this.Controls.Add(this.buttonOK);
			this.Controls.Add(this.checkBoxSavePass);
			this.Controls.Add(this.textBoxPass);
			this.Controls.Add(this.textBoxLoginName);
			this.Controls.Add(this.textBoxDevName);
			this.Controls.Add(this.textBoxDevAddr);
			this.Controls.Add(this.textBoxModelName);
			this.Controls.Add(this.textBoxRegistName);
			this.Controls.Add(this.labelPass);
			this.Controls.Add(this.labelLoginName);
			this.Controls.Add(this.labelDevName);
			this.Controls.Add(this.labelDevAddr);
			this.Controls.Add(this.labelModelName);
			this.Controls.Add(this.labelRegistName);
			this.Controls.Add(this.labelInstruction);
			this.Font = null;
			this.ResumeLayout(false);
			this.PerformLayout();

		}
		#endregion
	}
}
