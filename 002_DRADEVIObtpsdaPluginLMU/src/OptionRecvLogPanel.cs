/*
 * Lets the user view and change two folders, one for received-data logs and one for job logs, plus
 * a check box stored as the ShowLogDir key, all kept in Settings\LogUser.ini under the host's
 * document folder. SetParent must run first: it keeps the LMUOption and the document folder,
 * points the static ProfIO at the ini file and fills the controls, falling back to defaults when a
 * key is missing or empty. The two browse buttons change only the text boxes, and only after the
 * chosen folder passes drive and access checks. Nothing reaches the file until
 * DoSaveSettingsToFile sets the ini path again, because ProfIO's path is process-wide, and writes
 * all three values back.
 */
using System;
using System.Windows.Forms;
using System.IO;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
    /// <summary>
    /// 受信データログオプション画面クラス
    /// </summary>
    public partial class OptionRecvLogPanel : UserControl, ILMUOptionPannel
    {
        /// <summary>
        /// Every key lives in the [Setup] section with a name that also carries the prefix, so the
        /// save folder is stored as the entry "Setup.LogSaveDir" inside [Setup].
        /// </summary>
        private const string m_sSectionSetup = "Setup";
        private const string m_sKeyShowLogDir = m_sSectionSetup + ".ShowLogDir";
        private const string m_sKeyLogSaveDir = m_sSectionSetup + ".LogSaveDir";
        private const string m_sKeyJobLogSaveDir = m_sSectionSetup + ".JobLogSaveDir";

        /// <summary>
        /// Set by SetParent; the receive-log browse handler dereferences it, so that button must
        /// not be used before SetParent has run.
        /// </summary>
        private LMUOption m_lmuOption = null;

        /// <summary>
        /// Root for the ini path and for both default log folders; DoSaveSettingsToFile combines it
        /// into the ini path, so SetParent must have set it.
        /// </summary>
        private string m_sDocFolder;

        /// <summary>
        ///  コンストラクタ
        /// </summary>
        public OptionRecvLogPanel()
        {
            InitializeComponent();
        }

        /// <summary>
        /// 画面初期表示時の処理
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void OptionRecvLogPanel_Load(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// ログの保存先編集ボタンのクリック
        /// </summary>
        /// <param name="sender">オブジェクト</param>
        /// <param name="e">EventArgs</param>
        private void buttonEditSaveDir_Click(object sender, EventArgs e)
        {
            // 設定値チェック
            // ジョブログDIR、受信ログDIRの検索部は、「ResultLog*」「RecvLog*」とすると、
            // ResultLogSaveDir, RecvLogSaveDir にもヒットしてしまう。
            if (LMUPlugin.IsDirectoryAccessible(textBoxLogSaveDir.Text))
            {
                //受信ログを格納しているか？
                foreach (string sDeviceKey in m_lmuOption.TargetDeviceList)
                {
                    // Each target device has its own folder under the current log location. If any
                    // of them holds a RecvLog file, the handler stops before the dialog opens, so
                    // the folder cannot be moved away from existing logs. The whole test is
                    // skipped when the current folder is not accessible.
                    string sLogSaveDir = m_lmuOption.GetInternalLogSaveDirSub(sDeviceKey);

                    if (Directory.Exists(sLogSaveDir))
                    {
                        // Only files directly in the device folder count; RecvLog files in its
                        // subfolders do not block the change.
                        string[] psFilterRecv = Directory.GetFiles(sLogSaveDir, "RecvLog*", SearchOption.TopDirectoryOnly);
                        if (0 < psFilterRecv.Length)
                        {
                            MessageBox.Show(Message.Option_RecvLog_LogExist, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information);
                            return;
                        }
                    }
                }
            }

            // The dialog opens at the current folder. Cancelling leaves the text box and the disk
            // untouched.
            FolderBrowserDialog dlg = new FolderBrowserDialog();
            dlg.Description = Message.Option_RecvLog_FolderSelect;
            dlg.SelectedPath = textBoxLogSaveDir.Text;
            dlg.ShowNewFolderButton = false;
            if (dlg.ShowDialog() != DialogResult.OK)
            {
                return;
            }

            // ドライブがFixed＋NTFSのみ
            string sPathRoot = System.IO.Path.GetPathRoot(dlg.SelectedPath);
            // The UNC test comes before DriveInfo is built because the DriveInfo constructor
            // rejects UNC names with an ArgumentException. A network share therefore gets the
            // not-fixed-drive message.
            System.Uri uriCheck = new Uri("file://" + sPathRoot);
            if (uriCheck.IsUnc)
            {
                MessageBox.Show(Message.Option_RecvLog_Not_FixedDrive, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            DriveInfo di = new DriveInfo(sPathRoot);
            // The drive type is tested first, so DriveFormat is read only for fixed drives.
            if (di.DriveType != DriveType.Fixed)
            {
                MessageBox.Show(Message.Option_RecvLog_Not_FixedDrive, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }
            // Exact, case-sensitive match: any file system other than NTFS, such as FAT32 or
            // exFAT, is refused.
            if (di.DriveFormat != "NTFS")
            {
                MessageBox.Show(Message.Option_RecvLog_Not_NTFSDrive, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            // 指定パスにアクセス可能か
            if (!LMUPlugin.IsDirectoryAccessible(dlg.SelectedPath))
            {
                MessageBox.Show(Message.Common_Folder_AccessDeny, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information);
                return;
            }

            //お片づけ
            string sOldDir = m_lmuOption.GetInternalLogSaveDirRoot();
            // The old root is removed only when no file exists anywhere beneath it, and empty
            // subfolders go with it. For example, a root holding only empty device folders is
            // deleted, while one file in any subfolder keeps the whole tree.
            if (Directory.Exists(sOldDir))
            {
                // ログ格納ファイル、フォルダが無い場合
                string[] psFiles = Directory.GetFiles(sOldDir, "*", SearchOption.AllDirectories);
                if (psFiles.Length == 0)
                {
                    //お片づけ
                    Directory.Delete(sOldDir, true);
                }
            }

            // Only the text box changes here; the new path is written to the ini file by
            // DoSaveSettingsToFile.
            textBoxLogSaveDir.Text = dlg.SelectedPath;
        }

        /// <summary>
        /// 親画面の引き渡し
        /// </summary>
        /// <param name="lmuOption">親画面のLMUOption</param>
        public void SetParent(LMUOption lmuOption)
        {
            // Kept for the receive-log browse handler, which asks it for the device list and the
            // per-device folders.
            m_lmuOption = lmuOption;

            // The ini file sits at Settings\LogUser.ini under this folder. SetFileName creates the
            // Settings folder when it is missing.
            m_sDocFolder = lmuOption.DocumentFolder;

            // iniファイル格納場所
            ProfIO.SetFileName(Path.Combine(m_sDocFolder, @"Settings\LogUser.ini"));

            //受信ログ保存フォルダ
            string sLogSaveDir = null;

            // Read returns false when the key is missing or empty, and then leaves sLogSaveDir
            // null. For example, a document folder of C:\Docs then gives C:\Docs\ReceivedLog.
            if (!ProfIO.Read(m_sSectionSetup, m_sKeyLogSaveDir, ref sLogSaveDir))
            {
                sLogSaveDir = Path.Combine(m_sDocFolder, @"ReceivedLog");
            }
            textBoxLogSaveDir.Text = sLogSaveDir;

            // フォルダリンクの表示の有無
            bool bShowLogSaveDir = false;
            int iShow = 0;
            // A missing or empty key checks the box. A stored 0 unchecks it, and any other
            // integer, such as 2, checks it. Text that is not an integer makes Convert.ToInt32
            // inside Read throw a FormatException.
            if (!ProfIO.Read(m_sSectionSetup, m_sKeyShowLogDir, ref iShow))
            {
                bShowLogSaveDir = true;
            }
            else
            {
                if (iShow == 0)
                {
                    bShowLogSaveDir = false;
                }
                else
                {
                    bShowLogSaveDir = true;
                }
            }
            checkBoxShowSaveDir.Checked = bShowLogSaveDir;

            //ジョブログ保存フォルダ default for LMU6
            string sJobLogSaveDir = null;
            // Same fallback as the receive-log folder: a missing or empty key gives JobLog under
            // the document folder.
            if (!ProfIO.Read(m_sSectionSetup, m_sKeyJobLogSaveDir, ref sJobLogSaveDir))
            {
                sJobLogSaveDir = Path.Combine(m_sDocFolder, @"JobLog");
            }
            textBoxJobLogSaveDir.Text = sJobLogSaveDir;
        }

        /// <summary>
        /// 入力内容チェック
        /// </summary>
        /// <returns>true：正常終了 false：異常終了</returns>
        public bool CheckSettings()
        {
            // There is nothing left to validate here, because each folder is checked when it is
            // picked in its browse handler.
            return true;
        }

        /// <summary>
        /// プロファイル保存処理
        /// </summary>
        public void DoSaveSettingsToFile()
        {
            // iniファイル格納場所
            ProfIO.SetFileName(Path.Combine(m_sDocFolder, @"Settings\LogUser.ini"));

            //---受信ログ---
            // 保存先を書き込み
            ProfIO.Write(m_sSectionSetup, m_sKeyLogSaveDir, textBoxLogSaveDir.Text);

            //---受信ログ---
            int iShow = (checkBoxShowSaveDir.Checked) ? 1 : 0;
            // Stored as 1 or 0, the form SetParent reads back as the check box state.
            ProfIO.Write(m_sSectionSetup, m_sKeyShowLogDir, iShow);

            //---ジョブログ--- for LMU6
            // 保存先を書き込み
            ProfIO.Write(m_sSectionSetup, m_sKeyJobLogSaveDir, textBoxJobLogSaveDir.Text);
        }

        /// <summary>
        /// ジョブログ保存先有効チェック
        /// </summary>
        private void buttonJobLogSaveDir_Click(object sender, EventArgs e)
        {
            // for job log
            FolderBrowserDialog dlg2 = new FolderBrowserDialog();
            // This handler repeats the drive and access checks of the receive-log handler in the
            // same order. It neither checks for existing logs nor removes the old folder.
            dlg2.Description = Message.V12_Option_JobLog_FolderSelect;
            dlg2.SelectedPath = textBoxJobLogSaveDir.Text;
            dlg2.ShowNewFolderButton = false;
            if (dlg2.ShowDialog() == DialogResult.OK)
            {
                // ドライブがFixed＋NTFSのみ
                string sPathRoot = System.IO.Path.GetPathRoot(dlg2.SelectedPath);
                System.Uri uriCheck = new Uri("file://" + sPathRoot);
                if (uriCheck.IsUnc)
                {
                    MessageBox.Show(Message.Option_RecvLog_Not_FixedDrive, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                DriveInfo di = new DriveInfo(sPathRoot);
                if (di.DriveType != DriveType.Fixed)
                {
                    MessageBox.Show(Message.Option_RecvLog_Not_FixedDrive, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }
                if (di.DriveFormat != "NTFS")
                {
                    MessageBox.Show(Message.Option_RecvLog_Not_NTFSDrive, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }

                // 指定パスにアクセス可能か
                if (!LMUPlugin.IsDirectoryAccessible(dlg2.SelectedPath))
                {
                    MessageBox.Show(Message.Common_Folder_AccessDeny, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Information);
                    return;
                }

                // As with the receive-log folder, the choice reaches the ini file only through
                // DoSaveSettingsToFile.
                textBoxJobLogSaveDir.Text = dlg2.SelectedPath;
            }
        }
    }
}
