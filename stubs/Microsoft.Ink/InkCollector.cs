// Stand-in for the ink collectors of the Tablet PC SDK (Microsoft.Ink.dll). An InkCollector or
// InkOverlay listens to the mouse events of the control it is attached to: while it is enabled, a
// left-button drag becomes a stroke in ink space, drawn as it is collected and added to its Ink.
using System;
using System.Drawing;
using System.Windows.Forms;

namespace Microsoft.Ink
{
    /// <summary>
    /// Unlike the SDK's class, this one has no Cancel property, so a handler of the collector's
    /// mouse events cannot stop a stroke from being collected.
    /// </summary>
    public class CancelMouseEventArgs : MouseEventArgs
    {
        public CancelMouseEventArgs(MouseEventArgs e) : base(e.Button, e.Clicks, e.X, e.Y, e.Delta) { }
    }

    public class InkCollectorStrokeEventArgs : EventArgs
    {
        public InkCollectorStrokeEventArgs(Stroke stroke) { Stroke = stroke; }
        public Stroke Stroke { get; }
    }

    public class InkOverlayStrokesDeletingEventArgs : EventArgs { }
    public class InkOverlaySelectionMovingEventArgs : EventArgs { }
    public class InkOverlaySelectionMovedEventArgs : EventArgs { }
    public class InkOverlaySelectionResizingEventArgs : EventArgs { }
    public class InkOverlaySelectionResizedEventArgs : EventArgs { }

    public delegate void InkCollectorMouseDownEventHandler(object sender, CancelMouseEventArgs e);
    public delegate void InkCollectorMouseMoveEventHandler(object sender, CancelMouseEventArgs e);
    public delegate void InkCollectorMouseUpEventHandler(object sender, CancelMouseEventArgs e);
    public delegate void InkCollectorStrokeEventHandler(object sender, InkCollectorStrokeEventArgs e);
    public delegate void InkOverlayStrokesDeletingEventHandler(object sender, InkOverlayStrokesDeletingEventArgs e);
    public delegate void InkOverlaySelectionChangedEventHandler(object sender, EventArgs e);
    public delegate void InkOverlaySelectionMovingEventHandler(object sender, InkOverlaySelectionMovingEventArgs e);
    public delegate void InkOverlaySelectionMovedEventHandler(object sender, InkOverlaySelectionMovedEventArgs e);
    public delegate void InkOverlaySelectionResizingEventHandler(object sender, InkOverlaySelectionResizingEventArgs e);
    public delegate void InkOverlaySelectionResizedEventHandler(object sender, InkOverlaySelectionResizedEventArgs e);

    public class InkCollector : IDisposable
    {
        readonly Control control;
        Stroke current;

        /// <summary>
        /// A handle with no Windows Forms control behind it throws here, whereas the SDK's
        /// collector can attach to any window handle.
        /// </summary>
        public InkCollector(IntPtr handle) : this(Control.FromHandle(handle)) { }

        public InkCollector(Control attachedControl)
        {
            control = attachedControl ?? throw new ArgumentException("No control has this window handle.");
            control.MouseDown += OnMouseDown;
            control.MouseMove += OnMouseMove;
            control.MouseUp += OnMouseUp;
            control.Paint += OnPaint;
        }

        public Ink Ink { get; } = new Ink();
        public Renderer Renderer { get; } = new Renderer();
        public DrawingAttributes DefaultDrawingAttributes { get; set; } = new DrawingAttributes();
        public bool Enabled { get; set; }
        public bool AutoRedraw { get; set; } = true;
        /// <summary>
        /// CollectionMode and Cursor are only stored: ink is collected whatever the mode and the
        /// control's cursor is left as it is, unlike the SDK, where a gesture-only mode collects no
        /// ink and Cursor sets the pointer shown.
        /// </summary>
        public CollectionMode CollectionMode { get; set; }
        public System.Windows.Forms.Cursor Cursor { get; set; }
        public bool CollectingInk { get { return current != null; } }

        public event InkCollectorMouseDownEventHandler MouseDown;
        public event InkCollectorMouseMoveEventHandler MouseMove;
        public event InkCollectorMouseUpEventHandler MouseUp;
        public event InkCollectorStrokeEventHandler Stroke;

        void OnMouseDown(object sender, MouseEventArgs e)
        {
            if (!Enabled) return;
            MouseDown?.Invoke(this, new CancelMouseEventArgs(e));
            if (e.Button != MouseButtons.Left) return;
            current = new Stroke(DefaultDrawingAttributes.Clone());
            AddPoint(e.Location);
        }

        void OnMouseMove(object sender, MouseEventArgs e)
        {
            if (!Enabled) return;
            MouseMove?.Invoke(this, new CancelMouseEventArgs(e));
            if (current != null) AddPoint(e.Location);
        }

        /// <summary>The stroke joins the Ink before MouseUp is raised, and Stroke is raised last.</summary>
        void OnMouseUp(object sender, MouseEventArgs e)
        {
            Stroke finished = current;
            if (!Enabled && finished == null) return;
            if (finished != null)
            {
                AddPoint(e.Location);
                current = null;
                Ink.Add(finished);
            }
            MouseUp?.Invoke(this, new CancelMouseEventArgs(e));
            if (finished != null) Stroke?.Invoke(this, new InkCollectorStrokeEventArgs(finished));
        }

        void AddPoint(Point pixel)
        {
            using (Graphics g = control.CreateGraphics())
            {
                Renderer.PixelToInkSpace(g, ref pixel);
                current.Points.Add(pixel);
                Renderer.Draw(g, current, current.Points.Count - 1);
            }
        }

        void OnPaint(object sender, PaintEventArgs e)
        {
            if (!AutoRedraw) return;
            foreach (Stroke stroke in Ink.Strokes) Renderer.Draw(e.Graphics, stroke, 0);
        }

        public void Dispose()
        {
            control.MouseDown -= OnMouseDown;
            control.MouseMove -= OnMouseMove;
            control.MouseUp -= OnMouseUp;
            control.Paint -= OnPaint;
            current = null;
        }
    }

    /// <summary>An InkCollector that also keeps a selection of its strokes.</summary>
    public class InkOverlay : InkCollector
    {
        Strokes selection = new Strokes(new Stroke[0]);

        public InkOverlay(IntPtr handle) : base(handle) { }
        public InkOverlay(Control attachedControl) : base(attachedControl) { }

        /// <summary>
        /// EditingMode is only stored: the overlay always inks, where the SDK's overlay erases
        /// strokes in Delete mode and selects them in Select mode.
        /// </summary>
        public InkOverlayEditingMode EditingMode { get; set; }

        /// <summary>Nothing clears the selection.</summary>
        public Strokes Selection
        {
            get { return selection; }
            set
            {
                selection = value ?? new Strokes(new Stroke[0]);
                SelectionChanged?.Invoke(this, EventArgs.Empty);
            }
        }

        public event InkOverlayStrokesDeletingEventHandler StrokesDeleting;
        public event InkOverlaySelectionChangedEventHandler SelectionChanged;
        public event InkOverlaySelectionMovingEventHandler SelectionMoving;
        public event InkOverlaySelectionMovedEventHandler SelectionMoved;
        public event InkOverlaySelectionResizingEventHandler SelectionResizing;
        public event InkOverlaySelectionResizedEventHandler SelectionResized;
    }
}
