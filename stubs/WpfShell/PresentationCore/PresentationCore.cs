// Stand-in for WPF's PresentationCore under Mono: shells of the called members, doing nothing (see WindowsBase.cs);
// a colour and a brush made from one keep their values, and Colors gives the named colours.

namespace System.Windows
{
    /// <summary>
    /// Shells of WPF core types that keep what is assigned and otherwise do nothing. Every enum
    /// here has no named members, so an unset enum property reads as zero. No event declared here
    /// is ever raised, because only its declaring class could raise it and none has code that does.
    /// Unset reference properties are filled from ShellValue.Of on first read. Color.FromArgb and
    /// the SolidColorBrush constructor keep their arguments, so colours survive a round trip, but
    /// input, layout and rendering calls have no effect.
    /// </summary>
    public enum DragDropEffects { }
    public class DragEventArgs : System.Windows.RoutedEventArgs
    {
        private global::System.Windows.IDataObject _Data;
        public global::System.Windows.IDataObject Data { get { return _Data ?? (_Data = ShellValue.Of<global::System.Windows.IDataObject>()); } set { _Data = value; } }
        private global::System.Windows.DragDropEffects _Effects;
        public global::System.Windows.DragDropEffects Effects { get { return _Effects; } set { _Effects = value; } }
    }
    public delegate void DragEventHandler(object sender, System.Windows.DragEventArgs e);
    public struct FontStyle
    {
    }
    public static class FontStyles
    {
        static private global::System.Windows.FontStyle _Normal;
        public static global::System.Windows.FontStyle Normal { get { return _Normal; } set { _Normal = value; } }
    }
    public struct FontWeight
    {
    }
    public static class FontWeights
    {
        static private global::System.Windows.FontWeight _Bold;
        /// <summary>
        /// FontWeight is an empty struct, as is FontStyle, so Bold and Normal here are the same
        /// default value, and unlike WPF's read-only ones they can be assigned.
        /// </summary>
        public static global::System.Windows.FontWeight Bold { get { return _Bold; } set { _Bold = value; } }
        static private global::System.Windows.FontWeight _Normal;
        public static global::System.Windows.FontWeight Normal { get { return _Normal; } set { _Normal = value; } }
    }
    public interface IDataObject
    {
        object GetData(string a0);
        bool GetDataPresent(string a0);
    }
    public interface IInputElement
    {
    }
    public class RoutedEvent
    {
    }
    public class RoutedEventArgs : System.EventArgs
    {
        private object _OriginalSource;
        public object OriginalSource { get { return _OriginalSource ?? (_OriginalSource = ShellValue.Of<object>()); } set { _OriginalSource = value; } }
        private object _Source;
        public object Source { get { return _Source ?? (_Source = ShellValue.Of<object>()); } set { _Source = value; } }
        private bool _Handled;
        public bool Handled { get { return _Handled; } set { _Handled = value; } }
    }
    public delegate void RoutedEventHandler(object sender, System.Windows.RoutedEventArgs e);
    public enum TextAlignment { }
    public enum TextTrimming { }
    public enum TextWrapping { }
    public class UIElement : System.Windows.Media.Visual
    {
        public void AddHandler(global::System.Windows.RoutedEvent a0, global::System.Delegate a1) { }
        /// <summary>
        /// Focus never moves focus or sets IsKeyboardFocused; its result comes from ShellValue.Of,
        /// where WPF reports whether focus was taken.
        /// </summary>
        public bool Focus() { return ShellValue.Of<bool>(); }
        public void OnMouseRightButtonUp(global::System.Windows.Input.MouseButtonEventArgs a0) { }
        public void OnPreviewMouseLeftButtonUp(global::System.Windows.Input.MouseButtonEventArgs a0) { }
        public void OnPreviewMouseRightButtonUp(global::System.Windows.Input.MouseButtonEventArgs a0) { }
        private bool _IsEnabled;
        /// <summary>
        /// IsEnabled and Opacity start at false and 0 here, where WPF starts them at true and 1.
        /// </summary>
        public bool IsEnabled { get { return _IsEnabled; } set { _IsEnabled = value; } }
        private bool _IsKeyboardFocused;
        public bool IsKeyboardFocused { get { return _IsKeyboardFocused; } set { _IsKeyboardFocused = value; } }
        private global::System.Windows.Visibility _Visibility;
        public global::System.Windows.Visibility Visibility { get { return _Visibility; } set { _Visibility = value; } }
        private bool _AllowDrop;
        public bool AllowDrop { get { return _AllowDrop; } set { _AllowDrop = value; } }
        private global::System.Windows.Media.Effects.Effect _Effect;
        public global::System.Windows.Media.Effects.Effect Effect { get { return _Effect ?? (_Effect = ShellValue.Of<global::System.Windows.Media.Effects.Effect>()); } set { _Effect = value; } }
        private double _Opacity;
        public double Opacity { get { return _Opacity; } set { _Opacity = value; } }
        private global::System.Windows.Point _RenderTransformOrigin;
        public global::System.Windows.Point RenderTransformOrigin { get { return _RenderTransformOrigin; } set { _RenderTransformOrigin = value; } }
        public event global::System.Windows.DragEventHandler DragEnter;
        public event global::System.Windows.DragEventHandler DragLeave;
        public event global::System.Windows.DragEventHandler DragOver;
        public event global::System.Windows.DragEventHandler Drop;
        public event global::System.Windows.RoutedEventHandler GotFocus;
        public event global::System.Windows.DependencyPropertyChangedEventHandler IsEnabledChanged;
        public event global::System.Windows.DependencyPropertyChangedEventHandler IsKeyboardFocusedChanged;
        public event global::System.Windows.DependencyPropertyChangedEventHandler IsVisibleChanged;
        public event global::System.Windows.Input.KeyEventHandler KeyDown;
        public event global::System.Windows.Input.KeyEventHandler KeyUp;
        public event global::System.EventHandler LayoutUpdated;
        public event global::System.Windows.RoutedEventHandler LostFocus;
        public event global::System.Windows.Input.MouseButtonEventHandler MouseDown;
        public event global::System.Windows.Input.MouseEventHandler MouseEnter;
        public event global::System.Windows.Input.MouseButtonEventHandler MouseLeftButtonDown;
        public event global::System.Windows.Input.MouseButtonEventHandler MouseLeftButtonUp;
        public event global::System.Windows.Input.MouseButtonEventHandler MouseRightButtonDown;
        public event global::System.Windows.Input.MouseButtonEventHandler MouseRightButtonUp;
        public event global::System.Windows.DragEventHandler PreviewDrop;
        public event global::System.Windows.Input.KeyEventHandler PreviewKeyDown;
        public event global::System.Windows.Input.MouseButtonEventHandler PreviewMouseLeftButtonDown;
        public event global::System.Windows.Input.MouseButtonEventHandler PreviewMouseLeftButtonUp;
        public event global::System.Windows.Input.MouseButtonEventHandler PreviewMouseUp;
        public event global::System.Windows.Input.TextCompositionEventHandler TextInput;
        public event global::System.Windows.Input.MouseEventHandler MouseLeave;
        public event global::System.Windows.Input.MouseButtonEventHandler PreviewMouseDown;
    }
    public enum Visibility { }
}

