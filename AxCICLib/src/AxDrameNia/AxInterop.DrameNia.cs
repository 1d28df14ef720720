/*
 * Receives TaskEnable callbacks through the CICLib.IMMCCtrlEvent interface and forwards each one,
 * wrapped in an event-args object, to the owning AxMMCCtrl to raise.
 */
namespace AxCICLib {
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class AxMMCCtrlEventMulticaster : CICLib.IMMCCtrlEvent {
        
        private AxMMCCtrl parent;
        
        public AxMMCCtrlEventMulticaster(AxMMCCtrl parent) {
            this.parent = parent;
        }
        
        public virtual void TaskEnable(int lTaskIndex, int bEnable) {
            AxCICLib.IMMCCtrlEvent_TaskEnableEvent e = new AxCICLib.IMMCCtrlEvent_TaskEnableEvent(lTaskIndex, bEnable);
            // Passes the parent as sender, so handlers see the control rather than this
            // multicaster.
            this.parent.RaiseOnTaskEnable(this.parent, e);
        }
    }
}
