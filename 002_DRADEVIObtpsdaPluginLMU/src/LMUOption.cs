/*
 * Option dialog of the LMU plugin, also offered to the host as an IAction. Execute refuses to open
 * while any of six V4 collect or periodical-receive actions is in a state other than None. It then
 * runs three folder checks, any of which can cancel, and only after that shows the form modally.
 * On load, the tree's three group nodes and the setting panel's three child controls are added in
 * the same order, so a node's Index is also the index of its panel. OK, tree selection and help
 * all rely on that pairing, and a group cannot be left while its panel fails validation.
 */
using System;
using System.Windows.Forms;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Xml.XPath;

using DRADEVIO.bt.psda.Core.PluginAppInterface.pluginInterface;
using DRADEVIO.bt.psda.Core.PluginAppInterface.pluginEvent;
using DRADEVIO.bt.psda.Core.DataContainer.BeanDefine;
using DRADEVIO.bt.psda.Core.DataContainer;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
    public partial class LMUOption : Form, IAction
    {
        //
        //  メンバ変数宣言
        //
        private LMUPlugin m_lmuPlugin;

        protected string m_sPluginId;                       // プラグインID
        protected string m_sExtensionId;                    // 機能拡張ID
        protected string m_sActionId;                       // アクションID

        /// <summary>
        /// 実行対象の装置リスト
        ///   機種名、Key、表示名
        /// </summary>
        protected System.Collections.Specialized.StringCollection m_TargetDeviceList;

        /// <summary>
        /// 初期化用オブジェクト
        /// </summary>
        private Bean m_AppContext;

        private Bean m_AccessInfoBean;

        //
        //  メンバ変数宣言（イベント用デリゲートインスタンス）
        //
        #region "＜メンバ変数宣言（イベント用デリゲートインスタンス）＞"

        /// <summary>
        /// イベントハンドラ呼出時に[Control クラスのインスタンスを指定します
        /// </summary>
        public event System.EventHandler<EditLockEventArgs> OnDeviceInfoEditLock;
        /// <summary>
        /// イベントハンドラ呼出時に[Control クラスのインスタンスを指定します
        /// </summary>
        public event System.EventHandler<DeviceAccessEventArgs> OnAccess;
        /// <summary>
        /// イベントハンドラ呼出時に[Control クラスのインスタンスを指定します
        /// </summary>
        public event System.EventHandler<DeviceAccessEventArgs> OnExit;
        /// <summary>
        /// イベントハンドラ呼出時に[Control クラスのインスタンスを指定します
        /// </summary>
        public event System.EventHandler<DeviceInfoChangedEventArgs> OnDeviceInfoChanged;
        #endregion

        /// <summary>
        /// LMUOption
        /// </summary>
        /// <param name="lmuPlugin">LMUプラグインクラスのインスタンス</param>
        public LMUOption(LMUPlugin lmuPlugin)
        {
            // The plugin is stored before InitializeComponent and is later used for
            // DocumentFolder, log-folder paths, device info and help.
            this.m_lmuPlugin = lmuPlugin;

            this.InitializeComponent();
        }

        /// <summary>
        /// 初期化
        /// </summary>
        /// <param name="AppContext">applicationContext.xml情報</param>
        /// <param name="accessInfoBean">アクセス情報が格納されたBeanクラス</param>
        /// <returns>処理成功：true 処理失敗：false</returns>
        public bool Init(Bean AppContext, Bean accessInfoBean)
        {
            // Only stores both beans and validates neither, so the method returns true for any
            // input, null included.
            this.m_AppContext = AppContext;

            this.m_AccessInfoBean = accessInfoBean;

            return true;
        }

        /// <summary>
        /// 実行
        /// 他の処理がかかわるアクションはパラメータから固有の処理を実施する（電源制御のオン・オフ等。基底クラスに実装を持たないこと）
        /// </summary>
        /// <param name="parent">親フォーム</param>
        /// <returns></returns>
        public bool Execute(Form parent)
        {
            //
            //  他プラグインアクション実行チェック
            //
            List<ActionState> asl = new List<ActionState>();
            // Each state comes from the static V4CommandHelper.GetActionState. The list exists
            // only so that one loop can test all six actions.
            asl.Add(V4CommandHelper.GetActionState(V4Action.Collect));
            asl.Add(V4CommandHelper.GetActionState(V4Action.CollectCancel));
            asl.Add(V4CommandHelper.GetActionState(V4Action.PeriodicalRecv));
            asl.Add(V4CommandHelper.GetActionState(V4Action.PeriodicalRecvConfirm));
            asl.Add(V4CommandHelper.GetActionState(V4Action.PeriodicalRecvStart));
            asl.Add(V4CommandHelper.GetActionState(V4Action.PeriodicalRecvCancel));
            // The first state that is not ActionState.None stops the action after an information
            // message. The result is still true, so the caller cannot tell a refusal from a
            // completed run.
            foreach (ActionState asItem in asl)
            {
                //  ＶＩＩ４属性情報指定コマンド実行中
                if (asItem != ActionState.None)
                {
                    MessageBox.Show(
                        Message.Option_LMU_Executing,
                        Application.ProductName,
                        MessageBoxButtons.OK,
                        MessageBoxIcon.Information);
                    return true;
                }
            }

            //
            //  ログ保存先ドライブのファイルシステムがNTFS以外の場合、警告ダイアログ表示
            //
            LogSaveDirChange dlgLogSaveDirChange = new LogSaveDirChange();
            // Each check dialog is first given the plugin's document folder. It is displayed only
            // when its test fails, and any result other than OK ends Execute without opening the
            // options form.
            dlgLogSaveDirChange.SetDocumentFolder(this.m_lmuPlugin.DocumentFolder);
            if (!dlgLogSaveDirChange.IsLogSaveDirNTFS())
            {
                //  ＯＫボタン以外押下の場合はキャンセル扱いで処理終了
                if (dlgLogSaveDirChange.ShowDialog() != DialogResult.OK)
                {
                    return true;
                }
            }


            //
            //  ログ保存先ドライブの書き込みアクセス権限がない場合、警告ダイアログ表示
            //
            LogSaveDirAccessDeny dlgLogSaveAccessDeny = new LogSaveDirAccessDeny();
            // Same pattern, here for write access to the log save folder. It runs only if the NTFS
            // check passed or the user accepted its warning with OK.
            dlgLogSaveAccessDeny.SetDocumentFolder(this.m_lmuPlugin.DocumentFolder);
            if (!dlgLogSaveAccessDeny.IsLogSaveDirAccessible())
            {
                //  ＯＫボタン以外押下の場合はキャンセル扱いで処理終了
                if (dlgLogSaveAccessDeny.ShowDialog() != DialogResult.OK)
                {
                    return true;
                }
            }


            //
            //  自動抽出先フォルダの書き込みアクセス権限がない場合、警告ダイアログ表示
            //
            AutoExportDirAccessDeny dlgAutoExportDirAccessDeny = new AutoExportDirAccessDeny();
            // Third and last gate, for the auto-export folder. All three checks must pass or be
            // accepted before the form opens.
            dlgAutoExportDirAccessDeny.SetDocumentFolder(this.m_lmuPlugin.DocumentFolder);
            if (!dlgAutoExportDirAccessDeny.IsAutoExportDirAccessible())
            {
                //  ＯＫボタン以外押下の場合はキャンセル扱いで処理終了
                if (dlgAutoExportDirAccessDeny.ShowDialog() != DialogResult.OK)
                {
                    return true;
                }
            }


            // Shown modally, with parent as owner, so Execute returns only after the dialog
            // closes. Its DialogResult is discarded.
            ShowDialog(parent);

            return true;
        }


        /// <summary>
        /// 内部ログ保存先ルートディレクトリパスを取得する
        /// </summary>
        /// <returns>内部ログ保存先ルートディレクトリパス</returns>
        public string GetInternalLogSaveDirRoot()
        {
            return this.m_lmuPlugin.GetInternalLogSaveDirRoot();
        }


        /// <summary>
        /// 内部ログサブフォルダパスを取得する
        /// </summary>
        /// <param name="sKey">装置のKey</param>
        /// <returns>内部ログサブフォルダパス</returns>
        public string GetInternalLogSaveDirSub(string sKey)
        {
            // Two steps: the key is first resolved to the plugin's device info, and that object,
            // not the key, is what the subfolder lookup receives.
            return this.m_lmuPlugin.GetInternalLogSaveDirSub(this.m_lmuPlugin.GetDeviceInfo(sKey));
        }


        #region IAction メンバ
        /// <summary>
        /// 実行対象の装置リスト
        ///   Key、表示名
        /// Init前提。指定が無い場合はnull。
        /// 機能別自動抽出確認処理で確認した結果としての実行装置リストを格納する
        /// </summary>
        public System.Collections.Specialized.StringCollection TargetDeviceList
        {
            get
            {
                return m_TargetDeviceList;
            }
            set
            {
                m_TargetDeviceList = value;
            }
        }
        /// <summary>
        /// プラグインID
        /// get;
        /// </summary>
        public string PluginId
        {
            get
            {
                return m_sPluginId;
            }
            set
            {
                m_sPluginId = value;
            }
        }
        /// <summary>
        /// 機能拡張ID
        /// get;
        /// </summary>
        public string ExtensionId
        {
            get
            {
                return m_sExtensionId;
            }
            set
            {
                m_sExtensionId = value;
            }
        }
        /// <summary>
        /// アクションID
        /// get;
        /// </summary>
        public string ActionId
        {
            get
            {
                return m_sActionId;
            }
            set
            {
                m_sActionId = value;
            }
        }
        /// <summary>
        /// 生存確認：
        /// </summary>
        /// <returns></returns>
        public bool IsAlive()
        {
            // Fixed answer: the dialog always reports itself as alive.
            return true;
        }
        /// <summary>
        /// ﾕｰｻﾞｰｺﾝﾄﾛｰﾙに表示するエラーメッセージを取得
        /// </summary>
        /// <returns></returns>
        public string GetLastErrorMessage()
        {
            // No error is ever recorded here, so this and GetLastErrorLevel always return null.
            return null;
        }
        /// <summary>
        /// ﾕｰｻﾞｰｺﾝﾄﾛｰﾙに表示するエラーレベルを取得
        /// </summary>
        /// <returns></returns>
        public string GetLastErrorLevel()
        {
            return null;
        }
        /// <summary>
        /// アプリケーション区画が更新された場合にコールバックされるメソッド
        /// 上位アプリケーションが保持するXML情報に更新があった場合に呼び出される。
        /// データーツリーの括り単位（装置、モデルＩＤ単位＝Device、ｼｽﾃﾑ単位＝App、機会単位＝ MFP）
        /// </summary>
        /// <param name="AppContext">上位アプリケーションが保持するXML情報。データーツリーの括り単位（装置、モデルＩＤ単位＝Device、ｼｽﾃﾑ単位＝App、機会単位＝ MFP）</param>
        public void ChangeAppContext(Bean AppContext)
        {
            // 何もしない    
        }
        /// <summary>
        /// 上位アプリからのメイン画面の最大化、最小化などの発生を通知する。
        /// </summary>
        /// <param name="WindowsState">Windowsの状態：Maximized(最大化時)、Normal(通常)Minimized(最小化時)</param>
        public void ChangeWindowState(String WindowsState)
        {
            // 何もしない    
        }
        /// <summary>
        /// 上位アプリから終了確認を要求する
        /// 該当プラグイン内に保留中のデータが存在しているかを判定しする
        /// </summary>
        /// <returns>処理成功：true 失敗:false</returns>
        public Boolean ConfirmQuit()
        {
            // 何もしない    
            return true;
        }
        /// <summary>
        /// 終了要求。プラグインは5秒以内に終了処理を完了すること
        /// </summary>
        public void DoQuit()
        {
            // 何もしない    
        }
        #endregion


        /// <summary>
        /// ドキュメントフォルダを取得
        /// </summary>
        public string DocumentFolder
        {
            get
            {
                return m_lmuPlugin.DocumentFolder;
            }
        }


        /// <summary>
        /// 対象デバイス数を取得
        /// </summary>
        public int TargetDeviceCount
        {
            get
            {
                // Reads Count directly, so TargetDeviceList must have been assigned first, because
                // it is null until then.
                return TargetDeviceList.Count;
            }
        }


        private void LMUOption_Load(object sender, EventArgs e)
        {
            //
            //  グループ
            //
            treeViewGroup.Nodes.Add(Message.Option_Group_RecvLog);
            // Node order fixes the group indexes: 0 receive log, 1 auto export, 2 periodical
            // receive.
            treeViewGroup.Nodes.Add(Message.Option_Group_AutoExport);
            treeViewGroup.Nodes.Add(Message.Option_Group_PeriodicalRecv);

            //
            //  コントロールパネル
            //
            panelSetting.Controls.Add(new OptionRecvLogPanel());
            // Panels are added in the same order as the nodes. buttonOK_Click,
            // treeViewGroup_BeforeSelect, treeViewGroup_AfterSelect and ShowHtmlHelp all find a
            // panel by node index, so both lists must change together.
            panelSetting.Controls.Add(new OptionAutoExportPanel());
            panelSetting.Controls.Add(new OptionPeriodicalRecvPanel());

            Utility.InitFormStyle(this);

            //
            //  親フォーム保存
            //
            foreach (Control control in panelSetting.Controls)
            {
                // Every child of panelSetting is cast to ILMUOptionPannel, so adding a control
                // that does not implement it would throw InvalidCastException here and in the
                // other handlers.
                ILMUOptionPannel pannel = (ILMUOptionPannel)control;
                pannel.SetParent(this);
            }

            // The first panel is shown explicitly. Assigning SelectedNode next raises
            // BeforeSelect, which returns early because no node is selected yet, and then
            // AfterSelect, which hides the other two panels.
            panelSetting.Controls[0].Show();

            treeViewGroup.SelectedNode = treeViewGroup.Nodes[0];
        }


        private void LMUOption_FormClosed(object sender, FormClosedEventArgs e)
        {
        }


        private void buttonOK_Click(object sender, EventArgs e)
        {
            //
            //  設定保存
            //
            if (treeViewGroup.SelectedNode == null)
            {
                // With no selection, nothing is validated or saved, and the dialog stays open.
                return;
            }
            int nIndex = treeViewGroup.SelectedNode.Index;

            ILMUOptionPannel pannel = (ILMUOptionPannel)panelSetting.Controls[nIndex];
            // Only the visible panel is validated here, because BeforeSelect already refuses to
            // leave any panel whose settings fail. If this check fails, nothing is saved and the
            // dialog stays open.
            if (!pannel.CheckSettings())
            {
                return;
            }

            foreach (Control control in panelSetting.Controls)
            {
                ILMUOptionPannel optionPannel = (ILMUOptionPannel)control;
                // All three panels save, not just the selected one, so edits made in groups
                // visited earlier are written too.
                optionPannel.DoSaveSettingsToFile();
            }

            // Reached only after every panel has saved.
            Close();
        }


        private void buttonCancel_Click(object sender, EventArgs e)
        {
            // Closes without saving. The designer also sets this button as CancelButton with
            // DialogResult.Cancel, so Esc ends the dialog the same way.
            Close();
        }


        private void linkLabelHelp_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // The help link and the form's HelpRequested event both open the page of the currently
            // selected group.
            ShowHtmlHelp();
        }


        private void LMUOption_HelpRequested(object sender, HelpEventArgs hlpevent)
        {
            ShowHtmlHelp();
        }


        private void treeViewGroup_BeforeSelect(object sender, TreeViewCancelEventArgs e)
        {
            if (treeViewGroup.SelectedNode == null)
            {
                // Happens on the first selection made in LMUOption_Load, when there is no current
                // panel to validate.
                return;
            }
            // This is the node being left, not e.Node, the target, so the validation applies to
            // the panel on screen.
            int nIndex = treeViewGroup.SelectedNode.Index;

            ILMUOptionPannel pannel = (ILMUOptionPannel)panelSetting.Controls[nIndex];
            if (!pannel.CheckSettings())
            {
                // Cancelling keeps the old node selected, so AfterSelect does not run and the
                // invalid panel stays visible for correction.
                e.Cancel = true;
            }
        }


        private void treeViewGroup_AfterSelect(object sender, TreeViewEventArgs e)
        {
            //  コントロールパネルを選択対象（グループ）に切り替える
            for (int nIndex = 0; nIndex < panelSetting.Controls.Count; nIndex++)
            {
                // Exactly one panel stays visible. For example, selecting node 2 shows Controls[2]
                // and hides Controls[0] and Controls[1].
                if (nIndex == e.Node.Index)
                {
                    panelSetting.Controls[nIndex].Show();
                }
                else
                {
                    panelSetting.Controls[nIndex].Hide();
                }
            }
        }


        private void ShowHtmlHelp()
        {
            string sUri;
            // Indexes 0 to 2 map to the three group help pages in node order, and any other index
            // throws ApplicationException.
            switch (treeViewGroup.SelectedNode.Index)
            {
                case 0: // ログ設定
                    sUri = "/files/07_Setting/02_Option/01_RecvLog.htm";
                    break;
                case 1: // 自動抽出
                    sUri = "/files/07_Setting/02_Option/02_AutoExport.htm";
                    break;
                case 2: // 定期受信
                    sUri = "/files/07_Setting/02_Option/03_PeriodicalRecv.htm";
                    break;
                default:
                    throw new ApplicationException();
            }

            // The relative page path goes to the plugin's static help method together with this
            // form.
            LMUPlugin.ShowHtmlHelp(this, sUri);
        }
    }
}
