// Stand-in for the Wpf.SplitButton control (Wpf.Controls.SplitButton), written from the program's XAML and
// code only: a plain WPF button. The program opens its ContextMenu itself as the drop-down.
using System.Windows.Controls;

namespace Wpf.Controls
{
    public class SplitButton : Button
    {
    }
}
