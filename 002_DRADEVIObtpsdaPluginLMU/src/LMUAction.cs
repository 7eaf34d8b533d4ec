/*
 * Runs one LMU action for a plugin host. Execute passes each target device to the edit-lock event
 * with the flag false, subscribes to the plugin's command and device-change events, and starts the
 * LMU through the plugin. Commands arriving in OnCommandRecv are filtered to this action and
 * answered over the pipe. They read device beans, the app context and the shared job-log flags, or
 * raise the access and device-change events. An OnNotifyMessage command with ID 6 runs the exit
 * sequence, which undoes what Execute set up; Execute undoes the same steps itself when the start
 * fails. Init must run before Execute so the context and access beans exist.
 */
using System;
using System.Collections.Specialized;
using System.Windows.Forms;
using DRADEVIO.bt.psda.Core.DataContainer.BeanDefine;
using DRADEVIO.bt.psda.Core.PluginAppInterface.pluginEvent;
using DRADEVIO.bt.psda.Core.PluginAppInterface.pluginInterface;

namespace DRADEVIO.bt.psda.Plugin.LMU
{
	public class LMUAction : IAction, IDisposable
	{
		/// <summary>
		/// Static, so every LMUAction instance reads the same job-log flags; GetDeviceInfo looks
		/// them up by MAC address in upper case without colons.
		/// </summary>
		public static ListSaveJobLog m_SaveJobLogList = new ListSaveJobLog();

		protected LMUPlugin m_Plugin;

		protected string m_sPluginId;

		protected string m_sExtensionId;

		protected string m_sActionId;

		/// <summary>
		/// Keys of the devices this action works on. It must be assigned before Execute or any
		/// command that counts or walks it, and OnDevInfoChanged adds and removes entries while the
		/// action runs.
		/// </summary>
		protected StringCollection m_TargetDeviceList;

		protected Bean m_AppContext;

		/// <summary>
		/// A single bean reused for every access event: OnAccessStart and OnAccessEnd overwrite its
		/// fields in place rather than building a new one.
		/// </summary>
		protected Bean m_accessInfoBean;

		public StringCollection TargetDeviceList
		{
			get { return m_TargetDeviceList; }
			set { m_TargetDeviceList = value; }
		}

		private EventHandler<EditLockEventArgs> _OnDeviceEdit;

		/// <summary>
		/// Each accessor in this class swaps the delegate field with CompareExchange and retries
		/// when another thread changed the field between the read and the swap, so concurrent
		/// subscribe and unsubscribe calls are not lost.
		/// </summary>
		public event EventHandler<EditLockEventArgs> OnDeviceInfoEditLock
		{
			add
			{
				EventHandler<EditLockEventArgs> previous;
				EventHandler<EditLockEventArgs> current = _OnDeviceEdit;
				do {
					previous = current;
					EventHandler<EditLockEventArgs> updated = (EventHandler<EditLockEventArgs>)System.Delegate.Combine(previous, value);
					current = System.Threading.Interlocked.CompareExchange(ref _OnDeviceEdit, updated, previous);
				} while ((object)current != (object)previous);
			}
			remove
			{
				EventHandler<EditLockEventArgs> previous;
				EventHandler<EditLockEventArgs> current = _OnDeviceEdit;
				do {
					previous = current;
					EventHandler<EditLockEventArgs> updated = (EventHandler<EditLockEventArgs>)System.Delegate.Remove(previous, value);
					current = System.Threading.Interlocked.CompareExchange(ref _OnDeviceEdit, updated, previous);
				} while ((object)current != (object)previous);
			}
		}

		private EventHandler<DeviceAccessEventArgs> _OnAccessEvent;

		public event EventHandler<DeviceAccessEventArgs> OnAccess
		{
			add
			{
				EventHandler<DeviceAccessEventArgs> previous;
				EventHandler<DeviceAccessEventArgs> current = _OnAccessEvent;
				do
				{
					previous = current;
					EventHandler<DeviceAccessEventArgs> updated = (EventHandler<DeviceAccessEventArgs>)System.Delegate.Combine(previous, value);
					current = System.Threading.Interlocked.CompareExchange(ref _OnAccessEvent, updated, previous);
				} while ((object)current != (object)previous);
			}
			remove
			{
				EventHandler<DeviceAccessEventArgs> previous;
				EventHandler<DeviceAccessEventArgs> current = _OnAccessEvent;
				do
				{
					previous = current;
					EventHandler<DeviceAccessEventArgs> updated = (EventHandler<DeviceAccessEventArgs>)System.Delegate.Remove(previous, value);
					current = System.Threading.Interlocked.CompareExchange(ref _OnAccessEvent, updated, previous);
				} while ((object)current != (object)previous);
			}
		}

