namespace AxDrameNia {
    /// <summary>
    /// No generated class interface; COM sees only the event interface.
    /// </summary>
    [System.Runtime.InteropServices.ClassInterfaceAttribute(System.Runtime.InteropServices.ClassInterfaceType.None)]
    public class AxMMCCtrlEventMulticaster : DrameNia.IMMCCtrlEvent {
        
        private AxMMCCtrl parent;
        
        public AxMMCCtrlEventMulticaster(AxMMCCtrl parent) {
            this.parent = parent;
        }
        
        public virtual void TaskEnable(int lTaskIndex, int bEnable) {
            AxDrameNia.IMMCCtrlEvent_TaskEnableEvent e = new AxDrameNia.IMMCCtrlEvent_TaskEnableEvent(lTaskIndex, bEnable);
            // Sender is the hosting control, not this relay.
            this.parent.RaiseOnTaskEnable(this.parent, e);
        }
    }
}
