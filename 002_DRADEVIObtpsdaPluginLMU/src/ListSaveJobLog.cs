using System.Collections.Generic;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
	/// <summary>
	/// ジョブログ保存設定のリスト
	/// The job-log save flag of each device, by MAC address (upper case, no colons). GetAction fills
	/// it on the UI thread and GetDeviceInfo reads it on the pipe thread, so access is locked.
	/// </summary>
	public class ListSaveJobLog
	{
		private Dictionary<string, bool> m_SaveFlagList = new Dictionary<string, bool>();

		public void SetSaveFlag(string sMacAddress, bool bSaveFlag)
		{
			lock (m_SaveFlagList)
			{
				m_SaveFlagList[sMacAddress] = bSaveFlag;
			}
		}

		/// <summary>
		/// A device that was never set is not saving job logs.
		/// </summary>
		public bool GetSaveFlag(string sMacAddress)
		{
			bool bSaveFlag;
			lock (m_SaveFlagList)
			{
				if (!m_SaveFlagList.TryGetValue(sMacAddress, out bSaveFlag))
				{
					return false;
				}
			}
			return bSaveFlag;
		}
	}
}
