/*
 * Decides whether the Viewer button may be enabled for a set of devices by checking each device's
 * internal log folder for received-log files.
 */
using System.Collections.Generic;
using System.IO;
using DRADEVIO.bt.psda.Core.PluginAppInterface.pluginInterface;
using DRADEVIO.bt.psda.Core.DataContainer.BeanDefine;
namespace DRADEVIO.bt.psda.Plugin.LMU
{
    /// <summary>
    /// [Viewerへ遷移]ボタンを活性にするためのフック
    /// </summary>
    public class IsTargetDeviceLMUViewer : IIsTargetDeviceHook
    {
        private LMUPlugin m_lmuPlugin;
        public IsTargetDeviceLMUViewer(LMUPlugin lmuPlugin)
        {
            m_lmuPlugin = lmuPlugin;
        }

        /// <summary>
        /// 受信ログが存在する場合、Trueを返す。
        /// </summary>
        /// <param name="DeviceList"></param>
        /// <returns></returns>
        public bool IsTarget(List<Bean> DeviceList)
        {
            // Any device whose folder is missing, or holds no RecvLog* file directly inside it,
            // makes the result false. Files in subfolders do not count, and an empty list gives
            // true.
            foreach (Bean device in DeviceList)
            {
                string sDir = m_lmuPlugin.GetInternalLogSaveDirSub(device);
                if( !Directory.Exists( sDir ) )
                    return false;

                string[]  files = Directory.GetFiles( sDir, "RecvLog*", System.IO.SearchOption.TopDirectoryOnly);
                if( files.Length <= 0 )
					return false;
            }
			return true;
        }
    }
}
