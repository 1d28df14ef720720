/*
 * Two xUnit tests on the ActiveX wrapper: a TaskEnable fired through the multicaster's event
 * interface must reach the wrapper's handlers with the wrapper as sender and both arguments
 * intact, and a method called before the wrapper is created must throw
 * InvalidActiveXStateException.
 */
using AxCICLib;
using Xunit;

public class EventTests
{
    [Fact]
    public void TaskEnableFromTheControlReachesTheHostWithTheControlAsSender()
    {
        var ctrl = new AxMMCCtrl();
        object sender = null;
        IMMCCtrlEvent_TaskEnableEvent seen = null;
        ctrl.TaskEnable += (s, e) => { sender = s; seen = e; };

        ((CICLib.IMMCCtrlEvent)new AxMMCCtrlEventMulticaster(ctrl)).TaskEnable(3, 1);

        Assert.Same(ctrl, sender);
        Assert.Equal(3, seen.lTaskIndex);
        Assert.Equal(1, seen.bEnable);
    }

    [Fact]
    public void CallsBeforeTheControlIsCreatedReportAnInvalidState()
    {
        var ctrl = new AxMMCCtrl();
        // The control is only constructed here and never sited or created, which is the state this
        // test needs.
        Assert.Throws<System.Windows.Forms.AxHost.InvalidActiveXStateException>(() => ctrl.GetTitle("group"));
    }
}
