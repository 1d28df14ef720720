/*
 * Hosts the ActiveX control with the class id given to the base constructor and keeps its IListPad
 * interface.
 */
using System;
using System.ComponentModel;
using System.Windows.Forms;
using CICLib;


namespace AxCICLib
{
	[DesignTimeVisible(true)]
	[AxHost.ClsidAttribute("{289228de-a31e-11d1-a19c-0000f875b132}")]
    public class AxListPad : System.Windows.Forms.AxHost
	{
		private IListPad ocx = null;

		public AxListPad()
			: base("289228de-a31e-11d1-a19c-0000f875b132")
		{
		}

		protected override void AttachInterfaces()
		{
			try
			{
				// A failed cast is swallowed, leaving ocx null.
				ocx = (IListPad)this.GetOcx();
			}
			catch(Exception)
			{
			}
		}
	}
}
