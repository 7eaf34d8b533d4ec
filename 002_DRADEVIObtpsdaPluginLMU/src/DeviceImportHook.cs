/*
 * Imports device records from an earlier installation through an MfpImport instance. Init must run
 * first: it stores the seed Bean and initializes the importer with the IsGeneric flag from the
 * application context. GetOldVersionDeviceList then makes one copy of the seed per imported item
 * and lets the importer fill it.
 */
using System;
using System.Collections.Generic;
using MfpImport;
using DRADEVIO.bt.psda.Core.PluginAppInterface.pluginInterface;
using DRADEVIO.bt.psda.Core.DataContainer.BeanDefine;
namespace DRADEVIO.bt.psda.Plugin.LMU
{
    /// <summary>
    /// ヴァージョンアップ時に、以前のバージョンの装置情報をインポートするフック
    /// </summary>
    public class DeviceImportHook : IDeviceImportHook
    {
        private LMUPlugin m_lmuPlugin;
        private Bean m_NewDeviceSeed;

        private MfpImport.MfpImport m_MfpImport;

        public DeviceImportHook(LMUPlugin lmuPlugin)
        {
            m_lmuPlugin = lmuPlugin;

            m_MfpImport = new MfpImport.MfpImport();
        }

        /// <summary>
        /// 初期化
        /// </summary>
        /// <param name="AppContext">アプリケーションのコンテキスト情報が入っているBean"</param>
        /// <param name="NewDeviceSeed">新しい装置情報の種(Beanクラスの型と情報はここから取得し、ディープコピーして使う)</param>
        /// <returns>初期化に失敗した場合はfalseを返す。</returns>
        public bool Init(Bean AppContext, Bean NewDeviceSeed)
        {
            // Every imported device starts as a copy of this seed, so it gets the Bean type and
            // fields the caller expects.
            m_NewDeviceSeed = NewDeviceSeed;

			bool bIsGeneric = AppContext.GetValueAsBoolean("IsGeneric");
            m_MfpImport.Initialize( bIsGeneric );

            return true;
        }

        public List<Bean> GetOldVersionDeviceList()
        {
            List<Bean> DeviceList = new List<Bean>();
            if( m_MfpImport.GetItemCount() <= 0  )
                return DeviceList;

            for (int iIndex = 0; iIndex < m_MfpImport.GetItemCount(); iIndex++)
            {
                // Each item gets its own copy, so with two items, index 0 and index 1 each fill a
                // separate Bean.
                Bean Device = m_NewDeviceSeed.Copy();
                m_MfpImport.GetItemInfo(iIndex, Device);
                DeviceList.Add(Device);
            }

            return DeviceList;
        }

        public bool NotifyRegisteredDevice(List<Bean> RegisteredDeviceList)
        {
            return true;
        }
    }
}
