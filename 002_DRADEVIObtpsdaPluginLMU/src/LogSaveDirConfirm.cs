/*
 * Shows, with an exclamation icon, the folder where received logs are saved, and lets the user opt
 * out of seeing it again. Both the show flag and the folder live in Settings\LogUser.ini under the
 * document folder, read and written through ProfIO. SetDocumentFolder must be called before
 * IsShowSaveDir, showing the form or closing it, because each of these builds the INI path from
 * that folder. The caller can use IsShowSaveDir to decide whether to show the dialog; closing it
 * records the opt-out.
 */
using System;
using System.Drawing;
using System.Windows.Forms;
using System.IO;

namespace DRADEVIO.bt.psda.Plugin.LMU {
    /// <summary>
    /// 保存先情報の表示確認を行うForm
    /// </summary>
    public partial class LogSaveDirConfirm : Form {
        #region 定数
        private const string m_sSectionSetup = @"Setup";
        /// <summary>
        /// Stored value 0 hides the dialog; a missing entry or any other value shows it.
        /// </summary>
        private const string m_sKeyShowLogDir = @"Setup.ShowLogDir";
        /// <summary>
        /// Saved folder path; when the entry is absent, the document folder's ReceivedLog subfolder
        /// is shown instead.
        /// </summary>
        private const string m_sKeyLogSaveDir = @"Setup.LogSaveDir";
        #endregion

        #region メンバ変数
        /// <summary>
        /// Base folder for the INI path and the default log folder; it stays null until
        /// SetDocumentFolder is called.
        /// </summary>
        private string m_sDocFolder;
        #endregion

        /// <summary>
        /// コンストラクタ
        /// </summary>
        public LogSaveDirConfirm() {
            InitializeComponent();
            // The 32x32 bitmap receives the system exclamation icon; only the Graphics is
            // disposed, because the picture box keeps using the bitmap.
            Bitmap bmp =new Bitmap(32, 32);
            using (Graphics g = Graphics.FromImage(bmp)) {
                g.DrawIcon(SystemIcons.Exclamation, 0, 0);
            }
            pictureBoxIcon.Image = bmp;
        }
        /// <summary>
        /// ドキュメントフォルダ設定
        /// </summary>
        /// <param name="sDocumentFolder">ドキュメントフォルダ</param>
        public void SetDocumentFolder(string sDocumentFolder) {
            m_sDocFolder = sDocumentFolder;
        }
        /// <summary>
        /// 保存先情報の表示の要否を取得する.
        /// </summary>
        /// <returns>true:表示する、false:表示しない</returns>
        public bool IsShowSaveDir() {
            // Each method sets the file name again before its own ProfIO calls, so the file is
            // always chosen right before it is read.
            ProfIO.SetFileName(Path.Combine(m_sDocFolder, @"Settings\LogUser.ini")); 

            bool bShow=false;
            int nValue = 0;
            // A missing entry counts as "show", so a fresh install shows the dialog; a stored 1
            // shows it and a stored 0 hides it.
            if (!ProfIO.Read(m_sSectionSetup, m_sKeyShowLogDir, ref nValue)) {
                // エントリーが見つからない
                bShow = true; // true:表示
            }
            else {
                bShow = (nValue == 0 ? false : true);
            }
            return bShow;
        }

        /// <summary>
        /// 終了時：選択状態を記録する
        /// </summary>
        private void ConfirmLogSaveDir_FormClosing(object sender, FormClosingEventArgs e) {
            ProfIO.SetFileName(Path.Combine(m_sDocFolder, @"Settings\LogUser.ini")); 

            // 「表示しない」がチェックされていたら、設定ファイルに記録する
            if (checkBoxShowSaveDir.Checked) {
                // Nothing is written when the box is unchecked, so an earlier stored 0 stays in
                // place.
                ProfIO.Write(m_sSectionSetup, m_sKeyShowLogDir, 0); // 常に表示しない
            }
        }

        /// <summary>
        /// 画面表示完了後
        /// </summary>
        private void LogSaveDirConfirm_Shown(object sender, EventArgs e) {
            ProfIO.SetFileName(Path.Combine(m_sDocFolder, @"Settings\LogUser.ini")); 
            // 設定ファイルから保存先PATHを取得する
            string sLogSaveDir = null;
            // With no stored path and a document folder of C:\Docs, the dialog shows
            // C:\Docs\ReceivedLog.
            if (!ProfIO.Read(m_sSectionSetup, m_sKeyLogSaveDir, ref sLogSaveDir)) {
                sLogSaveDir = Path.Combine(m_sDocFolder,"ReceivedLog");
            }
            // 保存先を表示する
            textBoxLogSaveDir.Text = sLogSaveDir;
        }
        /// <summary>
        /// ロード時
        /// </summary>
        private void LogSaveDirConfirm_Load(object sender, EventArgs e) {
            Utility.InitFormStyle(this);
        }
    }
}
