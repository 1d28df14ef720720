/*
 * Hosts an ActiveX control in Windows Forms and passes its color-change notifications on as a .NET
 * SysColorChange event. AttachInterfaces stores the control's interface in ocx. CreateSink then
 * links a multicaster to that control's _SysColorEvents connection point, and DetachSink cuts the
 * link through the stored cookie. Each step catches and discards any exception.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using CICLib;


namespace AxCICLib
{
	[DefaultEvent("SysColorChange")]
	[DesignTimeVisible(true)]
	[AxHost.ClsidAttribute("{8f3f2c3e-6a5b-4d7e-9c21-5b0a7d4e1f60}")]
	public class AxSysColorCtrl : System.Windows.Forms.AxHost
	{
		private ISysColorCtrl ocx = null;
		private AxSysColorCtrlEventMulticaster eventMulticaster;
		private ConnectionPointCookie cookie;

		public AxSysColorCtrl()
			: base("8f3f2c3e-6a5b-4d7e-9c21-5b0a7d4e1f60")
		{
		}

		public event EventHandler SysColorChange;

		protected override void CreateSink()
		{
			try
			{
				eventMulticaster = new AxSysColorCtrlEventMulticaster(this);
				// The cookie holds the event connection open until DetachSink disconnects it. If
				// this constructor throws, cookie keeps its previous value and the multicaster
				// stays unconnected.
				cookie = new ConnectionPointCookie(ocx, eventMulticaster, typeof(_SysColorEvents));
			}
			catch(Exception)
			{
			}
		}

		protected override void DetachSink()
		{
			try
			{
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
				// A failed cast is caught, so ocx keeps its initial null and CreateSink later has
				// no control to connect to.
				ocx = (ISysColorCtrl)this.GetOcx();
			}
			catch(Exception)
			{
			}
		}

		/// <summary>
		/// Called by the event multicaster; with no subscribers the notification is dropped.
		/// </summary>
		internal void RaiseOnSysColorChange(object sender, EventArgs e)
		{
			if (SysColorChange != null)
				SysColorChange(sender, e);
		}
	}
}