namespace System.Windows.Ink
{
    public class DrawingAttributes
    {
    }
}

namespace System.Windows.Input
{
    public class KeyEventArgs : System.Windows.RoutedEventArgs
    {
        private global::System.Windows.Input.Key _ImeProcessedKey;
        public global::System.Windows.Input.Key ImeProcessedKey { get { return _ImeProcessedKey; } set { _ImeProcessedKey = value; } }
        private global::System.Windows.Input.Key _Key;
        public global::System.Windows.Input.Key Key { get { return _Key; } set { _Key = value; } }
    }
    public delegate void KeyEventHandler(object sender, System.Windows.Input.KeyEventArgs e);
    public static class Keyboard
    {
        /// <summary>
        /// IsKeyDown ignores the key and the real keyboard, and Modifiers is a settable value that
        /// reads as zero until set, where WPF's is read-only and live.
        /// </summary>
        public static bool IsKeyDown(global::System.Windows.Input.Key a0) { return ShellValue.Of<bool>(); }
        static private global::System.Windows.Input.ModifierKeys _Modifiers;
        public static global::System.Windows.Input.ModifierKeys Modifiers { get { return _Modifiers; } set { _Modifiers = value; } }
    }
    public class MouseButtonEventArgs : System.Windows.Input.MouseEventArgs
    {
        private int _ClickCount;
        public int ClickCount { get { return _ClickCount; } set { _ClickCount = value; } }
    }
    public delegate void MouseButtonEventHandler(object sender, System.Windows.Input.MouseButtonEventArgs e);
    public class MouseEventArgs : System.Windows.RoutedEventArgs
    {
        public global::System.Windows.Point GetPosition(global::System.Windows.IInputElement a0) { return ShellValue.Of<global::System.Windows.Point>(); }
    }
    public delegate void MouseEventHandler(object sender, System.Windows.Input.MouseEventArgs e);
    public class TextCompositionEventArgs : System.Windows.RoutedEventArgs
    {
        private string _Text;
        public string Text { get { return _Text ?? (_Text = ShellValue.Of<string>()); } set { _Text = value; } }
    }
    public delegate void TextCompositionEventHandler(object sender, System.Windows.Input.TextCompositionEventArgs e);
}

