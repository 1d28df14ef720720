// Stand-in for the ink data of the Tablet PC SDK (Microsoft.Ink.dll), which is Windows-only COM and
// not served by any registry. It keeps strokes in memory, converts pixels to ink space (HIMETRIC,
// 0.01 mm) and back at the DPI of a Graphics, draws strokes, and saves them in its own compact
// format (Deflate, then Base64) that Load reads back. The handwriting recognizers are an engine and
// are not rebuilt: Recognizers is a plain stand-in.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.IO;
using System.IO.Compression;
using System.Text;
using System.Windows.Forms;

namespace Microsoft.Ink
{
    public enum PersistenceFormat { Base64 }
    public enum CompressionMode { Maximum }
    public enum PenTip { Ball, Rectangle }
    public enum RasterOperation { MaskPen = 9, CopyPen = 13 }
    public enum CollectionMode { InkOnly }
    public enum InkOverlayEditingMode { Ink }

    /// <summary>A tablet cursor (the pen tip in use); the program only declares fields of this type.</summary>
    public class Cursor { }

    /// <summary>Plain stand-in for the handwriting recognition engine.</summary>
    public class Recognizers { }

    public class DrawingAttributes
    {
        public Color Color = Color.Black;
        public float Width = 53, Height = 53;
        public PenTip PenTip = PenTip.Ball;
        public bool IgnorePressure, AntiAliased = true, FitToCurve;
        public RasterOperation RasterOperation = RasterOperation.CopyPen;
        public int Transparency;

        internal DrawingAttributes Clone() { return (DrawingAttributes)MemberwiseClone(); }
    }

    public class Stroke
    {
        internal readonly List<Point> Points = new List<Point>();
        internal DrawingAttributes DrawingAttributes;

        internal Stroke(DrawingAttributes attributes) { DrawingAttributes = attributes; }

        public Point GetPoint(int index) { return Points[index]; }
        public Point[] GetPoints() { return Points.ToArray(); }
    }

    /// <summary>A collection of references to strokes of an Ink.</summary>
    public class Strokes : IEnumerable<Stroke>
    {
        internal readonly List<Stroke> List;

        internal Strokes(IEnumerable<Stroke> strokes) { List = new List<Stroke>(strokes); }

        public int Count { get { return List.Count; } }
        public Stroke this[int index] { get { return List[index]; } }
        public IEnumerator<Stroke> GetEnumerator() { return List.GetEnumerator(); }
        IEnumerator IEnumerable.GetEnumerator() { return List.GetEnumerator(); }
    }

    public class Ink
    {
        const string ClipboardFormat = "Ink Serialized Format";
        readonly List<Stroke> strokes = new List<Stroke>();

        /// <summary>A new collection on each call, so deleting its strokes does not change it.</summary>
        public Strokes Strokes { get { return new Strokes(strokes); } }

        public bool CanPaste { get { return Clipboard.ContainsData(ClipboardFormat); } }

        internal void Add(Stroke stroke) { strokes.Add(stroke); }

        public void DeleteStroke(Stroke stroke) { strokes.Remove(stroke); }

        public void DeleteStrokes(Strokes strokesToDelete)
        {
            foreach (Stroke stroke in strokesToDelete) strokes.Remove(stroke);
        }

        /// <summary>Writes every stroke with its points and drawing attributes, deflated, as Base64 text.</summary>
        public byte[] Save(PersistenceFormat format, CompressionMode compression)
        {
            var packed = new MemoryStream();
            using (var writer = new BinaryWriter(new DeflateStream(packed, CompressionLevel.Optimal)))
            {
                writer.Write(strokes.Count);
                foreach (Stroke stroke in strokes)
                {
                    DrawingAttributes a = stroke.DrawingAttributes;
                    writer.Write(a.Color.ToArgb()); writer.Write(a.Width); writer.Write(a.Height);
                    writer.Write((int)a.PenTip); writer.Write(a.IgnorePressure); writer.Write((int)a.RasterOperation);
                    writer.Write(a.Transparency); writer.Write(a.AntiAliased); writer.Write(a.FitToCurve);
                    writer.Write(stroke.Points.Count);
                    foreach (Point p in stroke.Points) { writer.Write(p.X); writer.Write(p.Y); }
                }
            }
            return Encoding.ASCII.GetBytes(Convert.ToBase64String(packed.ToArray()));
        }

        /// <summary>Adds the strokes of data written by Save.</summary>
        public void Load(byte[] data)
        {
            byte[] packed = Convert.FromBase64String(Encoding.ASCII.GetString(data));
            using (var reader = new BinaryReader(new DeflateStream(new MemoryStream(packed), System.IO.Compression.CompressionMode.Decompress)))
            {
                int count = reader.ReadInt32();
                for (int i = 0; i < count; i++)
                {
                    var a = new DrawingAttributes
                    {
                        Color = Color.FromArgb(reader.ReadInt32()), Width = reader.ReadSingle(), Height = reader.ReadSingle(),
                        PenTip = (PenTip)reader.ReadInt32(), IgnorePressure = reader.ReadBoolean(),
                        RasterOperation = (RasterOperation)reader.ReadInt32(), Transparency = reader.ReadInt32(),
                        AntiAliased = reader.ReadBoolean(), FitToCurve = reader.ReadBoolean()
                    };
                    var stroke = new Stroke(a);
                    int points = reader.ReadInt32();
                    for (int j = 0; j < points; j++) stroke.Points.Add(new Point(reader.ReadInt32(), reader.ReadInt32()));
                    strokes.Add(stroke);
                }
            }
        }
    }

    /// <summary>Converts between pixels and ink space (HIMETRIC) and draws ink.</summary>
    public class Renderer
    {
        const float HimetricPerInch = 2540f;

        public void PixelToInkSpace(Graphics g, ref Point pt)
        {
            pt = new Point((int)Math.Round(pt.X * HimetricPerInch / g.DpiX), (int)Math.Round(pt.Y * HimetricPerInch / g.DpiY));
        }

        public void InkSpaceToPixel(Graphics g, ref Point pt)
        {
            pt = new Point((int)Math.Round(pt.X * g.DpiX / HimetricPerInch), (int)Math.Round(pt.Y * g.DpiY / HimetricPerInch));
        }

        /// <summary>Draws the stroke's points from index <paramref name="from"/> on (all of them when 0).</summary>
        internal void Draw(Graphics g, Stroke stroke, int from)
        {
            DrawingAttributes a = stroke.DrawingAttributes;
            var size = new Point((int)a.Width, 0);
            InkSpaceToPixel(g, ref size);
            var points = new List<Point>();
            for (int i = Math.Max(0, from - 1); i < stroke.Points.Count; i++)
            {
                Point p = stroke.Points[i];
                InkSpaceToPixel(g, ref p);
                points.Add(p);
            }
            if (points.Count == 0) return;
            if (points.Count == 1) points.Add(points[0]);
            g.SmoothingMode = a.AntiAliased ? SmoothingMode.AntiAlias : SmoothingMode.None;
            using (var pen = new Pen(Color.FromArgb(255 - a.Transparency, a.Color), Math.Max(1, size.X)))
            {
                pen.StartCap = pen.EndCap = a.PenTip == PenTip.Ball ? LineCap.Round : LineCap.Square;
                pen.LineJoin = LineJoin.Round;
                g.DrawLines(pen, points.ToArray());
            }
        }
    }
}
