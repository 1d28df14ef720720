// Stand-in for WPF's PresentationFramework under Mono: shells of the called members, doing nothing (see WindowsBase.cs).

namespace System.Windows
{
    /// <summary>
    /// Shells of WPF framework types that keep assigned values and otherwise do nothing: layout,
    /// templating, selection, windows and media have no effect. No event declared here is ever
    /// raised, because only its declaring class could raise it and none has code that does. The
    /// only behaviour runs from LoadComponent through ContentControl.Content. LoadComponent(Uri)
    /// returns a FrameworkElement flagged IsLoadedView. Assigning such an element as a control's
    /// Content, or calling LoadComponent(object, Uri), passes the control to
    /// ShellValue.CreateNamedElements. Both overloads ignore the Uri.
    /// </summary>
    public class Application
    {
        public static object LoadComponent(global::System.Uri a0) { return new global::System.Windows.FrameworkElement { IsLoadedView = true }; }
        public static void LoadComponent(object a0, global::System.Uri a1) { ShellValue.CreateNamedElements(a0); }
    }
    public class DataTemplate : System.Windows.FrameworkTemplate
    {
    }
    public class FrameworkElement : System.Windows.UIElement
    {
        /// <summary>
        /// FindName and FindResource ignore the key; WPF's FindResource throws when no resource
        /// matches.
        /// </summary>
        public object FindName(string a0) { return ShellValue.Of<object>(); }
        public object FindResource(object a0) { return ShellValue.Of<object>(); }
        public void OnApplyTemplate() { }
        /// <summary>
        /// Set only by LoadComponent(Uri); ContentControl.Content reads it to tell a loaded view
        /// from any other element.
        /// </summary>
        internal bool IsLoadedView;
        /// <summary>
        /// Width, Height and MaxWidth start at 0 here, where WPF starts Width and Height at NaN and
        /// MaxWidth at positive infinity; ActualWidth and ActualHeight are plain settable values,
        /// not laid-out sizes.
        /// </summary>
        private double _ActualHeight;
        public double ActualHeight { get { return _ActualHeight; } set { _ActualHeight = value; } }
        private double _ActualWidth;
        public double ActualWidth { get { return _ActualWidth; } set { _ActualWidth = value; } }
        private global::System.Windows.Controls.ContextMenu _ContextMenu;
        public global::System.Windows.Controls.ContextMenu ContextMenu { get { return _ContextMenu ?? (_ContextMenu = ShellValue.Of<global::System.Windows.Controls.ContextMenu>()); } set { _ContextMenu = value; } }
        private double _Height;
        public double Height { get { return _Height; } set { _Height = value; } }
        private global::System.Windows.Thickness _Margin;
        public global::System.Windows.Thickness Margin { get { return _Margin; } set { _Margin = value; } }
        private string _Name;
        public string Name { get { return _Name ?? (_Name = ""); } set { _Name = value; } }
        private object _Tag;
        public object Tag { get { return _Tag ?? (_Tag = ShellValue.Of<object>()); } set { _Tag = value; } }
        private global::System.Windows.DependencyObject _TemplatedParent;
        public global::System.Windows.DependencyObject TemplatedParent { get { return _TemplatedParent ?? (_TemplatedParent = ShellValue.Of<global::System.Windows.DependencyObject>()); } set { _TemplatedParent = value; } }
        private double _Width;
        public double Width { get { return _Width; } set { _Width = value; } }
        private object _DataContext;
        public object DataContext { get { return _DataContext ?? (_DataContext = ShellValue.Of<object>()); } set { _DataContext = value; } }
        private global::System.Windows.HorizontalAlignment _HorizontalAlignment;
        public global::System.Windows.HorizontalAlignment HorizontalAlignment { get { return _HorizontalAlignment; } set { _HorizontalAlignment = value; } }
        private double _MaxWidth;
        public double MaxWidth { get { return _MaxWidth; } set { _MaxWidth = value; } }
        private global::System.Windows.Style _Style;
        public global::System.Windows.Style Style { get { return _Style ?? (_Style = ShellValue.Of<global::System.Windows.Style>()); } set { _Style = value; } }
        private object _ToolTip;
        public object ToolTip { get { return _ToolTip ?? (_ToolTip = ShellValue.Of<object>()); } set { _ToolTip = value; } }
        private global::System.Windows.VerticalAlignment _VerticalAlignment;
        public global::System.Windows.VerticalAlignment VerticalAlignment { get { return _VerticalAlignment; } set { _VerticalAlignment = value; } }
        public event global::System.EventHandler Initialized;
        public event global::System.Windows.RoutedEventHandler Loaded;
        public event global::System.Windows.RoutedEventHandler Unloaded;
    }
    public class FrameworkTemplate
    {
        public object FindName(string a0, global::System.Windows.FrameworkElement a1) { return ShellValue.Of<object>(); }
    }
    public struct GridLength
    {
        /// <summary>
        /// Both constructors drop their arguments, so every GridLength, Auto included, is the same
        /// default value.
        /// </summary>
        public GridLength(double a0) { }
        public GridLength(double a0, global::System.Windows.GridUnitType a1) { }
        static private global::System.Windows.GridLength _Auto;
        public static global::System.Windows.GridLength Auto { get { return _Auto; } set { _Auto = value; } }
    }
    public enum GridUnitType { }
    public enum HorizontalAlignment { }
    public class ResourceDictionary
    {
        /// <summary>
        /// The setter discards the value and the getter ignores the key, so a resource stored here
        /// is not read back.
        /// </summary>
        public object this[object a0] { get { return ShellValue.Of<object>(); } set { } }
    }
    public class RoutedPropertyChangedEventArgs<T0> : System.Windows.RoutedEventArgs
    {
    }
    public delegate void RoutedPropertyChangedEventHandler<T0>(object sender, RoutedPropertyChangedEventArgs<T0> e);
    public class Style
    {
    }
    public struct Thickness
    {
        /// <summary>
        /// Both constructors drop their arguments: new Thickness(4) reads back Left, Top and Right
        /// as 0, and there is no Bottom.
        /// </summary>
        public Thickness(double a0) { }
        public Thickness(double a0, double a1, double a2, double a3) { }
        private double _Left;
        public double Left { get { return _Left; } set { _Left = value; } }
        private double _Right;
        public double Right { get { return _Right; } set { _Right = value; } }
        private double _Top;
        public double Top { get { return _Top; } set { _Top = value; } }
    }
    public enum VerticalAlignment { }
    public class Window : System.Windows.Controls.ContentControl
    {
        public Window() { }
        public void Close() { }
        public void DragMove() { }
        public void Show() { }
        /// <summary>
        /// ShowDialog does not block and returns a ShellValue.Of result instead of the
        /// DialogResult, and setting DialogResult does not close the window as it does in WPF.
        /// </summary>
        public global::System.Nullable<bool> ShowDialog() { return ShellValue.Of<global::System.Nullable<bool>>(); }
        private double _Left;
        public double Left { get { return _Left; } set { _Left = value; } }
        private double _Top;
        public double Top { get { return _Top; } set { _Top = value; } }
        private global::System.Nullable<bool> _DialogResult;
        public global::System.Nullable<bool> DialogResult { get { return _DialogResult ?? (_DialogResult = ShellValue.Of<global::System.Nullable<bool>>()); } set { _DialogResult = value; } }
        private string _Title;
        public string Title { get { return _Title ?? (_Title = ShellValue.Of<string>()); } set { _Title = value; } }
        private bool _Topmost;
        public bool Topmost { get { return _Topmost; } set { _Topmost = value; } }
        public event global::System.ComponentModel.CancelEventHandler Closing;
        public event global::System.EventHandler ContentRendered;
    }
}