		private EventHandler<DeviceAccessEventArgs> _OnExit;

		public event EventHandler<DeviceAccessEventArgs> OnExit
		{
			add
			{
				EventHandler<DeviceAccessEventArgs> previous;
				EventHandler<DeviceAccessEventArgs> current = _OnExit;
				do
				{
					previous = current;
					EventHandler<DeviceAccessEventArgs> updated = (EventHandler<DeviceAccessEventArgs>)System.Delegate.Combine(previous, value);
					current = System.Threading.Interlocked.CompareExchange(ref _OnExit, updated, previous);
				} while ((object)current != (object)previous);
			}
			remove
			{
				EventHandler<DeviceAccessEventArgs> previous;
				EventHandler<DeviceAccessEventArgs> current = _OnExit;
				do
				{
					previous = current;
					EventHandler<DeviceAccessEventArgs> updated = (EventHandler<DeviceAccessEventArgs>)System.Delegate.Remove(previous, value);
					current = System.Threading.Interlocked.CompareExchange(ref _OnExit, updated, previous);
				} while ((object)current != (object)previous);
			}
		}

		private EventHandler<DeviceInfoChangedEventArgs> _OnDeviceInfoChanged;

		public event EventHandler<DeviceInfoChangedEventArgs> OnDeviceInfoChanged
		{
			add
			{
				EventHandler<DeviceInfoChangedEventArgs> previous;
				EventHandler<DeviceInfoChangedEventArgs> current = _OnDeviceInfoChanged;
				do
				{
					previous = current;
					EventHandler<DeviceInfoChangedEventArgs> updated = (EventHandler<DeviceInfoChangedEventArgs>)System.Delegate.Combine(previous, value);
					current = System.Threading.Interlocked.CompareExchange(ref _OnDeviceInfoChanged, updated, previous);
				} while ((object)current != (object)previous);
			}
			remove
			{
				EventHandler<DeviceInfoChangedEventArgs> previous;
				EventHandler<DeviceInfoChangedEventArgs> current = _OnDeviceInfoChanged;
				do
				{
					previous = current;
					EventHandler<DeviceInfoChangedEventArgs> updated = (EventHandler<DeviceInfoChangedEventArgs>)System.Delegate.Remove(previous, value);
					current = System.Threading.Interlocked.CompareExchange(ref _OnDeviceInfoChanged, updated, previous);
				} while ((object)current != (object)previous);
			}
		}

		public string PluginId
		{
			get { return m_sPluginId; }
			set { m_sPluginId = value; }
		}

		public string ExtensionId
		{
			get { return m_sExtensionId; }
			set { m_sExtensionId = value; }
		}

		public string ActionId
		{
			get { return m_sActionId; }
			set { m_sActionId = value; }
		}

		public LMUAction(LMUPlugin Plugin)
		{
			m_Plugin = Plugin;
		}

