/*
 * Wraps the ActiveX control with the class id given to the base constructor as a Windows Forms
 * AxHost, forwarding calls to its IMMCCtrl interface and exposing its TaskEnable event.
 * AttachInterfaces stores the interface in ocx, and every wrapper method throws
 * InvalidActiveXStateException while ocx is null. CreateSink connects an AxMMCCtrlEventMulticaster
 * to the control's IMMCCtrlEvent connection point, and events reach subscribers through
 * RaiseOnTaskEnable. DetachSink disconnects that connection through the stored cookie.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using CICLib;


namespace AxCICLib
{
	[DefaultEvent("TaskEnable")]
	[DesignTimeVisible(true)]
	[AxHost.ClsidAttribute("{545ae700-50bf-11d1-9fe9-00600832db4a}")]
	public class AxMMCCtrl : System.Windows.Forms.AxHost
	{
		private IMMCCtrl ocx = null;
		private AxMMCCtrlEventMulticaster eventMulticaster;
		/// <summary>
		/// Held so DetachSink can disconnect the same connection that CreateSink made.
		/// </summary>
		private ConnectionPointCookie cookie;

		public AxMMCCtrl()
			: base("545ae700-50bf-11d1-9fe9-00600832db4a")
		{
		}

		public event IMMCCtrlEvent_TaskEnableEventHandler TaskEnable;

		/// <summary>
		/// pvArg and pvParam are passed by reference, so the control may replace the caller's
		/// values.
		/// </summary>
		public virtual void TaskNotify(string szClsid, ref object pvArg, ref object pvParam)
		{
			if(ocx == null) 
			{
				throw new AxHost.InvalidActiveXStateException("TaskNotify", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			else
			{
				ocx.TaskNotify(szClsid, ref pvArg, ref pvParam);
			}
		}

		public virtual object GetFirstTask(string szGroupText)
		{
			if(ocx == null) 
			{
				throw new AxHost.InvalidActiveXStateException("GetFirstTask", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			else
			{
				object retVal = ocx.GetFirstTask(szGroupText);
				return retVal;
			}
		}

		public virtual object GetNextTask()
		{
			if(ocx == null) 
			{
				throw new AxHost.InvalidActiveXStateException("GetNextTask", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			else
			{
				object retVal = ocx.GetNextTask();
				return retVal;
			}
		}

		public virtual string GetTitle(string szGroupText)
		{
			if(ocx == null) 
			{
				throw new AxHost.InvalidActiveXStateException("GetTitle", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			else
			{
				string retVal = ocx.GetTitle(szGroupText);
				return retVal;
			}
		}

		public virtual string GetDescriptiveText(string szGroupText)
		{
			if(ocx == null) 
			{
				throw new AxHost.InvalidActiveXStateException("GetDescriptiveText", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			else
			{
				string retVal = ocx.GetDescriptiveText(szGroupText);
				return retVal;
			}
		}

		public virtual object GetBackground(string szGroupText)
		{
			if(ocx == null) 
			{
				throw new AxHost.InvalidActiveXStateException("GetBackground", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			else
			{
				object retVal = ocx.GetBackground(szGroupText);
				return retVal;
			}
		}

		public virtual object GetListPadInfo(string szGroupText)
		{
			if(ocx == null) 
			{
				throw new AxHost.InvalidActiveXStateException("GetListPadInfo", AxHost.ActiveXInvokeKind.MethodInvoke);
			}
			else
			{
				object retVal = ocx.GetListPadInfo(szGroupText);
				return retVal;
			}
		}

		protected override void CreateSink()
		{
			try
			{
				eventMulticaster = new AxMMCCtrlEventMulticaster(this);
				// Uses ocx, so it needs AttachInterfaces to have run first; any failure is
				// swallowed and leaves cookie unset, so no events arrive.
				cookie = new ConnectionPointCookie(ocx, eventMulticaster, typeof(IMMCCtrlEvent));
			}
			catch(Exception)
			{
			}
		}

		protected override void DetachSink()
		{
			try
			{
				// If CreateSink failed, cookie is null, and the resulting exception is swallowed
				// here too.
				cookie.Disconnect();
			}
			catch(Exception)
			{
			}
		}

		protected override void AttachInterfaces()
		{
			try
			{
				// A failed cast is swallowed, leaving ocx null so that the wrapper methods throw.
				ocx = (IMMCCtrl)this.GetOcx();
			}
			catch(Exception)
			{
			}
		}

		internal void RaiseOnTaskEnable(object sender, IMMCCtrlEvent_TaskEnableEvent e)
		{
			// Without this check, invoking the event with no subscribers would throw on the null
			// delegate.
			if (TaskEnable != null)
				TaskEnable(sender, e);
		}
	}

	/// <summary>
	/// Carries the task index and bEnable value from a TaskEnable notification as plain int fields.
	/// </summary>
	public class IMMCCtrlEvent_TaskEnableEvent
	{
		public int lTaskIndex;
		public int bEnable;

		public IMMCCtrlEvent_TaskEnableEvent(int lTaskIndex , int bEnable )
		{
			this.lTaskIndex = lTaskIndex;			
			this.bEnable = bEnable;			
		}
	}
}
