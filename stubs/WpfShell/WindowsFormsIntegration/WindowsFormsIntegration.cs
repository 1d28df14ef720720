// Stand-in for WPF's WindowsFormsIntegration under Mono: shells of the called members, doing nothing (see WindowsBase.cs).

namespace System.Windows.Forms.Integration
{
    public class ElementHost : System.Windows.Forms.Control
    {
        public ElementHost() { SetStyle(System.Windows.Forms.ControlStyles.SupportsTransparentBackColor, true); }
        private global::System.Windows.UIElement _Child;
        public global::System.Windows.UIElement Child { get { return _Child ?? (_Child = ShellValue.Of<global::System.Windows.UIElement>()); } set { _Child = value; } }
    }
}
