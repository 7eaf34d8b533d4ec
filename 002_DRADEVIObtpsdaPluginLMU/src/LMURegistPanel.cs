/*
 * Shows and edits a device's job-log receive setting and the device's behaviour when its hard disk
 * is full, using a Bean that describes the device as both input and output. On Load, IsOpenAPIDev
 * matches the device's sysObjectID against patterns in SrchMIB.conf to pick one of two paths. On
 * the OpenAPI path, AuthProcOpenAPI authenticates through JobLogManager, a BackgroundWorker reads
 * the settings, and SaveControlDefault takes a snapshot of the controls. The other path reads and
 * writes through KMComFulWrapper calls. UpdateTargetData writes changes back by the same path and
 * contacts the device only when the choices differ from what was loaded. Each wait for a worker is
 * a UI-thread loop that pumps messages and advances the Progress window until a completion handler
 * sets m_bCompleteTh; fields ending in Th carry inputs and results between the loop and the
 * workers.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Data;
using System.Globalization;
using System.Reflection;
using System.Text;
using System.Windows.Forms;
using System.Text.RegularExpressions;
using System.IO;
using System.Drawing.Drawing2D;
using System.Security.Cryptography.X509Certificates;
using DRADEVIO.bt.psda.Core.PluginAppInterface.pluginInterface;
using DRADEVIO.bt.psda.Core.DataContainer.BeanDefine;
using DRADEVIO.bt.psda.Plugin.LMU.OpenAPI;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
    /// <summary>
    /// SetTargetData must be called before the control loads, because Load dereferences m_target
    /// straight away. After a failed TCP-path save, GetErrorMessage and GetErrorControl report
    /// which message and which group box go with the failure.
    /// </summary>
    public class LMURegistPanel : UserControl, IDeviceRegistPanel
    {
        /// <summary>
        /// Records why the OpenAPI path failed; authentication and worker code write it into
        /// m_eErrCodeThrd. Load and UpdateTargetData turn it into a warning text. When the value is
        /// None, they show only the generic read-failed or set-failed message.
        /// </summary>
        public enum THREAD_ERR
        {
            JobLogCreating = 0,     //ジョブログ作成中
            InvalidJobLogVersion,   //サポートしていないjoblogバージョン
            InvalidFuncVer,         //非対応機種バージョン（機能バージョン異常）
            InvalidSolutionKey,     //ソリューションキーエラー
            ExistBlackList,         //認証ブラックリスト
            HddNotInstalled,        //HDD未装着機
            None                    //異常なし
        };

        /// <summary>
        /// These codes are appended in parentheses to the shown warning, so InvalidSolutionKey
        /// gives the failure text followed by " (20000)", and HddNotInstalled gives " (20002)".
        /// </summary>
        private const int ERRCODE_DISP_INVALID_SOLUTIONKEY = 20000;
        private const int ERRCODE_DISP_EXIST_BLACKLIST = 20001;
        private const int ERRCODE_DISP_HDD_NOT_INSTALLED = 20002;

        /******************************
         * Win32API関数
         *****************************/

        [System.Runtime.InteropServices.DllImport("User32.dll")]
        static extern bool EnableWindow(IntPtr Handle, bool bEnable);

        //エラーメッセージ
        private string m_sErrMsg;
        //エラーが発生したコントロール 
        private Control m_ErrControl;
        //LMUプラグイン情報
        private LMUPlugin m_lmuPlugin;

        /// <summary>
        /// Holds the device Bean passed to SetTargetData. Load, AuthProcOpenAPI and
        /// SetSaveJobLogFlag read this field even when UpdateTargetData is given its own target
        /// argument.
        /// </summary>
        private Bean m_target;
        /// <summary>
        /// Set to true only when KMCF_Initialize returns nonzero in FuncTcpStart, and reset after
        /// KMCF_Uninitialize. When it is false, FuncTcpEnd refuses to send a changed operation and
        /// reports RegistPanel_FailedSetHDDFull instead.
        /// </summary>
        private bool m_bInitKMComFulWrapper;
        /// <summary>
        /// Stays -1 until FuncTcpStart reads the device; after that, 0 means overwrite and any
        /// other value means stop. FuncTcpEnd compares it with the 0 or 1 taken from the radio
        /// buttons and skips the device write when they are equal.
        /// </summary>
        private int m_nOperation;

        /// <summary>
        /// True only when the TCP-path read succeeded. After a failed write, FuncTcpEnd uses it to
        /// choose between restoring the loaded radio choice and clearing both radio buttons.
        /// </summary>
        private bool m_bSelected;
        /// <summary>
        /// Set to true at the end of Load and cleared after a completed closing save. While it is
        /// false, the closing-time calls return true without touching the device, so each Load
        /// leads to at most one device write.
        /// </summary>
        private bool m_bOnce;

        /// <summary>
        /// TCP path only: set to true when the KMCF read reports the administrator password as
        /// saved. FuncTcpEnd then copies m_sAdminPass into the target once and clears this flag.
        /// </summary>
        private bool m_bUpdatePassword;
        /// <summary>
        /// Together with m_sAdminPass, holds the administrator password and its saved flag from the
        /// most recent successful authentication. AuthProcOpenAPI empties both at its start, so a
        /// failed attempt leaves them blank.
        /// </summary>
        private bool m_bAdminPassSaved;
        private string m_sAdminPass;

        /// <summary>
        /// Together with m_bUpdateOpenApiPass, marks credentials still to be copied into the Bean
        /// by UpdatePassOpenAPIDev. Each flag is set from the matching saved flag after a
        /// successful read or write, and cleared once the copy is done.
        /// </summary>
        private bool m_bUpdateAdminPass;
        private bool m_bUpdateOpenApiPass;

        /// <summary>
        /// Snapshot of the radio and check box states taken right after Load. FuncOpenAPIEnd
        /// compares the controls against it to decide whether anything changed,
        /// ReturnControlDefault restores from it, and bgWkSetDevInfo_DoWork uses it to decide which
        /// changes to send.
        /// </summary>
        private ControlState m_ctrlDef;

        //OpenAPI用変数
        private string m_sOpenAPILoginName;
        private string m_sOpenAPIPass;
        private bool m_bOpenAPIPassSaved;

        /// <summary>
        /// The parent form, captured in Load. EnableWindow turns it off while the Progress window
        /// is shown, and UpdateTargetData relies on Load having set it.
        /// </summary>
        private Form m_formPar;

        /// <summary>
        /// A single JobLogManager per panel. AuthProcOpenAPI runs SetMfpInfo and Initialize on it,
        /// and that setup has to come before the calls the workers make on it.
        /// </summary>
        private JobLogManager m_JobLogMng;

        /// <summary>
        /// Created again in Load and in every OpenAPI UpdateTargetData, and closed at the end of
        /// each. It also owns the password dialogs, so they open above it.
        /// </summary>
        Progress m_prog;
        //スレッド用変数 

        //バックグラウンドワーカー終了検知用
        bool m_bCompleteTh;
        //バックグラウンドワーカー進捗
        bool m_bCompleteOneTh;
        /// <summary>
        /// Percentage passed to the most recent ReportProgress call. SetDevProcOpenAPI moves the
        /// bar to it and uses it to set the next ceiling for the slow advance.
        /// </summary>
        int m_nCompletePer;

        //エラーコード
        LogManageErrorCode m_LmuErrCodeTh;
        //成功か？
        bool m_bSuccessTh;
        //設定値
        int m_nOperationTh;
        //ジョブログ受信ステータス
        bool m_bLogRecvEnabledTh;
        //受信用保存
        bool m_bRadioOverwriteTh;
        //ジョブログ受信保存
        bool m_bRadioStopTh;
        //ジョブログ受信有効保存
        bool m_bRadioEnableTh;
        //ジョブログ受信無効保存
        bool m_bRadioDisableTh;

        //プログレスバーの更新値の設定範囲リスト
        int[] m_nAryProgPer = { 0, 10, 20, 30, 40, 50, 60, 70, 80, 90, 100 };

        /// <summary>
        /// Written both by the UI thread and by the worker threads. FuncOpenAPIStart,
        /// FuncOpenAPIEnd and each worker reset it to None first, so it only ever describes the
        /// current run.
        /// </summary>
        private THREAD_ERR m_eErrCodeThrd;

        private System.ComponentModel.IContainer components = null;
        private System.Windows.Forms.RadioButton radioButtonOverwrite;
        private System.Windows.Forms.RadioButton radioButtonStop;
        private System.Windows.Forms.GroupBox groupBoxHDDFull;
        private System.Windows.Forms.GroupBox groupBoxRecv;
        private System.Windows.Forms.ToolTip toolTip1;
        private System.Windows.Forms.Label labelHDDFull;
        private System.Windows.Forms.RadioButton radioButtonDisable;
        private System.Windows.Forms.RadioButton radioButtonEnable;
        private System.Windows.Forms.GroupBox groupBoxOthers;
        private System.Windows.Forms.CheckBox checkBoxNonSupport;
        private System.Windows.Forms.CheckBox checkBoxTarget;
        private System.ComponentModel.BackgroundWorker bgWkTestAuth;
        private System.ComponentModel.BackgroundWorker bgWkGetDevInfo;
        private System.ComponentModel.BackgroundWorker bgWkSetDevInfo;

        /// <summary>
        /// Sets everything to its not-yet-loaded value, such as m_nOperation -1 and no progress
        /// window. The panel does nothing useful until SetTargetData supplies a Bean and Load runs.
        /// </summary>
        public LMURegistPanel(LMUPlugin lmuPlugin)
        {
            m_lmuPlugin = lmuPlugin;
            m_bInitKMComFulWrapper = false;
            m_nOperation = -1;
            m_bOnce = false;
            m_bSelected = false;
            m_bUpdatePassword = false;
            //AdminPassword
            m_bUpdateAdminPass = false;
            //OpenAPIパスワード
            m_bUpdateOpenApiPass = false;
            m_formPar = null;
            m_prog = null;
            //OpenAPI
            m_JobLogMng = new JobLogManager();
            //コントロール設定
            m_ctrlDef = new ControlState();
            //スレッド用
            m_bCompleteTh = false;
            m_bCompleteOneTh = false;
            m_LmuErrCodeTh = LogManageErrorCode.LMU_NO_ERROR;
            m_bSuccessTh = false;
            m_nOperationTh = 0;
            m_bLogRecvEnabledTh = false;
            m_bRadioOverwriteTh = false;
            m_bRadioStopTh = false;
            m_bRadioEnableTh = false;
            m_bRadioDisableTh = false;
            m_eErrCodeThrd = THREAD_ERR.None;

            // Creates the controls and connects the Load, radio button and BackgroundWorker
            // handlers that all the later steps depend on.
            InitializeComponent();
        }

        /// <summary>
        /// Stores the Bean reference as it is. Later edits go into this same object, and m_target
        /// is what Load and the OpenAPI authentication read from.
        /// </summary>
        public void SetTargetData(Bean target)
        {
            m_target = target;
        }

        /// <summary>
        /// Entry point for showing the settings. It chooses the OpenAPI or TCP path, fills the
        /// controls from the device, and sets m_bOnce so that the closing save is allowed to run.
        /// </summary>
        private void LMURegistPanel_Load(object sender, EventArgs e)
        {
            m_formPar = this.ParentForm;
            // The target check box stays off until the receive state is known; afterwards it is
            // enabled only while receive is set to Enable.
            checkBoxTarget.Enabled = false;
            if (IsOpenAPIDev(m_target))
            {
                // OpenAPI対応
                m_prog = new Progress();
                // The progress window is shown modeless and the wait loops pump messages with
                // DoEvents, so the parent is disabled to keep the user from working the dialog
                // behind it during device I/O.
                EnableWindow(m_formPar.Handle, false);
                m_prog.SetPos(m_nAryProgPer[0]);
                m_prog.Show(m_formPar);
                m_prog.Refresh();
                m_formPar.Refresh();
                // The job-log storage flag comes from the plugin's saved value rather than from
                // the device, so this box is filled even when the device read fails.
                checkBoxNonSupport.Checked = m_lmuPlugin.GetSaveJobLogFlag(m_target);
                bool bRet = false;
                bRet = FuncOpenAPIStart();
                m_prog.MoveSmooth(m_nAryProgPer[10]);
                // A cancelled password dialog makes FuncOpenAPIStart return true, so only real
                // failures reach this warning.
                if (!bRet)
                {
                    //OpenAPI対応機
                    if (m_eErrCodeThrd != THREAD_ERR.None)
                    {
                        string sMsg = string.Empty;
                        string sErrCord = string.Empty;
                        switch (m_eErrCodeThrd)
                        {
                            case THREAD_ERR.InvalidJobLogVersion:
                                sMsg = Message.V12_RegistPanel_Invalid_JobLogVersion;
                                break;
                            case THREAD_ERR.JobLogCreating:
                                sMsg = Message.V122_RegistPanel_JobLogCreating;
                                break;
                            case THREAD_ERR.InvalidFuncVer:
                                sMsg = Message.V122_RegistPanel_InvalidMfp;
                                break;
                            // For this case and ExistBlackList, a display code is appended to the
                            // read-failure text, for example the message followed by " (20000)".
                            case THREAD_ERR.InvalidSolutionKey:
                                sMsg = Message.V12_RegistPanel_FailedGetSetting;
                                sErrCord = string.Format(" ({0})", ERRCODE_DISP_INVALID_SOLUTIONKEY);
                                sMsg = sMsg + sErrCord;
                                break;
                            case THREAD_ERR.ExistBlackList:
                                sMsg = Message.V12_RegistPanel_FailedGetSetting;
                                sErrCord = string.Format(" ({0})", ERRCODE_DISP_EXIST_BLACKLIST);
                                sMsg = sMsg + sErrCord;
                                break;
                            // Any other reason, HddNotInstalled included, gets the plain
                            // read-failure message with no code.
                            default:
                                sMsg = Message.V12_RegistPanel_FailedGetSetting;
                                break;
                        }
                        MessageBox.Show(sMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                    else
                    {
                        MessageBox.Show(Message.V12_RegistPanel_FailedGetSetting, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                    }
                }
                // The target box takes its value from the Bean whether or not the device read
                // succeeded, but it can only be changed while Enable is chosen.
                checkBoxTarget.Checked = m_target.GetValueAsBoolean("IsLMUTargetDevice");
                checkBoxTarget.Enabled = radioButtonEnable.Checked ? true : false;
                EnableWindow(m_formPar.Handle, true);
                // After the progress window closes, SaveControlDefault records this final control
                // state as the baseline that FuncOpenAPIEnd compares against and
                // ReturnControlDefault restores.
                m_prog.Close();

                //保存コントロール設定
                SaveControlDefault();

            }
            else
            {
                // OpenAPI非対応
                radioButtonEnable.Enabled = true;
                // Devices without OpenAPI always count as receiving: Enable is forced on, Disable
                // and the storage box are locked, and only the HDD-full choice comes from the
                // device.
                radioButtonEnable.Checked = true;
                radioButtonDisable.Checked = false;
                radioButtonDisable.Enabled = false;
                checkBoxTarget.Checked = m_target.GetValueAsBoolean("IsLMUTargetDevice");
                checkBoxNonSupport.Checked = false;
                checkBoxNonSupport.Enabled = false;
                // The return value is not used here; FuncTcpStart shows its own warnings.
                FuncTcpStart();
            }
            // This is set even when reading failed, so a later closing call still runs the save
            // logic.
            m_bOnce = true;
        }

        /// <summary>
        /// Called with isClosing false, it only copies pending credentials (and, on the TCP path,
        /// the target flag) into the Bean. Called with isClosing true, it also writes changed
        /// settings to the device. A false return means the save failed.
        /// </summary>
        public bool UpdateTargetData(Bean target, bool isClosing)
        {
            if (IsOpenAPIDev(target))
            {
                //OPEN API
                m_prog = new Progress();

                // bCancel is filled through FuncOpenAPIEnd by the authentication dialogs, and it
                // decides whether a warning is shown.
                bool bRet = false;
                bool bCancel = false;
                bRet = FuncOpenAPIEnd(target, isClosing, ref bCancel);

                // The bar is sent to 100 on every OpenAPI outcome, including the paths where it
                // was never shown.
                m_prog.MoveSmooth(m_nAryProgPer[10]);

                if (!bRet)
                {
                    // On failure the controls go back to the loaded snapshot, so the panel shows
                    // what the device still holds.
                    ReturnControlDefault();
                    // If the user cancelled a password dialog, the failure is silent.
                    if (!bCancel)
                    {
                        //OpenAPI対応機
                        if (m_eErrCodeThrd != THREAD_ERR.None)
                        {
                            string sMsg = string.Empty;
                            string sErrCord = string.Empty;
                            switch (m_eErrCodeThrd)
                            {
                                case THREAD_ERR.InvalidJobLogVersion:
                                    sMsg = Message.V12_RegistPanel_Invalid_JobLogVersion;
                                    break;
                                case THREAD_ERR.JobLogCreating:
                                    sMsg = Message.V122_RegistPanel_JobLogCreating;
                                    break;
                                case THREAD_ERR.InvalidFuncVer:
                                    sMsg = Message.V122_RegistPanel_InvalidMfp;
                                    break;
                                case THREAD_ERR.InvalidSolutionKey:
                                    sMsg = Message.V12_RegistPanel_FailedSetting;
                                    sErrCord = string.Format(" ({0})", ERRCODE_DISP_INVALID_SOLUTIONKEY);
                                    sMsg = sMsg + sErrCord;
                                    break;
                                case THREAD_ERR.ExistBlackList:
                                    sMsg = Message.V12_RegistPanel_FailedSetting;
                                    sErrCord = string.Format(" ({0})", ERRCODE_DISP_EXIST_BLACKLIST);
                                    sMsg = sMsg + sErrCord;
                                    break;
                                // Only the write worker sets HddNotInstalled. It reuses the
                                // invalid-device text and appends " (20002)".
                                case THREAD_ERR.HddNotInstalled:
                                    sMsg = Message.V122_RegistPanel_InvalidMfp;
                                    sErrCord = string.Format(" ({0})", ERRCODE_DISP_HDD_NOT_INSTALLED);
                                    sMsg = sMsg + sErrCord;
                                    break;
                                default:
                                    sMsg = Message.V12_RegistPanel_FailedSetting;
                                    break;
                            }
                            MessageBox.Show(sMsg, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }
                        else
                        {
                            MessageBox.Show(Message.V12_RegistPanel_FailedSetting, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }
                    }
                }
                // The parent is re-enabled on every OpenAPI outcome, whether or not FuncOpenAPIEnd
                // disabled it. This depends on Load having set m_formPar.
                EnableWindow(m_formPar.Handle, true);
                m_prog.Close();
                return bRet;
            }
            else
            {
                //TCP SOCKET
                return FuncTcpEnd(target, isClosing);
            }
        }

        /// <summary>
        /// Moves the bar to 10, authenticates (the bar creeps toward 40), moves it to 40, then
        /// reads the device settings (the bar creeps toward 90). A true result with no settings
        /// applied means the user cancelled authentication.
        /// </summary>
        private bool FuncOpenAPIStart()
        {
            bool bCancel = false;
            m_prog.MoveSmooth(m_nAryProgPer[1]);
            m_eErrCodeThrd = THREAD_ERR.None;
            if (!AuthProcOpenAPI(ref bCancel))
            {
                // AuthProcOpenAPI sets bCancel, so a cancelled password dialog makes this
                // return true and Load shows no warning; any other authentication failure returns
                // false.
                return bCancel;
            }
            // Authentication succeeded, so the JobLogManager is set up and the credential fields
            // hold values the device accepted.
            m_prog.MoveSmooth(m_nAryProgPer[4]);
            if (!GetDevProcOpenAPI())
            {
                return false;
            }

            // Only credentials the user chose to save are queued for copying into the Bean by the
            // next UpdatePassOpenAPIDev.
            m_bUpdateAdminPass = (m_bAdminPassSaved ? true : false);
            m_bUpdateOpenApiPass = (m_bOpenAPIPassSaved ? true : false);

            return true;
        }

        /// <summary>
        /// Saves the panel on the OpenAPI path. A non-closing call only flushes credentials. If the
        /// radio choices match the snapshot, only local flags change; otherwise it re-authenticates
        /// and sends the changes through bgWkSetDevInfo.
        /// </summary>
        private bool FuncOpenAPIEnd(Bean target, bool isClosing, ref bool bCancel)
        {

            m_eErrCodeThrd = THREAD_ERR.None;

            // A non-closing call only stores pending credentials and always succeeds.
            if (!isClosing)
            {
                UpdatePassOpenAPIDev(target);
                return true;
            }

            // m_bOnce is false when the closing save already completed, so a repeated call returns
            // true without doing anything.
            if (!m_bOnce)
            {
                return true;
            }

            // The target flag is written to the Bean before any device I/O, so it is kept even if
            // the device write later fails.
            target.SetValue("IsLMUTargetDevice", checkBoxTarget.Checked);

            // This flushes the credentials queued by FuncOpenAPIStart, so they reach the Bean even
            // when no device change follows.
            UpdatePassOpenAPIDev(target);

            //保存前後の変更前と変更後の値が同じの場合、コントロールの内容を更新しない
            if (m_ctrlDef.Get(ControlState.INDEX.rdoOver) == radioButtonOverwrite.Checked &&
                m_ctrlDef.Get(ControlState.INDEX.rdoStop) == radioButtonStop.Checked &&
                m_ctrlDef.Get(ControlState.INDEX.rdoEnable) == radioButtonEnable.Checked &&
                m_ctrlDef.Get(ControlState.INDEX.rdoDisable) == radioButtonDisable.Checked)
            {
                // Radio choices are unchanged, so the device is not contacted. Only a changed
                // storage flag goes to the plugin before the Bean is saved.
                if (checkBoxNonSupport.Checked != m_ctrlDef.Get(ControlState.INDEX.chkNonSup))
                {
                    string sSaveJobLogFlag = checkBoxNonSupport.Checked ? "true" : "false";
                    if (!m_lmuPlugin.SetSaveJobLogFlag(m_target, sSaveJobLogFlag))
                    {
                        return false;
                    }
                }
                m_lmuPlugin.SetDeviceInfo(target);
                m_bOnce = false;
                return true;
            }

            // The progress window and the disabled parent are used only when the device has to be
            // written.
            EnableWindow(m_formPar.Handle, false);
            m_prog.Show(m_formPar);
            m_prog.Refresh();
            m_formPar.Refresh();

            m_prog.MoveSmooth(m_nAryProgPer[1]);

            // Authentication runs again from scratch. It clears the credential fields and asks
            // again for any password that was not saved.
            if (!AuthProcOpenAPI(ref bCancel))
            {
                return false;
            }

            m_prog.MoveSmooth(m_nAryProgPer[4]);

            // On failure, m_eErrCodeThrd may hold the reason the worker recorded, and
            // UpdateTargetData uses it for the warning.
            if (!SetDevProcOpenAPI())
            {
                return false;
            }

            m_prog.MoveSmooth(m_nAryProgPer[9]);



            //設定保存のあと「ジョブログ蓄積」の設定値を保存
            if (checkBoxNonSupport.Checked != m_ctrlDef.Get(ControlState.INDEX.chkNonSup))
            {
                // The storage flag is stored only after the device write succeeded, so a failed
                // write leaves the plugin's flag as it was.
                string sSaveJobLogFlag = checkBoxNonSupport.Checked ? "true" : "false";
                if (!m_lmuPlugin.SetSaveJobLogFlag(m_target, sSaveJobLogFlag))
                {
                    return false;
                }
            }

            // The queue flags are re-derived from this second authentication, because
            // AuthProcOpenAPI replaced the credential fields.
            m_bUpdateAdminPass = (m_bAdminPassSaved ? true : false);
            m_bUpdateOpenApiPass = (m_bOpenAPIPassSaved ? true : false);

            // UpdatePassOpenAPIDev must run before SetDeviceInfo so that the saved Bean includes
            // the credentials just accepted.
            UpdatePassOpenAPIDev(target);
            m_lmuPlugin.SetDeviceInfo(target);
            m_bOnce = false;

            return true;
        }

        /// <summary>
        /// Starts bgWkGetDevInfo with the accepted credentials and waits in a message-pumping loop.
        /// On success it turns the device's policy and receive state into radio button choices.
        /// </summary>
        private bool GetDevProcOpenAPI()
        {
            //スレッド終了検知初期値
            m_bCompleteTh = false;

            PackPassword pack = new PackPassword();
            pack.Set(m_sOpenAPILoginName, m_sOpenAPIPass, m_sAdminPass);
            bgWkGetDevInfo.RunWorkerAsync(pack);          

            int beforePer = 0;
            int emulateCnt = 0;
            // The bar advances by 1 about every 500 ms (10 passes of 50 ms) but no higher than 70.
            // For example, starting at 40 it reaches 50 after about 5 seconds. After the worker
            // reports progress, the ceiling rises to 90.
            int countMax = m_nAryProgPer[7];
            while (!m_bCompleteTh)
            {
                //待機中にメッセージ処理を実行
                Application.DoEvents();
                // RunWorkerCompleted and ProgressChanged are raised on this UI thread, so they can
                // only run inside DoEvents. That is how m_bCompleteTh and m_bCompleteOneTh change
                // while this loop runs.
                System.Threading.Thread.Sleep(50);
                emulateCnt = emulateCnt + 1;
                if (emulateCnt == 10) {
                    beforePer = m_prog.GetPos();
                    beforePer= Math.Min(beforePer + 1, countMax);
                    m_prog.SetPos(beforePer);
                    emulateCnt = 0;
                }

                //1処理終わったらDevCapの最大値を表示
                if (m_bCompleteOneTh)
                {
                    // The worker reports after its app search. Whatever value it passes, the bar
                    // jumps to 70 here.
                    m_prog.MoveSmooth(m_nAryProgPer[7]);
                    m_bCompleteOneTh = false;

                    countMax = m_nAryProgPer[9];
                }
            }

            //結果取得後の処理
            if (!m_bSuccessTh)
            {
                return false;
            }

            m_prog.MoveSmooth(m_nAryProgPer[9]);

            // Policy 1 selects Overwrite and 2 selects Stop; any other value leaves both radio
            // buttons as they were.
            if (m_nOperationTh == 1)
            {
                //管理者上書き「オンでジョブログは受信しない」
                radioButtonOverwrite.Checked = true;
            }
            else if (m_nOperationTh == 2)
            {
                //ＨＤＤ停止「オフでジョブログは受信しない」
                radioButtonStop.Checked = true;
            }

            // Receive is on only if the worker found the app present and set, and asynchronous
            // job-log handling switched on.
            if (m_bLogRecvEnabledTh)
            {
                	radioButtonEnable.Checked = true;
                    checkBoxTarget.Enabled = true;
            }
            else
            {
                radioButtonDisable.Checked = true;
                checkBoxTarget.Enabled = false;
            }
            return true;
        }

        /// <summary>
        /// Copies the radio states into the Th fields so the worker thread can read them instead of
        /// the controls, then waits in the same message-pumping loop as GetDevProcOpenAPI.
        /// </summary>
        private bool SetDevProcOpenAPI()
        {
            PackPassword pack = new PackPassword();
            pack.Set(m_sOpenAPILoginName, m_sOpenAPIPass, m_sAdminPass);

            // These copies must be made before RunWorkerAsync, because the worker reads them as
            // soon as it starts.
            m_bRadioOverwriteTh = radioButtonOverwrite.Checked;
            m_bRadioStopTh = radioButtonStop.Checked;
            m_bRadioEnableTh = radioButtonEnable.Checked;
            m_bRadioDisableTh = radioButtonDisable.Checked;
            m_bCompleteTh = false;
            bgWkSetDevInfo.RunWorkerAsync(pack);

            int beforePer = 0;
            int emulateCnt = 0;
            // The ceiling starts at 50. After each report it becomes the reported value plus 10;
            // for example, ReportProgress(60) moves the bar to 60 and lets it creep up to 70.
            int countMax = m_nAryProgPer[5];
            while (!m_bCompleteTh)
            {
                //待機中にメッセージ処理を実行
                Application.DoEvents();
                System.Threading.Thread.Sleep(50);
                emulateCnt = emulateCnt + 1;
                if (emulateCnt == 10)
                {
                    beforePer = m_prog.GetPos();
                    beforePer = Math.Min(beforePer + 1, countMax);
                    m_prog.SetPos(beforePer);
                    emulateCnt = 0;
                }

                //APPの最終チェックが完了したら
                if (m_bCompleteOneTh)
                {
                    // If several reports arrive between two passes, only the latest percentage is
                    // shown.
                    m_prog.MoveSmooth(m_nCompletePer);
                    m_bCompleteOneTh = false;

                    countMax = m_nCompletePer + 10;
                }
            }


            //設定後の結果取得
            if (!m_bSuccessTh)
            {
                // m_bSuccessTh is false when any device step failed, and the reason, if known, is
                // in m_eErrCodeThrd.
                return false;
            }

            return true;
        }

        /// <summary>
        /// Copies queued credentials into the Bean and clears each queue flag, so each
        /// authentication is copied once. The nested OpenAPI Bean is fetched and stored back on
        /// every call, even when neither flag is set.
        /// </summary>
        private void UpdatePassOpenAPIDev(Bean target)
        {
            Bean beanOpenAPI = target.GetValueAsBean("OpenAPI");

            if (m_bUpdateAdminPass)
            {
                target.SetValue("AdministratorPassword", m_sAdminPass);
                target.SetValue("IsAdminPasswordSaved", m_bAdminPassSaved);
                m_bUpdateAdminPass = false;
            }
            if (m_bUpdateOpenApiPass)
            {
                beanOpenAPI.SetValue("OpenApiLoginName", m_sOpenAPILoginName);
                beanOpenAPI.SetValue("OpenApiPassword", m_sOpenAPIPass);
                beanOpenAPI.SetValue("IsOpenApiPasswordSaved", m_bOpenAPIPassSaved);
                m_bUpdateOpenApiPass = false;
            }

            // Writing the nested Bean back keeps the target holding the edited OpenAPI values.
            target.SetValue("OpenAPI", beanOpenAPI);
        }

        /// <summary>
        /// Restores both radio pairs, the enabled state of Disable and of the target box. It does
        /// not restore the target box's checked state or the storage box, which SaveControlDefault
        /// also records.
        /// </summary>
        private void ReturnControlDefault()
        {
            radioButtonOverwrite.Checked = m_ctrlDef.Get(ControlState.INDEX.rdoOver);
            radioButtonStop.Checked = m_ctrlDef.Get(ControlState.INDEX.rdoStop);

            radioButtonEnable.Checked = m_ctrlDef.Get(ControlState.INDEX.rdoEnable);
            radioButtonDisable.Checked = m_ctrlDef.Get(ControlState.INDEX.rdoDisable);
            radioButtonDisable.Enabled = m_ctrlDef.Get(ControlState.INDEX.rdoDisableUse);

            checkBoxTarget.Enabled = m_ctrlDef.Get(ControlState.INDEX.chkTargetUse);
        }

        /// <summary>
        /// Records nine control states, both checked and enabled, as the baseline for change
        /// detection and for restoring after a failure.
        /// </summary>
        private void SaveControlDefault()
        {
            m_ctrlDef.Set(ControlState.INDEX.rdoOver, radioButtonOverwrite.Checked);
            m_ctrlDef.Set(ControlState.INDEX.rdoStop, radioButtonStop.Checked);

            m_ctrlDef.Set(ControlState.INDEX.rdoEnable, radioButtonEnable.Checked);
            m_ctrlDef.Set(ControlState.INDEX.rdoDisable, radioButtonDisable.Checked);
            m_ctrlDef.Set(ControlState.INDEX.rdoDisableUse, radioButtonDisable.Enabled);
            m_ctrlDef.Set(ControlState.INDEX.chkTarget, checkBoxTarget.Checked);
            m_ctrlDef.Set(ControlState.INDEX.chkTargetUse, checkBoxTarget.Enabled);

            m_ctrlDef.Set(ControlState.INDEX.chkNonSup, checkBoxNonSupport.Checked);
            m_ctrlDef.Set(ControlState.INDEX.chkNonSupUse, checkBoxNonSupport.Enabled);
        }

        /// <summary>
        /// Discovers the device's OpenAPI port, sets up m_JobLogMng, then loops running
        /// bgWkTestAuth and re-prompting for passwords until the device accepts them or a limit or
        /// error ends the loop. Only on success are the accepted credentials stored in the m_
        /// fields.
        /// </summary>
        private bool AuthProcOpenAPI(ref bool bCancel)
        {
            // These are cleared first, so every failed or cancelled attempt leaves the fields
            // empty.
            m_bAdminPassSaved = false;
            m_sAdminPass = "";
            m_bOpenAPIPassSaved = false;
            m_sOpenAPILoginName = "";
            m_sOpenAPIPass = "";
            bCancel = false;

            string sRegName = m_target.GetValueAsString("RegistrationName");   
            string sSysName = m_target.GetValueAsString("sysName");         
            string sModelName = m_target.GetValueAsString("ModelName");     
            string sHostAddr = m_target.GetValueAsString("HostAddress");    
            String sMacAddr = m_target.GetValueAsString("MacAddress").ToUpper();

            string sPass = m_target.GetValueAsString("AdministratorPassword");
                //値受け渡し領域				
            bool bSaved = m_target.GetValueAsBoolean("IsAdminPasswordSaved");

            Bean beanOpenAPI = m_target.GetValueAsBean("OpenAPI");
            bool bInfoSaved = beanOpenAPI.GetValueAsBoolean("IsOpenApiPasswordSaved");
            string sInfoPass = beanOpenAPI.GetValueAsString("OpenApiPassword");
            StringBuilder sbInfoPass = new StringBuilder(sInfoPass, 1024);
            string sLoginName = beanOpenAPI.GetValueAsString("OpenApiLoginName");
            bool bSslFlg = beanOpenAPI.GetValueAsBoolean("SslOn");
            int nPort = beanOpenAPI.GetValueAsInteger("OpenApiPort");
            int nSslPort = beanOpenAPI.GetValueAsInteger("OpenApiSslPort");
            // The ini values are in seconds and are turned into milliseconds, for example 20
            // becomes 20000.
            int nTimeOut = GetTimeout() * 1000;
            int nTimeOutDevCap = GetTimeoutDevCap() * 1000;
            int nNowPortNum = 0;
            int nNowPortNumSsl = 0;
            bool bNowSslFlg = false;
            int nNowPort = 0;

            bool bPortConvert = false;

            // If the device reports its OpenAPI configuration, the reported SSL flag picks the
            // matching port. If not, the SSL port from the Bean is tried first, and bPortConvert
            // allows one fall back to the plain port after a connect timeout.
            if (m_JobLogMng.GetOpenApiConfig(sHostAddr, nTimeOutDevCap, ref bNowSslFlg, ref nNowPortNum, ref nNowPortNumSsl))
            {
                nNowPort = bNowSslFlg ? nNowPortNumSsl : nNowPortNum;
                bPortConvert = false;
            }
            else
            {
                bNowSslFlg = true;
                nNowPort = nSslPort;
                bPortConvert = true;
            }

            m_prog.MoveSmooth(m_nAryProgPer[2]);

            // Points the manager at the host and port; it must be set before Initialize and before
            // every later request.
            if (!m_JobLogMng.SetMfpInfo(sHostAddr, nNowPort, bNowSslFlg, nTimeOut))
            {
                return false;
            }

            // Of the initialization errors, only a function-version mismatch is recorded as a
            // specific reason; every failure returns false.
            LogManageErrorCode UnInitLMU = m_JobLogMng.Initialize();
            if (UnInitLMU != LogManageErrorCode.LMU_NO_ERROR)
            {
                if (UnInitLMU == LogManageErrorCode.LMU_INVALID_MFP_FUNC_VERSION)
                {
                    m_eErrCodeThrd = THREAD_ERR.InvalidFuncVer;
                }
                return false;
            }

            int nSucessCountAdmin = 0;
            int nSucessCountInfo = 0;

            //管理者パスワードを入力
            if (!bSaved)
            {
                // Without a saved administrator password, the user is asked before any network
                // test. Cancelling returns false with bCancel set to true.
                string sDummyLoginName = "";
                bCancel = false;
                if (!OpenAuthWindow(0, sRegName, sModelName, sHostAddr, sSysName, ref sPass, ref bSaved, ref sDummyLoginName, ref bCancel))
                {
                    return false;
                }
                m_formPar.Refresh();
                m_prog.Refresh();
            }
            // Counts how many tries each credential has had. Two failed tries end the method. With
            // a saved OpenAPI password the count starts at 1, so one re-prompt is allowed. Without
            // one it starts at 0, so the first failure re-prompts without a warning and two more
            // entries are allowed.
            nSucessCountAdmin = nSucessCountAdmin + 1;
            if (bInfoSaved == true)
            {
                nSucessCountInfo = nSucessCountInfo + 1;
            }

            bool isRetry;
            // Every caller packs the login name, the OpenAPI password and the administrator
            // password in that order.
            PackPassword pack = new PackPassword();
            do
            {
                isRetry = false;
                pack.Set(sLoginName, sInfoPass, sPass);
                m_bCompleteTh = false;
                // A BackgroundWorker cannot be started while it is busy. This loop waits for
                // completion before the next pass, so the worker is idle each time it is started
                // here.
                bgWkTestAuth.RunWorkerAsync(pack);

                int beforePer = m_prog.GetPos();
                int emulateCnt = 0;
                while (!m_bCompleteTh)
                {
                    //待機中にメッセージ処理を実行
                    Application.DoEvents();
                    System.Threading.Thread.Sleep(50);
                    emulateCnt = emulateCnt + 1;
                    if (emulateCnt == 10)
                    {
                        // During authentication the creeping bar stops at 40, the point
                        // FuncOpenAPIStart jumps to afterwards.
                        beforePer = Math.Min(beforePer + 1, 40);
                        m_prog.SetPos(beforePer);
                        emulateCnt = 0;
                    }
                }

                LogManageErrorCode nRes = m_LmuErrCodeTh;

                switch (nRes)
                {
                    // If neither name reaches 9 UTF-8 bytes, the method returns false with no
                    // dialog. Otherwise this case is handled like LMU_OPENAPI_EXTAUTHFAILED.
                    case LogManageErrorCode.LMU_OPENAPI_EXTACCOUNTERROR:
                        Encoding enc = Encoding.GetEncoding("UTF-8");
                        // UTF-8 byte counts, for example a 9-character ASCII login name counts as
                        // 9 bytes and takes the re-prompt path.
                        int byteCountUser = enc.GetByteCount(sLoginName);
                        int byteCountPass = enc.GetByteCount(sInfoPass);

                        //ダイアログをキャンセル押下時にLOGINNAMEとINFOが''のままLMU_OPENAPI_EXTACCOUNTERRORが返ってくることがあるので
                        //その場合は認証情報設定ダイアログに移行する（バイト数判定のif文で判定）
                        if (byteCountUser >= 9 || byteCountPass >= 9)
                        {
                            // The warning appears only if an earlier try was made with real
                            // credentials; with a count of 2 the method gives up.
                            if (nSucessCountInfo > 0)
                            {
                                MessageBox.Show(Message.V12_OpenAPIAuth_OwnGen_IncorrectNameOrPass, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            }
                            if (nSucessCountInfo == 2)
                            {
                                return false;
                            }
                            // The fields are emptied so the dialog's values replace them; a
                            // cancelled dialog returns false at once.
                            sInfoPass = "";
                            sLoginName = "";
                            bCancel = false;
                            if (!OpenAuthWindow(1, sRegName, sModelName, sHostAddr, sSysName, ref sInfoPass, ref bInfoSaved, ref sLoginName, ref bCancel))
                            {
                                return false;
                            }
                            m_formPar.Refresh();
                            m_prog.Refresh();
                            nSucessCountInfo = nSucessCountInfo + 1;
                            isRetry = true;
                        }
                        else
                        {
                            return false;
                        }
                        break;
                    // Rejected OpenAPI login: same try counting as the account-error case, then
                    // the OpenAPI dialog (type 1).
                    case LogManageErrorCode.LMU_OPENAPI_EXTAUTHFAILED:
                        if (nSucessCountInfo > 0)
                        {
                            MessageBox.Show(Message.V12_OpenAPIAuth_OwnGen_IncorrectNameOrPass, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }
                        if (nSucessCountInfo == 2)
                        {
                            return false;
                        }
                        sInfoPass = "";
                        sLoginName = "";
                        bCancel = false;
                        if (!OpenAuthWindow(1, sRegName, sModelName, sHostAddr, sSysName, ref sInfoPass, ref bInfoSaved, ref sLoginName, ref bCancel))
                        {
                            return false;
                        }
                        m_formPar.Refresh();
                        m_prog.Refresh();
                        nSucessCountInfo = nSucessCountInfo + 1;
                        isRetry = true;
                        break;
                    // Rejected administrator password: a warning is always shown. The second
                    // failure ends the method; otherwise the administrator dialog (type 0) asks
                    // again.
                    case LogManageErrorCode.LMU_AUTH_IDPASSWORD_ERROR:
                        MessageBox.Show(Message.V12_AdminPass_IncorrectPass, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        if (nSucessCountAdmin == 2)
                        {
                            return false;
                        }
                        string sDummyLoginName = "";
                        sPass = "";
                        bCancel = false;
                        if (!OpenAuthWindow(0, sRegName, sModelName, sHostAddr, sSysName, ref sPass, ref bSaved, ref sDummyLoginName, ref bCancel))
                        {
                            return false;
                        }
                        m_formPar.Refresh();
                        m_prog.Refresh();
                        nSucessCountAdmin = nSucessCountAdmin + 1;
                        isRetry = true;
                        break;
                    // A connect timeout is retried only on the first SSL attempt when the port was
                    // guessed. Every other timeout fails.
                    case LogManageErrorCode.LMU_OPENAPI_CONNECTTIMEOUT:
                        //openAPIがHTTPSの時だけフォールバック処理を実行する
                        if (!bPortConvert)
                        {
                            return false;
                        }
                        else
                        {
                            //HTTPSでの接続失敗時はHTTPでフォールバック処理
                            nNowPort = nPort;
                            // Falls back to the plain port from the Bean, then sets up the manager
                            // again before the next test.
                            bNowSslFlg = false;
                            //再接続
                            if (!m_JobLogMng.SetMfpInfo(sHostAddr, nNowPort, bNowSslFlg, nTimeOut))
                            {
                                return false;
                            }

                            UnInitLMU = m_JobLogMng.Initialize();
                            if (UnInitLMU != LogManageErrorCode.LMU_NO_ERROR)
                            {
                                if (UnInitLMU == LogManageErrorCode.LMU_INVALID_MFP_FUNC_VERSION)
                                {
                                    m_eErrCodeThrd = THREAD_ERR.InvalidFuncVer;
                                }
                                return false;
                            }

                            // Clearing bPortConvert allows only one fallback; a second timeout
                            // returns false. The password try counts are not changed by this
                            // retry.
                            bPortConvert = false;
                            isRetry = true;
                        }
                        break;
                    // Success leaves isRetry false, which ends the loop.
                    case LogManageErrorCode.LMU_NO_ERROR:
                        break;
                    // This includes LMU_JOBLOG_CREATING from bgWkTestAuth_DoWork, which has
                    // already set m_eErrCodeThrd to JobLogCreating.
                    default:
                        return false;
                }
            } while (isRetry);

            //認証情報取得成功をWINDOWS変数に保存
            //設定した値を一時保存
            m_bAdminPassSaved = bSaved;
            // These fields are reached only after the device accepted the credentials, so later
            // reads and writes reuse a pair that worked.
            m_sAdminPass = sPass;

            m_sOpenAPILoginName = sLoginName;
            m_bOpenAPIPassSaved = bInfoSaved;
            m_sOpenAPIPass = sInfoPass;

            return true;
        }

        /// <summary>
        /// Type 0 opens the administrator password dialog and type 1 opens the OpenAPI login
        /// dialog, each owned by the progress window. OK resets the ref outputs and fills them from
        /// the dialog; Cancel leaves them unchanged and sets bCancel to true.
        /// </summary>
        private bool OpenAuthWindow(int nType, string sRegName, string sModelName, string sHostAddr, string sSysName,
            ref string sPass, ref bool bSaved, ref string sLoginName, ref bool bCancel)
        {
            bool bRet = false;

            // Any other type returns false without setting bCancel, so callers treat it as a
            // failure rather than a cancel.
            if (nType != 0 && nType != 1)
            {
                return bRet;
            }

            if (nType == 0)
            {
                // The administrator dialog fills only the password and the saved flag; sLoginName
                // is left unchanged.
                AdminPass dlg = new AdminPass();
                dlg.SetInfo(sRegName, sModelName, sHostAddr, sSysName, "", "", false);
                if (dlg.ShowDialog(m_prog) == DialogResult.OK)
                {
                    //初期化
                    bSaved = false;
                    sPass = "";
                    dlg.GetInfo(ref sPass, ref bSaved);
                    bRet = true;
                }
                else
                {
                    bCancel = true;
                }
            }
            else
            {
                // The OpenAPI dialog fills the login name, the password and the saved flag.
                OpenAPIAuth dlg = new OpenAPIAuth();
                dlg.SetInfo(sRegName, sModelName, sHostAddr, sSysName, "", "", "", false);
                if (dlg.ShowDialog(m_prog) == DialogResult.OK)
                {
                    sLoginName = "";
                    sPass = "";
                    bSaved = false;
                    dlg.GetInfo(ref sLoginName, ref sPass, ref bSaved);
                    bRet = true;
                }
                else
                {
                    bCancel = true;
                }
            }

            return bRet;
        }

        /// <summary>
        /// Reads LogMng.ini next to the module. In section JOBLOGVERSION it reads
        /// JobLog.Version.01, .02 and so on until the first missing key. Each value of the form
        /// major.minor is compared with the device version; for example "3.1" matches nMajor 3,
        /// nMinor 1. A missing file, or no match, returns false.
        /// </summary>
        private bool IsSupportedJobLogVersion(int nMajor, int nMinor)
        {
            //文字列定数
            const string INIT_PATH = "LogMng.ini";
            const string SECTION_NAME1 = "JobLog.Version";
            const string SECTION_NAME2 = "JOBLOGVERSION";

            //iniファイルをフルパス取得
            string strCurrent = this.GetType().Module.FullyQualifiedName;
            // Finds the ini beside the loaded module file rather than in the working directory.
            string strDirectory = Path.GetDirectoryName(strCurrent);
            string strFilePath = Path.Combine(strDirectory, INIT_PATH);

            //ファイルが存在しない時は非対応
            if (File.Exists(strFilePath) == false)
            {
                return false;
            }

            //ProfIOクラスにiniファイルの絶対パスを渡す
            ProfIO.SetFileName(strFilePath);

            //ini読み込みフラグ
            bool bResult = true;

            //iniのJoblog.Versionセクションを読み込む用
            int i = 1;

            //バージョン情報格納用
            List<string> strAryVersion = new List<string>();

            //探索用
            while (bResult)
            {
                //値代入用
                String strBuf = "";

                //キーを作成
                String sKey = String.Format("{0}.{1:D2}", SECTION_NAME1, i);

                //iniファイルから値を取得し、取得出来なかったら探索終了
                if (!ProfIO.Read(SECTION_NAME2, sKey, ref strBuf))
                {
                    // Reading stops at the first gap, so a missing .02 hides any .03 that follows.
                    bResult = false;
                    break;
                }

                //配列に格納
                strAryVersion.Add(strBuf);
                //増やして次へ
                ++i;
            }

            //配列分回して合致するものを探す
            foreach (string sVersion in strAryVersion)
            {
                //形式が正しい形ならば分割
                string[] aryMMV = sVersion.Split('.');
                // Values that do not split into exactly two parts are skipped.
                if (aryMMV.Length == 2)
                {
                    //空白を消す
                    aryMMV[0].Trim();
                    aryMMV[1].Trim();

                    // A part that is not a number makes Convert throw. The value is skipped and
                    // the search moves on to the next entry.
                    try
                    {
                        //String型をint型に変換
                        int iAryInpMajor = Convert.ToInt32(aryMMV[0]);
                        int iAryInpMinor = Convert.ToInt32(aryMMV[1]);

                        //合致したかを判断
                        if ((iAryInpMajor == nMajor) && (iAryInpMinor == nMinor))
                        {
                            return true;
                        }
                    }
                    catch (Exception)
                    {
                        continue;
                    }
                }
            }
            return false;
        }

        /// <summary>
        /// Returns the request timeout in seconds: 20 when LogMng.ini is missing, and also 20 when
        /// the key is absent, through the default passed to GetPrivateProfileInt.
        /// </summary>
        private int GetTimeout()
        {
            //文字列定数
            const string INIT_PATH = "LogMng.ini";
            const string SECTION_NAME = "OpenAPI";
            const string KEY_NAME = "OpenAPI.Timeout.AppRequest";
            //初期値
            int nInitTimeout = 20;

            //iniファイルをフルパス取得
            string strCurrent = this.GetType().Module.FullyQualifiedName;
            string strDirectory = Path.GetDirectoryName(strCurrent);
            string strFilePath = Path.Combine(strDirectory, INIT_PATH);

            //ファイルが存在しない時は初期値
            if (File.Exists(strFilePath) == false)
            {
                // Without the ini file the built-in default applies.
                return nInitTimeout;
            }
            
            //なかったら下の引数で初期化している20を返す
            nInitTimeout = (int)IniFileIO.GetPrivateProfileInt(SECTION_NAME, KEY_NAME, 20, strFilePath);

            return nInitTimeout;
        }

         /// <summary>
         /// Same as GetTimeout but for the device capability query, used for port discovery, with a
         /// default of 30 seconds.
         /// </summary>
         private int GetTimeoutDevCap()
        {
            //文字列定数
            const string INIT_PATH = "LogMng.ini";
            const string SECTION_NAME = "OpenAPI";
            const string KEY_NAME = "OpenAPI.Timeout.GetDevCapability";
            //初期値
            int nInitTimeout = 30;

            //iniファイルをフルパス取得
            string strCurrent = this.GetType().Module.FullyQualifiedName;
            string strDirectory = Path.GetDirectoryName(strCurrent);
            string strFilePath = Path.Combine(strDirectory, INIT_PATH);

            //ファイルが存在しない時は初期値
            if (File.Exists(strFilePath) == false)
            {
                return nInitTimeout;
            }
            
            //なかったら下の引数で初期化している30を返す
            nInitTimeout = (int)IniFileIO.GetPrivateProfileInt(SECTION_NAME, KEY_NAME, 30, strFilePath);

            return nInitTimeout;
        }

        /// <summary>
        /// Reads SrchMIB.conf twice: the first pass looks for an OIDOpenAPI= line whose pattern
        /// matches the device OID, the second for an OIDOpenAPIExclude= line. The result is true
        /// only for an include match without an exclude match. A missing file or any read error
        /// gives false.
        /// </summary>
        private bool IsOpenAPIDev(Bean target)
        {
            //文字列定数
            const string INIT_PATH = "SrchMIB.conf";
            const string INCLUDE_KEY_NAME = "OIDOpenAPI=";
            const string EXCLUDE_KEY_NAME = "OIDOpenAPIExclude=";

            //検索結果用
            bool bResult = false;
            //検索結果用（非適合用）
            bool bResultExclude = false;
            //iniファイルをフルパス取得
            string strCurrent = this.GetType().Module.FullyQualifiedName;
            // The configuration file is looked up beside the module.
            string strDirectory = Path.GetDirectoryName(strCurrent);
            string strFilePath = Path.Combine(strDirectory, INIT_PATH);

            //機種OIDと同じ値を読み込む
            string sOid = target.GetValueAsString("sysObjectID");
            //機種OIDの置換
            string sReplaceOid = "";

            //スペース除去
            sReplaceOid = sOid.Trim();

            //ファイルが存在しない時は判定出来ないので何もしない
            if (File.Exists(strFilePath) == false)
            {
                return false;
            }

            try
            {
                // Each pass opens the file again, so the include and exclude searches each start
                // at the first line.
                using (StreamReader read = new StreamReader(strFilePath))
                {
                    //読み込める行があれば
                    string strLine = "";
                    // Lines are trimmed, and comment lines starting with # and empty lines are
                    // skipped. The key may appear anywhere in a line, but the pattern is taken as
                    // everything after the first key-length characters. The first matching line
                    // ends the pass.
                    while ((strLine = read.ReadLine()) != null)
                    {
                        //空白文字削除
                        strLine = strLine.Trim();

                        //行頭が#ではない場合、かつ空白文字ではないかつ含まれているならば
                        if ((strLine.StartsWith("#") != true) && (strLine != "") && (strLine.IndexOf(INCLUDE_KEY_NAME) != -1))
                        {
                            //文字無し＆IsMatch検索で合致するヤツがいたら判断
                            string strMatch = strLine.Remove(0, INCLUDE_KEY_NAME.Length);

                            /*検索元、検索条件でサーチ*/
                            if (RegSearch(strMatch, sReplaceOid))
                            {
                                //マッチしたらFLAGを立てる
                                bResult = true;
                                break;
                            }
                        }
                    }
                }

                //対象外確認用
                using (StreamReader read = new StreamReader(strFilePath))
                {
                    //読み込める行があれば
                    string strLine = "";
                    // The exclude pass uses the same line rules and overrides a positive include
                    // match.
                    while ((strLine = read.ReadLine()) != null)
                    {
                        //空白文字削除
                        strLine = strLine.Trim();

                        //行頭が#ではない場合、かつ空白文字ではないかつ含まれているならば
                        if ((strLine.StartsWith("#") != true) && (strLine != "") && (strLine.IndexOf(EXCLUDE_KEY_NAME) != -1))
                        {
                            //文字無し＆IsMatch検索で合致するヤツがいたら判断
                            string strMatch = strLine.Remove(0, EXCLUDE_KEY_NAME.Length);

                            /*検索元、検索条件でサーチ*/
                            if (RegSearch(strMatch, sReplaceOid))
                            {
                                //マッチしたらFLAGを立てる
                                bResultExclude = true;
                                break;
                            }
                        }
                    }
                }

            }
            catch (Exception)
            {
                // Any I/O or regex error counts as a device without OpenAPI.
                return false;
            }

            //対象機種だった場合
            if (bResult)
            {
                //非適合処理
                if (bResultExclude)
                {
                    //マッチしていたら、OpenAPI以外
                    bResult = false;
                }
            }

            //結果を返す
            return bResult;

        }

        /// <summary>
        /// Turns a configuration pattern into a regex. A star becomes one or more digits. A pattern
        /// starting with ^ is a prefix match: dots are escaped and any further digits and dots may
        /// follow. Otherwise the whole OID must match.
        /// </summary>
        private bool RegSearch(string sSrc, string sDest)
        {
            string sRep;

            //*を正規表現に変換
            sRep = sSrc.Replace("*", "[0-9]{1,}");

            // Example: "^1.3.6.*" becomes "^^1\.3\.6\.[0-9]{1,}[0-9.]*", which matches
            // "1.3.6.5.2".
            if (sRep.StartsWith("^"))
            {
                //「^」スタートの場合は「^port.10.」なので「^」の後ろを検索
                sRep = sRep.Replace(".", @"\.");
                sRep = "^" + sRep;
                //変換した正規表現の結果文字は正規表現にかかわらず最後の文字とする
                sRep = sRep + "[0-9.]*";
            }
            else
            {
                //「$」だった場合

                //変換した正規表現の結果文字は正規表現にかかわらず最後の文字とする（1.0.0.0等で出たらそこまでになる）
                sRep = "^" + sRep;
                // Example: "1.3.*" becomes "^1.3.[0-9]{1,}$". In this branch the dots are not
                // escaped, so each one matches any single character.
                sRep = sRep + "$";
            }

            return Regex.IsMatch(sDest, sRep);
        }

        /// <summary>
        /// Besides keeping the two radio buttons exclusive, choosing Enable makes the target box
        /// editable.
        /// </summary>
        private void radioButtonEnable_CheckedChanged(object sender, EventArgs e)
        {
            if (radioButtonEnable.Checked)
            {
                radioButtonDisable.Checked = false;
                checkBoxTarget.Enabled = true;
            }
        }

        /// <summary>
        /// Choosing Disable makes the target box read-only, but its checked value is kept.
        /// </summary>
        private void radioButtonDisable_CheckedChanged(object sender, EventArgs e)
        {
            if (radioButtonDisable.Checked)
            {
                radioButtonEnable.Checked = false;
                checkBoxTarget.Enabled = false;
            }
        }

        /// <summary>
        /// Initializes KMComFulWrapper with the application name, ComInfo.ini and the plugin's
        /// culture, then reads the HDD-full operation from the device. On success it selects the
        /// radio button and queues the password returned by the native call; on failure it shows a
        /// warning. It returns m_bSelected.
        /// </summary>
        private bool FuncTcpStart()
        {
            Int32 iRet = 0;
            Int32 nOperation = 0;
            Int32 nErrType = 0;
            
            //JobLogMngLocaleクラス用の文字列
	        String psLanguage;
	        String psRegion;

	        //文字列の初期化
	        psLanguage = null;
	        psRegion = null;

            //psLanguageの初期化用
	        CultureInfo  ci = new CultureInfo(m_lmuPlugin.Language);
	
	        // A specific culture such as "ja-JP" gives psLanguage "ja-JP" and, through its parent,
	        // psRegion "ja". A neutral culture such as "ja" leaves psLanguage null and sets
	        // psRegion to "ja".
	        if( (ci.CultureTypes & CultureTypes.SpecificCultures) > 0 )
	        {
		        psLanguage = ci.Name;
		        ci = ci.Parent;
	        }
	
	        if( (ci.CultureTypes & CultureTypes.NeutralCultures) > 0 )
	        {
		        psRegion = ci.Name;
	        }

            // The settings file sits under the plugin's document folder in Settings\ComInfo.ini.
            string sDocPath = Path.Combine(  m_lmuPlugin.DocumentFolder, "Settings\\ComInfo.ini");
            // A nonzero result from KMCF_Initialize is treated as success here.
            if (KMComFulWrapper.KMCF_Initialize(Application.ProductName, sDocPath, psLanguage, psRegion) != 0)
            {
                m_bInitKMComFulWrapper = true;

                string sRegName = m_target.GetValueAsString("RegistrationName");   //登録名称
                string sSysName = m_target.GetValueAsString("sysName");            //ｼｽﾃﾑ名
                string sModelName = m_target.GetValueAsString("ModelName");        //機種名
                string sHostAddr = m_target.GetValueAsString("HostAddress");       //ﾎｽﾄｱﾄﾞﾚｽ
                String sMacAddr = m_target.GetValueAsString("MacAddress").ToUpper(); //MACｱﾄﾞﾚｽ
                string sPass = m_target.GetValueAsString("AdministratorPassword");
                // A 1024-character buffer, given with its capacity, lets the native call return a
                // password the user typed. ibSaved passes the saved flag in and out as 0 or 1.
                StringBuilder sb = new StringBuilder(sPass, 1024);
                bool bSaved = m_target.GetValueAsBoolean("IsAdminPasswordSaved");
                int ibSaved = bSaved ? 1 : 0;
                int iPort = m_target.GetValueAsInteger("TcpSocketPort");
                int iSslPort = m_target.GetValueAsInteger("TcpSocketSslPort");

                // The parent window handle is passed so that any window the native side opens has
                // an owner.
                iRet = KMComFulWrapper.KMCF_GetOperationofHDDFull(
                                    m_formPar.Handle,
                                    sHostAddr,
                                    sMacAddr,
                                    sRegName,
                                    sSysName,
                                    sModelName,
                                    sb, sb.MaxCapacity, ref ibSaved, iPort, iSslPort, ref nOperation, ref nErrType);
                // A nonzero return is success. Operation 0 selects Overwrite and anything else
                // selects Stop.
                if (iRet != 0)
                {
                    m_bSelected = true;
                    m_nOperation = nOperation;
                    if (nOperation == 0)
                    {
                        radioButtonOverwrite.Checked = true;
                    }
                    else
                    {
                        radioButtonStop.Checked = true;
                    }
                    // A saved password is queued for FuncTcpEnd to copy into the Bean.
                    m_bUpdatePassword = (ibSaved == 0 ? false : true);
                    m_bAdminPassSaved = (ibSaved == 0 ? false : true);
                    m_sAdminPass = sb.ToString();
                }
                else
                {
                    m_bSelected = false;
                    // Only error type 0 leads to a message here; other types return false without
                    // a warning.
                    if (nErrType == 0)
                    {
                        uint uiErrCode = KMComFulWrapper.KMCF_GetErrCode();
                        // Error codes 220 and 9110 are shown as an unsupported log version; every
                        // other code is shown as a read failure.
                        if (uiErrCode == 220 || uiErrCode == 9110)
                        {
                            MessageBox.Show(Message.RegistPanel_InvalidLogVersion, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }
                        else
                        {
                            MessageBox.Show(Message.RegistPanel_FailedGetHDDFull, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
                        }
                    }
                }
            }
            else
            {
                // The warning is shown here, and FuncTcpEnd later sees the flag cleared and
                // refuses to write.
                m_bInitKMComFulWrapper = false;

                MessageBox.Show(Message.RegistPanel_FailedGetHDDFull, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }

            return m_bSelected;
        }

        /// <summary>
        /// Saves on the TCP path. On failure it fills m_sErrMsg and m_ErrControl for
        /// GetErrorMessage and GetErrorControl, and restores the radio buttons to what was loaded.
        /// </summary>
        private bool FuncTcpEnd(Bean target, bool isClosing)
        {
            Int32 iRet = 0;
            Int32 nOperation = 0;
            Int32 nErrType = 0;
            Int32 nErrAdm = 0;

            // Error outputs are reset so an earlier failure is not reported after this call.
            m_sErrMsg = null;
            m_ErrControl = null;

            // The target flag is stored on every call, closing or not.
            target.SetValue("IsLMUTargetDevice", checkBoxTarget.Checked);

            // A non-closing call only copies queued credentials into the Bean.
            if (!isClosing)
            {
                if (m_bUpdatePassword)
                {
                    target.SetValue("AdministratorPassword", m_sAdminPass);
                    target.SetValue("IsAdminPasswordSaved", m_bAdminPassSaved);
                    m_bUpdatePassword = false;
                }
                return true;
            }

            // The closing save runs once per Load.
            if (!m_bOnce)
            {
                return true;
            }

            // Neither radio button is checked, which happens when the read failed, so nothing is
            // sent. The Bean is saved, the wrapper is released, and the call succeeds.
            if (!radioButtonOverwrite.Checked && !radioButtonStop.Checked)
            {
                if (m_bUpdatePassword)
                {
                    target.SetValue("AdministratorPassword", m_bAdminPassSaved ? m_sAdminPass : "");
                    target.SetValue("IsAdminPasswordSaved", m_bAdminPassSaved);
                    m_bUpdatePassword = false;
                }

                m_lmuPlugin.SetDeviceInfo(target);

                KMComFulWrapper.KMCF_Uninitialize();
                m_bInitKMComFulWrapper = false;

                m_bOnce = false;
                return true;
            }

            // Overwrite maps to 0 and Stop to 1, the same encoding FuncTcpStart read.
            if (radioButtonOverwrite.Checked)
            {
                nOperation = 0;
            }
            else
            {
                nOperation = 1;
            }

            // The choice is unchanged, so the device is not written. The Bean is saved and the
            // wrapper released, as in the no-choice case.
            if (m_nOperation == nOperation)
            {
                if (m_bUpdatePassword)
                {
                    target.SetValue("AdministratorPassword", m_bAdminPassSaved ? m_sAdminPass : "");
                    target.SetValue("IsAdminPasswordSaved", m_bAdminPassSaved);
                    m_bUpdatePassword = false;
                }

                m_lmuPlugin.SetDeviceInfo(target);

                KMComFulWrapper.KMCF_Uninitialize();
                m_bInitKMComFulWrapper = false;

                m_bOnce = false;
                return true;
            }

            // The wrapper was never initialized, so the change cannot be sent. The error fields
            // are filled, the radio buttons restored, and false returned.
            if (!m_bInitKMComFulWrapper)
            {
                m_sErrMsg = Message.RegistPanel_FailedSetHDDFull;
                m_ErrControl = groupBoxHDDFull;
                if (m_bSelected)
                {
                    radioButtonOverwrite.Checked = (m_nOperation == 0);
                    radioButtonStop.Checked = (m_nOperation == 1);
                }
                else
                {
                    radioButtonOverwrite.Checked = false;
                    radioButtonStop.Checked = false;
                }
                return false;
            }

            // Queued credentials are copied into the Bean before reading the values passed to the
            // native call.
            if (m_bUpdatePassword)
            {
                target.SetValue("AdministratorPassword", m_sAdminPass);
                target.SetValue("IsAdminPasswordSaved", m_bAdminPassSaved);
                m_bUpdatePassword = false;
            }
            string sRegName = target.GetValueAsString("RegistrationName");   //登録名称
            string sSysName = target.GetValueAsString("sysName");            //ｼｽﾃﾑ名
            string sModelName = target.GetValueAsString("ModelName");        //機種名
            string sHostAddr = target.GetValueAsString("HostAddress");       //ﾎｽﾄｱﾄﾞﾚｽ
            String sMacAddr = target.GetValueAsString("MacAddress").ToUpper();   //MACｱﾄﾞﾚｽ
            string sPass = target.GetValueAsString("AdministratorPassword"); 
            StringBuilder sb = new StringBuilder(sPass, 1024);
            // The saved flag is read from m_target while the other values come from target.
            bool bSaved = m_target.GetValueAsBoolean("IsAdminPasswordSaved");
            int ibSaved = bSaved ? 1 : 0;
            int iPort = target.GetValueAsInteger("TcpSocketPort");
            int iSslPort = target.GetValueAsInteger("TcpSocketSslPort");
       

            // Sends the chosen operation. The password buffer and ibSaved are in and out again,
            // and nErrAdm and nErrType describe a failure.
            iRet = KMComFulWrapper.KMCF_SetOperationofHDDFull(
                                m_formPar.Handle,
								sHostAddr,
                                sMacAddr,
								sRegName,
								sSysName,
								sModelName,
                                sb, sb.MaxCapacity, ref ibSaved, iPort, iSslPort,
								nOperation, ref nErrAdm, ref nErrType);
            // Zero is failure. When nErrAdm is nonzero, no message is set, so the method returns
            // false with m_sErrMsg still null.
            if (iRet == 0)
            {
                if (nErrAdm == 0)
                {
                    // Error type 1 is shown as no HDD; otherwise codes 220 and 9110 mean an
                    // unsupported log version and anything else a set failure.
                    if (nErrType == 1)
                    {
                        m_sErrMsg = Message.RegistPanel_FailedSetHDDFull_NoHDD;
                    }
                    else
                    {
                        uint uiErrCode = KMComFulWrapper.KMCF_GetErrCode();
                        if (uiErrCode == 220 || uiErrCode == 9110)
                        {
                            m_sErrMsg = Message.RegistPanel_InvalidLogVersion;
                        }
                        else
                        {
                            m_sErrMsg = Message.RegistPanel_FailedSetHDDFull;
                        }
                    }
                    m_ErrControl = groupBoxHDDFull;
                }

                // After a failed write the radio buttons show the loaded operation again, or
                // neither if none was loaded.
                if (m_bSelected)
                {
                    radioButtonOverwrite.Checked = (m_nOperation == 0);
                    radioButtonStop.Checked = (m_nOperation == 1);
                }
                else
                {
                    radioButtonOverwrite.Checked = false;
                    radioButtonStop.Checked = false;
                }

                return false;
            }

            // When the native side reports the password as saved, the buffer's possibly new
            // password is written back into the Bean.
            if (ibSaved != 0)
            {
                m_bAdminPassSaved = (ibSaved == 0 ? false : true);
                m_sAdminPass = (ibSaved == 0 ? "" : sb.ToString());
                target.SetValue("AdministratorPassword", m_bAdminPassSaved ? m_sAdminPass : "");
                target.SetValue("IsAdminPasswordSaved", ((ibSaved == 0) ? false : true));
            }

            m_lmuPlugin.SetDeviceInfo(target);

            // The wrapper is released after every completed write, and FuncTcpStart runs again on
            // the next Load.
            KMComFulWrapper.KMCF_Uninitialize();
            m_bInitKMComFulWrapper = false;

            m_bOnce = false;
            return true;
        }

        /// <summary>
        /// Null unless the latest FuncTcpEnd failed with a message; the OpenAPI path never sets it.
        /// </summary>
        public string GetErrorMessage()
        {
            return m_sErrMsg;
        }

        public Control GetErrorControl()
        {
            return m_ErrControl;
        }

        /// <summary>
        /// Runs on a worker thread. If the device reports that a job log is being created, the
        /// result is LMU_JOBLOG_CREATING with reason JobLogCreating. Otherwise, including when that
        /// check itself fails, the result is whatever TestAuthentication returns.
        /// </summary>
        private void bgWkTestAuth_DoWork(object sender, DoWorkEventArgs e)
        {
            
            //サーバー証明書検証時の失敗チェックのダミー
            X509Certificate cert = new X509Certificate();
            PackPassword pack = (PackPassword)e.Argument;
            string sLoginName = "";
            string sPass = "";
            string sInfoPass = "";
            pack.Get(ref sLoginName, ref sPass, ref sInfoPass);

            bool bLogOut = false;
            // The same certificate object is passed by reference to both calls.
            LogManageErrorCode nRes = m_JobLogMng.IsLogFileCreating(sLoginName, sPass, ref bLogOut, ref cert);
            if (nRes == LogManageErrorCode.LMU_NO_ERROR)
            {
                if (bLogOut == true)
                {
                    m_eErrCodeThrd = THREAD_ERR.JobLogCreating;
                    e.Result = LogManageErrorCode.LMU_JOBLOG_CREATING;
                    return;
                }
                
            }

            e.Result = m_JobLogMng.TestAuthentication(sLoginName, sPass, sInfoPass, ref cert);
        }

        /// <summary>
        /// Stores the result code first, then sets the flag that ends the wait loop in
        /// AuthProcOpenAPI.
        /// </summary>
        private void bgWkTestAuth_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            m_LmuErrCodeTh = (LogManageErrorCode)e.Result;
            m_bCompleteTh = true;
        }

        /// <summary>
        /// Worker for the read path. It checks the job-log version against LogMng.ini, looks for
        /// the receive app, reports 70, then reads the device settings. Any failure sets the result
        /// to false, with a specific reason only for an unsupported version.
        /// </summary>
        private void bgWkGetDevInfo_DoWork(object sender, DoWorkEventArgs e)
        {
            PackPassword pack = (PackPassword)e.Argument;

            string sLoginName = "";
            string sPass = "";
            string sInfoPass ="";
            pack.Get(ref sLoginName, ref sPass, ref sInfoPass);

            bool bReceive = false;
            bool bReceivePer = false;
            bool bJobLogAsynExec = false;
            int nPolicy = 0;
            bool bUseHDD = false;
            bool bUseRequestAccount = false;
            bool bUseWatchDog = false;

            LogManageErrorCode nRes;
            int iJobLogMajorVersion = -1;
            int iJobLogMinorVersion = -1;

            m_eErrCodeThrd = THREAD_ERR.None;

            // A device error here leaves the reason as None, so the generic message is shown.
            nRes = m_JobLogMng.GetJobLogVersion(sLoginName, sPass , ref iJobLogMajorVersion, ref iJobLogMinorVersion);
            if (nRes != LogManageErrorCode.LMU_NO_ERROR)
            {
                e.Result = false;
                return;
            }
            if (!IsSupportedJobLogVersion(iJobLogMajorVersion, iJobLogMinorVersion))
            {
                m_eErrCodeThrd = THREAD_ERR.InvalidJobLogVersion;
                e.Result = false;
                return;
            }

	        //OpenAPI対応機に対するジョブログ操作
	        nRes = m_JobLogMng.SearchJobApp(sLoginName, sPass, ref bReceive, ref bReceivePer);
	        if( nRes != LogManageErrorCode.LMU_NO_ERROR )
	        {
		        e.Result = false;
		        return;
	        }
            // This report lets GetDevProcOpenAPI jump the bar to 70 and raise its ceiling to 90.
            bgWkGetDevInfo.ReportProgress(70);

            nRes = m_JobLogMng.GetDeviceSetting(sLoginName, sPass, sInfoPass, ref bJobLogAsynExec, ref nPolicy, ref bUseHDD, ref bUseRequestAccount, ref bUseWatchDog);
	        if( nRes != LogManageErrorCode.LMU_NO_ERROR )
	        {
		        e.Result = false;
		        return;
	        }
            // The raw policy is passed on; GetDevProcOpenAPI maps 1 and 2 to the radio buttons.
            m_nOperationTh = nPolicy;

            // Receive counts as enabled only when the app is installed, set, and asynchronous
            // job-log handling is on.
            if (bReceive && bReceivePer!=false && bJobLogAsynExec!=false)
	        {
		        m_bLogRecvEnabledTh = true;
	        }
	        else
	        {
		        m_bLogRecvEnabledTh = false;
	        }
	
	        e.Result = true;
        }

        /// <summary>
        /// Only sets flags; the wait loop on the UI thread reads them and clears m_bCompleteOneTh.
        /// </summary>
        private void bgWkGetDevInfo_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            m_bCompleteOneTh = true;
            m_nCompletePer = e.ProgressPercentage;
        }

        /// <summary>
        /// The flag is set last so that the wait loop sees m_bSuccessTh already updated.
        /// </summary>
        private void bgWkGetDevInfo_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            if ((bool)e.Result)
            {
                m_bSuccessTh = true;
            }
            else
            {
                m_bSuccessTh = false;
            }

            m_bCompleteTh = true;
        }

        /// <summary>
        /// Worker for the write path. It reads the current device settings, changes only the parts
        /// whose radio choice differs from the snapshot, installs or removes the receive app as
        /// needed, then writes all settings back.
        /// </summary>
        private void bgWkSetDevInfo_DoWork(object sender, DoWorkEventArgs e)
        {
            const int ePolicy_HDD_Overwrite = 1;
            const int ePolicy_HDD_StopJob = 2;

            bool bReceive = false;
            int nPolicy = 0;
            bool bUseHDD = false;
            bool bUseRequestAccount = false;
            bool bUseWatchDog = false;

            PackPassword pack = (PackPassword)e.Argument;

            string sLoginName = "";
            string sPass = "";
            string sInfoPass = "";
            pack.Get(ref sLoginName, ref sPass, ref sInfoPass);

            m_eErrCodeThrd = THREAD_ERR.None;
            LogManageErrorCode nRes;
            int iJobLogMajorVersion = -1;
            int iJobLogMinorVersion = -1;

            // The version check is repeated before writing, so an unsupported device is refused
            // with the same reason as on read.
            nRes = m_JobLogMng.GetJobLogVersion(sLoginName, sPass, ref iJobLogMajorVersion, ref iJobLogMinorVersion);
            if (nRes != LogManageErrorCode.LMU_NO_ERROR)
            {
                e.Result = false;
                return;
            }
            if (!IsSupportedJobLogVersion(iJobLogMajorVersion, iJobLogMinorVersion))
            {
                m_eErrCodeThrd = THREAD_ERR.InvalidJobLogVersion;
                e.Result = false;
                return;
            }

	        // The current values fill every argument of the later SetDeviceSetting, so settings
	        // the panel does not show are written back unchanged.
	        nRes = m_JobLogMng.GetDeviceSetting(sLoginName, sPass, sInfoPass, ref bReceive, ref nPolicy, ref bUseHDD, ref bUseRequestAccount, ref bUseWatchDog);
	        if( nRes != LogManageErrorCode.LMU_NO_ERROR )
	        {
		        e.Result = false;
		        return;
	        }

            // Reporting 50 moves the bar there. A policy is changed only when a radio button was
            // newly chosen compared with the snapshot, using 1 for Overwrite and 2 for Stop as the
            // read path does.
            bgWkSetDevInfo.ReportProgress(50);

            //ジョブログ受信時の設定
            if (!m_ctrlDef.Get(ControlState.INDEX.rdoOver) && m_bRadioOverwriteTh)
	        {
                    //管理者上書き設定
                    nPolicy = ePolicy_HDD_Overwrite;
	        }
            // If both HDD radio buttons changed, Stop is checked last and wins.
            if (!m_ctrlDef.Get(ControlState.INDEX.rdoStop) && m_bRadioStopTh)
	        {			
			        //ＨＤＤ停止設定
			        nPolicy = ePolicy_HDD_StopJob;
	        }

            // Newly enabling receive checks the app first. If it is installed but not set, it is
            // removed before SetApplication installs it again.
            if (!m_ctrlDef.Get(ControlState.INDEX.rdoEnable) && m_bRadioEnableTh)
	        {
                bool bInstall = false;
		        bool bSetApp = false;

                //JobLog設定１ジョブログ受信をする設定
	            if (m_JobLogMng.SearchJobApp(sLoginName, sPass, ref bInstall, ref bSetApp) == LogManageErrorCode.LMU_NO_ERROR)
		        {
                    bgWkSetDevInfo.ReportProgress(60);

			        //Log_Receive_APP が登録されていたら、インストールされているかに関わらずアンインストール
                    if (bInstall && !bSetApp)
                    {
                        // A failed removal stops the whole write before anything else changes on
                        // the device.
                        if (m_JobLogMng.DeleteApplications(sLoginName, sPass, sInfoPass) != LogManageErrorCode.LMU_NO_ERROR)
                        {
                            e.Result = false;
                            return;
                        }
                    }

                    bgWkSetDevInfo.ReportProgress(70);
                    //Log_Receive_APP をMFPに設定
                    LogManageErrorCode nResSetApp = m_JobLogMng.SetApplication(sLoginName, sPass, sInfoPass);
                    // Only solution-key, access-denied and missing-HDD errors get a specific
                    // reason; other errors leave None.
                    if (nResSetApp != LogManageErrorCode.LMU_NO_ERROR)
                    {
                        switch (nResSetApp)
                        {
                            case LogManageErrorCode.LMU_ERR_APP_CANNOT_INSTALL:
                                m_eErrCodeThrd = THREAD_ERR.InvalidSolutionKey;
                                break;
                            case LogManageErrorCode.LMU_ERR_SET_ACCESS_DENIED:
                                m_eErrCodeThrd = THREAD_ERR.ExistBlackList;
                                break;
                            case LogManageErrorCode.LMU_MFP_HDD_NOT_INSTALLED:
                                m_eErrCodeThrd = THREAD_ERR.HddNotInstalled;
                                break;
                        }
                        e.Result = false;
                        return;
                    }
		        }
		        else
		        {
                    e.Result = false;
                    return;
		        }

                // The receive flag is switched on only after the app is in place.
                bReceive = true;
	        }
            // Newly disabling receive removes the app only if it is both installed and set, then
            // switches receive off.
            if (!m_ctrlDef.Get(ControlState.INDEX.rdoDisable) && m_bRadioDisableTh)
	        {
                bool bInstall = false;
		        bool bSetApp = false;

                //Joblog設定 ジョブログ受信はしない
	            if (m_JobLogMng.SearchJobApp(sLoginName, sPass, ref bInstall, ref bSetApp) == LogManageErrorCode.LMU_NO_ERROR)
		        {
                    bgWkSetDevInfo.ReportProgress(60);
                    // If the app is missing or not set, nothing is removed and only the flag
                    // changes.
                    if (bInstall)
			        {
                        if (bSetApp)
                        {
                            if (m_JobLogMng.DeleteApplications(sLoginName, sPass, sInfoPass) != LogManageErrorCode.LMU_NO_ERROR)
                            {
                                e.Result = false;
                                return;
                            }
				        }
		            }
		        }
		        else
		        {
                    e.Result = false;
                    return;
		        }

                bReceive = false;
            }

            // Reporting 80 precedes the final write, which sends the merged receive flag and
            // policy.
            bgWkSetDevInfo.ReportProgress(80);
            nRes = m_JobLogMng.SetDeviceSetting(sLoginName, sPass, sInfoPass, bReceive, nPolicy, bUseHDD, bUseRequestAccount, bUseWatchDog);
	        if( nRes != LogManageErrorCode.LMU_NO_ERROR )
	        {
                // A missing HDD at this step also records HddNotInstalled, so the save shows the
                // 20002 code.
                if (nRes == LogManageErrorCode.LMU_MFP_HDD_NOT_INSTALLED)
                {
                    m_eErrCodeThrd = THREAD_ERR.HddNotInstalled;
                }
                e.Result = false;
                return;
	        }
	
	        e.Result = true;
        }

        /// <summary>
        /// The same pattern as the read worker; SetDevProcOpenAPI uses m_nCompletePer to move the
        /// bar and set its next ceiling.
        /// </summary>
        private void bgWkSetDevInfo_ProgressChanged(object sender, ProgressChangedEventArgs e)
        {
            m_bCompleteOneTh = true;
            m_nCompletePer = e.ProgressPercentage;
        }

        /// <summary>
        /// Casts the result to bool; the value the worker set decides success before the wait loop
        /// ends.
        /// </summary>
        private void bgWkSetDevInfo_RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            m_bSuccessTh = (bool)e.Result;
            m_bCompleteTh = true;
        }

        /// <summary>
        /// Disposes the component container, which holds the tooltip, then the base control.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Designer layout: texts and positions come from localized resources. Only the read and
        /// write workers report progress; bgWkTestAuth only completes.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(LMURegistPanel));
            this.radioButtonOverwrite = new System.Windows.Forms.RadioButton();
            this.radioButtonStop = new System.Windows.Forms.RadioButton();
            this.groupBoxHDDFull = new System.Windows.Forms.GroupBox();
            this.labelHDDFull = new System.Windows.Forms.Label();
            this.groupBoxRecv = new System.Windows.Forms.GroupBox();
            this.radioButtonDisable = new System.Windows.Forms.RadioButton();
            this.radioButtonEnable = new System.Windows.Forms.RadioButton();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.checkBoxNonSupport = new System.Windows.Forms.CheckBox();
            this.checkBoxTarget = new System.Windows.Forms.CheckBox();
            this.groupBoxOthers = new System.Windows.Forms.GroupBox();
            this.bgWkTestAuth = new System.ComponentModel.BackgroundWorker();
            this.bgWkGetDevInfo = new System.ComponentModel.BackgroundWorker();
            this.bgWkSetDevInfo = new System.ComponentModel.BackgroundWorker();
            this.groupBoxHDDFull.SuspendLayout();
            this.groupBoxRecv.SuspendLayout();
            this.groupBoxOthers.SuspendLayout();
            this.SuspendLayout();
            // 
            // radioButtonOverwrite
            // 
            this.radioButtonOverwrite.AccessibleDescription = null;
            this.radioButtonOverwrite.AccessibleName = null;
            resources.ApplyResources(this.radioButtonOverwrite, "radioButtonOverwrite");
            this.radioButtonOverwrite.BackgroundImage = null;
            this.radioButtonOverwrite.Font = null;
            this.radioButtonOverwrite.Name = "radioButtonOverwrite";
            this.radioButtonOverwrite.TabStop = true;
            this.toolTip1.SetToolTip(this.radioButtonOverwrite, resources.GetString("radioButtonOverwrite.ToolTip"));
            this.radioButtonOverwrite.UseVisualStyleBackColor = true;
            // 
            // radioButtonStop
            // 
            this.radioButtonStop.AccessibleDescription = null;
            this.radioButtonStop.AccessibleName = null;
            resources.ApplyResources(this.radioButtonStop, "radioButtonStop");
            this.radioButtonStop.BackgroundImage = null;
            this.radioButtonStop.Font = null;
            this.radioButtonStop.Name = "radioButtonStop";
            this.radioButtonStop.TabStop = true;
            this.toolTip1.SetToolTip(this.radioButtonStop, resources.GetString("radioButtonStop.ToolTip"));
            this.radioButtonStop.UseVisualStyleBackColor = true;
            // 
            // groupBoxHDDFull
            // 
            this.groupBoxHDDFull.AccessibleDescription = null;
            this.groupBoxHDDFull.AccessibleName = null;
            resources.ApplyResources(this.groupBoxHDDFull, "groupBoxHDDFull");
            this.groupBoxHDDFull.BackgroundImage = null;
            this.groupBoxHDDFull.Controls.Add(this.labelHDDFull);
            this.groupBoxHDDFull.Controls.Add(this.radioButtonStop);
            this.groupBoxHDDFull.Controls.Add(this.radioButtonOverwrite);
            this.groupBoxHDDFull.Font = null;
            this.groupBoxHDDFull.Name = "groupBoxHDDFull";
            this.groupBoxHDDFull.TabStop = false;
            this.toolTip1.SetToolTip(this.groupBoxHDDFull, resources.GetString("groupBoxHDDFull.ToolTip"));
            // 
            // labelHDDFull
            // 
            this.labelHDDFull.AccessibleDescription = null;
            this.labelHDDFull.AccessibleName = null;
            resources.ApplyResources(this.labelHDDFull, "labelHDDFull");
            this.labelHDDFull.Font = null;
            this.labelHDDFull.Name = "labelHDDFull";
            this.toolTip1.SetToolTip(this.labelHDDFull, resources.GetString("labelHDDFull.ToolTip"));
            // 
            // groupBoxRecv
            // 
            this.groupBoxRecv.AccessibleDescription = null;
            this.groupBoxRecv.AccessibleName = null;
            resources.ApplyResources(this.groupBoxRecv, "groupBoxRecv");
            this.groupBoxRecv.BackgroundImage = null;
            this.groupBoxRecv.Controls.Add(this.radioButtonDisable);
            this.groupBoxRecv.Controls.Add(this.radioButtonEnable);
            this.groupBoxRecv.Font = null;
            this.groupBoxRecv.Name = "groupBoxRecv";
            this.groupBoxRecv.TabStop = false;
            this.toolTip1.SetToolTip(this.groupBoxRecv, resources.GetString("groupBoxRecv.ToolTip"));
            // 
            // radioButtonDisable
            // 
            this.radioButtonDisable.AccessibleDescription = null;
            this.radioButtonDisable.AccessibleName = null;
            resources.ApplyResources(this.radioButtonDisable, "radioButtonDisable");
            this.radioButtonDisable.BackgroundImage = null;
            this.radioButtonDisable.Font = null;
            this.radioButtonDisable.Name = "radioButtonDisable";
            this.radioButtonDisable.TabStop = true;
            this.toolTip1.SetToolTip(this.radioButtonDisable, resources.GetString("radioButtonDisable.ToolTip"));
            this.radioButtonDisable.UseVisualStyleBackColor = true;
            this.radioButtonDisable.CheckedChanged += new System.EventHandler(this.radioButtonDisable_CheckedChanged);
            // 
            // radioButtonEnable
            // 
            this.radioButtonEnable.AccessibleDescription = null;
            this.radioButtonEnable.AccessibleName = null;
            resources.ApplyResources(this.radioButtonEnable, "radioButtonEnable");
            this.radioButtonEnable.BackgroundImage = null;
            this.radioButtonEnable.Font = null;
            this.radioButtonEnable.Name = "radioButtonEnable";
            this.radioButtonEnable.TabStop = true;
            this.toolTip1.SetToolTip(this.radioButtonEnable, resources.GetString("radioButtonEnable.ToolTip"));
            this.radioButtonEnable.UseVisualStyleBackColor = true;
            this.radioButtonEnable.CheckedChanged += new System.EventHandler(this.radioButtonEnable_CheckedChanged);
            // 
            // checkBoxNonSupport
            // 
            this.checkBoxNonSupport.AccessibleDescription = null;
            this.checkBoxNonSupport.AccessibleName = null;
            resources.ApplyResources(this.checkBoxNonSupport, "checkBoxNonSupport");
            this.checkBoxNonSupport.BackgroundImage = null;
            this.checkBoxNonSupport.Font = null;
            this.checkBoxNonSupport.Name = "checkBoxNonSupport";
            this.toolTip1.SetToolTip(this.checkBoxNonSupport, resources.GetString("checkBoxNonSupport.ToolTip"));
            this.checkBoxNonSupport.UseVisualStyleBackColor = true;
            // 
            // checkBoxTarget
            // 
            this.checkBoxTarget.AccessibleDescription = null;
            this.checkBoxTarget.AccessibleName = null;
            resources.ApplyResources(this.checkBoxTarget, "checkBoxTarget");
            this.checkBoxTarget.BackgroundImage = null;
            this.checkBoxTarget.Font = null;
            this.checkBoxTarget.Name = "checkBoxTarget";
            this.toolTip1.SetToolTip(this.checkBoxTarget, resources.GetString("checkBoxTarget.ToolTip"));
            this.checkBoxTarget.UseVisualStyleBackColor = true;
            // 
            // groupBoxOthers
            // 
            this.groupBoxOthers.AccessibleDescription = null;
            this.groupBoxOthers.AccessibleName = null;
            resources.ApplyResources(this.groupBoxOthers, "groupBoxOthers");
            this.groupBoxOthers.BackgroundImage = null;
            this.groupBoxOthers.Controls.Add(this.checkBoxNonSupport);
            this.groupBoxOthers.Controls.Add(this.checkBoxTarget);
            this.groupBoxOthers.Font = null;
            this.groupBoxOthers.Name = "groupBoxOthers";
            this.groupBoxOthers.TabStop = false;
            this.toolTip1.SetToolTip(this.groupBoxOthers, resources.GetString("groupBoxOthers.ToolTip"));
            // 
            // bgWkTestAuth
            // 
            this.bgWkTestAuth.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bgWkTestAuth_DoWork);
            this.bgWkTestAuth.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.bgWkTestAuth_RunWorkerCompleted);
            // 
            // bgWkGetDevInfo
            // 
            this.bgWkGetDevInfo.WorkerReportsProgress = true;
            this.bgWkGetDevInfo.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bgWkGetDevInfo_DoWork);
            this.bgWkGetDevInfo.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.bgWkGetDevInfo_RunWorkerCompleted);
            this.bgWkGetDevInfo.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.bgWkGetDevInfo_ProgressChanged);
            // 
            // bgWkSetDevInfo
            // 
            this.bgWkSetDevInfo.WorkerReportsProgress = true;
            this.bgWkSetDevInfo.DoWork += new System.ComponentModel.DoWorkEventHandler(this.bgWkSetDevInfo_DoWork);
            this.bgWkSetDevInfo.RunWorkerCompleted += new System.ComponentModel.RunWorkerCompletedEventHandler(this.bgWkSetDevInfo_RunWorkerCompleted);
            this.bgWkSetDevInfo.ProgressChanged += new System.ComponentModel.ProgressChangedEventHandler(this.bgWkSetDevInfo_ProgressChanged);
            // 
            // LMURegistPanel
            // 
            this.AccessibleDescription = null;
            this.AccessibleName = null;
            resources.ApplyResources(this, "$this");
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.BackgroundImage = null;
            this.Controls.Add(this.groupBoxOthers);
            this.Controls.Add(this.groupBoxRecv);
            this.Controls.Add(this.groupBoxHDDFull);
            this.Font = null;
            this.Name = "LMURegistPanel";
            this.toolTip1.SetToolTip(this, resources.GetString("$this.ToolTip"));
            this.Load += new System.EventHandler(this.LMURegistPanel_Load);
            this.groupBoxHDDFull.ResumeLayout(false);
            this.groupBoxHDDFull.PerformLayout();
            this.groupBoxRecv.ResumeLayout(false);
            this.groupBoxRecv.PerformLayout();
            this.groupBoxOthers.ResumeLayout(false);
            this.groupBoxOthers.PerformLayout();
            this.ResumeLayout(false);

        }
    }
}