namespace System.Windows.Controls
{
    public class Border : System.Windows.Controls.Decorator
    {
        public Border() { }
    }
    public class Button : System.Windows.Controls.Primitives.ButtonBase
    {
        public Button() { }
    }
    public class Canvas : System.Windows.Controls.Panel
    {
    }
    public class ColumnDefinition
    {
        public ColumnDefinition() { }
        private global::System.Windows.GridLength _Width;
        public global::System.Windows.GridLength Width { get { return _Width; } set { _Width = value; } }
    }

    public class ColumnDefinitionCollection : System.Collections.ArrayList
    {
        public new void Add(global::System.Windows.Controls.ColumnDefinition a0) { base.Add(a0); }
    }
    public class ComboBox : System.Windows.Controls.Primitives.Selector
    {
        private string _Text;
        public string Text { get { return _Text ?? (_Text = ShellValue.Of<string>()); } set { _Text = value; } }
        public event global::System.EventHandler DropDownClosed;
        public event global::System.EventHandler DropDownOpened;
    }
    public class ComboBoxItem : System.Windows.Controls.ListBoxItem
    {
        public ComboBoxItem() { }
    }
    public class ContentControl : System.Windows.Controls.Control
    {
        private object _Content;
        /// <summary>
        /// Assigning a FrameworkElement that came from LoadComponent(Uri) hands this control to
        /// ShellValue.CreateNamedElements; any other value, null included, is only stored.
        /// </summary>
        public object Content { get { return _Content; } set { _Content = value; var v = value as global::System.Windows.FrameworkElement; if (v != null && v.IsLoadedView) ShellValue.CreateNamedElements(this); } }
    }
    public class ContentPresenter : System.Windows.FrameworkElement
    {
    }
    public class ContextMenu : System.Windows.Controls.ItemsControl
    {
        private bool _IsOpen;
        /// <summary>
        /// Setting IsOpen shows nothing; Placement and PlacementTarget are only stored.
        /// </summary>
        public bool IsOpen { get { return _IsOpen; } set { _IsOpen = value; } }
        private global::System.Windows.Controls.Primitives.PlacementMode _Placement;
        public global::System.Windows.Controls.Primitives.PlacementMode Placement { get { return _Placement; } set { _Placement = value; } }
        private global::System.Windows.UIElement _PlacementTarget;
        public global::System.Windows.UIElement PlacementTarget { get { return _PlacementTarget ?? (_PlacementTarget = ShellValue.Of<global::System.Windows.UIElement>()); } set { _PlacementTarget = value; } }
        public event global::System.Windows.RoutedEventHandler Closed;
        public event global::System.Windows.RoutedEventHandler Opened;
    }
    public static class ContextMenuService
    {
        public static void SetPlacement(global::System.Windows.DependencyObject a0, global::System.Windows.Controls.Primitives.PlacementMode a1) { }
    }
    public class Control : System.Windows.FrameworkElement
    {
        private global::System.Windows.Media.Brush _Background;
        public global::System.Windows.Media.Brush Background { get { return _Background ?? (_Background = ShellValue.Of<global::System.Windows.Media.Brush>()); } set { _Background = value; } }
        private global::System.Windows.Controls.ControlTemplate _Template;
        public global::System.Windows.Controls.ControlTemplate Template { get { return _Template ?? (_Template = ShellValue.Of<global::System.Windows.Controls.ControlTemplate>()); } set { _Template = value; } }
        private global::System.Windows.Media.Brush _BorderBrush;
        public global::System.Windows.Media.Brush BorderBrush { get { return _BorderBrush ?? (_BorderBrush = ShellValue.Of<global::System.Windows.Media.Brush>()); } set { _BorderBrush = value; } }
        private global::System.Windows.Media.FontFamily _FontFamily;
        public global::System.Windows.Media.FontFamily FontFamily { get { return _FontFamily ?? (_FontFamily = ShellValue.Of<global::System.Windows.Media.FontFamily>()); } set { _FontFamily = value; } }
        private double _FontSize;
        public double FontSize { get { return _FontSize; } set { _FontSize = value; } }
        private global::System.Windows.FontStyle _FontStyle;
        public global::System.Windows.FontStyle FontStyle { get { return _FontStyle; } set { _FontStyle = value; } }
        private global::System.Windows.FontWeight _FontWeight;
        public global::System.Windows.FontWeight FontWeight { get { return _FontWeight; } set { _FontWeight = value; } }
        private global::System.Windows.Media.Brush _Foreground;
        public global::System.Windows.Media.Brush Foreground { get { return _Foreground ?? (_Foreground = ShellValue.Of<global::System.Windows.Media.Brush>()); } set { _Foreground = value; } }
        private global::System.Windows.Thickness _Padding;
        public global::System.Windows.Thickness Padding { get { return _Padding; } set { _Padding = value; } }
        private global::System.Windows.VerticalAlignment _VerticalContentAlignment;
        public global::System.Windows.VerticalAlignment VerticalContentAlignment { get { return _VerticalContentAlignment; } set { _VerticalContentAlignment = value; } }
        public event global::System.Windows.Input.MouseButtonEventHandler MouseDoubleClick;
    }
    public class ControlTemplate : System.Windows.FrameworkTemplate
    {
    }
    public class DataTemplateSelector
    {
        public DataTemplateSelector() { }
    }
    public class Decorator : System.Windows.FrameworkElement
    {
        private global::System.Windows.UIElement _Child;
        public global::System.Windows.UIElement Child { get { return _Child ?? (_Child = ShellValue.Of<global::System.Windows.UIElement>()); } set { _Child = value; } }
    }
    public class Grid : System.Windows.Controls.Panel
    {
        public Grid() { }
        /// <summary>
        /// The attached-property setters discard their arguments, so no row or column position is
        /// recorded.
        /// </summary>
        public static void SetColumn(global::System.Windows.UIElement a0, int a1) { }
        public static void SetColumnSpan(global::System.Windows.UIElement a0, int a1) { }
        public static void SetRow(global::System.Windows.UIElement a0, int a1) { }
        public static void SetRowSpan(global::System.Windows.UIElement a0, int a1) { }
        private global::System.Windows.Controls.ColumnDefinitionCollection _ColumnDefinitions;
        public global::System.Windows.Controls.ColumnDefinitionCollection ColumnDefinitions { get { return _ColumnDefinitions ?? (_ColumnDefinitions = ShellValue.Of<global::System.Windows.Controls.ColumnDefinitionCollection>()); } set { _ColumnDefinitions = value; } }
        private global::System.Windows.Controls.RowDefinitionCollection _RowDefinitions;
        public global::System.Windows.Controls.RowDefinitionCollection RowDefinitions { get { return _RowDefinitions ?? (_RowDefinitions = ShellValue.Of<global::System.Windows.Controls.RowDefinitionCollection>()); } set { _RowDefinitions = value; } }
    }
    public class HeaderedItemsControl : System.Windows.Controls.ItemsControl
    {
        private object _Header;
        public object Header { get { return _Header ?? (_Header = ShellValue.Of<object>()); } set { _Header = value; } }
    }
    public class Image : System.Windows.FrameworkElement
    {
        public Image() { }
        private global::System.Windows.Media.ImageSource _Source;
        public global::System.Windows.Media.ImageSource Source { get { return _Source ?? (_Source = ShellValue.Of<global::System.Windows.Media.ImageSource>()); } set { _Source = value; } }
        private global::System.Windows.Media.Stretch _Stretch;
        public global::System.Windows.Media.Stretch Stretch { get { return _Stretch; } set { _Stretch = value; } }
    }
    public class ItemCollection : System.Collections.ArrayList
    {
        private global::System.ComponentModel.SortDescriptionCollection _SortDescriptions;
        public global::System.ComponentModel.SortDescriptionCollection SortDescriptions { get { return _SortDescriptions ?? (_SortDescriptions = ShellValue.Of<global::System.ComponentModel.SortDescriptionCollection>()); } set { _SortDescriptions = value; } }
    }
    public class ItemsControl : System.Windows.Controls.Control
    {
        public void BeginInit() { }
        public void EndInit() { }
        private bool _HasItems;
        /// <summary>
        /// HasItems is a separate settable flag, not derived from Items as in WPF, so it stays
        /// false after items are added unless set.
        /// </summary>
        public bool HasItems { get { return _HasItems; } set { _HasItems = value; } }
        private global::System.Windows.Controls.ItemCollection _Items;
        public global::System.Windows.Controls.ItemCollection Items { get { return _Items ?? (_Items = ShellValue.Of<global::System.Windows.Controls.ItemCollection>()); } set { _Items = value; } }
        private global::System.Collections.IEnumerable _ItemsSource;
        public global::System.Collections.IEnumerable ItemsSource { get { return _ItemsSource ?? (_ItemsSource = ShellValue.Of<global::System.Collections.IEnumerable>()); } set { _ItemsSource = value; } }
        private bool _IsTextSearchEnabled;
        public bool IsTextSearchEnabled { get { return _IsTextSearchEnabled; } set { _IsTextSearchEnabled = value; } }
    }
    public class Label : System.Windows.Controls.ContentControl
    {
    }
    public class ListBox : System.Windows.Controls.Primitives.Selector
    {
        /// <summary>
        /// UnselectAll does nothing, and SelectedItems is a separate list not tied to SelectedIndex
        /// or SelectedItem.
        /// </summary>
        public void UnselectAll() { }
        private global::System.Collections.IList _SelectedItems;
        public global::System.Collections.IList SelectedItems { get { return _SelectedItems ?? (_SelectedItems = ShellValue.Of<global::System.Collections.IList>()); } set { _SelectedItems = value; } }
        private global::System.Windows.Controls.SelectionMode _SelectionMode;
        public global::System.Windows.Controls.SelectionMode SelectionMode { get { return _SelectionMode; } set { _SelectionMode = value; } }
    }
    public class ListBoxItem : System.Windows.Controls.ContentControl
    {
        public void OnMouseRightButtonDown(global::System.Windows.Input.MouseButtonEventArgs a0) { }
        private bool _IsSelected;
        public bool IsSelected { get { return _IsSelected; } set { _IsSelected = value; } }
        public event global::System.Windows.RoutedEventHandler Selected;
        public event global::System.Windows.RoutedEventHandler Unselected;
    }
    public class ListView : System.Windows.Controls.ListBox
    {
        public ListView() { }
    }
    public class ListViewItem : System.Windows.Controls.ListBoxItem
    {
        public ListViewItem() { }
    }
    public class MediaElement : System.Windows.FrameworkElement
    {
        public MediaElement() { }
        public void Close() { }
        public void Play() { }
        public void Stop() { }
        private global::System.Windows.Controls.MediaState _LoadedBehavior;
        public global::System.Windows.Controls.MediaState LoadedBehavior { get { return _LoadedBehavior; } set { _LoadedBehavior = value; } }
        private global::System.Uri _Source;
        public global::System.Uri Source { get { return _Source ?? (_Source = ShellValue.Of<global::System.Uri>()); } set { _Source = value; } }
        public event global::System.Windows.RoutedEventHandler MediaEnded;
    }
    public enum MediaState { }
    public class Menu : System.Windows.Controls.ItemsControl
    {
    }
    public class MenuItem : System.Windows.Controls.HeaderedItemsControl
    {
        public MenuItem() { }
        public static readonly global::System.Windows.RoutedEvent ClickEvent = ShellValue.Of<global::System.Windows.RoutedEvent>();
        private bool _IsChecked;
        public bool IsChecked { get { return _IsChecked; } set { _IsChecked = value; } }
        private bool _IsCheckable;
        public bool IsCheckable { get { return _IsCheckable; } set { _IsCheckable = value; } }
        public event global::System.Windows.RoutedEventHandler Checked;
        public event global::System.Windows.RoutedEventHandler Click;
        public event global::System.Windows.RoutedEventHandler SubmenuOpened;
        public event global::System.Windows.RoutedEventHandler Unchecked;
    }
    public enum Orientation { }
    public class Panel : System.Windows.FrameworkElement
    {
        private global::System.Windows.Controls.UIElementCollection _Children;
        public global::System.Windows.Controls.UIElementCollection Children { get { return _Children ?? (_Children = ShellValue.Of<global::System.Windows.Controls.UIElementCollection>()); } set { _Children = value; } }
        private global::System.Windows.Media.Brush _Background;
        public global::System.Windows.Media.Brush Background { get { return _Background ?? (_Background = ShellValue.Of<global::System.Windows.Media.Brush>()); } set { _Background = value; } }
    }
    public class ProgressBar : System.Windows.Controls.Primitives.RangeBase
    {
    }
    public class RadioButton : System.Windows.Controls.Primitives.ToggleButton
    {
    }
    public class RowDefinition
    {
        public RowDefinition() { }
        private global::System.Windows.GridLength _Height;
        public global::System.Windows.GridLength Height { get { return _Height; } set { _Height = value; } }
    }