		/// <summary>
		/// Dispatches a pipe command for this action. Each handled case sends its own response and
		/// returns, except OnNotifyMessage with ID 6, which breaks out of the switch into the exit
		/// sequence below. Any unknown command name throws.
		/// </summary>
		public void OnCommandRecv(Object sender, CommandRecvEventArgs args)
		{
			V4Action nAction = V4CommandHelper.StringToV4Action(ActionId);
			HybridDictionary RecvDict = null;

			// Commands not meant for this action's V4Action are ignored without any response.
			if (!args.V4CommandHelper.IsRightCommand(args.XMLCommandParser, nAction))
			{
				return;
			}

			switch (args.XMLCommandParser.CommandName)
			{
				case "OnNotifyMessage":
					int NotificationID = (Int32)args.XMLCommandParser.Arguments["NotificationID"];
					// Only notification 6 is accepted; it is the only path that reaches the exit
					// sequence after the switch.
					if (6 != NotificationID) {
						throw new ApplicationException();
					}
					break;
				case "GetDeviceCount":
					// The response reuses the request's argument dictionary, so added values
					// travel back with the request's own arguments. HybridDictionary.Add throws if
					// the request already carried a key of the same name.
					args.XMLCommandParser.Arguments.Add("DeviceCount", m_TargetDeviceList.Count);
					args.V4CommandHelper.SendResponse(args.PipeServer, args.XMLCommandParser, true);
					return;
				case "GetDeviceInfo":
					{
						int DeviceIndex = (Int32)args.XMLCommandParser.Arguments["DeviceIndex"];
						// Valid indexes run from 0 to Count - 1. With 3 devices, index 3 or -1
						// gets a false response.
						if (0 > DeviceIndex || m_TargetDeviceList.Count <= DeviceIndex) {
							args.V4CommandHelper.SendResponse(args.PipeServer, args.XMLCommandParser, false);
							return;
						}

						Bean deviceInfo = m_Plugin.GetDeviceInfo(m_TargetDeviceList[DeviceIndex]);
						if (null == deviceInfo) {
							args.V4CommandHelper.SendResponse(args.PipeServer, args.XMLCommandParser, false);
							return;
						}

						RecvDict = args.XMLCommandParser.Arguments;
						RecvDict.Add("Key", deviceInfo.GetValueAsString("Key"));
						RecvDict.Add("RegistrationName", deviceInfo.GetValueAsString("RegistrationName"));
						RecvDict.Add("sysObjectID", deviceInfo.GetValueAsString("sysObjectID"));
						RecvDict.Add("sysName", deviceInfo.GetValueAsString("sysName"));
						RecvDict.Add("ModelName", deviceInfo.GetValueAsString("ModelName"));
						RecvDict.Add("HostAddress", deviceInfo.GetValueAsString("HostAddress"));
						RecvDict.Add("MacAddress", deviceInfo.GetValueAsString("MacAddress"));
						RecvDict.Add("AdministratorPassword", deviceInfo.GetValueAsString("AdministratorPassword"));
						RecvDict.Add("AdminPasswordSaved", deviceInfo.GetValueAsBoolean("IsAdminPasswordSaved"));
						RecvDict.Add("TcpSocketPort", deviceInfo.GetValueAsInteger("TcpSocketPort"));
						RecvDict.Add("TcpSocketSslPort", deviceInfo.GetValueAsInteger("TcpSocketSslPort"));
						RecvDict.Add("RegistrationDateTime", deviceInfo.GetValueAsDateTime("RegistrationDateTime"));
						RecvDict.Add("IsLMUTargetDevice", deviceInfo.GetValueAsBoolean("IsLMUTargetDevice"));

                        // The OpenAPI settings are a nested bean inside the device bean and are
                        // copied out as flat keys.
                        Bean DevOpenApiBean = deviceInfo.GetValueAsBean("OpenAPI");
                        RecvDict.Add("OpenApiLoginName", DevOpenApiBean.GetValueAsString("OpenApiLoginName"));
                        RecvDict.Add("OpenApiPassword", DevOpenApiBean.GetValueAsString("OpenApiPassword"));
                        RecvDict.Add("IsOpenApiPasswordSaved", DevOpenApiBean.GetValueAsBoolean("IsOpenApiPasswordSaved"));
                        RecvDict.Add("SslOn", DevOpenApiBean.GetValueAsBoolean("SslOn"));
                        RecvDict.Add("OpenApiPort", DevOpenApiBean.GetValueAsInteger("OpenApiPort"));
                        RecvDict.Add("OpenApiSslPort", DevOpenApiBean.GetValueAsInteger("OpenApiSslPort"));

                        // JOBLOG
                        string sMacAddress = deviceInfo.GetValueAsString("MacAddress").ToUpper();
                        sMacAddress = sMacAddress.Replace(":", "");
                        bool bIsSaveJobLog = m_SaveJobLogList.GetSaveFlag(sMacAddress);
                        RecvDict.Add("IsSaveJobLog", bIsSaveJobLog);
						args.V4CommandHelper.SendResponse(args.PipeServer, args.XMLCommandParser, true);
					}
					return;
				case "GetAppContext":
					// Reads whichever context bean Init or the latest ChangeAppContext stored.
					RecvDict = args.XMLCommandParser.Arguments;
					RecvDict.Add("AutoprotectEnable", m_AppContext.GetValueAsBoolean("AutoprotectEnable"));
					RecvDict.Add("AutoprotectPassword", m_AppContext.GetValueAsString("AutoprotectPassword"));
					RecvDict.Add("AutoprotectTimeout", m_AppContext.GetValueAsInteger("AutoprotectTimeout"));
					args.V4CommandHelper.SendResponse(args.PipeServer, args.XMLCommandParser, true);
					return;
				case "OnAccessStart":
					{
						// Only Key, actionid and StartDatetime are written here; other fields keep
						// whatever the shared bean already holds from earlier events.
						RecvDict = args.XMLCommandParser.Arguments;
						m_accessInfoBean.SetValue("Key", RecvDict["Key"]);
						m_accessInfoBean.SetValue("actionid", ActionId);
						m_accessInfoBean.SetValue("StartDatetime", RecvDict["StartDatetime"]);

						if (_OnAccessEvent != null)
						{
							DeviceAccessEventArgs sendArg = new DeviceAccessEventArgs(m_accessInfoBean);
							_OnAccessEvent(this, sendArg);
						}
						// This overload sends no success flag, unlike the other cases.
						args.V4CommandHelper.SendResponse(args.PipeServer, args.XMLCommandParser);
					}
					return;
				case "OnAccessEnd":
					{
						RecvDict = args.XMLCommandParser.Arguments;
						m_accessInfoBean.SetValue("Key", RecvDict["Key"]);
						m_accessInfoBean.SetValue("actionid", ActionId);
						m_accessInfoBean.SetValue("EndDatetime", RecvDict["EndDatetime"]);
						m_accessInfoBean.SetValue("Status", RecvDict["Status"]);
						m_accessInfoBean.SetValue("Description1", RecvDict["Description1"]);
						m_accessInfoBean.SetValue("Description2", RecvDict["Description2"]);

						if (_OnAccessEvent != null)
						{
							DeviceAccessEventArgs sendArg = new DeviceAccessEventArgs(m_accessInfoBean);
							// IsEnd lets OnAccess subscribers tell this end event from the start
							// event, since both carry the same bean.
							sendArg.IsEnd = true;
							_OnAccessEvent(this, sendArg);
						}
						args.V4CommandHelper.SendResponse(args.PipeServer, args.XMLCommandParser);
					}
					return;
				case "OnDeviceInfoChanged":
					{
						// The names of the changed properties go to subscribers along with the
						// device bean.
						StringCollection PropertyNames = new StringCollection();
						PropertyNames.Add("AdministratorPassword");
						PropertyNames.Add("IsAdminPasswordSaved");

						RecvDict = args.XMLCommandParser.Arguments;

						Bean targetDeviceInfo = m_Plugin.GetDeviceInfo((String)RecvDict["Key"]);
						if (null == targetDeviceInfo) {
							args.V4CommandHelper.SendResponse(args.PipeServer, args.XMLCommandParser, false);
							return;
						}

						// The values are set before checking for subscribers, so with no
						// subscriber the bean is still changed but the reply is false.
						targetDeviceInfo.SetValue("AdministratorPassword", RecvDict["AdministratorPassword"]);
						targetDeviceInfo.SetValue("IsAdminPasswordSaved", RecvDict["IsAdminPasswordSaved"]);

						if (null == _OnDeviceInfoChanged) {
							args.V4CommandHelper.SendResponse(args.PipeServer, args.XMLCommandParser, false);
							return;
						}

						DeviceInfoChangedEventArgs sendArg = new DeviceInfoChangedEventArgs(targetDeviceInfo, PropertyNames);
						this._OnDeviceInfoChanged(this, sendArg);
						// The reply carries whatever Result the subscribers left on the event
						// args.
						args.V4CommandHelper.SendResponse(args.PipeServer, args.XMLCommandParser, sendArg.Result);
					}
					return;
                case "OnDeviceOpenApiInfoChanged":
                    {
                        StringCollection PropertyNames = new StringCollection();
                        PropertyNames.Add("OpenApiLoginName");
                        PropertyNames.Add("OpenApiPassword");
                        PropertyNames.Add("IsOpenApiPasswordSaved");

                        RecvDict = args.XMLCommandParser.Arguments;

                        Bean targetDeviceInfo = m_Plugin.GetDeviceInfo((String)RecvDict["Key"]);
                        if (null == targetDeviceInfo)
                        {
                            args.V4CommandHelper.SendResponse(args.PipeServer, args.XMLCommandParser, false);
                            return;
                        }

                        // The three OpenAPI values go into the nested OpenAPI bean, not into the
                        // device bean itself.
                        targetDeviceInfo.GetValueAsBean("OpenAPI").SetValue("OpenApiLoginName", RecvDict["OpenApiLoginName"]);
                        targetDeviceInfo.GetValueAsBean("OpenAPI").SetValue("OpenApiPassword", RecvDict["OpenApiPassword"]);
                        targetDeviceInfo.GetValueAsBean("OpenAPI").SetValue("IsOpenApiPasswordSaved", RecvDict["IsOpenApiPasswordSaved"]);

                        if (null == _OnDeviceInfoChanged)
                        {
                            args.V4CommandHelper.SendResponse(args.PipeServer, args.XMLCommandParser, false);
                            return;
                        }

                        DeviceInfoChangedEventArgs sendArg = new DeviceInfoChangedEventArgs(targetDeviceInfo, PropertyNames);
                        this._OnDeviceInfoChanged(this, sendArg);
                        args.V4CommandHelper.SendResponse(args.PipeServer, args.XMLCommandParser, sendArg.Result);
                    }
                    return;
                default:
                    throw new ApplicationException();
			}

            // Exit sequence, reached only from notification 6: raise OnExit with the access bean,
            // then pass every device again with the flag true, pairing the false flag that Execute
            // and OnDevInfoChanged used.
            DeviceAccessEventArgs re = new DeviceAccessEventArgs(m_accessInfoBean);
            if (_OnExit != null)
            {
                _OnExit(this, re);
            }
            if (null != _OnDeviceEdit) {
                foreach (String DeviceKey in m_TargetDeviceList
			) {
                    EditLockEventArgs eventArgs = new EditLockEventArgs(
						DeviceKey, PluginId, ExtensionId, ActionId, true);
                    _OnDeviceEdit(this, eventArgs);
                    // A false result throws here, before the response is sent and before the
                    // handlers below are removed.
                    if (false == eventArgs.Result) {
                        throw new ApplicationException();
                    }
                }
            }

			args.V4CommandHelper.SendResponse(args.PipeServer, args.XMLCommandParser, 0);

			//プラグインでのイベントハンドラ登録を解除
			m_Plugin.OnCommandRecv -= new OnCommandRecvEventHandler(OnCommandRecv);
			// OnDevInfoChanged was only subscribed for SetDevice actions, so it is only removed
			// for them.
			if (nAction == V4Action.SetDevice)
			{
				m_Plugin.OnDevInfoChanged -= new OnDevInfoChangedEventHandler(OnDevInfoChanged);
			}
			// Runs last, after the response and after both handlers are detached.
			m_Plugin.ExitAction(ActionId);
        }

