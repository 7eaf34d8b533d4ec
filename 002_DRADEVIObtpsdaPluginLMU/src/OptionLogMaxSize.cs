/*
 * Option dialog for the largest log size kept per device, shown in steps of 0.1 and returned as an
 * integer 1000 times larger. The number box (0.1 to 10.0) and the slider (1 to 100, in tenths)
 * mirror each other. A label shows the size multiplied by DeviceCount, so DeviceCount must be set
 * before MaxSize for that label to be right on opening.
 */
using System;
using System.Windows.Forms;

namespace DRADEVIO.bt.psda.Plugin.LMU {
    /// <summary>
    /// [オプション]ログ保留最大サイズ
    /// </summary>
    public partial class OptionLogMaxSize : Form {
        /// <summary>
        /// Used only to multiply the size shown in the total label.
        /// </summary>
        private int m_nDeviceCount;

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public OptionLogMaxSize() {
            InitializeComponent();
        }
        private void OptionLogMaxSize_Load(object sender, EventArgs e) {
            Utility.InitFormStyle(this);
        }
        /// <summary>
        /// デバイス数 
        /// </summary>
        public int DeviceCount {
            get { return m_nDeviceCount; }
            set { m_nDeviceCount = value; }
        }
        /// <summary>
        /// デバイス当りの最大サイズ（単位MB)
        /// </summary>
        public int MaxSize {
            get{
                // A box value of 2.5 gives 2500; the cast drops any fraction left after
                // multiplying.
                return (int)(numericUpDownMaxLogSize.Value * 1000);
            }
            set{
                // Example: 2500 becomes 2.5 and the slider becomes 25; with DeviceCount 4 the
                // label reads 10.0. Values under 100 fall below the box minimum of 0.1.
                numericUpDownMaxLogSize.Value = (decimal)value / 1000;
                decimal dVal = numericUpDownMaxLogSize.Value;
                trackBarMaxLogSize.Value = (int)(numericUpDownMaxLogSize.Value * 10);
                string sValue = string.Format("{0:f1}", dVal * DeviceCount);
                labelTotalSize.Text = sValue;
            }
        }
        /// <summary>
        /// ヘルプ要求時
        /// </summary>
        private void OptionLogMaxSize_HelpRequested(object sender, HelpEventArgs hlpevent) {
            string sFile = "/files/07_Setting/02_Option/04_Detail-LogSize.htm";
            LMUPlugin.ShowHtmlHelp(this, sFile);
        }
        private void trackBarMaxLogSize_Scroll(object sender, EventArgs e) {
            // Slider 37 becomes 3.7. Setting the box raises ValueChanged, which sets the slider
            // and label to the same values.
            decimal dSize = (decimal)trackBarMaxLogSize.Value / 10;
            numericUpDownMaxLogSize.Value = dSize;

            string sValue = string.Format("{0:f1}", dSize * DeviceCount);
            labelTotalSize.Text = sValue;
        }
        /// <summary>
        /// 最大サイズが変更された場合
        /// </summary>
        private void numericUpDownMaxLogSize_ValueChanged(object sender, EventArgs e) {
            decimal dVal = numericUpDownMaxLogSize.Value;
            // Multiplied by 10 and truncated, so 3.7 gives 37.
            trackBarMaxLogSize.Value = (int)(dVal * 10);


            string sValue = string.Format("{0:f1}", dVal * DeviceCount);
            labelTotalSize.Text = sValue;
        }
        /// <summary>
        /// [確認] DRADEVIO My Web Connection [Log Management Utility] ヘルプを開く
        /// </summary>
        private void linkLabelHelp_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e) {
            string sFile = "/files/07_Setting/02_Option/04_Detail-LogSize.htm";
            LMUPlugin.ShowHtmlHelp(this, sFile);
        }
    }
}
