/*
 * Receives the COM SysColorChange callback and hands it to the AxSysColorCtrl wrapper, which
 * raises it as a .NET event; warning 1591 for missing XML comments is off until the end.
 */
#pragma warning disable 1591

namespace AxCICLib
{
    using System;
    using Microsoft.Win32;
    using System.Runtime.InteropServices;
    using System.Runtime.InteropServices.ComTypes;
    using CICLib;
    using AxHost = System.Windows.Forms.AxHost;
    
    
    /// <summary>
    /// With ClassInterfaceType.None, COM reaches this sink only through the _SysColorEvents
    /// interface it implements.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    public class AxSysColorCtrlEventMulticaster : CICLib._SysColorEvents {
        
        private AxSysColorCtrl parent;
        
        public AxSysColorCtrlEventMulticaster(AxSysColorCtrl parent) {
            this.parent = parent;
        }
        
        public virtual void SysColorChange() {
            // The COM event carries no data, so an empty EventArgs is passed, with the wrapper as
            // sender.
            System.EventArgs e = new System.EventArgs();
            this.parent.RaiseOnSysColorChange(parent, e);
        }
    }
    
    public delegate void IMMCCtrlEvent_TaskEnableEventHandler(object sender, IMMCCtrlEvent_TaskEnableEvent e);
}

#pragma warning restore 1591