		/// <summary>
		/// Keeps m_TargetDeviceList in step with each device's IsLMUTargetDevice flag while a
		/// SetDevice action runs. Devices the plugin no longer knows are ignored.
		/// </summary>
		public void OnDevInfoChanged(Object sender, DevInfoChangedEventArgs args)
		{
			int nSearchIndex = 0;
			bool bChanged = false;

			Bean deviceInfo = m_Plugin.GetDeviceInfo(args.Key);
			if (null == deviceInfo) {
				return;
			}

			bool bTarget = deviceInfo.GetValueAsBoolean("IsLMUTargetDevice");

			// Linear search by key; when nothing matches, nSearchIndex ends equal to Count.
			for (nSearchIndex=0; nSearchIndex<m_TargetDeviceList.Count; ++nSearchIndex) {
				if (m_TargetDeviceList[nSearchIndex] == args.Key) {
					break;
				}
			}

			// E.g. list ["A","B"] and key "B" now flagged false: index 1 is removed. Key "C"
			// flagged true: it is appended and gets the flag-false edit event.
			if (nSearchIndex < m_TargetDeviceList.Count) {
				if (!bTarget) {
					m_TargetDeviceList.RemoveAt(nSearchIndex);
					bChanged = true;
				}
			} else {
				if (bTarget) {
					m_TargetDeviceList.Add(args.Key);
					bChanged = true;

					// A device that joins the list is locked (flag false) as in Execute, so that
					// the exit releases it with the others.
					if (null != _OnDeviceEdit) {
						EditLockEventArgs eventArgs = new EditLockEventArgs(
								args.Key, PluginId, ExtensionId, ActionId, false);
						_OnDeviceEdit(this, eventArgs);

						if (false == eventArgs.Result) {
							throw new ApplicationException();
						}
					}
				}
			}

			// The plugin is only notified when the list actually changed.
			if (bChanged) {
				m_Plugin.NotifyUpdateDeviceInfo(ActionId);
			}
		}

