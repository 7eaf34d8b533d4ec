/*
 * Stores nine independent boolean flags, all false until set, and hands them back unchanged; it
 * never touches any control itself. Callers can write or read all nine at once through the
 * nine-parameter Set and Get, whose parameters run in the same order as the INDEX values 0 to 8.
 * They can also work on one flag at a time by passing an INDEX. Both styles share the same fields,
 * so a flag written one way reads back the same way through the other. No flag is checked against
 * another, so a pair such as rdoEnable and rdoDisable can both be true if a caller passes that.
 */
using System;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
	/// <summary>
	/// ê›íËÉ_ÉCÉAÉçÉOÇÃÉRÉìÉgÉçÅ[ÉãÇÃèÛë‘Çï€ë∂Å^ï»å≥ÇµÇ‹Ç∑ÅB
	/// </summary>
	internal class ControlState
	{
		#region ÉÅÉìÉoïœêî

		/// <summary>
		/// ÅuégÇÌÇ»Ç¢Åvä˙çœÇÃÉâÉWÉIÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB
		/// </summary>
		private bool m_bRadioOverwrite = false;
		/// <summary>
		/// ÅuégÇÌÇ»Ç¢Åvä˙çœÇÃÉâÉWÉIÉ{É^ÉìÇÃégópï™ÇêßãÅB
		/// </summary>
		private bool m_bRadioStop = false;
		/// <summary>
		/// ÅuégÇ¢ÇΩÇ¢ÅvÉâÉWÉIÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB
		/// </summary>
		private bool m_bRadioEnable = false;
		/// <summary>
		/// ÅuégÇÌÇ»Ç¢Åvä˙çœÇÃÉâÉWÉIÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB
		/// </summary>
		private bool m_bRadioDisable = false;
		/// <summary>
		/// ÅuégÇÌÇ»Ç¢Åvä˙çœÇÃÉâÉWÉIÉ{É^ÉìÇÃégópï™ÇêßãÅB
		/// </summary>
		private bool m_bRadioDisableUse = false ;
		/// <summary>
		/// ÅuMÉÅÉ^ÅvÉ`ÉFÉbÉNÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB
		/// </summary>
		private bool m_bCheckTarget = false;
		/// <summary>
		/// ÅuMÉÅÉ^ÅvÉ`ÉFÉbÉNÉ{É^ÉìÇÃégópï™ÇêßãÅB
		/// </summary>
		private bool m_bCheckTargetUse = false;
		/// <summary>
		/// ÅuÇªÇÃëºÅvÉ`ÉFÉbÉNÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB
		/// </summary>
		private bool m_bCheckNonSupport = false;
		/// <summary>
		/// ÅuÇªÇÃëºÅvÉ`ÉFÉbÉNÉ{É^ÉìÇÃégópï™ÇêßãÅB
		/// </summary>
		private bool m_bCheckNonSupportUse = false ;
		#endregion

		#region ControlState_Set
		#region Set
		/// <summary>
		/// è„èëÇ´ÅAíÜé~ÉâÉWÉIÉ{É^ÉìÅAégópê›íËÅAégópï™ÇÃégópÉâÉWÉIÉ{É^ÉìÅAMÉÅÉ^ÅAÇªÇÃëºÅAégópï™ÇÃégópÉ`ÉFÉbÉNÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÇÃZÉbÉgÅB
		/// </summary>
		/// <param name="bRadioOverwrite">è„èëÇ´ÅuégÇÌÇ»Ç¢Åvä˙çœÇÃÉâÉWÉIÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB</param>
		/// <param name="bRadioStop">íÜé~ÅuégÇÌÇ»Ç¢Åvä˙çœÇÃÉâÉWÉIÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB</param>
		/// <param name="bRadioEnable">égópê›íËÅuégÇ¢ÇΩÇ¢ÅvÉâÉWÉIÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB</param>
		/// <param name="bRadioDisable">égópê›íËÅuégÇÌÇ»Ç¢Åvä˙çœÇÃÉâÉWÉIÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB</param>
		/// <param name="bRadioDisableUse">égópê›íËÅuégÇÌÇ»Ç¢Åvä˙çœÇÃÉâÉWÉIÉ{É^ÉìÇÃégópï™ÇÃÉ`ÉFÉbÉNèÛë‘ÅB</param>
		/// <param name="bCheckTarget">égópï™ÇÃégópÉâÉWÉIÉ{É^ÉìÅwMÉÅÉ^Åxê›íËÇÃÉ`ÉFÉbÉNèÛë‘ÅB</param>
		/// <param name="bCheckTargetUse">égópï™ÇÃégópÉâÉWÉIÉ{É^ÉìÅwMÉÅÉ^ÅxÉ`ÉFÉbÉNÉ{É^ÉìÇÃégópê›íËÇÃÉ`ÉFÉbÉNèÛë‘ÅB</param>
		/// <param name="bCheckNonSupport">MÉÅÉ^Åw>5120KBåÇóvå∏ÅxÉ`ÉFÉbÉNÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB</param>
		/// <param name="bCheckNonSupportUse">>5120KBåÇóvå∏ÉâÉWÉIÉ{É^ÉìÇÃégópê›íËÇÃÉ`ÉFÉbÉNèÛë‘ÅB</param>
		/// <returns>ê≥èÌèIóπÇÃîªíËACancelï‘âÒÇÃîªíËÇÇ∏ÇÁÇ∑Ç ÇËÇ‹ÇπÇÒÅB</returns>
		public bool Set(
			bool bRadioOverwrite,
			bool bRadioStop,
			bool bRadioEnable,
			bool bRadioDisable,
			bool bRadioDisableUse,
			bool bCheckTarget,
			bool bCheckTargetUse,
			bool bCheckNonSupport,
			bool bCheckNonSupportUse)
		{
			// Overwrites all nine fields in one go. A caller that wants to change a single flag
			// should use the indexed Set, or else pass the current values for the other eight.
			this.m_bRadioOverwrite = bRadioOverwrite;
			this.m_bRadioStop = bRadioStop;
			this.m_bRadioEnable = bRadioEnable;
			this.m_bRadioDisable = bRadioDisable;
			this.m_bRadioDisableUse = bRadioDisableUse;
			this.m_bCheckTarget = bCheckTarget;
			this.m_bCheckTargetUse = bCheckTargetUse;
			this.m_bCheckNonSupport = bCheckNonSupport;
			this.m_bCheckNonSupportUse = bCheckNonSupportUse;

			// Always true, because this overload has no failure path and the result carries no
			// information.
			return true;
		}

		/// <summary>
		/// è„èëÇ´ÅAíÜé~ÉâÉWÉIÉ{É^ÉìÅAégópê›íËÅAégópï™ÇÃégópÉâÉWÉIÉ{É^ÉìÅAMÉÅÉ^ÅAÇªÇÃëºÅAégópï™ÇÃégópÉ`ÉFÉbÉNÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÇÃZÉbÉgÅB
		/// </summary>
		/// <param name="Index">ÉRÉìÉgÉçÅ[ÉãÉCÉìÉfÉbÉNÉXÅB</param>
		/// <param name="bFlag">ÉtÉâÉOÅB</param>
		/// <returns>ê≥èÌèIóπÇÃîªíËAé∏îsÇÃîªíËÅB</returns>
		public bool Set(ControlState.INDEX Index, bool bFlag)
		{
			// Each case writes exactly one field. For example, Set(INDEX.chkTarget, true) changes
			// only the sixth flag and leaves the other eight as they were.
			switch (Index)
			{
				case INDEX.rdoOver:
					this.m_bRadioOverwrite = bFlag;
					break;
				case INDEX.rdoStop:
					this.m_bRadioStop = bFlag;
					break;
				case INDEX.rdoEnable:
					this.m_bRadioEnable = bFlag;
					break;
				case INDEX.rdoDisable:
					this.m_bRadioDisable = bFlag;
					break;
				case INDEX.rdoDisableUse:
					this.m_bRadioDisableUse = bFlag;
					break;
				case INDEX.chkTarget:
					this.m_bCheckTarget = bFlag;
					break;
				case INDEX.chkTargetUse:
					this.m_bCheckTargetUse = bFlag;
					break;
				case INDEX.chkNonSup:
					this.m_bCheckNonSupport = bFlag;
					break;
				case INDEX.chkNonSupUse:
					this.m_bCheckNonSupportUse = bFlag;
					break;
				// Reached only by a value that is not one of the nine named members, such as
				// (ControlState.INDEX)9 cast from an int. No field changes, and the call reports
				// false.
				default:
					return false;
			}

			// True means exactly one named field was written.
			return true;
		}
		#endregion
		#endregion

		#region ControlState_Get
		#region Get
		/// <summary>
		/// è„èëÇ´ÅAíÜé~ÉâÉWÉIÉ{É^ÉìÅAégópê›íËÅAégópï™ÇÃégópÉâÉWÉIÉ{É^ÉìÅAMÉÅÉ^ÅAÇªÇÃëºÅAégópï™ÇÃégópÉ`ÉFÉbÉNÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÇÃéÊìæÅB
		/// </summary>
		/// <param name="bRadioOverwrite">è„èëÇ´ÅuégÇÌÇ»Ç¢Åvä˙çœÇÃÉâÉWÉIÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB</param>
		/// <param name="bRadioStop">íÜé~ÅuégÇÌÇ»Ç¢Åvä˙çœÇÃÉâÉWÉIÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB</param>
		/// <param name="bRadioEnable">égópê›íËÅuégÇ¢ÇΩÇ¢ÅvÉâÉWÉIÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB</param>
		/// <param name="bRadioDisable">égópê›íËÅuégÇÌÇ»Ç¢Åvä˙çœÇÃÉâÉWÉIÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB</param>
		/// <param name="bRadioDisableUse">égópê›íËÅuégÇÌÇ»Ç¢Åvä˙çœÇÃÉâÉWÉIÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB</param>
		/// <param name="bCheckTarget">égópï™ÇÃégópÉâÉWÉIÉ{É^ÉìÅwMÉÅÉ^Åxê›íËÇÃÉ`ÉFÉbÉNèÛë‘ÅB</param>
		/// <param name="bCheckTargetUse">égópï™ÇÃégópÉâÉWÉIÉ{É^ÉìÅwMÉÅÉ^ÅxÉ`ÉFÉbÉNÉ{É^ÉìÇÃégópê›íËÇÃÉ`ÉFÉbÉNèÛë‘ÅB</param>
		/// <param name="bCheckNonSupport">MÉÅÉ^Åw>5120KBåÇóvå∏ÅxÉ`ÉFÉbÉNÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB</param>
		/// <param name="bCheckNonSupportUse">MÉÅÉ^Åw>5120KBåÇóvå∏ÉâÉWÉIÉ{É^ÉìÇÃégópê›íËÇÃÉ`ÉFÉbÉNèÛë‘ÅB</param>
		/// <returns>ê≥èÌèIóπÇÃîªíËAé∏îsÇÃîªíËÅB</returns>
		public bool Get(
			ref bool bRadioOverwrite,
			ref bool bRadioStop,
			ref bool bRadioEnable,
			ref bool bRadioDisable,
			ref bool bRadioDisableUse,
			ref bool bCheckTarget,
			ref bool bCheckTargetUse,
			ref bool bCheckNonSupport,
			ref bool bCheckNonSupportUse)
		{
			// Copies all nine fields out through the ref parameters. Because they are ref rather
			// than out, the caller's variables must be assigned before the call, though their old
			// values are ignored.
			bRadioOverwrite = this.m_bRadioOverwrite;
			bRadioStop = this.m_bRadioStop;
			bRadioEnable = this.m_bRadioEnable;
			bRadioDisable = this.m_bRadioDisable;
			bRadioDisableUse = this.m_bRadioDisableUse;
			bCheckTarget = this.m_bCheckTarget;
			bCheckTargetUse = this.m_bCheckTargetUse;
			bCheckNonSupport = this.m_bCheckNonSupport;
			bCheckNonSupportUse = this.m_bCheckNonSupportUse;

			// Always true, even if nothing has been set yet; in that case every output is false
			// from the field initialisers.
			return true;
		}
		/// <summary>
		/// è„èëÇ´ÅAíÜé~ÉâÉWÉIÉ{É^ÉìÅAégópê›íËÅAégópï™ÇÃégópÉâÉWÉIÉ{É^ÉìÅAMÉÅÉ^ÅAÇªÇÃëºÅAégópï™ÇÃégópÉ`ÉFÉbÉNÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÇÃéÊìæÅB
		/// </summary>
		/// <param name="Index">ÉRÉìÉgÉçÅ[ÉãÉCÉìÉfÉbÉNÉXÅB</param>
		/// <returns>é∏îsÇ»ÇÁfalseÅBÇªÇÍà»äOÇÕèÓïÒÇÃèÛë‘Ç«ÇøÇÁÇ©ÅB</returns>
		public bool Get(ControlState.INDEX Index)
		{
			// Starts false so that an index outside the nine members yields false.
			bool result = false;

			// Maps each INDEX to the same field as the indexed Set, so Set(i, x) followed by
			// Get(i) returns x for every one of the nine members.
			switch (Index)
			{
				case INDEX.rdoOver:
					result = this.m_bRadioOverwrite;
					break;
				case INDEX.rdoStop:
					result = this.m_bRadioStop;
					break;
				case INDEX.rdoEnable:
					result = this.m_bRadioEnable;
					break;
				case INDEX.rdoDisable:
					result = this.m_bRadioDisable;
					break;
				case INDEX.rdoDisableUse:
					result = this.m_bRadioDisableUse;
					break;
				case INDEX.chkTarget:
					result = this.m_bCheckTarget;
					break;
				case INDEX.chkTargetUse:
					result = this.m_bCheckTargetUse;
					break;
				case INDEX.chkNonSup:
					result = this.m_bCheckNonSupport;
					break;
				case INDEX.chkNonSupUse:
					result = this.m_bCheckNonSupportUse;
					break;
				// An unnamed index returns the initial false, which looks the same as a stored
				// false; with this overload a caller cannot tell a bad index from an unset flag.
				default:
					return result;
			}
			return result;
		}
		#endregion
		#endregion

		/// <summary>
		/// ControlState ÉRÉìÉXÉgÉâÉNÉ^
		/// </summary>
		public ControlState()
		{
		}

		#region INDEX
		/// <summary>
		/// ÉRÉìÉgÉçÅ[ÉãÉCÉìÉfÉbÉNÉXÅB
		/// </summary>
		public enum INDEX
		{
			/// <summary>è„èëÇ´ÅuégÇÌÇ»Ç¢Åvä˙çœÇÃÉâÉWÉIÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB</summary>
			rdoOver = 0,
			/// <summary>íÜé~ÅuégÇÌÇ»Ç¢Åvä˙çœÇÃÉâÉWÉIÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB</summary>
			rdoStop = 1,
			/// <summary>égópê›íËÅuégÇ¢ÇΩÇ¢ÅvÉâÉWÉIÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB</summary>
			rdoEnable = 2,
			/// <summary>égópê›íËÅuégÇÌÇ»Ç¢Åvä˙çœÇÃÉâÉWÉIÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB</summary>
			rdoDisable = 3,
			/// <summary>égópê›íËÅuégÇÌÇ»Ç¢Åvä˙çœÇÃÉâÉWÉIÉ{É^ÉìÇÃégópï™ÇÃÉ`ÉFÉbÉNèÛë‘ÅB</summary>
			rdoDisableUse = 4,
			/// <summary>égópï™ÇÃégópÉâÉWÉIÉ{É^ÉìÅwMÉÅÉ^Åxê›íËÇÃÉ`ÉFÉbÉNèÛë‘ÅB</summary>
			chkTarget = 5,
			/// <summary>égópï™ÇÃégópÉâÉWÉIÉ{É^ÉìÅwMÉÅÉ^ÅxÉ`ÉFÉbÉNÉ{É^ÉìÇÃégópê›íËÇÃÉ`ÉFÉbÉNèÛë‘ÅB</summary>
			chkTargetUse = 6,
			/// <summary>MÉÅÉ^Åw>5120KBåÇóvå∏ÅxÉ`ÉFÉbÉNÉ{É^ÉìÇÃÉ`ÉFÉbÉNèÛë‘ÅB</summary>
			chkNonSup = 7,
			/// <summary>MÉÅÉ^Åw>5120KBåÇóvå∏ÉâÉWÉIÉ{É^ÉìÇÃégópê›íËÇÃÉ`ÉFÉbÉNèÛë‘ÅB</summary>
			chkNonSupUse = 8
		}
		#endregion
	}
}
