/*
 * A fixed dialog with a progress bar and a label, moved forward from the caller's own thread.
 * SetPos jumps to a value. MoveSmooth steps one unit at a time up to a target kept in m_nMax,
 * calling Refresh after each change so the bar repaints while the caller keeps its thread busy. On
 * Load the dialog resets the bar to zero and centres itself over its Owner.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
    /// <summary>
    /// 処理中経過表示ダイアログクラス
    /// </summary>
	public class Progress : System.Windows.Forms.Form
	{
        /// <summary>
        /// Target for MoveSmooth. Until SetMoveMax or MoveSmooth(int) sets it, it is 0, so
        /// MoveSmooth() leaves the bar where it is.
        /// </summary>
        private int m_nMax = 0;

		/// <summary>
		/// Required designer variable.
		/// </summary>
		private System.ComponentModel.Container components = null;
        private System.Windows.Forms.ProgressBar progressBar;
        private System.Windows.Forms.Label labelAccess;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public Progress()
		{
			//
			// Required for Windows Form Designer support
			//
			InitializeComponent();
		}

        /// <summary>
        /// 現在プログレスバーの位置を代入
        /// </summary>
        /// <param name="nPos">プログレスバーの表示位置</param>
        /// <returns>成功</returns>
        public bool SetPos(int nPos)
        {
            // Out-of-range positions are refused without touching the bar. With a range of 0 to
            // 100, SetPos(101) returns false and the value stays as it was.
            if (nPos < progressBar.Minimum || progressBar.Maximum < nPos)
            {
                return false;
            }
            progressBar.Value = nPos;
            progressBar.Refresh();

            return true;
        }

        /// <summary>
        /// 現在プログレスバーの位置を取得
        /// </summary>
        /// <returns>プログレスバーの表示位置</returns>
        public int GetPos()
        {
            return progressBar.Value;
        }

        /// <summary>
        /// 現在の位置からプログレスバーの最大位置まで滑らかに移動する
        /// </summary>
        /// <returns></returns>
        public bool MoveSmooth()
        {
            int pos = progressBar.Value;
            // Step is 1, so moving from 40 to 100 takes 60 steps, each one repainted. The calling
            // thread is blocked until the loop ends. The bar stops at its Maximum, and so does
            // the loop.
            while (pos < m_nMax && pos < progressBar.Maximum)
            {
                progressBar.PerformStep();
                progressBar.Refresh();
                pos = progressBar.Value;
            }
            return true;
        }

        /// <summary>
        /// 現在の位置から指定位置まで滑らかに移動する
        /// </summary>
        /// <param name="nMax">移動位置</param>
        /// <returns></returns>
        public bool MoveSmooth(int nMax)
        {
            // The target is kept after the move, so later MoveSmooth() calls keep aiming at it. A
            // target at or below the current value moves nothing.
            m_nMax = nMax;
            return MoveSmooth();
        }

        /// <summary>
        /// プログレスバーの最大値を変更する
        /// </summary>
        /// <param name="nMax"></param>
        /// <returns></returns>
        public bool SetMoveMax(int nMax)
        {
            // Sets the target without moving the bar; the next MoveSmooth() call moves to it.
            m_nMax = nMax;
            return true;
        }

        /// <summary>
        /// 画面描画前の処理
        /// </summary>
        /// <param name="sender">オブジェクト</param>
        /// <param name="e">EventArgs</param>
        private void Progress_Load(object sender, System.EventArgs e)
        {
            progressBar.Value = 0;
            progressBar.Refresh();
            // Needs an Owner, or Load throws. For example, an owner at (100, 50) sized 800×600 and
            // a dialog sized 300×100 give X = 100 + 250 = 350 and Y = 50 + 250 = 300.
            this.Location = new Point(this.Owner.Location.X + (this.Owner.Width - this.Width) / 2,
                this.Owner.Location.Y + (this.Owner.Height - this.Height) / 2);
        }

        /// <summary>
        /// 対象のFormがヘルプを要求した
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="hlpevent"></param>
        private void Progress_HelpRequested(object sender, System.Windows.Forms.HelpEventArgs hlpevent)
        {

        }

        private void Progress_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // KeyPreview lets the form see the keystroke before its child controls do. This marks
            // Alt+F4 as handled, and with ControlBox off the dialog has no close button.
            if (e.Alt && e.KeyCode == Keys.F4)
            {
                e.Handled = true;
            }
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Progress));
            this.progressBar = new System.Windows.Forms.ProgressBar();
            this.labelAccess = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // progressBar
            this.progressBar.AccessibleDescription = null;
            this.progressBar.AccessibleName = null;
            resources.ApplyResources(this.progressBar, "progressBar");
            this.progressBar.BackgroundImage = null;
            this.progressBar.Font = null;
            this.progressBar.Name = "progressBar";
            this.progressBar.Step = 1;
            // labelAccess
            this.labelAccess.AccessibleDescription = null;
            this.labelAccess.AccessibleName = null;
            resources.ApplyResources(this.labelAccess, "labelAccess");
            this.labelAccess.Font = null;
            this.labelAccess.Name = "labelAccess";
            // Progress
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.ControlBox = false;
            this.Controls.Add(this.labelAccess);
            this.Controls.Add(this.progressBar);
            this.Font = null;
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = null;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "Progress";
            this.ShowIcon = false;
            this.ShowInTaskbar = false;
            this.Load += new System.EventHandler(this.Progress_Load);
            this.HelpRequested += new System.Windows.Forms.HelpEventHandler(this.Progress_HelpRequested);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.Progress_KeyDown);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
    }
}
