/*
 * Hosts a log management plugin that starts and drives an external LogMng.exe child process over
 * two named pipes. Init creates a PipeServer that receives commands from the child, and ExecuteLMU
 * opens a PipeClient on first use to send it notifications. GetAction builds the action objects,
 * stores the host's device list under m_syncList and loads each device's job log flag. ExecuteLMU
 * takes one of those LMUAction objects, checks the folders and any conflicting action states,
 * starts the child if needed and waits until OnRecv sees the child's start-up message. The notify
 * methods, ExitAction and ForceExit all reuse the same client, and m_ExitEvent makes ExecuteLMU
 * wait while a shutdown is in progress. Init must run before ExecuteLMU, because the restart paths
 * use m_PipeServer.
 */
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.Text;
using System.Windows.Forms;
using DRADEVIO.bt.psda;
using DRADEVIO.bt.psda.Core;
using DRADEVIO.bt.psda.Core.DataContainer;
using DRADEVIO.bt.psda.Core.DataContainer.BeanDefine;
using DRADEVIO.bt.psda.Core.PluginAppInterface;
using DRADEVIO.bt.psda.Core.PluginAppInterface.pluginInterface;
using DRADEVIO.bt.psda.Core.XMLCommandParser;
using Microsoft.Win32;
using System.IO;
using System.Xml;
using System.Threading;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
    /// <summary>
    /// LogManageUtility プラグインのメインクラスです。
    /// </summary>
    public class LMUPlugin : IPlugin
    {
        //--------------------------------------------------------------------------------//
        // 変数
        //--------------------------------------------------------------------------------//

        /// <summary>プラグインIDを表す定数です。</summary>
        private const string m_sPluginId = "LMU";

        /// <summary>シングルインスタンスフラグです。</summary>
        static bool m_bSingleInst;

        /// <summary>IPlugin.Init() が呼ばれたか？を表すフラグです。</summary>
        bool m_bInitialize;

        /// <summary>LogMng.exe の初期化終了を通知するイベントです。</summary>
        System.Threading.AutoResetEvent m_ExecuteEvent;

        /// <summary>LogMng.exe を終了するイベントです。</summary>
        System.Threading.ManualResetEvent m_ExitEvent;
        
        /// <summary>v4コマンドの共通クラスです。</summary>
        V4CommandHelper m_v4CommandHelper;

        /// <summary>言語です。</summary>
        private string m_sLanguage;

        /// <summary>Generic版か？を表すフラグです。</summary>
        private bool m_bGeneric;

        /// <summary>ドキュメントフォルダです。</summary>
        private string m_sDocumentFolder;

        /// <summary>パイプサーバです。</summary>
        private PipeServer m_PipeServer;

        /// <summary>パイプクライアントです。</summary>
        private PipeClient m_PipeClient;

        /// <summary>直前のエラーメッセージです。</summary>
        private string m_sLastErrorMessage;

        /// <summary>直前のエラーレベルです。</summary>
        private string m_sLastErrorLevel;

        /// <summary>LogMng.exe のプロセスです。</summary>
        private System.Diagnostics.Process m_lmuProcess;

        /// <summary>デバイスリストの排他用オブジェクトです。</summary>
        private object m_syncList = new object();

        /// <summary>デバイスリストです。アクセスは排他する必要があります。</summary>
        private List<Bean> m_DeviceList;

        /// <summary>LMUが実行されているか</summary>
        private bool m_bExecute;

        /// <summary>コマンド受信イベントです。</summary>
        public event OnCommandRecvEventHandler OnCommandRecv;

        /// <summary>デバイス情報変更イベントです。</summary>
        public event OnDevInfoChangedEventHandler OnDevInfoChanged;

        //--------------------------------------------------------------------------------//
        // メソッド
        //--------------------------------------------------------------------------------//

        /// <summary>
        /// コンストラクタです。
        /// </summary>
        public LMUPlugin()
        {
            // シングルインスタンスフラグ
            if( m_bSingleInst == true ){
                // m_bSingleInst is static and only the finalizer clears it, so creating a second
                // instance throws until the first one has been garbage collected and finalized.
                throw new InvalidOperationException("２つ目のIPluginのインスタンスが作成されました。");
            }
            // Both error strings start empty rather than null, so LastErrorMessage and
            // LastErrorLevel can be read before any failure has happened.
            m_sLastErrorMessage = "";
            m_sLastErrorLevel = "";
            m_bSingleInst = true;

            // 初期化フラグ
            m_bInitialize = false;

            // イベントフラグ
            m_ExecuteEvent = new AutoResetEvent( false );
            // m_ExecuteEvent starts unsignaled, and OnRecv sets it when the child reports
            // start-up, which releases the polling loop in ExecuteLMU. m_ExitEvent starts
            // signaled, so ExecuteLMU's WaitOne passes at once. ExitAction and ExitViewer reset it
            // while they shut things down, and ExecuteLMU then blocks until it is set again.
            m_ExitEvent = new ManualResetEvent( true );

            // V4CommandHelper
            m_v4CommandHelper = new V4CommandHelper();
        }

        /// <summary>
        /// デストラクタです。
        /// </summary>
        ~LMUPlugin()
        {
            // Clearing the static flag here is what lets a later constructor call succeed instead
            // of throwing.
            m_bSingleInst = false;
        }

        /// <summary>
        /// ドキュメントフォルダを取得します。<br></br>
        /// </summary>
        public string DocumentFolder
        {
            // Init sets this to the host's DocumentFolder value with the plugin id appended, so
            // "C:\Docs" becomes "C:\Docs\LMU". It stays null until Init has run. Every path helper
            // further down builds on it, and so do the folder checks in ExecuteLMU.
            get { return m_sDocumentFolder; }
        }

        /// <summary>
        /// 言語を取得します。<br></br>
        /// <br>例 ja, en-US</br>
        /// </summary>
        public string Language
        {
            // Copied from the application context in Init and passed unchanged as the last
            // slash-prefixed argument on the LogMng.exe command line, before the optional /G.
            get { return m_sLanguage; }
        }

        /// <summary>
        /// 直前のエラーメッセージを取得します。<br></br>
        /// </summary>
        /// <returns>直前のエラーメッセージです。</returns>
        public string LastErrorMessage
        {
            get { return m_sLastErrorMessage; }
        }

        /// <summary>
        /// 直前のエラーレベルを取得します。<br></br>
        /// </summary>
        /// <returns>直前のエラーレベルです。</returns>
        public string LastErrorLevel
        {
            // Holds "E" for start-up and pipe failures and "I" for busy or conflicting-action
            // refusals, as set in ExecuteLMU and CanExecuteFunction. A successful call never
            // clears it, so after a success it still shows the last failure.
            get { return m_sLastErrorLevel; }
        }

        /// <summary>
        /// デバイスリストからデバイス情報を返します<br></br>
        /// </summary>
        /// <param name="sKey">デバイスを特定するキーです。</param>
        /// <returns>デバイス情報です。</returns>
        public Bean GetDeviceInfo( string sKey )
        {
            // m_syncList is the same lock that GetAction uses to replace the list reference and
            // SetDeviceInfo uses to swap entries, so a lookup never sees a half-updated list.
            lock( m_syncList ){
                if( m_DeviceList == null ){
                    // Only GetAction stores the list, so a lookup made before any GetAction call
                    // throws instead of returning null.
                    throw new InvalidOperationException();
                }
                foreach ( Bean bean in m_DeviceList ){
                    // Keys are compared with ordinal string equality, and the first match is
                    // returned. When nothing matches, the loop ends and the method returns null
                    // after releasing the lock.
                    if ( sKey == bean.GetValueAsString("Key") ){
                        return bean;
                    }
                }
            }
            return null;
        }

        /// <summary>
        /// LogMng.exe のプロセスが存在する場合は、プロセスにコマンドメッセージを送信します。<br></br>
        /// LogMng.exe のプロセスが存在しない場合は、ログ管理ユーティリティを実行します。<br></br>
        /// </summary>
        /// <param name="lmuAction">実行するアクションです。</param>
        /// <returns>
        /// 処理に成功した場合は、true です。<br></br>
        /// 処理に失敗した場合は、false です。<br></br></returns>
        public bool ExecuteLMU( LMUAction lmuAction )
        {

            // アクションIDを取得
            V4Action v4Action = V4CommandHelper.StringToV4Action( lmuAction.ActionId );
            // ExitEventを監視(PSDのシャットダウンとの同期)
            m_ExitEvent.WaitOne();

            // LMUプロセスが残っている時(表示状態が異常じゃなくても死んでることが有る)
            if( m_lmuProcess != null )
            {
                // By this point the call has passed m_ExitEvent, so it does not proceed while
                // ExitAction or ExitViewer holds the event reset. A child that has exited on its
                // own leaves a stale Process object behind. Dropping it, closing the client pipe
                // and restarting the server receive thread puts the plugin back in the not-started
                // state, so the child is launched again further down and m_bExecute becomes false.
                if( m_lmuProcess.HasExited == true )
                {
                    // プロセスを削除
                    m_lmuProcess = null;

                    // ビューワーが死んでいる -> パイプを閉じる
                    if( m_PipeClient != null ) 
                    {
                        m_PipeClient.Close();
                        m_PipeClient = null;
                    }
                    // サーバを作り直す
                    m_PipeServer.StopRecvThread();
                    // Stopping and restarting the receive thread, without calling Create again,
                    // gives the next child a fresh server-side listener.
                    m_PipeServer.StartRecvThread();
                }
            }

            // 起動済みのプロセスが残っていなければ未実行
            m_bExecute = ( m_lmuProcess != null );

            // NTFSでない場合はポップアップを表示する
            LogSaveDirChange logSaveDirChange = new LogSaveDirChange();
            // Three folder checks follow, each built on DocumentFolder: a log folder that is not
            // NTFS, a log folder that cannot be accessed, and an auto-export folder that cannot be
            // accessed. A dialog appears only when its check fails. Any result other than OK
            // returns false and leaves the last-error fields unchanged.
            logSaveDirChange.SetDocumentFolder( DocumentFolder );
            if( logSaveDirChange.IsLogSaveDirNTFS() == false ){
                if(logSaveDirChange.ShowDialog() != DialogResult.OK)
                {
                    return false;
                }
            }
	
            // ログ保存先フォルダにアクセスできない場合はポップアップを表示する
            LogSaveDirAccessDeny logSaveDirAccessDeny = new LogSaveDirAccessDeny();
            logSaveDirAccessDeny.SetDocumentFolder( DocumentFolder );
            if( logSaveDirAccessDeny.IsLogSaveDirAccessible() == false ){
                if (logSaveDirAccessDeny.ShowDialog() != DialogResult.OK)
                {
                    return false;
                }
            }

            // 自動出力先フォルダにアクセスできない場合はポップアップを表示する
            AutoExportDirAccessDeny autoExportFolderConfirm = new AutoExportDirAccessDeny();
            autoExportFolderConfirm.SetDocumentFolder( DocumentFolder );
            if( autoExportFolderConfirm.IsAutoExportDirAccessible() == false ){
                if (autoExportFolderConfirm.ShowDialog() != DialogResult.OK)
                {
                    return false;
                }
            }

            // 実行可否のチェック
            if( CanExecuteFunction( lmuAction ) == false )
            {
                // Conflicting action states or an empty target list stop the call here.
                // CanExecuteFunction has already filled the error fields with an "I" message.
                return false;
            }
			
            // 最初の起動の時にログ保存先のフォルダを表示する
            LogSaveDirConfirm logSaveDirConfirm = new LogSaveDirConfirm();
            logSaveDirConfirm.SetDocumentFolder( DocumentFolder );
            // The save-folder confirmation appears only when the setting asks for it, all six LMU
            // actions are in state None, and the request is not periodical receiving. Its dialog
            // result is ignored, so the launch continues either way.
            if( logSaveDirConfirm.IsShowSaveDir() == true ){
                if( IsAnyActionExecuted() == false ){
                    if( v4Action != V4Action.LMUPeriodicalRecv )
                    {
                        logSaveDirConfirm.ShowDialog();
                    }
                }
            }

            // LogMng.exe を起動する
            if( m_lmuProcess == null )
            {
                // プラグインのバージョン番号を取得
                string sProdVersion = GetProductVersion();
                // GetProductVersion returns null when plugin.xml is missing, cannot be read or has
                // no version attribute, so a placeholder version is passed to the child instead.
                if( sProdVersion == null ) 
                {
                    // バージョンが存在しないことがある。0.0.0.0を設定。
                    sProdVersion = "0. 0. 0. 0";
                }
                // プロセス起動
                m_lmuProcess = new System.Diagnostics.Process();
				
                // LogMng.exe のパス
                string sProcessPath = Application.StartupPath + @"\plugins\LMU\runtime\LogMng.exe";
                // パラメータを生成
                string sProcessParam;
                sProcessParam = string.Format( "/\"{0}\" /\"{1}\" /v4 /{2}", sProdVersion, m_sDocumentFolder, m_sLanguage );
                if( m_bGeneric )
	                sProcessParam += " /G";

                bool bStart = false;
                // プロセス起動
                try
                {
                    // Process.Start replaces the Process object created just above. A
                    // Win32Exception becomes an "E" error and a false return. Other exception
                    // types are not caught and propagate to the caller.
                    m_lmuProcess = System.Diagnostics.Process.Start( sProcessPath, sProcessParam );
                    bStart = true;
                }
                catch( System.ComponentModel.Win32Exception )
                {
                    m_lmuProcess = null;
                    m_sLastErrorMessage = Message.ExecuteErr_CreateProcess;
                    m_sLastErrorLevel = "E";
                    bStart = false;
                }

                // プロセス起動に成功したか？
                if( !bStart )
                {
                    return false;
                }

                // Polls every 10 ms until OnRecv sets m_ExecuteEvent on the child's OnAppExecuted
                // message. There is no timeout, so the loop ends only on that signal or when the
                // child exits, which turns its exit code into the error text.
                while( m_ExecuteEvent.WaitOne( 10, false ) == false ) 
                {
                    if( m_lmuProcess.HasExited == true ) 
                    {
                        StringBuilder sb = new StringBuilder();

                        string sErrMsg;
                        // Exit code 28 selects the no-administrator message, and every other exit
                        // code uses the generic start-failure text.
                        switch( m_lmuProcess.ExitCode )
                        {
                            case 28:
                                sErrMsg = Message.ExecuteErr_CreateProcess_NoAdmin;
                                break;
                            default:
                                sErrMsg = Message.ExecuteErr_CreateProcess;
                                break;
                        };

                        // The exit code is appended in parentheses, so exit code 5 gives
                        // "<start-failure text> (5)". The same format is used below for nonzero
                        // pipe error codes.
                        sb.AppendFormat("{0} ({1})", sErrMsg, m_lmuProcess.ExitCode );
                        m_sLastErrorMessage = sb.ToString();
                        m_sLastErrorLevel = "E";
					
                        // プロセスを削除
                        m_lmuProcess = null;

                        return false;
                    }
                }
            }
            // パイプクライアントを開く
            if( m_PipeClient == null )
            {
                m_PipeClient = new PipeClient();
                // The client connects to the pipe named by GetPipeNameB, while Init's server
                // listens on GetPipeNameA, so each direction has its own pipe. A failed open
                // throws rather than returning false and leaves m_PipeClient holding the unopened
                // object.
                if( m_PipeClient.Open( V4CommandHelper.GetPipeNameB() ) == false )
                {
                    throw new InvalidOperationException();
                }
			}

            // SendNotifyCommand reports the child's answer through nErrorCode, and 0 means the
            // Execute notification was accepted.
            int nErrorCode = 0;
            // 実行を通知する
            m_v4CommandHelper.SendNotifyCommand( m_PipeClient, v4Action, NotificationID.Execute, ref nErrorCode );

            // Code 60 is reported as busy with level "I", and any other nonzero code is an "E"
            // start failure. Both branches drop the Process reference, dispose the client and
            // restart the server thread, so the next call begins from the not-started state and
            // opens a new client.
            if( nErrorCode == 60 )
            {
                // ビュワー動作中
                m_sLastErrorMessage = Message.ExecuteErr_ProcessBusy;
                m_sLastErrorLevel = "I";

                // プロセスを削除
                m_lmuProcess = null;

                // パイプを閉じる
                m_PipeClient.Dispose();
                m_PipeClient = null;

                // このパイプ名でサーバを作り直す
                m_PipeServer.StopRecvThread();
                m_PipeServer.StartRecvThread();

                return false;
            }
			else if( nErrorCode != 0 )
			{
                StringBuilder sb = new StringBuilder();

                sb.AppendFormat("{0} ({1})", Message.ExecuteErr_CreateProcess, nErrorCode );
                m_sLastErrorMessage = sb.ToString();
                m_sLastErrorLevel = "E";
				
				// プロセスを削除
				m_lmuProcess = null;

				// パイプを閉じる
				m_PipeClient.Dispose();
				m_PipeClient = null;

				// このパイプ名でサーバを作り直す
				m_PipeServer.StopRecvThread();
				m_PipeServer.StartRecvThread();

				return false;
			}

            // m_bExecute is set only after the Execute notification has succeeded. ForceExit
            // returns at once while it is false.
            m_bExecute = true;

            return true;
        }

        #region LogManageUtility.cs のメソッド

        /// <summary>
        /// Functionの実行可否のチェックを行います
        /// </summary>
        /// <param name="lmuAction">実行するアクションを指定します</param>
        /// <returns>実行できる場合はtrue、実行不可能な場合はfalseを返します</returns>
        private bool CanExecuteFunction( LMUAction lmuAction )
        {
            // アクションIDを取得
            string sActionId = lmuAction.ActionId;

            // アクションIDをV4Action型に変換
            V4Action v4Action = V4CommandHelper.StringToV4Action( sActionId );

            // Each case checks the LMU action states in a fixed order, and the first match decides
            // the message, so when several actions are active the earliest check wins. The viewer
            // and file-open actions block each other and are also blocked by receiving and export.
            // The receiving actions are blocked by the viewers, by each other and by export.
            // Export is blocked by the viewers and by receiving. Any other action skips the switch
            // and goes straight to the target checks.
            switch( v4Action )
            {
                case V4Action.LMUViewer:
                case V4Action.LMUFileOpen:

                    // ビューワーを起動しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUViewer ) == ActionState.Execute )
                    {
                        // ビュワー動作中($ViewerErrProcess)
                        m_sLastErrorMessage = Message.ExecuteErr_ProcessBusy;
                        m_sLastErrorLevel = "I";
                        // The action's own state is part of the check, so a viewer already in
                        // Execute also refuses a second viewer or file-open request.
                        return false;
                    }

                    // ファイルオープンを起動しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUFileOpen ) == ActionState.Execute )
                    {
                        // ビュワー動作中($ViewerErrProcess)
                        m_sLastErrorMessage = Message.ExecuteErr_ProcessBusy;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    // 受信ビューワーを起動しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMURecv ) == ActionState.Execute )
                    {
                        // データ受信中($LMU99lErrViewRecving)
                        m_sLastErrorMessage = Message.ExecuteErr_LMUViewer_Recving;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    // ログ受信(指定)を実行しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUSelectedRecv ) == ActionState.Execute )
                    {
                        // データ受信中($LMU99lErrViewRecving)
                        m_sLastErrorMessage = Message.ExecuteErr_LMUViewer_Recving;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    // ログ受信(定期)を実行しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUPeriodicalRecv ) == ActionState.Execute )
                    {
                        // データ受信中($LMU99lErrViewRecving)
                        m_sLastErrorMessage = Message.ExecuteErr_LMUViewer_Recving;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    // エクスポートウィザードを起動しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUExport ) == ActionState.Execute )
                    {
                        // ログエクスポート中($LMU99lErrViewExporting)
                        m_sLastErrorMessage = Message.ExecuteErr_LMUViewer_Exporting;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    break;

                case V4Action.LMURecv:
                case V4Action.LMUSelectedRecv:

                    // ビューワーを起動しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUViewer ) == ActionState.Execute )
                    {
                        // ビュワー動作中($LMU99lErrRecvViewer)
                        m_sLastErrorMessage = Message.ExecuteErr_LMURecv_Viewer;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    // ファイルオープンを起動しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUFileOpen ) == ActionState.Execute )
                    {
                        // ビュワー動作中($LMU99lErrRecvViewer)
                        m_sLastErrorMessage = Message.ExecuteErr_LMURecv_Viewer;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    // 受信ビューワーが起動されているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMURecv ) != ActionState.None )
                    {
                        // Here the test is "not None" rather than "equal to Execute", so a receive
                        // viewer or selected receive in any active state blocks, not only one in
                        // Execute. Periodical receiving and export still block only in Execute.
                        m_sLastErrorMessage = Message.ExecuteErr_LMURecv_Recv;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    // ログ受信(指定)が起動されているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUSelectedRecv ) != ActionState.None )
                    {
                        // データ受信中
                        m_sLastErrorMessage = Message.ExecuteErr_LMURecv_Recving;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    // ログ受信(定期)を実行しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUPeriodicalRecv ) == ActionState.Execute )
                    {
                        // データ受信中
                        m_sLastErrorMessage = Message.ExecuteErr_LMURecv_Recving;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    // エクスポートウィザードを起動しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUExport ) == ActionState.Execute )
                    {
                        // ログエクスポート中($LMU99lErrRecvExporting)
                        m_sLastErrorMessage = Message.ExecuteErr_LMURecv_Exporting;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    break;

                // Periodical receiving does not check its own state, so a second periodical
                // request is not refused here.
                case V4Action.LMUPeriodicalRecv:

                    // ビューワーを起動しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUViewer ) == ActionState.Execute )
                    {
                        m_sLastErrorMessage = Message.ExecuteErr_LMUPRecv_Viewer;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    // ファイルオープンを起動しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUFileOpen ) == ActionState.Execute )
                    {
                        m_sLastErrorMessage = Message.ExecuteErr_LMUPRecv_Viewer;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    // 受信ビューワーを起動しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMURecv ) == ActionState.Execute )
                    {
                        m_sLastErrorMessage = Message.ExecuteErr_LMUPRecv_Recving;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    // ログ受信(指定)を実行しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUSelectedRecv ) == ActionState.Execute )
                    {
                        m_sLastErrorMessage = Message.ExecuteErr_LMUPRecv_Recving;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    // エクスポートウィザードを起動しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUExport ) == ActionState.Execute )
                    {
                        m_sLastErrorMessage = Message.ExecuteErr_LMUPRecv_Exporting;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    break;

                // Export checks the other five actions but not LMUExport itself.
                case V4Action.LMUExport:

                    // ビューワーを起動しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUViewer ) == ActionState.Execute )
                    {
                        // ビュワー動作中($LMU99lErrExportViewer)
                        m_sLastErrorMessage = Message.ExecuteErr_LMUExport_Viewer;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    // ファイルオープンを起動しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUFileOpen ) == ActionState.Execute )
                    {
                        // ビュワー動作中($LMU99lErrExportViewer)
                        m_sLastErrorMessage = Message.ExecuteErr_LMUExport_Viewer;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    // 受信ビューワーを起動しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMURecv ) == ActionState.Execute )
                    {
                        // データ受信中($LMU99lErrExportWhileRecving)
                        m_sLastErrorMessage = Message.ExecuteErr_LMUExport_Recving;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    // ログ受信(指定)を実行しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUSelectedRecv ) == ActionState.Execute )
                    {
                        // データ受信中($LMU99lErrExportWhileRecving)
                        m_sLastErrorMessage = Message.ExecuteErr_LMUExport_Recving;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    // ログ受信(定期)を実行しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUPeriodicalRecv ) == ActionState.Execute )
                    {
                        // データ受信中($LMU99lErrExportWhileRecving)
                        m_sLastErrorMessage = Message.ExecuteErr_LMUExport_Recving;
                        m_sLastErrorLevel = "I";
                        return false;
                    }

                    break;
            }

            // 対象データなし($LMU99lErrTarget)
            if( v4Action == V4Action.LMUExport && lmuAction.TargetDeviceList.Count == 0 )
            {
                // Export needs at least one target. GetAction passes SelectedDeviceList through
                // unchanged for it, so an empty selection ends here. LMUViewer and LMURecv have no
                // such check.
                m_sLastErrorMessage = Message.ExecuteErr_LMUExport_NoTarget;
                m_sLastErrorLevel = "I";
                return false;
            }

            // ログ受信の対象デバイスなし
            if( v4Action == V4Action.LMUSelectedRecv || v4Action == V4Action.LMUPeriodicalRecv )
            {
                // For the two receiving actions, GetAction has already filtered the list to
                // devices flagged IsLMUTargetDevice. An empty list here can therefore also mean
                // that none of the selected devices qualified.
                if( lmuAction.TargetDeviceList.Count == 0 )
                {
                    m_sLastErrorMessage = Message.V12_ExecuteErr_LMURecv_NoTarget;
                    m_sLastErrorLevel = "I";
                    return false;
                }
            }

            // Reaching this point leaves the error fields untouched, so they still hold whatever
            // the last failure wrote.
            return true;
        }

        /// <summary>
        /// 何かしらのFunctionが実行中かどうかを調べます
        /// </summary>
        /// <returns>FunctionのStateが１つでもNoneでなければtrueを返します</returns>
        private bool IsAnyActionExecuted()
        {
            // Any state other than None counts, so Running makes this true as well as Execute.
            // ExecuteLMU uses it for the first-run folder dialog, and ExitAction uses it to decide
            // whether to close.
            List<ActionState> list = new List<ActionState>();
            list.Add( V4CommandHelper.GetActionState( V4Action.LMUViewer ) );
            list.Add( V4CommandHelper.GetActionState( V4Action.LMURecv ) );
            list.Add( V4CommandHelper.GetActionState( V4Action.LMUFileOpen ) );
            list.Add( V4CommandHelper.GetActionState( V4Action.LMUExport ) );
            list.Add( V4CommandHelper.GetActionState( V4Action.LMUSelectedRecv ) );
            list.Add( V4CommandHelper.GetActionState( V4Action.LMUPeriodicalRecv ) );

            foreach ( ActionState state in list )
            {
                if ( state != ActionState.None )
                {
                    return true;
                }
            }

            return false;
        }

        #endregion LogManageUtility.cs のメソッド

        /// <summary>
        /// App情報(コンテキスト)の変更をLMUに通知します。<br></br>
        /// </summary>
        /// <param name="sActionId">アクションIDを指定します。</param>
        /// <returns>常にtrueを返します。</returns>
        public bool NotifyChangeAppContext( string sActionId )
        {
            // SendNotifyCommand fills nErrorCode, but it is never read, so the method always
            // returns true. NotifyActivateWindow and NotifyUpdateDeviceInfo follow the same
            // pattern with different notification ids.
            int nErrorCode = 0;
            // アクションIDを取得
            V4Action v4Action = V4CommandHelper.StringToV4Action( sActionId );

            // パイプ送信
            m_v4CommandHelper.SendNotifyCommand( m_PipeClient, v4Action, NotificationID.ChangeAppContext, ref nErrorCode );
            return true;
        }

        /// <summary>
        /// アクションをアクティベート（動作中なら前面化）します。<br></br>
        /// </summary>
        /// <param name="sActionId">アクションIDを指定します。</param>
        /// <returns>常にtrueを返します。</returns>
        public bool NotifyActivateWindow(string sActionId)
        {
            int nErrorCode = 0;

            // アクションIDを取得
            V4Action v4Action = V4CommandHelper.StringToV4Action( sActionId );

            // パイプ送信
            m_v4CommandHelper.SendNotifyCommand( m_PipeClient, v4Action, NotificationID.Activate, ref nErrorCode );
            return true;
        }

        /// <summary>
        /// デバイス情報の変更をLMUに通知します。<br></br>
        /// </summary>
        /// <param name="sActionId">アクションIDを指定します。</param>
        /// <returns>常にtrueを返します。</returns>
        public bool NotifyUpdateDeviceInfo( string sActionId )
        {
            int nErrorCode = 0;

            // アクションIDを取得
            V4Action v4Action = V4CommandHelper.StringToV4Action( sActionId );

            // パイプ送信
            m_v4CommandHelper.SendNotifyCommand( m_PipeClient, v4Action, NotificationID.UpdateDeviceInfo, ref nErrorCode );
            return true;
        }

        /// <summary>
        /// アクションの終了を実行指示します。<br></br>
        /// </summary>
        /// <param name="sActionId">アクションIDを指定します。</param>
        /// <returns>常にtrueを返します。</returns>
        public bool ExitAction( string sActionId )
        {
            // イベントフラグをリセット
            m_ExitEvent.Reset();

            // 何かのアクションが実行中か？
            if( IsAnyActionExecuted() == true )
            {
                // イベントフラグを確定
                m_ExitEvent.Set();

                // アクションが実行中の場合、PSDを終了できません。
                return true;
            }

            // パイプクライアントをCloseする
            if( m_PipeClient != null )
            {
                // Reached only when all six actions are in state None. m_ExitEvent stays reset
                // through the close and the wait, so a concurrent ExecuteLMU stays blocked until
                // the child has gone. When an action was still active, the event was set again and
                // true was returned without closing anything.
                m_PipeClient.Close();
                m_PipeClient = null;
            }

            // LMUプロセスが終了するまで待機
            if( m_lmuProcess != null )
            {
                // WaitForExit has no timeout and blocks this call until the child process ends.
                m_lmuProcess.WaitForExit();
                m_lmuProcess = null;
            }

            // イベントフラグを確定
            m_ExitEvent.Set();

            return true;
        }

        /// <summary>
        /// アプリケーション終了時の確認ダイアログ表示を行うかを調べます。<br></br>
        /// 確認ダイアログを表示する場合はtrueを返します。<br></br>
        /// 確認ダイアログを表示しない場合はfalseを返します。<br></br>
        /// </summary>
        /// <param name="sActionId">アクションIDを指定します。</param>
        /// <returns>確認ダイアログを表示する場合はtrueを返します。</returns>
        public bool ConfirmQuit( string sActionId )
        {
            // アクションIDを取得
            V4Action v4Action = V4CommandHelper.StringToV4Action( sActionId );

            // MutexNameを取得
            string sMutexName = V4CommandHelper.GetMutexName( v4Action );

            // ログ受信(定期)以外の場合は、falseで返す
            if( v4Action != V4Action.LMUPeriodicalRecv )
            {
                // Only a periodical-receive request can ask for the confirmation dialog. Every
                // other action id returns false at once.
                return false;
            }

            // 他のアクションが起動されているかチェックする
            if( V4CommandHelper.GetActionState( V4Action.LMUViewer ) != ActionState.None )
            {
                // Any of the other five actions in a state other than None suppresses the dialog.
                return false;
            }
            if( V4CommandHelper.GetActionState( V4Action.LMURecv ) != ActionState.None )
            {
                return false;
            }
            if( V4CommandHelper.GetActionState( V4Action.LMUFileOpen ) != ActionState.None )
            {
                return false;
            }
            if( V4CommandHelper.GetActionState( V4Action.LMUExport ) != ActionState.None )
            {
                return false;
            }
            if( V4CommandHelper.GetActionState( V4Action.LMUSelectedRecv ) != ActionState.None )
            {
                return false;
            }
            // Finally, the periodical action's own state decides: Running or None returns true,
            // and Execute returns false. For example, with the other five actions in None and
            // periodical receiving Running, the dialog is shown.
            if( V4CommandHelper.GetActionState( V4Action.LMUPeriodicalRecv ) != ActionState.Execute )
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// 強制終了の指示をします。<br></br>
        /// </summary>
        /// <param name="sActionId">アクションIDを指定します。</param>
        /// <returns>常にtrueを返します。</returns>
        public bool ForceExit( string sActionId )
        {
            // アクションIDを取得
            V4Action v4Action = V4CommandHelper.StringToV4Action( sActionId );

            // パイプ送信
            int nErrorCode = 0;
            // m_bExecute is true only after ExecuteLMU has completed its Execute notification, so
            // without such a run nothing is sent or waited for.
            if( !m_bExecute )
            {
                return true;
            }
            // The Exit notification's error code is not checked. The WaitForExit that follows
            // blocks without a timeout until the child ends, and only then is the client pipe
            // closed.
            m_v4CommandHelper.SendNotifyCommand( m_PipeClient, v4Action, NotificationID.Exit, ref nErrorCode );

            // LMUプロセスが終了するまで待機
            m_lmuProcess.WaitForExit();
            m_lmuProcess = null;

            if( m_PipeClient != null )
            {
                // パイプを閉じる
                m_PipeClient.Close();
                m_PipeClient = null;
            }
            return true;
        }

        /// <summary>
        /// アクションが存在しているかをチェックします。<br></br>
        /// </summary>
        /// <param name="sActionId">アクションIDを指定します。</param>
        /// <returns>アクションの状態がNoneの場合はtrue,そうでなければfalseを返します。</returns>
        public bool IsAlive( string sActionId )
        {
            // アクションIDを取得
            V4Action v4Action = V4CommandHelper.StringToV4Action( sActionId );

            // 状態を取得
            ActionState state = V4CommandHelper.GetActionState( v4Action );

            // Returns true when the action's state is None and false when it is Execute or
            // Running.
            if( state == ActionState.None )
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// PipeServerからパイプ受信したコマンドパラメータをPluginAppIfに伝達する<br></br>
        /// バッファの中から１つのXMLパラメータを取得し、XMLCommandParserを作成する<br></br>
        /// </summary>
        /// <param name="sender">メッセージを送信したオブジェクトです。</param>
        /// <param name="args">RecvEventArgsです。</param>
        public void OnRecv( object sender, RecvEventArgs args )
        {
            // コマンドを解析する
            XMLCommandParser commandParser = new XMLCommandParser();
            // Called through m_PipeServer's OnRecv event, which Init subscribes. Each call parses
            // one XML command from the received stream before dispatching on its name.
            commandParser.ReadFromXML( args.DataStream );

            // 通信チェック
            if ( commandParser.CommandName == "OnAppExecuted" )
            {
                // LogMng.exe で初期化が終了したことを通知するイベントです。
                m_ExecuteEvent.Set();
                // OnAppExecuted is the child's start-up report. Setting m_ExecuteEvent ends
                // ExecuteLMU's polling loop, and the response goes back through the server pipe.
                m_v4CommandHelper.SendResponse( m_PipeServer, commandParser );
                return;
            }

            // プロセスIDを返して終了
            if ( commandParser.CommandName == "GetProcessID" ){
                System.Diagnostics.Process process = System.Diagnostics.Process.GetCurrentProcess();
                // The reply carries the host process's own id, not the child's.
                commandParser.Arguments.Add( "ProcessID", process.Id );
                m_v4CommandHelper.SendResponse( m_PipeServer, commandParser );
                return;
            }

            // コマンド受信イベントを発生させる
            CommandRecvEventArgs e = new CommandRecvEventArgs();
            e.XMLCommandParser = commandParser;
            e.PipeServer = m_PipeServer;
            e.V4CommandHelper = m_v4CommandHelper;
            if ( this.OnCommandRecv != null ){
                this.OnCommandRecv( this, e );
            }
        }

        /// <summary>
        /// デバイス情報をセットする
        /// </summary>
        /// <param name="deviceInfo">デバイス情報</param>
        public void SetDeviceInfo( Bean deviceInfo )
        {
            // A null argument throws before the lock is taken.
            if ( deviceInfo == null ){
                throw new ArgumentNullException();
            }
            string key = deviceInfo.GetValueAsString( "Key" );
            lock( m_syncList ){
                if( m_DeviceList == null ){
                    // With no list stored yet, the method returns quietly and raises no event,
                    // unlike GetDeviceInfo, which throws in the same case.
                    return;
                }
                // Only the first entry with an equal Key is replaced, in place in the caller's
                // list. With no match, the list is left unchanged.
                for( int i = 0; i < m_DeviceList.Count; i++ ){
                    Bean bean = m_DeviceList[i];
                    string beanKey = bean.GetValueAsString( "Key" );
                    if( key == beanKey ){
                        m_DeviceList[i] = deviceInfo;
                        break;
                    }
                }
            }
            // The event is raised outside the lock and carries the key, even when no entry
            // matched. Handlers that call GetDeviceInfo therefore do not run while m_syncList is
            // held.
            DevInfoChangedEventArgs e = new DevInfoChangedEventArgs( key );
            if ( this.OnDevInfoChanged != null ){
                this.OnDevInfoChanged( this, e );
            }
        }

        /// <summary>
        /// 他にビューワーが起動していなければ、ビューワーを終了します
        /// </summary>
        /// <param name="actionID">アクションIDを指定します</param>
        private void AutoCloseViewer( string actionID )
        {
            V4Action v4Action = V4CommandHelper.StringToV4Action(actionID);

            // Only viewer and file-open requests can reach ExitViewer, and only when none of the
            // six actions is in Execute. Other action ids do nothing. GetAction calls this for
            // every action id it recognises.
            switch( v4Action )
            {
                // ビューワーを起動した際は、他のビューワーを終了します
                case V4Action.LMUViewer:
                case V4Action.LMUFileOpen:

                    // ビューワーを起動しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUViewer ) == ActionState.Execute )
                    {
                        return;
                    }

                    // ファイルオープンを起動しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUFileOpen ) == ActionState.Execute )
                    {
                        return;
                    }

                    // 受信ビューワーを起動しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMURecv ) == ActionState.Execute )
                    {
                        return;
                    }

                    // ログ受信(指定)を実行しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUSelectedRecv ) == ActionState.Execute )
                    {
                        return;
                    }

                    // ログ受信(定期)を実行しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUPeriodicalRecv ) == ActionState.Execute )
                    {
                        return;
                    }

                    // エクスポートウィザードを起動しているか？
                    if( V4CommandHelper.GetActionState( V4Action.LMUExport ) == ActionState.Execute )
                    {
                        return;
                    }

                    // ビューワーを起動してしてなければ終了する
                    this.ExitViewer( v4Action );

                    break;
            }
        }

        /// <summary>
        /// ビューワーを終了します
        /// </summary>
        /// <param name="v4Action">終了するアクションを指定します</param>
        private bool ExitViewer( V4Action v4Action )
        {
            int result = 0;
            switch( v4Action )
            {
                case V4Action.LMUViewer:
                case V4Action.LMUFileOpen:
                    // 起動しているビューワーが無ければなにもしない
                    if( ( V4CommandHelper.GetActionState( V4Action.LMUViewer     ) != ActionState.Running ) &&
                        ( V4CommandHelper.GetActionState( V4Action.LMUFileOpen   ) != ActionState.Running ) )
                    {
                        return true;
                    }

                    // イベントフラグをリセット
                    m_ExitEvent.Reset();

                    // 終了を通知する
                    m_v4CommandHelper.SendNotifyCommand( m_PipeClient, v4Action, NotificationID.Exit, ref result );

                    // With m_ExitEvent reset and Exit sent, this loop pumps the Windows message
                    // queue and waits 10 ms at a time until the event is set again. Within this
                    // class only ExitAction sets it, and ExecuteLMU stays blocked meanwhile. The
                    // send's error code is not checked.
                    do
                    {
                        System.Windows.Forms.Application.DoEvents();
                    }
                    while( m_ExitEvent.WaitOne( 10, false ) == false );

                    return true;
            }

            // Any action other than viewer or file open returns false without sending anything.
            // AutoCloseViewer ignores the result.
            return false;
        }

        /// <summary>
        /// プラグインのバージョンを返します
        /// </summary>
        /// <returns>プラグインのバージョン 例：1.0.0.0</returns>
        private string GetProductVersion()
        {
            string sVersion = string.Empty;
            // plugin.xml のパス
            string sPluginXmlPath = Application.StartupPath + @"\plugins\LMU\plugin.xml";
            XmlDocument xmlDoc = new XmlDocument();
            // With no resolver set, external DTDs and entities referenced by plugin.xml are not
            // fetched during Load.
            xmlDoc.XmlResolver = null;

            try
            {
                xmlDoc.Load( sPluginXmlPath );
                XmlElement root = xmlDoc.DocumentElement;
                if( root == null )
                {
                    return null;
                }
                // GetAttribute returns an empty string when the attribute is missing, so both null
                // and empty map to a null result.
                sVersion = root.GetAttribute( "version" );
                if( ( sVersion == null ) || ( sVersion == string.Empty ) )
                {
                    return null;
                }
            }
            catch( XmlException )
            {
                // Any failure to load or parse the file gives null, which ExecuteLMU replaces with
                // its placeholder version.
                return null;
            }
            catch( Exception )
            {
                return null;
            }
            return sVersion;
        }



        //--------------------------------------------------------------------------------//
        // 以下 IPlugin のメソッド
        //--------------------------------------------------------------------------------//

        /// <summary>
        /// プラグインを初期化します。
        /// </summary>
        /// <param name="AppContext">アプリケーション情報を指定します。</param>
        /// <returns>成功でtrue / 失敗でfalseを返します。</returns>
        public bool Init( Bean AppContext )
        {
            // Repeat calls return true without rereading the context. Dispose clears the flag, so
            // a later Init runs in full again and builds a new server.
            if ( m_bInitialize == true ){
                return true;
            }

            // アプリケーション情報判定
            if ( AppContext == null ){
                throw new ArgumentNullException();
            }

            // 言語を保持する
            m_sLanguage = AppContext.GetValueAsString("Language");

            // Generic IDかどうかを保持する
            m_bGeneric = AppContext.GetValueAsBoolean("IsGeneric");

            // パイプの生成
            PipeServer pipeServer;
            string documentFolder = AppContext.GetValueAsString("DocumentFolder");
            // For example, DocumentFolder "C:\Docs" becomes "C:\Docs\LMU". That folder is the root
            // of all plugin files used below and by the path helpers.
            m_sDocumentFolder = Path.Combine( documentFolder, LMUPlugin.m_sPluginId );

            // ローカルログ保存フォルダを作成する
            string sSettings = null;
            string sExportedLog = null;
            string sReceivedLog = null;
            string sJobLog = null;

            // Four subfolders are created if they are missing. Settings holds LogUser.ini and the
            // per-device files, ReceivedLog is the default log root, and ExportedLog and JobLog
            // complete the set. A CreateDirectory failure propagates out of Init.
            sSettings = Path.Combine(m_sDocumentFolder, "Settings");
            sExportedLog = Path.Combine(m_sDocumentFolder, "ExportedLog");
            sReceivedLog = Path.Combine(m_sDocumentFolder, "ReceivedLog");
            sJobLog = Path.Combine(m_sDocumentFolder, "JobLog");

            // ディレクトリが存在しない場合は作成する
            if ( !Directory.Exists(sSettings) )
            {
                Directory.CreateDirectory(sSettings);
            }
            if ( !Directory.Exists(sExportedLog) )
            {
                Directory.CreateDirectory(sExportedLog);
            }
            if ( !Directory.Exists(sReceivedLog) )
            {
                Directory.CreateDirectory(sReceivedLog);
            }
            if ( !Directory.Exists(sJobLog) )
            {
                Directory.CreateDirectory(sJobLog);
            }

            // 旧バージョンからのデータ移行処理
            bool bMigrateData = false;
            string sOldVersionSetupFilePath = null;
            string sOldFilePath = null;
            string sNewFilePath = null;

            // ベースディレクトリ
            string regKeyBase;
            if (m_bGeneric)
            {
                // The registry base differs between the Generic and non-Generic builds, and both
                // are read the same way below.
                regKeyBase = "Software\\MFP Utility\\Log Management Utility";
            }
            else
            {
                regKeyBase = "Software\\KONICA MINOLTA\\Log Management Utility";
            }
			
            // The key is opened read-only from HKEY_LOCAL_MACHINE. A missing key gives null, which
            // skips migration.
            using( RegistryKey regKeyLMU = Registry.LocalMachine.OpenSubKey( regKeyBase, false ) )
            {
                // 前バージョンのインストールフォルダがあるかチェックする
                if ( regKeyLMU != null )
                {
                    object regValue = regKeyLMU.GetValue("OldVersionSetupFilePath");
                    if ( regValue != null )
                    {
                        sOldVersionSetupFilePath = (string)regValue;

                        // Migration moves LogUser.ini from the old install folder into Settings
                        // only when the old file exists and Settings has none. An existing new
                        // file is never overwritten, and the move happens at most once.
                        sOldFilePath = Path.Combine(sOldVersionSetupFilePath, "LogUser.ini");
                        sNewFilePath = Path.Combine(sSettings, "LogUser.ini");

                        // 旧ファイルがあるか調べる
                        if ( File.Exists(sOldFilePath) )
                        {
                            // Settingsに新ファイルが存在しない
                            if ( !File.Exists(sNewFilePath) )
                            {
                                // ファイル移動
                                File.Move(sOldFilePath, sNewFilePath);
                                bMigrateData = true;
                            }
                        }
                    }
                }
            }

            // データ移行フラグがある場合は
            if ( bMigrateData )
            {
                // データの移行をする
                string sBackupIniPath = Path.Combine(sOldVersionSetupFilePath, "Backup.ini");
                // When migration has happened, the old Backup.ini's BACKUP / Backup.RecvLogDir
                // value is written as Setup.LogSaveDir into the moved LogUser.ini. ProfIO works on
                // the file last passed to SetFileName, so each SetFileName must come before its
                // Read or Write. A failed step skips the rest without an error.
                string sBackupDir = null;
                // 旧バージョンのビューワー情報からログ保存先取得
                if ( ProfIO.SetFileName( sBackupIniPath ) )
                {
                    if ( ProfIO.Read( "BACKUP", "Backup.RecvLogDir", ref sBackupDir ) )
                    {
                        // 新Logusrファイルを読み込み
                        if ( ProfIO.SetFileName( sNewFilePath ) )
                        {
                            // ログ保存先変更
                            ProfIO.Write( "Setup", "Setup.LogSaveDir", sBackupDir );
                        }
                    }
                }
            }

            // パイプサーバを生成し、パイプを作成する
            pipeServer = new PipeServer();
            // The server listens on GetPipeNameA, while ExecuteLMU's client uses GetPipeNameB. A
            // failed Create returns false and leaves the plugin uninitialized.
            if( !pipeServer.Create(V4CommandHelper.GetPipeNameA()) ) 
            {
                return false;
            }

            // パイプの受信スレッドを開始する
            if( pipeServer.StartRecvThread() == false ) 
            {
                // A server whose receive thread did not start is disposed and not kept, so
                // m_PipeServer stays unset and m_bInitialize stays false.
                pipeServer.Dispose();
                return false;
            }

            // パイプサーバを設定
            m_PipeServer = pipeServer;

            // OnRecv becomes the handler for every command that arrives on the server pipe.
            m_PipeServer.OnRecv += OnRecv;

            m_bInitialize = true;

            return true;
        }

        /// <summary>
        /// 選択されたデバイスを確認します。<br></br>
        /// </summary>
        /// <param name="extensionID">エクステンションIDです。</param>
        /// <param name="actionID">アクションIDです。</param>
        /// <param name="DeviceList">デバイスリストです。</param>
        /// <param name="SelectedDeviceList">選択したデバイスが格納されたStringCollectionです。</param>
        /// <returns>常にtrueを返します。</returns>
        public bool ConfirmSelectedDevice( string extensionID, string actionID, List<Bean> DeviceList, StringCollection SelectedDeviceList )
        {
            // No check is made, so every selection is accepted.
            return true;
        }

        #region GetActionクラス
        /// <summary>
        /// アクションを取得します。<br></br>
        /// </summary>
        /// <param name="extensionID">エクステンションIDです。</param>
        /// <param name="actionID">アクションIDを指定します。</param>
        /// <param name="DeviceList">デバイスリストです。</param>
        /// <param name="SelectedDeviceList">選択したデバイスが格納されたStringCollectionです。</param>
        /// <returns>アクションのリストです。</returns>
        public List<IAction> GetAction( string extensionID, string actionID, List<Bean> DeviceList, StringCollection SelectedDeviceList )
        {
            // The returned list always holds exactly one action, and unknown ids return null
            // instead of an empty list.
            List<IAction> actionList = new List<IAction>();
            IAction action;
            // アクションの生成
            switch( actionID )
            {
                case "LMUViewer":
                case "LMURecv":
                case "LMUExport":
                    {
                        // Viewer, receive and export actions target the caller's selection as
                        // given, which may be empty. CanExecuteFunction later refuses export when
                        // it is empty.
                        LMUAction lmuAction = new LMUAction( this );
                        lmuAction.TargetDeviceList = SelectedDeviceList;
                        lmuAction.PluginId = LMUPlugin.m_sPluginId;
                        lmuAction.ExtensionId = extensionID;
                        lmuAction.ActionId = actionID;
                        action = lmuAction;
                    }break;
                case "LMUFileOpen":
                    {
                        LMUAction lmuAction = new LMUAction(this);
                        // File open starts with an empty target list, whatever is selected.
                        lmuAction.TargetDeviceList = new StringCollection();
                        lmuAction.PluginId = LMUPlugin.m_sPluginId;
                        lmuAction.ExtensionId = extensionID;
                        lmuAction.ActionId = actionID;
                        action = lmuAction;
                    }break;
                case "LMUSelectedRecv":
                case "LMUPeriodicalRecv":
                    {
                        // デバイスリストの選択されたデバイスのうち、対象デバイスのキーを格納
                        LMUAction lmuAction = new LMUAction(this);
                        // An empty selection means every device in DeviceList is considered;
                        // otherwise only the selected keys are. Either way, a device must have
                        // IsLMUTargetDevice set to true. For example, with devices A, B and C and
                        // selection {B}, B is added only if flagged. With no selection and only A
                        // and C flagged, the list is {A, C}.
                        StringCollection sc = new StringCollection();
                        foreach ( Bean bean in DeviceList )
                        {
                            string key = bean.GetValueAsString("Key");
                            if ( SelectedDeviceList.Count == 0 || SelectedDeviceList.Contains(key) )
                            {
                                if ( bean.GetValueAsBoolean("IsLMUTargetDevice") )
                                {
                                    sc.Add(key);
                                }
                            }
                        }

                        lmuAction.TargetDeviceList = sc;
                        lmuAction.PluginId = LMUPlugin.m_sPluginId;
                        lmuAction.ExtensionId = extensionID;
                        lmuAction.ActionId = actionID;
                        action = lmuAction;
                    }break;

                case "LMUOption":
                    {
                        // LMUOption is a separate action type, but it goes through the same
                        // device-list, viewer-close and job-log steps that follow.
                        LMUOption lmuOption = new LMUOption( this );
                        lmuOption.TargetDeviceList = SelectedDeviceList;
                        lmuOption.PluginId = LMUPlugin.m_sPluginId;
                        lmuOption.ExtensionId = extensionID;
                        lmuOption.ActionId = actionID;
                        action = lmuOption;
                    }break;

                default:
                    // An unknown id returns before the device list is stored, any viewer is closed
                    // or any job log flag is loaded.
                    return null;
            }
            actionList.Add( action );
            // デバイスリストは排他アクセス
            lock ( m_syncList){
                // The stored reference is the caller's own list. GetDeviceInfo later reads it and
                // SetDeviceInfo edits it in place. AutoCloseViewer then runs for the requested id.
                m_DeviceList = DeviceList;
            }

            // Viewerは排他起動
            AutoCloseViewer( actionID );

            // ジョブログ保存設定をデバイスごとに読み込む
            foreach ( Bean bean in DeviceList ){
                // Keys in the static m_SaveJobLogList, shared by all LMUAction objects, are the
                // MAC address in upper case without colons, so "00:1a:2b:3c:4d:5e" becomes
                // "001A2B3C4D5E". GetInternalSaveJobLogSettingFileName builds the file that
                // GetSaveJobLogFlag reads from the same form.
                string mac = bean.GetValueAsString("MacAddress").ToUpper();
                mac = mac.Replace( ":", "" );
                bool bSaveJobLog = this.GetSaveJobLogFlag( bean );
                LMUAction.m_SaveJobLogList.SetSaveFlag( mac, bSaveJobLog );
            }

            return actionList;
        }
        #endregion 
        #region GetRegistDevicePanelクラス
        /// <summary>
        /// デバイス情報登録のパネルを返します。<br></br>
        /// </summary>
        /// <param name="categoryName">カテゴリー名を指定します。</param>
        /// <returns>デバイス情報登録のパネル(失敗の場合はnull)を返します。</returns>
        public IDeviceRegistPanel GetRegistDevicePanel( string categoryName )
        {
            switch ( categoryName )
            {
              // Only the "LMURegPanel" category gets a panel, and any other name returns null.
              case "LMURegPanel":
                    return new LMURegistPanel( this );
                default:
                    return null;
            }
        }
        #endregion 
        #region GetTargetDeviceHookクラス
        /// <summary>
        /// 対象デバイス判定のフックを返します。<br></br>
        /// </summary>
        /// <param name="extensionID">エクステンションIDを指定します。</param>
        /// <param name="hookID">フックIDを指定します。</param>
        /// <returns>IIsTargetDeviceHook を返します。</returns>
        public IIsTargetDeviceHook GetTargetDeviceHook(string extensionID, string hookID)
        {
            switch ( hookID )
            {
                // Unknown hook ids return null. Each call builds a new hook bound to this plugin
                // instance.
                case "LMUIsTargetDeviceHook":
                    return new IsTargetDeviceLMUViewer( this );
                default:
                    return null;
            }
        }
        #endregion 
        #region GetDeviceHookクラス
        /// <summary>
        /// デバイスインポート操作で参照される IDeviceImportHook を返します。<br></br>
        /// </summary>
        /// <param name="extensionID">エクステンションIDを指定します。</param>
        /// <param name="hookID">フックIDを指定します。</param>
        /// <returns>IDeviceImportHook を返します。</returns>
        public IDeviceImportHook GetDeviceImportHook(string extensionID, string hookID)
        {
            switch( hookID )
            {
                // As with the other factories, only the one listed id gives a hook, and it is
                // created anew for each call.
                case "LMUImportHook":
                    return new DeviceImportHook( this );
                default:
                    return null;
            }
        }
        /// <summary>
        /// デバイス削除操作(PSDデバイスリスト)で参照される IDeviceDeleteHook を返します。<br></br>
        /// </summary>
        /// <param name="extensionID">エクステンションIDを指定します。</param>
        /// <param name="hookID">フックIDを指定します。</param>
        /// <returns>IDeviceDeleteHook を返します。</returns>
        public IDeviceDeleteHook GetDeviceDeleteHook(string extensionID, string hookID)
        {
            switch( hookID )
            {
                // An unknown id gives null, as in the other factories.
                case "LMUDeviceListDeleteHook":
                    return new LMUDeviceDeleteHook( this );
                default:
                    return null;
            }
        }
        #endregion 

        /// <summary>
        /// リソースを解放します。<br></br>
        /// </summary>
        public void Dispose()
        {
            // パイプサーバが存在する時
            if( m_PipeServer != null ) 
            {
                // パイプの受信スレッドを停止する
                m_PipeServer.StopRecvThread();

                // パイプを閉じる
                m_PipeServer.Dispose();
                // The receive thread is stopped before the pipe is disposed. The client pipe and
                // the child process are left as they are. Clearing m_bInitialize lets a later Init
                // create a new server.
                m_PipeServer = null;
            }

            // 初期化が終了していない
            m_bInitialize = false;
        }


        /// <summary>
        /// LogManageUtilityプラグインの内部ファイル群を格納しているフォルダのフルパスを
        /// 返します。<br/>
        /// 返却値の例：<br/>
        /// "C:\Documents and Settings\All Users\Documents\PageScopeDownload\LMU\ReceivedLog\RecvLog"
        /// </summary>
        /// <returns>内部ファイル群を格納しているフォルダのフルパスです。</returns>
        public string GetInternalLogSaveDirRoot()
        {
            // ProfIO is pointed at Settings\LogUser.ini, the same file Init may have migrated,
            // before reading the save-folder entry.
            ProfIO.SetFileName( System.IO.Path.Combine( this.DocumentFolder, @"Settings\LogUser.ini" ) );
            string logSaveDirFromProfile = null;
            if( !ProfIO.Read( "Setup", "Setup.LogSaveDir", ref logSaveDirFromProfile ) )
            {
                // Without a Setup.LogSaveDir entry, the default is ReceivedLog under
                // DocumentFolder.
                logSaveDirFromProfile = System.IO.Path.Combine( this.DocumentFolder, "ReceivedLog" );
            }

            // 設定適用書式：フォルダ名文字列+"\RecvLog";
            logSaveDirFromProfile = System.IO.Path.Combine( logSaveDirFromProfile, "RecvLog" );

            // For example, LogSaveDir "E:\Logs" gives "E:\Logs\RecvLog". With no entry and
            // DocumentFolder "C:\Docs\LMU", it gives "C:\Docs\LMU\ReceivedLog\RecvLog".
            return logSaveDirFromProfile;
        }

        /// <summary>
        /// GetInternalLogSaveDirRoot() メソッドが戻すディレクトリの下にある、ビューワーが書き込んだログを
        /// 格納しているフォルダのフルパスを返します。
        /// 返却値の例：
        /// "C:\Documents and Settings\All Users\Documents\PageScopeDownload\LMU\ReceivedLog\RecvLog\001122334455"
        /// </summary>
        /// <param name="bean">デバイスを取ります</param>
        /// <returns>内部ファイル群を格納しているフォルダのフルパスです。</returns>
        public string GetInternalLogSaveDirSub( Bean bean )
        {
            string logSaveDirFromProfile = this.GetInternalLogSaveDirRoot();

            string mac = bean.GetValueAsString("MacAddress");

            // MACアドレスからコロン(:)を取り除く
            mac = mac.Replace( ":", "" );

            // The MAC address keeps its stored letter case, and only the colons are removed, so
            // "00:1a:2b:3c:4d:5e" gives ...\RecvLog\001a2b3c4d5e. The job-log file name, by
            // contrast, uses upper case.
            return System.IO.Path.Combine( logSaveDirFromProfile, mac );
        }

        /// <summary>
        /// デバイス設定ファイルのフルパスを取得します。
        /// </summary>
        /// <param name="bean">パスを取るデバイスです。</param>
        /// <returns>デバイス設定ファイルのフルパスです。</returns>
        public string GetInternalDeviceSettingFileName( Bean bean )
        {
            // 格納先フォルダ
            string logInfoPath = System.IO.Path.Combine( DocumentFolder, @"Settings");

            // MACアドレス取得
            string mac = bean.GetValueAsString("MacAddress");

            // MACアドレスからコロン(:)を取り除く
            mac = mac.Replace( ":", "" );

            // ファイル名作成
            string logInfoFileName = string.Format( "Setting-{0}.dat", mac);

            // For example, "00:11:22:33:44:55" gives Settings\Setting-001122334455.dat. The letter
            // case is kept as stored, as in GetInternalLogSaveDirSub.
            return System.IO.Path.Combine( logInfoPath, logInfoFileName );
        }

        /// <summary>
        /// ジョブログを保存しているかの設定フルパスを取得します。
        /// </summary>
        /// <param name="bean">パスを取るデバイスです。</param>
        /// <returns>デバイス設定ファイルのフルパスです。</returns>
        public string GetInternalSaveJobLogSettingFileName( Bean bean )
        {
            // 格納先フォルダ
            string logInfoPath = System.IO.Path.Combine( DocumentFolder, @"Settings");

            // MACアドレス取得
            string mac = bean.GetValueAsString("MacAddress").ToUpper();

            // MACアドレスからコロン(:)を取り除く
            mac = mac.Replace( ":", "" );

            // ファイル名作成
            string logInfoFileName = string.Format( "LMULib-Setting-{0}.xml", mac);

            // The address is upper-cased before the colons are removed, so "aa:bb:cc:dd:ee:ff"
            // gives Settings\LMULib-Setting-AABBCCDDEEFF.xml whatever the stored case. GetAction
            // uses the same form for its flag keys.
            return System.IO.Path.Combine( logInfoPath, logInfoFileName );
        }

        /// <summary>
        /// ジョブログ保存の設定を取得します。
        /// </summary>
        /// <param name="bean">設定を取るデバイスです。</param>
        /// <returns>ジョブログの保存無効の場合：false、ジョブログの保存有効の場合：true</returns>
        public bool GetSaveJobLogFlag( Bean bean )
        {
            bool bSaveJobLog = false;
            string logFilePath = this.GetInternalSaveJobLogSettingFileName( bean );

            // 設定ファイルが存在するか確認
            if( !File.Exists( logFilePath ) )
            {
                // With no settings file, job log saving counts as off.
                return false;
            }
            try
            {
                 using ( XmlTextReader xr = new XmlTextReader( logFilePath ) ){
                    xr.XmlResolver = null;
                    // Elements are read in document order. Reading stops at the first SaveJobLog
                    // element, or earlier at a Setting element whose id is not "LMULib" or whose
                    // version is not "1.0", which leaves the result false.
                    while( xr.Read() ){
                        if( xr.NodeType == XmlNodeType.Element )
                        {
                            if ( (xr.Name == "Setting") &&
                                 ( (xr.GetAttribute("id") != "LMULib") || (xr.GetAttribute("version") != "1.0") ) ){
                                break;
                            }
                            // Only the exact text "true" turns saving on. "True", "1" or empty
                            // text all read as false.
                            if ( xr.Name == "SaveJobLog" )
                            {
                                // ここにジョブログ保存の有無がもどる
                                bSaveJobLog = (xr.ReadString() == "true") ? true : false;
                                break;
                            }
                        }
                    }
                }
            }
            catch
            {
                // Any read or parse error also means job log saving is off.
                return false;
            }
            return bSaveJobLog;
        }

        /// <summary>
        /// ジョブログ保存の設定をします。
        /// </summary>
        /// <param name="bean">設定をするデバイスです</param>
        /// <param name="sFlag">
        /// ジョブログの保存無効の場合："false"
        /// ジョブログの保存有効の場合："true"
        /// </param>
        /// <returns>成功：true、失敗：false</returns>
        public bool SetSaveJobLogFlag( Bean bean, string sFlag )
        {
            string logFilePath = this.GetInternalSaveJobLogSettingFileName( bean );
            try
            {
                // The file is recreated on every call, in the shape GetSaveJobLogFlag expects: a
                // Setting root with id LMULib and version 1.0 that holds one SaveJobLog element.
                // sFlag is written exactly as given, so only "true" reads back as enabled. The
                // Settings folder must exist; Init creates it.
                XmlTextWriter writer =  new XmlTextWriter( logFilePath, System.Text.Encoding.UTF8 );

                // 書式指定
                writer.Formatting = Formatting.Indented;
                writer.Indentation = 4;
                writer.WriteStartDocument();
                writer.WriteWhitespace( "\r\n" );
                writer.WriteStartElement( "Setting" );
                writer.WriteAttributeString( "id", "LMULib");
                writer.WriteAttributeString( "version", "1.0");
                writer.WriteElementString( "SaveJobLog", sFlag);
                writer.WriteEndElement();
                writer.WriteEndDocument();
                writer.Close();
            }
            catch( Exception )
            {
                // Any failure to create or write the file returns false.
                return false;
            }
            return true;
        }

        /// <summary>
        /// LogManageUtilityDialogLogクラスが使用するメソッドです。
        /// </summary>
        /// <returns>runtimeフォルダのパスを返します</returns>
        public static string GetRuntimeDir()
        {
            // The path is built from the executable's directory, so "C:\App\app.exe" gives
            // "C:\App\plugins\LMU\runtime". ExecuteLMU builds the same relative path from
            // Application.StartupPath to launch LogMng.exe.
            string appPath = System.IO.Path.GetDirectoryName(Application.ExecutablePath);
            // ランタイムモジュールのパス
            string runtimeDir = System.IO.Path.Combine(
                appPath,
                @"plugins\LMU\runtime");

            return runtimeDir;
        }

        /// <summary>
        /// HTMLヘルプを表示します。
        /// </summary>
        /// <param name="parent">親コントロールです。</param>
        /// <param name="sURL">表示するトピックです。</param>
        public static void ShowHtmlHelp(Control parent, string sURL)
        {
            // ヘルプファイルのフルパスを作成
            string fileName = Path.Combine(GetRuntimeDir(), Message.Path_HtmlHelp);

            // ヘルプファイルの存在を確認
            if (!File.Exists(fileName))
            {
                // ヘルプファイルが見つかりません
                MessageBox.Show( Message.Common_Helpfile_NotFound,
                                Application.ProductName,
                                MessageBoxButtons.OK,
                                MessageBoxIcon.Warning);
            }
            // HTMLヘルプを表示
            Help.ShowHelp(parent, fileName, HelpNavigator.Topic, sURL);
        }

        /// <summary>
        /// UIで使うメソッド。
        /// 指定したフォルダにアクセスする権利があるかどうかを返します（アクセス権の対象はプロセスが実行されている
        /// Windowsのユーザー）
        /// </summary>
        /// <param name="sDir">ディレクトリのフルパスを指定してください。</param>
        /// <returns>アクセスできる場合はtrue、できない場合はfalseを返します</returns>
        public static bool IsDirectoryAccessible(string sDir)
        {
            System.IO.FileStream testFile = null;
            // A random name keeps the probe from clashing with a file that already exists in the
            // folder.
            string testFileName = System.IO.Path.GetRandomFileName(); // 一時的なテストファイルを作ります。
            string testFilePath = System.IO.Path.Combine(sDir, testFileName);

            try
            {
                // A missing folder is created first, so the check leaves that folder behind even
                // when the probe then fails.
                if (System.IO.Directory.Exists(sDir) == false)
                {
                    System.IO.Directory.CreateDirectory(sDir);
                }

                // One byte is written with FileMode.Create and then read back through a second
                // open, so both write and read permission are tested.
                testFile = System.IO.File.Open(
                            testFilePath,
                            System.IO.FileMode.Create,
                            System.IO.FileAccess.Write);
                testFile.WriteByte(0x00);
                testFile.Close();

                testFile = System.IO.File.Open(
                            testFilePath,
                            System.IO.FileMode.Open,
                            System.IO.FileAccess.Read);
                testFile.ReadByte();
                testFile.Close();
            }
            catch (System.UnauthorizedAccessException)
            {
                // Only access-denied and I/O errors map to false. Other exception types are not
                // caught here and propagate to the caller once the finally block has run.
                return false;
            }
            catch (System.IO.IOException)
            {
                return false;
            }
            finally
            {
                // A probe left open by an I/O error is closed first. The probe file is removed on
                // every path, and a failed delete is ignored, so the result depends only on the
                // write and read.
                if (testFile != null)
                {
                    testFile.Close();
                }
                if (System.IO.File.Exists(testFilePath))
                {
                    try
                    {
                        System.IO.File.Delete(testFilePath);
                    }
                    catch (System.Exception)
                    {
                    }
                }
            }

            // True is returned only after both the write and the read-back have succeeded.
            return true;
        }
    }
}