		/// <summary>
		/// Both beans are required; a null for either throws instead of returning false. Otherwise
		/// the result is always true.
		/// </summary>
		public bool Init(Bean AppContext, Bean accessInfoBean)
		{
			if (null == AppContext || null == accessInfoBean)
			{
				throw new ArgumentNullException();
			}

			m_AppContext = AppContext;
			m_accessInfoBean = accessInfoBean;
			string language = m_AppContext.GetValueAsString("Language");
			return true;
		}

		/// <summary>
		/// Each device is passed with the flag false, the handlers are subscribed, and then the
		/// plugin starts the LMU. The handlers must already be attached at that point so they can
		/// take the commands that follow.
		/// </summary>
		public bool Execute(Form parent)
		{
			bool bResult = false;

            if (null != _OnDeviceEdit) {
                foreach (String DeviceKey in m_TargetDeviceList
			) {
                    EditLockEventArgs eventArgs = new EditLockEventArgs(
						DeviceKey, PluginId, ExtensionId, ActionId, false);
                    _OnDeviceEdit(this, eventArgs);
                    // A false result throws partway through the list; devices already passed are
                    // not passed again with true.
                    if (false == eventArgs.Result) {
                        throw new ApplicationException();
                    }
                }
            }

			m_Plugin.OnCommandRecv += new OnCommandRecvEventHandler(OnCommandRecv);
			if (V4CommandHelper.StringToV4Action(ActionId) == V4Action.SetDevice)
			{
				m_Plugin.OnDevInfoChanged += new OnDevInfoChangedEventHandler(OnDevInfoChanged);
			}

			bResult = m_Plugin.ExecuteLMU(this);

			// A failed start undoes the setup here, in the same way the notification-6 exit
			// sequence does, except that no pipe response is sent and ExitAction is not called.
			if (false == bResult) {
				if (null != _OnDeviceEdit) {
					foreach (String DeviceKey in m_TargetDeviceList
                ) {
						EditLockEventArgs eventArgs = new EditLockEventArgs(
							DeviceKey, PluginId, ExtensionId, ActionId, true);
						_OnDeviceEdit(this, eventArgs);
						if (false == eventArgs.Result) {
							throw new ApplicationException();
						}
					}
				}

				DeviceAccessEventArgs eEndEventArgs = new DeviceAccessEventArgs(m_accessInfoBean);
                if (null != _OnExit)
                {
                    _OnExit(this, eEndEventArgs);
                }
				m_Plugin.OnCommandRecv -= new OnCommandRecvEventHandler(OnCommandRecv);
				if (V4CommandHelper.StringToV4Action(ActionId) == V4Action.SetDevice)
				{
					m_Plugin.OnDevInfoChanged -= new OnDevInfoChangedEventHandler(OnDevInfoChanged);
				}
			}
			
			return bResult;
		}

