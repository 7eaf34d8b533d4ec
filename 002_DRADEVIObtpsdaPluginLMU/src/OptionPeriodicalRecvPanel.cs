/*
 * Option panel that loads and saves the periodic-receive settings. The interval choice and two
 * window flags go to Settings\LogUser.ini under the document folder, and start-at-logon is stored
 * as a value under the current user's Windows Run key. Load fills the interval list, SetParent
 * takes the folder from the LMUOption and sets each control, and DoSaveSettingsToFile writes the
 * controls back to the same places.
 */
using System.Windows.Forms;
using Microsoft.Win32;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
    public partial class OptionPeriodicalRecvPanel : UserControl, ILMUOptionPannel
	{
		private const string m_sSectionSetup		= "Setup";
		private const string m_sKeyPeriodTime		= m_sSectionSetup + ".PeriodTime";
		private const string m_sKeyAutoExec         = m_sSectionSetup + ".AutoExec";
		private const string m_sKeyMinimize         = m_sSectionSetup + ".Minimize";
        private const string m_sKeyOnlyTasktray     = m_sSectionSetup + ".OnlyTasktray";

		private const string m_sSubKey              = "Software\\Microsoft\\Windows\\CurrentVersion\\Run";

        private LMUOption							m_lmuOption;
		private string 								m_sDocFolder;

        public OptionPeriodicalRecvPanel()
        {
            InitializeComponent();
        }

		private void OptionPeriodicalRecvPanel_Load( object sender, System.EventArgs e )
		{
			comboBoxSpan.Items.Add( Message.Option_PeriodicalRecv_Timeout_30 );
			comboBoxSpan.Items.Add( Message.Option_PeriodicalRecv_Timeout_45 );
			comboBoxSpan.Items.Add( Message.Option_PeriodicalRecv_Timeout_60 );
			comboBoxSpan.Items.Add( Message.Option_PeriodicalRecv_Timeout_90 );
			comboBoxSpan.Items.Add( Message.Option_PeriodicalRecv_Timeout_120 );
		}

        public void SetParent( LMUOption lmuOption )
		{
			m_lmuOption	= lmuOption;
			m_sDocFolder	= lmuOption.DocumentFolder;

			// ProfIO reads and writes name only a section and a key, so the file is selected here
			// and again before saving.
			ProfIO.SetFileName( System.IO.Path.Combine( m_sDocFolder, @"Settings\LogUser.ini" ) );

			// 監視間隔選択	
			int iTemp = 0;
			// A missing value selects index 1, the second entry added in Load. The combo must
			// already hold those entries, or setting SelectedIndex throws.
			if ( ! ProfIO.Read( m_sSectionSetup, m_sKeyPeriodTime, ref iTemp  ) )
				iTemp = 1;	// default
			comboBoxSpan.SelectedIndex = iTemp;
			
			// 自動実行のチェック
			bool bChecked = false;

			// The checkbox shows whether the Run key holds a value named after the application,
			// not the AutoExec entry in the ini file.
			using ( RegistryKey regKey = Registry.CurrentUser.OpenSubKey( m_sSubKey, true ) )
			{
				if ( regKey != null )
				{
					if ( regKey.GetValue( Message.AppNameFull ) != null )
					{
						bChecked = true;
					}
				}
			}
			checkBoxExecute.Checked = bChecked;

			// ウインドウ再表示からの自動実行= 最小化して起動のチェック
			if ( ! ProfIO.Read( m_sSectionSetup, m_sKeyMinimize, ref iTemp ) )
				bChecked = false;	// default
			else
				bChecked = ( iTemp == 0 ) ? false : true;	

			// iTemp still holds the interval value, so a failed read forces false; otherwise any
			// nonzero value means checked.
			checkBoxMinimize.Checked = bChecked;

            // 最小化ボタン= タスクトレイのみのチェック
            if (!ProfIO.Read(m_sSectionSetup, m_sKeyOnlyTasktray, ref iTemp)) bChecked = true; 	// default
			else bChecked = (iTemp == 0) ? false : true;

            // A missing OnlyTasktray value defaults to checked, the opposite of the minimize
            // default.
            checkBoxOnlyTasktray.Checked = bChecked;
		}

        public bool CheckSettings()
		{
			return true;
		}
		public void DoSaveSettingsToFile()
		{
			ProfIO.SetFileName( System.IO.Path.Combine( m_sDocFolder, @"Settings\LogUser.ini" ) );
			// 監視間隔
			ProfIO.Write( m_sSectionSetup, m_sKeyPeriodTime	    , comboBoxSpan.SelectedIndex		);
			{	
				// 自動実行
				int iTemp = ( checkBoxExecute.Checked ) ? 1 : 0;
				ProfIO.Write( m_sSectionSetup, m_sKeyAutoExec, iTemp );

				// The executable path is quoted so a path containing spaces still runs when
				// Windows starts the program at logon.
				string sCommand = @"""" + System.Windows.Forms.Application.ExecutablePath + @""" -ws Tray -auto plugins\LMU\autoexec.xml";

				if ( checkBoxExecute.Checked )
				{
					using ( RegistryKey regKey = Registry.CurrentUser.CreateSubKey( m_sSubKey ) ) 
					{
						// KEY：プログラム名
						regKey.SetValue( Message.AppNameFull, sCommand );
					}
				} 
				else 
				{
					// Unchecking removes the Run value only if both the key and the value exist;
					// otherwise nothing is changed.
					using (RegistryKey regKey = Registry.CurrentUser.OpenSubKey( m_sSubKey, true )) 
					{
						if ( regKey != null )
						{
							if ( regKey.GetValue( Message.AppNameFull ) != null )
							{
								regKey.DeleteValue( Message.AppNameFull );
							}
						}
					}
				}
				
				// ウインドウ再表示からの自動実行= 最小化して起動
				iTemp = (checkBoxMinimize.Checked)	    ? 1 : 0;
				ProfIO.Write( m_sSectionSetup, m_sKeyMinimize, iTemp  );
				// 最小化ボタン= タスクトレイのみ
				iTemp = (checkBoxOnlyTasktray.Checked)	? 1 : 0;
				ProfIO.Write( m_sSectionSetup, m_sKeyOnlyTasktray, iTemp );
			}
		}
	}
}
