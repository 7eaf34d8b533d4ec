/*
 * Handles the plugin's part of deleting devices, driven by a list of keys. Init stores the device
 * list that both later calls search, so it must run first. A key matches a device when it equals
 * the device's "Key" value, and keys with no listed device are ignored. ConfirmDelete asks the
 * user only when a selected device still has received logs. Deleted then removes each selected
 * device's log folder and settings file.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using System.Collections.Specialized;
using DRADEVIO.bt.psda.Core.PluginAppInterface.pluginInterface;
using DRADEVIO.bt.psda.Core.DataContainer.BeanDefine;
using System.IO;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
    public class LMUDeviceDeleteHook : IDeviceDeleteHook
    {
        private LMUPlugin m_lmuPlugin;
        private List<Bean> m_DeviceList;

        public LMUDeviceDeleteHook(LMUPlugin lmuPlugin)
        {
            m_lmuPlugin = lmuPlugin;
        }

        /// <summary>
        /// 初期化( プラグインから呼ばれる )
        /// </summary>
        /// <param name="AppContext"></param>
        /// <param name="DeviceList"></param>
        /// <returns></returns>
        public bool Init(Bean AppContext, List<Bean> DeviceList)
        {
            m_DeviceList = DeviceList;

            return true;
        }

        public bool ConfirmDelete(StringCollection Key)
        {
            // 受信ログ存在チェック
            bool bRecvLog = false;
            // Stops at the first selected device whose folder holds a RecvLog* file, because one
            // such device is enough to require a prompt.
            foreach (Bean Device in m_DeviceList)
            {
                bool bFind = false;
                foreach (string sADDDevKey in Key)
                {
                    if( sADDDevKey != Device.GetValueAsString("Key") ) continue;
                    bFind = true;
                    break;
                }
                if( !bFind ) continue;

                string sDir = m_lmuPlugin.GetInternalLogSaveDirSub(Device);
                if( !Directory.Exists( sDir ) )
                    continue;

                string[] files = Directory.GetFiles(sDir, "RecvLog*", System.IO.SearchOption.TopDirectoryOnly);
                if (files.Length <= 0)
                    continue;
                
				bRecvLog = true;
				break;
            }
			if( bRecvLog )
			{
				// ユーザー確認
				DialogResult result = MessageBox.Show( Message.DeleteHook_ConfirmDelete, Application.ProductName, MessageBoxButtons.YesNo,MessageBoxIcon.Asterisk  );
				// Yes approves the deletion and No returns false. When no logs are found, deletion
				// is approved without any prompt.
				return ( result == DialogResult.Yes );
			}
            return true;
        }

        /// <summary>
        /// 装置削除で呼ばれる。
        /// </summary>
        /// <param name="Key"></param>
        /// <returns></returns>
        public bool Deleted(StringCollection Key)
        {
            foreach (Bean Device in m_DeviceList)
            {
                bool bFind = false;
                foreach( string sADDDevKey in Key )
                {
                    Device.GetValueAsString("Key");
                    if ( sADDDevKey != Device.GetValueAsString("Key") ) continue;
                    bFind = true;
                    break;
                }
                if( !bFind ) continue;

				// 受信ログディレクトリ削除
                string sDir = m_lmuPlugin.GetInternalLogSaveDirSub(Device);
				if( Directory.Exists( sDir ) )
				{
					try
					{
						// The recursive delete removes the folder with all its contents. On
						// failure a warning is shown and false is returned at once: devices
						// already handled stay deleted, while this device's settings file and all
						// later devices are left as they are.
						Directory.Delete( sDir, true );
					}
					catch( System.SystemException )
					{
						MessageBox.Show( Message.DeleteHook_Failed_Delete, Application.ProductName, MessageBoxButtons.OK, MessageBoxIcon.Warning );
						return false;
					}
				}
				
                // 情報保存ファイルの削除
                File.Delete( m_lmuPlugin.GetInternalDeviceSettingFileName( Device ) );
            }

            return true;
        }
    }
}
