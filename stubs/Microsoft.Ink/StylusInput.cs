// Stand-in for the real-time stylus of the Tablet PC SDK (Microsoft.StylusInput in Microsoft.Ink.dll).
// It stands for a tablet digitizer, which this machine does not have: plugins can be registered,
// but no stylus packets ever arrive. Mouse input reaches the program through the control's own
// events and the ink collectors.
using System.Collections.ObjectModel;
using System.Windows.Forms;

namespace Microsoft.StylusInput
{
    /// <summary>A plugin that gets the stylus notifications of a RealTimeStylus.</summary>
    public interface IStylusAsyncPlugin { }

    public class AsyncPluginCollection : Collection<IStylusAsyncPlugin> { }

    public class RealTimeStylus
    {
        public RealTimeStylus(Control attachedControl, bool useMouseForInput) { }

        public AsyncPluginCollection AsyncPluginCollection { get; } = new AsyncPluginCollection();
        public bool Enabled { get; set; }
    }
}
