/*
 * Option dialog for the percentage of log storage at which a warning is raised, with a slider and
 * a number box that always show the same value. The caller sets Ratio before showing the dialog
 * and reads it back after OK. Both help routes open the same page.
 */
using System;
using System.Windows.Forms;

namespace DRADEVIO.bt.psda.Plugin.LMU {
    /// <summary>
    /// [オプション] ログデータ自動エクスポート
    /// </summary>
    public partial class OptionLogMaxExport : Form {
        #region コンストラクタ
        /// <summary>
        /// コンストラクタ
        /// </summary>
        public OptionLogMaxExport() {
            InitializeComponent();
        }
        #endregion

        #region プロパティ
        /// <summary>
        /// 警告を出力するログ保存容量の割合
        /// </summary>
        public int Ratio {
            get { return (int)numericUpDownRatio.Value; }
            // Both controls are written directly, and the number box's ValueChanged then writes
            // the same value to the slider again. Values below 10 are outside both controls'
            // ranges.
            set { numericUpDownRatio.Value = value; trackBarRatio.Value = value; }
        }
        #endregion
        
        #region イベントハンドラ
        private void OptionLogMaxExport_Load(object sender, EventArgs e) {
            Utility.InitFormStyle(this);
        }
        /// <summary>
        /// 割合が変更された場合
        /// </summary>
        private void trackBarRatio_Scroll(object sender, EventArgs e) {
            // This assignment raises ValueChanged, which copies the value back to the slider; that
            // does not raise Scroll again, so the two handlers do not loop.
            numericUpDownRatio.Value = trackBarRatio.Value;
        }
        private void numericUpDownRatio_ValueChanged(object sender, EventArgs e) {
            trackBarRatio.Value = (int)numericUpDownRatio.Value;
        }
        
        /// <summary>
        /// [それ以外の説明] DRADEVIO My Web Connection [Log Management Utility] ヘルプを表示する
        /// </summary>
        private void linkLabelHelp_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e) {
            string sFile = "/files/07_Setting/02_Option/05_Detail-Export.htm";
            LMUPlugin.ShowHtmlHelp(this, sFile);
        }
        /// <summary>
        /// ヘルプ要求時
        /// </summary>
        private void OptionLogMaxExport_HelpRequested(object sender, HelpEventArgs hlpevent) {
            string sFile = "/files/07_Setting/02_Option/05_Detail-Export.htm";
            LMUPlugin.ShowHtmlHelp(this, sFile);
        }
        #endregion
    }
}