namespace System.Windows.Interop
{
    public class HwndSource
    {
        /// <summary>
        /// AddHook stores nothing, so a hook handed in here is never called with window messages;
        /// FromHwnd ignores the handle.
        /// </summary>
        public void AddHook(global::System.Windows.Interop.HwndSourceHook a0) { }
        public static global::System.Windows.Interop.HwndSource FromHwnd(System.IntPtr a0) { return ShellValue.Of<global::System.Windows.Interop.HwndSource>(); }
    }
    public delegate System.IntPtr HwndSourceHook(System.IntPtr hwnd, int msg, System.IntPtr wParam, System.IntPtr lParam, ref bool handled);
}

namespace System.Windows.Media
{
    public enum BitmapScalingMode { }
    public class Brush : System.Windows.Freezable
    {
    }
    public static class Brushes
    {
        static private global::System.Windows.Media.SolidColorBrush _Gray;
        public static global::System.Windows.Media.SolidColorBrush Gray { get { return _Gray ?? (_Gray = ShellValue.Of<global::System.Windows.Media.SolidColorBrush>()); } set { _Gray = value; } }
        static private global::System.Windows.Media.SolidColorBrush _LightSteelBlue;
        public static global::System.Windows.Media.SolidColorBrush LightSteelBlue { get { return _LightSteelBlue ?? (_LightSteelBlue = ShellValue.Of<global::System.Windows.Media.SolidColorBrush>()); } set { _LightSteelBlue = value; } }
        static private global::System.Windows.Media.SolidColorBrush _Orange;
        public static global::System.Windows.Media.SolidColorBrush Orange { get { return _Orange ?? (_Orange = ShellValue.Of<global::System.Windows.Media.SolidColorBrush>()); } set { _Orange = value; } }
        static private global::System.Windows.Media.SolidColorBrush _Red;
        public static global::System.Windows.Media.SolidColorBrush Red { get { return _Red ?? (_Red = ShellValue.Of<global::System.Windows.Media.SolidColorBrush>()); } set { _Red = value; } }
        static private global::System.Windows.Media.SolidColorBrush _Transparent;
        public static global::System.Windows.Media.SolidColorBrush Transparent { get { return _Transparent ?? (_Transparent = ShellValue.Of<global::System.Windows.Media.SolidColorBrush>()); } set { _Transparent = value; } }
        static private global::System.Windows.Media.SolidColorBrush _White;
        public static global::System.Windows.Media.SolidColorBrush White { get { return _White ?? (_White = ShellValue.Of<global::System.Windows.Media.SolidColorBrush>()); } set { _White = value; } }
    }
    public struct Color
    {
        public static global::System.Windows.Media.Color FromArgb(byte a0, byte a1, byte a2, byte a3) { return new global::System.Windows.Media.Color { A = a0, R = a1, G = a2, B = a3 }; }
        /// <summary>
        /// FromScRgb ignores its four floats, unlike FromArgb above, which keeps alpha, red, green
        /// and blue in that argument order as WPF does.
        /// </summary>
        public static global::System.Windows.Media.Color FromScRgb(float a0, float a1, float a2, float a3) { return ShellValue.Of<global::System.Windows.Media.Color>(); }
        private byte _A;
        public byte A { get { return _A; } set { _A = value; } }
        private byte _B;
        public byte B { get { return _B; } set { _B = value; } }
        private byte _G;
        public byte G { get { return _G; } set { _G = value; } }
        private byte _R;
        public byte R { get { return _R; } set { _R = value; } }
    }
    public static class Colors
    {
        static private global::System.Windows.Media.Color _Black = global::System.Windows.Media.Color.FromArgb(0xFF, 0, 0, 0);
        public static global::System.Windows.Media.Color Black { get { return _Black; } set { _Black = value; } }
        static private global::System.Windows.Media.Color _DarkGray = global::System.Windows.Media.Color.FromArgb(0xFF, 0xA9, 0xA9, 0xA9);
        public static global::System.Windows.Media.Color DarkGray { get { return _DarkGray; } set { _DarkGray = value; } }
        static private global::System.Windows.Media.Color _White = global::System.Windows.Media.Color.FromArgb(0xFF, 0xFF, 0xFF, 0xFF);
        public static global::System.Windows.Media.Color White { get { return _White; } set { _White = value; } }
    }
    public enum EdgeMode { }
    public class FontFamily
    {
        public FontFamily(string a0) { }
    }
    public class ImageBrush : System.Windows.Media.Brush
    {
    }
    public class ImageSource : System.Windows.Freezable
    {
    }
    public static class RenderOptions
    {
        public static void SetBitmapScalingMode(global::System.Windows.DependencyObject a0, global::System.Windows.Media.BitmapScalingMode a1) { }
        public static void SetEdgeMode(global::System.Windows.DependencyObject a0, global::System.Windows.Media.EdgeMode a1) { }
    }
    public class SolidColorBrush : System.Windows.Media.Brush
    {
        public SolidColorBrush(global::System.Windows.Media.Color a0) { _Color = a0; }
        private global::System.Windows.Media.Color _Color;
        public global::System.Windows.Media.Color Color { get { return _Color; } set { _Color = value; } }
    }
    public enum Stretch { }
    public enum TextFormattingMode { }
    public enum TextRenderingMode { }
    public class Visual : System.Windows.DependencyObject
    {
        public global::System.Windows.Point PointToScreen(global::System.Windows.Point a0) { return ShellValue.Of<global::System.Windows.Point>(); }
    }
    public static class VisualTreeHelper
    {
        public static global::System.Windows.DependencyObject GetChild(global::System.Windows.DependencyObject a0, int a1) { return ShellValue.Of<global::System.Windows.DependencyObject>(); }
        public static int GetChildrenCount(global::System.Windows.DependencyObject a0) { return ShellValue.Of<int>(); }
        public static global::System.Windows.DependencyObject GetParent(global::System.Windows.DependencyObject a0) { return ShellValue.Of<global::System.Windows.DependencyObject>(); }
    }
}