    public class RowDefinitionCollection : System.Collections.ArrayList
    {
        public new void Add(global::System.Windows.Controls.RowDefinition a0) { base.Add(a0); }
    }
    public class SelectionChangedEventArgs : System.Windows.RoutedEventArgs
    {
    }
    public delegate void SelectionChangedEventHandler(object sender, System.Windows.Controls.SelectionChangedEventArgs e);
    public enum SelectionMode { }
    public class Separator : System.Windows.Controls.Control
    {
        public Separator() { }
    }
    public class Slider : System.Windows.Controls.Primitives.RangeBase
    {
    }
    public class StackPanel : System.Windows.Controls.Panel
    {
        public StackPanel() { }
        private global::System.Windows.Controls.Orientation _Orientation;
        public global::System.Windows.Controls.Orientation Orientation { get { return _Orientation; } set { _Orientation = value; } }
    }
    public class TextBlock : System.Windows.FrameworkElement
    {
        public TextBlock() { }
        public static readonly global::System.Windows.DependencyProperty TextProperty = ShellValue.Of<global::System.Windows.DependencyProperty>();
        private string _Text;
        public string Text { get { return _Text ?? (_Text = ShellValue.Of<string>()); } set { _Text = value; } }
        private global::System.Windows.Media.FontFamily _FontFamily;
        public global::System.Windows.Media.FontFamily FontFamily { get { return _FontFamily ?? (_FontFamily = ShellValue.Of<global::System.Windows.Media.FontFamily>()); } set { _FontFamily = value; } }
        private double _FontSize;
        public double FontSize { get { return _FontSize; } set { _FontSize = value; } }
        private global::System.Windows.FontWeight _FontWeight;
        public global::System.Windows.FontWeight FontWeight { get { return _FontWeight; } set { _FontWeight = value; } }
        private global::System.Windows.Media.Brush _Foreground;
        public global::System.Windows.Media.Brush Foreground { get { return _Foreground ?? (_Foreground = ShellValue.Of<global::System.Windows.Media.Brush>()); } set { _Foreground = value; } }
        private global::System.Windows.Thickness _Padding;
        public global::System.Windows.Thickness Padding { get { return _Padding; } set { _Padding = value; } }
        private global::System.Windows.TextAlignment _TextAlignment;
        public global::System.Windows.TextAlignment TextAlignment { get { return _TextAlignment; } set { _TextAlignment = value; } }
        private global::System.Windows.TextTrimming _TextTrimming;
        public global::System.Windows.TextTrimming TextTrimming { get { return _TextTrimming; } set { _TextTrimming = value; } }
        private global::System.Windows.TextWrapping _TextWrapping;
        public global::System.Windows.TextWrapping TextWrapping { get { return _TextWrapping; } set { _TextWrapping = value; } }
    }
    public class TextBox : System.Windows.Controls.Primitives.TextBoxBase
    {
        public TextBox() { }
        /// <summary>
        /// Select ignores its range and leaves SelectionStart and SelectionLength unchanged;
        /// CaretIndex is not clamped to Text and MaxLength is not enforced.
        /// </summary>
        public void Select(int a0, int a1) { }
        private int _CaretIndex;
        public int CaretIndex { get { return _CaretIndex; } set { _CaretIndex = value; } }
        private int _SelectionStart;
        public int SelectionStart { get { return _SelectionStart; } set { _SelectionStart = value; } }
        private string _Text;
        public string Text { get { return _Text ?? (_Text = ShellValue.Of<string>()); } set { _Text = value; } }
        private int _MaxLength;
        public int MaxLength { get { return _MaxLength; } set { _MaxLength = value; } }
        private int _SelectionLength;
        public int SelectionLength { get { return _SelectionLength; } set { _SelectionLength = value; } }
    }
    public class TextChangedEventArgs : System.Windows.RoutedEventArgs
    {
    }
    public delegate void TextChangedEventHandler(object sender, System.Windows.Controls.TextChangedEventArgs e);
    public class ToolBar : System.Windows.Controls.HeaderedItemsControl
    {
        private bool _HasOverflowItems;
        public bool HasOverflowItems { get { return _HasOverflowItems; } set { _HasOverflowItems = value; } }
    }
    public class TreeView : System.Windows.Controls.ItemsControl
    {
        public TreeView() { }
        private object _SelectedItem;
        public object SelectedItem { get { return _SelectedItem ?? (_SelectedItem = ShellValue.Of<object>()); } set { _SelectedItem = value; } }
        public event global::System.Windows.RoutedPropertyChangedEventHandler<object> SelectedItemChanged;
    }
    public class TreeViewItem : System.Windows.Controls.HeaderedItemsControl
    {
        public TreeViewItem() { }
        public void OnSelected(global::System.Windows.RoutedEventArgs a0) { }
        public void OnUnselected(global::System.Windows.RoutedEventArgs a0) { }
        private bool _IsSelected;
        public bool IsSelected { get { return _IsSelected; } set { _IsSelected = value; } }
    }

