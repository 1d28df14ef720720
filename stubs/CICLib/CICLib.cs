// Stand-in for the CICLib type library: the COM interfaces of the Windows MMC taskpad controls
// (MMCCtrl, ListPad, SysColorCtrl) that AxCICLib wraps. There is no COM here, so nothing
// implements them; they only let the AxHost wrappers compile.
using System.Runtime.InteropServices;

namespace CICLib
{
    public interface IMMCCtrl
    {
        void TaskNotify(string szClsid, ref object pvArg, ref object pvParam);
        object GetFirstTask(string szGroupText);
        object GetNextTask();
        string GetTitle(string szGroupText);
        string GetDescriptiveText(string szGroupText);
        object GetBackground(string szGroupText);
        object GetListPadInfo(string szGroupText);
    }

    public interface IMMCCtrlEvent
    {
        void TaskEnable(int lTaskIndex, int bEnable);
    }

    public interface IListPad
    {
    }

    public interface ISysColorCtrl
    {
    }

    public interface _SysColorEvents
    {
        void SysColorChange();
    }
}
