/*
 * Event payload announcing that one device's information changed, with the device identified by
 * its key string. The constructor sets the key, but it stays writable afterwards and is stored as
 * given, null included.
 */
using System;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
    /// <summary>
    /// 装置情報が更新された通知のEventArgs class
    /// </summary>
    public class DevInfoChangedEventArgs : EventArgs
    {

        #region Constructor Methods

        /// <summary>
        /// Initialize 
        /// </summary>
        /// <param name="sKey">Key</param>
        public DevInfoChangedEventArgs(string sKey)
            : base()
        {
            this.Key = sKey;
        }

        #endregion

        #region Property Methods

        private string m_sKey;
        /// <summary>
        /// Key
        /// </summary>
        public string Key
        {
            get { return m_sKey; }
            set { m_sKey = value; }
        }

        #endregion

    }
}