    public class UIElementCollection : System.Collections.ArrayList
    {
        public new int Add(global::System.Windows.UIElement a0) { return base.Add(a0); }
        public new global::System.Windows.UIElement this[int a0] { get { return (global::System.Windows.UIElement)base[a0]; } set { base[a0] = value; } }
    }
    public class UserControl : System.Windows.Controls.ContentControl
    {
        public UserControl() { }
    }
    public class WebBrowser : System.Windows.FrameworkElement
    {
        public void Navigate(global::System.Uri a0) { }
        public event global::System.Windows.Navigation.LoadCompletedEventHandler LoadCompleted;
    }
}

namespace System.Windows.Controls.Primitives
{
    public class ButtonBase : System.Windows.Controls.ContentControl
    {
        public event global::System.Windows.RoutedEventHandler Click;
    }
    public enum PlacementMode { }
    public class RangeBase : System.Windows.Controls.Control
    {
        public static readonly global::System.Windows.DependencyProperty MaximumProperty = ShellValue.Of<global::System.Windows.DependencyProperty>();
        public static readonly global::System.Windows.DependencyProperty MinimumProperty = ShellValue.Of<global::System.Windows.DependencyProperty>();
        public static readonly global::System.Windows.DependencyProperty ValueProperty = ShellValue.Of<global::System.Windows.DependencyProperty>();
        private double _Value;
        /// <summary>
        /// Value is not clamped to Maximum, which starts at 0 here where WPF's RangeBase starts it
        /// at 1; there is no Minimum property beside MinimumProperty.
        /// </summary>
        public double Value { get { return _Value; } set { _Value = value; } }
        private double _Maximum;
        public double Maximum { get { return _Maximum; } set { _Maximum = value; } }
        public event global::System.Windows.RoutedPropertyChangedEventHandler<double> ValueChanged;
    }
    public class Selector : System.Windows.Controls.ItemsControl
    {
        private int _SelectedIndex;
        /// <summary>
        /// SelectedIndex starts at 0, where WPF starts it at -1, so with two items and nothing
        /// selected SelectedItem returns Items[0].
        /// </summary>
        public int SelectedIndex { get { return _SelectedIndex; } set { _SelectedIndex = value; } }
        /// <summary>
        /// Once set non-null, this wins over SelectedIndex, and setting it leaves SelectedIndex
        /// unchanged; an index outside 0 to Items.Count-1 gives null.
        /// </summary>
        private object _SelectedItem;
        // Unless one is set, the selected item is the item at SelectedIndex, as WPF keeps them.
        public object SelectedItem { get { return _SelectedItem ?? (_SelectedIndex >= 0 && _SelectedIndex < Items.Count ? Items[_SelectedIndex] : null); } set { _SelectedItem = value; } }
        public event global::System.Windows.Controls.SelectionChangedEventHandler SelectionChanged;
    }
    public class TextBoxBase : System.Windows.Controls.Control
    {
        public void SelectAll() { }
        public event global::System.Windows.Controls.TextChangedEventHandler TextChanged;
    }
    public class ToggleButton : System.Windows.Controls.Primitives.ButtonBase
    {
        private global::System.Nullable<bool> _IsChecked;
        public global::System.Nullable<bool> IsChecked { get { return _IsChecked ?? (_IsChecked = ShellValue.Of<global::System.Nullable<bool>>()); } set { _IsChecked = value; } }
        public event global::System.Windows.RoutedEventHandler Checked;
        public event global::System.Windows.RoutedEventHandler Unchecked;
    }
}

