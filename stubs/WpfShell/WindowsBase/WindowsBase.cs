// Stand-in for WPF's WindowsBase under Mono, which has no WPF (see README): shells with the names and
// the members that the program's assemblies call, doing nothing, so that the program's WinForms classes
// and their WPF-typed fields load and run in tests. Property values are kept; the dispatcher runs what it
// is given at once; nothing draws. Tests copy it beside their assembly; it never ships with the program.

namespace System.Runtime.CompilerServices
{
    [System.AttributeUsage(System.AttributeTargets.Method)]
    internal sealed class ModuleInitializerAttribute : System.Attribute { }
}

namespace System.Windows
{
    internal static class PackScheme
    {
        /// <summary>As WPF does when it loads: pack:// URIs (the program's resource paths) become valid.</summary>
        [System.Runtime.CompilerServices.ModuleInitializer]
        internal static void Register()
        {
            if (!System.UriParser.IsKnownScheme("pack"))
                System.UriParser.Register(new System.GenericUriParser(System.GenericUriParserOptions.GenericAuthority), "pack", -1);
        }
    }

    /// <summary>A property's value when nothing set it: a new shell object where the type has one, else the default.</summary>
    public static class ShellValue
    {
        public static T Of<T>()
        {
            var t = typeof(T);
            if (t.IsClass && !t.IsAbstract && t != typeof(string) && t.Assembly != typeof(object).Assembly && t.GetConstructor(System.Type.EmptyTypes) != null)
                return (T)System.Activator.CreateInstance(t);
            if (t.IsInterface && t.IsAssignableFrom(typeof(System.Collections.ArrayList)))
                return (T)(object)new System.Collections.ArrayList();
            return default(T);
        }

        /// <summary>
        /// What loading a view does here: each element field of the component that is still empty gets
        /// a new element of its declared type (the program's own views run their constructors too). No
        /// markup is read, so no event is joined and nothing is laid out.
        /// </summary>
        public static void CreateNamedElements(object component)
        {
            for (var t = component.GetType(); t != null && t.Assembly != typeof(ShellValue).Assembly && !t.Assembly.GetName().Name.StartsWith("Presentation"); t = t.BaseType)
                foreach (var f in t.GetFields(System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.DeclaredOnly))
                {
                    // A named resource dictionary is made as well: the view looks its resources up in it.
                    if (f.GetValue(component) != null || !(typeof(DependencyObject).IsAssignableFrom(f.FieldType) || f.FieldType.FullName == "System.Windows.ResourceDictionary")) continue;
                    // Only the elements that the view names: the generated part declares them WithEvents.
                    if (!f.IsDefined(typeof(System.Runtime.CompilerServices.AccessedThroughPropertyAttribute), false)) continue;
                    object element;
                    if (f.FieldType.IsInstanceOfType(component)) element = component;   // the named root is the view itself
                    else if (!f.FieldType.IsAbstract && f.FieldType.GetConstructor(System.Type.EmptyTypes) != null) element = System.Activator.CreateInstance(f.FieldType);
                    else continue;
                    // A WithEvents field is set through its property, which joins its Handles clauses.
                    var p = t.GetProperty(f.Name.TrimStart('_'), System.Reflection.BindingFlags.Instance | System.Reflection.BindingFlags.Public | System.Reflection.BindingFlags.NonPublic | System.Reflection.BindingFlags.DeclaredOnly);
                    if (p != null && p.CanWrite && p.PropertyType == f.FieldType) p.SetValue(component, element); else f.SetValue(component, element);
                }
        }
    }
}

namespace System.ComponentModel
{
    public struct SortDescription
    {
        public SortDescription(string a0, global::System.ComponentModel.ListSortDirection a1) { }
    }
    public class SortDescriptionCollection : System.Collections.ObjectModel.Collection<SortDescription>
    {
    }
}

namespace System.Windows
{
    public class DependencyObject : System.Windows.Threading.DispatcherObject
    {
        public void SetValue(global::System.Windows.DependencyProperty a0, object a1) { }
    }
    public class DependencyProperty
    {
    }
    public struct DependencyPropertyChangedEventArgs
    {
        private object _NewValue;
        public object NewValue { get { return _NewValue ?? (_NewValue = ShellValue.Of<object>()); } set { _NewValue = value; } }
    }
    public delegate void DependencyPropertyChangedEventHandler(object sender, System.Windows.DependencyPropertyChangedEventArgs e);
    public class Freezable : System.Windows.DependencyObject
    {
        public void Freeze() { }
    }
    public struct Point
    {
        public Point(double a0, double a1) { }
        private double _X;
        public double X { get { return _X; } set { _X = value; } }
        private double _Y;
        public double Y { get { return _Y; } set { _Y = value; } }
    }
}

namespace System.Windows.Input
{
    public enum Key { }
    public enum ModifierKeys { }
}

namespace System.Windows.Markup
{
    public class InternalTypeHelper
    {
        public InternalTypeHelper() { }
    }
}

namespace System.Windows.Threading
{
    public class Dispatcher
    {
        public global::System.Windows.Threading.DispatcherOperation BeginInvoke(global::System.Delegate a0, global::System.Windows.Threading.DispatcherPriority a1, object[] a2) { a0.DynamicInvoke(a2); return new global::System.Windows.Threading.DispatcherOperation(); }
        public global::System.Windows.Threading.DispatcherOperation BeginInvoke(global::System.Delegate a0, object[] a1) { a0.DynamicInvoke(a1); return new global::System.Windows.Threading.DispatcherOperation(); }
        public global::System.Windows.Threading.DispatcherOperation BeginInvoke(global::System.Windows.Threading.DispatcherPriority a0, global::System.Delegate a1) { a1.DynamicInvoke(null); return new global::System.Windows.Threading.DispatcherOperation(); }
        public global::System.Windows.Threading.DispatcherOperation BeginInvoke(global::System.Windows.Threading.DispatcherPriority a0, global::System.Delegate a1, object a2) { a1.DynamicInvoke(new object[] { a2 }); return new global::System.Windows.Threading.DispatcherOperation(); }
        public object Invoke(global::System.Windows.Threading.DispatcherPriority a0, global::System.Delegate a1) { return a1.DynamicInvoke(null); }
        public void Invoke(global::System.Action a0) { a0.DynamicInvoke(); }
        public void Invoke(global::System.Action a0, global::System.Windows.Threading.DispatcherPriority a1) { a0.DynamicInvoke(); }
        public void Invoke(global::System.Action a0, global::System.Windows.Threading.DispatcherPriority a1, global::System.Threading.CancellationToken a2) { a0.DynamicInvoke(); }
        static private global::System.Windows.Threading.Dispatcher _CurrentDispatcher;
        public static global::System.Windows.Threading.Dispatcher CurrentDispatcher { get { return _CurrentDispatcher ?? (_CurrentDispatcher = ShellValue.Of<global::System.Windows.Threading.Dispatcher>()); } set { _CurrentDispatcher = value; } }
    }
    public class DispatcherObject
    {
        private global::System.Windows.Threading.Dispatcher _Dispatcher;
        public global::System.Windows.Threading.Dispatcher Dispatcher { get { return _Dispatcher ?? (_Dispatcher = ShellValue.Of<global::System.Windows.Threading.Dispatcher>()); } set { _Dispatcher = value; } }
    }
    public class DispatcherOperation
    {
    }
    public enum DispatcherPriority { }
}