		/// <summary>
		/// Each of these queries is keyed by ActionId, but the error text and level come from the
		/// plugin as a whole.
		/// </summary>
		public bool IsAlive()
		{
			return m_Plugin.IsAlive(ActionId);
		}

		public string GetLastErrorMessage()
		{
			return m_Plugin.LastErrorMessage;
		}

		public string GetLastErrorLevel()
		{
			return m_Plugin.LastErrorLevel;
		}

		/// <summary>
		/// Commands such as GetAppContext read the new bean from here on; the plugin is told so it
		/// can refresh.
		/// </summary>
		public void ChangeAppContext(Bean AppContext)
		{
			m_AppContext = AppContext;
			m_Plugin.NotifyChangeAppContext(ActionId);
		}

		public void ChangeWindowState(string WindowsState)
		{
			// The match is exact and case-sensitive; any other state is ignored.
			if (WindowsState == "Active")
			{
				m_Plugin.NotifyActivateWindow(ActionId);
			}
		}

		public bool ConfirmQuit()
		{
			return m_Plugin.ConfirmQuit(ActionId);
		}

		public void DoQuit()
		{
            // Unlike ConfirmQuit, this asks the plugin to end the action without a confirmation.
            m_Plugin.ForceExit(ActionId);
		}

		/// <summary>
		/// Holds no resources of its own; handler removal is done by the exit paths instead.
		/// </summary>
		public void Dispose()
		{
		}
	}
}