namespace System.Windows.Interop
{
    public class WindowInteropHelper
    {
        public WindowInteropHelper(global::System.Windows.Window a0) { }
        /// <summary>
        /// The constructor ignores the window, so Handle reads IntPtr.Zero until set, where WPF's
        /// is read-only and gives the window's handle.
        /// </summary>
        private System.IntPtr _Handle;
        public System.IntPtr Handle { get { return _Handle; } set { _Handle = value; } }
        private System.IntPtr _Owner;
        public System.IntPtr Owner { get { return _Owner; } set { _Owner = value; } }
    }
}

namespace System.Windows.Markup
{
    public interface IStyleConnector
    {
        void Connect(int a0, object a1);
    }
}

namespace System.Windows.Media
{
    public static class TextOptions
    {
        public static void SetTextFormattingMode(global::System.Windows.DependencyObject a0, global::System.Windows.Media.TextFormattingMode a1) { }
        public static void SetTextRenderingMode(global::System.Windows.DependencyObject a0, global::System.Windows.Media.TextRenderingMode a1) { }
    }
}

namespace System.Windows.Media.Animation
{
    public class BeginStoryboard
    {
    }
}

namespace System.Windows.Navigation
{
    public delegate void LoadCompletedEventHandler(object sender, System.Windows.Navigation.NavigationEventArgs e);
    public class NavigationEventArgs : System.EventArgs
    {
        private global::System.Uri _Uri;
        public global::System.Uri Uri { get { return _Uri ?? (_Uri = ShellValue.Of<global::System.Uri>()); } set { _Uri = value; } }
    }
}

namespace System.Windows.Shapes
{
    public class Rectangle : System.Windows.Shapes.Shape
    {
    }
    public class Shape : System.Windows.FrameworkElement
    {
        private global::System.Windows.Media.Brush _Fill;
        public global::System.Windows.Media.Brush Fill { get { return _Fill ?? (_Fill = ShellValue.Of<global::System.Windows.Media.Brush>()); } set { _Fill = value; } }
    }
}