namespace System.Windows.Media.Effects
{
    public class DropShadowEffect : System.Windows.Media.Effects.Effect
    {
        /// <summary>
        /// Every property starts at zero here, where WPF starts a DropShadowEffect with BlurRadius
        /// 5, ShadowDepth 5, Direction 315, Opacity 1 and a black colour.
        /// </summary>
        public DropShadowEffect() { }
        private double _BlurRadius;
        public double BlurRadius { get { return _BlurRadius; } set { _BlurRadius = value; } }
        private global::System.Windows.Media.Color _Color;
        public global::System.Windows.Media.Color Color { get { return _Color; } set { _Color = value; } }
        private double _Direction;
        public double Direction { get { return _Direction; } set { _Direction = value; } }
        private double _Opacity;
        public double Opacity { get { return _Opacity; } set { _Opacity = value; } }
        private double _ShadowDepth;
        public double ShadowDepth { get { return _ShadowDepth; } set { _ShadowDepth = value; } }
    }
    public class Effect : System.Windows.Freezable
    {
    }
}

namespace System.Windows.Media.Imaging
{
    public enum BitmapCacheOption { }
    public class BitmapImage : System.Windows.Media.ImageSource
    {
        public BitmapImage() { }
        /// <summary>
        /// The Uri is not kept, so UriSource stays unset; BeginInit and EndInit decode nothing, and
        /// Clone returns a ShellValue.Of result rather than a copy.
        /// </summary>
        public BitmapImage(global::System.Uri a0) { }
        public void BeginInit() { }
        public global::System.Windows.Media.Imaging.BitmapImage Clone() { return ShellValue.Of<global::System.Windows.Media.Imaging.BitmapImage>(); }
        public void EndInit() { }
        private global::System.IO.Stream _StreamSource;
        public global::System.IO.Stream StreamSource { get { return _StreamSource ?? (_StreamSource = ShellValue.Of<global::System.IO.Stream>()); } set { _StreamSource = value; } }
        private global::System.Windows.Media.Imaging.BitmapCacheOption _CacheOption;
        public global::System.Windows.Media.Imaging.BitmapCacheOption CacheOption { get { return _CacheOption; } set { _CacheOption = value; } }
        private int _DecodePixelHeight;
        public int DecodePixelHeight { get { return _DecodePixelHeight; } set { _DecodePixelHeight = value; } }
        private int _DecodePixelWidth;
        public int DecodePixelWidth { get { return _DecodePixelWidth; } set { _DecodePixelWidth = value; } }
        private global::System.Uri _UriSource;
        public global::System.Uri UriSource { get { return _UriSource ?? (_UriSource = ShellValue.Of<global::System.Uri>()); } set { _UriSource = value; } }
    }
}
